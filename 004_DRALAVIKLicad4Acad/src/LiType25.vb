' Builds the foot-component solid. Li25 stacks two coaxial cylinders from one TYPE25 record and
' tags the result with LiEMass. Li25m optionally merges that foot into a type 72 part built by
' LiType72.Li72, depending on the global WithType_71_72 flag. In either case it resets the shared
' GlobalVars.mZoffset to zero before returning.
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' fusskomponente
''' </summary>
Module LiType25
    Function Li25m(ByVal strLiArtikel As String) As Solid3d
        Dim Li25Core As Solid3d = Nothing
        Dim footPart As Solid3d = Nothing
        Dim Typ72_artikel As String

        If GlobalVars.WithType_71_72 = True Then

            ' The type 72 article is "72", then the third character of this article, then "928".
            ' For example, "253xyz" gives "723928".
            Typ72_artikel = "72" & Mid(strLiArtikel, 3, 1) & "928"
            Li25Core = LiType72.Li72(Typ72_artikel)

            footPart = Li25(strLiArtikel)
            TransformObjFuncs.MoveObject(footPart, 0.0, 0.0, 0.0)
            Li25Core.BooleanOperation(BooleanOperationType.BoolUnite, footPart)
            footPart.Dispose()
        Else
            Li25Core = Li25(strLiArtikel)
        End If
        ' The reset runs on both branches, so later code always sees an offset of zero after a
        ' type 25 build.
        GlobalVars.mZoffset = 0.0
        Li25m = Li25Core
    End Function

    Function Li25(ByVal strLiArtikel As String) As Solid3d
        Dim Line3d(0 To 7) As TypeDefs.Vector
        Dim Typ25Dims As TypeStructs.TYPE25
        Dim externalSolid3d As Solid3d = Nothing
        Dim I25soild3d As Solid3d

        Typ25Dims = GlobalDbVar.DimDataDb.LiDB_GetType25(strLiArtikel)
        ''''''''''''''''''''''''''''''''''''''''''''''''''
        Line3d(0).x = 0.0
        Line3d(0).y = 0.0
        Line3d(0).z = Typ25Dims.x

        Line3d(1).x = 0.0
        Line3d(1).y = 0.0
        Line3d(1).z = Typ25Dims.h

        ' The narrow cylinder has one third of the base diameter a and runs between z=x and z=h.
        ' The base cylinder of diameter a then fills h down to 0.
        I25soild3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Typ25Dims.a / 3), Solid3d)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Line3d(0).x = 0.0
        Line3d(0).y = 0.0
        Line3d(0).z = Typ25Dims.h

        Line3d(1).x = 0.0
        Line3d(1).y = 0.0
        Line3d(1).z = 0.0

        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Typ25Dims.a), Solid3d)
        I25soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()
        xDataFuncs.AddXdataToLISEGApart(I25soild3d, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)
        Li25 = I25soild3d
    End Function
End Module
