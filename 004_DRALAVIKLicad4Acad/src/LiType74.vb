' Builds the type 74 solid: an a by a square centred on the origin, passed to PlaSurProj with
' length e, then given xdata.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports DRALAVIK.Licad4Acad.TypeStructs
Imports DRALAVIK.Licad4Acad.TransformObjFuncs
Module LiType74

    Public Function Li74(ByVal strLiArtikel As String) As Solid3d
        Dim TypeX As TYPE74
        Dim vecPoint(15) As Vector
        Dim objSol As Solid3d

        TypeX = GlobalDbVar.DimDataDb.LiDB_GetType74(strLiArtikel)

        vecPoint(0).x = -TypeX.a / 2
        vecPoint(0).y = -TypeX.a / 2
        vecPoint(0).z = 0
        vecPoint(1) = vecPoint(0)
        vecPoint(1).x = vecPoint(0).x + TypeX.a
        vecPoint(2) = vecPoint(1)
        vecPoint(2).y = vecPoint(2).y + TypeX.a
        vecPoint(3) = vecPoint(2)
        vecPoint(3).x = vecPoint(0).x
        vecPoint(4) = vecPoint(0)
        ' Point 4 repeats point 0 with z raised by e, so the difference passed as the length is e.
        vecPoint(4).z = vecPoint(0).z + TypeX.e

        objSol = PlaSurProj(4, vecPoint, vecPoint(4).z - vecPoint(0).z)


        'XDATA hinzufügen:
        AddXdataToLISEGApart(objSol, strLiArtikel, -99999, -99999, -99999)

        Return objSol

    End Function

End Module
