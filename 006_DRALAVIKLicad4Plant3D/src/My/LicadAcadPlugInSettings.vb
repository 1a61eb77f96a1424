Namespace My

    ''' <summary>
    ''' The Acad plug-in's settings, which this plug-in shares; its code reads them as My.LicadAcadPlugInSettings.
    ''' </summary>
    Public Class LicadAcadPlugInSettings
        Inherits Global.DRALAVIK.Licad4Acad.My.LicadAcadPlugInSettings
    End Class

End Namespace
