' Builds a plate solid: a cylinder of size d is united with a slab extruded from a four-piece
' closed contour. The contour ends in a half circle at height LiEMass. The result is turned a
' quarter turn about Z. The shared GlobalVars.typ77anz and typ77dis are set for later use, and the
' part is marked with xData that carries no height.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module LiType60
    ' Menüansicht, Menüklasse Mutternblech, nur 2dCAD
    '************************************************************************************************************************
    ' Objekttyp 60   LiDB: 4   Mutternblech
    '************************************************************************************************************************
    Public Function Li60(ByVal strLiArtikel As String) As Solid3d

        ' Objektverbinder zeichnen, Typ 60
        Dim ltypeMutternblech As TYPE60
        Dim plvertices(15) As TypeDefs.Vector
        Dim oKonturline() As Entity
        Dim solidMutternblech As Solid3d = Nothing
        Dim solidGewindeloch As Solid3d

        '******************************************************************
        '* Datenbank abfragen: Daten für Mutternblech Type 60 holen
        '******************************************************************
        ltypeMutternblech = GlobalDbVar.DimDataDb.LiDB_GetType60(strLiArtikel)

        ' Outside manual mode the caller's LiEMass is used, with its sign and without Math.Abs.
        If GlobalVars.insertPartManual = True Then GlobalVars.LiEMass = ltypeMutternblech.e

        '* Gewindeloch zeichnen, entspricht LiDB: 77
        '* M10
        plvertices(0).x = 0
        plvertices(0).y = 0
        plvertices(0).z = -ltypeMutternblech.x
        plvertices(1) = plvertices(0)
        plvertices(1).z = -ltypeMutternblech.x + ltypeMutternblech.c
        solidGewindeloch = Draw3Dobjects.PlaZyl(plvertices(0), plvertices(1), ltypeMutternblech.d)

        '**** Kontur
        plvertices(0).x = -ltypeMutternblech.F / 2
        plvertices(0).y = ltypeMutternblech.g / 2
        plvertices(0).z = GlobalVars.LiEMass
        plvertices(1) = plvertices(0)
        plvertices(1).z = -ltypeMutternblech.x + ltypeMutternblech.c

        '* Vektoren der Konturlinien definieren
        ReDim oKonturline(0)
        oKonturline(UBound(oKonturline)) = Draw2dFuncs.CreateLine(plvertices(0), plvertices(1), "X")
        plvertices(0) = plvertices(1)
        plvertices(1).y = plvertices(1).y - ltypeMutternblech.g
        ReDim Preserve oKonturline(UBound(oKonturline) + 1)
        oKonturline(UBound(oKonturline)) = Draw2dFuncs.CreateLine(plvertices(0), plvertices(1), "X")
        plvertices(0) = plvertices(1)
        plvertices(1).z = GlobalVars.LiEMass
        ReDim Preserve oKonturline(UBound(oKonturline) + 1)
        oKonturline(UBound(oKonturline)) = Draw2dFuncs.CreateLine(plvertices(0), plvertices(1), "X")
        plvertices(1).y = 0
        ReDim Preserve oKonturline(UBound(oKonturline) + 1)
        oKonturline(UBound(oKonturline)) = Draw2dFuncs.CreateArc(plvertices(1), ltypeMutternblech.g / 2, 0, Math.PI, "X")

        plvertices(0).x = 0
        plvertices(0).y = 0
        plvertices(0).z = 0
        plvertices(1) = plvertices(0)
        plvertices(1).x = ltypeMutternblech.F
        Dim laenge As Double
        ' The reset vertices only serve to give laenge = F, the slab thickness.
        laenge = plvertices(1).x - plvertices(0).x

        solidMutternblech = Draw3Dobjects.PlaSurProjFromFaceDef(oKonturline, laenge, "XZ")
        ' The slab is united into the cylinder, so solidGewindeloch is the solid that is returned.
        solidGewindeloch.BooleanOperation(BooleanOperationType.BoolUnite, solidMutternblech)
        solidMutternblech.Dispose()

        Call TransformObjFuncs.RotateObjectAboutZ(solidGewindeloch, Math.PI / 2)

        GlobalVars.typ77anz = 2
        ' CInt rounds to the nearest integer, with ties going to even: F = 42.5 gives 42.
        GlobalVars.typ77dis = CInt(ltypeMutternblech.F)

        '*****************************************************************************
        '***     AutoCAD-Objekt in Zeichnung ausgeben und mit x-Daten markieren
        '*****************************************************************************
        Call xDataFuncs.AddXdataToLISEGApart(solidGewindeloch, strLiArtikel, -99999, -99999, -99999)

        Return solidGewindeloch

    End Function

End Module
