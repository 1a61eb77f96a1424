''' <summary>
''' Adds nothing to Exception, so handlers can tell it apart only by its type.
''' </summary>
Public Class MyKeywordBreakException
    Inherits Exception

End Class
