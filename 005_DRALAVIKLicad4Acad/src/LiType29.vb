Imports Autodesk.AutoCAD.DatabaseServices

Module LiType29

    ''' <summary>
    ''' Federstütze in 3D konstruieren und zurückgeben
    ''' </summary>
    ''' <param name="strLiArtikel">VDI/DralaVik Kurzzeichen</param>
    ''' <returns>Solid der Federstütze</returns>
    ''' <remarks></remarks>
    Public Function Li29(ByVal strLiArtikel As String) As Solid3d

        Dim Stütze As TYPE29
        Dim punkte(9) As Vector
        Dim solFed1, solFed2 As Solid3d

        'Klammer("29") bestimmen und in Verteiler springen
        If Mid(strLiArtikel, 4, 3) = "915" Then
            ' Only code "915" in positions four to six selects the extension. Both branches tag
            ' with LiEMass, which each builder may have changed.
            Li29 = Li29_verl(strLiArtikel)
            AddXdataToLISEGApart(Li29, strLiArtikel, GlobalVars.LiEMass)
        Else
            Li29 = Li29_Federstütze(strLiArtikel)
            AddXdataToLISEGApart(Li29, strLiArtikel, GlobalVars.LiEMass)
        End If


    End Function


    ''' <summary>
    ''' Verlängerung in 3D konstruieren und Zurückgeben  Klammerformel " 29.xxx.915"
    ''' </summary>
    ''' <param name="strLiArtikel">VDI/DralaVik Kurzzeichen</param>
    ''' <returns>Solid der Federstütze</returns>
    ''' <remarks>Verlängerung</remarks>
    Public Function Li29_verl(ByVal strLiArtikel As String) As Solid3d
        Dim Stütze As TYPE29_9
        Dim punkte(7) As Vector
        Dim solFed1, solFed2 As Solid3d

        Stütze = GlobalDbVar.DimDataDb.LiDB_GetType29_9(strLiArtikel)
        ' In manual mode LiEMass is replaced by the catalogue e.
        If GlobalVars.insertPartManual Then
            'Schrauben vom Manual werden regular eingeladen und NICHT mit entspr. Funktion aktualisiert
            'um dennoch den korrekten tE Wert für das Bildeschema darzustellen wird dieser an diese Stelle immer bezogen auf den Type übernommen
            GlobalVars.LiEMass = Stütze.e
        Else
            'im Zusammenhang mit Stücklistenpart oder Entities
        End If

        'Schaft/Haupt/Steg
        punkte(0).x = 0
        punkte(0).y = 0
        punkte(0).z = Stütze.s
        punkte(1).x = 0
        punkte(1).y = 0
        ' Math.Abs lets a negative E measure still build upward. Example: LiEMass 500, s 20 gives
        ' a shaft from 20 to 480 and plates at 0 to 20 and 480 to 500.
        punkte(1).z = Math.Abs(GlobalVars.LiEMass) - Stütze.s
        solFed1 = PlaZyl(punkte(0), punkte(1), Stütze.a)

        'Platte oben
        punkte(0).x = -Stütze.B / 2
        ' Outline corners run (-B/2,-B/2), (B/2,-B/2), (B/2,B/2), (-B/2,B/2).
        punkte(0).y = -Stütze.B / 2
        punkte(0).z = 0
        punkte(1) = punkte(0)
        punkte(1).x = punkte(0).x + Stütze.B
        punkte(2) = punkte(1)
        punkte(2).y = punkte(1).y + Stütze.B
        punkte(3) = punkte(0)
        punkte(3).y = punkte(0).y + Stütze.B
        punkte(4) = punkte(0)
        punkte(4).z = punkte(0).z + Stütze.s

        solFed2 = PlaSurProj(4, punkte, punkte(4).z - punkte(0).z)

        Call solFed1.BooleanOperation(BooleanOperationType.BoolUnite, solFed2)
        solFed2.Dispose()

        'Platte unten
        punkte(0).z = Math.Abs(GlobalVars.LiEMass) - Stütze.s
        punkte(1).z = punkte(0).z
        punkte(2).z = punkte(0).z
        punkte(3).z = punkte(0).z
        punkte(4).z = punkte(0).z + Stütze.s

        solFed2 = PlaSurProj(4, punkte, punkte(4).z - punkte(0).z)

        Call solFed1.BooleanOperation(BooleanOperationType.BoolUnite, solFed2)
        solFed2.Dispose()

        Li29_verl = solFed1

    End Function

    ''' <summary>
    ''' Federstütze in 3D konstruieren und zurückgeben
    ''' </summary>
    ''' <param name="strLiArtikel">VDI/DralaVik Kurzzeichen</param>
    ''' <returns>Solid von der Federstütze</returns>
    ''' <remarks>Feder Stütze</remarks>
    Public Function Li29_Federstütze(ByVal strLiArtikel As String) As Solid3d
        Dim Stütze As TYPE29
        Dim punkte(4) As Vector
        Dim stütztPlate, LochZylinder As Solid3d

        Stütze = GlobalDbVar.DimDataDb.LiDB_GetType29(strLiArtikel)

        ' The catalogue E is used only when LiEMass is zero, so a value set by the caller wins;
        ' the manual flag is not checked here.
        If GlobalVars.LiEMass = 0 Then GlobalVars.LiEMass = Stütze.E

        ' Corners are walked (B/2,B/2), (-B/2,B/2), (-B/2,-B/2), (B/2,-B/2) to give the square
        ' plate of thickness s.
        punkte(0).x = Stütze.B / 2
        punkte(0).y = Stütze.B / 2
        punkte(0).z = 0
        punkte(1) = punkte(0)
        punkte(1).x = -punkte(1).x
        punkte(2) = punkte(1)
        punkte(2).y = -punkte(2).y
        punkte(3) = punkte(2)
        punkte(3).x = -punkte(3).x

        stütztPlate = PlaSurProj(4, punkte, Stütze.s)

        punkte(0).x = 0
        punkte(0).y = 0
        punkte(0).z = Stütze.s
        punkte(1).x = 0
        punkte(1).y = 0
        ' Spigot of diameter A from the plate top s up to s + LA.
        punkte(1).z = Stütze.s + Stütze.LA

        LochZylinder = PlaZyl(punkte(0), punkte(1), Stütze.A)

        Call stütztPlate.BooleanOperation(BooleanOperationType.BoolUnite, LochZylinder)
        LochZylinder.Dispose()

        'wenn lager unter Zapfen liegt
        If Stütze.d2 > 0 Then
            punkte(1).z = GlobalVars.LiEMass - Stütze.F
            LochZylinder = PlaZyl(punkte(0), punkte(1), Stütze.d2)
            Call stütztPlate.BooleanOperation(BooleanOperationType.BoolUnite, LochZylinder)
            LochZylinder.Dispose()
        End If

        ' punkte(0) still sits at z = s, so the d1 section also starts on the plate.
        punkte(1).z = GlobalVars.LiEMass - Stütze.t
        LochZylinder = PlaZyl(punkte(0), punkte(1), Stütze.d1)
        Call stütztPlate.BooleanOperation(BooleanOperationType.BoolUnite, LochZylinder)
        LochZylinder.Dispose()

        punkte(0).z = GlobalVars.LiEMass - Stütze.t
        ' The head of diameter D ends exactly at LiEMass, e.g. LiEMass 400 and t 30 give 370 to
        ' 400.
        punkte(1).z = GlobalVars.LiEMass
        LochZylinder = PlaZyl(punkte(0), punkte(1), Stütze.D)
        Call stütztPlate.BooleanOperation(BooleanOperationType.BoolUnite, LochZylinder)
        LochZylinder.Dispose()

        Li29_Federstütze = stütztPlate

    End Function


End Module
