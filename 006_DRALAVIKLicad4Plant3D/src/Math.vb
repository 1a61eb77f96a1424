' Squares values and takes square roots, treating any input within 1e-8 of zero as exactly zero.
Imports System.Diagnostics.CodeAnalysis

Module Math

    <SuppressMessage("Performance", "CA1822")>
    Public Function nmQuadrat(ByVal x As Double) As Double
        Return x ^ 2
    End Function

    <SuppressMessage("Performance", "CA1822")>
    Public Function nmWurzel(ByVal x As Double) As Double
        ' Tiny negatives from rounding give 0 instead of NaN, e.g. -1e-9 returns 0.
        If System.Math.Abs(x) < 0.00000001 Then Return 0
        Return System.Math.Sqrt(x)
    End Function

End Module
