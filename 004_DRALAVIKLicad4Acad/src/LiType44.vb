' Builds one AutoCAD Solid3d for a type 44 part from an article string. Li44 picks one of two
' builders by the fifth character, then tags the finished solid with extended data. Each builder
' reads its dimension record from DimDataDb and builds outlines with Draw2dFuncs or corner points
' for Draw3Dobjects. It turns them into solids and unites every piece into one accumulator solid,
' disposing each tool solid right after the union. The globals LiRohrDM, LiDreh90 and, in the
' standard builder, LiEMass shape the geometry; with insertPartManual set, the builders first
' overwrite them from the database. The vecCoord arrays are reused scratch points, so several
' steps rely on values left there by the step before.
Imports CALCULATION = DRALAVIK.Licad4Acad.Math
Imports UTILITIES = DRALAVIK.Licad4Acad.Utils

''' <summary>
''' The class LiType44
''' </summary>
Friend Module LiType44
    Public Function Li44(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim returnSolid As Autodesk.AutoCAD.DatabaseServices.Solid3d
        ' An article whose fifth character is "5" goes to Li_44_5. A string shorter than five
        ' characters makes Mid return an empty string, so it falls through to Li_44_standard.
        If Mid(strLiArtikel, 5, 1) = "5" Then
            returnSolid = Li_44_5(strLiArtikel)
        Else
            returnSolid = Li_44_standard(strLiArtikel)
        End If

        ' Extended data is written only after either builder has finished, with -99999 passed for
        ' all three numeric arguments.
        xDataFuncs.AddXdataToLISEGApart(returnSolid, strLiArtikel, -99999, -99999, -99999)

        Return returnSolid
    End Function

    Public Function Li_44_5(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim Teil As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim Teil1 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim Teil11 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim tmpSol As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim DimDaten As TypeStructs.TYPE44_5

        DimDaten = DimDataDb.LiDB_GetType44_5(strLiArtikel)
        ' On manual insertion the rotation flag is cleared and the pipe diameter is looked up from
        ' the clamp number. Otherwise LiRohrDM keeps the caller's value, and the middle piece and
        ' half ring below are sized from it.
        If insertPartManual Then
            LiDreh90 = 0
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If

        Dim Radius, phi, posneg, y, Winkel, Winkel2 As Double
        Dim Count As Integer
        Dim vecCoord(15) As TypeDefs.Vector
        Dim edges() As Autodesk.AutoCAD.DatabaseServices.Entity

        ' This local posneg holds C4, the console's extent along x. It is separate from
        ' UTILITIES.posneg, which this function always calls qualified.
        posneg = DimDaten.C4
        edges = New Autodesk.AutoCAD.DatabaseServices.Entity(3) {}
        ' Das Plattenteil bis b1, 2 x

        For Count = 0 To 1
            ' Radius of the circle through a chord of length a1 with rise b1 - D1: ((a1/2)² + h²)
            ' / (2h). For example, a1 = 100 and b1 - D1 = 10 give (2500 + 100) / 20 = 130. If b1
            ' equals D1, this divides by zero.
            Radius = (CALCULATION.nmQuadrat(DimDaten.a1 / 2) + CALCULATION.nmQuadrat(DimDaten.b1 - DimDaten.D1)) / (2 * (DimDaten.b1 - DimDaten.D1))
            ' Half the arc's opening angle. In the example, Asin(50/130) ≈ 0.395 rad, so the arc
            ' ends lie a1/2 to each side and Radius·cos(Winkel) = 120 above the centre.
            Winkel = System.Math.Asin(DimDaten.a1 / (2 * Radius))
            vecCoord(0).x = 0
            vecCoord(0).y = 0
            ' The centre sits Radius below the plate top at -k1 + b1. The arc ends therefore land
            ' at height -k1 + D1, exactly where the side lines start, and the four edges form a
            ' closed outline.
            vecCoord(0).z = 0 - DimDaten.k1 + DimDaten.b1 - Radius
            edges(0) = Draw2dFuncs.CreateArc(vecCoord(0), Radius, System.Math.PI / 2 - Winkel, System.Math.PI / 2 + Winkel, "X")

            ' The three lines run down the side at y = a1/2 to -k1, across the bottom, and back up
            ' at y = -a1/2 to meet the arc's other end.
            vecCoord(1).x = 0
            vecCoord(1).y = 1 / 2 * DimDaten.a1
            vecCoord(1).z = 0 - DimDaten.k1 + DimDaten.D1

            vecCoord(2) = vecCoord(1)
            vecCoord(2).z = 0 - DimDaten.k1
            edges(1) = Draw2dFuncs.CreateLine(vecCoord(1), vecCoord(2), "X")

            vecCoord(1) = vecCoord(2)
            vecCoord(2).y = vecCoord(2).y - DimDaten.a1
            edges(2) = Draw2dFuncs.CreateLine(vecCoord(1), vecCoord(2), "X")

            vecCoord(1) = vecCoord(2)
            vecCoord(2).z = vecCoord(2).z + DimDaten.D1
            edges(3) = Draw2dFuncs.CreateLine(vecCoord(1), vecCoord(2), "X")

            vecCoord(1) = vecCoord(2)
            vecCoord(1).x = DimDaten.s
            ' The same posneg(Count) factor scales both the extrusion depth s and the n2/2 shift
            ' along x, so each pass places its plate with a single factor.
            phi = UTILITIES.posneg(Count) * DimDaten.s
            Teil = Draw3Dobjects.PlaSurProjFromFaceDef(edges, phi, "YZ")
            TransformObjFuncs.MoveObject(Teil, UTILITIES.posneg(Count) * 1 / 2 * DimDaten.n2, 0, 0)
            ' The first plate becomes the accumulator. Every later solid is united into Teil1 and
            ' then disposed, since only Teil1 is returned.
            If Teil1 Is Nothing Then
                Teil1 = Teil
            Else
                Teil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil)
                Teil.Dispose()
            End If
        Next

        '   Die Buchsen B4 in der Linienplatte bohren

        vecCoord(0).x = -1 / 2 * DimDaten.n2 - DimDaten.s - 3 / 2 * DimDaten.DB4
        vecCoord(0).y = 0
        vecCoord(0).z = 0
        vecCoord(1) = vecCoord(0)
        vecCoord(1).x = -vecCoord(1).x
        vecCoord(2).x = 0
        ' Bushing centres sit Q1 inside the plate edge at ±a1/2, at height -k1 + U1.
        y = 1 / 2 * DimDaten.a1 - DimDaten.Q1
        vecCoord(2).z = 0 - DimDaten.k1 + DimDaten.U1

        For Count = 0 To 1
            vecCoord(2).y = UTILITIES.posneg(Count) * y
            Teil = Draw3Dobjects.PlaZyl(vecCoord(0), vecCoord(1), DimDaten.DB4)
            TransformObjFuncs.MoveObject(Teil, vecCoord(2).x, vecCoord(2).y, vecCoord(2).z)
            Teil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil)
            Teil.Dispose()
        Next

        ' Die Buchse C1 unten in der Linienplatte bohren (oder doch nur als Reiner Kreis ?)


        vecCoord(2).x = 0
        ' The cylinder end points left in vecCoord(0) and vecCoord(1) by the previous step are
        ' reused, so only the y offset changes, to ±C1/2.
        y = 1 / 2 * DimDaten.C1
        vecCoord(2).z = 0 - DimDaten.k1 + DimDaten.U1
        For Count = 0 To 1
            vecCoord(2).y = UTILITIES.posneg(Count) * y
            Teil = Draw3Dobjects.PlaZyl(vecCoord(0), vecCoord(1), DimDaten.DB4)
            TransformObjFuncs.MoveObject(Teil, vecCoord(2).x, vecCoord(2).y, vecCoord(2).z)
            Teil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil)
            Teil.Dispose()
        Next

        ' Jetzt die Schrauben C3 durch die Linienplatte bohren
        vecCoord(0).x = -1 / 2 * DimDaten.n2
        vecCoord(0).y = -1 / 2 * DimDaten.s2
        vecCoord(0).z = -1 / 2 * DimDaten.b3
        vecCoord(1) = vecCoord(0)
        vecCoord(1).x = vecCoord(1).x + DimDaten.n2
        vecCoord(2) = vecCoord(1)
        vecCoord(2).y = vecCoord(2).y + DimDaten.s2
        vecCoord(3) = vecCoord(2)
        vecCoord(3).x = vecCoord(3).x - DimDaten.n2
        vecCoord(4) = vecCoord(0)
        vecCoord(4).z = vecCoord(4).z + DimDaten.b3
        vecCoord(15).x = 0
        ' The outer pair of boxes sits at ±(G1 + s2)/2 and the inner pair at ±((G1 - s2)/2 - f1).
        ' For example, G1 = 80, s2 = 10 and f1 = 5 give ±45 and ±30.
        y = 1 / 2 * (DimDaten.G1 + DimDaten.s2)
        vecCoord(15).z = 0 - DimDaten.k1 + DimDaten.U1

        For Count = 0 To 1
            vecCoord(15).y = UTILITIES.posneg(Count) * y
            Teil = Draw3Dobjects.PlaSurProj(4, vecCoord, vecCoord(4).z - vecCoord(0).z)
            TransformObjFuncs.MoveObject(Teil, vecCoord(15).x, vecCoord(15).y, vecCoord(15).z)
            Teil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil)
            Teil.Dispose()
        Next

        vecCoord(15).x = 0
        ' The corner points from the previous loop are reused unchanged; only the y offset
        ' differs.
        y = 1 / 2 * (DimDaten.G1 - DimDaten.s2) - DimDaten.f1
        vecCoord(15).z = 0 - DimDaten.k1 + DimDaten.U1

        For Count = 0 To 1
            vecCoord(15).y = UTILITIES.posneg(Count) * y
            Teil = Draw3Dobjects.PlaSurProj(4, vecCoord, vecCoord(4).z - vecCoord(0).z)
            TransformObjFuncs.MoveObject(Teil, vecCoord(15).x, vecCoord(15).y, vecCoord(15).z)
            Teil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil)
            Teil.Dispose()
        Next
        ' Jetzt die Ausschnitte auf der x-y-Seite in der Mitte bohren
        vecCoord(0).x = -1 / 2 * DimDaten.n2
        ' A single box of n2 by s1 by B2, centred on the origin, is united without any shift.
        vecCoord(0).y = -1 / 2 * DimDaten.s1
        vecCoord(0).z = -1 / 2 * DimDaten.B2
        vecCoord(1) = vecCoord(0)
        vecCoord(1).x = vecCoord(1).x + DimDaten.n2
        vecCoord(2) = vecCoord(1)
        vecCoord(2).y = vecCoord(2).y + DimDaten.s1
        vecCoord(3) = vecCoord(2)
        vecCoord(3).x = vecCoord(3).x - DimDaten.n2
        vecCoord(4) = vecCoord(0)
        vecCoord(4).z = vecCoord(4).z + DimDaten.B2
        Teil = Draw3Dobjects.PlaSurProj(4, vecCoord, vecCoord(4).z - vecCoord(0).z)
        Teil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil)
        Teil.Dispose()
        '
        ' Das Mittelstück erstellen
        ' Kreisauschnitt aus der y-z-Seite ausstanzen
        ReDim edges(5)
        ' Six lines at fixed y = -LiRohrDM/2 - t start at base height z0 = -k1 + U1 - e4 + f4 and
        ' x = -B4/2. The outline slants in to x = -C4/2, steps up D4 to z0 + e4, and crosses C4.
        ' It then steps down, slants back out to x = B4/2 at z0, and closes along the base.
        vecCoord(0).x = -1 / 2 * DimDaten.B4
        vecCoord(0).y = -1 / 2 * LiRohrDM - DimDaten.t
        vecCoord(0).z = 0 - DimDaten.k1 + DimDaten.U1 - DimDaten.e4 + DimDaten.f4
        vecCoord(1) = vecCoord(0)
        vecCoord(1).x = -1 / 2 * DimDaten.C4
        vecCoord(1).z = vecCoord(1).z + DimDaten.e4 - DimDaten.D4
        edges(0) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).z = vecCoord(1).z + DimDaten.D4
        edges(1) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).x = vecCoord(1).x + DimDaten.C4
        edges(2) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).z = vecCoord(1).z - DimDaten.D4
        edges(3) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).x = 1 / 2 * DimDaten.B4
        vecCoord(1).z = vecCoord(1).z + DimDaten.D4 - DimDaten.e4
        edges(4) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).x = -1 / 2 * DimDaten.B4
        edges(5) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")
        vecCoord(1) = vecCoord(0)
        vecCoord(1).y = vecCoord(1).y + DimDaten.t
        phi = DimDaten.t
        ' The outline is extruded by depth t. A clone turned by π about Z gives the matching piece
        ' on the opposite side of the pipe, and both are united before being disposed.
        Teil11 = Draw3Dobjects.PlaSurProjFromFaceDef(edges, phi, "YZ")
        tmpSol = Teil11.Clone

        TransformObjFuncs.RotateObjectAboutZ(tmpSol, System.Math.PI)
        Teil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil11)
        Teil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, tmpSol)
        Teil11.Dispose()
        tmpSol.Dispose()
        ' Teil mit Plattenteil um 180 drehen
        ReDim edges(7)
        ' Centre of both pipe arcs, on the profile plane x = -B4/2 at height -e.
        vecCoord(10).x = -DimDaten.B4 / 2
        vecCoord(10).y = 0
        vecCoord(10).z = 0 - DimDaten.e

        vecCoord(11) = vecCoord(10)
        vecCoord(11).x = DimDaten.B4 / 2
        vecCoord(0).x = vecCoord(10).x
        vecCoord(0).y = -LiRohrDM / 2 - DimDaten.t
        vecCoord(0).z = DimDaten.f4 - DimDaten.e4
        ' The legs end at z0, the same base height used by the middle piece's outline, so the half
        ' ring meets that piece.
        vecCoord(0).z = 0 - DimDaten.k1 + DimDaten.U1 - DimDaten.e4 + DimDaten.f4

        ' The eight edges trace a closed half ring of wall t around a pipe of radius LiRohrDM/2.
        ' In order, they are: a step t, the inner leg down to -e, the inner arc from π to 2π, the
        ' far inner leg up to z0, a step t outward, the outer leg down, the outer arc of radius
        ' LiRohrDM/2 + t, and the last leg back up to the start.
        vecCoord(1) = vecCoord(0)
        vecCoord(1).y = vecCoord(1).y + DimDaten.t
        edges(0) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).z = vecCoord(10).z
        edges(1) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")
        edges(2) = Draw2dFuncs.CreateArc(vecCoord(10), LiRohrDM / 2, System.Math.PI, 2 * System.Math.PI, "X")
        vecCoord(0) = vecCoord(1)
        ' Negating y jumps to the far end of the inner arc, since an arc of radius LiRohrDM/2
        ' about y = 0 ends at y = ±LiRohrDM/2.
        vecCoord(0).y = -vecCoord(0).y
        vecCoord(1) = vecCoord(0)
        vecCoord(1).z = 0 - DimDaten.k1 + DimDaten.U1 - DimDaten.e4 + DimDaten.f4
        edges(3) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")
        vecCoord(0) = vecCoord(1)
        vecCoord(1).y = vecCoord(1).y + DimDaten.t
        edges(4) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).z = vecCoord(10).z
        edges(5) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        edges(6) = Draw2dFuncs.CreateArc(vecCoord(10), LiRohrDM / 2 + DimDaten.t, System.Math.PI, 2 * System.Math.PI, "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(0).y = -vecCoord(0).y
        vecCoord(1) = vecCoord(0)
        vecCoord(1).z = 0 - DimDaten.k1 + DimDaten.U1 - DimDaten.e4 + DimDaten.f4
        edges(7) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        Teil = Draw3Dobjects.PlaSurProjFromFaceDef(edges, DimDaten.B4, "YZ")
        Teil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil)
        Teil.Dispose()

        ' Die eigentliche Konsole erstellen und unten rechts anfügen
        ReDim edges(11)
        ' Winkel2 first holds the height C5 + D5 - E5 - s3 of the slanted run, and Winkel is the
        ' slant angle from atan2 of (A5 + f5)/2 against it. Winkel2 is then reused as the offset
        ' s3·sin(Winkel). For example, A5 = 100, f5 = 40, C5 = 80, D5 = 20, E5 = 10 and s3 = 5
        ' give height 85, Winkel = atan2(70, 85) ≈ 0.689 rad, and offset ≈ 3.18.
        Winkel2 = DimDaten.C5 + DimDaten.D5 - DimDaten.E5 - DimDaten.s3
        Winkel = System.Math.Atan2((DimDaten.A5 + DimDaten.f5) / 2, Winkel2)
        Winkel2 = DimDaten.s3 * System.Math.Sin(Winkel)
        ' The console outline lies in the plane x = -C4/2 and is extruded later by posneg, which
        ' equals C4.
        vecCoord(0).x = -1 / 2 * posneg
        ' The outer contour starts at the shoulder y = -A5/2 - s3, height D5. It drops, slants to
        ' the bottom at -C5 (widened by the offset), crosses, and climbs symmetrically to A5/2 +
        ' s3. The inner contour returns s3 inside it, with its bottom at -C5 + s3, forming a
        ' trough with wall s3.
        vecCoord(0).y = -1 / 2 * DimDaten.A5 - DimDaten.s3
        vecCoord(0).z = DimDaten.D5
        vecCoord(1).x = vecCoord(0).x
        vecCoord(1).y = vecCoord(0).y
        vecCoord(1).z = vecCoord(0).z - DimDaten.E5 - Winkel2
        edges(0) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).y = -1 / 2 * DimDaten.f5 - Winkel2
        vecCoord(1).z = -DimDaten.C5
        edges(1) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).y = 1 / 2 * DimDaten.f5 + Winkel2
        edges(2) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).y = 1 / 2 * DimDaten.A5 + DimDaten.s3
        vecCoord(1).z = DimDaten.D5 - DimDaten.E5 - Winkel2
        edges(3) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).z = DimDaten.D5
        edges(4) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).y = vecCoord(1).y - DimDaten.s3
        edges(5) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).z = vecCoord(1).z - DimDaten.E5
        edges(6) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).y = 1 / 2 * DimDaten.f5
        vecCoord(1).z = -DimDaten.C5 + DimDaten.s3
        edges(7) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).y = -1 / 2 * DimDaten.f5
        edges(8) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).y = -1 / 2 * DimDaten.A5
        vecCoord(1).z = DimDaten.D5 - DimDaten.E5
        edges(9) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).z = DimDaten.D5
        edges(10) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")

        vecCoord(0) = vecCoord(1)
        vecCoord(1).y = vecCoord(1).y - DimDaten.s3
        edges(11) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "X")
        Teil = Draw3Dobjects.PlaSurProjFromFaceDef(edges, posneg, "YZ")

        Teil1.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil)
        Teil.Dispose()


        ' Assigning the function name sets the return value, the solid united from every piece
        ' above; Li44 then adds the extended data.
        Li_44_5 = Teil1

    End Function

    Public Function Li_44_standard(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim TeilSRes As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim TmpSol As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim DimDaten As TypeStructs.TYPE44

        DimDaten = DimDataDb.LiDB_GetType44(strLiArtikel)
        ' On manual insertion, LiEMass and the pipe diameter come from the record's e and DA.
        ' Otherwise both globals keep the caller's values.
        If insertPartManual Then
            LiEMass = DimDaten.e
            LiDreh90 = 0
            LiRohrDM = DimDaten.DA
        End If
        ' a and c grow by half the difference between the actual pipe diameter and the record's
        ' DA. For example, DA = 100 with LiRohrDM = 120 adds 10 to each; in manual mode the
        ' difference is zero.
        DimDaten.a = DimDaten.a + (LiRohrDM - DimDaten.DA) / 2
        DimDaten.c = DimDaten.c + (LiRohrDM - DimDaten.DA) / 2

        Dim a1, r, e, phi As Double
        Dim i_wi As Integer
        Dim vecCoord(15) As TypeDefs.Vector

        ' Iso-Spannplatte platzieren
        vecCoord(0).x = 0
        ' A cylinder along y of depth s and size BE - 2t, centred on the origin, starts the
        ' accumulator TeilSRes.
        vecCoord(0).y = -1 / 2 * DimDaten.s
        vecCoord(0).z = 0
        vecCoord(1) = vecCoord(0)
        vecCoord(1).y = vecCoord(1).y + DimDaten.s
        TeilSRes = Draw3Dobjects.PlaZyl(vecCoord(0), vecCoord(1), DimDaten.BE - 2 * DimDaten.t)
        ' Die Grundplatte erstellen und bohren (Schraubenlöcher)
        vecCoord(0).x = -1 / 2 * (DimDaten.BE - 2 * DimDaten.t)
        vecCoord(1) = vecCoord(0)
        vecCoord(1).x = vecCoord(1).x + (DimDaten.BE - 2 * DimDaten.t)

        vecCoord(2) = vecCoord(1)
        vecCoord(2).y = vecCoord(2).y + DimDaten.s
        vecCoord(3) = vecCoord(2)
        vecCoord(3).x = vecCoord(0).x
        vecCoord(4) = vecCoord(0)
        vecCoord(4).z = vecCoord(0).z - LiEMass + DimDaten.c + DimDaten.B

        TmpSol = Draw3Dobjects.PlaSurProj(4, vecCoord, -LiEMass + DimDaten.c + DimDaten.B)
        TeilSRes.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, TmpSol)
        TmpSol.Dispose()

        ' Jetzt die äußeren Schraubenlöcher bohren
        vecCoord(0).x = -1 / 2 * DimDaten.BE
        vecCoord(0).y = -1 / 2 * DimDaten.h
        vecCoord(0).z = -LiEMass + DimDaten.c + DimDaten.B
        vecCoord(1).x = vecCoord(0).x
        vecCoord(1).y = -1 / 2 * DimDaten.a
        vecCoord(1).z = -LiEMass + DimDaten.c + DimDaten.d
        vecCoord(2) = vecCoord(1)
        vecCoord(2).z = vecCoord(1).z - DimDaten.d
        vecCoord(14).x = 0
        vecCoord(14).y = 0
        vecCoord(14).z = -LiEMass

        ' Die innere Bohrung herstellen.
        e = System.Math.Acos(DimDaten.c / (LiRohrDM / 2))
        a1 = e / 4
        r = LiRohrDM / 2 / System.Math.Cos(a1)
        phi = System.Math.PI / 2 + e

        ' Points 3 and 8 lie on the circle itself at angles π/2 ± e, i.e. at height -LiEMass + c,
        ' the same as points 2 and 9. With the example values they sit at y = ∓40.
        vecCoord(3).x = vecCoord(0).x
        vecCoord(3).y = vecCoord(14).y + LiRohrDM / 2 * System.Math.Cos(phi)
        vecCoord(3).z = vecCoord(14).z + LiRohrDM / 2 * System.Math.Sin(phi)

        vecCoord(4).x = vecCoord(0).x
        vecCoord(4).y = vecCoord(14).y + r * System.Math.Cos(phi - a1)
        vecCoord(4).z = vecCoord(14).z + r * System.Math.Sin(phi - a1)

        vecCoord(5).x = vecCoord(0).x
        vecCoord(5).y = vecCoord(14).y + r * System.Math.Cos(phi - 3 * a1)
        vecCoord(5).z = vecCoord(14).z + r * System.Math.Sin(phi - 3 * a1)

        vecCoord(6).x = vecCoord(0).x
        vecCoord(6).y = vecCoord(14).y + r * System.Math.Cos(phi - 5 * a1)
        vecCoord(6).z = vecCoord(14).z + r * System.Math.Sin(phi - 5 * a1)

        vecCoord(7).x = vecCoord(0).x
        vecCoord(7).y = vecCoord(14).y + r * System.Math.Cos(phi - (7 * a1))
        vecCoord(7).z = vecCoord(14).z + r * System.Math.Sin(phi - (7 * a1))

        vecCoord(8).x = vecCoord(0).x
        vecCoord(8).y = vecCoord(14).y + LiRohrDM / 2 * System.Math.Cos(System.Math.PI / 2 - e)
        vecCoord(8).z = vecCoord(14).z + LiRohrDM / 2 * System.Math.Sin(System.Math.PI / 2 - e)


        ' Points 9 to 11 mirror points 2, 1 and 0 across y = 0 by adding a and h to their negative
        ' y values.
        vecCoord(9) = vecCoord(2)
        vecCoord(9).y = vecCoord(2).y + DimDaten.a
        vecCoord(10) = vecCoord(1)
        vecCoord(10).y = vecCoord(1).y + DimDaten.a
        vecCoord(11) = vecCoord(0)
        vecCoord(11).y = vecCoord(0).y + DimDaten.h
        vecCoord(12) = vecCoord(0)
        ' vecCoord(12) is point 0 shifted BE along x, matching the depth BE passed with it, just
        ' as vecCoord(4) matched the depth in the four-point calls.
        vecCoord(12).x = vecCoord(0).x + DimDaten.BE

        TmpSol = Draw3Dobjects.PlaSurProj(12, vecCoord, DimDaten.BE)

        TeilSRes.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, TmpSol)
        TmpSol.Dispose()

        For i_wi = 0 To 1
            ' GT = 0 adds a round cylinder of size D1 beside the pipe at y = ±(LiRohrDM/2 + D1/2),
            ' running down by c from height -LiEMass + c. Any other GT adds a box over the same
            ' heights instead, spanning BE along x and D1 wide from the pipe wall. posneg(i_wi)
            ' picks the side for each pass.
            If DimDaten.GT = 0 Then
                ' Iso-Spannplatte platzieren
                vecCoord(0).x = 0
                vecCoord(0).y = -(LiRohrDM / 2 + DimDaten.D1 / 2) * posneg(i_wi)
                vecCoord(0).z = -LiEMass + DimDaten.c
                vecCoord(1) = vecCoord(0)
                vecCoord(1).z = vecCoord(0).z - DimDaten.c
                TmpSol = Draw3Dobjects.PlaZyl(vecCoord(0), vecCoord(1), DimDaten.D1)
                TeilSRes.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, TmpSol)
                TmpSol.Dispose()
            Else
                vecCoord(0).x = -1 / 2 * DimDaten.BE
                vecCoord(0).y = -(LiRohrDM / 2) * posneg(i_wi)
                vecCoord(0).z = -LiEMass + DimDaten.c

                vecCoord(1) = vecCoord(0)
                vecCoord(1).y = vecCoord(1).y - DimDaten.D1 * posneg(i_wi)
                vecCoord(2) = vecCoord(1)
                vecCoord(2).x = vecCoord(2).x + DimDaten.BE
                vecCoord(3) = vecCoord(2)
                vecCoord(3).y = vecCoord(0).y
                vecCoord(4) = vecCoord(0)
                vecCoord(4).z = vecCoord(4).z - DimDaten.c
                TmpSol = Draw3Dobjects.PlaSurProj(4, vecCoord, -DimDaten.c)
                TeilSRes.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, TmpSol)
                TmpSol.Dispose()
            End If
        Next

        'Kreisbogen erzeugen
        vecCoord(0).x = -1 / 2 * DimDaten.BE
        vecCoord(0).y = -1 / 2 * LiRohrDM
        vecCoord(0).z = -LiEMass
        vecCoord(1) = vecCoord(0)
        vecCoord(1).y = vecCoord(1).y - DimDaten.D1
        vecCoord(2) = vecCoord(1)
        vecCoord(2).x = vecCoord(2).x + DimDaten.BE
        vecCoord(3) = vecCoord(2)
        vecCoord(3).y = vecCoord(0).y
        vecCoord(4).x = 0
        vecCoord(4).y = 0
        vecCoord(4).z = -LiEMass

        TmpSol = Draw3Dobjects.PlaEckbo(vecCoord, vecCoord(4), 0, System.Math.PI)
        TeilSRes.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, TmpSol)
        TmpSol.Dispose()
        ' Returns the united solid; Li44 then attaches the extended data.
        Li_44_standard = TeilSRes
    End Function

End Module
