' Builds the solid for a type-51 article. It fetches the dimensions by article number and hands an
' eight-point channel cross-section in the plane x = -B/2 to PlaSurProj with the run length B. It
' then merges two cylinders lying along y into that body and attaches the article number as xdata
' before returning it.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType51

    '-----------------------------------------------------------------------------
    '   link rail
    '   Artikelnummer: XXXX 51 Y Z
    '       XXXX    	Grundbezeichnung
    '       YZ      	Unterscheidungsnummer
    '       Bei Y=3 als schwere Bauart
    '            0 als leichte Bauart
    '-----------------------------------------------------------------------------
    Public Function Li51(ByVal strLiArtikel As String) As Solid3d

        Dim Type51 As TypeStructs.TYPE51
        Dim TypeObjekt(8) As TypeDefs.Vector
        Dim ObjTyp51 As Solid3d
        Dim ObjZylinder As Solid3d = Nothing

        Type51 = GlobalDbVar.DimDataDb.LiDB_GetType51(strLiArtikel)

        ' With B=100, a1=60, e=10, c=40, s=8 the y/z points 0..7 are (-30,-10), (-30,30),
        ' (-22,30), (-22,-2), (22,-2), (22,30), (30,30), (30,-10). That is a channel a1 wide
        ' overall, with walls and base s thick, open towards +z, and its underside e below z=0.
        TypeObjekt(0).x = -Type51.B / 2
        TypeObjekt(0).y = -Type51.a1 / 2
        TypeObjekt(0).z = -Type51.e

        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).z = TypeObjekt(0).z + Type51.c

        TypeObjekt(2) = TypeObjekt(1)
        TypeObjekt(2).y = TypeObjekt(2).y + Type51.s

        TypeObjekt(3) = TypeObjekt(2)
        TypeObjekt(3).z = TypeObjekt(0).z + Type51.s

        TypeObjekt(4) = TypeObjekt(3)
        ' Negating y mirrors the inner wall about y=0, which keeps the profile symmetric for any
        ' a1 and s.
        TypeObjekt(4).y = -TypeObjekt(4).y

        TypeObjekt(5) = TypeObjekt(4)
        TypeObjekt(5).z = TypeObjekt(0).z + Type51.c

        TypeObjekt(6) = TypeObjekt(5)
        TypeObjekt(6).y = TypeObjekt(6).y + Type51.s

        TypeObjekt(7) = TypeObjekt(6)
        TypeObjekt(7).z = TypeObjekt(0).z

        TypeObjekt(8) = TypeObjekt(0)
        TypeObjekt(8).x = TypeObjekt(8).x + Type51.B

        ObjTyp51 = Draw3Dobjects.PlaSurProj(8, TypeObjekt, Type51.B)

        '-----------------------------------------------------------------------------
        '   Bohrung ausbohren 
        '-----------------------------------------------------------------------------
        TypeObjekt(0).x = 0
        TypeObjekt(0).y = -Type51.a2 / 2
        TypeObjekt(0).z = -Type51.d / 2
        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).y = Type51.a2 / 2
        ' Both cylinders lie in the plane x=0 at z=-d/2. Each one is disposed once BoolUnite has
        ' merged it into ObjTyp51.
        ObjZylinder = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type51.d)
        ObjTyp51.BooleanOperation(BooleanOperationType.BoolUnite, ObjZylinder)
        ObjZylinder.Dispose()

        TypeObjekt(0).x = 0
        ' This cylinder spans a1+D1 in y, reaching D1/2 beyond each outer wall face.
        TypeObjekt(0).y = -Type51.a1 / 2 - Type51.D1 / 2
        TypeObjekt(0).z = -Type51.d / 2
        TypeObjekt(1) = TypeObjekt(0)
        TypeObjekt(1).y = Type51.a1 / 2 + Type51.D1 / 2
        ObjZylinder = Draw3Dobjects.PlaZyl(TypeObjekt(0), TypeObjekt(1), Type51.D1)
        ObjTyp51.BooleanOperation(BooleanOperationType.BoolUnite, ObjZylinder)
        ObjZylinder.Dispose()

        xDataFuncs.AddXdataToLISEGApart(ObjTyp51, strLiArtikel, _
                                         -99999, -99999, -99999)

        Return ObjTyp51

    End Function

End Module
