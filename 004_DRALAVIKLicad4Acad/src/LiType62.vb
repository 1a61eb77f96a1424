' Builds a single cylinder of size a along z for the article and marks it with xData that carries
' no height.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module LiType62
    '************************************************************************************************************************
    ' Objekttyp 62   LiDB: 19,20   Bolzen
    '************************************************************************************************************************
    Public Function Li62(ByVal strLiArtikel As String) As Solid3d

        ' Objektverbinder zeichnen, Typ 62
        Dim ltypeBolzen As TYPE62
        Dim plvertices(1) As TypeDefs.Vector
        Dim solidBolzen As Solid3d

        '******************************************************************
        '* Datenbank abfragen: Daten für Bolzen Type 62 holen
        '******************************************************************
        ltypeBolzen = GlobalDbVar.DimDataDb.LiDB_GetType62(strLiArtikel)

        plvertices(0).x = 0
        plvertices(0).y = 0
        plvertices(0).z = ltypeBolzen.x
        plvertices(1).x = 0
        plvertices(1).y = 0
        ' The cylinder runs from z = x down to x - B: x = 20 and B = 100 give 20 to -80.
        plvertices(1).z = -ltypeBolzen.B + ltypeBolzen.x

        solidBolzen = Draw3Dobjects.PlaZyl(plvertices(0), plvertices(1), ltypeBolzen.a)

        Call xDataFuncs.AddXdataToLISEGApart(solidBolzen, strLiArtikel, -99999, -99999, -99999)

        Return solidBolzen

    End Function

End Module
