Namespace SupportClasses

    ''' <summary>
    ''' A Plant 3D support designed with LICAD. SupportDef and ObjectEventManager recognise it by its class; Plant 3D
    ''' makes one when the user turns a support block into a support of this class.
    ''' </summary>
    Public Class DRALAVIK_Support
        Inherits Autodesk.ProcessPower.PnP3dObjects.Support
    End Class

End Namespace
