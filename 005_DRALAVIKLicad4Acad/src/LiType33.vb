' Builds the Augenlasche as one solid from three pieces: a bushing cylinder sized by d hanging
' from the origin, a tapered bracket, and a lug eye whose axis runs along Y at z = -LiEMass. The
' pieces are united into Augenlasche, and the article code with LiEMass is stored as xdata.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType33

    ''' <summary>
    ''' Augenlasche in 3D konstruieren und zurückgeben
    ''' </summary>
    ''' <param name="strLiArtikel">VDI/DralaVik Kurzzeichen</param>
    ''' <returns>Solid der Augenlasche</returns>
    ''' <remarks></remarks>
    Public Function Li33(ByVal strLiArtikel As String) As Solid3d

        Dim Augla As TYPE33
        Dim punkte(4) As Vector
        Dim Augenlasche As Solid3d
        Dim tmpSol As Solid3d

        Augla = GlobalDbVar.DimDataDb.LiDB_GetType33(strLiArtikel)

        If GlobalVars.insertPartManual Then
            ' For manual insertion, the length comes from the entered width LiBreiteEing rather
            ' than from the TYPE33 record. Otherwise the global LiEMass must already be set by the
            ' caller.
            GlobalVars.LiEMass = GlobalVars.LiBreiteEing
        End If

        'Buchse
        punkte(0).x = 0
        punkte(0).y = 0
        punkte(0).z = 0
        punkte(1) = punkte(0)
        ' The bushing ends F above the eye centre, where the bracket begins. For example, LiEMass
        ' 200 and F 30 give a bushing from 0 to -170 and a bracket from -170 to -200.
        punkte(1).z = -GlobalVars.LiEMass + Augla.F

        Augenlasche = PlaZyl(punkte(0), punkte(1), Augla.d)

        'Bügel
        punkte(0).x = -Augla.r
        punkte(0).y = -Augla.SG / 2
        punkte(0).z = -GlobalVars.LiEMass
        ' The bracket is a trapezoid 2*r wide at the eye centre and c wide F higher, extruded by
        ' SG to match the eye's Y span.
        punkte(1).x = -Augla.c / 2
        punkte(1).y = punkte(0).y
        punkte(1).z = punkte(0).z + Augla.F
        punkte(2) = punkte(1)
        punkte(2).x = punkte(2).x + Augla.c
        punkte(3) = punkte(0)
        punkte(3).x = punkte(3).x + 2 * Augla.r
        punkte(4) = punkte(0)
        punkte(4).y = punkte(4).y + Augla.SG

        tmpSol = PlaSurProj(4, punkte, Augla.SG)

        Call Augenlasche.BooleanOperation(BooleanOperationType.BoolUnite, tmpSol) 'Henkel
        tmpSol.Dispose()

        'Lagerauge
        punkte(0).x = 0
        punkte(0).y = -Augla.SG / 2
        punkte(0).z = -GlobalVars.LiEMass
        punkte(1) = punkte(0)
        punkte(1).y = punkte(1).y + Augla.SG

        tmpSol = PlaZyl(punkte(0), punkte(1), 2 * Augla.r)

        Call Augenlasche.BooleanOperation(BooleanOperationType.BoolUnite, tmpSol) 'Lagerauge
        tmpSol.Dispose()

        'XDATA Anteil einbauen
        AddXdataToLISEGApart(Augenlasche, strLiArtikel, GlobalVars.LiEMass)

        Li33 = Augenlasche

    End Function

End Module
