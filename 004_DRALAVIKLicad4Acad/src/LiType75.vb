' Builds the type 75 solid. A rectangular section a wide reaches from z = 0 down to z = -LiEMass -
' (c - a/2) and is extruded s along y. A PlaZyl piece of size a along y at its lower edge is
' united in.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports DRALAVIK.Licad4Acad.TransformObjFuncs
Imports DRALAVIK.Licad4Acad.TypeStructs
Imports DRALAVIK.Licad4Acad.xDataFuncs
Imports DRALAVIK.Licad4Acad.GlobalVars
Module LiType75

    Public Function Li75(ByVal strLiArtikel As String) As Solid3d
        Dim TypeX As TYPE75
        Dim dHOffset As Double
        Dim vecPoint(15) As Vector
        Dim objHelp As Solid3d = Nothing
        Dim objSol As Solid3d

        '------------------------------------------------------------------------
        '***Create profile ***
        TypeX = GlobalDbVar.DimDataDb.LiDB_GetType75(strLiArtikel)
        ' In manual insertion the shared LiEMass is overwritten with e, and any other code reading
        ' LiEMass sees that value.
        If insertPartManual Then LiEMass = TypeX.e


        ' For example, a = 20, c = 50 and LiEMass = 100 give dHOffset = 40, so the lower edge and
        ' the PlaZyl axis sit at z = -140.
        dHOffset = TypeX.c - TypeX.a / 2
        vecPoint(0).x = -TypeX.a / 2
        vecPoint(0).y = -TypeX.s / 2
        vecPoint(0).z = 0
        vecPoint(1).x = vecPoint(0).x
        vecPoint(1).y = vecPoint(0).y
        vecPoint(1).z = -LiEMass - dHOffset
        vecPoint(2) = vecPoint(1)
        vecPoint(2).x = vecPoint(2).x + TypeX.a
        vecPoint(3) = vecPoint(0)
        vecPoint(3).x = vecPoint(3).x + TypeX.a
        ' The outline lies in the plane y = -s/2. Point 4 only carries the y offset s used as the
        ' length.
        vecPoint(4) = vecPoint(0)
        vecPoint(4).y = vecPoint(0).y + TypeX.s
        'Grundkörper:
        objSol = PlaSurProj(4, vecPoint, vecPoint(4).y - vecPoint(0).y)


        vecPoint(0).x = 0
        vecPoint(0).y = -TypeX.s / 2
        vecPoint(0).z = -LiEMass - dHOffset
        vecPoint(1) = vecPoint(0)
        vecPoint(1).y = vecPoint(1).y + TypeX.s
        'Bohrung
        objHelp = PlaZyl(vecPoint(0), vecPoint(1), TypeX.a)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHelp)
        objHelp.Dispose()

        'XDATA hinzufügen:
        AddXdataToLISEGApart(objSol, strLiArtikel, -99999, -99999, -99999)

        Return objSol

    End Function

End Module
