' Builds the solid for a type 43 article. It reads the dimension record and, for manual insertion,
' resets the module-level LiDreh90 and LiRohrDM. It then lays an s-thick strip profile in the
' plane x = -B/2, running from z = c down past the pipe circle centred at z = -e. The profile
' becomes a solid of depth B, and a half-turn copy about Z is united to cover the other side.
' Three cylinders along y are united into it, and article xdata is attached before returning.
Imports Autodesk
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime


Module LiType43

#Region "Li 43"

    ''' <summary>
    ''' draws a type 43 device
    ''' </summary>
    ''' <param name="strLiArtikel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Li43(strLiArtikel As String) As Solid3d
        Dim TYPE43                   As TypeStructs.TYPE43
        Dim m As Double
        Dim alpha As Double
        Dim radiuswink As Double
        Dim radiusma As Double
        Dim xyz                     As TypeDefs.Vector
        Dim xyz2(15)                As TypeDefs.Vector
        Dim li(7)                   As Entity
        Dim li3d(2)                 As Double
        Dim objSol              As Solid3d
        Dim objHlp             As Solid3d
        objHlp = Nothing

        '================ seitliche Bleche ==================
        TYPE43 = DimDataDb.LiDB_GetType43(strLiArtikel)

        If insertPartManual Then
            ' define pipe size and dreh90
            LiDreh90 = 0
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If

        xyz.x = 0
        xyz.y = 0
        ' xyz is only a reference at z = -e, and the two D2 cylinders are placed a above and a
        ' below it.
        xyz.z = -TYPE43.e

        'calculate OESI82AT

        '----------------------------------------------------
        alpha = Math.Asin(TYPE43.F / LiRohrDM)
        radiuswink = LiRohrDM / 2 * Math.Cos(alpha)
        'z.B.:    ùê¥ùêµùëá = (414.2 / 2)*(COS(ASIN(59.3 / 414.2))) = 201.18

        '----------------------------------------------------
        m = Math.Asin((TYPE43.F + 2 * TYPE43.s) / (LiRohrDM + 2 * TYPE43.s))
        radiusma = (LiRohrDM / 2 + TYPE43.s) * Math.Cos(m)
        ' z.B.: ùê¥ùêµùëá = (414.2 / 2 + 5)*(COS(ASIN((59.3 + 2 * 5) / (414.2 + 2 * 5)))) = 206.38

        xyz2(10).x = -TYPE43.B / 2
        xyz2(10).y = 0
        xyz2(10).z = -TYPE43.e
        xyz2(11) = xyz2(10)
        xyz2(11).x = TYPE43.B / 2

        '                ----------------------------
        '
        '                ****************************
        '               0_-------------------------
        '              2|_|--------------------------
        '                                  |1
        '                |                 |---
        '                |-----------------| \
        '                |                 |  \
        '                |                 |  -\_
        '                |                 | 7 (-4.9-.-c--.-a|e'(4.11.e)--)
        '======================\__/~~~~~~~~~~~~~~~
        '2
        '
        '
        '
        '
        '           | |c   |----------e---------|
        '              8
        'Punkt 1 im Uhrzeigersinn

        '------------------------------------------------------------------------------------------------
        'Punkt 0 im Uhrzeigersinn - aussen
        xyz2(0).x = xyz2(10).x
        ' The top of the strip is at z = c, between y = -F/2 - s and -F/2.
        xyz2(0).y = -TYPE43.F / 2 - TYPE43.s
        xyz2(0).z = TYPE43.c

        'Punkt 1 im Uhrzeigersinn - aussen
        xyz2(1) = xyz2(0)
        xyz2(1).y = xyz2(1).y + TYPE43.s
        li(0) = draw2dFuncs.CreateLine(xyz2(0), xyz2(1), "X")


        xyz2(0) = xyz2(1)
        ' The inner line stops at z = -e + radiuswink. Read as radius times (cos, sin), the arc
        ' angles π/2 + alpha and 3π/2 - alpha give (-F/2, ±radiuswink), which match the line ends.
        xyz2(1).z = xyz2(10).z + radiuswink
        li(1) = draw2dFuncs.CreateLine(xyz2(0), xyz2(1), "X")

        'RadiusKupplung (schwarz)
        li(2) = draw2dFuncs.CreateArc(xyz2(10), 0.5 * LiRohrDM, Math.PI / 2 + alpha, 3 * Math.PI / 2 - alpha, "X")

        ' xyz2(0) keeps y = -F/2 and moves to the lower arc end. The inner line then runs down to
        ' -e - a - C1, the lowest point of the strip, where li(4) steps s outward.
        xyz2(0).z = -TYPE43.e - radiuswink
        xyz2(1) = xyz2(0)
        xyz2(1).z = xyz2(10).z - TYPE43.a - TYPE43.C1
        li(3) = draw2dFuncs.CreateLine(xyz2(0), xyz2(1), "X")


        ' Punkt 1 der Abwinklung
        xyz2(0) = xyz2(1)
        xyz2(1).y = xyz2(1).y - TYPE43.s
        li(4) = draw2dFuncs.CreateLine(xyz2(0), xyz2(1), "X")

        xyz2(0) = xyz2(1)
        ' The outer line rises to -e - radiusma, the lower end of the outer arc. m places the
        ' arc's ends at y = -F/2 - s, and li(7) closes back at the start point (-F/2 - s, c).
        xyz2(1).z = xyz2(10).z - radiusma
        li(5) = draw2dFuncs.CreateLine(xyz2(0), xyz2(1), "X")

        li(6) = draw2dFuncs.CreateArc(xyz2(10), 0.5 * LiRohrDM + TYPE43.s, Math.PI / 2 + m, 3 * Math.PI / 2 - m, "X")

        xyz2(0) = xyz2(1)
        xyz2(0).z = xyz2(10).z + radiusma
        xyz2(1).z = TYPE43.c
        li(7) = draw2dFuncs.CreateLine(xyz2(0), xyz2(1), "X")

        ' The eight entities are given depth B.
        objSol = draw3dobjects.PlaSurProjFromFaceDef(li, TYPE43.B, "YZ")

        objHlp = objSol.Clone()
        ' The half-turn about Z maps (x, y) to (-x, -y), which places a matching strip on the +y
        ' side before the union.
        RotateObjectAboutZ(objHlp, Math.PI)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHlp)
        objHlp.Dispose()

        '--------------------------------------------------------------------
        ' Prepare name of temp object to cut
        '                ----------------------------
        '
        '                ****************************
        '               0_-------------------------
        '              2|_|-------------------------- |		9
        '                                 1|	8		|-3.5.Df
        '                |	               |		|
        '                |   )--------------| \		|
        '                | D1              |  \		|
        '                |2.5.F            |  -\_	|
        '                |      (---3.d .(-.5-.c)-.-d-.()-|Dw2=2.0.Df(4.13.f)
        '======================\__8/~~~~~~~~~~~~~~~/~~~~~~
        '2					5	    3.a   \Dw2=2.0.Df|---|
        '
        ' ====================================

        xyz2(0).x = 0
        ' This is a cylinder of size D1 along y, 4F long from -2F to 2F, at z = 0.
        xyz2(0).y = -2 * TYPE43.F
        xyz2(0).z = 0
        xyz2(1) = xyz2(0)
        xyz2(1).y = xyz2(0).y + 4 * TYPE43.F

        objHlp = draw3dobjects.PlaZyl(xyz2(0), xyz2(1), TYPE43.D1)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHlp)
        objHlp.Dispose()
        '--------------------------------------------------------------------
        ' Prepare name of temp object to cut
        '                ----------------------------
        '
        '                ****************************
        '               0_-------------------------
        '              2|_|-------------- 1|-------- |		9
        '                               8|	       |
        '                |            (4.13.d)q=2.5.F|
        '                |               |  \  Dw2=2.0.Df
        '                | D2            |   \-	   -\
        '                |1.5.F          |     ''-(6)	|
        '                | [---3.a--] 7  |           | |
        '======================\__5/~~~\__4/~~~~~|~~~|~~
        '2					        3.b

        xyz2(0).x = 0
        ' This is a cylinder of size D2 along y, 3F long from -1.5F to 1.5F, at z = -e + a. The
        ' next one is identical at -e - a, so the pair sits symmetric about the reference height.
        xyz2(0).y = -1.5 * TYPE43.F
        xyz2(0).z = xyz.z + TYPE43.a
        xyz2(1) = xyz2(0)
        xyz2(1).y = xyz2(0).y + 3 * TYPE43.F

        objHlp = draw3dobjects.PlaZyl(xyz2(0), xyz2(1), TYPE43.D2)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHlp)
        objHlp.Dispose()
        '--------------------------------------------------------------------
        ' Prepare name of temp object to cut
        '                ----------------------------
        '
        '                ****************************
        '               0_-------------------------
        '              2|_|-------------- 1|-------- |		9
        '                               8|	       |
        '                |            (4.13.d)q=2.5.F|
        '                |               |  \  Dw2=2.0.Df
        '                | D2            |   \-	   -\
        '                |1.5.F          |     ''-(6)	|
        '                | [---3.a--] 7  |           | |
        '======================\__5/~~~\__4/~~~~~|~~~|~~
        '2					        3.b

        xyz2(0).x = 0
        xyz2(0).y = -1.5 * TYPE43.F
        xyz2(0).z = xyz.z - TYPE43.a
        xyz2(1) = xyz2(0)
        xyz2(1).y = xyz2(0).y + 3 * TYPE43.F

        objHlp = draw3dobjects.PlaZyl(xyz2(0), xyz2(1), TYPE43.D2)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHlp)
        objHlp.Dispose()


        ' The xdata is attached to the finished union, after all three cylinders have been merged.
        Call xDataFuncs.AddXdataToLISEGApart(objSol, strLiArtikel, -99999, -99999, -99999)
        Li43 = objSol

    End Function

#End Region

End Module
