Namespace SupportClasses

    ''' <summary>
    ''' A Plant 3D support designed with LICAD. SupportDef and ObjectEventManager recognise it by its class; nothing
    ''' in this product creates one.
    ''' </summary>
    Public Class DRALAVIK_Support
        Inherits Autodesk.ProcessPower.PnP3dObjects.Support
    End Class

End Namespace
