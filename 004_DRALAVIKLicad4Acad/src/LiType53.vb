' Builds console solids for type-53 articles. Li53 picks the builder from the fifth character of
' the article number, sending "1" to Li_53_19 and anything else to Li_53_29, and then attaches the
' xdata. Li_53_29 reuses Li_53_19 through a rewritten article number and the module field
' N_typ53_29, which replaces Li_53_19's extrusion length while it is set and is put back to 0
' afterwards. It then adds head plates, a plate bar, struts, stiffeners and bores in turned copies
' and lifts the whole by h.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType53

    '-----------------------------------------------------------------------------
    '   Konsolen
    '   Artikelnummer: XXXX 53 U S
    '       XXXX    	Grundbezeichnung
    '       U           Unterscheidungsnummer
    '       S           "0" Muster
    '                   "1" ohne Lisegakonsole
    '                   "9" Sonderausführung
    '-----------------------------------------------------------------------------

    Private N_typ53_29 As Double
    ''' <summary>
    ''' DimPkt gets two points on the z axis from LiHoehendiff and E1, both in Li_53_29 and in
    ''' Li_53_19 when no override is set. N_typ53_29, declared above, is that override; Li_53_29
    ''' sets it only around its Li_53_19 call.
    ''' </summary>
    Private DimPkt(2) As TypeDefs.Vector

    '-----------------------------------------------------------------------------
    '   Unterverteiler zusammenstellen
    '-----------------------------------------------------------------------------
    Public Function Li53(ByVal strLiArtikel As String) As Solid3d

        ' Mid is 1-based, so this tests the fifth character: "123419" goes to Li_53_19 and
        ' "123429" to Li_53_29. Any other character, including the empty result from a string
        ' shorter than five characters, takes the Li_53_29 path.
        If Mid(strLiArtikel, 5, 1) = "1" Then
            Li53 = Li_53_19(strLiArtikel)
            xDataFuncs.AddXdataToLISEGApart(Li53, strLiArtikel, -99999, -99999, -99999)
        Else
            Li53 = Li_53_29(strLiArtikel)
            ' Only the Li_53_29 path records LiBreiteEing in the middle numeric slot, because that
            ' width sets the head-plate length there.
            xDataFuncs.AddXdataToLISEGApart(Li53, strLiArtikel, -99999, GlobalVars.LiBreiteEing, -99999)
        End If

    End Function

    ''' <summary>
    ''' Builds the console alone as two extruded profiles plus two bores on each side. Each bore is
    ''' placed for the negative-y side and then mirrored by negating y.
    ''' </summary>
    Public Function Li_53_19(ByVal strLiArtikel As String) As Solid3d

        Dim Type53_19 As TypeStructs.TYPE53_19
        Dim ObjTyp53_19 As Solid3d

        Dim TypeObjekt(15) As TypeDefs.Vector
        Dim a As Double, b As Double, c As Double, d As Double, e As Double, f As Double, g As Double, h As Double
        Dim j As Double, k As Double
        Dim m As Object, n As Double, o As Double, p As Double
        Dim a1 As Double, y2 As Double, z1 As Double, b1 As Double, y As Double, z As Double, R As Double
        Dim ylin1 As Double, zylin1 As Double, ylin2 As Double, zylin2 As Double
        Dim objZylinder As Solid3d = Nothing

        '-----------------------------------------------------------------------------
        '   Konsolen
        '   Artikelnummer: XXXX 53 U S  U=Unterscheidungsnummer; S=1 ohne Lisegakonsole
        '-----------------------------------------------------------------------------
        Type53_19 = GlobalDbVar.DimDataDb.LiDB_GetType53_19(strLiArtikel)

        ' N_typ53_29 is non-zero only during the call from Li_53_29. In that case the table h is
        ' replaced by that console's n, so the extrusion length follows the other table.
        If Not N_typ53_29 = 0 Then
            Type53_19.h = N_typ53_29
        Else
            DimPkt(0).x = 0
            DimPkt(0).y = 0
            DimPkt(0).z = System.Math.Abs(GlobalVars.LiHoehendiff)
            DimPkt(1).x = 0
            DimPkt(1).y = 0
            DimPkt(1).z = -Type53_19.E1 - Type53_19.s
        End If

        ' a and c are the outer y at the top and bottom of each side wall. k = F·tan20° makes the
        ' wall lean 20° from vertical over the height F, with the bottom wider. (e,f) is the inner
        ' top corner, stepped back s at right angles to the wall. g is where the inner face,
        ' parallel to the outer one, meets the floor at z=s.
        a = Type53_19.c / 2 + Type53_19.s * System.Math.Cos(20 * System.Math.PI / 180) + Type53_19.l * System.Math.Cos(110 * System.Math.PI / 180)
        b = Type53_19.F
        k = Type53_19.F * System.Math.Tan(20 * System.Math.PI / 180)
        c = a + k
        d = 0
        e = a - Type53_19.s * System.Math.Cos(20 * System.Math.PI / 180)
        f = b - Type53_19.s * System.Math.Sin(20 * System.Math.PI / 180)
        j = (f - Type53_19.s) * System.Math.Tan(20 * System.Math.PI / 180)
        g = e + j
        h = Type53_19.s

        ' Points 0..7 go round the profile in the plane x=-h/2: the outer bottom runs from -c to c
        ' at z=0, the walls rise to z=F with square-cut tops, and the inner floor lies between ±g
        ' at z=s.
        TypeObjekt(0).x = -Type53_19.h / 2
        TypeObjekt(0).y = a
        TypeObjekt(0).z = b

        TypeObjekt(1).x = TypeObjekt(0).x
        TypeObjekt(1).y = c
        TypeObjekt(1).z = d

        TypeObjekt(2).x = TypeObjekt(0).x
        TypeObjekt(2).y = -c
        TypeObjekt(2).z = d

        TypeObjekt(3).x = TypeObjekt(0).x
        TypeObjekt(3).y = -a
        TypeObjekt(3).z = b

        TypeObjekt(4).x = TypeObjekt(0).x
        TypeObjekt(4).y = -e
        TypeObjekt(4).z = f

        TypeObjekt(5).x = TypeObjekt(0).x
        TypeObjekt(5).y = -g
        TypeObjekt(5).z = h

        TypeObjekt(6).x = TypeObjekt(0).x
        TypeObjekt(6).y = g
        TypeObjekt(6).z = h

        TypeObjekt(7).x = TypeObjekt(0).x
        TypeObjekt(7).y = e
        TypeObjekt(7).z = f

        TypeObjekt(8) = TypeObjekt(0)
        TypeObjekt(8).x = TypeObjekt(8).x + Type53_19.h


        ObjTyp53_19 = Draw3Dobjects.PlaSurProj(8, TypeObjekt, Type53_19.h)

        ' The second profile is a block standing on the floor at z=s. It is a1 wide, H1 long in x,
        ' and its top is at s+E1.
        TypeObjekt(0).x = -Type53_19.H1 / 2
        TypeObjekt(0).y = -Type53_19.a1 / 2
        TypeObjekt(0).z = Type53_19.s

        TypeObjekt(1).x = TypeObjekt(0).x
        TypeObjekt(1).y = -Type53_19.a1 / 2
        ' The corner chamfer rises at 70°: over the horizontal step (a1-f1)/2 it climbs that step
        ' times tan70°, so it ends at the top at y=-f1/2. For example, a1=40 and f1=30 give a step
        ' of 5 and a climb of about 13.74.
        TypeObjekt(1).z = Type53_19.s + Type53_19.E1 - (Type53_19.a1 - Type53_19.f1) / 2 * System.Math.Tan(70 * System.Math.PI / 180)

        TypeObjekt(2).x = TypeObjekt(0).x
        TypeObjekt(2).y = -Type53_19.f1 / 2
        TypeObjekt(2).z = Type53_19.s + Type53_19.E1

        TypeObjekt(3).x = TypeObjekt(0).x
        ' The top recess is n1 deep, with flanks only 20° below horizontal that move n1·tan70°
        ' inward. Points 4..6 mirror points 3..1 about y=0.
        TypeObjekt(3).y = TypeObjekt(2).y + Type53_19.n1 * System.Math.Tan(70 * System.Math.PI / 180)
        TypeObjekt(3).z = TypeObjekt(2).z - Type53_19.n1

        TypeObjekt(4).x = TypeObjekt(0).x
        TypeObjekt(4).y = -TypeObjekt(3).y
        TypeObjekt(4).z = TypeObjekt(3).z

        TypeObjekt(5).x = TypeObjekt(0).x
        TypeObjekt(5).y = -TypeObjekt(2).y
        TypeObjekt(5).z = TypeObjekt(2).z

        TypeObjekt(6).x = TypeObjekt(0).x
        TypeObjekt(6).y = -TypeObjekt(1).y
        TypeObjekt(6).z = TypeObjekt(1).z

        TypeObjekt(7) = TypeObjekt(0)
        TypeObjekt(7).y = -TypeObjekt(7).y

        TypeObjekt(8) = TypeObjekt(0)
        TypeObjekt(8).x = TypeObjekt(8).x + Type53_19.H1

        objZylinder = Draw3Dobjects.PlaSurProj(8, TypeObjekt, Type53_19.H1)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, objZylinder)
        objZylinder.Dispose()

        '--------------------------------------------------------------------------------------------------------
        '--------------------------------------------------------------------------------------------------------
        '   Berechnung der Vorderkante  

        m = System.Math.Tan(70 * System.Math.PI / 180)
        n = System.Math.Tan(-20 * System.Math.PI / 180)
        o = -Type53_19.c / 2
        p = Type53_19.F + Type53_19.l * System.Math.Sin(250 * System.Math.PI / 180) _
                        + Type53_19.s * System.Math.Sin(340 * System.Math.PI / 180)
        ' Here a1 is a local variable, not Type53_19.a1. Equating n·y+a1 with m·y+b1 gives the
        ' crossing (y,z); n-m ≈ -3.11 is a fixed non-zero value.
        a1 = p - n * o
        y2 = -(Type53_19.a1 / 2)
        z1 = Type53_19.s + Type53_19.E1 - ((Type53_19.a1 - Type53_19.f1) / 2 * System.Math.Tan(70 * System.Math.PI / 180))
        b1 = z1 - m * y2
        y = (b1 - a1) / (n - m)                            ' y-Achsenabschnitt der Konsolvorderkante
        z = m * y + b1                                     ' z-Achsenabschnitt

        R = (Math.nmWurzel(Math.nmQuadrat(o - y) + Math.nmQuadrat(p - z)) - Type53_19.L2) / 2

        ylin1 = o + R * System.Math.Cos(-20 * System.Math.PI / 180)
        zylin1 = p + R * System.Math.Sin(-20 * System.Math.PI / 180)
        ylin2 = ylin1 + Type53_19.L2 * System.Math.Cos(-20 * System.Math.PI / 180)
        zylin2 = zylin1 + Type53_19.L2 * System.Math.Sin(-20 * System.Math.PI / 180)

        ' oberen Loch ausbohren
        TypeObjekt(0).x = 0.0
        TypeObjekt(0).y = ylin1
        TypeObjekt(0).z = zylin1

        TypeObjekt(1).x = 0.0
        TypeObjekt(1).y = ylin2
        TypeObjekt(1).z = zylin2
        objZylinder = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_19.D2)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, objZylinder)
        objZylinder.Dispose()

        ' Negating y moves the bore to the right wall; x and z stay as they are because the
        ' profile is symmetric about y=0.
        TypeObjekt(0).y = -TypeObjekt(0).y
        TypeObjekt(1).y = -TypeObjekt(1).y
        objZylinder = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_19.D2)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, objZylinder)
        objZylinder.Dispose()

        ' unteren Loch ausbohren
        TypeObjekt(0).x = 0.0
        ' 160° points opposite to -20°, so the lower bore starts s plus d21/2 outward from (o,p),
        ' outside the wall, and runs to the crossing (y,z).
        TypeObjekt(0).y = o + (Type53_19.s + Type53_19.d21 / 2) * System.Math.Cos(160 * System.Math.PI / 180)
        TypeObjekt(0).z = p + (Type53_19.s + Type53_19.d21 / 2) * System.Math.Sin(160 * System.Math.PI / 180)

        TypeObjekt(1).x = 0.0
        TypeObjekt(1).y = y
        TypeObjekt(1).z = z

        objZylinder = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_19.d21)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, objZylinder)
        objZylinder.Dispose()

        TypeObjekt(0).y = -TypeObjekt(0).y
        TypeObjekt(1).y = -TypeObjekt(1).y
        objZylinder = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_19.d21)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, objZylinder)
        objZylinder.Dispose()

        ' No xdata is added here: Li53 adds it, and in the Li_53_29 path the returned solid is
        ' moved and merged further first.
        Return ObjTyp53_19

    End Function

    '-----------------------------------------------------------------------------
    '   Konsolen
    '
    '   Konsole mit Winkelgleitstück
    '
    '   Artikelnummer: XXXX 53 U S
    '-----------------------------------------------------------------------------
    Public Function Li_53_29(ByVal strLiArtikel As String) As Solid3d

        ' Builds the console with slide. It starts from Li_53_19's console, moves every added part
        ' by Transfervek and pairs it with copies turned by π about Z, then lifts the result by h.
        ' Struts and stiffeners get four copies each, two of them also shifted by -B in y.
        Dim strHelp As String
        Dim Type53_19 As TypeStructs.TYPE53_19
        Dim Type53_29 As TypeStructs.TYPE53_29
        Dim TypeObjekt(15) As TypeDefs.Vector
        Dim Transfervek As TypeDefs.Vector
        Dim ObjTyp53_19 As Solid3d

        strHelp = strLiArtikel

        Type53_29 = GlobalDbVar.DimDataDb.LiDB_GetType53_29(strLiArtikel)
        ' h is published through GlobalVars.TYP53_29_X before anything is built.
        GlobalVars.TYP53_29_X = Type53_29.h

        '   Konsole mit Winkelgleitstück: Aufruf LiType53_19
        strLiArtikel = Left(strLiArtikel, 4) + "1" + Mid(strLiArtikel, 6, 1)
        ' The key has just been rewritten to "1" plus the sixth character, dropping anything after
        ' it, so "123429" becomes "123419". This lookup and Li_53_19 both use that key and read
        ' the same 53_19 data.
        Type53_19 = GlobalDbVar.DimDataDb.LiDB_GetType53_19(strLiArtikel)

        DimPkt(0).x = 0
        DimPkt(0).y = 0
        DimPkt(0).z = System.Math.Abs(GlobalVars.LiHoehendiff)
        DimPkt(1).x = 0
        DimPkt(1).y = 0
        DimPkt(1).z = -Type53_19.E1

        TypeObjekt(0).x = 0
        TypeObjekt(0).y = 0
        ' The console is raised by c/2-g here; with the final lift it ends c/2-g+h higher.
        TypeObjekt(0).z = Type53_29.c / 2 - Type53_29.g
        '   Höhe Winkelgleitstück für Aufruf LiType53_19 sichern
        N_typ53_29 = Type53_29.n
        ' N_typ53_29 was set to n just above so that Li_53_19 uses n as its extrusion length. It
        ' is reset to 0 after the call so that later direct calls use their own h.
        ObjTyp53_19 = Li_53_19(strLiArtikel)
        TransformObjFuncs.MoveObject(ObjTyp53_19, TypeObjekt(0).x, TypeObjekt(0).y, TypeObjekt(0).z)

        TypeObjekt(0).x = 0
        TypeObjekt(0).y = 0
        TypeObjekt(0).z = -Type53_19.E1
        ' Transfervek = (0,0,-E1). It has no x or y part, so applying it before or after a turn
        ' about Z lands a part in the same place.
        Transfervek = TypeObjekt(0)

        strLiArtikel = strHelp
        N_typ53_29 = 0

        '-----------------------------------------------------------------------------
        '   Kopfplatte
        '-----------------------------------------------------------------------------
        TypeObjekt(0).x = Type53_29.a / 2 + Type53_29.s
        ' The head plate is extruded along y from y=-(LiBreiteEing+Ages)/2, over the length point
        ' 8 minus point 0, which is LiBreiteEing+Ages.
        TypeObjekt(0).y = -GlobalVars.LiBreiteEing / 2 - Type53_29.Ages / 2
        TypeObjekt(0).z = 0

        ' In x-z the points form a C open toward -x: a web s thick between x=a/2 and a/2+s over
        ' the full height h, with flanges F long and s thick at the bottom and top.
        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).z = Type53_29.h

        TypeObjekt(2) = TypeObjekt(1)
        TypeObjekt(2).x = TypeObjekt(2).x - Type53_29.F

        TypeObjekt(3) = TypeObjekt(2)
        TypeObjekt(3).z = TypeObjekt(3).z - Type53_29.s

        TypeObjekt(4) = TypeObjekt(3)
        TypeObjekt(4).x = TypeObjekt(1).x - Type53_29.s

        TypeObjekt(5) = TypeObjekt(4)
        TypeObjekt(5).z = Type53_29.s

        TypeObjekt(6) = TypeObjekt(5)
        TypeObjekt(6).x = TypeObjekt(2).x

        TypeObjekt(7) = TypeObjekt(6)
        TypeObjekt(7).z = 0

        TypeObjekt(8) = TypeObjekt(0)
        TypeObjekt(8).y = TypeObjekt(8).y + GlobalVars.LiBreiteEing + Type53_29.Ages

        Dim ObjTyp53_29 As Entity = Draw3Dobjects.PlaSurProj(8, TypeObjekt, TypeObjekt(8).y - TypeObjekt(0).y)

        ' Konsole auf der Kopfplatte platzieren
        TransformObjFuncs.MoveObject(ObjTyp53_29, Transfervek.x, Transfervek.y, Transfervek.z)
        '   Kopf. kopie erstellen und einsetzen
        Dim ObjTyp53_29b As Entity = CType(ObjTyp53_29.Clone, Entity)
        ' The clone is taken after the move, so the copy keeps the -E1 shift; the π turn makes the
        ' opposite head plate.
        TransformObjFuncs.RotateObjectAboutZ(ObjTyp53_29b, System.Math.PI)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29)
        ObjTyp53_29.Dispose()
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29b)
        ObjTyp53_29b.Dispose()

        '-----------------------------------------------------------------------------
        '   Konsolenplatte
        '-----------------------------------------------------------------------------
        TypeObjekt(0).x = -Type53_29.a / 2 + 4
        ' The plate bar has size d and runs from x=-a/2+4 to a/2-4, 8 shorter than a, at y=-B/2
        ' and z=s+c/2.
        TypeObjekt(0).y = -Type53_29.B / 2
        TypeObjekt(0).z = Type53_29.s + Type53_29.c / 2

        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).x = Type53_29.a / 2 - 4

        ObjTyp53_29 = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_29.d)
        TransformObjFuncs.MoveObject(ObjTyp53_29, Transfervek.x, Transfervek.y, Transfervek.z)

        '   Konsol. kopie erstellen und einsetzen
        ObjTyp53_29b = CType(ObjTyp53_29.Clone, Entity)
        TransformObjFuncs.RotateObjectAboutZ(ObjTyp53_29b, System.Math.PI)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29b)
        ObjTyp53_29.Dispose()
        ObjTyp53_29b.Dispose()

        '-----------------------------------------------------------------------------
        '   Konsolenstreben
        '-----------------------------------------------------------------------------
        TypeObjekt(0).x = -Type53_29.a / 2 + 4
        TypeObjekt(0).y = -Type53_29.B / 2
        TypeObjekt(0).z = Type53_29.s + Type53_29.c / 2

        TypeObjekt(1) = TypeObjekt(0)
        ' The strut ends at -a/2 - s + F + 0.5. With a=100, s=10 and F=40 it runs from x=-46 to
        ' -19.5.
        TypeObjekt(1).x = -Type53_29.a / 2 - Type53_29.s + Type53_29.F + 0.5

        ObjTyp53_29 = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_29.c)
        TransformObjFuncs.MoveObject(ObjTyp53_29, Transfervek.x, Transfervek.y, Transfervek.z)
        '   Konsol. kopie erstellen und einsetzen
        TypeObjekt(5).x = 0
        ' The four struts are: the original; b, turned then shifted by -B in y; c, turned; and d,
        ' turned, shifted and turned back. If the turn is about the Z axis through the origin,
        ' they fill all four pairings of x side and y=±B/2.
        TypeObjekt(5).y = -Type53_29.B
        TypeObjekt(5).z = 0

        ObjTyp53_29b = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_29.c)
        TransformObjFuncs.RotateObjectAboutZ(ObjTyp53_29b, System.Math.PI)
        TransformObjFuncs.MoveObject(ObjTyp53_29b, TypeObjekt(5).x, TypeObjekt(5).y, TypeObjekt(5).z)
        TransformObjFuncs.MoveObject(ObjTyp53_29b, Transfervek.x, Transfervek.y, Transfervek.z)

        Dim ObjTyp53_29c As Entity = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_29.c)
        TransformObjFuncs.RotateObjectAboutZ(ObjTyp53_29c, System.Math.PI)
        TransformObjFuncs.MoveObject(ObjTyp53_29c, Transfervek.x, Transfervek.y, Transfervek.z)

        Dim ObjTyp53_29d As Entity = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_29.c)
        TransformObjFuncs.RotateObjectAboutZ(ObjTyp53_29d, System.Math.PI)
        TransformObjFuncs.MoveObject(ObjTyp53_29d, TypeObjekt(5).x, TypeObjekt(5).y, TypeObjekt(5).z)
        TransformObjFuncs.RotateObjectAboutZ(ObjTyp53_29d, System.Math.PI)
        TransformObjFuncs.MoveObject(ObjTyp53_29d, Transfervek.x, Transfervek.y, Transfervek.z)

        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29b)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29c)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29d)
        ObjTyp53_29.Dispose()
        ObjTyp53_29b.Dispose()
        ObjTyp53_29c.Dispose()
        ObjTyp53_29d.Dispose()

        '-----------------------------------------------------------------------------
        '   Versteifungsplatten
        '-----------------------------------------------------------------------------
        TypeObjekt(0) = TypeObjekt(1)
        ' The stiffeners start where the struts end, because TypeObjekt(1) still holds the strut
        ' end; they are 3 long in x with size F. This block has to stay after the strut block.
        TypeObjekt(1).x = TypeObjekt(1).x + 3

        ObjTyp53_29 = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_29.F)
        TransformObjFuncs.MoveObject(ObjTyp53_29, Transfervek.x, Transfervek.y, Transfervek.z)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29)
        ObjTyp53_29.Dispose()
        '   Versteifungsplatten-Kopie erstellen und einsetzen
        TypeObjekt(5).x = 0
        TypeObjekt(5).y = -Type53_29.B
        TypeObjekt(5).z = 0

        ObjTyp53_29 = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_29.F)
        TransformObjFuncs.RotateObjectAboutZ(ObjTyp53_29, System.Math.PI)
        TransformObjFuncs.MoveObject(ObjTyp53_29, TypeObjekt(5).x, TypeObjekt(5).y, TypeObjekt(5).z)
        TransformObjFuncs.MoveObject(ObjTyp53_29, Transfervek.x, Transfervek.y, Transfervek.z)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29)
        ObjTyp53_29.Dispose()

        ObjTyp53_29 = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_29.F)
        TransformObjFuncs.RotateObjectAboutZ(ObjTyp53_29, System.Math.PI)
        TransformObjFuncs.MoveObject(ObjTyp53_29, Transfervek.x, Transfervek.y, Transfervek.z)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29)
        ObjTyp53_29.Dispose()

        ObjTyp53_29 = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_29.F)
        TransformObjFuncs.RotateObjectAboutZ(ObjTyp53_29, System.Math.PI)
        TransformObjFuncs.MoveObject(ObjTyp53_29, TypeObjekt(5).x, TypeObjekt(5).y, TypeObjekt(5).z)
        TransformObjFuncs.RotateObjectAboutZ(ObjTyp53_29, System.Math.PI)
        TransformObjFuncs.MoveObject(ObjTyp53_29, Transfervek.x, Transfervek.y, Transfervek.z)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29)
        ObjTyp53_29.Dispose()

        '-----------------------------------------------------------------------------
        '   Bohrungen Konsolenplatte
        '-----------------------------------------------------------------------------

        ' Bohrung vorne
        TypeObjekt(0).x = -Type53_29.a / 2
        ' The front bore has size D2 and spans x=-a/2..a/2 at the plate-bar height. It lies z in
        ' from the y where the head plate starts.
        TypeObjekt(0).y = -GlobalVars.LiBreiteEing / 2 - Type53_29.Ages / 2 + Type53_29.z
        TypeObjekt(0).z = Type53_29.s + Type53_29.c / 2

        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).x = Type53_29.a / 2

        ObjTyp53_29 = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_29.D2)
        TransformObjFuncs.MoveObject(ObjTyp53_29, Transfervek.x, Transfervek.y, Transfervek.z)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29)
        ObjTyp53_29.Dispose()

        ObjTyp53_29 = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_29.D2)
        TransformObjFuncs.RotateObjectAboutZ(ObjTyp53_29, System.Math.PI)
        TransformObjFuncs.MoveObject(ObjTyp53_29, Transfervek.x, Transfervek.y, Transfervek.z)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29)
        ObjTyp53_29.Dispose()

        ' Bohrung hinten
        TypeObjekt(0).x = -Type53_29.a / 2 - Type53_29.s - Type53_29.D1 / 2
        ' The rear bore has size D1 and reaches D1/2 past x=±(a/2+s), so it spans a+2s+D1 in x.
        TypeObjekt(0).y = -GlobalVars.LiBreiteEing / 2 - Type53_29.Ages / 2 + Type53_29.z
        TypeObjekt(0).z = Type53_29.s + Type53_29.c / 2

        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).x = Type53_29.a / 2 + Type53_29.s + Type53_29.D1 / 2

        ObjTyp53_29 = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_29.D1)
        TransformObjFuncs.MoveObject(ObjTyp53_29, Transfervek.x, Transfervek.y, Transfervek.z)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29)
        ObjTyp53_29.Dispose()

        ObjTyp53_29 = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type53_29.D1)
        TransformObjFuncs.RotateObjectAboutZ(ObjTyp53_29, System.Math.PI)
        TransformObjFuncs.MoveObject(ObjTyp53_29, Transfervek.x, Transfervek.y, Transfervek.z)
        ObjTyp53_19.BooleanOperation(BooleanOperationType.BoolUnite, ObjTyp53_29)
        ObjTyp53_29.Dispose()

        ' The final lift by h; Li53 then attaches the xdata to the returned solid.
        TransformObjFuncs.MoveObject(ObjTyp53_19, 0, 0, Type53_29.h)

        Li_53_29 = ObjTyp53_19

    End Function

End Module
