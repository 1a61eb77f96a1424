' Builds the Ösenstift as one solid whose two eye arcs are centred at z = 0 and z = -LiEMass. It
' consists of a rounded head, a bore section sized D1 and H1 long, a d3 shaft ending k1 above the
' lower eye, and a rounded foot. Head and foot are closed outlines made of lines and a half arc,
' extruded by SG through PlaSurProjFromFaceDef, and every piece is united into tmpSol. For manual
' insertion, LiEMass is overwritten with the record's e before any geometry is built, and that
' value also goes into the xdata.
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType32


    ''' <summary>
    ''' Ösenstift in 3D konstruieren und zurückgeben
    ''' </summary>
    ''' <param name="strLiArtikel">VDI/DralaVik Kurzzeichen</param>
    ''' <returns>Solid vom Ösenstift</returns>
    ''' <remarks></remarks>
    Public Function Li32(ByVal strLiArtikel As String) As Solid3d
        Dim Oesenstift As TYPE32
        Dim punkte(12) As Vector
        Dim tmpPline As Entity
        Dim OSMat1, OSMat2(3, 3) As Double
        Dim tmpSol, Oesenstift_neu As Solid3d
        Dim Oesenverl As Solid3d
        Dim pline(3) As Entity
        Dim achsenTrafo(3, 3) As Double
        Dim strFaceDef, PolyFaceDef, FaceAchse As String
        Dim ovecPoly(2), OvecFace(2), ovecPolyNeu(2) As Double

        Oesenstift = GlobalDbVar.DimDataDb.LiDB_GetType32(strLiArtikel)
        If GlobalVars.insertPartManual Then
            'Schrauben vom Manual werden regular eingeladen und NICHT mit entspr. Funktion aktualisiert
            'um dennoch den korrekten tE Wert für das Bildeschema darzustellen wird dieser an diese Stelle immer bezogen auf den Type übernommen
            GlobalVars.LiEMass = Oesenstift.e
        Else
            'im Zusammenhang mit Stücklistenpart oder Entities
        End If


        'Profil des Fußteils herstellen:
        punkte(0).x = -Oesenstift.r
        ' The head outline runs up the left edge from z = -k to 0, then along a half arc of radius
        ' r around (0, -SG/2, 0) to the other top corner. It returns down the right edge and
        ' closes along the bottom edge at punkte(0).
        punkte(0).y = -Oesenstift.SG / 2
        punkte(0).z = -Oesenstift.k
        punkte(1) = punkte(0)
        punkte(1).z = punkte(1).z + Oesenstift.k
        punkte(2) = punkte(1)
        punkte(2).x = Oesenstift.r
        punkte(3) = punkte(0)
        punkte(3).x = Oesenstift.r
        punkte(4) = punkte(0)
        punkte(10).x = 0
        punkte(10).y = -Oesenstift.SG / 2
        punkte(10).z = 0

        pline(0) = CreateLine(punkte(0), punkte(1), "X")
        pline(1) = CreateArc(punkte(10), Oesenstift.r, 0, Math.PI, "Y")
        pline(2) = CreateLine(punkte(2), punkte(3), "X")
        pline(3) = CreateLine(punkte(3), punkte(4), "X")

        tmpSol = PlaSurProjFromFaceDef(pline, Oesenstift.SG, "XZ")

        'Bohrung An OE (H1)
        punkte(0).x = 0
        punkte(0).y = 0
        punkte(0).z = -Oesenstift.k
        punkte(1) = punkte(0)
        punkte(1).z = punkte(1).z - Oesenstift.H1

        Oesenverl = PlaZyl(punkte(0), punkte(1), Oesenstift.D1)
        Call tmpSol.BooleanOperation(BooleanOperationType.BoolUnite, Oesenverl)
        Oesenverl.Dispose()

        'rest
        punkte(0) = punkte(1)
        ' punkte(0) continues from the bore end at z = -k - H1. For example, LiEMass 300, k 20, H1
        ' 50 and k1 20 give a head from 0 to -20, a bore from -20 to -70 and a shaft from -70 to
        ' -280.
        punkte(1).z = -GlobalVars.LiEMass + Oesenstift.k1

        Oesenverl = PlaZyl(punkte(0), punkte(1), Oesenstift.d3)
        Call tmpSol.BooleanOperation(BooleanOperationType.BoolUnite, Oesenverl)
        Oesenverl.Dispose()

        'Profil des Fußteils Diva
        punkte(0).x = -Oesenstift.r
        punkte(0).y = -Oesenstift.SG / 2
        ' punkte(1).z must be read before the next line overwrites punkte(1); it puts the foot's
        ' top edge at -LiEMass + k1, flush with the shaft end.
        punkte(0).z = punkte(1).z
        punkte(1) = punkte(0)
        punkte(1).z = punkte(1).z - Oesenstift.k1
        punkte(2) = punkte(1)
        punkte(2).x = Oesenstift.r
        punkte(3) = punkte(0)
        punkte(3).x = Oesenstift.r
        punkte(4) = punkte(0)
        punkte(10).x = 0
        punkte(10).y = -Oesenstift.SG / 2
        punkte(10).z = -GlobalVars.LiEMass

        pline(0) = CreateLine(punkte(0), punkte(1), "X")
        ' This arc uses PI to 2*PI around the lower eye centre, the opposite half of the circle
        ' from the head's 0 to PI arc.
        pline(1) = CreateArc(punkte(10), Oesenstift.r, Math.PI, 2 * Math.PI, "Y")
        pline(2) = CreateLine(punkte(2), punkte(3), "X")
        pline(3) = CreateLine(punkte(3), punkte(4), "X")

        Oesenverl = PlaSurProjFromFaceDef(pline, Oesenstift.SG, "XZ")

        Call tmpSol.BooleanOperation(BooleanOperationType.BoolUnite, Oesenverl)
        Oesenverl.Dispose()

        AddXdataToLISEGApart(tmpSol, strLiArtikel, GlobalVars.LiEMass)

        Li32 = tmpSol

    End Function


End Module
