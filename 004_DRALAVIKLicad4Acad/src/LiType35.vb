' Builds the type 35 solid and attaches XData. It starts from an eight-point U outline B wide and
' LiEMass tall, with a slot i + 4 wide, given depth l. Two cylinders along y, running from the
' outer faces to the slot walls, and a centred cylinder of length Q are united into it. LiEMass is
' shared state: it is set from the record's e in manual mode or when it is zero, and Li34 relies
' on that.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType35
	Public Function Li35(ByVal strLiArtikel As String) As Solid3d

		Dim TYPE35 As TypeStructs.TYPE35
		Dim WC(10) As TypeDefs.Vector
		Dim actObj As Solid3d = Nothing
		Dim actObj1 As Solid3d = Nothing

		'----- DB auslesen 
		TYPE35 = GlobalDbVar.DimDataDb.LiDB_GetType35(strLiArtikel)

		' Outside manual mode a nonzero LiEMass from the caller is kept.
		If insertPartManual = True Or LiEMass = 0 Then
			LiEMass = TYPE35.e
		End If

		'----- Block
		WC(0).x = -TYPE35.l / 2
		WC(0).y = -TYPE35.B / 2
		WC(0).z = 0
		WC(1) = WC(0)
		WC(1).z = WC(1).z + LiEMass
		WC(2) = WC(1)
		WC(2).y = WC(2).y + TYPE35.B
		WC(3) = WC(2)
		WC(3).z = WC(0).z
		' Example: LiEMass = 100, PL = 20, i = 20 gives a slot 24 wide running from z = 0 up to z
		' = 80.
		WC(4) = WC(3)
		WC(4).y = (TYPE35.i + 4) / 2
		WC(5) = WC(4)
		WC(5).z = WC(5).z + LiEMass - TYPE35.PL
		WC(6) = WC(5)
		WC(6).y = WC(5).y - TYPE35.i - 4
		WC(7) = WC(6)
		WC(7).z = WC(0).z
		WC(8) = WC(0)
		WC(8).x = WC(8).x + TYPE35.l

		actObj = Draw3Dobjects.PlaSurProj(8, WC, TYPE35.l)

		'Durchbruch oben und unten
		Dim i As Integer

		For i = 0 To 1
			WC(0).x = 0
			WC(0).y = posneg(i) * TYPE35.B / 2
			WC(0).z = 0
			WC(1) = WC(0)
			' Each cylinder runs from y = ±B/2 inward to ±(i + 4)/2, the slot wall.
			WC(1).y = WC(1).y - posneg(i) * (TYPE35.B - (TYPE35.i + 4)) / 2

			actObj1 = Draw3Dobjects.PlaZyl(WC(0), WC(1), TYPE35.l)

			actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
			actObj1.Dispose()
		Next i

		'Zylinder links
		WC(0).x = 0
		WC(0).y = -TYPE35.Q / 2
		WC(0).z = 0
		WC(1) = WC(0)
		WC(1).y = WC(1).y + TYPE35.Q

		actObj1 = Draw3Dobjects.PlaZyl(WC(0), WC(1), TYPE35.F)

		actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
		actObj1.Dispose()

		'----- XDaten anlegen
		AddXdataToLISEGApart(actObj, strLiArtikel, -99999, -99999, -99999)

		Li35 = actObj

	End Function

End Module 'LiType35
