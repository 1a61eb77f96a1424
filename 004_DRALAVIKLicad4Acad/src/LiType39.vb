' Builds the type 39 solid as a chain along −z between two cylinders that span B along y with size
' a, one at z = 0 and one at z = −LiEMass. The chain is a B-sized cylinder, a d-sized cylinder of
' length m, and another B-sized cylinder. LiEMass is used as the caller left it, with no
' manual-mode default here. XData with LiEMass is attached.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices

Module LiType39
	Public Function Li39(ByVal strLiArtikel As String) As Solid3d

		Dim TYPE39 As TypeStructs.TYPE39
		Dim WC(15) As TypeDefs.Vector
		Dim actObj As Solid3d = Nothing
		Dim actObj1 As Solid3d
		Dim l_mitte As Double

		'----- DB auslesen
		TYPE39 = GlobalDbVar.DimDataDb.LiDB_GetType39(strLiArtikel)

		' l_mitte splits what remains after a and m equally between the two outer links. For
		' example, LiEMass = 300, a = 60, m = 40 gives 100, so the chain ends at z = −270 =
		' −LiEMass + a/2.
		l_mitte = (LiEMass - TYPE39.a - TYPE39.m) / 2

		'----- Rohr
		WC(0).x = 0
		WC(0).y = -TYPE39.B / 2
		WC(0).z = 0
		WC(1) = WC(0)
		WC(1).y = WC(0).y + TYPE39.B

		actObj = Draw3Dobjects.PlaZyl(WC(0), WC(1), TYPE39.a)

		'----- Gelenk
		WC(0).x = 0
		WC(0).y = 0
		WC(0).z = -TYPE39.a / 2
		WC(1) = WC(0)
		WC(1).z = WC(1).z - l_mitte

		' Each link starts where the previous one ends, so the z values add up from −a/2 downward.
		actObj1 = Draw3Dobjects.PlaZyl(WC(0), WC(1), TYPE39.B)
		actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
		actObj1.Dispose()

		WC(0).x = 0
		WC(0).y = 0
		WC(0).z = -TYPE39.a / 2 - l_mitte
		WC(1) = WC(0)
		WC(1).z = WC(0).z - TYPE39.m

		actObj1 = Draw3Dobjects.PlaZyl(WC(0), WC(1), TYPE39.d)
		actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
		actObj1.Dispose()

		WC(0).x = 0
		WC(0).y = 0
		WC(0).z = -TYPE39.a / 2 - l_mitte - TYPE39.m
		WC(1) = WC(0)
		WC(1).z = WC(1).z - l_mitte

		actObj1 = Draw3Dobjects.PlaZyl(WC(0), WC(1), TYPE39.B)
		actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
		actObj1.Dispose()

		WC(0).x = 0
		' The lower cylinder's axis sits at −LiEMass, a/2 below the end of the chain.
		WC(0).y = -TYPE39.B / 2
		WC(0).z = -LiEMass
		WC(1) = WC(0)
		WC(1).y = WC(1).y + TYPE39.B

		actObj1 = Draw3Dobjects.PlaZyl(WC(0), WC(1), TYPE39.a)
		actObj.BooleanOperation(BooleanOperationType.BoolUnite, actObj1)
		actObj1.Dispose()

		'----- XDaten anlegen
		AddXdataToLISEGApart(actObj, strLiArtikel, LiEMass, -99999, -99999)
		Li39 = actObj
	End Function

End Module 'LiType39
