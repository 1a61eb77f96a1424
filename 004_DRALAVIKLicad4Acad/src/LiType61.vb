Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Builds the flange (type 61) and sets the type-77 globals to one hole at distance 0.
''' </summary>
Module LiType61
    ' Menüansicht, Menüklasse Flansch, nur 2dCAD
    '************************************************************************************************************************
    ' Objekttyp 61   LiDB: ?   Flansch
    ' Die DIN-Maße zwischen 3-4" nicht vollständig (Loch H) Nennweite 65 zwischen 145-215, Nennweite 250 zwischen 368-440)
    ' Metrische Maße stimmen unvollständig (DN 700, 800, 1000, 1200, 1400)
    '************************************************************************************************************************
    Public Function Li61(ByVal strLiArtikel As String) As Solid3d

        ' Objektverbinder zeichnen, Typ 61
        Dim ltypeFlansch As TYPE61
        Dim plvertices(15) As TypeDefs.Vector
        Dim i As Integer
        Dim dX As Double
        Dim solidFlanschScheibe As Solid3d = Nothing
        Dim solidZylinder As Solid3d = Nothing

        '******************************************************************
        '* Datenbank abfragen: Daten für Flansch Type 61 holen
        '******************************************************************
        ltypeFlansch = GlobalDbVar.DimDataDb.LiDB_GetType61(strLiArtikel)

        If GlobalVars.insertPartManual = True Then
            '* E liegt weit innerhalb des Bogens, da Rohr weiter innen liegt als Flanschdurchmesser
            GlobalVars.LiEMass = ltypeFlansch.e
        End If

        '* Flanschscheibenmittel- und Gewindelochdurchmesser zeichnen
        '* Mittelpunktkoordinaten
        plvertices(0).x = 0
        plvertices(0).y = 0
        plvertices(0).z = -ltypeFlansch.x
        plvertices(1) = plvertices(0)
        plvertices(1).z = -ltypeFlansch.x + ltypeFlansch.c
        ' The disc runs from z = -x to -x + c.
        solidFlanschScheibe = Draw3Dobjects.PlaZyl(plvertices(0), plvertices(1), ltypeFlansch.a)

        '* Mittelwert delta X für Gewindelöcher berechnen
        dX = ltypeFlansch.k / 2 * Math.Cos(Math.Asin(ltypeFlansch.L1 / ltypeFlansch.k))
        For i = 0 To 1
            '* Gewindelöcher zeichnen
            '* Gewindelöcher Start- und Endpunkt für Zylinder
            plvertices(0).x = 0
            ' For each side i, the cylinder runs along y from a/2 to F/2 at height LiEMass.
            plvertices(0).y = Utils.posneg(i) * ltypeFlansch.a / 2
            plvertices(0).z = GlobalVars.LiEMass
            plvertices(1) = plvertices(0)
            plvertices(1).y = Utils.posneg(i) * (ltypeFlansch.F / 2)
            solidZylinder = Draw3Dobjects.PlaZyl(plvertices(0), plvertices(1), ltypeFlansch.k)
            solidFlanschScheibe.BooleanOperation(BooleanOperationType.BoolUnite, solidZylinder)
            solidZylinder.Dispose()

            '* Senkung zu den Gewindelöchern zeichnen
            '* Die plvertices(0) bis plvertices(3) ergeben die Profilfläche, plvertices(4) die Projektionsrichtung
            plvertices(0).x = -ltypeFlansch.L1 / 2
            ' The counterbore is L1 wide, starts 2 beyond F/2 and is projected out to a/2. Its
            ' depth runs from the disc top down to LiEMass - dX.
            plvertices(0).y = Utils.posneg(i) * (ltypeFlansch.F / 2 + 2)
            plvertices(0).z = -ltypeFlansch.x + ltypeFlansch.c
            plvertices(1) = plvertices(0)
            plvertices(1).z = GlobalVars.LiEMass - dX
            plvertices(2) = plvertices(1)
            plvertices(2).x = plvertices(2).x + ltypeFlansch.L1
            plvertices(3) = plvertices(2)
            plvertices(3).z = plvertices(0).z
            plvertices(4) = plvertices(0)
            plvertices(4).y = Utils.posneg(i) * ltypeFlansch.a / 2
            solidZylinder = Draw3Dobjects.PlaSurProj(4, plvertices, plvertices(4).y - plvertices(0).y)
            solidFlanschScheibe.BooleanOperation(BooleanOperationType.BoolUnite, solidZylinder)
            solidZylinder.Dispose()
        Next i

        '* Flanschlochdurchmesser zeichnen
        '* Mittelpunktkoordinaten
        plvertices(0).x = 0
        plvertices(0).y = -ltypeFlansch.g / 2
        plvertices(0).z = GlobalVars.LiEMass
        plvertices(1) = plvertices(0)
        plvertices(1).y = plvertices(1).y + ltypeFlansch.g
        solidZylinder = Draw3Dobjects.PlaZyl(plvertices(0), plvertices(1), ltypeFlansch.D1)
        solidFlanschScheibe.BooleanOperation(BooleanOperationType.BoolUnite, solidZylinder)
        solidZylinder.Dispose()

        GlobalVars.typ77anz = 1
        GlobalVars.typ77dis = 0

        '*****************************************************************************
        '***     AutoCAD-Objekt in Zeichnung ausgeben und mit x-Daten markieren
        '*****************************************************************************
        Call xDataFuncs.AddXdataToLISEGApart(solidFlanschScheibe, strLiArtikel, -99999, -99999, -99999)

        Return solidFlanschScheibe

    End Function

End Module
