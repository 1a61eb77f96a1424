''' <summary>
''' Forwards PI, Abs, the trigonometric functions, Atan2 and Round to System.Math. Round(Double)
''' rounds halves to even, so 2.5 gives 2. nmQuadrat squares through Pow, so 3 gives 9. nmWurzel
''' returns 0 for any input smaller in magnitude than 1e-8, so rounding noise such as -1e-12 gives 0
''' instead of NaN, while larger negative inputs still give NaN.
''' </summary>
Module Math
    ' This module hides System.Math inside the root namespace, so the members the code calls as Math.X are passed on.
    Public Const PI As Double = System.Math.PI
    Public Function Abs(ByVal x As Double) As Double
        Return System.Math.Abs(x)
    End Function
    Public Function Sin(ByVal x As Double) As Double
        Return System.Math.Sin(x)
    End Function
    Public Function Cos(ByVal x As Double) As Double
        Return System.Math.Cos(x)
    End Function
    Public Function Tan(ByVal x As Double) As Double
        Return System.Math.Tan(x)
    End Function
    Public Function Asin(ByVal x As Double) As Double
        Return System.Math.Asin(x)
    End Function
    Public Function Acos(ByVal x As Double) As Double
        Return System.Math.Acos(x)
    End Function
    Public Function Atan(ByVal x As Double) As Double
        Return System.Math.Atan(x)
    End Function
    Public Function Atan2(ByVal y As Double, ByVal x As Double) As Double
        Return System.Math.Atan2(y, x)
    End Function
    Public Function Round(ByVal x As Double) As Double
        Return System.Math.Round(x)
    End Function

    Public Function nmQuadrat(ByVal x As Double) As Double
        nmQuadrat = System.Math.Pow(x, 2)
    End Function

    Public Function nmWurzel(ByVal x As Double) As Double
        If System.Math.Abs(x) < 10 ^ -8 Then
            nmWurzel = 0
        Else
            nmWurzel = System.Math.Sqrt(x)
        End If
    End Function
End Module
