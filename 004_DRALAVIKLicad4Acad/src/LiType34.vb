' Builds one 3D solid for a type 34 part from its database record and the shared width and
' manual-mode globals. A plate with a cylinder on each side, a six-point side wall with a hole
' subtracted, and an optional cylinder are united into one half. That half is cloned, turned 180°
' about Z and united with the clone, so the part is symmetric. Two copies of the Li35 solid are
' then united at ±LiBreiteEing/2, and XData is attached. Li35 is called with LiEMass forced to
' zero and restored afterwards, so it uses its own database height while the caller's value is
' kept.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType34
	Public Function Li34(ByVal strLiArtikel As String) As Solid3d

		Dim TYPE34 As TypeStructs.TYPE34
		Dim WC(15) As TypeDefs.Vector
		Dim actObj As Solid3d = Nothing
		Dim actObj1 As Solid3d = Nothing
		Dim actObj2 As Solid3d = Nothing
		Dim strLiArtikelTemp As String
		Dim dAnzSeg As Double

		'----- Get data from DB
		strLiArtikelTemp = strLiArtikel.Substring(0, 6)
		' Only the first six characters pick the database row and the clamp lookup. Substring
		' throws if the article string is shorter than six, and the full string still goes into
		' the XData.
		TYPE34 = GlobalDbVar.DimDataDb.LiDB_GetType34(strLiArtikelTemp)

		' In manual mode LiBreiteOrig and LiRohrDM are overwritten from the database. Otherwise
		' LiBreiteOrig is only raised to at least L_max, never lowered.
		If insertPartManual = True Then
			'Pre-assign LiMaxBreite in the manual mode with the value received by the DB
			LiBreiteOrig = TYPE34.L_max
			LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikelTemp)
		Else
			If LiBreiteOrig < TYPE34.L_max Then
				'LiBreiteEing < [Bestellversion], LiBreiteMax > [instock version], LiBreiteOrig (LiBreiteMax)=[Bestellversion]
				LiBreiteOrig = TYPE34.L_max
			End If
		End If
		' A shrinks by however far the entered width falls below LiBreiteOrig, e.g. A = 600,
		' LiBreiteOrig = 500, LiBreiteEing = 400 gives A = 500.
		TYPE34.A = TYPE34.A - (LiBreiteOrig - LiBreiteEing)
		' C splits the width left after F and DA into 3 or 4 segments: LiBreiteEing = 400, F = 40,
		' DA = 100 gives 400 > 200, so 4 segments and C = (400 − 40 − 100) / 4 + 100 = 165.
		If LiBreiteEing <= 2 * TYPE34.DA Then
			dAnzSeg = 3
		Else
			dAnzSeg = 4
		End If
		TYPE34.C = ((LiBreiteEing - TYPE34.F - TYPE34.DA) / dAnzSeg) + TYPE34.DA

		'----- Platte
		WC(0).x = TYPE34.N / 2
		' The plate spans ±N/2 in x and F in y, with its edge at (A − LiBreiteEing)/2. The later
		' shift by LiBreiteEing/2 puts that edge at A/2.
		WC(0).y = (TYPE34.A - LiBreiteEing) / 2
		WC(0).z = -TYPE34.E + (TYPE34.B / 2) - (TYPE34.D / 2) - (TYPE34.t1 / 2)
		WC(1) = WC(0)
		WC(1).y = WC(0).y - TYPE34.F
		WC(2) = WC(1)
		WC(2).x = -WC(1).x
		WC(3) = WC(2)
		WC(3).y = WC(0).y


		'Platte
		actObj1 = Draw3Dobjects.PlaSurProj(4, WC, TYPE34.t1)

		'Bohrung
		WC(0).x = TYPE34.H / 2
		WC(0).y = 0
		WC(0).z = -TYPE34.E + (TYPE34.B / 2) - (TYPE34.D / 2)
		WC(1) = WC(0)
		WC(1).x = (TYPE34.N / 2) + TYPE34.s

		actObj2 = Draw3Dobjects.PlaZyl(WC(0), WC(1), TYPE34.d2)
		' The clone is united as it is, and the original is united after a 180° turn about Z, so
		' both sides of the plate get a matching cylinder.
		Dim actObjClone As Solid3d = CType(actObj2.Clone, Solid3d)
		actObj1.BooleanOperation(BooleanOperationType.BoolUnite, actObjClone)
		actObjClone.Dispose()
		TransformObjFuncs.RotateObjectAboutZ(actObj2, Math.PI)
		actObj1.BooleanOperation(BooleanOperationType.BoolUnite, actObj2)
		actObj2.Dispose()

		' This places the plate on the +y side; the 180° turn of the whole half later produces the
		' copy at −LiBreiteEing/2.
		TransformObjFuncs.MoveObject(actObj1, 0, LiBreiteEing / 2, 0)
		actObj = actObj1

		'----- Käfig
		WC(0).x = -(TYPE34.N / 2) - TYPE34.s
		' The wall outline lies in the plane x = −(N/2) − s, where the turned side cylinder ends,
		' and it is given depth s.
		WC(0).y = TYPE34.A / 2
		WC(0).z = -TYPE34.E + TYPE34.B / 2
		WC(1) = WC(0)
		WC(1).y = -WC(1).y
		WC(2) = WC(1)
		WC(2).z = WC(1).z - TYPE34.D
		WC(3) = WC(2)
		' The outline keeps full width A over height D, then narrows to width dN at depth B below
		' its top edge.
		WC(3).y = -TYPE34.dN / 2
		WC(3).z = WC(1).z - TYPE34.B
		WC(4) = WC(3)
		WC(4).y = -WC(3).y
		WC(5) = WC(0)
		WC(5).z = WC(2).z

		actObj2 = Draw3Dobjects.PlaSurProj(6, WC, TYPE34.s)

		'Bohrung Totpunkt
		WC(0).x = -(TYPE34.N / 2) - TYPE34.s
		WC(0).y = 0
		WC(0).z = -TYPE34.E
		WC(1) = WC(0)
		WC(1).x = -(TYPE34.N / 2)
		' The hole runs along x through the wall's thickness at z = −E and is subtracted before
		' the wall joins the part.
		actObj1 = Draw3Dobjects.PlaZyl(WC(0), WC(1), TYPE34.dN)
		actObj2.BooleanOperation(BooleanOperationType.BoolSubtract, actObj1)
		actObj1.Dispose()
		actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj2)
		actObj2.Dispose()

		'----- Abstandsrohr
		If TYPE34.d4 > 0 Then
			Dim svar1 As Double
			Dim svar2 As Double

			' svar2 moves linearly from D (when C = A) to B (when C = dN), following the narrowing
			' wall, and the cylinder is centred halfway down that height. For example, A = 500, dN
			' = 100, C = 165, B = 80, D = 40 gives svar1 = 0.8375 and svar2 = 73.5.
			svar1 = 1 - ((TYPE34.C - TYPE34.dN) / (TYPE34.A - TYPE34.dN))
			svar2 = (TYPE34.D + (TYPE34.B - TYPE34.D) * svar1)
			WC(0).x = -TYPE34.H / 2
			WC(0).y = -TYPE34.C / 2
			WC(0).z = -TYPE34.E + TYPE34.B / 2 - svar2 / 2
			WC(1) = WC(0)
			WC(1).x = WC(1).x + TYPE34.H

			actObj1 = Draw3Dobjects.PlaZyl(WC(0), WC(1), TYPE34.d4)
			actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
			actObj1.Dispose()
		End If

		' Cloning before the rotation keeps an unturned half to unite with the turned one; Option
		' Strict Off lets Clone's result be assigned without a cast.
		actObj1 = actObj.Clone
		TransformObjFuncs.RotateObjectAboutZ(actObj, Math.PI)
		actObj1.BooleanOperation(BooleanOperationType.BoolUnite, actObj)
		actObj.Dispose()

		'----- Klemmleiste
		Try
			Dim dEMassOld As Double
			Dim actObjBracket As Solid3d

			'If bracket
			dEMassOld = LiEMass
			' With LiEMass at zero, Li35 falls back to its database height. The Finally restores
			' the caller's value even if Li35 throws.
			LiEMass = 0
			Try
				actObjBracket = LiType35.Li35(TYPE34.Bracket)
			Finally
				LiEMass = dEMassOld
			End Try

			' The bracket is flipped about X, and a clone is united at −LiBreiteEing/2. The
			' original is then moved by the full width to +LiBreiteEing/2 and united.
			TransformObjFuncs.RotateObjectAboutX(actObjBracket, Math.PI)
			TransformObjFuncs.MoveObject(actObjBracket, 0, -LiBreiteEing / 2, 0)
			Dim actObjBracketClone As Solid3d = CType(actObjBracket.Clone, Solid3d)
			actObj1.BooleanOperation(BooleanOperationType.BoolUnite, actObjBracketClone)
			actObjBracketClone.Dispose()
			TransformObjFuncs.MoveObject(actObjBracket, 0, LiBreiteEing, 0)
			actObj1.BooleanOperation(BooleanOperationType.BoolUnite, actObjBracket)
			actObjBracket.Dispose()
		Catch ex As System.Exception
			GlobalFunctions.ShowExceptionMessage("Error during WeldOnBracket: ", ex)
		End Try

		'----- XDaten anlegen
		AddXdataToLISEGApart(actObj1, strLiArtikel, -99999, LiBreiteEing, -99999)

		' The XData holds the full article string and LiBreiteEing; the other two slots get
		' −99999.
		Li34 = actObj1

	End Function

End Module 'LiType34
