' Builds AutoCAD 3D solids for type 16 articles from DimDataDb records, uniting plates and U
' sections from PlaSurProj, cylinders from PlaZyl and an embedded type 11 part from LiType11.Li11.
' Li16 chooses the builder from the article text and tags the result with xdata carrying LiEMass.
' Li_16_15 builds a box of plates holding one or more rods, each with U sections, plus a bearing
' plate. Li_16_25 builds a single column from an upper eye down to a lower eye placed LiEMass
' below it. Both builders change the shared LiEMass only around the Li11 call and restore it from
' a saved copy afterwards.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Module LiType16

    Function Uprofile(ByVal h As Double, ByVal B As Double, ByVal t1 As Double, ByVal t2 As Double, ByVal l As Double) As Solid3d
        ' The outline lies in the xy plane: a web t2 thick along y = 0 from x = -h/2 to h/2, with
        ' two legs t1 thick reaching to y = -B, so the open side faces -y. The last point lifts
        ' the outline by l, which becomes the extrusion along z from z = 0.
        Dim myTMP(9) As Vector

        myTMP(0).x = -h / 2
        myTMP(0).y = 0
        myTMP(0).z = 0
        myTMP(1) = myTMP(0)
        myTMP(1).x = myTMP(1).x + h
        myTMP(2) = myTMP(1)
        myTMP(2).y = -B
        myTMP(3) = myTMP(2)
        myTMP(3).x = myTMP(3).x - t1
        myTMP(4) = myTMP(3)
        myTMP(4).y = -t2
        myTMP(5) = myTMP(4)
        myTMP(5).x = myTMP(0).x + t1
        myTMP(6) = myTMP(5)
        myTMP(6).y = myTMP(3).y '-B
        myTMP(7) = myTMP(6)
        myTMP(7).x = myTMP(0).x
        myTMP(8) = myTMP(0)
        myTMP(8).z = l
        Uprofile = PlaSurProj(8, myTMP, myTMP(8).z - myTMP(0).z)

    End Function


    Function Li16(ByVal strLiArtikel As String) As Solid3d
        Dim myResult As Solid3d = Nothing
        Dim myTMP(9) As Vector
        ' Order matters: an article ending in "9" goes to Li_16_9 even if its fifth character is
        ' "2" or "6".
        If Right(strLiArtikel, 1) = "9" Then
            myResult = Li_16_9(strLiArtikel)
        ElseIf (Mid(strLiArtikel, 5, 1) = "2") Or (Mid(strLiArtikel, 5, 1) = "6") Then
            myResult = Li_16_25(strLiArtikel)
        Else
            myResult = Li_16_15(strLiArtikel)
        End If
        Call AddXdataToLISEGApart(myResult, strLiArtikel, LiEMass, -99999, -99999)
        Li16 = myResult
    End Function

    Function Li_16_15(ByVal strLiArtikel As String) As Solid3d
        Dim myResult As Solid3d = Nothing
        Dim myTempPart As Solid3d = Nothing
        Dim myTMP(9) As Vector
        Dim BT16_15 As TYPE16_15
        BT16_15 = DimDataDb.LiDB_GetType16_15(strLiArtikel)

        Dim BT11 As TYPE11
        Dim strLiTyp11 As String

        Dim sy1, sy2 As Integer
        Dim tmpLiEMass As Double


        ' Saved so the temporary LiEMass set for each type 11 part can be restored before the rod
        ' and bearing plate use it.
        tmpLiEMass = LiEMass
        'Profil
        For sy2 = 0 To 1               'long. Stege
            ' Four plates b1 by F by t. posneg(sy2) sets the sign of the side offset a1/2 - F/2,
            ' and sy1 places them at z = 0 and z = k - t, so the box is k high.
            myTMP(0).x = -BT16_15.b1 / 2
            myTMP(0).y = -BT16_15.F / 2
            myTMP(0).z = 0
            myTMP(1) = myTMP(0)
            myTMP(1).x = myTMP(1).x + BT16_15.b1
            myTMP(2) = myTMP(1)
            myTMP(2).y = myTMP(2).y + BT16_15.F
            myTMP(3) = myTMP(2)
            myTMP(3).x = myTMP(0).x
            myTMP(4) = myTMP(0)
            myTMP(4).z = myTMP(0).z + BT16_15.t

            For sy1 = 0 To 1          'qer.Stege
                myTMP(5).x = 0
                myTMP(5).y = posneg(sy2) * (BT16_15.a1 / 2 - BT16_15.F / 2)
                myTMP(5).z = sy1 * (BT16_15.k - BT16_15.t)
                myTempPart = PlaSurProj(4, myTMP, myTMP(4).z - myTMP(0).z)
                RotateObjectAboutZ(myTempPart, sy2 * PI)
                MoveObject(myTempPart, myTMP(5).x, myTMP(5).y, myTMP(5).z)

                If IsNothing(myResult) Then
                    myResult = myTempPart
                Else
                    myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
                    myTempPart.Dispose()
                End If
            Next sy1


        Next sy2

        Dim sy3, ux As Double
        'U-Profil
        For sy3 = 1 To BT16_15.count
            ' Centres count rods at spacing N. (count/2 - 0.5) * -2 equals -(count - 1), so count
            ' = 2 gives -N/2 and N/2, and count = 3 gives -N, 0 and N.
            ux = BT16_15.N / 2 * (CInt((BT16_15.count / 2 - 0.5) * -2) + 2 * (sy3 - 1))
            For sy2 = 0 To 1
                myTMP(5).x = ux
                myTMP(5).y = posneg(sy2) * (BT16_15.a1 / 2 - 10)
                myTMP(5).z = BT16_15.t

                ' Each rod gets two U sections between the plates, b1/count - 20 wide, F - 20 deep
                ' and k - 2t long. They start at z = t and are offset a1/2 - 10 to each side.
                myTempPart = Uprofile(BT16_15.b1 / BT16_15.count - 20, BT16_15.F - 20, BT16_15.t, BT16_15.t, BT16_15.k - 2 * BT16_15.t)
                RotateObjectAboutZ(myTempPart, (1 - sy2) * PI)
                MoveObject(myTempPart, myTMP(5).x, myTMP(5).y, myTMP(5).z)

                myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
                myTempPart.Dispose()
            Next sy2

            strLiTyp11 = "11" & Mid(strLiArtikel, 3, 2) & "15"
            BT11 = DimDataDb.LiDB_GetType11(strLiTyp11)
            'Stange 2/3
            LiEMass = BT11.e + (BT16_15.e - tmpLiEMass)
            myTMP(5).x = ux
            myTMP(5).y = 0
            ' The type 11 part is placed with its reference at z = k + h - x, using the type 11 h
            ' and x.
            myTMP(5).z = BT16_15.k + BT11.h - BT11.x
            myTempPart = LiType11.Li11(strLiTyp11)
            MoveObject(myTempPart, myTMP(5).x, myTMP(5).y, myTMP(5).z)
            myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
            myTempPart.Dispose()

            'Kinge 3/3
            LiEMass = tmpLiEMass
            myTMP(0).x = ux
            myTMP(0).y = 0
            myTMP(0).z = BT16_15.k + BT11.h
            myTMP(1).x = ux
            myTMP(1).y = 0
            ' The rod runs from z = k + h up to LiEMass - s, where the bearing plate begins.
            myTMP(1).z = LiEMass - BT16_15.s '-33

            myTempPart = PlaZyl(myTMP(0), myTMP(1), BT11.DL1)
            myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
            myTempPart.Dispose()
        Next sy3

        ' Traeger
        If BT16_15.count <= 1 Then
            ' With one rod the bearing plate is a disc of diameter l between z = LiEMass - s and
            ' LiEMass. With more rods it is a C by l rectangle at z = LiEMass, extruded by -s.
            myTMP(0).x = 0
            myTMP(0).y = 0
            myTMP(0).z = LiEMass
            myTMP(1) = myTMP(0)
            myTMP(1).z = myTMP(0).z - BT16_15.s
            myTempPart = PlaZyl(myTMP(0), myTMP(1), BT16_15.l)
            myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
            myTempPart.Dispose()
        Else
            myTMP(0).x = BT16_15.C / 2
            myTMP(0).y = BT16_15.l / 2
            myTMP(0).z = LiEMass
            myTMP(1) = myTMP(0)  ' -X
            myTMP(1).x = -myTMP(1).x
            myTMP(2) = myTMP(1)  '+Y
            myTMP(2).y = -myTMP(2).y
            myTMP(3) = myTMP(2)  '+X
            myTMP(3).x = -myTMP(3).x
            myTempPart = PlaSurProj(4, myTMP, -BT16_15.s)
            myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
            myTempPart.Dispose()
        End If 'count

        'Abstellklauen
        If BT16_15.count > 1 Then


            ' Only for more than one rod: two blocks aa1 by t1 at y = posneg(sy2) * A/2. Their
            ' outline sits at z = k + H - O - P + 10 + bb1 and is extruded by -bb1.
            For sy2 = 0 To 1
                myTMP(0).x = BT16_15.aa1 / 2
                myTMP(0).y = BT16_15.t1 / 2

                myTMP(0).z = BT16_15.k + BT16_15.H - BT16_15.O - BT16_15.P + 10 + BT16_15.bb1
                myTMP(1) = myTMP(0)  ' -X
                myTMP(1).x = -myTMP(1).x
                myTMP(2) = myTMP(1)  '+Y
                myTMP(2).y = -myTMP(2).y
                myTMP(3) = myTMP(2)  '+X
                myTMP(3).x = -myTMP(3).x
                myTempPart = PlaSurProj(4, myTMP, -BT16_15.bb1)
                myTMP(5).x = 0
                myTMP(5).y = posneg(sy2) * (BT16_15.A / 2)
                myTMP(5).z = 0
                RotateObjectAboutZ(myTempPart, (1 - sy2) * PI)
                MoveObject(myTempPart, myTMP(5).x, myTMP(5).y, myTMP(5).z)

                myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
                myTempPart.Dispose()
            Next sy2
        End If
        Li_16_15 = myResult
    End Function


    Function Li_16_9(ByVal strLiArtikel As String) As Solid3d

        Dim myResult As Solid3d = Nothing
        ' Builds exactly the Li_16_15 geometry for the same article string.
        myResult = Li_16_15(strLiArtikel)

        Li_16_9 = myResult
    End Function

    Function Li_16_25(ByVal strLiArtikel As String) As Solid3d
        Dim myResult As Solid3d = Nothing
        Dim myTempPart As Solid3d = Nothing
        Dim myTMP(9) As Vector
        Dim BT16_25 As TYPE16_25
        BT16_25 = DimDataDb.LiDB_GetType16_25(strLiArtikel)

        Dim BT11 As TYPE11
        Dim strLiTyp11 As String

        Dim tmpLiEMass As Double
        tmpLiEMass = LiEMass
        ' g is stretched by the amount LiEMass exceeds the table length e. With e = 400 and
        ' LiEMass = 450, g grows by 50 and every part placed at -j - g or below moves down by 50.
        BT16_25.g = BT16_25.g + LiEMass - BT16_25.e
        ' Upper eye: a cylinder of diameter 2r along y, SG long and centred on the origin.
        myTMP(0).x = 0
        myTMP(0).y = -BT16_25.SG / 2   '==========================
        myTMP(0).z = 0
        myTMP(1) = myTMP(0)
        myTMP(1).y = myTMP(1).y + BT16_25.SG
        myResult = PlaZyl(myTMP(0), myTMP(1), BT16_25.r * 2)

        ' A trapezoid from width 2r at z = 0 to width D4 at z = -v, extruded SG along y, joins the
        ' eye to the shaft.
        myTMP(0).x = -BT16_25.r
        myTMP(0).y = -BT16_25.SG / 2
        myTMP(0).z = 0
        myTMP(1) = myTMP(0)
        myTMP(1).x = myTMP(1).x + 2 * BT16_25.r
        myTMP(2).x = BT16_25.D4 / 2
        myTMP(2).y = myTMP(1).y
        myTMP(2).z = -BT16_25.v
        myTMP(3) = myTMP(2)
        myTMP(3).x = myTMP(3).x - BT16_25.D4
        myTMP(4) = myTMP(0)
        myTMP(4).y = myTMP(4).y + BT16_25.SG
        myTempPart = PlaSurProj(4, myTMP, BT16_25.SG)
        myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
        myTempPart.Dispose()

        ' Shaft of diameter D4 from -v to -j, followed by a collar of diameter RD from -j to -j -
        ' F.
        myTMP(0).x = 0
        myTMP(0).y = 0
        myTMP(0).z = -BT16_25.v
        myTMP(1) = myTMP(0)
        myTMP(1).z = -BT16_25.j
        myTempPart = PlaZyl(myTMP(0), myTMP(1), BT16_25.D4)
        myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
        myTempPart.Dispose()

        myTMP(0).z = -BT16_25.j
        myTMP(1).z = -BT16_25.j - BT16_25.F
        myTempPart = PlaZyl(myTMP(0), myTMP(1), BT16_25.RD)
        myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
        myTempPart.Dispose()

        myTMP(0).z = -BT16_25.j - BT16_25.F  'neu 31.01.2001
        ' The X1 cylinder spans from -j - g to -j - F, the end still held in myTMP(1) from the
        ' collar.
        myTMP(0).z = -BT16_25.j - BT16_25.g
        myTempPart = PlaZyl(myTMP(0), myTMP(1), BT16_25.X1)
        myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
        myTempPart.Dispose()
        'Stange 2/3+3/3
        strLiTyp11 = "11" & Mid(strLiArtikel, 3, 2) & "1" & Mid(strLiArtikel, 6, 1)
        ' The type 11 article uses the third and fourth characters, then "1" and the sixth
        ' character, so 162521 gives 112511.
        BT11 = DimDataDb.LiDB_GetType11(strLiTyp11)

        ' As in Li_16_15, this value holds only while Li11 runs and is restored right after from
        ' tmpLiEMass.
        LiEMass = BT11.e - tmpLiEMass + BT16_25.e

        myTMP(0).x = 0
        myTMP(0).y = 0
        ' The type 11 part sits at -j - g - x, under the stretched rod section.
        myTMP(0).z = -BT16_25.j - BT16_25.g - BT11.x
        myTempPart = LiType11.Li11(strLiTyp11)
        MoveObject(myTempPart, myTMP(0).x, myTMP(0).y, myTMP(0).z)
        myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
        myTempPart.Dispose()
        myTempPart = Nothing
        LiEMass = tmpLiEMass
        'Abstellklaue

        myTMP(0).x = -BT16_25.h / 2  ' war -25  und + 25
        ' Claw plate h by m, extruded F downward from z = 0 and later moved to each side.
        myTMP(0).y = -BT16_25.m / 2
        myTMP(0).z = 0
        myTMP(1) = myTMP(0)
        myTMP(1).x = myTMP(1).x + BT16_25.h
        myTMP(2) = myTMP(1)
        myTMP(2).y = myTMP(2).y + BT16_25.m
        myTMP(3) = myTMP(2)
        myTMP(3).x = myTMP(0).x
        myTMP(4) = myTMP(0)
        myTMP(4).z = myTMP(0).z - BT16_25.F
        Dim n As Integer
        '++++++++++++++++++++++++

        For n = 0 To 1
            myTMP(5).x = 0
            ' Claws go to y = posneg(n) * (d - m)/2 at level -j - g - BT11.h. A U section w by i
            ' with walls P, extruded -Q + F, follows at y = posneg(n) * d/2 just below.
            myTMP(5).y = posneg(n) * ((BT16_25.d - BT16_25.m) / 2)
            myTMP(5).z = -BT16_25.j - BT16_25.g - BT11.h
            myTempPart = PlaSurProj(4, myTMP, myTMP(4).z - myTMP(0).z)
            MoveObject(myTempPart, myTMP(5).x, myTMP(5).y, myTMP(5).z)
            myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
            myTempPart.Dispose()
            'U-Profil

            myTMP(5).x = 0
            myTMP(5).y = posneg(n) * BT16_25.d / 2

            myTMP(5).z = -BT16_25.j - BT16_25.g - BT11.h - BT16_25.F

            myTempPart = Uprofile(BT16_25.w, BT16_25.i, BT16_25.P, BT16_25.P, -BT16_25.Q + BT16_25.F)

            RotateObjectAboutZ(myTempPart, (1 - n) * PI)

            MoveObject(myTempPart, myTMP(5).x, myTMP(5).y, myTMP(5).z)
            myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
            myTempPart.Dispose()

        Next n

        myTMP(0).x = -BT16_25.w / 2
        myTMP(0).y = -(BT16_25.n / 2)
        ' Cross plate w by n, a thick, starting P above the base plate built next.
        myTMP(0).z = -BT16_25.j - BT16_25.g - BT11.h - BT16_25.k + BT16_25.P
        myTMP(1) = myTMP(0)
        myTMP(1).y = myTMP(0).y + BT16_25.n
        myTMP(2) = myTMP(1)
        myTMP(2).x = myTMP(1).x + BT16_25.w
        myTMP(3) = myTMP(2)
        myTMP(3).y = myTMP(0).y
        myTMP(4) = myTMP(0)
        myTMP(4).z = myTMP(0).z + BT16_25.a

        myTempPart = PlaSurProj(4, myTMP, myTMP(4).z - myTMP(0).z)
        myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
        myTempPart.Dispose()

        'Abstellklaue 2
        myTMP(0).y = -BT16_25.l / 2
        myTMP(0).x = -BT16_25.k1 / 2
        ' Base plate k1 by l, P thick, from -j - g - BT11.h - k up to where the cross plate
        ' starts.
        myTMP(0).z = -BT16_25.j - BT16_25.g - BT11.h - BT16_25.k
        myTMP(1) = myTMP(0)
        myTMP(1).x = myTMP(0).x + BT16_25.k1
        myTMP(2) = myTMP(1)
        myTMP(2).y = myTMP(1).y + BT16_25.l
        myTMP(3) = myTMP(2)
        myTMP(3).x = myTMP(0).x
        myTMP(4) = myTMP(0)
        myTMP(4).z = myTMP(0).z + BT16_25.P
        myTempPart = PlaSurProj(4, myTMP, myTMP(4).z - myTMP(0).z)
        myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
        myTempPart.Dispose()

        ' The lower eye mirrors the upper one: a trapezoid from width p1 at the base plate to 2r
        ' at z = -LiEMass, then the eye cylinder there, so the two eye centres end up LiEMass
        ' apart.
        myTMP(0).x = -BT16_25.p1 / 2
        myTMP(0).y = -BT16_25.SG / 2
        myTMP(0).z = -BT16_25.j - BT16_25.g - BT11.h - BT16_25.k
        myTMP(1) = myTMP(0)
        myTMP(1).x = myTMP(0).x + BT16_25.p1
        myTMP(2) = myTMP(1)
        myTMP(2).x = BT16_25.r
        myTMP(2).z = -LiEMass    '-50
        myTMP(3) = myTMP(2)
        myTMP(3).x = myTMP(3).x - 2 * BT16_25.r
        myTMP(4) = myTMP(0)
        myTMP(4).y = myTMP(0).y + BT16_25.SG
        myTempPart = PlaSurProj(4, myTMP, BT16_25.SG)
        myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
        myTempPart.Dispose()

        myTMP(0).x = 0
        myTMP(0).y = -BT16_25.SG / 2
        myTMP(0).z = -LiEMass '-50
        myTMP(1) = myTMP(0)
        myTMP(1).y = myTMP(1).y + BT16_25.SG
        myTempPart = PlaZyl(myTMP(0), myTMP(1), BT16_25.r * 2)
        myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
        myTempPart.Dispose()

        Li_16_25 = myResult
    End Function

End Module
