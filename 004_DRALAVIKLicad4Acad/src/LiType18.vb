' Builds the support-foot solid and two geometry helpers that the support modules in LiType19 also
' use. Li18 reads one TYPE18 record and extrudes a plate profile that is symmetric in y. It then
' unites a lug made by Lasche, a rod reaching down to the shared GlobalVars.LiEMass level and a
' wider collar below that, and bores the collar. Lasche makes a lug whose straight sides are
' tangent to its round eye, using Gamma for the tangent angle. Each tool solid is merged into the
' one result and then disposed.
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Math

''' <summary>
''' ist der fuss/Stützbock
''' </summary>
Module LiType18
    ''' <summary>
    ''' The plate spans z from -W1 down to -W1-h. Every later part is placed by absolute coordinates
    ''' against those two levels and against LiEMass.
    ''' </summary>
    Function Li18(ByVal strLiArtikel As String) As Solid3d
        Dim Typ18Dims As TypeStructs.TYPE18
        Dim I18soild3d As Solid3d
        Dim Vektor(0 To 10) As TypeDefs.Vector
        Dim externalSolid3d As Solid3d

        Typ18Dims = GlobalDbVar.DimDataDb.LiDB_GetType18(strLiArtikel)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Scheibe mit Bohrungen des Fusses
        ' vorzeichen x und y positiv unten links hoch dann rechts hoch aufs h
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Vektor(0).x = -Typ18Dims.B_G / 2
        Vektor(0).y = -Typ18Dims.L / 2
        Vektor(0).z = -Typ18Dims.W1

        Vektor(2) = Vektor(0)
        Vektor(2).y = -Typ18Dims.A / 2
        Vektor(2).z = Vektor(0).z - Typ18Dims.O

        ' Point 1 moves GRADE inward from point 2. For example, with A=60 and GRADE=5, point 1 is
        ' at y=-25 and its mirror, point 8, is at y=+25.
        Vektor(1) = Vektor(2)
        Vektor(1).y = Vektor(2).y + Typ18Dims.GRADE

        Vektor(3) = Vektor(2)
        Vektor(3).z = Vektor(2).z - Typ18Dims.k1

        Vektor(4) = Vektor(3)
        Vektor(4).y = -Typ18Dims.x / 2
        Vektor(4).z = Vektor(0).z - Typ18Dims.h

        Vektor(5) = Vektor(4)
        Vektor(5).y = Vektor(4).y + Typ18Dims.x

        Vektor(6) = Vektor(3)
        Vektor(6).y = Vektor(3).y + Typ18Dims.A

        Vektor(7) = Vektor(2)
        Vektor(7).y = Vektor(2).y + Typ18Dims.A

        Vektor(8) = Vektor(7)
        Vektor(8).y = Vektor(7).y - Typ18Dims.GRADE


        Vektor(9) = Vektor(0)
        Vektor(9).y = Vektor(0).y + Typ18Dims.L
        ' Ten points are passed, so indices 0 to 9 make the outline in array order, extruded over
        ' B_G. Vektor(10) is not part of it.
        I18soild3d = CType(Draw3Dobjects.PlaSurProj(10, Vektor, Typ18Dims.B_G), Solid3d)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Lasche unten am Typ18Dims
        externalSolid3d = Lasche(Typ18Dims.la_B, Typ18Dims.W1, Typ18Dims.R, Typ18Dims.s, Typ18Dims.d3)
        ' Lasche was called with E=W1, so the lug's straight base edge lies at z=-W1 on the
        ' plate's top face, with its eye centred on the origin.
        I18soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' bohrung für die schraube
        Vektor(0).x = 0.0  'Bohrungwert
        Vektor(0).y = 0.0  'Bohrungwert
        Vektor(0).z = -Typ18Dims.W1 - Typ18Dims.h

        Vektor(1) = Vektor(0)
        Vektor(1).z = -GlobalVars.LiEMass  'Länge
        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Vektor(0), Vektor(1), Typ18Dims.smp_B2), Solid3d)
        I18soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Vektor(0).x = 0.0  'Bohrungwert
        Vektor(0).y = 0.0  'Bohrungwert
        Vektor(0).z = -GlobalVars.LiEMass  'Länge

        Vektor(1) = Vektor(0)
        Vektor(1).z = -GlobalVars.LiEMass - Typ18Dims.X1 'Länge

        ' 2·sm_SW/√3 is the corner-to-corner width of a regular hexagon whose flat-to-flat width
        ' is sm_SW. For example, 24 gives about 27.71. The collar spans -LiEMass down to
        ' -LiEMass-X1.
        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Vektor(0), Vektor(1), 2 * Typ18Dims.sm_SW / Sqrt(3)), Solid3d)
        I18soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Vektor(0), Vektor(1), Typ18Dims.d2), Solid3d)
        ' The subtraction comes after the collar is united, over the same z span, so the d2 bore
        ' cuts through the collar rather than being filled back in.
        I18soild3d.BooleanOperation(BooleanOperationType.BoolSubtract, externalSolid3d)
        externalSolid3d.Dispose()

        Li18 = I18soild3d
    End Function

    ''' <summary>
    ''' Builds a lug of width C and thickness s. The base edge is at z=-E, the eye of radius R is
    ''' centred on the origin, and there is an optional hole of diameter d. The outline lies in the
    ''' plane y=-s/2 and is extruded over s.
    ''' </summary>
    Function Lasche(ByVal C As Double, _
                    ByVal E As Double, _
                    ByVal R As Double, _
                    ByVal s As Double, _
                    ByVal d As Double) As Solid3d
        Dim Line3d(0 To 5) As TypeDefs.Vector
        Dim alpha As Double
        Dim I18soild3d As Solid3d
        Dim externalSolid3d As Solid3d

        ' Gamma gives the angle at which the line from each base corner touches the eye circle.
        ' For example, with R=10, C=30 and E=20: c=25 and alpha≈0.232 rad, so point 1 is at
        ' x≈-9.73, z≈2.30, and that radius is perpendicular to the side edge.
        alpha = Gamma(R, C / 2, E)
        Line3d(0).x = -C / 2
        Line3d(0).y = -s / 2
        Line3d(0).z = -E

        Line3d(1) = Line3d(0)
        Line3d(1).x = -(R * Cos(alpha))
        Line3d(1).z = (R * Sin((alpha)))

        Line3d(2) = Line3d(1)
        Line3d(2).x = -Line3d(2).x

        Line3d(3) = Line3d(0)
        Line3d(3).x = -Line3d(3).x

        ' Four points are passed, forming a trapezoid from the base corners to the two tangent
        ' points.
        I18soild3d = CType(Draw3Dobjects.PlaSurProj(4, Line3d, s), Solid3d)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Line3d(0).x = 0.0  'Bohrungwert
        Line3d(0).y = -s / 2 'Bohrungwert
        Line3d(0).z = 0.0  'Bohrungwert

        Line3d(1) = Line3d(0)
        Line3d(1).y = -Line3d(1).y  'Bohrungwert

        ' The boss has diameter 2R, so its rim passes through points 1 and 2 and blends with the
        ' tangent sides.
        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), 2 * R), Solid3d) 'Bohrungwert
        I18soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If d > 0 Then
            externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), d), Solid3d)
            I18soild3d.BooleanOperation(BooleanOperationType.BoolSubtract, externalSolid3d)
            externalSolid3d.Dispose()
        End If
        Lasche = I18soild3d
    End Function
    ''' <summary>
    ''' winkel im bogenmass
    ''' </summary>
    ''' <param name="R">Radius</param>
    ''' <param name="x">Kathete</param>
    ''' <param name="y">Kathete</param>
    ''' <returns>winkel im bogenmass</returns>
    Function Gamma(ByVal R As Double, ByVal x As Double, ByVal y As Double) As Double
        Dim alpha As Double
        Dim c As Double
        Dim beta As Double

        ' Atan2 is given (x, y), so alpha is measured from the z axis toward the corner. Acos
        ' needs R no greater than the corner distance c; otherwise it yields NaN and the lug
        ' points are undefined.
        alpha = Atan2(x, y)
        c = System.Math.Sqrt(x ^ 2 + y ^ 2) ' Hypotenuse
        beta = ACos(R / c)
        Gamma = alpha + beta - PI / 2
    End Function
    Function Degree(ByVal rad As Double) As Double
        ' Converts radians to degrees, e.g. PI/2 gives 90.
        Degree = rad * (180 / PI)
    End Function

End Module
