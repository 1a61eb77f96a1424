' Builds AutoCAD 3D solids for type-49 articles from an article number. Li49 picks one of three
' builders from characters of the number. Each builder reads its dimension record from DimDataDb,
' chains lines and arcs into a closed outline, extrudes it with PlaSurProjFromFaceDef and then
' carves it by Boolean subtraction of rotated copies, cylinders and recess bodies. The builders
' share module-wide state: when insertPartManual is set they overwrite LiDreh90 and LiRohrDM
' (Li_49_0 also overwrites LiBreiteArtikel); otherwise they rely on the caller having set these
' beforehand. The temporary cutting solids are disposed after use, and Li49 attaches extended data
' to the result before returning it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DRALAVIK.Licad4Acad.TypeStructs

Module LiType49

    Function Li49(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        ' Mid returns text, so this is a string comparison. If characters 5–6 are "05", Li_49_0
        ' builds the old-style fastening. If they are "11" or "12", the sixth character is "1" or
        ' "2" and Li_49_1 is used. Values such as "20" or "35" fall through to Li_49_2.
        If Mid(strLiArtikel, 5, 2) < "10" Then
            'alte Befestigungen

            Li49 = Li_49_0(strLiArtikel)
        Else
            ' Vorrohrausgabe
            If Mid(strLiArtikel, 6, 1) = "1" Or Mid(strLiArtikel, 6, 1) = "2" Then

                Li49 = Li_49_1(strLiArtikel)
            Else
                Li49 = Li_49_2(strLiArtikel)
            End If
        End If
        ' Runs after whichever branch built the solid, so all three variants receive the same
        ' extended data; the three -99999 values are passed unchanged.
        xDataFuncs.AddXdataToLISEGApart(Li49, strLiArtikel, -99999, -99999, -99999)
    End Function

    ''' <summary>
    ''' Builds the old fastening: a six-cornered step outline in the plane x = -t/2, extruded by t,
    ''' minus its own copy turned half a turn about Z.
    ''' </summary>
    Public Function Li_49_0(strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim Data As TYPE49_0
        Dim p(15) As Vector
        '-----------------------------------------------------------------------------
        'Entnehmen der Daten aus der DB
        '-----------------------------------------------------------------------------
        Data = DimDataDb.LiDB_GetType49_0(strLiArtikel)

#Disable Warning IDE0059
        ' For manual insertion the shared globals get fixed defaults (no rotation, article width
        ' 100), and the pipe diameter is looked up from the clamp number. Otherwise the caller's
        ' values are used, so LiBreiteArtikel must already hold the article width.
        If insertPartManual Then
            LiDreh90 = 0
            LiBreiteArtikel = 100
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If
#Enable Warning IDE0059
        '-----------------------------------------------------------------------------
        'Ermittlung der Geometrie
        '-----------------------------------------------------------------------------
        'Bodenfläche des Profilstahls zeichnen

        p(0).x = -Data.t / 2
        ' The outline starts at half the article width plus 3. With LiBreiteArtikel = 100, C = 20,
        ' B = 40 and A = 60, the corners are (y, z) = (-51.5, 0), (-71.5, 0), (-71.5, 40), (-11.5,
        ' 40), (-11.5, 20) and (-51.5, 20); the last line closes back to the start.
        p(0).y = -(LiBreiteArtikel + 3) / 2
        p(0).z = 0
        p(1) = p(0)
        p(1).y = p(1).y - Data.C
        p(2) = p(1)
        p(2).z = p(2).z + Data.B
        p(3) = p(2)
        p(3).y = p(3).y + Data.A
        p(4) = p(3)
        p(4).z = p(4).z - Data.B / 2
        p(5) = p(4)
        p(5).y = p(0).y

        Dim Solid1 As Solid3d = PlaSurProjFromFaceDef({CreateLine(p(0), p(1), "X"),
                                                      CreateLine(p(1), p(2), "X"),
                                                      CreateLine(p(2), p(3), "X"),
                                                      CreateLine(p(3), p(4), "X"),
                                                      CreateLine(p(4), p(5), "X"),
                                                      CreateLine(p(5), p(0), "X")}, Data.t, "YZ")
        '------------------------------------------------------------------------------
        'S2 erzeugen und von S1 abziehen
        '------------------------------------------------------------------------------
        Dim Solid2 As Solid3d = Nothing
        ' Subtracting the half-turned clone removes whatever volume the body shares with that
        ' copy; if the two do not meet, Solid1 keeps its shape.
        Solid2 = CType(Solid1.Clone, Solid3d)
        RotateObjectAboutZ(Solid2, Math.PI)
        Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, Solid2)
        Solid2.Dispose()

        Return Solid1
    End Function

    ''' <summary>
    ''' Builds the clamp variant: half a clamp profile (all y ≤ 0) wrapped around a pipe circle
    ''' centred at y = 0, z = e with sheet thickness s. It is extruded over the width a, trimmed
    ''' against its half-turned copy and drilled with cross holes of D2.
    ''' </summary>
    Public Function Li_49_1(strLiArtikel As String) As Solid3d
        Dim Data As TYPE49_1

        Dim alphaa, alphai, alphao, dyao, dyai, dyo As Double

        Dim p(15) As Vector
        Dim vLine() As Autodesk.AutoCAD.DatabaseServices.Entity
        Dim Solid1 As Solid3d = Nothing
        Dim Solid2 As Solid3d = Nothing

        '------------------------------------------------------------------------------
        'KlemmBereich herstellen
        '------------------------------------------------------------------------------

        '------------------------------------------------------------------------------
        'Entnehmen der Daten aus der DB
        '------------------------------------------------------------------------------
        Data = DimDataDb.LiDB_GetType49_1(strLiArtikel)

#Disable Warning IDE0059
        ' LiRohrDM feeds every angle below, so outside manual insertion the caller must have set
        ' it. The arcsines need F ≤ LiRohrDM; beyond that, Math.Asin returns NaN.
        If insertPartManual Then
            LiDreh90 = 0
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If
#Enable Warning IDE0059

        '------------------------------------------------------------------------------
        'Ermittlung der Geometrie
        '------------------------------------------------------------------------------
        Solid1 = Nothing
        '1. Plattenunterkante

        p(10).x = 0
        p(10).y = 0
        p(10).z = Data.e
        ' Each angle/height pair fixes where a straight edge meets a circle, with R = LiRohrDM/2.
        ' Because R·sin(alphaa) = F/2, the point (y = -F/2, z = e + dyao) lies on the pipe circle.
        ' Likewise (y = -F/2 - s, z = e + dyo) and (y = -s, z = e - dyai) lie on the outer circle
        ' of radius R + s. Example: LiRohrDM = 100 and F = 60 give alphaa ≈ 0.6435 and dyao =
        ' 50·0.8 = 40.
        alphaa = Math.Asin(Data.F / LiRohrDM)
        dyao = LiRohrDM / 2 * Math.Cos(alphaa)
        alphao = Math.Asin((Data.F + 2 * Data.s) / (LiRohrDM + 2 * Data.s))
        dyo = (LiRohrDM / 2 + Data.s) * Math.Cos(alphao)
        alphai = Math.Asin(Data.s / (LiRohrDM / 2 + Data.s))
        dyai = (LiRohrDM / 2 + Data.s) * Math.Cos(alphai)

        p(10).x = -Data.a / 2
        p(10).y = 0
        p(10).z = Data.e
        p(11) = p(10)
        p(11).x = Data.a / 2
        p(0).x = p(10).x
        p(0).y = -Data.F / 2 - Data.s
        p(0).z = Data.h
        p(1) = p(0)
        p(1).y = p(1).y + Data.s
        ' vLine is built one entity at a time, each segment starting where the previous one ended.
        ' The path goes down the inner web at y = -F/2, round the pipe arc to its bottom, down the
        ' centre line to z = 0, out along the base to y = -B/2, up by s, back to y = -s, up to the
        ' outer arc, round it, and up the outer web to z = h.
        ReDim vLine(0)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).z = p(10).z + dyao
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        ' Angles are measured from +Y towards +Z around p(10). π/2 + alphaa lands on (y = -F/2, z
        ' = e + dyao), and 3π/2 lands on the pipe bottom (y = 0, z = e - R), where the next line
        ' starts.
        vLine(UBound(vLine)) = CreateArc(p(10), (LiRohrDM / 2), (Math.PI / 2) + alphaa, (Math.PI / 2) * 3, "X")
        p(0).y = 0
        p(0).z = Data.e - LiRohrDM / 2
        p(1) = p(0)
        p(1).z = 0
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).y = p(1).y - Data.B / 2
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).z = p(1).z + Data.s
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).y = -Data.s
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).z = p(10).z - dyai
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        ' The outer arc's angles reproduce the two outer-circle points. 3π/2 - alphai gives y =
        ' -s, where the previous line stopped. π/2 + alphao gives (y = -F/2 - s, z = e + dyo),
        ' from which the last line climbs to z = h and closes the loop at the first point.
        vLine(UBound(vLine)) = CreateArc(p(10), LiRohrDM / 2 + Data.s, (Math.PI / 2) + alphao, (Math.PI / 2) * 3 - alphai, "X")
        p(0).y = -Data.F / 2 - Data.s
        p(0).z = p(10).z + dyo
        p(1) = p(0)
        p(1).z = Data.h
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")

        Dim dFaceDepth As Double = Data.a

        ' The profile is extruded over the width a. Removing the half-turned copy cuts away any
        ' part that overlaps its mirror image across the origin.
        Solid1 = PlaSurProjFromFaceDef(vLine, dFaceDepth, "YZ")
        Solid2 = CType(Solid1.Clone, Solid3d)
        RotateObjectAboutZ(Solid2, Math.PI)
        Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, Solid2)

        Solid2.Dispose()

        'oberen ZylinderAUSSPARUNG
        p(0).x = 0
        ' Each hole cylinder runs 6s along Y, from y = -3s to +3s, so it cuts any wall inside that
        ' band around the centre plane. The top hole sits on x = 0 at height n + l.
        p(0).y = -3 * Data.s
        p(0).z = Data.n + Data.l
        p(1) = p(0)
        p(1).y = p(0).y + 6 * Data.s
        Solid2 = PlaZyl(p(0), p(1), Data.D2)
        Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, Solid2)
        Solid2.Dispose()
        ' If c is zero, one middle hole is cut on x = 0 at height n. Otherwise two holes are cut
        ' at x = ±c/2, plus a third on x = 0 at height O only when O is non-zero.
        If Data.c = 0 Then
            'mittlerer Zylinder
            p(0).x = 0
            p(0).y = -3 * Data.s
            p(0).z = Data.n
            p(1) = p(0)
            p(1).y = p(0).y + 6 * Data.s
            Solid2 = PlaZyl(p(0), p(1), Data.D2)
            Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, Solid2)
            Solid2.Dispose()
        Else
            'mittlerer Zylinder links
            p(0).x = -Data.c / 2
            p(0).y = -3 * Data.s
            p(0).z = Data.n
            p(1) = p(0)
            p(1).y = p(0).y + 6 * Data.s
            Solid2 = PlaZyl(p(0), p(1), Data.D2)
            Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, Solid2)
            Solid2.Dispose()

            'mittlerer Zylinder rechts
            p(0).x = Data.c / 2
            p(0).y = -3 * Data.s
            p(0).z = Data.n
            p(1) = p(0)
            p(1).y = p(0).y + 6 * Data.s
            Solid2 = PlaZyl(p(0), p(1), Data.D2)
            Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, Solid2)
            Solid2.Dispose()
            'mittlerer Zylinder Mitte
            If Data.O <> 0 Then
                p(0).x = 0
                p(0).y = -3 * Data.s
                p(0).z = Data.O
                p(1) = p(0)
                p(1).y = p(0).y + 6 * Data.s
                Solid2 = PlaZyl(p(0), p(1), Data.D2)
                Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, Solid2)
                Solid2.Dispose()
            End If
        End If
        Return Solid1
    End Function

    ''' <summary>
    ''' Builds the remaining variant: a U channel with wall t, width a and height vFF, extruded over
    ''' BB. It is then cut by rotated copies as the article ending requires, and given slots, pipe
    ''' seats, a vertical recess and four bolt holes.
    ''' </summary>
    Function Li_49_2(strLiArtikel As String) As Solid3d

        Dim Data As TYPE49_2


        ' Everything after the sixth character selects the extra cuts below (G2A, G2P, G3, G4) and
        ' whether the seat pieces are tilted. The article number needs at least six characters, or
        ' Substring throws ArgumentOutOfRangeException.
        Dim strArtikelEnding As String = strLiArtikel.Substring(6, strLiArtikel.Length - 6)



        Dim l1, l2, swp, spu, x1, y1, x2, y2 As Double

        Dim p(15) As Vector
        Dim Solid1 As Solid3d = Nothing
        Dim Solid2 As Solid3d = Nothing
        '------------------------------------------------------------------------------
        'CAD-Zeichnung erstellen
        '------------------------------------------------------------------------------
        'Entnehmen der Daten aus der DB
        '------------------------------------------------------------------------------
        Data = DimDataDb.LiDB_GetType49_2(strLiArtikel)

#Disable Warning IDE0059
        If insertPartManual Then
            LiDreh90 = 0
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If
#Enable Warning IDE0059

        ' InStr searches the whole article number, prefix included. Example: vFF = 80 with E1 =
        ' 100 gives a ratio of 0.8 > 0.75, so vFF becomes 53.6; vFF = 70 (ratio 0.7) is kept. All
        ' later uses of vFF see the reduced value.
        If InStr(strLiArtikel, "G") > 0 Then
            ' Geschweißte Befestigungen , take out last spacer
            If (Data.vFF / Data.E1) > 0.75 Then
                Data.vFF = 0.67 * (Data.vFF)
            End If
        End If

        ' The outline is a U in the plane y = -BB/2. It runs from the top of the left wall at
        ' height vFF down its inner face to the floor at z = t, across to x = a/2 - t, up and over
        ' the right wall, down to z = 0, back along the bottom, and up the left outer face to the
        ' start.
        p(0).x = -Data.a / 2
        p(0).y = -Data.BB / 2
        p(0).z = Data.vFF
        p(1) = p(0)
        p(1).x = p(1).x + Data.t
        Dim vLine(0) As Autodesk.AutoCAD.DatabaseServices.Entity

        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).z = Data.t
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).x = Data.a / 2 - Data.t
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).z = Data.vFF
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).x = p(1).x + Data.t
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).z = 0
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).x = -Data.a / 2
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).z = Data.vFF
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")


        p(10).x = 0
        p(10).y = 0
        p(10).z = 0
        p(11).x = 0
        p(11).y = Data.BB
        p(11).z = 0

        Solid1 = PlaSurProjFromFaceDef(vLine, Data.BB, "YZ")

        ' Each rotation block clones Solid1 as it stands after the earlier cuts, turns the clone
        ' about the X axis through (0, 0, E1) and subtracts it, so order matters. G2A takes only
        ' the quarter turn, G2P only the half turn, G3 the quarter and three-quarter turns, and G4
        ' all three.
        If strArtikelEnding = "G3" Or strArtikelEnding = "G4" Or strArtikelEnding = "G2A" Then
            Dim v As Point3d = New Point3d(0, 0, Data.E1)

            Dim trans As Matrix3d = Matrix3d.Rotation(PI / 2, Vector3d.XAxis, v)
            Dim myFloor As Solid3d = CType(Solid1.Clone, Solid3d)
            myFloor.TransformBy(trans)
            Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, myFloor)
            myFloor.Dispose()
        End If

        If strArtikelEnding = "G3" Or strArtikelEnding = "G4" Then
            Dim v As Point3d = New Point3d(0, 0, Data.E1)

            Dim trans As Matrix3d = Matrix3d.Rotation(3 * (PI / 2), Vector3d.XAxis, v)
            Dim myFloor As Solid3d = CType(Solid1.Clone, Solid3d)
            myFloor.TransformBy(trans)
            Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, myFloor)
            myFloor.Dispose()
        End If

        If strArtikelEnding = "G4" Or strArtikelEnding = "G2P" Then
            Dim v As Point3d = New Point3d(0, 0, Data.E1)
            Dim trans As Matrix3d = Matrix3d.Rotation(PI, Vector3d.XAxis, v)
            Dim myFloor As Solid3d = CType(Solid1.Clone, Solid3d)
            myFloor.TransformBy(trans)
            Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, myFloor)
            myFloor.Dispose()
        End If

        'Löcher für Auflagergurtschellen
        p(0).x = -Data.a / 2 + Data.t
        p(0).y = -Data.t / 2
        p(0).z = Data.t
        p(1) = p(0)
        p(1).x = p(0).x + Data.a - 2 * Data.t
        p(2) = p(1)
        p(2).y = p(1).y + Data.t
        p(3) = p(2)
        p(3).x = p(0).x
        p(4) = p(0)
        p(4).z = p(0).z + Data.vFF - Data.s - Data.t
        Solid2 = PlaSurProj(4, p, p(4).z - p(0).z)
        ' Solid3 keeps an uncut copy of the slot body so the same rotations can cut matching slots
        ' for the endings handled above. It is disposed once those cuts are done.
        Dim Solid3 As Solid3d = CType(Solid2.Clone, Solid3d)
        Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, Solid2)
        Solid2.Dispose()

        If strArtikelEnding = "G3" Or strArtikelEnding = "G4" Or strArtikelEnding = "G2A" Then
            Using solidCut As Solid3d = CType(Solid3.Clone, Solid3d)
                Dim v As New Point3d(0, 0, Data.E1)

                Dim trans As Matrix3d = Matrix3d.Rotation(PI / 2, Vector3d.XAxis, v)
                solidCut.TransformBy(trans)
                Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, solidCut)
            End Using
        End If
        If strArtikelEnding = "G3" Or strArtikelEnding = "G4" Then
            Using solidCut As Solid3d = CType(Solid3.Clone, Solid3d)
                Dim v As New Point3d(0, 0, Data.E1)

                Dim trans As Matrix3d = Matrix3d.Rotation(3 * (PI / 2), Vector3d.XAxis, v)
                solidCut.TransformBy(trans)
                Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, solidCut)
            End Using
        End If
        If strArtikelEnding = "G2P" Or strArtikelEnding = "G4" Then
            Using solidCut As Solid3d = CType(Solid3.Clone, Solid3d)
                Dim v As New Point3d(0, 0, Data.E1)
                Dim trans As Matrix3d = Matrix3d.Rotation(PI, Vector3d.XAxis, v)
                solidCut.TransformBy(trans)
                Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, solidCut)
            End Using
        End If
        Solid3.Dispose()

        'Aussparungen für Rohraufnahme
        l1 = Math.Asin((Data.F / LiRohrDM))
        l2 = (LiRohrDM / 2) * Math.Cos(l1)

        swp = Math.Asin((Data.F + (2 * Data.s)) / (LiRohrDM + (2 * Data.s)))
        spu = ((LiRohrDM / 2) + Data.s) * Math.Cos(swp)
        p(10).x = (-Data.a + Data.t - Data.B) / 2
        p(10).y = 0
        p(10).z = Data.E1
        p(11) = p(10)
        p(11).x = p(11).x + Data.B
        p(0).x = p(10).x
        p(0).y = -Data.e - Data.c
        p(0).z = Data.E1 - Data.F / 2 - Data.s
        p(1) = p(0)
        p(1).z = p(1).z + Data.s
        ReDim vLine(0)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).y = -l2
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        ' The sweep from π + l1 to 2π - l1 covers the lower part of the circle, from y = -l2 to
        ' +l2, with both ends at z = E1 - F/2.
        vLine(UBound(vLine)) = CreateArc(p(10), LiRohrDM / 2, Math.PI + l1, (Math.PI * 2) - l1, "X")
        p(0).y = l2
        p(1) = p(0)
        p(1).y = p(10).y + Data.e + Data.c
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).z = p(1).z - Data.s
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        p(0) = p(1)
        p(1).y = spu
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
        ReDim Preserve vLine(0 To UBound(vLine) + 1)
        vLine(UBound(vLine)) = CreateArc(p(10), LiRohrDM / 2 + Data.s, Math.PI + swp, (Math.PI * 2) - swp, "X")
        p(0).y = -spu
        p(1).y = -Data.e - Data.c
        ReDim Preserve vLine(0 To UBound(vLine) + 1)

        vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")

        Dim trans1 As Matrix3d = Matrix3d.Rotation(PI / 4, Vector3d.XAxis, New Point3d(0, 0, Data.E1))
        Dim p1 As Solid3d = PlaSurProjFromFaceDef(vLine, Data.B, "YZ")
        ' Four seat pieces are made from one. p2 is p1 given a half turn by RotateObjectAboutX and
        ' lifted by 2·E1, placing it on the other side of the axis height E1. p3 and p4 are
        ' half-turned about Z to serve the opposite end.
        Dim p2 As Solid3d = CType(p1.Clone, Solid3d)
        RotateObjectAboutX(p2, PI)

        MoveObject(p2, 0, 0, (2 * Data.E1))
        Dim p3 As Solid3d = CType(p1.Clone, Solid3d)
        RotateObjectAboutZ(p3, PI)
        Dim p4 As Solid3d = CType(p2.Clone, Solid3d)
        RotateObjectAboutZ(p4, PI)
        ' ap is False only when nothing follows the sixth character. It also decides whether the
        ' bolt-hole cylinders below receive the same π/4 tilt about height E1 as the seat pieces.
        Dim ap As Boolean = Not strArtikelEnding.Equals(String.Empty)
        If ap Then
            p1.TransformBy(trans1)
            p2.TransformBy(trans1)
            p3.TransformBy(trans1)
            p4.TransformBy(trans1)


        End If

        Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, p1)
        Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, p2)
        Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, p3)
        Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, p4)
        p1.Dispose()
        p2.Dispose()
        p3.Dispose()
        p4.Dispose()
        '***************************
        'senkrechte Aussparung
        '
        If (calc_schnittpunkt(Math.Atan(Math.PI / 3), -1, 0, Data.BB / 2, (Data.E1 - Data.vFF), (LiRohrDM / 2) + Data.s, x1, y1, x2, y2)) Then
            p(10).x = -Data.a / 2
            p(10).y = 0
            p(10).z = Data.E1
            l1 = Math.Asin(((Data.E1 - Data.vFF) - y1) / ((LiRohrDM / 2) + Data.s))
            ReDim vLine(0)

            ' The recess outline is the arc plus three lines: from the arc start out to (y =
            ' -BB/2, z = vFF), across to y = +BB/2, and back to the arc end. Using the arc's own
            ' StartPoint and EndPoint makes the loop close exactly.
            Dim arcaussparung1 As Arc = CreateArc(p(10), LiRohrDM / 2, Math.PI + l1, (Math.PI * 2) - l1, "X")
            vLine(UBound(vLine)) = arcaussparung1

            p(0).x = arcaussparung1.StartPoint.X
            p(0).y = arcaussparung1.StartPoint.Y
            p(0).z = arcaussparung1.StartPoint.Z

            p(1).x = p(0).x
            p(1).y = -Data.BB / 2
            p(1).z = Data.vFF
            ReDim Preserve vLine(0 To UBound(vLine) + 1)
            vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1)
            p(1).y = Data.BB / 2
            ReDim Preserve vLine(0 To UBound(vLine) + 1)
            vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")

            p(0) = p(1)
            p(1).x = arcaussparung1.EndPoint.X
            p(1).y = arcaussparung1.EndPoint.Y
            p(1).z = arcaussparung1.EndPoint.Z
            ReDim Preserve vLine(0 To UBound(vLine) + 1)
            vLine(UBound(vLine)) = CreateLine(p(0), p(1), "X")
            p(0) = p(1)
            p(0).x = p(0).x + Data.t
            ' Extruded by t; the copy half-turned about Z cuts the matching recess at the other
            ' end of the channel.
            p1 = PlaSurProjFromFaceDef(vLine, Data.t, "YZ")


            p2 = CType(p1.Clone, Solid3d)
            RotateObjectAboutZ(p2, PI)

            Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, p2)
            Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, p1)
            p2.Dispose()
            p1.Dispose()
        End If
        '***************************************************************
        'Schraubenaussparung1 vorne
        p(0).x = -Data.a / 2 + Data.t / 2
        p(0).y = -Data.e
        p(0).z = Data.E1 + 2 * Data.F
        p(1) = p(0)
        p(1).z = p(0).z - 4 * Data.F
        Solid2 = PlaZyl(p(0), p(1), Data.D2)
        If ap Then Solid2.TransformBy(trans1)
        Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, Solid2)
        Solid2.Dispose()
        ' Schraubenaussparung2 vorne
        p(0).x = -Data.a / 2 + Data.t / 2
        p(0).y = Data.e
        p(0).z = Data.E1 + 2 * Data.F
        p(1) = p(0)
        p(1).z = p(0).z - 4 * Data.F
        Solid2 = PlaZyl(p(0), p(1), Data.D2)
        If ap Then Solid2.TransformBy(trans1)
        Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, Solid2)
        Solid2.Dispose()

        'Schraubenaussparung1 hinten
        p(0).x = Data.a / 2 - Data.t / 2
        p(0).y = -Data.e
        p(0).z = Data.E1 + 2 * Data.F
        p(1) = p(0)
        p(1).z = p(0).z - 4 * Data.F
        Solid2 = PlaZyl(p(0), p(1), Data.D2)
        If ap Then Solid2.TransformBy(trans1)
        Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, Solid2)
        Solid2.Dispose()

        'Schraubenaussparung2 hinten
        p(0).x = Data.a / 2 - Data.t / 2
        p(0).y = Data.e
        p(0).z = Data.E1 + 2 * Data.F
        p(1) = p(0)
        p(1).z = p(0).z - 4 * Data.F
        Solid2 = PlaZyl(p(0), p(1), Data.D2)
        If ap Then Solid2.TransformBy(trans1)

        Solid1.BooleanOperation(BooleanOperationType.BoolSubtract, Solid2)
        Solid2.Dispose()

        ' Assigning to the function name returns Solid1, which Li49 then passes on for extended
        ' data.
        Li_49_2 = Solid1

    End Function

End Module
