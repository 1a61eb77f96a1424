' Builds the 3D solid for a type 78 part from its dimension record and the article width. A
' fourteen-point outline, mirrored about y = 0, is extruded along x by U, and a round piece is
' united on top. On each side of y, a straight channel and a piece built by PlaEckbo are then
' added. E comes from the record only for manual insertion and otherwise from shared state, and
' every tool solid is disposed after its union.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports LiCADCoreB
Imports LiCADLookups

Module LiType78
    Function Li78(ByVal strLiArtikel As String) As Solid3d
        '*****************************************************************************************************
        '3beschreibung:     Type78-Typ bei der DRALAVIK PHP - CAD Bibliothek
        '*****************************************************************************************************
        Dim tYP78 As TYPE78
        Dim i As Integer
        Dim vct(15) As Vector
        Dim solBasic As Solid3d = Nothing
        Dim solQader As Solid3d = Nothing
        'beschreibung das Bauteils ################################################################

        tYP78 = DimDataDb.LiDB_GetType78(strLiArtikel, LiBreiteArtikel)
        If insertPartManual Then
            LiEMass = tYP78.e
        End If
        '             t
        '         11------10,5
        '          )      /
        '  |      )      /
        '  |     )      /   f
        ' U|    )      /
        '  |     9----8      ,____
        ' U2    \      \   j
        '        \      \  ` ( U-U2)/2
        '         6------7 ---
        '         |    |
        '         |    |
        '         5----4
        '            g     Ansicht X
        '
        '      U2    |  U
        '       <---||-|
        '==================
        '|               |
        '==================


        'Vektoren fuer solBasic  *******************************************************************
        vct(0).x = -tYP78.U / 2
        ' The outline lies in the y-z plane at x = -U/2 with its top at z = v - E. Points 0 to 6
        ' run down the -y side and 7 to 13 mirror them at +y; for example point 10 at y = B/2 + F
        ' mirrors point 3 at -B/2 - F.
        vct(0).y = -tYP78.B / 2
        vct(0).z = tYP78.v - LiEMass
        vct(1) = vct(0)
        vct(1).z = vct(0).z - tYP78.j
        vct(2) = vct(1)
        vct(2).y = vct(2).y - tYP78.F
        vct(3) = vct(2)
        vct(3).z = vct(3).z - tYP78.g
        vct(4) = vct(1)
        vct(4).z = vct(4).z - tYP78.g
        vct(5) = vct(0)
        vct(5).z = vct(5).z - tYP78.w
        vct(6).x = vct(0).x
        vct(6).y = -tYP78.O / 2
        vct(6).z = vct(0).z - tYP78.x
        vct(7) = vct(6)
        vct(7).y = vct(7).y + tYP78.O
        vct(8) = vct(5)
        vct(8).y = vct(8).y + tYP78.B
        vct(9) = vct(4)
        vct(9).y = vct(9).y + tYP78.B
        vct(10) = vct(3)
        vct(10).y = vct(10).y + tYP78.B + 2 * tYP78.F
        vct(11) = vct(2)
        vct(11).y = vct(11).y + tYP78.B + 2 * tYP78.F
        vct(12) = vct(1)
        vct(12).y = vct(12).y + tYP78.B
        vct(13) = vct(0)
        vct(13).y = vct(13).y + tYP78.B
        vct(14) = vct(0)
        vct(14).x = vct(14).x + tYP78.U


        ' Count 14 passes points 0 to 13; point 14 only sets the depth, vct(14).x - vct(0).x = U,
        ' so U = 80 extrudes 80.
        solBasic = PlaSurProj(14, vct, vct(14).x - vct(0).x)

        vct(0).x = 0
        vct(0).y = -tYP78.c / 2
        ' The round piece spans y from -c/2 to c/2, centred m/2 + 2 above the top face, with size
        ' argument m.
        vct(0).z = tYP78.v - LiEMass + tYP78.m / 2 + 2
        vct(1) = vct(0)
        vct(1).y = vct(1).y + tYP78.c

        solQader = PlaZyl(vct(0), vct(1), tYP78.m)
        solBasic.BooleanOperation(BooleanOperationType.BoolUnite, solQader)
        solQader.Dispose()


        'zwei  Kanäle(einer  über,  einer  unter  dem  Rohr)
        For i = 0 To 1
            'Vektoren für solQader
            vct(0).x = -tYP78.d / 2
            ' posneg(i) sets the side. The channel starts at the outer edge B/2 + s, drops by h,
            ' steps in by s, and is extruded along x by d.
            vct(0).y = posneg(i) * (tYP78.B / 2 + tYP78.s)
            vct(0).z = 0
            vct(1) = vct(0)
            vct(1).z = vct(1).z - tYP78.h
            vct(2) = vct(1)
            vct(2).y = vct(2).y - posneg(i) * tYP78.s
            vct(3) = vct(2)
            vct(3).z = vct(0).z
            vct(4) = vct(0)
            vct(4).x = vct(4).x + tYP78.d

            solQader = PlaSurProj(4, vct, vct(4).x - vct(0).x)
            solBasic.BooleanOperation(BooleanOperationType.BoolUnite, solQader)
            solQader.Dispose()
            '     |
            '     -> y


            'Vektoren für solQader
            vct(0).x = -tYP78.d / 2
            vct(0).y = posneg(i) * (tYP78.B / 2 + tYP78.s)
            vct(0).z = 0
            vct(1) = vct(0)
            vct(1).y = vct(1).y - tYP78.s * posneg(i)
            vct(2) = vct(1)
            vct(2).x = vct(2).x + tYP78.d
            vct(3) = vct(2)
            vct(3).y = vct(0).y
            ' Pivot for PlaEckbo: y = ±(B/2 + s) ∓ (Ri + s) = ±(B/2 - Ri), at x = z = 0. For
            ' example B = 100, Ri = 30 gives ±20.
            vct(4).y = vct(0).y - posneg(i) * (tYP78.Ri + tYP78.s)
            vct(4).x = 0
            vct(4).z = 0

            ' The flat rectangle of points 0 to 3 at z = 0 goes to PlaEckbo with the pivot,
            ' LiDreh90, and 180 degrees converted to π radians, signed by posneg(i).
            solQader = PlaEckbo(vct, vct(4), LiDreh90, posneg(i) * 180 * (Math.PI / 180))
            solBasic.BooleanOperation(BooleanOperationType.BoolUnite, solQader)
            solQader.Dispose()
        Next

        ' Stores the article, E and width with the solid before returning it.
        xDataFuncs.AddXdataToLISEGApart(solBasic, strLiArtikel, LiEMass, LiBreiteArtikel, -99999)

        Li78 = solBasic

    End Function
End Module
