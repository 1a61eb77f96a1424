' Builds the solid for a type-52 article from its looked-up dimensions. A channel cross-section
' standing on z=0 is extruded through PlaSurProj over B. A stepped bore along y at height c-e is
' then assembled from straight and conical pieces and merged in. Finally the article number is
' attached as xdata.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType52

    '-----------------------------------------------------------------------------
    '   link rail
    '   Artikelnummer: XXXX 52 Y Z
    '       XXXX    	Grundbezeichnung
    '       YZ      	Unterscheidungsnummer
    '       Bei Y=3 als schwere Bauart
    '            0 als leichte Bauart
    '-----------------------------------------------------------------------------
    Public Function Li52(ByVal strLiArtikel As String) As Solid3d

        Dim Type52 As TypeStructs.TYPE52
        Dim TypeObjekt(8) As TypeDefs.Vector
        Dim ObjTyp52 As Solid3d
        Dim ObjZylinder As Solid3d = Nothing

        Dim K As Double
        Dim L2 As Double

        Type52 = GlobalDbVar.DimDataDb.LiDB_GetType52(strLiArtikel)

        ' This is the same channel as type 51, but its base lies on z=0. It is a1 wide, its walls
        ' and base are s thick, and the wall tops sit at z=c.
        TypeObjekt(0).x = -Type52.B / 2
        TypeObjekt(0).y = -Type52.a1 / 2
        TypeObjekt(0).z = 0

        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).z = Type52.c

        TypeObjekt(2) = TypeObjekt(1)
        TypeObjekt(2).y = TypeObjekt(2).y + Type52.s

        TypeObjekt(3) = TypeObjekt(2)
        TypeObjekt(3).z = Type52.s

        TypeObjekt(4) = TypeObjekt(3)
        TypeObjekt(4).y = -TypeObjekt(4).y

        TypeObjekt(5) = TypeObjekt(4)
        TypeObjekt(5).z = Type52.c

        TypeObjekt(6) = TypeObjekt(5)
        TypeObjekt(6).y = TypeObjekt(6).y + Type52.s

        TypeObjekt(7) = TypeObjekt(6)
        TypeObjekt(7).z = 0

        TypeObjekt(8) = TypeObjekt(0)
        TypeObjekt(8).x = TypeObjekt(8).x + Type52.B

        ObjTyp52 = Draw3Dobjects.PlaSurProj(8, TypeObjekt, Type52.B)

        '-----------------------------------------------------------------------------
        '   Schrauben-Bohrungen
        '-----------------------------------------------------------------------------
        TypeObjekt(0).x = 0
        ' Two cylinders of size d, each 5 long, start at y=±l/2 and point inward, so the bore
        ' keeps size d for its first 5 units at each end.
        TypeObjekt(0).y = -Type52.l / 2
        TypeObjekt(0).z = Type52.c - Type52.e

        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).y = TypeObjekt(1).y + 5

        ObjZylinder = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type52.d)
        ObjTyp52.BooleanOperation(BooleanOperationType.BoolUnite, ObjZylinder)
        ObjZylinder.Dispose()

        TypeObjekt(0).x = 0
        TypeObjekt(0).y = Type52.l / 2
        TypeObjekt(0).z = Type52.c - Type52.e

        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).y = TypeObjekt(1).y - 5

        ObjZylinder = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type52.d)
        ObjTyp52.BooleanOperation(BooleanOperationType.BoolUnite, ObjZylinder)
        ObjZylinder.Dispose()

        TypeObjekt(0).x = 0
        ' This cylinder spans a1+D1 in y, reaching D1/2 beyond each outer wall.
        TypeObjekt(0).y = -Type52.a1 / 2 - Type52.D1 / 2
        TypeObjekt(0).z = Type52.c - Type52.e

        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).y = Type52.a1 / 2 + Type52.D1 / 2

        ObjZylinder = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type52.D1)
        ObjTyp52.BooleanOperation(BooleanOperationType.BoolUnite, ObjZylinder)
        ObjZylinder.Dispose()

        ' K is the axial length of each taper from d down to D2. The radial step (d-D2)/2 times
        ' tan 70° gives a flank 20° off the axis. With d=20, D2=12: K = 4*2.747 ≈ 10.99, and for
        ' l=100, L2 = 100 - 21.98 - 10 ≈ 68.02.
        K = 0.5 * (Type52.d - Type52.D2) * System.Math.Tan(70 * System.Math.PI / 180)
        L2 = Type52.l - 2 * K - 10

        TypeObjekt(0).x = 0
        TypeObjekt(0).y = -L2 / 2
        TypeObjekt(0).z = Type52.c - Type52.e

        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).y = L2 / 2

        ObjZylinder = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type52.D2)
        ObjTyp52.BooleanOperation(BooleanOperationType.BoolUnite, ObjZylinder)
        ObjZylinder.Dispose()

        TypeObjekt(0).x = 0
        ' Each cone runs from the inner end of a 5-long piece to the end of the L2 piece. Its
        ' length is (l/2-5) - L2/2 = K, so the pieces meet end to end.
        TypeObjekt(0).y = -Type52.l / 2 + 5
        TypeObjekt(0).z = Type52.c - Type52.e

        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).y = -L2 / 2

        ' The size-d end of the cone sits at the 5-long piece and the D2 end at the middle piece,
        ' matching the sizes of the neighbours.
        ObjZylinder = Draw3Dobjects.PlaKonZyl(TypeObjekt(0), TypeObjekt(1), Type52.d, Type52.D2)
        ObjTyp52.BooleanOperation(BooleanOperationType.BoolUnite, ObjZylinder)
        ObjZylinder.Dispose()

        TypeObjekt(0).x = 0
        TypeObjekt(0).y = Type52.l / 2 - 5
        TypeObjekt(0).z = Type52.c - Type52.e

        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).y = L2 / 2

        ObjZylinder = Draw3Dobjects.PlaKonZyl(TypeObjekt(0), TypeObjekt(1), Type52.d, Type52.D2)
        ObjTyp52.BooleanOperation(BooleanOperationType.BoolUnite, ObjZylinder)
        ObjZylinder.Dispose()

        xDataFuncs.AddXdataToLISEGApart(ObjTyp52, strLiArtikel, _
                                         -99999, -99999, -99999)

        ' Every piece has been merged and disposed in turn, so ObjTyp52 is the only solid left
        ' from this function.
        Return ObjTyp52

    End Function

End Module
