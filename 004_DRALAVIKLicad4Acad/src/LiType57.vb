' Builds the solid for the article as one of two forms, picked from characters of the article
' string. Each form reads its record using the pipe diameter and extrudes a YZ profile along x by
' the record's a. Only the dispatcher Li57 attaches the xData, so callers going straight to a form
' builder get an unmarked solid. In manual mode both builders set GlobalVars.LiRohrDM and LiEMass.
' Otherwise they rely on the values the caller left there.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module LiType57
    '************************************************************************************************************************
    ' Objekttyp 57   LiDB: 10,11,12    Deckenschnalle Form 11,12
    '************************************************************************************************************************
    Public Function Li57(ByVal strLiArtikel As String) As Solid3d

        Li57 = Nothing

        ' Mid is 1-based, so this compares characters 5 and 6. Any other pair, including "" from a
        ' string shorter than 5 characters, goes to form 12.
        If Mid(strLiArtikel, 5, 2) = "11" Then
            Li57 = Li_57_11(strLiArtikel)
        Else    ' Form 12
            Li57 = Li_57_12(strLiArtikel)
        End If

        ' LiEMass here is the value the chosen builder left, which is the record's e in manual
        ' mode.
        Call xDataFuncs.AddXdataToLISEGApart(Li57, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)

    End Function


    '************************************************************************************************************************
    ' Objekttyp 57.11   LiDB: 10   Deckenschnalle Form 11
    '************************************************************************************************************************
    Public Function Li_57_11(ByVal strLiArtikel As String) As Solid3d

        ' Objektverbinder zeichnen, Typ 57.11
        Dim ltypeDeckenschnalle11 As TYPE57_11
        Dim plvertices(15) As TypeDefs.Vector
        Dim solidDeckenschnalle11 As Solid3d

        '******************************************************************
        '* Datenbank abfragen: Daten für Deckenschnalle Type 57.11 holen
        '******************************************************************
        If GlobalVars.insertPartManual = True Then
            '******************************************************************
            '* Zugehörige Rohrgröße aus Datenbank holen
            '******************************************************************
            GlobalVars.LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If '>> If insertPartManual = True Then
        ' RohrDM must be set before this lookup because the query takes it. In automatic mode the
        ' caller's RohrDM is used.
        ltypeDeckenschnalle11 = GlobalDbVar.DimDataDb.LiDB_GetType57_11(strLiArtikel, GlobalVars.LiRohrDM)

        ' Outside manual mode the caller's LiEMass is kept unchanged.
        If GlobalVars.insertPartManual = True Then GlobalVars.LiEMass = ltypeDeckenschnalle11.e

        '* Polygon mit Profil erzeugen
        plvertices(0).x = -ltypeDeckenschnalle11.a / 2
        plvertices(0).y = -ltypeDeckenschnalle11.B / 2
        plvertices(0).z = 0
        plvertices(1) = plvertices(0)
        plvertices(1).y = plvertices(1).y + ltypeDeckenschnalle11.B
        plvertices(2) = plvertices(1)
        plvertices(2).z = ltypeDeckenschnalle11.t
        plvertices(3) = plvertices(2)
        plvertices(3).y = ltypeDeckenschnalle11.t / 2
        plvertices(4) = plvertices(3)
        plvertices(4).z = Math.Abs(GlobalVars.LiEMass) - GlobalVars.LiRohrDM / 2
        plvertices(5) = plvertices(4)
        plvertices(5).y = plvertices(5).y - ltypeDeckenschnalle11.t
        plvertices(6) = plvertices(5)
        plvertices(6).z = ltypeDeckenschnalle11.t
        plvertices(7) = plvertices(0)
        plvertices(7).z = ltypeDeckenschnalle11.t
        plvertices(8) = plvertices(0)
        plvertices(8).x = plvertices(8).x + ltypeDeckenschnalle11.a

        '* Körper erzeugen
        solidDeckenschnalle11 = Draw3Dobjects.PlaSurProj(8, plvertices, plvertices(8).x - plvertices(0).x)

        Return solidDeckenschnalle11

    End Function

    '************************************************************************************************************************
    ' Objekttyp 57.12   LiDB: 11,12   Deckenschnalle Form 12
    '************************************************************************************************************************
    Public Function Li_57_12(ByVal strLiArtikel As String) As Solid3d

        ' Objektverbinder zeichnen, Typ 57.12
        Dim ltypeDeckenschnalle12 As TYPE57_12
        Dim plvertices(15) As TypeDefs.Vector
        Dim betaP As Double
        Dim dAngle As Double
        Dim dX As Double
        Dim solidDeckenschnalle12 As Solid3d

        If GlobalVars.insertPartManual = True Then
            '******************************************************************
            '* Zugehörige Rohrgröße aus Datenbank holen
            '******************************************************************
            GlobalVars.LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If '>> If insertPartManual = True Then
        '******************************************************************
        '* Datenbank abfragen: Daten für Deckenschnalle Type 57.12 holen
        '******************************************************************
        ltypeDeckenschnalle12 = GlobalDbVar.DimDataDb.LiDB_GetType57_12(strLiArtikel, GlobalVars.LiRohrDM)

        If GlobalVars.insertPartManual = True Then GlobalVars.LiEMass = ltypeDeckenschnalle12.e

        '* Winkel betaP um den die Kreisabschnitte gedreht sind
        betaP = Math.Asin(ltypeDeckenschnalle12.B / GlobalVars.LiRohrDM)
        '* X-Wert von der Zentrumsachse
        dX = ltypeDeckenschnalle12.t / 2 * Math.Tan(betaP)
        '* Winkel (von oben zentriert) für Polygonvertices
        dAngle = GlobalVars.LiRohrDM / 2 * Math.Cos(betaP)

        '* Polygon mit Profil erzeugen
        '*Vertice  0
        plvertices(0).x = -ltypeDeckenschnalle12.a / 2
        plvertices(0).y = -ltypeDeckenschnalle12.B / 2
        plvertices(0).z = 0

        '*Vertice  1
        plvertices(1) = plvertices(0)
        ' Example with RohrDM = 100, B = 60, t = 10, E = 200: dAngle = 40 and dX = 3.75. So v1.z =
        ' 163.75 and v2.z = 156.25, sloping the wall top inward.
        plvertices(1).z = Math.Abs(GlobalVars.LiEMass) - dAngle + dX
        '*Vertice  2
        plvertices(2) = plvertices(1)
        plvertices(2).y = plvertices(2).y + ltypeDeckenschnalle12.t
        plvertices(2).z = Math.Abs(GlobalVars.LiEMass) - dAngle - dX
        '*Vertice  3
        plvertices(3) = plvertices(2)
        plvertices(3).z = ltypeDeckenschnalle12.t

        '*Vertice  4
        plvertices(4) = plvertices(3)
        plvertices(4).y = ltypeDeckenschnalle12.B / 2 - ltypeDeckenschnalle12.t
        '*Vertice  5
        plvertices(5) = plvertices(2)
        plvertices(5).y = plvertices(4).y
        '*Vertice  6
        plvertices(6) = plvertices(1)
        ' Vertices 4 to 7 mirror vertices 3 to 0 across y = 0, closing a U channel.
        plvertices(6).y = ltypeDeckenschnalle12.B / 2
        '*Vertice  7
        plvertices(7) = plvertices(6)
        plvertices(7).z = 0
        '*Vertice  8
        plvertices(8) = plvertices(0)
        plvertices(8).x = plvertices(8).x + ltypeDeckenschnalle12.a

        '* Körper erzeugen
        solidDeckenschnalle12 = Draw3Dobjects.PlaSurProj(8, plvertices, plvertices(8).x - plvertices(0).x)

        Return solidDeckenschnalle12

    End Function

End Module
