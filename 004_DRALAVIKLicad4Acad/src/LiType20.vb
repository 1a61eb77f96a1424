' Builds the pendulum-support solid. Li20 picks the variant from the article's fourth character
' and tags the result through xDataFuncs. Li_20_2 stacks a top eye, neck, tube, end section, lower
' neck and bottom eye down the negative z axis, so that the bottom eye is centred at -LiEMass.
' Li_20_9 derives the matching "2" article number, reads its TYPE209 record, and builds only the
' tube, the lower neck and the bottom eye. Both variants read the shared GlobalVars.LiEMass, and
' Li_20_2 can overwrite it first.
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Pendelstütze aller varianten
''' </summary>
Module LiType20

    Function Li20(ByVal strLiArtikel As String) As Solid3d
        ' For the "2" variant, the three xdata numbers are all -99999. The other variant passes
        ' LiEMass as the first number.
        If Mid(strLiArtikel, 4, 1) = "2" Then
            Li20 = Li_20_2(strLiArtikel)
            xDataFuncs.AddXdataToLISEGApart(Li20, strLiArtikel, -99999, -99999, -99999)
        Else
            Li20 = Li_20_9(strLiArtikel)
            xDataFuncs.AddXdataToLISEGApart(Li20, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)
        End If
    End Function

    Function Li_20_2(ByVal strLiArtikel As String) As Solid3d
        Dim Typ20Dims As TypeStructs.TYPE202
        Dim Line3d(0 To 7) As TypeDefs.Vector
        Dim rohrLaenge As Double
        Dim I20soild3d As Solid3d = Nothing
        Dim externalSolid3d As Solid3d = Nothing
        Dim type_20 As Integer = 1
        Typ20Dims = GlobalDbVar.DimDataDb.LiDB_GetType202(strLiArtikel)

        ' In manual insertion, the record's e replaces the global LiEMass. That changes the length
        ' used here and by anything that reads LiEMass afterward.
        If GlobalVars.insertPartManual Then GlobalVars.LiEMass = Typ20Dims.e
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If type_20 = 1 Then
            ' type_20 is set to 1 above, so the tube length subtracts h and two F-long end pieces.
            ' For example, with LiEMass=500, h=60 and F=40, the result is 360.
            rohrLaenge = GlobalVars.LiEMass - Typ20Dims.h - 2 * Typ20Dims.F
        Else
            rohrLaenge = GlobalVars.LiEMass - Typ20Dims.h - Typ20Dims.F
        End If
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Line3d(0).x = 0.0
        ' The top eye is a cylinder of diameter 2r lying along y over SG, centred on the origin.
        Line3d(0).y = -Typ20Dims.SG / 2
        Line3d(0).z = 0.0

        Line3d(1) = Line3d(0)
        Line3d(1).y = Line3d(0).y + Typ20Dims.SG


        I20soild3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Typ20Dims.r * 2), Solid3d)


        Line3d(0).x = 0.0  'Bohrungwert
        Line3d(0).y = 0.0  'Bohrungwert
        Line3d(0).z = -Typ20Dims.r

        Line3d(1) = Line3d(0)
        Line3d(1).z = -Typ20Dims.F

        ' The neck of diameter k runs from the eye's underside (-r) down to -F.
        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Typ20Dims.k), Solid3d)
        I20soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Line3d(0).x = 0.0
        Line3d(0).y = 0.0
        Line3d(0).z = -Typ20Dims.F

        Line3d(1) = Line3d(0)
        Line3d(1).z = Line3d(1).z - rohrLaenge 'Länge

        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Typ20Dims.r * 2), Solid3d)
        I20soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Line3d(0).x = 0.0
        Line3d(0).y = 0.0
        Line3d(0).z = -Typ20Dims.F - rohrLaenge

        Line3d(1) = Line3d(0)
        Line3d(1).z = (Line3d(1).z - Typ20Dims.h)  'Länge

        ' The end section of diameter a spans from -F-rohrLaenge to -LiEMass+F; with the numbers
        ' above, that is -400..-460.
        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Typ20Dims.a), Solid3d)
        I20soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()
        If type_20 = 1 Then
            ''''''''''''''''''''''''''''''''''''''''''''''''''''
            Line3d(0).x = 0.0  'Bohrungwert
            Line3d(0).y = 0.0  'Bohrungwert
            ' The lower neck runs from -LiEMass+F to -LiEMass+r. For example, with r=20 that is
            ' -460..-480, mirroring the top neck.
            Line3d(0).z = -GlobalVars.LiEMass + Typ20Dims.F

            Line3d(1) = Line3d(0)
            Line3d(1).z = (Line3d(0).z - Typ20Dims.F + Typ20Dims.r)  'Länge

            externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Typ20Dims.k), Solid3d)

            I20soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
            externalSolid3d.Dispose()
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Leiste unten
            Line3d(0).x = 0.0
            ' The bottom eye has the same size as the top eye, centred at z=-LiEMass.
            Line3d(0).y = -Typ20Dims.SG / 2
            Line3d(0).z = -GlobalVars.LiEMass  'Bohrungwert

            Line3d(1) = Line3d(0)
            Line3d(1).y = Line3d(0).y + Typ20Dims.SG

            externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Typ20Dims.r * 2), Solid3d)
            I20soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
            externalSolid3d.Dispose()
        End If

        Li_20_2 = I20soild3d

    End Function
    'Pendelstütze für BM und BM mit Reduzierk
    Function Li_20_9(ByVal strLiArtikel As String) As Solid3d
        Dim Line3d9(0 To 7) As TypeDefs.Vector
        Dim Typ20Dims_9 As TypeStructs.TYPE209
        Dim strLi20_2Artikel As String
        Dim I20soild3d9 As Solid3d = Nothing

        Dim externalSolid3d As Solid3d = Nothing

        ' Keeps the first three and last two characters, with "2" between them. A six-character
        ' "ABC9XY" becomes "ABC2XY".
        strLi20_2Artikel = Left(strLiArtikel, 3) & "2" & Right(strLiArtikel, 2)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Typ20Dims_9 = GlobalDbVar.DimDataDb.LiDB_GetType209(strLi20_2Artikel)

        Line3d9(0).x = 0.0
        Line3d9(0).y = 0.0
        Line3d9(0).z = 0.0

        Line3d9(1) = Line3d9(0)
        ' The tube starts at z=0 here, with no top eye, and runs down to -LiEMass+F, where the
        ' lower neck begins.
        Line3d9(1).z = -GlobalVars.LiEMass + Typ20Dims_9.F

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        I20soild3d9 = CType(Draw3Dobjects.PlaZyl(Line3d9(0), Line3d9(1), Typ20Dims_9.r * 2), Solid3d)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Line3d9(0).x = 0.0  'Bohrungwert
        Line3d9(0).y = 0.0  'Bohrungwert
        Line3d9(0).z = -GlobalVars.LiEMass + Typ20Dims_9.F

        Line3d9(1) = Line3d9(0)
        Line3d9(1).z = (Line3d9(0).z - Typ20Dims_9.F + Typ20Dims_9.r)  'Länge

        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d9(0), Line3d9(1), Typ20Dims_9.k), Solid3d)

        I20soild3d9.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Line3d9(0).x = 0.0
        Line3d9(0).y = -Typ20Dims_9.SG / 2
        Line3d9(0).z = -GlobalVars.LiEMass  'Bohrungwert

        Line3d9(1) = Line3d9(0)
        Line3d9(1).y = Line3d9(0).y + Typ20Dims_9.SG

        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d9(0), Line3d9(1), Typ20Dims_9.r * 2), Solid3d)
        I20soild3d9.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        Li_20_9 = I20soild3d9

    End Function
End Module
