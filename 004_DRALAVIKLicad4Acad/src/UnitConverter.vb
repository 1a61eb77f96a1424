' Gives scale factors between millimetres and a drawing's units, reading inches when the
' database's Measurement setting is English and millimetres otherwise.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class UnitConverter

    ''' <summary>
    ''' Multiply millimetres by this to get drawing units; in English drawings 254 mm times 1/25.4
    ''' gives 10 inches.
    ''' </summary>
    Public Shared Function MM2AcadUnits(_db As Database)
        If _db.Measurement = MeasurementValue.English Then
            ' Umrechnungsfaktor Zoll nach Millimeter 
            Return (1.0 / 25.4)
        Else
            Return (1)
        End If

    End Function
    ''' <summary>
    ''' This is the inverse of MM2AcadUnits, so 10 inches gives 254 mm.
    ''' </summary>
    Public Shared Function AcadUnits2MM(_db As Database)
        If _db.Measurement = MeasurementValue.English Then
            ' Umrechnungsfaktor Zoll nach Millimeter 
            ' Umrechnungsfaktor Zoll nach Millimeter 
            Return (25.4 / 1.0)
        Else
            Return (1)
        End If

    End Function
End Class
