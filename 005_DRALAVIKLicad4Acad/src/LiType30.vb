' Builds a Pendelstütze solid whose two eye centres lie LiEMass apart: an upper sleeve along Y at
' the origin and a lower one at z = -LiEMass. Between them it stacks a tapered bridge, a nut
' cylinder, the shaft and a mirrored bridge. Each temporary solid is united into PendelstützeNeu
' and disposed right after. The overall length comes from the global LiEMass, which this function
' reads but never sets, so the caller must set it first.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType30

    ''' <summary>
    ''' Pendelstütze in 3D konstruieren und zurückgeben
    ''' </summary>
    ''' <param name="strLiArtikel">VDI/DralaVik Kurzzeichen</param>
    ''' <returns>Solid des Pendelstütze</returns>
    ''' <remarks></remarks>
    Public Function Li30(ByVal strLiArtikel As String) As Solid3d
        Dim Pendelstütze As TYPE30
        Dim punkte(7) As Vector
        Dim PendelstützeNeu, tmpSol As Solid3d

        ' TYPE30 supplies only the cross-section sizes; the overall length is not taken from this
        ' record.
        Pendelstütze = GlobalDbVar.DimDataDb.LiDB_GetType30(strLiArtikel)

        'Hülse
        punkte(0).x = 0
        punkte(0).y = -Pendelstütze.SG / 2
        punkte(0).z = 0
        punkte(1) = punkte(0)
        punkte(1).y = punkte(1).y + Pendelstütze.SG

        PendelstützeNeu = PlaZyl(punkte(0), punkte(1), Pendelstütze.r * 2)

        'Brücken untere
        punkte(0).x = -Pendelstütze.r
        punkte(0).y = -Pendelstütze.SG / 2
        punkte(0).z = 0
        ' The bridge outline is a trapezoid in the plane y = -SG/2. It is 2*r wide at the sleeve
        ' centre (z = 0) and c wide at z = -F, and is extruded by SG so it covers the same Y range
        ' as the sleeve.
        punkte(1).x = -Pendelstütze.c / 2
        punkte(1).y = punkte(0).y
        punkte(1).z = -Pendelstütze.F
        punkte(2) = punkte(1)
        punkte(2).x = punkte(2).x + Pendelstütze.c
        punkte(3) = punkte(0)
        punkte(3).x = punkte(3).x + 2 * Pendelstütze.r
        punkte(4) = punkte(0)
        punkte(4).y = punkte(4).y + Pendelstütze.SG

        tmpSol = PlaSurProj(4, punkte, Pendelstütze.SG)

        Call PendelstützeNeu.BooleanOperation(BooleanOperationType.BoolUnite, tmpSol)
        tmpSol.Dispose()

        'MUTTER
        punkte(0).x = 0
        punkte(0).y = 0
        punkte(0).z = -Pendelstütze.F
        punkte(1) = punkte(0)
        punkte(1).z = punkte(1).z - Pendelstütze.a

        tmpSol = PlaZyl(punkte(0), punkte(1), Pendelstütze.d)

        Call PendelstützeNeu.BooleanOperation(BooleanOperationType.BoolUnite, tmpSol)
        tmpSol.Dispose()

        'Schaft
        punkte(0).x = 0
        punkte(0).y = 0
        punkte(0).z = -Pendelstütze.F - Pendelstütze.a
        punkte(1) = punkte(0)
        ' The shaft stops F short of the lower eye, where the lower bridge begins. For example,
        ' LiEMass 500, F 40 and a 30 give a nut from -40 to -70, a shaft from -70 to -460 and a
        ' lower bridge from -460 to -500.
        punkte(1).z = -GlobalVars.LiEMass + Pendelstütze.F

        tmpSol = PlaZyl(punkte(0), punkte(1), Pendelstütze.B)

        Call PendelstützeNeu.BooleanOperation(BooleanOperationType.BoolUnite, tmpSol)
        tmpSol.Dispose()

        'Brücken unten
        punkte(0).x = -Pendelstütze.r
        punkte(0).y = -Pendelstütze.SG / 2
        punkte(0).z = -GlobalVars.LiEMass
        ' This is the same trapezoid mirrored: its wide 2*r edge sits at the lower eye centre and
        ' its c edge rises F to meet the shaft end.
        punkte(1).x = -Pendelstütze.c / 2
        punkte(1).y = punkte(0).y
        punkte(1).z = punkte(0).z + Pendelstütze.F
        punkte(2) = punkte(1)
        punkte(2).x = punkte(2).x + Pendelstütze.c
        punkte(3) = punkte(0)
        punkte(3).x = punkte(3).x + 2 * Pendelstütze.r
        punkte(4) = punkte(0)
        punkte(4).y = punkte(4).y + Pendelstütze.SG

        tmpSol = PlaSurProj(4, punkte, Pendelstütze.SG)

        Call PendelstützeNeu.BooleanOperation(BooleanOperationType.BoolUnite, tmpSol)
        tmpSol.Dispose()

        'Hülse unten
        punkte(0).x = 0
        punkte(0).y = -Pendelstütze.SG / 2
        punkte(0).z = -GlobalVars.LiEMass
        punkte(1) = punkte(0)
        punkte(1).y = punkte(1).y + Pendelstütze.SG

        tmpSol = PlaZyl(punkte(0), punkte(1), Pendelstütze.r * 2)

        Call PendelstützeNeu.BooleanOperation(BooleanOperationType.BoolUnite, tmpSol)
        tmpSol.Dispose()

        'XDATA Anteil einbauen
        AddXdataToLISEGApart(PendelstützeNeu, strLiArtikel, GlobalVars.LiEMass)

        Li30 = PendelstützeNeu

    End Function
End Module
