' Extends CustomClass_Licad4AcadAppExt only to override one read-only property, which returns a
' fixed integer constant.
Imports Autodesk.AutoCAD.Runtime
Imports ACADW = Autodesk.AutoCAD.ApplicationServices.Application
Imports Dralavik.LicadMiscDefinitions

Public Class Licad4Plant3DApp
    Inherits CustomClass_Licad4AcadAppExt

#Region "Constants"

    Private Const Compiled4AcadMajorVersion As Integer = 20

#End Region

#Region "Public Properties"

    Public Overrides ReadOnly Property AssembyCompiled4AcadMajorVersion As Integer
        Get
            ' Every instance returns this same constant, so it is the only value to edit.
            Return Licad4Plant3DApp.Compiled4AcadMajorVersion
        End Get
    End Property

#End Region

End Class
