' Returns the current culture's decimal separator. It is found once by turning 1.3 into text and
' taking the second character, then cached, so a later culture change is not seen.
Imports System.Resources
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Module Localization
    Private strDecimalSeparator As String

    Public Function DecimalSeparator() As String
        If strDecimalSeparator = "" Then
            strDecimalSeparator = Mid(1.3, 2, 1)
        End If

        DecimalSeparator = strDecimalSeparator
    End Function
End Module
