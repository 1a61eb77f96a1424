' Builds a single cylinder of size D2 hanging from the origin to depth LiEMass. It takes the
' current GlobalVars.LiEMass as given, since it has no manual-mode branch.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module LiType65
    ' Menüansicht, Menüklasse Pendelstütze, nur 2dCAD
    '************************************************************************************************************************
    ' Objekttyp 65   LiDB: 24   Pendelstütze Typ 33.616
    '************************************************************************************************************************
    Public Function Li65(ByVal strLiArtikel As String) As Solid3d

        ' Objektverbinder zeichnen, Typ 65
        Dim ltypePendelstütze As TYPE65
        Dim plvertices(7) As TypeDefs.Vector
        Dim solidPendelstütze As Solid3d

        '******************************************************************
        '* Datenbank abfragen: Daten für Pendelstütze Type 65 holen
        '******************************************************************
        ltypePendelstütze = GlobalDbVar.DimDataDb.LiDB_GetType65(strLiArtikel)

        plvertices(0).x = 0
        plvertices(0).y = 0
        plvertices(0).z = 0
        plvertices(1) = plvertices(0)
        ' LiEMass = 500 gives a cylinder from z = 0 down to -500. A negative LiEMass makes it run
        ' upward.
        plvertices(1).z = -GlobalVars.LiEMass
        solidPendelstütze = Draw3Dobjects.PlaZyl(plvertices(0), plvertices(1), ltypePendelstütze.D2)

        ' Unlike the plain cylinder builders, this one stores LiEMass with the part.
        Call xDataFuncs.AddXdataToLISEGApart(solidPendelstütze, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)

        Return solidPendelstütze

    End Function

End Module
