' Builds the 3D solid for a type 77 clamp from the dimension record fetched for the article. For
' each of one or two parallel plates it extrudes a six-point outline, then unites round pieces at
' the top and at the two lower corners; a pair of plates also gets three through-pieces spanning
' both. The plate count, the pair spacing and the E dimension live in module-level state: they are
' set here only when insertPartManual is true and must otherwise already hold the intended values.
' Each tool solid is united into one body and disposed, and the body gets the article and E
' dimension attached before it is returned.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports LiCADCoreB
Imports LiCADLookups

Module LiType77
    ''' <summary>
    ''' solBody is created only in the first pass of the plate loop, so typ77anz must be at least 1
    ''' before the later unions and the xdata call can work on it.
    ''' </summary>
    Function Li77(ByVal strLiArtikel As String) As Solid3d
        Dim tRohr As TYPE77
        Dim ang As Double
        Dim i As Integer
        ' All steps reuse vct and overwrite only the entries they hand on, so values left over
        ' from earlier steps have no effect as long as each point count matches what was just set.
        Dim vct(15) As Vector
        Dim solBody As Solid3d = Nothing
        Dim solQader As Solid3d = Nothing
        '**********************************************************************************************
        tRohr = DimDataDb.LiDB_GetType77(strLiArtikel)
        ' Manual insertion takes E from the record and picks single or paired plates from the pipe
        ' diameter found for the article; otherwise E, typ77anz and typ77dis keep their current
        ' values.
        If insertPartManual Then  'und ggf. die saublöden Sonderteilemaße
            LiEMass = tRohr.E
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)

            'ggf. Paarige Schellenanordnung für Rohr größer [DN6-1/2"]
            If LiRohrDM < 194 Then
                typ77anz = 1
                typ77dis = 0
            Else
                typ77anz = 2
                typ77dis = CInt(tRohr.R)
            End If
        End If

        ' Gives the angle of the straight sides: atan2 of half the width over the vertical
        ' distance from the lower corner centres (z = -E) to the top arc centre (z = H - R). For
        ' example B = 100, E = 150, H = 200, R = 50 gives atan2(50, 300) ≈ 0.165 rad.
        ang = Math.Atan2((tRohr.B / 2), LiEMass + tRohr.H - tRohr.R)

        '    3()
        '            |     O   O
        '            |4 )        
        '            |
        '          5) |
        '        o----|~~~~~~~~~~~~~~o -
        '       * 0   | 1  ^R2
        '     *       |    v
        '   *         |  6) o
        '  *          | significant if typ77anz = 2
        '  *          |
        '  *      H   |
        '  *...........R
        '  *          |
        '  *          |
        '   *         |
        '     *       |
        '       *     |
        '         *ooo| ---
        '           Arcradius R
        '    |-----------------|
        '            B
        For i = 0 To typ77anz - 1
            'set basepoints of solBody
            'left
            vct(0).x = -tRohr.B / 2
            ' Gives the plate's y start. With two plates the factor is (T/2 + dis/2) + T/2, so T =
            ' 10, dis = 62 gives 41; with one plate it is just T/2 = 5. The posneg terms set the
            ' side, and later steps repeat the expression so every piece of a plate shares this y.
            vct(0).y = (((0.5 * tRohr.T + 0.5 * typ77dis) * (typ77anz - 1) + 0.5 * tRohr.T) * posneg(i)) * posneg(typ77anz - 1)
            ' The outline bottom lies R2 below the lower corner centre at z = -E, which the corner
            ' pieces use later.
            vct(0).z = -LiEMass - tRohr.R2
            'right
            vct(1) = vct(0)
            vct(1).x = vct(0).x + tRohr.B
            'top right
            vct(2).x = vct(1).x + tRohr.R2 * Math.Cos(ang)
            vct(2).y = vct(1).y
            vct(2).z = vct(1).z + tRohr.R2 + tRohr.R2 * Math.Sin(ang)
            'top arc point
            vct(3).x = tRohr.R * Math.Cos(ang)
            vct(3).y = vct(0).y
            vct(3).z = tRohr.H - tRohr.R + tRohr.R * Math.Sin(ang)
            'top arc point
            vct(4).x = -tRohr.R * Math.Cos(ang)
            vct(4).y = vct(0).y
            vct(4).z = tRohr.H - tRohr.R + tRohr.R * Math.Sin(ang)
            'top left
            vct(5).x = vct(0).x - tRohr.R2 * Math.Cos(ang)
            vct(5).y = vct(0).y
            vct(5).z = vct(0).z + tRohr.R2 + tRohr.R2 * Math.Sin(ang)

            'set basepoints of solQader
            'front
            vct(6) = vct(0)
            ' vct(6) differs from vct(0) only in y and is used only to give the signed plate
            ' thickness T.
            vct(6).y = vct(6).y - tRohr.T * posneg(typ77anz - 1) * posneg(i)

            ' The depth vct(6).y - vct(0).y is ±T, so points 0 to 5 are extruded by the plate
            ' thickness.
            solQader = PlaSurProj(6, vct, vct(6).y - vct(0).y)
            ' The first outline becomes the body itself and so is not disposed; later ones are
            ' united in and then disposed, since their volume now belongs to solBody.
            If solBody Is Nothing Then
                solBody = solQader
            Else
                solBody.BooleanOperation(BooleanOperationType.BoolUnite, solQader)
                solQader.Dispose()
            End If
            '    3()
            '            |     O   O
            '            |4 )        
            '            |
            '          5) |
            '        o----|~~~o -
            '       * 0   | 1 |
            '     *       |   |
            '   *         |  2
            '  *          | significant if typ77anz = 2
            '  *          |
            '  *      H   |
            '  *...........R
            '  *          |
            '  *          |
            '   *         |
            '     *       |
            '       *     |
            '         *ooo| ---
            '           Arcradius R
            '    |-----------------|
            '            B
            'surface top
            vct(0).x = 0
            vct(0).y = (((0.5 * tRohr.T + 0.5 * typ77dis) * (typ77anz - 1) + 0.5 * tRohr.T) * posneg(i)) * posneg(typ77anz - 1)
            ' The top piece spans the same y range as the plate, centred on the top arc centre at
            ' z = H - R, with size argument 2R.
            vct(0).z = tRohr.H - tRohr.R 'R
            vct(1) = vct(0)
            vct(1).y = vct(1).y - tRohr.T * posneg(typ77anz - 1) * posneg(i)

            solQader = PlaZyl(vct(0), vct(1), tRohr.R * 2)
            solBody.BooleanOperation(BooleanOperationType.BoolUnite, solQader)
            solQader.Dispose()
            '    3()
            '            |     O   O
            '            |4 )        
            '            |
            '          5) |
            '        o----|~~~o -
            '       * 0   | 1 | ---
            '     *       |   |  R2
            '   *         |  2 ---
            '  *          | significant if typ77anz = 2
            '  *          |
            '  *      H   |
            '  *...........R
            '  *          |
            '  *          |
            '   *         |
            '     *       |
            '       *     |
            '         *ooo| ---
            '           Arcradius R
            '    |-----------------|
            '            B
            'surface left
            vct(0).x = -tRohr.B / 2
            vct(0).y = (((0.5 * tRohr.T + 0.5 * typ77dis) * (typ77anz - 1) + 0.5 * tRohr.T) * posneg(i)) * posneg(typ77anz - 1)
            ' Lower left piece on the corner centre (-B/2, -E) with size argument 2R2; the right
            ' one mirrors it at +B/2.
            vct(0).z = -LiEMass
            vct(1) = vct(0)
            vct(1).y = vct(1).y - tRohr.T * posneg(typ77anz - 1) * posneg(i)

            solQader = PlaZyl(vct(0), vct(1), tRohr.R2 * 2)
            solBody.BooleanOperation(BooleanOperationType.BoolUnite, solQader)
            solQader.Dispose()
            '    3()
            '            |     O   O
            '            |4 )        
            '            |
            '          5) |
            '        o----|~~~o -
            '       * 0   | 1 | ---
            '     *       |   |  R2
            '   *         |  2 ---
            '  *          | significant if typ77anz = 2
            '  *          |
            '  *      H   |
            '  *...........R
            '  *          |
            '  *          |
            '   *         |
            '     *       |
            '       *     |
            '         *ooo| ---
            '           Arcradius R
            '    |-----------------|
            '            B
            'surface right
            vct(0).x = tRohr.B / 2
            vct(0).y = (((0.5 * tRohr.T + 0.5 * typ77dis) * (typ77anz - 1) + 0.5 * tRohr.T) * posneg(i)) * posneg(typ77anz - 1)
            vct(0).z = -LiEMass
            vct(1) = vct(0)
            vct(1).y = vct(1).y - tRohr.T * posneg(typ77anz - 1) * posneg(i)

            solQader = PlaZyl(vct(0), vct(1), tRohr.R2 * 2)
            solBody.BooleanOperation(BooleanOperationType.BoolUnite, solQader)
            solQader.Dispose()

        Next
        ' Only paired plates get three pieces running along y from -(2T + dis/2) to +(2T + dis/2).
        ' With T = 10 and dis = 62 that is -51 to 51, covering both plates and the gap between
        ' them.
        If typ77anz = 2 Then
            '                      |
            '               ooo    | ---
            '                   \  |  q
            '   ------------o     \ ---
            '               ooo    | ---
            '                   \  | 0.6R
            '                     \|
            '    |-----------------| ---
            '    *-------> Z
            'surface centre

            vct(0).x = 0
            vct(0).y = -(tRohr.T * 2 + typ77dis * 0.5)
            vct(0).z = 0
            vct(1) = vct(0)
            vct(1).y = vct(0).y + tRohr.T * 4 + typ77dis

            ' The centre piece lies on the y axis at z = 0 with size 0.6R; the two corner pieces
            ' below use 0.6R2 at (±B/2, -E).
            solQader = PlaZyl(vct(0), vct(1), (tRohr.R * 0.6))
            solBody.BooleanOperation(BooleanOperationType.BoolUnite, solQader)
            solQader.Dispose()
            '                      |
            '               ooo    | ---
            '             o    \   |  q
            '   -----------/ooo \ ---
            '           o  |    \ ---
            '                   \  | 0.6R
            '                     \|
            '    |-----------------| ---
            '    *-------> Z
            'surface left
            vct(0).x = -tRohr.B / 2
            vct(0).y = -(tRohr.T * 2 + typ77dis * 0.5)
            vct(0).z = -LiEMass
            vct(1) = vct(0)
            vct(1).y = vct(0).y + tRohr.T * 4 + typ77dis

            solQader = PlaZyl(vct(0), vct(1), (tRohr.R2 * 0.6))
            solBody.BooleanOperation(BooleanOperationType.BoolUnite, solQader)
            solQader.Dispose()
            '                      |
            '               ooo    | ---
            '             o    \   |  q
            '   -----------/ooo \ ---
            '           o  |    \ ---
            '                   \  | 0.6R
            '                     \|
            '    |-----------------| ---
            '    *-------> Z
            'surface right
            vct(0).x = tRohr.B / 2
            vct(0).y = -(tRohr.T * 2 + typ77dis * 0.5)
            vct(0).z = -LiEMass
            vct(1) = vct(0)
            vct(1).y = vct(0).y + tRohr.T * 4 + typ77dis

            solQader = PlaZyl(vct(0), vct(1), (tRohr.R2 * 0.6))
            solBody.BooleanOperation(BooleanOperationType.BoolUnite, solQader)
            solQader.Dispose()
        End If

        ' Attaches the article code and E dimension to the finished body before it is returned.
        xDataFuncs.AddXdataToLISEGApart(solBody, strLiArtikel, LiEMass, -99999, -99999)

        Li77 = solBody

    End Function
End Module
