Imports Autodesk.AutoCAD.DatabaseServices

Module LiType28

    ''' <summary>
    ''' Konsole in 3D konstruieren und zurückgeben
    ''' </summary>
    ''' <param name="strLiArtikel">VDI/DralaVik Kurzzeichen</param>
    ''' <returns>Solid von der Konsole</returns>
    ''' <remarks></remarks>
    Public Function Li28(ByVal strLiArtikel As String) As Solid3d
        Dim Konsole As TYPE28
        Dim punkte(7) As Vector
        Dim solKon1, solKon2 As Solid3d

        Konsole = GlobalDbVar.DimDataDb.LiDB_GetType28(strLiArtikel)

        ' In manual mode LiEMass is replaced by the catalogue e before the bush is placed.
        If GlobalVars.insertPartManual Then
            'Schrauben vom Manual werden regular eingeladen und NICHT mit entspr. Funktion aktualisiert
            'um dennoch den korrekten tE Wert für das Bildeschema darzustellen wird dieser an diese Stelle immer bezogen auf den Type übernommen
            GlobalVars.LiEMass = Konsole.e
        Else
            'im Zusammenhang mit Stücklistenpart oder Entities
        End If

        'Buchse
        punkte(0).x = 0
        punkte(0).y = 0
        ' The bush spans from height LiEMass to h; which end is on top depends on whether LiEMass
        ' is above or below h.
        punkte(0).z = GlobalVars.LiEMass
        punkte(1).x = 0
        punkte(1).y = 0
        punkte(1).z = Konsole.h

        solKon1 = PlaZyl(punkte(0), punkte(1), Konsole.d)

        'Bolzen
        punkte(0).x = 0
        punkte(0).y = 0
        ' The bolt continues from h to s with diameter a.
        punkte(0).z = Konsole.h
        punkte(1).x = 0
        punkte(1).y = 0
        punkte(1).z = Konsole.s

        solKon2 = PlaZyl(punkte(0), punkte(1), Konsole.a)

        Call solKon1.BooleanOperation(BooleanOperationType.BoolUnite, solKon2)
        solKon2.Dispose()

        'Platte
        punkte(0).x = -Konsole.B / 2
        ' Square plate B by B centred on the axis, from z = 0 up to s; the extrusion height is
        ' punkte(4).z - punkte(0).z = s.
        punkte(0).y = -Konsole.B / 2
        punkte(0).z = 0
        punkte(1) = punkte(0)
        punkte(1).x = punkte(1).x + Konsole.B
        punkte(2) = punkte(1)
        punkte(2).y = punkte(2).y + Konsole.B
        punkte(3) = punkte(2)
        punkte(3).x = punkte(0).x
        punkte(4) = punkte(0)
        punkte(4).z = punkte(4).z + Konsole.s

        solKon2 = PlaSurProj(4, punkte, punkte(4).z - punkte(0).z)

        Call solKon1.BooleanOperation(BooleanOperationType.BoolUnite, solKon2)
        solKon2.Dispose()

        'XDATA Anteil einbauen
        AddXdataToLISEGApart(solKon1, strLiArtikel)

        Li28 = solKon1

    End Function

End Module
