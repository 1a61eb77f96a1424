' Builds the solid for the article as a square plate of side a and thickness t with a rod united
' on top. The rod ends at |LiEMass| - LiRohrDM/2. Li58 picks between two builders from the sixth
' character and attaches the xData. The two builders run the same steps and differ only in which
' record they read, so a change to one usually belongs in both. In manual mode each builder sets
' GlobalVars.LiEMass to the record's Emin and reloads LiRohrDM; otherwise the caller's values are
' used.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module LiType58
    '************************************************************************************************************************
    ' Objekttyp 58   LiDB: 13,14,15,16,17,18   Klemmschelle
    '************************************************************************************************************************
    Public Function Li58(ByVal strLiArtikel As String) As Solid3d

        Li58 = Nothing

        ' Character 6 equal to "1" or "2" selects form 12. Anything else, including "" from a
        ' short string, goes to forms 34/56.
        If Mid(strLiArtikel, 6, 1) = "1" Or Mid(strLiArtikel, 6, 1) = "2" Then
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '*  Form 12
            Li58 = Li_58_12(strLiArtikel)
        Else
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '*  Form 34, 56
            Li58 = Li_58_3456(strLiArtikel)
        End If

        ' Attached here only; the two builders return solids without xData.
        Call xDataFuncs.AddXdataToLISEGApart(Li58, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)

    End Function

    '************************************************************************************************************************
    ' Objekttyp 58, Form 12   LiDB: 13, 14   Klemmschelle Form 12
    '************************************************************************************************************************
    Public Function Li_58_12(ByVal strLiArtikel As String) As Solid3d

        ' Objektverbinder zeichnen, Typ 58.12
        Dim ltypeKlemmschelle58_12 As TYPE58_12
        Dim plvertices(15) As TypeDefs.Vector
        Dim solidBohrung As Solid3d = Nothing
        Dim solidKlemmschelle12 As Solid3d

        '******************************************************************
        '* Datenbank abfragen: Daten für Klemmschelle Type 58.12 holen
        '******************************************************************
        ltypeKlemmschelle58_12 = GlobalDbVar.DimDataDb.LiDB_GetType58_12(strLiArtikel)

        ' LiEMass is set before the rod is sized, which needs both it and LiRohrDM.
        If GlobalVars.insertPartManual = True Then
            GlobalVars.LiEMass = ltypeKlemmschelle58_12.Emin
            '******************************************************************
            '* Zugehörige Rohrgröße aus Datenbank holen
            '******************************************************************
            GlobalVars.LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If '>> If insertPartManual = True Then

        '*Vertice  0
        plvertices(0).x = -ltypeKlemmschelle58_12.a / 2
        plvertices(0).y = -ltypeKlemmschelle58_12.a / 2
        plvertices(0).z = 0
        '*Vertice  1
        plvertices(1) = plvertices(0)
        plvertices(1).x = plvertices(1).x + ltypeKlemmschelle58_12.a
        '*Vertice  2
        plvertices(2) = plvertices(1)
        plvertices(2).y = plvertices(2).y + ltypeKlemmschelle58_12.a
        '*Vertice  3
        plvertices(3) = plvertices(0)
        plvertices(3).y = plvertices(3).y + ltypeKlemmschelle58_12.a

        '*Vertice  4
        plvertices(4) = plvertices(0)
        plvertices(4).z = ltypeKlemmschelle58_12.t

        '* Körper erzeugen
        solidKlemmschelle12 = Draw3Dobjects.PlaSurProj(4, plvertices, ltypeKlemmschelle58_12.t)

        '* Zylinder für Durchzugsbohrung erzeugen, Kreismittelpunktkoordinaten
        plvertices(0).x = 0
        plvertices(0).y = 0
        plvertices(0).z = ltypeKlemmschelle58_12.t
        plvertices(1) = plvertices(0)
        ' With Emin = 300, RohrDM = 100 and t = 20, the rod runs from z = 20 to 250. Math.Abs
        ' makes the caller's sign irrelevant.
        plvertices(1).z = Math.Abs(GlobalVars.LiEMass) - GlobalVars.LiRohrDM / 2
        solidBohrung = Draw3Dobjects.PlaZyl(plvertices(0), plvertices(1), ltypeKlemmschelle58_12.Dxs)
        ' The rod of size Dxs is united with the plate, and the tool solid is disposed.
        solidKlemmschelle12.BooleanOperation(BooleanOperationType.BoolUnite, solidBohrung)
        solidBohrung.Dispose()

        Return solidKlemmschelle12

    End Function

    '************************************************************************************************************************
    ' Objekttyp 58, Form 34, 56   LiDB: 15, 16, 17, 18   Klemmschelle Form 34, 56
    '************************************************************************************************************************
    Public Function Li_58_3456(ByVal strLiArtikel As String) As Solid3d

        ' Objektverbinder zeichnen, Typ 58.3456
        Dim ltypeKlemmschelle58_3456 As TYPE58_3456
        Dim plvertices(15) As TypeDefs.Vector
        Dim solidBohrung As Solid3d = Nothing
        Dim solidKlemmschelle3456 As Solid3d

        '******************************************************************
        '* Datenbank abfragen: Daten für Klemmschelle Type 58.3456 holen
        '******************************************************************
        ltypeKlemmschelle58_3456 = GlobalDbVar.DimDataDb.LiDB_GetType58_3456(strLiArtikel)

        ' Same order as form 12: Emin and LiRohrDM are set before the rod end is computed.
        If GlobalVars.insertPartManual = True Then
            GlobalVars.LiEMass = ltypeKlemmschelle58_3456.Emin
            '******************************************************************
            '* Zugehörige Rohrgröße aus Datenbank holen
            '******************************************************************
            GlobalVars.LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If '>> If insertPartManual = True Then

        '*Vertice  0
        plvertices(0).x = -ltypeKlemmschelle58_3456.a / 2
        plvertices(0).y = -ltypeKlemmschelle58_3456.a / 2
        plvertices(0).z = 0
        '*Vertice  1
        plvertices(1) = plvertices(0)
        plvertices(1).x = plvertices(1).x + ltypeKlemmschelle58_3456.a
        '*Vertice  2
        plvertices(2) = plvertices(1)
        plvertices(2).y = plvertices(2).y + ltypeKlemmschelle58_3456.a
        '*Vertice  3
        plvertices(3) = plvertices(0)
        plvertices(3).y = plvertices(3).y + ltypeKlemmschelle58_3456.a

        '*Vertice  4
        plvertices(4) = plvertices(0)
        plvertices(4).z = ltypeKlemmschelle58_3456.t

        '* Körper erzeugen
        solidKlemmschelle3456 = Draw3Dobjects.PlaSurProj(4, plvertices, ltypeKlemmschelle58_3456.t)

        '* Zylinder für Durchzugsbohrung erzeugen, Kreismittelpunktkoordinaten
        plvertices(0).x = 0
        plvertices(0).y = 0
        plvertices(0).z = ltypeKlemmschelle58_3456.t
        plvertices(1) = plvertices(0)
        ' The rod again ends at |E| - RohrDM/2, starting at the plate top t.
        plvertices(1).z = Math.Abs(GlobalVars.LiEMass) - GlobalVars.LiRohrDM / 2
        solidBohrung = Draw3Dobjects.PlaZyl(plvertices(0), plvertices(1), ltypeKlemmschelle58_3456.Dxs)
        solidKlemmschelle3456.BooleanOperation(BooleanOperationType.BoolUnite, solidBohrung)
        solidBohrung.Dispose()

        Return solidKlemmschelle3456

    End Function

End Module
