''' <summary>
''' Returns scale factors between millimetres and drawing units, chosen from the database's
''' Measurement setting: for English, MM2AcadUnits gives 1/25.4 and AcadUnits2MM gives 25.4, so 254
''' mm times the first factor becomes 10 units; any other setting makes both return 1.
''' </summary>
Public Class UnitConverter
  Public Shared Function MM2AcadUnits(ByVal _db As Autodesk.AutoCAD.DatabaseServices.Database)
    ' Convert mm to db units
    If _db.Measurement = Autodesk.AutoCAD.DatabaseServices.MeasurementValue.English Then
      MM2AcadUnits = 1 / 25.4
    Else
      MM2AcadUnits = 1
    End If
  End Function

  Public Shared Function AcadUnits2MM(ByVal _db As Autodesk.AutoCAD.DatabaseServices.Database)
    ' Convert db units to mm
    If _db.Measurement = Autodesk.AutoCAD.DatabaseServices.MeasurementValue.English Then
      AcadUnits2MM = 25.4
    Else
      AcadUnits2MM = 1
    End If
  End Function
End Class
