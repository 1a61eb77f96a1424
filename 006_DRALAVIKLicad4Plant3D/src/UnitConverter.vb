' Returns factors for converting millimetres to drawing units and back, chosen by the database's
' English or metric Measurement setting.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Public Class UnitConverter
  Public Shared function MM2AcadUnits(ByVal _db as Database)
    If _db.Measurement = MeasurementValue.English Then
      ' English units are inches, so 25.4 mm times this gives 1.
      Return 1 / 25.4
    Else
      Return 1
    End If
  End Function
  Public Shared function AcadUnits2MM(ByVal _db as Database)
    If _db.Measurement = MeasurementValue.English Then
      Return 25.4
    Else
      Return 1
    End If
  End Function
End Class
