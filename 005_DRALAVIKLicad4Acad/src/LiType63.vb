Imports Autodesk.AutoCAD.DatabaseServices
''' <summary>
''' Looks up the type 63 dimensions for a part number, builds a solid between two points on the Z
''' axis using S, and attaches the part number as xdata.
''' </summary>
Friend Module LiType63

    '***********************************************************************
    'Introduction   : LiType63
    'Parameter      : strLiArtikel     -    DRALAVIK part number
    'Return         : soTYP63          -    DRALAVIK part
    '***********************************************************************
    Public Function Li63(ByVal strLiArtikel As String) As Solid3d
        'DimValue definition 
        Dim knownDimValue As TypeStructs.TYPE63
        Dim closedVectList(1) As TypeDefs.Vector

        knownDimValue = GlobalDbVar.DimDataDb.LiDB_GetType63(strLiArtikel)

        ' Both endpoints sit on the Z axis at +M/2 and -M/2, centring the part on the origin; M =
        ' 100 gives z = 50 and z = -50.
        closedVectList(0).x = 0
        closedVectList(0).y = 0
        closedVectList(0).z = knownDimValue.M / 2
        closedVectList(1).x = 0
        closedVectList(1).y = 0
        closedVectList(1).z = -closedVectList(0).z

        Dim SolidPart1 As Solid3d = Draw3Dobjects.PlaZyl(closedVectList(0), closedVectList(1), knownDimValue.S)
        ' The same value, -99999, is passed for all three numeric xdata arguments.
        xDataFuncs.AddXdataToLISEGApart(SolidPart1, strLiArtikel, -99999, -99999, -99999)
        Li63 = SolidPart1

    End Function

End Module
