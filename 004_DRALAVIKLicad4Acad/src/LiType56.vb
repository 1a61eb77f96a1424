' Builds the 3D solid for the article passed in and returns it. The built profile is revolved into
' a stepped ring and lifted to height LiEMass. Two ring segments, one of them flipped by π, are
' united onto it. Eight blocks and four cylinders are added around the segments, then a T- or
' U-shaped web is added, picked by the diameter d. All pieces are united into one body and moved
' by LiEMass. Li56 reads and writes the shared GlobalVars.LiEMass and GlobalVars.LiRohrDM, so
' callers must set them, or set insertPartManual, before the call.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module LiType56
    '************************************************************************************************************************
    ' Objekttyp 56   LiDB: 9    Deckenschelle
    '************************************************************************************************************************
    Public Function Li56(ByVal strLiArtikel As String) As Solid3d

        ' Objektverbinder zeichnen, Typ 56
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim ltypeDeckenschelle As TYPE56
        ' Scratch array of 16 entries reused by every profile below. No block fills more than
        ' entries 0 to 8, and each block rebuilds the entries it passes on.
        Dim plvertices(15) As TypeDefs.Vector
        Dim phiP As Double
        Dim head As Double
        Dim solidDeckenschelle As Solid3d

        '******************************************************************
        '* Datenbank abfragen: Daten für Deckenschelle Type 56 holen
        '******************************************************************
        ltypeDeckenschelle = GlobalDbVar.DimDataDb.LiDB_GetType56(strLiArtikel)

        ' In manual mode the height comes from the record: d = 200 gives LiEMass = 150. Otherwise
        ' the caller's value is negated here and negated again before the final move, so the
        ' caller's sign is what the body is moved by.
        If GlobalVars.insertPartManual = True Then
            '******************************************************************
            '* Zugehörige Rohrgröße aus Datenbank holen
            '******************************************************************
            GlobalVars.LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
            GlobalVars.LiEMass = ltypeDeckenschelle.d / 2 + 50
        Else
            GlobalVars.LiEMass = -GlobalVars.LiEMass
        End If '>> If insertPartManual = True Then

        '******************************************************************
        '* Unterteil (feststehende Teil der Deckenschelle) zeichnen
        '******************************************************************
        '* Polygon mit Profil erzeugen
        plvertices(0).x = 0
        plvertices(0).y = 0
        plvertices(0).z = 0

        ' Worked profile with c = 100, d = 200, RohrDM = 100, s = 10: v0 (-125,0,50), v1
        ' (125,0,50), v2 (125,0,75), v3 (100,0,75), v4 (100,0,90), v5 (-100,0,90), v6 (-100,0,75),
        ' v7 (-125,0,75). This is a ring wall with a raised band in the middle, all in the plane y
        ' = 0.
        plvertices(0).x = -ltypeDeckenschelle.c / 2 - 75
        plvertices(0).y = 0
        plvertices(0).z = GlobalVars.LiRohrDM / 2

        plvertices(1) = plvertices(0)
        plvertices(1).x = plvertices(1).x + ltypeDeckenschelle.c + 150

        plvertices(2) = plvertices(1)
        ' (d - RohrDM)/4 is half the radial gap between the pipe radius and d/2, so the wall ends
        ' midway. It is 25 in the example, giving z = 75.
        plvertices(2).z = plvertices(2).z + (ltypeDeckenschelle.d - GlobalVars.LiRohrDM) / 4

        plvertices(3) = plvertices(2)
        plvertices(3).x = plvertices(3).x - 25

        plvertices(4) = plvertices(3)
        ' The band top sits s below d/2, so 90 in the example.
        plvertices(4).z = ltypeDeckenschelle.d / 2 - ltypeDeckenschelle.s

        plvertices(5) = plvertices(4)
        plvertices(5).x = plvertices(5).x - (ltypeDeckenschelle.c + 100)

        plvertices(6) = plvertices(5)
        plvertices(6).z = plvertices(3).z

        plvertices(7) = plvertices(0)
        plvertices(7).z = plvertices(6).z

        '* (Quader als) Rohteil zeichnen
        Dim rotVect As TypeDefs.Vector
        ' The origin point and the X-direction vector passed to PlaSurRevolve; the segments below
        ' reuse the same pair.
        rotVect.x = 0
        rotVect.y = 0
        rotVect.z = 0

        Dim axisVect As TypeDefs.Vector
        axisVect.x = 100
        axisVect.y = 0
        axisVect.z = 0

        ' All 8 profile vertices are swept through a full turn of 2π.
        solidDeckenschelle = Draw3Dobjects.PlaSurRevolve(8, plvertices, rotVect, axisVect, 2 * Math.PI)
        ' Lifted along z by LiEMass as it stands now, which in automatic mode is the negated
        ' caller value.
        TransformObjFuncs.MoveObject(solidDeckenschelle, 0, 0, GlobalVars.LiEMass)

        '******************************************************************
        '* Kreisabschnitt zeichnen (überstehender Teil Gelenk)
        '******************************************************************
        '* Winkel Kreisabschnitt berechnen
        '** phiP = Winkel SecB1B2B3 laut Li Datenblatt
        phiP = Math.Asin(ltypeDeckenschelle.s / (ltypeDeckenschelle.d / 2))

        '* Polygon mit Profil erzeugen
        plvertices(0).x = -ltypeDeckenschelle.c / 2
        plvertices(0).y = -ltypeDeckenschelle.d / 2
        ' d/2·sin(asin(s/(d/2))) reduces to s, so the segment starts at height s (10 in the
        ' example) at y = -d/2.
        plvertices(0).z = ltypeDeckenschelle.d / 2 * Math.Sin(phiP)
        plvertices(1) = plvertices(0)
        plvertices(1).x = plvertices(1).x + ltypeDeckenschelle.c
        plvertices(2) = plvertices(1)
        ' Vertex 2 is stepped by s along (cos φ, -sin φ) in YZ: about +9.95 in y and -1.0 in z in
        ' the example.
        plvertices(2).y = plvertices(2).y + ltypeDeckenschelle.s * Math.Cos(phiP)
        plvertices(2).z = plvertices(2).z - ltypeDeckenschelle.s * Math.Sin(phiP)
        plvertices(3) = plvertices(2)
        plvertices(3).x = plvertices(3).x - ltypeDeckenschelle.c

        '* Körper erzeugen
        Dim solidKreisabschnitt1 As Solid3d
        Dim solidKreisabschnitt2 As Solid3d
        ' The sweep is π - 2φ, about 2.941 rad in the example. The clone is taken before segment 1
        ' is moved, so it keeps the unshifted position.
        solidKreisabschnitt1 = Draw3Dobjects.PlaSurRevolve(4, plvertices, rotVect, axisVect, Math.PI - 2 * phiP)
        solidKreisabschnitt2 = CType(solidKreisabschnitt1.Clone, Solid3d)

        '* Kreisabschnitt 1 (oberer Teil) auf Lastmittelpunktabstand verschieben
        TransformObjFuncs.MoveObject(solidKreisabschnitt1, 0, 0, GlobalVars.LiEMass)

        '* Unterteil fertig zeichnen...
        solidDeckenschelle.BooleanOperation(BooleanOperationType.BoolUnite, solidKreisabschnitt1)
        solidKreisabschnitt1.Dispose()

        '******************************************************************
        '* Oberteil zeichnen
        '******************************************************************
        '* Kreisabschnitt zeichnen
        '* "Start"-Kreisabschnitt zeichnen und Kopie davon um 180° rotieren und davon Kopie auf LMA verschieben,
        '* mit "Basis"-Kreisabschnitt union -> Oberteil
        '&& Kopie um 180° drehen und um Lastmittelpunktabstand versetzen
        Call TransformObjFuncs.RotateObjectAboutX(solidKreisabschnitt2, Math.PI)
        Call TransformObjFuncs.MoveObject(solidKreisabschnitt2, 0, 0, GlobalVars.LiEMass)
        '* Kreisabschnitt 2 mit erstem Kreisabschnitt vereinigen
        solidDeckenschelle.BooleanOperation(BooleanOperationType.BoolUnite, solidKreisabschnitt2)
        solidKreisabschnitt2.Dispose()

        '**************************************************
        '* Gewindeloch, entspricht LiDB: 77, anz = 2, z
        '**************************************************
        '* Gewindelöcher Anzahl = 2
        '* M = 7.5/4 * Math.Sqrt(s), maximale Materialstärke

        For j = 0 To 1
            For k = 0 To 1
                '* Ausgangspunkt Gewindelöcher berechnen
                For i = 0 To 1
                    '* Ausgangspunkt Bohrstrecke berechnen
                    plvertices(0).x = Utils.posneg(j) * (-ltypeDeckenschelle.c / 2 + 20)
                    plvertices(0).y = Utils.posneg(k) * (-ltypeDeckenschelle.d / 2)
                    ' Math.Abs keeps the height independent of the sign LiEMass has at this point.
                    ' The base is |E| - posneg(i)·1.5s, about 150 ∓ 15 in the example.
                    plvertices(0).z = Math.Abs(GlobalVars.LiEMass) - Utils.posneg(i) * (1.5 * ltypeDeckenschelle.s)
                    '* Ecke +/-, +/- der Bohrstrecke für i-Gewinde bestimmen, drehrichtung nach oben positiv
                    plvertices(1) = plvertices(0)
                    '**** 28.04.2005 Anpassung breite Bohrung abhängig von Rohr DN 21
                    plvertices(1).x = plvertices(1).x + (Utils.posneg(j) * 30)
                    plvertices(2) = plvertices(1)
                    plvertices(2).y = plvertices(2).y - (Utils.posneg(k) * 30)
                    plvertices(3) = plvertices(2)
                    plvertices(3).x = plvertices(3).x - (Utils.posneg(j) * 30)
                    '* Ende des Gewindeloches berechnen
                    plvertices(4) = plvertices(0)
                    plvertices(4).z = plvertices(4).z - Utils.posneg(i) * ltypeDeckenschelle.s
                    '* Gewindeloch von Kontur erzeugen
                    solidKreisabschnitt1 = Draw3Dobjects.PlaSurProj(4, plvertices, plvertices(4).z - plvertices(0).z)
                    solidDeckenschelle.BooleanOperation(BooleanOperationType.BoolUnite, solidKreisabschnitt1)
                    solidKreisabschnitt1.Dispose()
                Next i
                '* Senkung Deckenschelle Gewinde 2M6
                '* Punkt Gewindelochmittelpunkt berechnen
                plvertices(0).x = Utils.posneg(j) * (-ltypeDeckenschelle.c / 2 + 35)
                plvertices(0).y = Utils.posneg(k) * (-ltypeDeckenschelle.d / 2 - 15)
                ' The cylinder runs from |E| - 3.5s to |E| + 3.5s (115 to 185 with E = 150, s =
                ' 10) with size 10.
                plvertices(0).z = Math.Abs(GlobalVars.LiEMass) - 3.5 * ltypeDeckenschelle.s
                '* Anfangs- und Endkreismittelpunkt für Senkungszylinder
                plvertices(1).x = Utils.posneg(j) * (-ltypeDeckenschelle.c / 2 + 35)
                plvertices(1).y = Utils.posneg(k) * (-ltypeDeckenschelle.d / 2 - 15)
                plvertices(1).z = Math.Abs(GlobalVars.LiEMass) + 3.5 * ltypeDeckenschelle.s
                '* Senkung zentrisch zu Gewindeloch oben zeichnen
                solidKreisabschnitt1 = Draw3Dobjects.PlaZyl(plvertices(0), plvertices(1), 10)
                solidDeckenschelle.BooleanOperation(BooleanOperationType.BoolUnite, solidKreisabschnitt1)
                solidKreisabschnitt1.Dispose()
            Next
        Next

        '*******************************************************
        '* Sechskantbohrung, entspricht LiDB: 76, anz = 2, der
        '*******************************************************
        '* Zeichnen nur bis Konturaussendurchmesser
        If ltypeDeckenschelle.d <= 165 Then
            '** Ausgangspunkt Sechskantbohrung berechnen
            plvertices(0).x = -ltypeDeckenschelle.c / 2 - 10
            plvertices(0).y = -ltypeDeckenschelle.B / 2
            plvertices(0).z = 0
            '* Ecke +/-, +/- der Bohrstrecke für i-Gewinde bestimmen, drehrichtung nach oben positiv
            plvertices(1) = plvertices(0)
            plvertices(1).y = plvertices(1).y + ltypeDeckenschelle.B
            plvertices(2) = plvertices(1)
            plvertices(2).z = plvertices(2).z + ltypeDeckenschelle.s
            plvertices(3) = plvertices(2)
            plvertices(3).y = ltypeDeckenschelle.s / 2
            plvertices(4) = plvertices(3)
            plvertices(4).z = Math.Abs(GlobalVars.LiEMass) - ltypeDeckenschelle.d / 2
            plvertices(5) = plvertices(4)
            plvertices(5).y = plvertices(5).y - ltypeDeckenschelle.s
            plvertices(6) = plvertices(5)
            plvertices(6).z = plvertices(0).z + ltypeDeckenschelle.s
            plvertices(7) = plvertices(0)
            plvertices(7).z = plvertices(7).z + ltypeDeckenschelle.s
            '* Ende des Gewindeloches berechnen
            plvertices(8) = plvertices(0)
            ' Extruded c + 20 along x from -c/2 - 10, so it overhangs both ends by 10.
            plvertices(8).x = plvertices(8).x + ltypeDeckenschelle.c + 20
            '* Gewindeloch von Kontur erzeugen
            solidKreisabschnitt1 = Draw3Dobjects.PlaSurProj(8, plvertices, plvertices(8).x - plvertices(0).x)
            solidDeckenschelle.BooleanOperation(BooleanOperationType.BoolUnite, solidKreisabschnitt1)
            solidKreisabschnitt1.Dispose()

        Else    '; Sechskantbohrung mit Fase
            '* Winkel für die Kreisabschnitte laut Zeichnung von DRALAVIK
            head = Math.Asin(ltypeDeckenschelle.B / ltypeDeckenschelle.d)
            phiP = Math.Asin((ltypeDeckenschelle.B - 2 * ltypeDeckenschelle.s) / ltypeDeckenschelle.d)

            '* Ausgangspunkt Sechskantbohrung berechnen
            plvertices(0).x = -ltypeDeckenschelle.c / 2 + 10
            plvertices(0).y = -ltypeDeckenschelle.B / 2
            plvertices(0).z = 0
            '* Ecke +/-, +/- der Bohrstrecke für i-Gewinde bestimmen, drehrichtung nach oben positiv
            plvertices(1) = plvertices(0)
            plvertices(1).y = plvertices(1).y + ltypeDeckenschelle.B
            plvertices(2) = plvertices(1)
            ' This places v2 on the circle of radius d/2 centred at height |E|, at half-width B/2.
            ' With d = 200, B = 120, E = 150: cos(head) = 0.8, so z = 70. For v3, cos(phiP) ≈
            ' 0.866, so z ≈ 63.4.
            plvertices(2).z = Math.Abs(GlobalVars.LiEMass) - ltypeDeckenschelle.d / 2 * Math.Cos(head)
            plvertices(3) = plvertices(2)
            plvertices(3).y = plvertices(3).y - ltypeDeckenschelle.s
            plvertices(3).z = Math.Abs(GlobalVars.LiEMass) - ltypeDeckenschelle.d / 2 * Math.Cos(phiP)
            plvertices(4) = plvertices(3)
            plvertices(4).z = plvertices(0).z + ltypeDeckenschelle.s
            plvertices(5) = plvertices(4)
            plvertices(5).y = -ltypeDeckenschelle.B / 2 + ltypeDeckenschelle.s
            plvertices(6) = plvertices(5)
            plvertices(6).z = plvertices(3).z
            plvertices(7) = plvertices(0)
            plvertices(7).z = plvertices(2).z
            '* Ende des Gewindeloches berechnen
            plvertices(8) = plvertices(0)
            ' Starts 10 inside -c/2 with length c - 20, so this channel stays 10 short of each
            ' end, unlike the T branch.
            plvertices(8).x = plvertices(8).x + ltypeDeckenschelle.c - 20

            '* Gewindeloch von Kontur erzeugen
            solidKreisabschnitt1 = Draw3Dobjects.PlaSurProj(8, plvertices, plvertices(8).x - plvertices(0).x)
            solidDeckenschelle.BooleanOperation(BooleanOperationType.BoolUnite, solidKreisabschnitt1)
            solidKreisabschnitt1.Dispose()
        End If
        '>> If ltypeDeckenschelle.d <= 165 Then

        '*** Datenbankkoordinaten auf absolute Weltkoordinaten umrechnen
        GlobalVars.LiEMass = -GlobalVars.LiEMass
        TransformObjFuncs.MoveObject(solidDeckenschelle, 0, 0, GlobalVars.LiEMass)

        ' The final LiEMass is stored with the part; -99999 fills the other two values.
        Call xDataFuncs.AddXdataToLISEGApart(solidDeckenschelle, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)

        Return solidDeckenschelle

    End Function

End Module
