' Builds the type 76 clamp solid, choosing by characters 3 and 4 of the article number: "00" goes
' to Li_76_0 and anything else to Li_76_1. Both read their table row and size the body from the
' shared LiEMass, LiBreiteEing, LiBreiteArtikel and insertPartManual. They build an outer profile
' with PlaSurProj and add inner pieces as copies, moved or turned a half turn about Z. Everything
' is united into the first solid, the copies are disposed, and xdata is attached.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DRALAVIK.Licad4Acad.TypeStructs

Imports DRALAVIK.Licad4Acad.TransformObjFuncs
Imports DRALAVIK.Licad4Acad.xDataFuncs
Imports DRALAVIK.Licad4Acad.GlobalVars

Module LiType76
    Public Function Li76(ByVal strLiArtikel As String) As Solid3d

        If Mid(strLiArtikel, 3, 2) = "00" Then
            Return Li_76_0(strLiArtikel)
        Else
            Return Li_76_1(strLiArtikel)
        End If
    End Function

    Public Function Li_76_0(ByVal strLiArtikel As String) As Solid3d

        Dim B As Double
        Dim Breite As Double
        Dim Laenge As Integer
        Dim TypeX As TYPE760
        Dim vecPoint(15) As Vector
        Dim objSol As Solid3d
        Dim objTemp As Solid3d
        Dim objTempRot As Solid3d


        '****************************************************

        'Typ-Daten aus DB auslesen:
        TypeX = GlobalDbVar.DimDataDb.LiDB_GetType760(strLiArtikel)

        ' Laenge is an Integer here, so CInt rounds LiEMass. Manual insertion uses a fixed 100
        ' instead.
        If insertPartManual Then
            Laenge = 100
        Else
            Laenge = CInt(LiEMass)
        End If

        '-zu Realverhältnissen skalieren
        If (insertPartManual) Then
            Breite = TypeX.bmin
        Else
            Breite = LiBreiteArtikel
        End If


        ' The full width is the width plus c on each side. For example, Breite = 200 and c = 10
        ' give 220.
        B = Breite + 2 * TypeX.c

        '------------------------------------------------------------------------------------------------------
        'Den vereinfachten Profil-Prismenanteil der Schelle bauen 
        'Mit Montageoptimierungen erstellen
        '------------------------------------------------------------------------------------------------------

        vecPoint(0).x = -B / 2
        vecPoint(0).y = -Laenge / 2 - TypeX.a2
        vecPoint(0).z = 0
        vecPoint(1) = vecPoint(0)
        vecPoint(1).z = vecPoint(1).z + TypeX.s
        vecPoint(2) = vecPoint(1)
        vecPoint(2).y = vecPoint(2).y + TypeX.a2 - TypeX.s
        vecPoint(3) = vecPoint(2)
        vecPoint(3).z = vecPoint(3).z + TypeX.a1 - TypeX.s
        vecPoint(4) = vecPoint(3)
        vecPoint(4).y = vecPoint(4).y + TypeX.s
        vecPoint(5) = vecPoint(4)
        vecPoint(5).z = vecPoint(0).z
        vecPoint(6) = vecPoint(0)
        vecPoint(6).x = vecPoint(6).x + Breite + 2 * TypeX.c
        objSol = PlaSurProj(6, vecPoint, vecPoint(6).x - vecPoint(0).x)


        ' A half-turn copy about Z puts the mirrored section at y = +Laenge/2, so both ends come
        ' from one profile.
        objTemp = objSol.Clone()
        RotateObjectAboutZ(objTemp, PI)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objTemp)
        objTemp.Dispose()


        '---------------------------------------------------------------------------------------------------
        'Den vereinfachten Profil-Prismenanteil des Innenkörpers der Schelle bauen 
        'Mit Montageoptimierungen erstellen
        '---------------------------------------------------------------------------------------------------
        vecPoint(0).x = -Breite / 2 - TypeX.k1
        vecPoint(0).y = -Laenge / 2 - TypeX.a2 / 2 - TypeX.k5 / 2
        vecPoint(0).z = 0
        vecPoint(1) = vecPoint(0)
        vecPoint(1).z = vecPoint(1).z - TypeX.k4
        vecPoint(2) = vecPoint(1)
        vecPoint(2).x = vecPoint(2).x + TypeX.k2
        vecPoint(3) = vecPoint(2)
        vecPoint(3).z = vecPoint(3).z + TypeX.k4 - TypeX.k3
        vecPoint(4) = vecPoint(3)
        vecPoint(4).x = vecPoint(0).x + TypeX.k1
        vecPoint(5) = vecPoint(4)
        vecPoint(5).z = vecPoint(0).z
        vecPoint(6) = vecPoint(0)
        vecPoint(6).y = vecPoint(6).y + TypeX.k5
        objTemp = PlaSurProj(6, vecPoint, vecPoint(6).y - vecPoint(0).y)


        vecPoint(0).x = 0
        vecPoint(0).y = -Laenge / 2 - TypeX.a2 / 2
        vecPoint(0).z = 0
        ' The four copies fill the corners. The original sits at negative x and y, the half turn
        ' at positive x and y, and the two shifted by Laenge + a2 in y at the opposite ends.
        objTempRot = objTemp.Clone()
        RotateObjectAboutZ(objTempRot, PI)

        Dim objTempMoved As Solid3d
        objTempMoved = objTemp.Clone()
        MoveObject(objTempMoved, 0, Laenge + TypeX.a2, 0)

        Dim objTempRotMoved As Solid3d
        objTempRotMoved = objTempRot.Clone()
        MoveObject(objTempRotMoved, 0, -Laenge - TypeX.a2, 0)

        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objTemp)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objTempRot)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objTempMoved)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objTempRotMoved)
        objTemp.Dispose()
        objTempRot.Dispose()
        objTempMoved.Dispose()
        objTempRotMoved.Dispose()

        'XDATA hinzufügen:
        AddXdataToLISEGApart(objSol, strLiArtikel, -99999, LiBreiteArtikel, Laenge)

        Return objSol

    End Function

    Public Function Li_76_1(ByVal strLiArtikel As String) As Solid3d
        Dim Laenge As Double
        Dim B As Double
        Dim Breite As Double
        Dim TypeX As TYPE761
        Dim vecPoint(15) As Vector
        Dim objSol As Solid3d
        Dim objTemp As Solid3d
        Dim objTempRot As Solid3d

        '1) Bezeichnungen: 
        '   Schellenhöhe: 	H
        '   Schellenbreite: B
        '   Stahldicke: 	S
        '   Schraubenkopfhöhe:	SK 
        '   Gewindebohrungsdurchmesser: 	D1 

        '****************************************************

        'Typ-Daten aus DB auslesen:
        TypeX = GlobalDbVar.DimDataDb.LiDB_GetType761(strLiArtikel)
        ' A sixth character of "6" takes the length from LiEMass; otherwise the table's Lmax is
        ' used. Breite below always comes from LiBreiteEing.
        If Mid(strLiArtikel, 6, 1) = "6" Then
            Laenge = LiEMass
        Else
            Laenge = TypeX.Lmax
        End If

        '-zu Realverhältnissen skalieren
        Breite = LiBreiteEing
        B = Breite + 2 * TypeX.c

        '------------------------------------------------------------------------------------------------------
        'Den vereinfachten Profil-Prismenanteil der Schelle bauen 
        'Mit Montageoptimierungen erstellen
        '------------------------------------------------------------------------------------------------------

        vecPoint(0).x = -TypeX.e
        vecPoint(0).y = -Breite / 2 - TypeX.c - Laenge
        vecPoint(0).z = -TypeX.a

        vecPoint(1) = vecPoint(0)
        vecPoint(1).z = vecPoint(1).z + TypeX.a
        vecPoint(2) = vecPoint(1)
        vecPoint(2).x = vecPoint(2).x + TypeX.a
        vecPoint(3) = vecPoint(2)
        vecPoint(3).z = vecPoint(3).z - TypeX.s
        vecPoint(4) = vecPoint(3)
        vecPoint(4).x = vecPoint(0).x + TypeX.s
        vecPoint(5) = vecPoint(4)
        vecPoint(5).z = vecPoint(0).z
        vecPoint(6) = vecPoint(0)
        vecPoint(6).y = vecPoint(6).y + Breite / 2 + TypeX.c
        ' The extrusion length along y is Breite + 2c when Laenge < Breite/2, and Breite/2 +
        ' Laenge + 2c otherwise. For example, Breite = 200, c = 10 and Laenge = 150 give 270,
        ' running from y = -260 to 10.
        If Laenge < Breite / 2 Then
            vecPoint(6).y = vecPoint(6).y + Breite / 2 + TypeX.c
        Else
            vecPoint(6).y = vecPoint(6).y + Laenge + TypeX.c
        End If


        objSol = PlaSurProj(6, vecPoint, vecPoint(6).y - vecPoint(0).y)


        '---------------------------------------------------------------------------------------------------
        'Den vereinfachten Profil-Prismenanteil des Innenkörpers der Schelle bauen 
        'Mit Montageoptimierungen erstellen
        '---------------------------------------------------------------------------------------------------


        vecPoint(0).x = -TypeX.e + TypeX.a / 2 - TypeX.k5 / 2
        vecPoint(0).y = -Breite / 2 - Laenge - TypeX.k2 - 5
        vecPoint(0).z = 0

        vecPoint(1) = vecPoint(0)
        vecPoint(1).z = vecPoint(1).z + TypeX.k4
        vecPoint(2) = vecPoint(1)
        vecPoint(2).y = vecPoint(2).y + TypeX.k2
        vecPoint(3) = vecPoint(2)
        vecPoint(3).z = vecPoint(3).z - TypeX.k4 + TypeX.k3
        vecPoint(4) = vecPoint(3)
        vecPoint(4).y = vecPoint(0).y + TypeX.k1
        vecPoint(5) = vecPoint(4)
        vecPoint(5).z = vecPoint(0).z
        vecPoint(6) = vecPoint(0)
        vecPoint(6).x = vecPoint(6).x + TypeX.k5
        objTemp = PlaSurProj(6, vecPoint, vecPoint(6).x - vecPoint(0).x)

        objTempRot = objTemp.Clone()
        RotateObjectAboutZ(objTempRot, PI)
        vecPoint(0).x = -TypeX.e + TypeX.a / 2
        vecPoint(0).y = -Breite / 2 - Laenge
        vecPoint(0).z = 0
        ' After the half turn the copy's x centre is e - a/2, so this shift brings it to x = 0.
        ' Its edges that began at y0 and y0 + k2 end at y = k2 + 5 and y = 5.
        MoveObject(objTempRot, vecPoint(0).x, vecPoint(0).y, vecPoint(0).z)

        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objTemp)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objTempRot)
        objTemp.Dispose()
        objTempRot.Dispose()

        'XDATA hinzufügen:
        AddXdataToLISEGApart(objSol, strLiArtikel, -99999, LiBreiteEing, -99999)

        Return objSol

    End Function
End Module
