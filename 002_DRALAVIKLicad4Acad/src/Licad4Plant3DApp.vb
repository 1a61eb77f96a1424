''' <summary>
''' Overrides the base class property to report a fixed major version number, 22, taken from a
''' private constant.
''' </summary>
Public Class Licad4Plant3DApp
Inherits DRALAVIK.Licad4Acad.CustomClass_Licad4AcadAppExt

  Private Const Compiled4AcadMajorVersion As Integer = 22

  Public Overrides ReadOnly Property AssembyCompiled4AcadMajorVersion As Integer
    Get
      Return Compiled4AcadMajorVersion
    End Get
  End Property

End Class
