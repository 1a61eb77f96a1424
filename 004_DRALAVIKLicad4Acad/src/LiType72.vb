' Builds the type 72 solid: a B by B square centred on the origin, passed to PlaSurProj with
' length a, with xdata attached before it is returned.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports DRALAVIK.Licad4Acad.TypeStructs
Imports DRALAVIK.Licad4Acad.TransformObjFuncs
Module LiType72

    Public Function Li72(ByVal strLiArtikel As String) As Solid3d

        Dim TypeX As TYPE72
        Dim vecPoint(15) As Vector
        Dim objSol As Solid3d

        '------------------------------------------------------------------------
        '***Create profile ***
        '------------------------------------------------------------------------
        TypeX = GlobalDbVar.DimDataDb.LiDB_GetType72(strLiArtikel)

        ' The corners run counterclockwise from (-B/2, -B/2). Point 4 only carries the length a in
        ' z, and that difference becomes PlaSurProj's third argument.
        vecPoint(0).x = -TypeX.B / 2
        vecPoint(0).y = -TypeX.B / 2
        vecPoint(0).z = 0
        vecPoint(1) = vecPoint(0)
        vecPoint(1).x = vecPoint(0).x + TypeX.B
        vecPoint(2) = vecPoint(1)
        vecPoint(2).y = vecPoint(2).y + TypeX.B
        vecPoint(3) = vecPoint(2)
        vecPoint(3).x = vecPoint(0).x
        vecPoint(4) = vecPoint(0)
        vecPoint(4).z = vecPoint(0).z + TypeX.a



        objSol = PlaSurProj(4, vecPoint, vecPoint(4).z - vecPoint(0).z)

        'XDATA hinzufügen:
        AddXdataToLISEGApart(objSol, strLiArtikel, -99999, -99999, -99999)

        Return objSol

    End Function

End Module
