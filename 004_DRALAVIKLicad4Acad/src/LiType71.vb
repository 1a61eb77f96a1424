' Builds the type 71 solid as a union of shifted pieces, each pair mirrored across the X axis by a
' half turn about Z. Li71 reads the table row, stores e in the module field EdimTyp71 and n in the
' shared HaengerN, then unites the pieces. Li71m calls Li71 first and only then copies EdimTyp71
' into mZoffset, so that order must be kept.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports DRALAVIK.Licad4Acad.GlobalVars
Imports DRALAVIK.Licad4Acad.TransformObjFuncs
Imports DRALAVIK.Licad4Acad.TypeStructs

Module LiType71
    Dim EdimTyp71 As Double

    Public Function Li71m(ByVal strLiArtikel As String) As Solid3d
        Dim objSol As Solid3d
        objSol = Li71(strLiArtikel)
        mZoffset = EdimTyp71
        Li71m = objSol
    End Function


    Public Function Li71(ByVal strLiArtikel As String) As Solid3d
        Dim TypeX As TYPE71
        Dim movePoint As Vector
        Dim i, j As Integer
        Dim vecPointH(4), vecPoint71(8) As Vector
        Dim objSol As Solid3d = Nothing
        Dim objHlp As Solid3d = Nothing

        '-----------------------------------------------
        'Daten aus DB:
        TypeX = GlobalDbVar.DimDataDb.LiDB_GetType71(strLiArtikel)
        EdimTyp71 = TypeX.e

        HaengerN = TypeX.n

        '========================================================================
        ' Kapitel 1: Main body
        '========================================================================
        '
        '------------------------------------------------------------------------
        '-- Create a series of points to define the main body of the clamp.
        '------------------------------------------------------------------------
        '
        Dim nCnt As Integer = CInt(TypeX.ANZ)

        ' This rectangle is b1 wide in x, centred on 0, and F deep in y. Point 4 only carries the
        ' length t as its z offset.
        vecPointH(0).x = -TypeX.b1 / 2
        vecPointH(0).y = 0
        vecPointH(0).z = 0
        vecPointH(1) = vecPointH(0)
        vecPointH(1).x = vecPointH(1).x + TypeX.b1
        vecPointH(2) = vecPointH(1)
        vecPointH(2).y = TypeX.F
        vecPointH(3) = vecPointH(2)
        vecPointH(3).x = vecPointH(0).x
        vecPointH(4) = vecPointH(0)
        vecPointH(4).z = TypeX.t

        ' This U-shaped outline is U wide with walls t thick. Its legs end at y = -(a1 - a)/2 +
        ' 10, so a1 = 200 and a = 150 give -15, and point 8 carries the length L1.
        vecPoint71(0).x = -TypeX.U / 2
        vecPoint71(0).y = 0
        vecPoint71(0).z = 0
        vecPoint71(1) = vecPoint71(0)
        vecPoint71(1).x = vecPoint71(1).x + TypeX.U
        vecPoint71(2) = vecPoint71(1)
        vecPoint71(2).y = -(TypeX.a1 - TypeX.a) / 2 + 10
        vecPoint71(3) = vecPoint71(2)
        vecPoint71(3).x = vecPoint71(3).x - TypeX.t
        vecPoint71(4) = vecPoint71(3)
        vecPoint71(4).y = -TypeX.t
        vecPoint71(5) = vecPoint71(4)
        vecPoint71(5).x = vecPoint71(0).x + TypeX.t
        vecPoint71(6) = vecPoint71(5)
        vecPoint71(6).y = vecPoint71(3).y
        vecPoint71(7) = vecPoint71(6)
        vecPoint71(7).x = vecPoint71(0).x
        vecPoint71(8) = vecPoint71(0)
        vecPoint71(8).z = TypeX.L1


        'Schrauben einzeichnen
        For i = 0 To nCnt - 1
            For j = 0 To 1
                movePoint.x = 0
                movePoint.y = -TypeX.a1 / 2
                movePoint.z = 0
                objHlp = PlaSurProj(4, vecPointH, vecPointH(4).z - vecPointH(0).z)
                RotateObjectAboutZ(objHlp, (j * 180) * (PI / 180))
                ' For j = 0 the plate stays unrotated at y = -a1/2. For j = 1 it is turned a half
                ' turn, and the factor (1 - 2j) flips the shift to +a1/2.
                MoveObject(objHlp, movePoint.x, (1 - j * 2) * movePoint.y, movePoint.z)
                ' The first piece becomes the result itself, which gives later unions a solid to
                ' add into.
                If objSol Is Nothing Then
                    objSol = objHlp
                Else
                    objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHlp)
                    objHlp.Dispose()
                End If

                ' This centres the copies n apart about x = 0. With ANZ = 3 and n = 100, i = 0, 1
                ' and 2 give -100, 0 and 100.
                movePoint.x = (-0.5 * TypeX.ANZ + 0.5 + i) * TypeX.n
                movePoint.y = -TypeX.a / 2
                movePoint.z = TypeX.t
                objHlp = PlaSurProj(8, vecPoint71, vecPoint71(8).z - vecPoint71(0).z)
                RotateObjectAboutZ(objHlp, (j * 180) * (PI / 180))
                MoveObject(objHlp, movePoint.x, (1 - j * 2) * movePoint.y, movePoint.z)

                objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHlp)
                objHlp.Dispose()
            Next j
        Next i

        'XDATA hinzufügen:
        AddXdataToLISEGApart(objSol, strLiArtikel, -99999, -99999, -99999)

        Li71 = objSol

    End Function

End Module
