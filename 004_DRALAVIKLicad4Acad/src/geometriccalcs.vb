Module geometriccalcs
    ' py-n = m (px-m)/(py-n) (x-m)+r² - m² + (px*m)/(py-n) - ((px-m)/(py-n))²*m² + r²((px-m)/(py-n))²  - r²((px-m)/(py-n))² =  (x-m) ² +  r² - m²  *  ( 1 + ((px-m)/(py-n))²) + x ( m*2 + 2 * (( r² - m² + px*m ) / (py-n) )*((px-m)/(py-n)) )  + m² + ((r²-m²+px*m)/(py-n))² - r² = 0
    'Gerade senkrecht zwischen Punkt PX/PY und Mittelpunkt m/n, die Gerade geht durch den Schnittpunkt von Gerade und Kreis, da der Winkel zw. Gerade und Kreis ein rechter ist,  Ergebnis ist der Nullpunkt
    'py-n = -((px-m)/(py-n))* (x-m) --> py-n = -((px-m)/(py-n))*x+( px*m / (py -n) ) - (m²/(py-n))
    'Schnittpunkt von Kreis und Gerade, Punkt x,y = x, -1/((px-m)/(py-n))*x+( px*m / (py -n) ) - (m²/(py-n))+n
    'Kreisgleichung y= Wurzel(r² - (x-m)²)+n 
    'Setzt man die Kreisgleichung in die Geradengleichung ein, so erhält man
    'Wurzel(r² - (x-m)²)+n = -1/((px-m)/(py-n))*x+( px*m / (py -n) ) - (m²/(py-n))+n

    Public Function calc_schnittpunkt(ByVal a As Double, ByVal B As Double, ByVal c As Double, _
                                      ByVal m As Double, ByVal n As Double, ByVal r As Double, _
                                      ByRef X1 As Double, ByRef Y1 As Double, ByRef x2 As Double, ByRef y2 As Double) _
                                      As Boolean
        ' https://www.mathelounge.de/119892/wo-liegen-durch-punkte-einer-geraden-kreis-schneidet

        Dim wurzel, wurzel2 As Double
        ' Line a*x + B*y + c = 0 meets circle (m, n, r) twice only when the centre's distance to
        ' the line is strictly below r. A tangent line returns False. a and B must not both be
        ' zero.
        If System.Math.Abs(a * m + B * n + c) / Math.nmWurzel(Math.nmQuadrat(a) + Math.nmQuadrat(B)) < r Then
            wurzel = B * Math.nmWurzel(Math.nmQuadrat(r) * (Math.nmQuadrat(a) + Math.nmQuadrat(B)) - Math.nmQuadrat(a * m + B * n + c))
            wurzel2 = a * Math.nmWurzel(Math.nmQuadrat(r) * (Math.nmQuadrat(a) + Math.nmQuadrat(B)) - Math.nmQuadrat(a * m + B * n + c))
            ' For a=0, B=1, c=0, m=n=0 and r=1: wurzel=1 and wurzel2=0, giving the points (1, 0)
            ' and (-1, 0).
            X1 = (1 / (Math.nmQuadrat(a) + Math.nmQuadrat(B))) * (Math.nmQuadrat(B) * m - a * B * n - a * c + wurzel)
            x2 = (1 / (Math.nmQuadrat(a) + Math.nmQuadrat(B))) * (Math.nmQuadrat(B) * m - a * B * n - a * c - wurzel)
            ' Y1 takes -wurzel2 while X1 takes +wurzel, so each point steps along the line
            ' direction (B, -a). Swapping one sign gives a point off the line.
            Y1 = (1 / (Math.nmQuadrat(a) + Math.nmQuadrat(B))) * (Math.nmQuadrat(a) * n - a * B * m - B * c - wurzel2)
            y2 = (1 / (Math.nmQuadrat(a) + Math.nmQuadrat(B))) * (Math.nmQuadrat(a) * n - a * B * m - B * c + wurzel2)

            calc_schnittpunkt = True
        Else
            ' On False the ByRef outputs keep the values they had.
            calc_schnittpunkt = False
        End If

    End Function
    ''' <summary>
    ''' The outputs come in the order X1, x2, Y1, y2, unlike calc_schnittpunkt's X1, Y1, x2, y2.
    ''' </summary>
    Public Function calc_schnittpunkte(ByVal px As Double, ByVal py As Double, _
                                       ByVal m As Double, ByVal n As Double, ByVal r As Double, _
                                       ByRef X1 As Double, ByRef x2 As Double, ByRef Y1 As Double, _
                                       ByRef y2 As Double) As Boolean
        Dim Gerade_a, Gerade_p, Gerade_q, zwischenwert As Double

        ' Every formula below divides by py - n, so a point level with the centre returns False
        ' before any output is set.
        If py - n = 0 Then
            calc_schnittpunkte = False
            Exit Function
        End If
        ' https://www.topcad-board.de/thema/schnittpunkt-von-kreis-gerade-berechnen.8788/

        ' py-n = m (px-m)/(py-n) (x-m)+r² - m² + (px*m)/(py-n) - ((px-m)/(py-n))²*m² + r²((px-m)/(py-n))²  - r²((px-m)/(py-n))² =  (x-m) ² +  r² - m²  *  ( 1 + ((px-m)/(py-n))²) + x ( m*2 + 2 * (( r² - m² + px*m ) / (py-n) )*((px-m)/(py-n)) )  + m² + ((r²-m²+px*m)/(py-n))² - r² = 0
        'Gerade senkrecht zwischen Punkt PX/PY und Mittelpunkt m/n, die Gerade geht durch den Schnittpunkt von Gerade und Kreis, da der Winkel zw. Gerade und Kreis ein rechter ist,  Ergebnis ist der Nullpunkt
        'py-n = -((px-m)/(py-n))* (x-m) --> py-n = -((px-m)/(py-n))*x+( px*m / (py -n) ) - (m²/(py-n))
        'Schnittpunkt von Kreis und Gerade, Punkt x,y = x, -1/((px-m)/(py-n))*x+( px*m / (py -n) ) - (m²/(py-n))+n
        'Kreisgleichung y= Wurzel(r² - (x-m)²)+n 
        'Setzt man die Kreisgleichung in die Geradengleichung ein, so erhält man
        'Wurzel(r² - (x-m)²)+n = -1/((px-m)/(py-n))*x+( px*m / (py -n) ) - (m²/(py-n))+n

        zwischenwert = Math.nmQuadrat(r)
        ' These are the coefficients of Gerade_a*x² + Gerade_p*x + Gerade_q = 0. Gerade_a is at
        ' least 1, so the division by 2*Gerade_a never divides by zero. For px=0, py=2, m=n=0,
        ' r=1: Gerade_a=1, Gerade_p=0 and Gerade_q=-0.75, giving x=±0.866 and y=0.5.
        Gerade_a = 1 + Math.nmQuadrat((px - m) / (py - n))
        Gerade_p = -(2 * m + 2 * ((zwischenwert - Math.nmQuadrat(m) + px * m) / (py - n)) * ((px - m) / (py - n)))
        Gerade_q = Math.nmQuadrat(m) - zwischenwert + Math.nmQuadrat((zwischenwert - Math.nmQuadrat(m) + px * m) / (py - n))

        If Math.nmQuadrat(Gerade_p) - (4 * Gerade_q * Gerade_a) < 0 Then
            calc_schnittpunkte = False
            Exit Function
        End If

        X1 = (-Gerade_p + Math.nmWurzel(Math.nmQuadrat(Gerade_p) - (4 * Gerade_q * Gerade_a))) / (2 * Gerade_a)
        x2 = (-Gerade_p - Math.nmWurzel(Math.nmQuadrat(Gerade_p) - (4 * Gerade_q * Gerade_a))) / (2 * Gerade_a)

        ' Gerade: y = (r² - (px-m)(x-m))/(py-n) + n
        Y1 = (zwischenwert - (px - m) * (X1 - m)) / (py - n) + n
        ' Both y values come from the line, so they may lie above or below n.
        y2 = (zwischenwert - (px - m) * (x2 - m)) / (py - n) + n

        ' True is returned for every py other than n with a non-negative discriminant.
        calc_schnittpunkte = True
    End Function
End Module
