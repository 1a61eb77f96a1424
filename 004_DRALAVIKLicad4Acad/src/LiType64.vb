' Builds a single cylinder of size a along z, centred on the origin, and marks it with xData that
' carries no height.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module LiType64
    '************************************************************************************************************************
    ' Objekttyp 64   LiDB: 7   Pufferzylinder Typ 33.233
    '************************************************************************************************************************
    Public Function Li64(ByVal strLiArtikel As String) As Solid3d

        ' Objektverbinder zeichnen, Typ 64
        Dim ltypePufferzylinder As TYPE64
        Dim plvertices(1) As TypeDefs.Vector
        Dim solidPufferzylinder As Solid3d

        '******************************************************************
        '* Datenbank abfragen: Daten für Pufferzylinder Type 64 holen
        '******************************************************************
        ltypePufferzylinder = GlobalDbVar.DimDataDb.LiDB_GetType64(strLiArtikel)

        plvertices(0).x = 0
        plvertices(0).y = 0
        ' The ends are at ±B/2, so B = 80 gives z = 40 to -40. The solid is not moved by LiEMass.
        plvertices(0).z = ltypePufferzylinder.B / 2
        plvertices(1).x = 0
        plvertices(1).y = 0
        plvertices(1).z = -ltypePufferzylinder.B / 2

        solidPufferzylinder = Draw3Dobjects.PlaZyl(plvertices(0), plvertices(1), ltypePufferzylinder.a)

        Call xDataFuncs.AddXdataToLISEGApart(solidPufferzylinder, strLiArtikel, -99999, -99999, -99999)

        Return solidPufferzylinder

    End Function

End Module
