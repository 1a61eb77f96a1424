' Builds AutoCAD 3D solids for a family of weld-on plate parts from an article string. Li49 picks
' one of three builders from characters 5 and 6 of the article, then attaches extended data to the
' solid that comes back. Each builder loads a dimension record from DimDataDb, traces a closed
' outline of lines and arcs, extrudes it into a Solid3d, then mirrors, rotates or shifts copies
' and unites them. The builders read the module globals LiRohrDM and, in Li_49_0, LiBreiteArtikel.
' They assign these only when insertPartManual is set, so otherwise the caller must set them
' before calling.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.GraphicsInterface

Module LiType49


    ''' <summary>
    ''' Dralavik-Anschweißplatte
    ''' </summary>
    Public Function Li49(ByVal strLiArtikel As String) As Solid3d

        Dim oSolid As Solid3d

        ' Mid is 1-based and both sides are strings, so this compares characters 5–6 as text, not
        ' numbers. For example, "08" sorts below "10" and goes to Li_49_0. "11" or "21" have a
        ' sixth character of 1 or 2 and go to Li_49_1. "13" or "20" fall through to Li_49_2.
        If Mid(strLiArtikel, 5, 2) < "10" Then
            '------------------------------------------------
            'Bandstahl
            '------------------------------------------------
            oSolid = Li_49_0(strLiArtikel)
        ElseIf Mid(strLiArtikel, 6, 1) = "1" Or _
               Mid(strLiArtikel, 6, 1) = "2" Then
            oSolid = Li_49_1(strLiArtikel)
        Else
            '------------------------------------------------
            'Winkelrohr
            '------------------------------------------------
            oSolid = Li_49_2(strLiArtikel)
        End If
        ' Runs after whichever builder was chosen, so every returned solid carries the article
        ' string, whatever its shape.
        xDataFuncs.AddXdataToLISEGApart(oSolid, strLiArtikel, -99999, -99999, -99999)

        Return oSolid
    End Function

    ''' <summary>
    ''' Traces an L-shaped strip on the negative-Y side, extrudes it by the thickness t, and unites
    ''' a copy turned half a turn about Z to form the matching strip on the positive side.
    ''' </summary>
    Public Function Li_49_0(ByVal strLiArtikel As String) As Solid3d

        Dim LPunkt(15) As Vector, oSolid As Solid3d = Nothing
        Dim Art49 As TYPE49_0, oSideSol As Solid3d = Nothing
        Dim oInter As Entity()

        Art49 = DimDataDb.LiDB_GetType49_0(strLiArtikel)

        ' On manual insertion the article width is fixed at 100 and the pipe diameter is looked up
        ' from the clamp number; otherwise whatever the globals already hold is used.
        If insertPartManual = True Then
            LiDreh90 = 0
            LiBreiteArtikel = 100
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If

        ' The outline starts 1.5 outside half the article width. With LiBreiteArtikel 100, C 10, A
        ' 30 and B 40, the (y, z) points are (-51.5,0), (-61.5,0), (-61.5,40), (-31.5,40),
        ' (-31.5,20) and (-51.5,20). This gives a leg C wide over the full height B, plus a shelf
        ' reaching A-C inward over the upper half.
        LPunkt(0).x = -(Art49.t / 2)
        LPunkt(0).y = -(LiBreiteArtikel + 3) / 2
        LPunkt(0).z = 0
        LPunkt(1) = LPunkt(0)
        LPunkt(1).y = LPunkt(1).y - Art49.C
        LPunkt(2) = LPunkt(1)
        LPunkt(2).z = LPunkt(2).z + Art49.B
        LPunkt(3) = LPunkt(2)
        LPunkt(3).y = LPunkt(3).y + Art49.A
        LPunkt(4) = LPunkt(3)
        LPunkt(4).z = LPunkt(4).z - Art49.B / 2
        LPunkt(5) = LPunkt(4)
        LPunkt(5).y = LPunkt(0).y

        ReDim oInter(5)
        oInter(0) = Draw2dFuncs.CreateLine(LPunkt(0), LPunkt(1), "X")
        oInter(1) = Draw2dFuncs.CreateLine(LPunkt(1), LPunkt(2), "X")
        oInter(2) = Draw2dFuncs.CreateLine(LPunkt(2), LPunkt(3), "X")
        oInter(3) = Draw2dFuncs.CreateLine(LPunkt(3), LPunkt(4), "X")
        oInter(4) = Draw2dFuncs.CreateLine(LPunkt(4), LPunkt(5), "X")
        oInter(5) = Draw2dFuncs.CreateLine(LPunkt(5), LPunkt(0), "X")

        oSolid = Draw3Dobjects.PlaSurProjFromFaceDef(oInter, Art49.t, "YZ")

        ' A half-turn about Z maps (x, y, z) to (-x, -y, z), so the clone lands on the positive-Y
        ' side at the same height. The clone is disposed once it has been merged.
        oSideSol = oSolid.Clone
        TransformObjFuncs.RotateObjectAboutZ(oSideSol, Math.PI)
        oSolid.BooleanOperation(BooleanOperationType.BoolUnite, oSideSol)
        oSideSol.Dispose()

        Return oSolid
    End Function


    ''' <summary>
    ''' Builds a clamp half-profile around the pipe: a shell of thickness s, a tab rising to height
    ''' h, a web down to a foot of half-width B/2. Mirroring it gives the full part, and cylinders
    ''' are then united at the bolt positions.
    ''' </summary>
    Public Function Li_49_1(ByVal strLiArtikel As String) As Solid3d

        Dim S1 As Double, S2 As Double, S3 As Double, dcos1 As Double, dCos2 As Double, dCos3 As Double
        Dim Art49 As TYPE49_1
        Dim oSideSol As Solid3d = Nothing, Solid As Solid3d = Nothing
        Dim PLinks(15) As Vector, Pu As Vector
        Dim oInter As Entity()

        Art49 = DimDataDb.LiDB_GetType49_1(strLiArtikel)

        If insertPartManual Then
            LiDreh90 = 0
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If

        Solid = Nothing

        Pu.x = 0
        Pu.y = 0
        Pu.z = Art49.e

        ' S1 is the angle at the pipe centre where the inner circle (radius LiRohrDM/2) lies F/2
        ' from the centre plane; dcos1 is that point's height above the centre. For example,
        ' LiRohrDM 100 and F 20 give S1 = asin(0.2) ≈ 0.201 and dcos1 ≈ 48.99.
        S1 = Math.Asin(Art49.F / LiRohrDM)
        dcos1 = LiRohrDM / 2 * Math.Cos(S1)

        ' Same construction for the outer circle of radius LiRohrDM/2+s at offset F/2+s, since
        ' (F+2s)/(LiRohrDM+2s) equals (F/2+s)/(LiRohrDM/2+s).
        S2 = Math.Asin((Art49.F + 2 * Art49.s) / (LiRohrDM + 2 * Art49.s))
        dCos2 = (LiRohrDM / 2 + Art49.s) * Math.Cos(S2)

        ' Locates where the outer circle is s from the centre plane, which is where the web of
        ' thickness s meets the shell from below.
        S3 = Math.Asin(Art49.s / (LiRohrDM / 2 + Art49.s))
        dCos3 = (LiRohrDM / 2 + Art49.s) * Math.Cos(S3)

        ' PLinks(10) is the pipe centre at height e, in the plane x = -a/2 where the outline is
        ' drawn.
        PLinks(10).x = -Art49.a / 2
        PLinks(10).y = 0
        PLinks(10).z = Art49.e
        PLinks(11) = PLinks(10)
        PLinks(11).x = Art49.a / 2

        ' The path runs from the tab top at height h, down its inner face to the pipe, and round
        ' the inner arc to the pipe bottom. It then goes down the centre plane to z 0, out along
        ' the foot to -B/2, up s, and back to y -s. Finally it climbs the web to the outer circle,
        ' follows the outer arc, and goes up the tab's outer face to the start.
        PLinks(0).x = PLinks(10).x
        PLinks(0).y = -Art49.F / 2 - Art49.s
        PLinks(0).z = Art49.h
        PLinks(1) = PLinks(0)
        PLinks(1).y = PLinks(1).y + Art49.s
        ReDim oInter(0)
        ' The entity array grows by one per segment in outline order, so consecutive entities
        ' share endpoints.
        oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
        PLinks(0) = PLinks(1)
        PLinks(1).z = PLinks(10).z + dcos1
        ReDim Preserve oInter(UBound(oInter) + 1)
        oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
        ReDim Preserve oInter(UBound(oInter) + 1)
        ' With these angles the arc starts at (-F/2, e+dcos1), where the previous line ended, and
        ' ends at (0, e-LiRohrDM/2), where the next line starts.
        oInter(UBound(oInter)) = Draw2dFuncs.CreateArc(PLinks(10), LiRohrDM / 2, Math.PI / 2 + S1, 3 * Math.PI / 2, "X")
        PLinks(0).y = 0
        PLinks(0).z = Art49.e - LiRohrDM / 2
        PLinks(1) = PLinks(0)
        PLinks(1).z = 0
        ReDim Preserve oInter(UBound(oInter) + 1)
        oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
        PLinks(0) = PLinks(1)
        PLinks(1).y = PLinks(1).y - Art49.B / 2
        ReDim Preserve oInter(UBound(oInter) + 1)
        oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
        PLinks(0) = PLinks(1)
        PLinks(1).z = PLinks(1).z + Art49.s
        ReDim Preserve oInter(UBound(oInter) + 1)
        oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
        PLinks(0) = PLinks(1)
        PLinks(1).y = -Art49.s
        ReDim Preserve oInter(UBound(oInter) + 1)
        oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
        PLinks(0) = PLinks(1)
        PLinks(1).z = PLinks(10).z - dCos3
        ReDim Preserve oInter(UBound(oInter) + 1)
        oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
        ReDim Preserve oInter(UBound(oInter) + 1)
        ' The start angle gives (-F/2-s, e+dCos2) and the end angle gives (-s, e-dCos3), so the
        ' arc joins the web's top to the tab's outer face.
        oInter(UBound(oInter)) = Draw2dFuncs.CreateArc(PLinks(10), LiRohrDM / 2 + Art49.s, Math.PI / 2 + S2, 3 * Math.PI / 2 - S3, "X")
        PLinks(0).y = -Art49.F / 2 - Art49.s
        PLinks(0).z = PLinks(10).z + dCos2
        PLinks(1) = PLinks(0)
        PLinks(1).z = Art49.h
        ReDim Preserve oInter(UBound(oInter) + 1)
        oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")

        ' Extruding by a and uniting the half-turned copy doubles the web to 2s thick and forms
        ' the second tab, leaving a gap F between the tabs.
        Solid = Draw3Dobjects.PlaSurProjFromFaceDef(oInter, Art49.a, "YZ")
        oSideSol = Solid.Clone
        TransformObjFuncs.RotateObjectAboutZ(oSideSol, Math.PI)
        Solid.BooleanOperation(BooleanOperationType.BoolUnite, oSideSol)
        oSideSol.Dispose()


        ' die zwei Bohrungen
        PLinks(0).x = 0
        ' Each cylinder runs along Y from -3s to +3s, so it spans the 2s-thick centre web with s
        ' to spare on each side; it is united with the solid.
        PLinks(0).y = -3 * Art49.s
        PLinks(0).z = Art49.n + Art49.l
        PLinks(1) = PLinks(0)
        PLinks(1).y = PLinks(0).y + 6 * Art49.s
        oSideSol = Draw3Dobjects.PlaZyl(PLinks(0), PLinks(1), Art49.D2)
        Solid.BooleanOperation(BooleanOperationType.BoolUnite, oSideSol)
        oSideSol.Dispose()

        ' When c is 0, a single cylinder sits at x 0 and height n. Otherwise a pair sits at x
        ' ±c/2; for example, c 40 puts them at -20 and 20.
        If Art49.c = 0 Then
            PLinks(0).x = 0
            PLinks(0).y = 0 - 3 * Art49.s
            PLinks(0).z = Art49.n
            PLinks(1) = PLinks(0)
            PLinks(1).y = PLinks(0).y + 6 * Art49.s
            oSideSol = Draw3Dobjects.PlaZyl(PLinks(0), PLinks(1), Art49.D2)
            Solid.BooleanOperation(BooleanOperationType.BoolUnite, oSideSol)
            oSideSol.Dispose()
        Else
            PLinks(0).x = -Art49.c / 2
            PLinks(0).y = -3 * Art49.s
            PLinks(0).z = Art49.n
            PLinks(1) = PLinks(0)
            PLinks(1).y = PLinks(0).y + 6 * Art49.s
            oSideSol = Draw3Dobjects.PlaZyl(PLinks(0), PLinks(1), Art49.D2)
            Solid.BooleanOperation(BooleanOperationType.BoolUnite, oSideSol)
            oSideSol.Dispose()

            PLinks(0).x = Art49.c / 2
            PLinks(0).y = -3 * Art49.s
            PLinks(0).z = Art49.n
            PLinks(1) = PLinks(0)
            PLinks(1).y = PLinks(0).y + 6 * Art49.s
            oSideSol = Draw3Dobjects.PlaZyl(PLinks(0), PLinks(1), Art49.D2)
            Solid.BooleanOperation(BooleanOperationType.BoolUnite, oSideSol)
            oSideSol.Dispose()

            ' O is checked only in the paired branch, and a value of 0 adds no upper cylinder.
            If Art49.O <> 0 Then
                ' oberes Loch
                PLinks(0).x = 0
                PLinks(0).y = -3 * Art49.s
                PLinks(0).z = Art49.O
                PLinks(1) = PLinks(0)
                PLinks(1).y = PLinks(0).y + 6 * Art49.s
                oSideSol = Draw3Dobjects.PlaZyl(PLinks(0), PLinks(1), Art49.D2)
                Solid.BooleanOperation(BooleanOperationType.BoolUnite, oSideSol)
                oSideSol.Dispose()
            End If
        End If

        Return Solid
    End Function

    ''' <summary>
    ''' Builds an end piece with a centre rib, copies it at quarter turns about the pipe axis
    ''' according to the article suffix, and attaches a bolted two-half clamp at both ends. Failures
    ''' are caught and reported.
    ''' </summary>
    Public Function Li_49_2(ByVal strLiArtikel As String) As Solid3d

        Dim S1 As Double, dcos1 As Double, S2 As Double, dcos2 As Double
        Dim Art As String
        Dim Art49 As TYPE49_2
        Dim Solid As Solid3d = Nothing
        Dim PLinks(15) As Vector
        Dim oInter As Entity()

        Try

            ' Substring is zero-based, so Art is everything after the sixth character; for
            ' example, "ABCDEFG3" gives "G3". A shorter string throws and lands in the Catch.
            Art = strLiArtikel.Substring(6, strLiArtikel.Length - 6)
            ReDim PLinks(15)

            Art49 = DimDataDb.LiDB_GetType49_2(strLiArtikel)

            If insertPartManual Then
                LiDreh90 = 0
                LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
            End If

            ' A "G" anywhere in the article caps a tall end piece. For example, with E1 100 and
            ' vFF 80 the ratio is 0.8, so vFF becomes 53.6; vFF 70 is left unchanged.
            If InStr(strLiArtikel, "G") > 0 Then
                If Art49.vFF / Art49.E1 > 0.75 Then
                    Art49.vFF = 0.67 * Art49.vFF
                End If
            End If


            '    Endenquader
            PLinks(0).x = -Art49.a / 2
            ' The outline lies in the XZ plane at y = -BB/2 and forms a U: a base t thick across x
            ' ±a/2 and two uprights t thick reaching vFF. With a 100, t 10 and vFF 60, the points
            ' are (-50,60), (-40,60), (-40,10), (40,10), (40,60), (50,60), (50,0) and (-50,0).
            PLinks(0).y = -Art49.BB / 2
            PLinks(0).z = Art49.vFF
            PLinks(1) = PLinks(0)
            PLinks(1).x = PLinks(1).x + Art49.t
            ReDim oInter(0)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
            PLinks(0) = PLinks(1)
            PLinks(1).z = Art49.t
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
            PLinks(0) = PLinks(1)
            PLinks(1).x = Art49.a / 2 - Art49.t
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
            PLinks(0) = PLinks(1)
            PLinks(1).z = Art49.vFF
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
            PLinks(0) = PLinks(1)
            PLinks(1).x = PLinks(1).x + Art49.t
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
            PLinks(0) = PLinks(1)
            PLinks(1).z = 0
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
            PLinks(0) = PLinks(1)
            PLinks(1).x = -Art49.a / 2
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
            PLinks(0) = PLinks(1)
            PLinks(1).z = Art49.vFF
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")

            Solid = Draw3Dobjects.PlaSurProjFromFaceDef(oInter, Art49.BB, "YZ")  ' 21.3.03

            ' quader  an der Schraege wegmachen
            If geometriccalcs.calc_schnittpunkt(Math.Atan(Math.PI / 3), -1, 0, Art49.BB / 2, Art49.E1 - Art49.vFF, LiRohrDM / 2 + Art49.SS, S1, S2, dcos1, dcos2) = True Then
                ' keine Endpunkte definiert
                PLinks(10).x = -Art49.a / 2
                PLinks(10).y = 0
                PLinks(10).z = Art49.E1
                ' S1 is recomputed from the returned S2. The range π+S1 to 2π-S1 keeps the arc of
                ' radius LiRohrDM/2 below the pipe centre and symmetric about y 0.
                S1 = Math.Asin((Art49.E1 - Art49.vFF - S2) / (LiRohrDM / 2 + Art49.SS))
                ReDim oInter(0)
                Dim B_arc0 As Arc
                B_arc0 = Draw2dFuncs.CreateArc(PLinks(10), LiRohrDM / 2, Math.PI + S1, 2 * Math.PI - S1, "X")
                oInter(UBound(oInter)) = B_arc0

                ' The arc's actual endpoints are read back so the three straight edges meet it
                ' exactly and the outline closes: arc start, down to (-BB/2, vFF), across to
                ' (BB/2, vFF), then back up to the arc end.
                PLinks(0).x = B_arc0.StartPoint.Coordinate(0)
                PLinks(0).y = B_arc0.StartPoint.Coordinate(1)
                PLinks(0).z = B_arc0.StartPoint.Coordinate(2)

                PLinks(1).x = PLinks(0).x
                PLinks(1).y = -Art49.BB / 2
                PLinks(1).z = Art49.vFF
                ReDim Preserve oInter(UBound(oInter) + 1)
                oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
                PLinks(0) = PLinks(1)
                PLinks(1).y = Art49.BB / 2
                ReDim Preserve oInter(UBound(oInter) + 1)
                oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
                PLinks(0) = PLinks(1)
                PLinks(1).x = B_arc0.EndPoint.Coordinate(0)
                PLinks(1).y = B_arc0.EndPoint.Coordinate(1)
                PLinks(1).z = B_arc0.EndPoint.Coordinate(2)
                ReDim Preserve oInter(UBound(oInter) + 1)
                oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")

                ' Extruded by t, the filler matches the left upright; the copy shifted by a-t
                ' lands on the right one. Using disposes both after the union.
                Using oBox As Solid3d = Draw3Dobjects.PlaSurProjFromFaceDef(oInter, Art49.t, "YZ"), oBoxTrans As Solid3d = oBox.Clone
                    TransformObjFuncs.MoveObject(oBoxTrans, Art49.a - Art49.t, 0, 0)
                    Solid.BooleanOperation(BooleanOperationType.BoolUnite, oBox)
                    Solid.BooleanOperation(BooleanOperationType.BoolUnite, oBoxTrans)
                End Using
            End If

            ' The rib is t wide in Y, centred on y 0, and runs a-2t between the uprights' inner
            ' faces, standing on the base at z t. Its height is vFF-s-t, so it ends at vFF-s; for
            ' example, vFF 60, s 8 and t 10 give a height of 42, ending at 52.
            PLinks(0).x = -Art49.a / 2 + Art49.t
            PLinks(0).y = -Art49.t / 2
            PLinks(0).z = Art49.t
            PLinks(1) = PLinks(0)
            PLinks(1).x = PLinks(0).x + Art49.a - 2 * Art49.t
            PLinks(2) = PLinks(1)
            PLinks(2).y = PLinks(1).y + Art49.t
            PLinks(3) = PLinks(2)
            PLinks(3).x = PLinks(0).x
            PLinks(4) = PLinks(0)
            PLinks(4).z = PLinks(0).z + Art49.vFF - Art49.s - Art49.t
            ' Only the first four points form the footprint; PLinks(4) supplies just the extrusion
            ' height.
            Using Box As Solid3d = Draw3Dobjects.PlaSurProj(4, PLinks, PLinks(4).z - PLinks(0).z)
                Solid.BooleanOperation(BooleanOperationType.BoolUnite, Box)
            End Using

            ' Copies turn about an axis parallel to X through (0,0,E1), and each clone includes
            ' earlier unions. G2A gives 0° and 90°, and G2P gives 0° and 180°. G3 gives 0°, 90°
            ' and 270°. G4 first gets {0,90,270}, and the half-turn copy then adds 180°, giving
            ' four arms; other suffixes keep one.
            If Art = "G3" Or Art = "G4" Or Art = "G2A" Then
                Using Box As Solid3d = Solid.Clone
                    Dim RotP As New Point3d(0, 0, Art49.E1)
                    Dim MatR As Matrix3d = Matrix3d.Rotation(Math.PI / 2, Vector3d.XAxis, RotP)
                    Box.TransformBy(MatR)
                    Solid.BooleanOperation(BooleanOperationType.BoolUnite, Box)
                End Using
            End If
            If Art = "G3" Or Art = "G4" Then
                Using Box As Solid3d = Solid.Clone
                    Dim RotP As New Point3d(0, 0, Art49.E1)
                    Dim MatR As Matrix3d = Matrix3d.Rotation(3 * Math.PI / 2, Vector3d.XAxis, RotP)
                    Box.TransformBy(MatR)
                    Solid.BooleanOperation(BooleanOperationType.BoolUnite, Box)
                End Using
            End If
            If Art = "G4" Or Art = "G2P" Then
                Using Box As Solid3d = Solid.Clone
                    Dim RotP As New Point3d(0, 0, Art49.E1)
                    Dim MatR As Matrix3d = Matrix3d.Rotation(Math.PI, Vector3d.XAxis, RotP)
                    Box.TransformBy(MatR)
                    Solid.BooleanOperation(BooleanOperationType.BoolUnite, Box)
                End Using


            End If

            ' Here the arcs lie below the centre. The inner point at angle π+S1 is (-dcos1,
            ' E1-F/2), and the outer point at π+S2 is (-dcos2, E1-F/2-SS).
            S1 = Math.Asin(Art49.F / LiRohrDM)
            dcos1 = LiRohrDM / 2 * Math.Cos(S1)

            S2 = Math.Asin((Art49.F + 2 * Art49.SS) / (LiRohrDM + 2 * Art49.SS))
            dcos2 = (LiRohrDM / 2 + Art49.SS) * Math.Cos(S2)

            ' For example, a 100, t 10 and B 30 put the outline plane at x = (-100+5-30)/2 =
            ' -62.5, and the clamp is extruded B along X from there.
            PLinks(10).x = (-Art49.a + Art49.t / 2 - Art49.B) / 2
            PLinks(10).y = 0
            PLinks(10).z = Art49.E1
            PLinks(11) = PLinks(10)
            PLinks(11).x = PLinks(11).x + Art49.B

            ' Traces the lower half-shell: a flange SS thick from y -e-c, the inner arc, a flange
            ' out to +e+c, then back along the outer arc. The flange tops sit F/2 below the pipe
            ' centre.
            PLinks(0).x = PLinks(10).x
            PLinks(0).y = -Art49.e - Art49.c
            PLinks(0).z = Art49.E1 - Art49.F / 2 - Art49.SS
            PLinks(1) = PLinks(0)
            PLinks(1).z = PLinks(1).z + Art49.SS
            ReDim oInter(0)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
            PLinks(0) = PLinks(1)
            PLinks(1).y = -dcos1
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateArc(PLinks(10), LiRohrDM / 2, Math.PI + S1, 2 * Math.PI - S1, "X")
            PLinks(0).y = dcos1
            PLinks(1) = PLinks(0)
            PLinks(1).y = PLinks(10).y + Art49.e + Art49.c
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
            PLinks(0) = PLinks(1)
            PLinks(1).z = PLinks(1).z - Art49.SS
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
            PLinks(0) = PLinks(1)
            PLinks(1).y = dcos2
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateArc(PLinks(10), LiRohrDM / 2 + Art49.SS, Math.PI + S2, 2 * Math.PI - S2, "-X")
            PLinks(0).y = -dcos2
            PLinks(1).y = -Art49.e - Art49.c
            ReDim Preserve oInter(UBound(oInter) + 1)
            oInter(UBound(oInter)) = Draw2dFuncs.CreateLine(PLinks(0), PLinks(1), "X")

            Using oSideSol As Solid3d = Draw3Dobjects.PlaSurProjFromFaceDef(oInter, Art49.B, "YZ")
                Using PartCopy = oSideSol.Clone

                    'kopieren der schiefen wand und drehen
                    TransformObjFuncs.RotateObjectAboutX(PartCopy, Math.PI)
                    ' The half-turn about X maps (y, z) to (-y, -z), and the move makes z into
                    ' 2·E1-z. This mirrors the lower half about the pipe centre height, leaving a
                    ' gap F between the flanges.
                    TransformObjFuncs.MoveObject(PartCopy, 0, 0, 2 * Art49.E1)
                    oSideSol.BooleanOperation(BooleanOperationType.BoolUnite, PartCopy)
                End Using

                ' Bolt cylinders at y ±e pass through both flanges, running along Z for 4F centred
                ' on E1.
                PLinks(0).x = -Art49.a / 2 + Art49.t / 2
                PLinks(0).y = -Art49.e
                PLinks(0).z = Art49.E1 + 2 * Art49.F
                PLinks(1) = PLinks(0)
                PLinks(1).z = PLinks(0).z - 4 * Art49.F
                Using oHole As Solid3d = Draw3Dobjects.PlaZyl(PLinks(0), PLinks(1), Art49.D2)
                    oSideSol.BooleanOperation(BooleanOperationType.BoolUnite, oHole)
                End Using

                PLinks(0).x = -Art49.a / 2 + Art49.t / 2
                PLinks(0).y = Art49.e
                PLinks(0).z = Art49.E1 + 2 * Art49.F
                PLinks(1) = PLinks(0)
                PLinks(1).z = PLinks(0).z - 4 * Art49.F
                Using oHole2 As Solid3d = Draw3Dobjects.PlaZyl(PLinks(0), PLinks(1), Art49.D2)
                    oSideSol.BooleanOperation(BooleanOperationType.BoolUnite, oHole2)
                End Using

                ' Art is empty only for an article of exactly six characters; otherwise the bolted
                ' clamp is turned 45° about the pipe axis before copying.
                If Not Art.Equals(String.Empty) Then
                    ' auch noch der Winkelverschiebung nachdrehen
                    Dim MatroteX As Matrix3d, Pkru As Point3d
                    Pkru = New Point3d(0, 0, Art49.E1)

                    MatroteX = Matrix3d.Rotation(Math.PI / 4, Vector3d.XAxis, Pkru)
                    oSideSol.TransformBy(MatroteX)
                End If

                ' die gedrehte Schieflage an die gedrehte Wand  haengen und kopieren
                Using PartCopy As Solid3d = oSideSol.Clone
                    ' The copy is shifted by a-t/2 to the opposite end; for example, a 100 and t
                    ' 10 give a shift of 95.
                    TransformObjFuncs.MoveObject(PartCopy, Art49.a - Art49.t / 2, 0, 0)

                    Solid.BooleanOperation(BooleanOperationType.BoolUnite, oSideSol)
                    Solid.BooleanOperation(BooleanOperationType.BoolUnite, PartCopy)
                End Using

            End Using

        Catch ex1 As System.Exception
            ' If the end piece was never created, a 1000 cube with corner (-500,-500,0) is
            ' returned so Li49 still has a solid to stamp; PL(3).z stays at its default of 0. A
            ' later failure returns the partly built solid.
            If Solid Is Nothing Then
                Dim PL(4) As Vector
                PL(0).x = -500
                PL(0).y = -500
                PL(0).z = 0
                PL(1) = PL(0)
                PL(1).x = PL(0).x + 1000
                PL(2) = PL(1)
                PL(2).y = PL(1).y + 1000
                PL(3).x = PL(0).x
                PL(3).y = PL(2).y
                Solid = Draw3Dobjects.PlaSurProj(4, PL, 1000)

            End If

            GlobalFunctions.ShowExceptionMessage(ex1)
        End Try

        Return Solid
    End Function

End Module
