' Reports the AutoCAD major version the assembly was compiled for by overriding a base-class
' property with a fixed value; compiled only when NanoCAD_ compares equal to "".
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

#If NanoCAD_ = "" Then
Public Class Licad4Plant3DApp
    Inherits CustomClass_Licad4AcadAppExt

    ''' <summary>
    ''' This must be changed by hand when rebuilding against another AutoCAD major release.
    ''' </summary>
    Private Const Compiled4AcadMajorVersion As Int32 = 19

    Public Overrides ReadOnly Property AssembyCompiled4AcadMajorVersion As Integer
        Get
            Return Compiled4AcadMajorVersion
        End Get
    End Property

End Class
#End If
