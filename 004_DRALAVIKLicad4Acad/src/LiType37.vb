' Builds the type 37 solid from its record after adapting a and c to LiRohrDM. The last article
' character chooses one centred cheek (type 1) or two offset cheeks over a two-part base plate
' (type 2). Each cheek is a fourteen-point outline whose lower edge circumscribes the pipe, plus
' two boxes beside the pipe and a PlaEckbo solid, all united. XData with LiEMass is attached at
' the end.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType37
	Public Function Li37(ByVal strLiArtikel As String) As Solid3d

		Dim TYPE37 As TypeStructs.TYPE37
		Dim WC(15) As TypeDefs.Vector
		Dim actObj As Solid3d = Nothing
		Dim actObj1 As Solid3d = Nothing
		Dim PRODUKTTYP As Integer

		'----- DB auslesen
		TYPE37 = GlobalDbVar.DimDataDb.LiDB_GetType37(strLiArtikel)

		' In manual mode LiEMass comes from e − EB, LiDreh90 is reset and LiRohrDM is taken from
		' the record.
		If insertPartManual = True Then
			LiEMass = TYPE37.e - TYPE37.EB
			LiDreh90 = 0
			LiRohrDM = TYPE37.DA
		End If

		'Variable Geometrie
		Dim dTemp As Double
		Dim a5 As Double
		Dim e5 As Double

		' dTemp uses c before it is adjusted, and a and c shrink by the full diameter difference.
		' For example, c = 130, DA = 100, LiRohrDM = 90 gives dTemp = 30, a5 = 10 and c = 120.
		dTemp = TYPE37.c - TYPE37.DA
		a5 = TYPE37.DA - LiRohrDM
		e5 = LiEMass
		TYPE37.a = TYPE37.a - a5
		TYPE37.c = TYPE37.c - a5

		' This is a string comparison of the last character: "0" through "6" give 1, and any
		' character sorting after "6" gives 2.
		If Right(strLiArtikel, 1) <= "6" Then
			PRODUKTTYP = 1
		Else
			PRODUKTTYP = 2
		End If

		'----- Platten
		If PRODUKTTYP = 2 Then
			'Platten vorne und hinten
			WC(0).x = (-TYPE37.b1 / 2) - (TYPE37.v / 2)
			' The first plate is b1 + v wide and m deep, from z = 0 down by dTemp. The second,
			' dTemp deep, continues from there down to z = −w.
			WC(0).y = -TYPE37.m / 2
			WC(0).z = 0
			WC(1) = WC(0)
			WC(1).x = WC(1).x + TYPE37.b1 + TYPE37.v
			WC(2) = WC(1)
			WC(2).y = WC(2).y + TYPE37.m
			WC(3) = WC(2)
			WC(3).x = WC(0).x
			WC(4) = WC(0)
			WC(4).z = WC(4).z - dTemp

			actObj = Draw3Dobjects.PlaSurProj(4, WC, WC(4).z - WC(0).z)

			WC(0).x = (-TYPE37.b1 / 2) - (TYPE37.v / 2)
			WC(0).y = -dTemp / 2
			WC(0).z = -dTemp
			WC(1) = WC(0)
			WC(1).x = WC(1).x + TYPE37.b1 + TYPE37.v
			WC(2) = WC(1)
			WC(2).y = WC(2).y + dTemp
			WC(3) = WC(2)
			WC(3).x = WC(0).x
			WC(4) = WC(0)
			WC(4).z = WC(4).z - TYPE37.w + dTemp

			actObj1 = Draw3Dobjects.PlaSurProj(4, WC, WC(4).z - WC(0).z)

			actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
			actObj1.Dispose()
		End If

		Dim i, j As Integer
		' The loop runs once for type 1 and twice for type 2. The factor (PRODUKTTYP − 1) cancels
		' the posneg offset for type 1, so its cheek spans x from −b1/2 to b1/2.
		For j = 0 To (PRODUKTTYP - 1)
			WC(0).x = (-TYPE37.b1 / 2) + (posneg(j) * (PRODUKTTYP - 1)) * (TYPE37.v + TYPE37.b1) / 2
			WC(0).y = -TYPE37.m / 2
			WC(0).z = 0
			WC(1).x = WC(0).x
			WC(1).y = -TYPE37.a / 2
			WC(1).z = -TYPE37.h
			WC(2) = WC(1)
			WC(2).z = -TYPE37.B + TYPE37.k
			WC(3) = WC(2)
			WC(3).y = WC(3).y + TYPE37.P

			'Blechzuschnitt mit NUT
			WC(14).x = 0
			' WC(14) holds the pipe centre only while the arc points are computed, and is
			' overwritten afterwards to set the depth b1, so this order must stay.
			WC(14).y = 0
			WC(14).z = -LiEMass

			Dim alpha, delta As Double
			Dim r1, rB As Double

			' The arc ends land at z = −B, because −LiEMass + R·cos(alpha) = −B. Acos needs
			' |LiEMass − B| ≤ LiRohrDM/2. The tangent corner construction is the same as in Li36.
			alpha = Acos((LiEMass - TYPE37.B) / (LiRohrDM / 2))
			delta = alpha / 4
			r1 = (LiRohrDM / 2) / Cos(delta)
			rB = PI / 2 + alpha

			WC(4).x = WC(0).x
			WC(4).y = WC(14).y + LiRohrDM / 2 * Cos(rB)
			WC(4).z = WC(14).z + LiRohrDM / 2 * Sin(rB)
			WC(5).x = WC(0).x
			WC(5).y = WC(14).y + r1 * Cos(rB - delta)
			WC(5).z = WC(14).z + r1 * Sin(rB - delta)
			WC(6).x = WC(0).x
			WC(6).y = WC(14).y + r1 * Cos(rB - 3 * delta)
			WC(6).z = WC(14).z + r1 * Sin(rB - 3 * delta)
			WC(7).x = WC(0).x
			WC(7).y = WC(14).y + r1 * Cos(rB - 5 * delta)
			WC(7).z = WC(14).z + r1 * Sin(rB - 5 * delta)
			WC(8).x = WC(0).x
			WC(8).y = WC(14).y + r1 * Cos(rB - 7 * delta)
			WC(8).z = WC(14).z + r1 * Sin(rB - 7 * delta)
			WC(9).x = WC(0).x
			WC(9).y = WC(14).y + LiRohrDM / 2 * Cos(PI / 2 - alpha)
			WC(9).z = WC(14).z + LiRohrDM / 2 * Sin(PI / 2 - alpha)

			' WC(10)–WC(13) mirror WC(3)–WC(0) across y, e.g. WC(3).y = −a/2 + P pairs with a/2 −
			' P.
			WC(10) = WC(3)
			WC(10).y = WC(3).y + TYPE37.a - 2 * TYPE37.P
			WC(11) = WC(2)
			WC(11).y = WC(2).y + TYPE37.a
			WC(12) = WC(1)
			WC(12).y = WC(1).y + TYPE37.a
			WC(13) = WC(0)
			WC(13).y = WC(0).y + TYPE37.m
			WC(14) = WC(0)
			WC(14).x = WC(14).x + TYPE37.b1

			If actObj Is Nothing Then
				actObj = Draw3Dobjects.PlaSurProj(14, WC, WC(14).x - WC(0).x)
			Else
				actObj1 = Draw3Dobjects.PlaSurProj(14, WC, WC(14).x - WC(0).x)
				actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
				actObj1.Dispose()
			End If

			'Rohrdurchbruch
			For i = 0 To 1
				' Each box is B4 wide and starts at y = ∓R, extending dTemp away from the pipe; it
				' runs from z = −B + k down to the pipe centre.
				WC(0).x = -TYPE37.B4 / 2 + posneg(j) * (PRODUKTTYP - 1) * (TYPE37.v / 2 + TYPE37.b1 / 2)
				WC(0).y = -LiRohrDM / 2 * posneg(i)
				WC(0).z = -TYPE37.B + TYPE37.k
				WC(1) = WC(0)
				WC(1).y = WC(0).y - dTemp * posneg(i)
				WC(2) = WC(1)
				WC(2).x = WC(2).x + TYPE37.B4
				WC(3) = WC(2)
				WC(3).y = WC(0).y
				WC(4) = WC(0)
				WC(4).z = -LiEMass

				actObj1 = Draw3Dobjects.PlaSurProj(4, WC, WC(4).z - WC(0).z)
				actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
				actObj1.Dispose()
			Next i

			'Nute
			WC(0).x = -TYPE37.B4 / 2 + posneg(j) * (PRODUKTTYP - 1) * (TYPE37.v / 2 + TYPE37.b1 / 2)
			' This groove rectangle, B4 wide, lies at pipe-centre height and goes to PlaEckbo with
			' the pipe centre, LiDreh90 and PI.
			WC(0).y = -LiRohrDM / 2 * posneg(i)
			WC(0).z = -LiEMass
			WC(1) = WC(0)
			WC(1).y = WC(0).y - dTemp
			WC(2) = WC(1)
			WC(2).x = WC(2).x + TYPE37.B4
			WC(3) = WC(2)
			WC(3).y = WC(0).y

			WC(4).x = 0
			WC(4).y = 0
			WC(4).z = -LiEMass

			actObj1 = Draw3Dobjects.PlaEckbo(WC, WC(4), LiDreh90, PI)
			actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
			actObj1.Dispose()

		Next j

		'----- XDaten anlegen
		AddXdataToLISEGApart(actObj, strLiArtikel, LiEMass, -99999, -99999)

		Li37 = actObj

	End Function

End Module 'LiType37
