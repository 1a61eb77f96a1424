''' <summary>
''' The class LiType45
''' </summary>
Friend Module LiType45
    Public Function Li45(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim dimData As TypeStructs.TYPE45
        Dim actCoord As TypeDefs.Vector
        Dim vecCoord(15) As TypeDefs.Vector
        Dim c_wi As Integer = -1
        Dim edges() As Autodesk.AutoCAD.DatabaseServices.Entity
        Dim alpha, beta As Double
        Dim y, y1 As Double

        Dim Teil As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim Teil1 As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim Davor As Double

        actCoord.x = 0
        actCoord.y = 0
        actCoord.z = 0
        ' The record is read for the current width LiBreiteEing, which also sets the y extent of
        ' the outline and the hole positions below.
        dimData = GlobalDbVar.DimDataDb.LiDB_GetType45(strLiArtikel, GlobalVars.LiBreiteEing)

        If insertPartManual Then
            LiDreh90 = 0
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If
        ' alpha and y give where the line x = F/2 meets the pipe circle, at y =
        ' ±(LiRohrDM/2)·cos(alpha). beta and y1 do the same for the line x = F/2 + s and the
        ' circle of radius LiRohrDM/2 + s. For example, LiRohrDM = 100, F = 60 and s = 10 give y =
        ' 40 and y1 ≈ 44.72.
        alpha = System.Math.Asin(dimData.F / LiRohrDM)
        y = LiRohrDM / 2 * System.Math.Cos(alpha)

        beta = System.Math.Asin((dimData.F + 2 * dimData.s) / (LiRohrDM + 2 * dimData.s))
        y1 = (LiRohrDM / 2 + dimData.s) * System.Math.Cos(beta)

        '  In die y-z-Ebene gehen und den vorher berechneten Kreisausschnitt erzeugen
        vecCoord(10).x = 0
        vecCoord(10).y = 0
        vecCoord(10).z = dimData.e
        vecCoord(11) = vecCoord(10)
        vecCoord(11).z = vecCoord(11).z - dimData.B

        ' Eight edges trace a strip of width s from x = F/2 to F/2 + s, reaching ±(LiBreiteEing/2
        ' + c) in y. It bulges around the pipe through arcs about vecCoord(10) at height e. The
        ' arc end angles ±(π/2 - alpha) and ±(π/2 - beta) land exactly on ±y and ±y1, so the
        ' outline closes.
        vecCoord(0).x = 1 / 2 * dimData.F
        vecCoord(0).y = -1 / 2 * LiBreiteEing - dimData.c
        vecCoord(0).z = vecCoord(10).z
        vecCoord(1) = vecCoord(0)
        vecCoord(1).y = -y

        ' c_wi counts the edges so far, and each ReDim Preserve grows edges by one while keeping
        ' the earlier entries.
        c_wi = c_wi + 1
        ReDim Preserve edges(c_wi)
        edges(c_wi) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "Z")
        c_wi = c_wi + 1
        ReDim Preserve edges(c_wi)
        edges(c_wi) = Draw2dFuncs.CreateArc(vecCoord(10), LiRohrDM / 2, -System.Math.PI / 2 + alpha, System.Math.PI / 2 - alpha, "Z")
        vecCoord(0).y = y
        vecCoord(1).y = 1 / 2 * LiBreiteEing + dimData.c
        c_wi = c_wi + 1
        ReDim Preserve edges(c_wi)
        edges(c_wi) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "Z")
        vecCoord(0) = vecCoord(1)
        vecCoord(1).x = vecCoord(1).x + dimData.s
        c_wi = c_wi + 1
        ReDim Preserve edges(c_wi)
        edges(c_wi) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "Z")
        vecCoord(0) = vecCoord(1)
        vecCoord(1).y = y1
        c_wi = c_wi + 1
        ReDim Preserve edges(c_wi)
        edges(c_wi) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "Z")
        c_wi = c_wi + 1
        ReDim Preserve edges(c_wi)
        edges(c_wi) = Draw2dFuncs.CreateArc(vecCoord(10), LiRohrDM / 2 + dimData.s, -System.Math.PI / 2 + beta, System.Math.PI / 2 - beta, "Z")
        vecCoord(0).y = -y1
        vecCoord(1).y = -1 / 2 * LiBreiteEing - dimData.c
        c_wi = c_wi + 1
        ReDim Preserve edges(c_wi)
        edges(c_wi) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "Z")
        vecCoord(0) = vecCoord(1)
        vecCoord(1).x = vecCoord(1).x - dimData.s
        c_wi = c_wi + 1
        ReDim Preserve edges(c_wi)
        edges(c_wi) = Draw2dFuncs.CreateLine(vecCoord(0), vecCoord(1), "Z")

        Davor = dimData.B
        ' The outline is extruded by -B. A clone rotated π about Z gives the matching strip on the
        ' x = -F/2 side, and it is united into Teil.
        Teil = Draw3Dobjects.PlaSurProjFromFaceDef(edges, -Davor, "XY")
        Teil1 = Teil.Clone

        TransformObjFuncs.RotateObjectAboutZ(Teil1, System.Math.PI)
        Teil.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil1)
        Teil1.Dispose()
        ' Das Rohr bohren
        vecCoord(0).x = actCoord.x - dimData.y / 2
        vecCoord(0).y = actCoord.y - LiBreiteEing / 2
        vecCoord(0).z = actCoord.z
        vecCoord(1) = vecCoord(0)
        vecCoord(1).x = vecCoord(0).x + dimData.y
        Teil1 = Draw3Dobjects.PlaZyl(vecCoord(0), vecCoord(1), dimData.D1)
        Teil.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil1)
        Teil1.Dispose()
        vecCoord(0).x = actCoord.x - dimData.y / 2
        vecCoord(0).y = actCoord.y + LiBreiteEing / 2
        vecCoord(0).z = actCoord.z
        vecCoord(1) = vecCoord(0)
        vecCoord(1).x = vecCoord(0).x + dimData.y
        Teil1 = Draw3Dobjects.PlaZyl(vecCoord(0), vecCoord(1), dimData.D1)
        Teil.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil1)
        Teil1.Dispose()
        ' In der x-Seite bohren
        vecCoord(0).x = actCoord.x - dimData.x / 2
        vecCoord(0).y = actCoord.y - dimData.a
        vecCoord(0).z = actCoord.z
        vecCoord(1) = vecCoord(0)
        vecCoord(1).x = vecCoord(0).x + dimData.x
        Teil1 = Draw3Dobjects.PlaZyl(vecCoord(0), vecCoord(1), dimData.D1)
        Teil.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil1)
        Teil1.Dispose()

        vecCoord(0).x = actCoord.x - dimData.x / 2
        vecCoord(0).y = actCoord.y + dimData.a
        vecCoord(0).z = actCoord.z
        vecCoord(1) = vecCoord(0)
        vecCoord(1).x = vecCoord(0).x + dimData.x
        Teil1 = Draw3Dobjects.PlaZyl(vecCoord(0), vecCoord(1), dimData.D1)
        Teil.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, Teil1)
        Teil1.Dispose()
        '
        xDataFuncs.AddXdataToLISEGApart(Teil, strLiArtikel, -99999, LiBreiteEing, -99999)
        Return Teil

    End Function
End Module
