Module Math
    Public Function nmQuadrat(ByVal x As Double) As Double
        nmQuadrat = System.Math.Pow(x, 2)
    End Function

    ''' <summary>
    ''' Inputs within 1e-8 of zero, including tiny negatives, return 0 rather than NaN.
    ''' </summary>
    Public Function nmWurzel(ByVal x As Double) As Double
        If System.Math.Abs(x) < 10 ^ -8 Then
            nmWurzel = 0
        Else
            nmWurzel = System.Math.Sqrt(x)
        End If
    End Function
End Module
