' Li_3L extrudes a symmetric eight-point outline by −N and returns it without XData. Li36 reads a
' type 36 record and adapts several fields to the current LiRohrDM and LiEMass. It then unites two
' lugs, a cylinder across y, a twelve-point side outline whose lower edge follows the pipe circle,
' two vertical cylinders beside the pipe and a PlaEckbo solid, and finally attaches XData with
' LiEMass. In manual mode both functions overwrite shared globals from the database first.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType36
	Public Function Li_3L(ByVal strLiArtikel As String) As Solid3d

		Dim TYPE3L As TypeStructs.TYPE3L
		Dim WC(8) As TypeDefs.Vector

		'----- DB auslesen 
		TYPE3L = GlobalDbVar.DimDataDb.LiDB_GetType3L(strLiArtikel)

		If insertPartManual = True Then
			LiDreh90 = 0
			LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
		End If

		'----- Anschlag
		WC(0).x = (TYPE3L.B1 / 2) + 1.5 * TYPE3L.N
		' The outline has two legs 1.5·N wide and 2·N tall outside ±B1/2, joined by a base N high.
		' For example, B1 = 40 and N = 10 put the outer edges at x = ±35 and the inner edges at
		' ±20.
		WC(0).y = TYPE3L.N / 2
		WC(0).z = 0
		WC(1).x = WC(0).x
		WC(1).y = WC(0).y
		WC(1).z = WC(0).z + 2 * TYPE3L.N
		WC(2).x = WC(1).x - 1.5 * TYPE3L.N
		WC(2).y = WC(1).y
		WC(2).z = WC(1).z
		WC(3).x = WC(2).x
		WC(3).y = WC(2).y
		WC(3).z = TYPE3L.N
		WC(4).x = -WC(3).x
		WC(4).y = WC(3).y
		WC(4).z = WC(3).z
		WC(5).x = -WC(2).x
		WC(5).y = WC(2).y
		WC(5).z = WC(2).z
		WC(6).x = -WC(1).x
		WC(6).y = WC(1).y
		WC(6).z = WC(1).z
		WC(7).x = -WC(1).x
		WC(7).y = WC(1).y
		WC(7).z = WC(0).z

		Li_3L = Draw3Dobjects.PlaSurProj(8, WC, -TYPE3L.N)

	End Function

	Public Function Li36(ByVal strLiArtikel As String) As Solid3d

		Dim TYPE36 As TypeStructs.TYPE36
		Dim WC(15) As TypeDefs.Vector
		Dim actObj As Solid3d = Nothing
		Dim actObj1 As Solid3d = Nothing

		'----- DB auslesen
		TYPE36 = GlobalDbVar.DimDataDb.LiDB_GetType36(strLiArtikel)

		If insertPartManual = True Then
			LiEMass = TYPE36.e
			LiRohrDM = TYPE36.DA
		End If

		'Variable Geometrie
		Dim a5 As Double
		Dim e_varia As Double

		' a5 is half the diameter difference and e_varia is the drop from the record's e to
		' LiEMass; both are zero in manual mode. Example: DA = 100, LiRohrDM = 90, e = 200,
		' LiEMass = 180, h = 150, L12 = 50 gives a5 = 5, e_varia = 20, h = 135, g = 95.
		a5 = (TYPE36.DA - LiRohrDM) / 2
		e_varia = TYPE36.e - LiEMass
		TYPE36.h = TYPE36.h - e_varia + a5
		TYPE36.g = LiEMass + TYPE36.L12 - TYPE36.h
		TYPE36.a = TYPE36.a - 2 * a5
		TYPE36.H8 = TYPE36.H8 - e_varia
		TYPE36.HS = TYPE36.HS + a5

		'----- Anschlag Riegel-Ansätze
		Dim i As Integer

		For i = 0 To 1
			WC(0).x = -TYPE36.s / 2
			WC(0).y = -(TYPE36.B5 / 2) * posneg(i)
			WC(0).z = TYPE36.L12
			WC(1) = WC(0)
			WC(1).x = WC(0).x + TYPE36.s
			WC(2) = WC(1)
			WC(2).y = -(TYPE36.B7 / 2 + 2) * posneg(i)
			WC(3) = WC(2)
			WC(3).x = WC(0).x
			WC(4) = WC(0)
			' WC(4) is not a corner, since only four points are used; it sets the extrusion depth
			' −h + HS + H8.
			WC(4).z = WC(0).z - TYPE36.h + TYPE36.HS + TYPE36.H8

			' The first pass creates actObj and the second unites into it.
			If actObj Is Nothing Then
				actObj = Draw3Dobjects.PlaSurProj(4, WC, WC(4).z - WC(0).z)
			Else
				actObj1 = Draw3Dobjects.PlaSurProj(4, WC, WC(4).z - WC(0).z)
				actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
				actObj1.Dispose()
			End If
		Next i

		'----- Winkelzylinder
		WC(0).x = 0
		WC(0).y = -(TYPE36.B5 + TYPE36.B7) / 2
		WC(0).z = 0
		WC(1) = WC(0)
		WC(1).y = WC(0).y + TYPE36.B5 + TYPE36.B7

		actObj1 = Draw3Dobjects.PlaZyl(WC(0), WC(1), TYPE36.D1)
		actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
		actObj1.Dispose()

		'----- Zarge und Aussparungen
		WC(0).x = -TYPE36.s / 2
		WC(0).y = -TYPE36.B5 / 2
		WC(0).z = TYPE36.L12 - TYPE36.h + TYPE36.HS + TYPE36.H8
		WC(1).x = WC(0).x
		WC(1).y = -TYPE36.a / 2
		WC(1).z = WC(0).z - TYPE36.H8
		WC(2) = WC(1)
		WC(2).z = WC(2).z - TYPE36.HS

		'Rohrmittelpunkt
		WC(14).x = 0
		WC(14).y = 0
		WC(14).z = -LiEMass

		'Blechzuschnitt
		Dim alpha As Double
		Dim delta As Double
		Dim r1, rB As Double

		' The arc over the pipe spans 2·alpha and its ends sit at z = −LiEMass + g. Math.Acos
		' returns NaN if g exceeds LiRohrDM/2.
		alpha = Acos(TYPE36.g / (LiRohrDM / 2))
		delta = alpha / 4
		' Corners on radius r1 = R/cos(delta) at rB−delta … rB−7·delta make every edge tangent to
		' the pipe circle at rB, rB−2·delta, …, π/2 − alpha. For example, R = 100 and g = 50 give
		' alpha = 60°, delta = 15°, r1 ≈ 103.5, and an arc from 150° to 30°.
		r1 = (LiRohrDM / 2) / Cos(delta)
		rB = PI / 2 + alpha

		WC(3).x = WC(0).x
		WC(3).y = WC(14).y + LiRohrDM / 2 * Cos(rB)
		WC(3).z = WC(14).z + LiRohrDM / 2 * Sin(rB)
		WC(4).x = WC(0).x
		WC(4).y = WC(14).y + r1 * Cos(rB - delta)
		WC(4).z = WC(14).z + r1 * Sin(rB - delta)
		WC(5).x = WC(0).x
		WC(5).y = WC(14).y + r1 * Cos(rB - 3 * delta)
		WC(5).z = WC(14).z + r1 * Sin(rB - 3 * delta)
		WC(6).x = WC(0).x
		WC(6).y = WC(14).y + r1 * Cos(rB - 5 * delta)
		WC(6).z = WC(14).z + r1 * Sin(rB - 5 * delta)
		WC(7).x = WC(0).x
		WC(7).y = WC(14).y + r1 * Cos(rB - 7 * delta)
		WC(7).z = WC(14).z + r1 * Sin(rB - 7 * delta)
		WC(8).x = WC(0).x
		WC(8).y = WC(14).y + LiRohrDM / 2 * Cos(PI / 2 - alpha)
		WC(8).z = WC(14).z + LiRohrDM / 2 * Sin(PI / 2 - alpha)

		' WC(9)–WC(11) mirror WC(2)–WC(0) across y. WC(12) is not a corner; it only sets the depth
		' s.
		WC(9) = WC(2)
		WC(9).y = WC(2).y + TYPE36.a
		WC(10) = WC(1)
		WC(10).y = WC(1).y + TYPE36.a
		WC(11) = WC(0)
		WC(11).y = WC(0).y + TYPE36.B5

		WC(12) = WC(0)
		WC(12).x = WC(0).x + TYPE36.s

		actObj1 = Draw3Dobjects.PlaSurProj(12, WC, WC(12).x - WC(0).x)
		actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
		actObj1.Dispose()

		'Rohrdurchbruch
		For i = 0 To 1
			WC(0).x = 0
			' The cylinders stand just outside the pipe at y = ±(R + d/2) and run from the arc-end
			' height down to the pipe centre.
			WC(0).y = -(LiRohrDM + TYPE36.d) / 2 * posneg(i)
			WC(0).z = -LiEMass + TYPE36.g
			WC(1) = WC(0)
			WC(1).z = WC(0).z - TYPE36.g

			actObj1 = Draw3Dobjects.PlaZyl(WC(0), WC(1), TYPE36.d)
			actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
			actObj1.Dispose()
		Next i

		'Nute
		WC(0).x = -0.6 * TYPE36.s
		' The rectangle is 1.2·s wide in x and runs from y = −R to −R − d at pipe-centre height.
		WC(0).y = -LiRohrDM / 2
		WC(0).z = -LiEMass
		WC(1) = WC(0)
		WC(1).y = WC(1).y - TYPE36.d
		WC(2) = WC(1)
		WC(2).x = WC(2).x + 1.2 * TYPE36.s
		WC(3) = WC(2)
		WC(3).y = WC(0).y

		WC(4).x = 0
		WC(4).y = 0
		WC(4).z = -LiEMass

		' PlaEckbo receives the rectangle, the pipe centre, LiDreh90 and PI.
		actObj1 = Draw3Dobjects.PlaEckbo(WC, WC(4), LiDreh90, PI)
		actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
		actObj1.Dispose()

		'----- XDaten anlegen
		AddXdataToLISEGApart(actObj, strLiArtikel, LiEMass, -99999, -99999)

		Li36 = actObj

	End Function

End Module 'LiType36
