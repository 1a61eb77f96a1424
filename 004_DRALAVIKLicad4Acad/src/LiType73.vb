' Builds the type 73 solid by uniting pieces onto a square base of side a. Two slot blocks and two
' short PlaZyl pieces are each placed as a pair by a half turn about Z, then one PlaZyl piece
' spans the full width g. Every piece lies at or below z = 0, reaching down to z = -e, and each
' helper is disposed after its union.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports DRALAVIK.Licad4Acad.TypeStructs
Imports DRALAVIK.Licad4Acad.TransformObjFuncs
Module LiType73

    Public Function Li73(ByVal strLiArtikel As String) As Solid3d

        Dim TypeX As TYPE73
        Dim vecPoint(15) As Vector
        Dim objSol As Solid3d
        Dim objHelp As Entity

        '------------------------------------------------------------------------
        Dim i As Integer

        '***Create first profile ***
        TypeX = GlobalDbVar.DimDataDb.LiDB_GetType73(strLiArtikel)

        vecPoint(0).x = -TypeX.a / 2
        vecPoint(0).y = -TypeX.a / 2
        vecPoint(0).z = 0
        vecPoint(1) = vecPoint(0)
        vecPoint(1).x = vecPoint(1).x + TypeX.a
        vecPoint(2) = vecPoint(1)
        vecPoint(2).y = vecPoint(2).y + TypeX.a
        vecPoint(3) = vecPoint(2)
        vecPoint(3).x = vecPoint(0).x
        vecPoint(4) = vecPoint(0)
        ' Point 4 lies below point 0, so the length passed next is -c rather than c.
        vecPoint(4).z = vecPoint(0).z - TypeX.c
        'Grundkörper:
        objSol = PlaSurProj(4, vecPoint, vecPoint(4).z - vecPoint(0).z)

        ' This block is k wide in x and starts at y = -h/2, running F/2 + 2 towards the centre. It
        ' reaches from z = -c down by e - c. For example, h = 100 and F = 40 give y from -50 to
        ' -28.
        vecPoint(0).x = -TypeX.k / 2
        vecPoint(0).y = -TypeX.h / 2
        vecPoint(0).z = -TypeX.c
        vecPoint(1) = vecPoint(0)
        vecPoint(1).y = vecPoint(1).y + (TypeX.F / 2 + 2)
        vecPoint(2) = vecPoint(1)
        vecPoint(2).x = vecPoint(2).x + TypeX.k
        vecPoint(3) = vecPoint(2)
        vecPoint(3).y = vecPoint(0).y
        vecPoint(4) = vecPoint(0)
        vecPoint(4).z = vecPoint(0).z - (TypeX.e - TypeX.c)
        'Schlitze
        For i = 0 To 1
            objHelp = PlaSurProj(4, vecPoint, vecPoint(4).z - vecPoint(0).z)
            RotateObjectAboutZ(objHelp, i * PI)

            objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHelp)
            objHelp.Dispose()
        Next i

        'Bohrung
        vecPoint(0).x = 0
        vecPoint(0).y = -TypeX.h / 2
        vecPoint(0).z = -TypeX.e
        vecPoint(1) = vecPoint(0)
        vecPoint(1).y = -TypeX.F / 2
        For i = 0 To 1
            objHelp = PlaZyl(vecPoint(0), vecPoint(1), TypeX.k)
            RotateObjectAboutZ(objHelp, i * PI)
            objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHelp)
            objHelp.Dispose()
        Next i

        ' This axis runs from -g/2 to g/2 and is already symmetric about the origin, so one piece
        ' is enough.
        vecPoint(0).x = 0
        vecPoint(0).y = -TypeX.g / 2
        vecPoint(0).z = -TypeX.e
        vecPoint(1) = vecPoint(0)
        vecPoint(1).y = TypeX.g / 2
        objHelp = PlaZyl(vecPoint(0), vecPoint(1), TypeX.D1)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHelp)
        objHelp.Dispose()

        'XDATA hinzufügen:
        AddXdataToLISEGApart(objSol, strLiArtikel, -99999, -99999, -99999)

        Return objSol

    End Function

End Module
