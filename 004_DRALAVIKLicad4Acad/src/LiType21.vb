' Builds the arch- or triangle-foot solid from one TYPE21 record as two coaxial cylinders on the z
' axis, then tags the result with LiEMass. The thick part, of diameter a, spans x down to x-B-h;
' the half-diameter part continues from there to -x-LiEMass.
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' typ 21 bogenfuss und triangelfuss
''' </summary>
Module LiType21

    Function Li21(ByVal strLiArtikel As String) As Solid3d
        Dim Typ21Dims As TypeStructs.TYPE21
        Dim Line3d(0 To 7) As TypeDefs.Vector
        Dim externalSolid3d As Solid3d
        Dim i21soild3d As Solid3d
        Typ21Dims = GlobalDbVar.DimDataDb.LiDB_GetType21(strLiArtikel)

        Line3d(0).x = 0.0
        Line3d(0).y = 0.0
        Line3d(0).z = 0.0

        Line3d(0).z = Typ21Dims.x

        Line3d(1) = Line3d(0)
        Line3d(1).z = Typ21Dims.x - Typ21Dims.B - Typ21Dims.h

        i21soild3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Typ21Dims.a), Solid3d)


        Line3d(0).z = Typ21Dims.x - Typ21Dims.B - Typ21Dims.h

        Line3d(1) = Line3d(0)
        ' The thin part's end depends on the global LiEMass, so the overall length follows it; the
        ' joint level x-B-h does not.
        Line3d(1).z = -Typ21Dims.x - GlobalVars.LiEMass  'Länge

        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Typ21Dims.a / 2), Solid3d)

        i21soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()
        xDataFuncs.AddXdataToLISEGApart(i21soild3d, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)
        Li21 = i21soild3d
    End Function
End Module
