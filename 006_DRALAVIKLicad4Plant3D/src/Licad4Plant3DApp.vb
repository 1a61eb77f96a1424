''' <summary>
''' The start of the Plant 3D plug-in: the Acad plug-in's start, with this plug-in's support definition (pipe or
''' support picked in the drawing) for LICAD.CreateSupport and its erase recorder (Plant 3D supports) for ERASE.
''' </summary>
Public Class Licad4Plant3DApp
    Inherits CustomClass_Licad4AcadAppExt

    Public Sub New()
        LICAD.GetInfo = AddressOf SupportDef.GetInfo
        CommandEventManager.CreateSupportObjectEventManager = Function(db) New ObjectEventManager(db)
    End Sub

    Public Overrides ReadOnly Property AssembyCompiled4AcadMajorVersion As Integer
        Get
            Return 21
        End Get
    End Property

End Class
