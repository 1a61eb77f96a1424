' Builds a Solid3d for a type 54 article from DimDataDb records and module-level state shared with
' the rest of the program (insertPartManual, LiRohrDM, LiEMass, LiHoehendiff). Li54 is the entry
' point. It picks a builder from the article's fifth character and, for variants 1 and 2, from
' whether LiRohrDM is below 420; it then shifts the result in z and attaches xdata. The 54.1
' builders draw closed line-and-arc sections below the centre and turn each into a solid of the
' record's length l with PlaSurProjFromFaceDef. They then unite a curved shell with a web and its
' half-turned copy. The 54.2 and 54.3 builders unite type 42 solids at both ends with a sleeve:
' 54.2 reuses a 54.1 builder through a rewritten article number, and 54.3 draws its own 90° shell.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Module LiType54
    ''' <summary>
    ''' Returns the assembled solid for strLiArtikel. When insertPartManual is set, LiRohrDM is
    ''' looked up from the article and LiHoehendiff becomes minus half of it; otherwise both keep
    ''' whatever values the module already holds, so they must be set before the call.
    ''' </summary>
    Public Function Li54(ByVal strLiArtikel As String) As Solid3d
        '# of type 54
        Li54 = Nothing

        If insertPartManual Then
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
            LiHoehendiff = -LiRohrDM / 2
        End If


        ' Mid is 1-based, so the fifth character picks the variant, and any character other than
        ' "1" or "2" falls to 54.3. The 420 test chooses between the builder that finds shell
        ' corners by intersection (a) and the one with fixed 240°–300° corners (b).
        If (Mid(strLiArtikel, 5, 1) = "1") Then       '# type 54.1
            If (LiRohrDM < 420) Then Li54 = Li_54_19a(strLiArtikel) Else Li54 = Li_54_19b(strLiArtikel)

        ElseIf (Mid(strLiArtikel, 5, 1) = "2") Then   '# type 54.2
            If (LiRohrDM < 420) Then Li54 = Li_54_29a(strLiArtikel) Else Li54 = Li_54_29b(strLiArtikel)

        Else    '# type 54.3
            Li54 = Li_54_39(strLiArtikel)
        End If

        ' Moves by −LiHoehendiff in z; in the manual case that is +LiRohrDM / 2, e.g. 300 gives
        ' +150. The LiEMass stored as xdata is whatever the builder left, and the 54.1 builders
        ' (also reached from 54.2) reset it to Rmax when insertPartManual is set.
        MoveObject(Li54, 0.0, 0.0, -LiHoehendiff)
        AddXdataToLISEGApart(Li54, strLiArtikel, LiEMass, -99999, -99999)
    End Function

    ''' <summary>
    ''' Builds the 54.1 part: a curved shell between radii EMass − s and EMass, plus a web between
    ''' radii LiRohrDM / 2 and EMass − s, copied to the other side. All sections lie in the plane x
    ''' = −l/2 around centre XW(10).
    ''' </summary>
    Public Function Li_54_19a(ByVal strLiArtikel As String) As Solid3d
        Dim type54_19 As TYPE54_19
        Dim EMass, y1, z1, Alpha1, Alpha2, y2, z2 As Double
        Dim y3, z3, y4, z4, Alpha21, Alpha22 As Double
        Dim XW(15) As Vector
        Dim ent(0) As Entity
        Dim PlaS1, PlaS2, PlaS3 As Solid3d

        type54_19 = DimDataDb.LiDB_GetType54_19(strLiArtikel)
        ' With insertPartManual the shared LiEMass is overwritten from the record; EMass is the
        ' outer shell radius for the rest of the function.
        If (insertPartManual = True) Then LiEMass = type54_19.Rmax
        EMass = LiEMass

        XW(10).x = -type54_19.l / 2
        XW(10).y = 0
        XW(10).z = 0

        '# calculate the two points lying in yz-plane (which define the first plane of the surface)
        calc_schnittpunkt(Math.Tan(PI * (60 / 180)), -1, type54_19.s / 2 / Math.Sin(PI * (30 / 180)), XW(10).y, XW(10).z, EMass, y1, z1, y2, z2)
        XW(0).x = XW(10).x
        If (z1 <= z2) Then
            XW(0).y = y1
            XW(0).z = z1
        Else
            XW(0).y = y2
            XW(0).z = z2
        End If

        XW(3) = XW(0)
        XW(3).y = -XW(3).y
        Alpha1 = Math.Atan2(XW(0).z - XW(10).z, XW(0).y - XW(10).y)
        ' 3π − Alpha1 is the angle of the mirrored point (−y, z) up to a whole turn: Atan2 gives
        ' −120° for a lower-left point, and 540° + 120° = 660° names the same direction as 300°,
        ' so the arc is symmetric about straight down.
        Alpha2 = (3 * PI / 2) + ((3 * PI / 2) - Alpha1)

        calc_schnittpunkt(Math.Tan(PI * (60 / 180)), -1, type54_19.s / 2 / Math.Sin(PI * (30 / 180)), XW(10).y, XW(10).z, EMass - type54_19.s, y3, z3, y4, z4)
        XW(1).x = XW(10).x
        If (z3 <= z4) Then
            XW(1).y = y3
            XW(1).z = z3
        Else
            XW(1).y = y4
            XW(1).z = z4
        End If

        XW(2) = XW(1)
        XW(2).y = -XW(2).y
        Alpha21 = Math.Atan2(XW(1).z - XW(10).z, XW(1).y - XW(10).y)
        Alpha22 = (3 * PI / 2) + ((3 * PI / 2) - Alpha21)

        ' The four curves run in order around the shell section: outer-to-inner line, inner arc,
        ' mirrored line, outer arc, so they close.
        ent(UBound(ent)) = CreateLine(XW(0), XW(1), "X")

        ReDim Preserve ent(UBound(ent) + 1)
        ent(UBound(ent)) = CreateArc(XW(10), EMass - type54_19.s, Alpha21, Alpha22, "X")

        ReDim Preserve ent(UBound(ent) + 1)
        ent(UBound(ent)) = CreateLine(XW(2), XW(3), "X")

        ReDim Preserve ent(UBound(ent) + 1)
        ent(UBound(ent)) = CreateArc(XW(10), EMass, Alpha1, Alpha2, "X")

        XW(2) = XW(0)
        XW(2).x = XW(2).x + type54_19.l
        PlaS1 = PlaSurProjFromFaceDef(ent, type54_19.l, "XZ")
        ' The inner corner and its angle become the start of the web section's inner arc.
        XW(0) = XW(1)
        Alpha1 = Alpha21

        '# calculate the two points lying at the right support of sleeve
        calc_schnittpunkt(Math.Tan(PI * (60 / 180)), -1, -(type54_19.s / 2 / Math.Sin(PI * (30 / 180))), XW(10).y, XW(10).z, EMass - type54_19.s, y1, z1, y2, z2)
        XW(3).x = XW(10).x
        If (z1 <= z2) Then
            XW(3).y = y1
            XW(3).z = z1
        Else
            XW(3).y = y2
            XW(3).z = z2
        End If
        Alpha21 = Math.Atan2(XW(3).z - XW(10).z, XW(3).y - XW(10).y)

        '# calculate the two points lying at the left support of sleeve
        calc_schnittpunkt(Math.Tan(PI * (60 / 180)), -1, type54_19.s / 2 / Math.Sin(PI * (30 / 180)), XW(10).y, XW(10).z, LiRohrDM / 2, y3, z3, y4, z4)
        XW(1).x = XW(10).x
        If (z3 <= z4) Then
            XW(1).y = y3
            XW(1).z = z3
        Else
            XW(1).y = y4
            XW(1).z = z4
        End If
        Alpha22 = Math.Atan2(XW(1).z - XW(10).z, XW(1).y - XW(10).y)

        '# calculate the two points lying at the left support of sleeve
        calc_schnittpunkt(Math.Tan(PI * (60 / 180)), -1, -(type54_19.s / 2 / Math.Sin(PI * (30 / 180))), XW(10).y, XW(10).z, LiRohrDM / 2, y3, z3, y4, z4)
        XW(2).x = XW(10).x
        If (z3 <= z4) Then
            XW(2).y = y3
            XW(2).z = z3
        Else
            XW(2).y = y4
            XW(2).z = z4
        End If
        Alpha2 = Math.Atan2(XW(2).z - XW(10).z, XW(2).y - XW(10).y)

        ' ReDim without Preserve starts a fresh list for the web: line on the positive-offset
        ' face, arc on LiRohrDM / 2, line on the negative-offset face, arc on EMass − s back to
        ' the start.
        ReDim ent(0)
        ent(UBound(ent)) = CreateLine(XW(0), XW(1), "X")

        ReDim Preserve ent(UBound(ent) + 1)
        ent(UBound(ent)) = CreateArc(XW(10), LiRohrDM / 2, Alpha22, Alpha2, "X")

        ReDim Preserve ent(UBound(ent) + 1)
        ent(UBound(ent)) = CreateLine(XW(2), XW(3), "X")

        ReDim Preserve ent(UBound(ent) + 1)
        ent(UBound(ent)) = CreateArc(XW(10), EMass - type54_19.s, Alpha1, Alpha21, "X")

        XW(1) = XW(0)
        XW(1).x = XW(1).x + type54_19.l
        PlaS2 = PlaSurProjFromFaceDef(ent, type54_19.l, "XZ")

        For Each e As Entity In ent
            e.Dispose()
        Next

        ' A half turn about Z sends (x, y, z) to (−x, −y, z), so the clone is the web on the
        ' opposite side of the centre with z unchanged.
        PlaS3 = PlaS2.Clone
        RotateObjectAboutZ(PlaS3, PI)
        ' Both webs are united into PlaS1, and each argument solid is disposed after its union.
        PlaS1.BooleanOperation(BooleanOperationType.BoolUnite, PlaS2)
        PlaS2.Dispose()
        PlaS1.BooleanOperation(BooleanOperationType.BoolUnite, PlaS3)
        PlaS3.Dispose()

        Li_54_19a = PlaS1
    End Function

    ''' <summary>
    ''' The same shell-plus-two-webs part as Li_54_19a, but the shell corners sit at fixed 240° and
    ''' 300°, and the webs use a 70° line with offset s / 2 / sin 20° instead of 60° and s.
    ''' </summary>
    Public Function Li_54_19b(ByVal strLiArtikel As String) As Solid3d
        Dim type54_19 As TYPE54_19
        Dim EMass, Alpha1, Alpha2, Alpha3, Alpha4, x1, x2, x3, x4, y1, y2, y3, y4 As Double
        Dim XW(15) As Vector
        Dim ent(0) As Entity
        Dim PlaS1, PlaS2, PlaS3 As Solid3d

        type54_19 = DimDataDb.LiDB_GetType54_19(strLiArtikel)
        If (insertPartManual = True) Then LiEMass = type54_19.Rmax
        EMass = LiEMass

        XW(10).x = -type54_19.l / 2
        XW(10).y = 0
        XW(10).z = 0

        '# calculate upper left point
        XW(0).x = XW(10).x
        ' Outer corner at 240° on radius EMass: cos 240° = −0.5 and sin 240° ≈ −0.866, so EMass =
        ' 500 gives (−250, −433).
        XW(0).y = XW(10).y + EMass * Math.Cos(PI * (240 / 180))
        XW(0).z = XW(10).z + EMass * Math.Sin(PI * (240 / 180))

        XW(3) = XW(0)
        XW(3).y = -XW(3).y

        '# calculate upper right point
        XW(1).x = XW(10).x
        XW(1).y = XW(10).y + (EMass - type54_19.s) * Math.Cos(PI * (240 / 180))
        XW(1).z = XW(10).z + (EMass - type54_19.s) * Math.Sin(PI * (240 / 180))

        XW(2) = XW(1)
        XW(2).y = -XW(2).y

        ent(UBound(ent)) = CreateLine(XW(0), XW(1), "X")

        ReDim Preserve ent(UBound(ent) + 1)
        ' 4π/3 to 5π/3 is 240° to 300°, matching the corner angles, so the lines and arcs meet.
        ent(UBound(ent)) = CreateArc(XW(10), EMass - type54_19.s, 4 * PI / 3, 5 * PI / 3, "X")

        ReDim Preserve ent(UBound(ent) + 1)
        ent(UBound(ent)) = CreateLine(XW(2), XW(3), "X")

        ReDim Preserve ent(UBound(ent) + 1)
        ent(UBound(ent)) = CreateArc(XW(10), EMass, 4 * PI / 3, 5 * PI / 3, "X")

        XW(2) = XW(0)
        XW(2).x = XW(2).x + type54_19.l
        PlaS1 = PlaSurProjFromFaceDef(ent, type54_19.l, "XZ")

        '# calculate the two points which define the left support of sleeve (the first plane of the surface)
        calc_schnittpunkt(Math.Tan(PI * (70 / 180)), -1, type54_19.s / 2 / Math.Sin(PI * (20 / 180)), XW(10).y, XW(10).z, EMass - type54_19.s, x1, y1, x2, y2)
        XW(0).x = XW(10).x
        If (y1 <= y2) Then
            XW(0).y = x1
            XW(0).z = y1
        Else
            XW(0).y = x2
            XW(0).z = y2
        End If
        Alpha1 = Math.Atan2(XW(0).z - XW(10).z, XW(0).y - XW(10).y)

        calc_schnittpunkt(Math.Tan(PI * (70 / 180)), -1, -(type54_19.s / 2 / Math.Sin(PI * (20 / 180))), XW(10).y, XW(10).z, EMass - type54_19.s, x1, y1, x2, y2)
        XW(3).x = XW(10).x
        If (y1 <= y2) Then
            XW(3).y = x1
            XW(3).z = y1
        Else
            XW(3).y = x2
            XW(3).z = y2
        End If
        Alpha2 = Math.Atan2(XW(3).z - XW(10).z, XW(3).y - XW(10).y)

        calc_schnittpunkt(Math.Tan(PI * (70 / 180)), -1, type54_19.s / 2 / Math.Sin(PI * (20 / 180)), XW(10).y, XW(10).z, LiRohrDM / 2, x3, y3, x4, y4)
        XW(1).x = XW(10).x
        If (y3 <= y4) Then
            XW(1).y = x3
            XW(1).z = y3
        Else
            XW(1).y = x4
            XW(1).z = y4
        End If
        Alpha3 = Math.Atan2(XW(1).z - XW(10).z, XW(1).y - XW(10).y)

        calc_schnittpunkt(Math.Tan(PI * (70 / 180)), -1, -(type54_19.s / 2 / Math.Sin(PI * (20 / 180))), XW(10).y, XW(10).z, LiRohrDM / 2, x3, y3, x4, y4)
        XW(2).x = XW(10).x
        If (y3 <= y4) Then
            XW(2).y = x3
            XW(2).z = y3
        Else
            XW(2).y = x4
            XW(2).z = y4
        End If
        Alpha4 = Math.Atan2(XW(2).z - XW(10).z, XW(2).y - XW(10).y)

        ReDim ent(0)
        ent(UBound(ent)) = CreateLine(XW(0), XW(1), "X")

        ReDim Preserve ent(UBound(ent) + 1)
        ent(UBound(ent)) = CreateArc(XW(10), LiRohrDM / 2, Alpha3, Alpha4, "X")

        ReDim Preserve ent(UBound(ent) + 1)
        ent(UBound(ent)) = CreateLine(XW(2), XW(3), "X")

        ReDim Preserve ent(UBound(ent) + 1)
        ent(UBound(ent)) = CreateArc(XW(10), EMass - type54_19.s, Alpha1, Alpha2, "X")

        XW(1) = XW(0)
        XW(1).x = XW(1).x + type54_19.l
        PlaS2 = PlaSurProjFromFaceDef(ent, type54_19.l, "XZ")

        ' The mirrored web copy is made as in Li_54_19a, and both unions happen before the two
        ' argument solids are disposed.
        PlaS3 = PlaS2.Clone
        RotateObjectAboutZ(PlaS3, PI)
        PlaS1.BooleanOperation(BooleanOperationType.BoolUnite, PlaS2)
        PlaS1.BooleanOperation(BooleanOperationType.BoolUnite, PlaS3)
        PlaS2.Dispose()
        PlaS3.Dispose()

        Li_54_19b = PlaS1
    End Function

    ''' <summary>
    ''' Builds the 54.2 part for LiRohrDM below 420: two type 42 solids, one per end, united with a
    ''' sleeve from Li_54_19a. type54_29 supplies l and, with insertPartManual, an Rmax for LiEMass,
    ''' which Li_54_19a then overwrites with the 54.1 record's Rmax.
    ''' </summary>
    Public Function Li_54_29a(ByVal strLiArtikel As String) As Solid3d
        Dim TempArtikel As String
        Dim type54_29 As TYPE54_29
        Dim type42 As TYPE42
        Dim XW(15) As Vector
        Dim RotPt, MovPt As Vector
        Dim Solid0 As Solid3d
        Dim Solid1 As Solid3d
        Dim ent As Entity

        TempArtikel = strLiArtikel
        type54_29 = DimDataDb.LiDB_GetType54_29(strLiArtikel)
        If (insertPartManual = True) Then LiEMass = type54_29.Rmax

        '# Tragstrang-/Rohrauswahl
        strLiArtikel = "42" & Mid(strLiArtikel, 3, 2) & "19"
        type42 = DimDataDb.LiDB_GetType42(strLiArtikel)

        ' After the quarter turn about X, the solid moves by −l/2 + B/2 in x and −e in y, which
        ' places it at the left end.
        MovPt.x = -type54_29.l / 2 + type42.B / 2
        MovPt.y = -type42.e
        MovPt.z = 0

        Solid0 = Li42(strLiArtikel)
        RotateObjectAboutX(Solid0, PI / 2)
        MoveObject(Solid0, MovPt.x, MovPt.y, MovPt.z)

        ' The half-turned clone (x → −x, y → −y) puts the second type 42 solid at the right end,
        ' on the opposite side in y.
        Solid1 = Solid0.Clone
        RotateObjectAboutZ(Solid1, PI)
        Solid0.BooleanOperation(BooleanOperationType.BoolUnite, Solid1)
        Solid1.Dispose()

        ' Rebuilds a six-character article with "1" in fifth place, e.g. "541223" becomes
        ' "541213", so the sleeve comes from the 54.1 builder and its record.
        strLiArtikel = Left(TempArtikel, 4) & "1" & Mid(TempArtikel, 6, 1)

        '# Verpressung
        Solid1 = Li_54_19a(strLiArtikel)
        Solid0.BooleanOperation(BooleanOperationType.BoolUnite, Solid1)
        Solid1.Dispose()
        strLiArtikel = TempArtikel

        Li_54_29a = Solid0
    End Function

    ''' <summary>
    ''' Same as Li_54_29a, for LiRohrDM of 420 and above, with the sleeve from Li_54_19b.
    ''' </summary>
    Public Function Li_54_29b(ByVal strLiArtikel As String) As Solid3d
        Dim TempArtikel As String
        Dim type54_29 As TYPE54_29
        Dim type42 As TYPE42
        Dim XW(15) As Vector
        Dim RotPt, MovPt As Vector
        Dim Solid0 As Solid3d
        Dim Solid1 As Solid3d
        Dim ent As Entity

        TempArtikel = strLiArtikel
        type54_29 = DimDataDb.LiDB_GetType54_29(strLiArtikel)
        If (insertPartManual = True) Then LiEMass = type54_29.Rmax

        '# Tragstrang-/Rohrauswahl
        strLiArtikel = "42" & Mid(strLiArtikel, 3, 2) & "19"
        type42 = DimDataDb.LiDB_GetType42(strLiArtikel)

        MovPt.x = -type54_29.l / 2 + type42.B / 2
        MovPt.y = -type42.e
        MovPt.z = 0

        Solid0 = Li42(strLiArtikel)
        RotateObjectAboutX(Solid0, PI / 2)
        MoveObject(Solid0, MovPt.x, MovPt.y, MovPt.z)

        Solid1 = Solid0.Clone
        RotateObjectAboutZ(Solid1, PI)
        Solid0.BooleanOperation(BooleanOperationType.BoolUnite, Solid1)
        Solid1.Dispose()

        ' The fifth character becomes "1" so the sleeve comes from the 54.1 builder, e.g. "542305"
        ' gives "542315".
        strLiArtikel = Left(TempArtikel, 4) & "1" & Mid(TempArtikel, 6, 1)
        Solid1 = Li_54_19b(strLiArtikel)
        Solid0.BooleanOperation(BooleanOperationType.BoolUnite, Solid1)
        Solid1.Dispose()

        Li_54_29b = Solid0
    End Function

    ''' <summary>
    ''' Builds the 54.3 part: type 42 solids at both ends, a third one when l is at least 800, and a
    ''' 90° shell between radii LiRohrDM / 2 and LiRohrDM / 2 + s. LiEMass is not set here, so Li54
    ''' writes whatever value the module holds.
    ''' </summary>
    Public Function Li_54_39(ByVal strLiArtikel As String) As Solid3d
        Dim TempArtikel As String
        Dim type54_39 As TYPE54_39
        Dim type42 As TYPE42
        Dim XW(15) As Vector
        Dim RotPt, MovPt As Vector
        Dim ent(0) As Entity
        Dim Solid0, Solid1 As Solid3d

        TempArtikel = strLiArtikel
        type54_39 = DimDataDb.LiDB_GetType54_39(strLiArtikel)

        '# Tragstrang-/Rohrauswahl
        strLiArtikel = "42" & Mid(strLiArtikel, 3, 2) & "19"
        type42 = DimDataDb.LiDB_GetType42(strLiArtikel)

        MovPt.x = -type54_39.l / 2 + type42.B / 2
        MovPt.y = -type42.e
        MovPt.z = 0

        Solid0 = Li42(strLiArtikel)
        RotateObjectAboutX(Solid0, PI / 2)
        MoveObject(Solid0, MovPt.x, MovPt.y, MovPt.z)

        Solid1 = Solid0.Clone
        RotateObjectAboutZ(Solid1, PI)
        Solid0.BooleanOperation(BooleanOperationType.BoolUnite, Solid1)
        Solid1.Dispose()

        If type54_39.l >= 800 Then
            Solid1 = Li42(strLiArtikel)
            RotateObjectAboutX(Solid1, PI / 2)
            ' The extra solid gets only the y offset −e and not the end x offset, so it stays at
            ' the x position Li42 gives it.
            MoveObject(Solid1, 0, MovPt.y, 0)
            Solid0.BooleanOperation(BooleanOperationType.BoolUnite, Solid1)
            Solid1.Dispose()
        End If

        strLiArtikel = TempArtikel

        ' Shell corners lie at 225° on radii LiRohrDM / 2 + s and LiRohrDM / 2 and are mirrored to
        ' 315°; e.g. LiRohrDM = 400 and s = 10 put XW(0) at about (−148.5, −148.5).
        XW(0).x = -type54_39.l / 2
        XW(0).y = (LiRohrDM / 2 + type54_39.s) * Math.Cos(PI * (225 / 180))
        XW(0).z = (LiRohrDM / 2 + type54_39.s) * Math.Sin(PI * (225 / 180))
        XW(1).x = -type54_39.l / 2
        XW(1).y = (LiRohrDM / 2) * Math.Cos(PI * (225 / 180))
        XW(1).z = (LiRohrDM / 2) * Math.Sin(PI * (225 / 180))

        XW(2) = XW(1)
        XW(2).y = -XW(2).y
        XW(3) = XW(0)
        XW(3).y = -XW(3).y

        ent(UBound(ent)) = CreateLine(XW(0), XW(1), "X")

        XW(10).x = -type54_39.l / 2
        XW(10).y = 0
        XW(10).z = 0

        ReDim Preserve ent(UBound(ent) + 1)
        ' Arcs from 225° to 315° join each corner pair, closing a section centred on straight
        ' down.
        ent(UBound(ent)) = CreateArc(XW(10), LiRohrDM / 2, 225 / 180 * PI, 315 / 180 * PI, "X")
        ReDim Preserve ent(UBound(ent) + 1)
        ent(UBound(ent)) = CreateLine(XW(2), XW(3), "X")
        ReDim Preserve ent(UBound(ent) + 1)
        ent(UBound(ent)) = CreateArc(XW(10), LiRohrDM / 2 + type54_39.s, 225 / 180 * PI, 315 / 180 * PI, "X")
        XW(1) = XW(0)
        XW(1).x = XW(1).x + type54_39.l
        Solid1 = PlaSurProjFromFaceDef(ent, type54_39.l, "XZ")

        '# Verpressung
        Solid0.BooleanOperation(BooleanOperationType.BoolUnite, Solid1)
        Solid1.Dispose()

        Li_54_39 = Solid0
    End Function
End Module
