' Returns 1 for positive input and -1 otherwise, including zero.
Option Strict Off
Option Explicit On
Module Utils
    Public Function posneg(ByVal x As Integer) As Integer
        If (x > 0) Then posneg = 1 Else posneg = -1
    End Function
End Module
