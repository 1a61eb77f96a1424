' Builds the plate-foot solid from one TYPE22 record, all centred on the z axis. A 2r×SG block is
' placed at z=-c and extruded over c. A cylinder of diameter 2r lies along y at z=0. Below them
' are an a-diameter section over h and a D2 rod down to -x-LiEMass. The result is tagged with
' LiEMass through xDataFuncs.
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' tellerfuss
''' </summary>
Module LiType22
    Function Li22(ByVal strLiArtikel As String) As Solid3d
        Dim Typ22Dims As TypeStructs.TYPE22
        Dim Line3d(0 To 7) As TypeDefs.Vector
        Dim I22soild3d As Solid3d = Nothing
        Dim externalSolid3d As Solid3d = Nothing

        Typ22Dims = GlobalDbVar.DimDataDb.LiDB_GetType22(strLiArtikel)

        '-----------------------------------------
        Line3d(0).x = -Typ22Dims.r
        Line3d(0).y = -Typ22Dims.SG / 2
        Line3d(0).z = -Typ22Dims.c

        Line3d(1) = Line3d(0)
        Line3d(1).x = Line3d(1).x + 2 * Typ22Dims.r

        Line3d(2) = Line3d(1)
        Line3d(2).y = Line3d(2).y + Typ22Dims.SG

        Line3d(3) = Line3d(0)
        Line3d(3).y = Line3d(3).y + Typ22Dims.SG

        Line3d(4) = Line3d(0)
        Line3d(4).z = Line3d(0).z + Typ22Dims.c
        ' Only four points are passed, so point 4 is not part of the rectangle outline.
        I22soild3d = CType(Draw3Dobjects.PlaSurProj(4, Line3d, Typ22Dims.c), Solid3d)
        '-----------------------------------------------
        ' Rohr
        Line3d(0).x = 0.0  'Bohrungwert
        Line3d(0).y = -Typ22Dims.SG / 2  'Bohrungwert
        Line3d(0).z = 0.0  'Bohrungwert

        Line3d(1).x = 0.0  'Bohrungwert
        Line3d(1).y = Typ22Dims.SG / 2  'Bohrungwert
        Line3d(1).z = 0.0  'Bohrungwert

        ' This cylinder runs along y over the block's SG depth. With diameter 2r, it matches the
        ' block's x width.
        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Typ22Dims.r * 2), Solid3d)
        I22soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        ' Oberkante
        Line3d(0).x = 0.0  'Bohrungwert
        Line3d(0).y = 0.0  'Bohrungwert
        Line3d(0).z = -Typ22Dims.c

        Line3d(1).x = 0.0  'Bohrungwert
        Line3d(1).y = 0.0  'Bohrungwert
        ' The a-diameter section hangs h below the block's underside at -c.
        Line3d(1).z = -Typ22Dims.h - Typ22Dims.c
        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Typ22Dims.a), Solid3d)
        I22soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Line3d(0).x = 0.0  'Bohrungwert
        Line3d(0).y = 0.0  'Bohrungwert

        Line3d(0).z = -Typ22Dims.c - Typ22Dims.h
        Line3d(1).x = 0.0  'Bohrungwert
        Line3d(1).y = 0.0  'Bohrungwert
        Line3d(1).z = -Typ22Dims.x - GlobalVars.LiEMass  'Länge

        ' D2 is already a diameter and is passed as it is.
        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Typ22Dims.D2), Solid3d)
        I22soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()
        xDataFuncs.AddXdataToLISEGApart(I22soild3d, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)
        Li22 = I22soild3d
    End Function
End Module
