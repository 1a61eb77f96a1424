Imports Autodesk.AutoCAD.DatabaseServices

Module LiType27

    ''' <summary>
    ''' Federbolzen in 3D konstruieren und zurückgeben (Funkt. Version 2 - Manual o.ä.)
    ''' </summary>
    ''' <param name="strLiArtikel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Li27m(ByVal strLiArtikel As String) As Solid3d

        'Klammer("27") bestimmen und in Verteiler springen
        If Mid(strLiArtikel, 4, 1) < "9" Then
            ' The fourth character of the article code picks the variant; anything comparing below
            ' "9" gets the TYPE27_2 bolt, the rest the TYPE27_9 bolt.
            Li27m = Li_27_2(strLiArtikel)
        Else
            ' Li_27_9 reads LiEMass but never sets it, so in this path the length comes from
            ' LiBreiteEing.
            GlobalVars.LiEMass = GlobalVars.LiBreiteEing
            Li27m = Li_27_9(strLiArtikel)
        End If

    End Function

    ''' <summary>
    ''' Federbolzen in 3D konstruieren und zurückgeben (Funkt. Version 2)
    ''' </summary>
    ''' <param name="strLiArtikel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Li27(ByVal strLiArtikel As String) As Solid3d

        'Klammer("27") bestimmen und in Verteiler springen
        If Mid(strLiArtikel, 4, 1) < "9" Then
            Li27 = Li_27_2(strLiArtikel)
            ' The 2-variant is tagged without an E measure, the 9-variant with LiEMass.
            AddXdataToLISEGApart(Li27, strLiArtikel)
        Else
            Li27 = Li_27_9(strLiArtikel)
            AddXdataToLISEGApart(Li27, strLiArtikel, GlobalVars.LiEMass)
        End If

    End Function

    ''' <summary>
    ''' Federbolzen in 3D konstruieren und zurückgeben
    ''' </summary>
    ''' <param name="strLiArtikel">VDI/DralaVik Kurzzeichen</param>
    ''' <returns>Solid vom Federbolzen</returns>
    ''' <remarks></remarks>
    Public Function Li_27_2(ByVal strLiArtikel As String) As Solid3d
        Dim Bolzen As TYPE27_2
        Dim punkte(7) As Vector
        Dim solBol1, solBol2, solBol3, BolzenNeu As Solid3d
        Dim objectIdCollection, objectIdCollectionBolz, objectIdCollectionFeder As ObjectIdCollection
        Dim entCollection, entCollectionBolz, entCollectionFeder As DBObjectCollection
        Dim erweiterteDaten As Double 'entnommene Erweitert Daten

        Bolzen = GlobalDbVar.DimDataDb.LiDB_GetType27_2(strLiArtikel)
        ' In manual mode LiEMass is overwritten with the catalogue e, and later code and the tag
        ' then see that value.
        If GlobalVars.insertPartManual Then
            'Schrauben vom Manual werden regular eingeladen und NICHT mit entspr. Funktion aktualisiert
            'um dennoch den korrekten tE Wert für das Bildeschema darzustellen wird dieser an diese Stelle immer bezogen auf den Type übernommen
            GlobalVars.LiEMass = Bolzen.e
        Else
            'im Zusammenhang mit Stücklistenpart oder Entities
        End If

        'Abstand Bolzenende von Mitte Federzylinder
        Dim BolzHalbNeu As Double = GlobalVars.LiEMass - Bolzen.h - Bolzen.c - Bolzen.f1

        ' BolzHalbNeu = LiEMass - h - c - f1, e.g. 300 - 40 - 25 - 10 = 225; if LiEMass is below
        ' that sum it goes negative and the middle end point lands above its start.
        punkte(0).x = 0
        punkte(0).y = -Bolzen.s / 2
        punkte(0).z = 0
        punkte(1) = punkte(0)
        punkte(1).y = punkte(0).y + Bolzen.s

        ' Upper eye: a cylinder of diameter 2r along Y, width s, centred on the origin.
        solBol1 = PlaZyl(punkte(0), punkte(1), Bolzen.r * 2)

        'Bolzenzylinder oben
        punkte(0).x = 0
        punkte(0).y = 0
        punkte(0).z = -Bolzen.r
        punkte(1) = punkte(0)
        punkte(1).z = -Bolzen.c

        ' Collar from the eye edge at -r down to -c.
        solBol2 = PlaZyl(punkte(0), punkte(1), Bolzen.D1)

        ' The added piece has no further use after the union and, never added to a database, is
        ' disposed here.
        Call solBol1.BooleanOperation(BooleanOperationType.BoolUnite, solBol2)
        solBol2.Dispose()

        'Bolzen neues 'Zwischen' Teil
        punkte(0).x = 0
        punkte(0).y = 0
        punkte(0).z = -Bolzen.c
        punkte(1) = punkte(0)
        ' The middle segment starts where the collar ends and is BolzHalbNeu long.
        punkte(1).z = punkte(1).z - BolzHalbNeu

        solBol2 = PlaZyl(punkte(0), punkte(1), Bolzen.D2)

        Call solBol1.BooleanOperation(BooleanOperationType.BoolUnite, solBol2)
        solBol2.Dispose()

        punkte(0).x = 0
        punkte(0).y = 0
        ' This segment ends at -c - BolzHalbNeu - h, which works out to -LiEMass + f1.
        punkte(0).z = -Bolzen.c - BolzHalbNeu
        punkte(1) = punkte(0)
        punkte(1).z = punkte(1).z - Bolzen.h

        solBol2 = PlaZyl(punkte(0), punkte(1), Bolzen.d3)

        Call solBol1.BooleanOperation(BooleanOperationType.BoolUnite, solBol2)
        solBol2.Dispose()

        'Bolzen auschlag
        punkte(0).x = 0
        punkte(0).y = 0
        ' Lower collar runs from -LiEMass + c to -LiEMass + r, mirroring the upper one about the
        ' eye centres.
        punkte(0).z = -GlobalVars.LiEMass + Bolzen.c
        punkte(1) = punkte(0)
        punkte(1).z = punkte(0).z - Bolzen.c + Bolzen.r

        solBol2 = PlaZyl(punkte(0), punkte(1), Bolzen.D1)

        Call solBol1.BooleanOperation(BooleanOperationType.BoolUnite, solBol2)
        solBol2.Dispose()

        'Bolzenzylinder unten
        punkte(0).x = 0
        punkte(0).y = -Bolzen.s / 2
        ' The lower eye is centred at -LiEMass, so LiEMass is the distance between the two eye
        ' centres.
        punkte(0).z = -GlobalVars.LiEMass
        punkte(1) = punkte(0)
        punkte(1).y = punkte(0).y + Bolzen.s
        solBol2 = PlaZyl(punkte(0), punkte(1), Bolzen.r * 2)

        Call solBol1.BooleanOperation(BooleanOperationType.BoolUnite, solBol2)
        solBol2.Dispose()

        Li_27_2 = solBol1

    End Function

    ''' <summary>
    ''' Federbolzen in 3D konstruieren und zurückgeben
    ''' </summary>
    ''' <param name="strLiArtikel">VDI/DralaVik Kurzzeichen</param>
    ''' <returns>Solid vom Federbolzen</returns>
    ''' <remarks></remarks>
    Public Function Li_27_9(ByVal strLiArtikel As String) As Solid3d
        Dim Bolzen As TYPE27_9
        Dim punkte(7) As Vector
        Dim solBol1, solBol2 As Solid3d
        Dim objectIdCollection, objectIdCollectionBolz, objectIdCollectionFeder As ObjectIdCollection
        Dim entCollection, entCollectionBolz, entCollectionFeder As DBObjectCollection

        ' LiEMass must already be set by the caller; this builder never assigns it.
        Bolzen = GlobalDbVar.DimDataDb.LiDB_GetType27_9(strLiArtikel)


        'Bolzenzylinder Hub und Auftuck
        punkte(0).x = 0
        punkte(0).y = 0
        punkte(0).z = 0
        punkte(1) = punkte(0)
        ' Unlike the 2-variant there is no upper eye: one D2 shaft runs from the origin down to
        ' the lower collar.
        punkte(1).z = -GlobalVars.LiEMass + Bolzen.c

        solBol1 = PlaZyl(punkte(0), punkte(1), Bolzen.D2)

        'Bolzen auschlag
        punkte(0).x = 0
        punkte(0).y = 0
        punkte(0).z = -GlobalVars.LiEMass + Bolzen.c
        punkte(1) = punkte(0)
        ' Collar from -LiEMass + c to -LiEMass + r, as in the 2-variant.
        punkte(1).z = punkte(0).z - Bolzen.c + Bolzen.r

        solBol2 = PlaZyl(punkte(0), punkte(1), Bolzen.D1)

        Call solBol1.BooleanOperation(BooleanOperationType.BoolUnite, solBol2)
        solBol2.Dispose()

        'Bolzenzylinder unten
        punkte(0).x = 0
        punkte(0).y = -Bolzen.s / 2
        punkte(0).z = -GlobalVars.LiEMass
        punkte(1) = punkte(0)
        punkte(1).y = punkte(0).y + Bolzen.s

        solBol2 = PlaZyl(punkte(0), punkte(1), Bolzen.r * 2)

        Call solBol1.BooleanOperation(BooleanOperationType.BoolUnite, solBol2)
        solBol2.Dispose()


        Li_27_9 = solBol1

    End Function
End Module
