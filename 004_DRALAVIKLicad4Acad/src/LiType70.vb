' Builds the 3D solid for a type 70 part from its article number. Li70 picks the older or the
' newer builder from characters 5 and 6. The newer path picks a rectangular or round body from the
' table's Variante. Each of the three body builders reads its dimensions through
' GlobalDbVar.DimDataDb and fixes the shared length LiEMass. It then builds the body from the
' origin along Z and attaches xdata before returning it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports DRALAVIK.Licad4Acad.TransformObjFuncs
Imports DRALAVIK.Licad4Acad.TypeStructs
Imports DRALAVIK.Licad4Acad.xDataFuncs
Imports DRALAVIK.Licad4Acad.GlobalVars
Module LiType70

    Public Function Li70_alt(ByVal strLiArtikel As String) As Solid3d
        Dim T70 As TYPE70_LT
        Dim vecPoint(2) As Vector
        Dim objSol As Solid3d

        T70 = GlobalDbVar.DimDataDb.LiDB_GetType70_LT(strLiArtikel)
        ' LiEMass is shared state, so overwriting it here also changes what later readers see. A
        ' manual entry of 0 still falls through to the table's T on the next line.
        If insertPartManual Then LiEMass = LiBreiteEing

        If LiEMass = 0 Then LiEMass = T70.T

        'Grundkörper
        vecPoint(0).x = 0
        vecPoint(0).y = 0
        vecPoint(0).z = 0
        ' Point 1 copies point 0 and changes only z, so the axis runs from the origin up to
        ' LiEMass. PlaZyl receives both ends and T70.L1.
        vecPoint(1) = vecPoint(0)
        vecPoint(1).z = LiEMass
        objSol = PlaZyl(vecPoint(0), vecPoint(1), T70.L1)

        'XDATA hinzufügen:
        AddXdataToLISEGApart(objSol, strLiArtikel, -99999, -99999, -99999)

        Return objSol

    End Function

    Public Function Li70(ByVal strLiArtikel As String) As Solid3d
        ' Substring(4, 2) reads the fifth and sixth characters, so the article number needs at
        ' least six. With "13" or "1D" there the old builder runs; with any other pair, the new
        ' one.
        If strLiArtikel.Substring(4, 2) = "13" Or strLiArtikel.Substring(4, 2) = "1D" Then
            Return Li70_alt(strLiArtikel)
        Else
            Return Li70_neu(strLiArtikel)
        End If

    End Function

    Public Function Li70_neu(ByVal strLiArtikel As String) As Solid3d

        Dim TYPE70Dims As TYPE70
        Dim objSol As Solid3d

        TYPE70Dims = GlobalDbVar.DimDataDb.LiDB_GetType70(strLiArtikel)

        ' Variante 1 gives the rectangular body and 2 the round one. Any other value returns
        ' Nothing with no xdata, so callers must check the result.
        Select Case TYPE70Dims.Variante
            Case 1
                objSol = Li70_Eckig(strLiArtikel, TYPE70Dims)
            Case 2
                objSol = Li70_Rund(strLiArtikel, TYPE70Dims)
            Case Else
                objSol = Nothing
        End Select

        Return objSol

    End Function

    Public Function Li70_Rund(ByVal strLiArtikel As String, ByRef Type70Dims As TYPE70) As Solid3d

        Dim vecPoint(2) As Vector
        Dim objSol As Solid3d

        '-----------------------------------------------------------------------------------------------------------------------------
        'Typ:70 Länge(H) eindeutig aus der Bestellnummer herleitbar
        '-----------------------------------------------------------------------------------------------------------------------------

        'Grundkörper Profil
        If insertPartManual Then LiEMass = LiBreiteEing
        If LiEMass = 0 Then LiEMass = Type70Dims.H

        vecPoint(0).x = 0
        vecPoint(0).y = 0
        vecPoint(0).z = 0
        vecPoint(1) = vecPoint(0)
        vecPoint(1).z = LiEMass
        ' The larger of D and DA is passed. For example, D = 40 and DA = 48 give 48.
        objSol = PlaZyl(vecPoint(0), vecPoint(1), Max(Type70Dims.D, Type70Dims.DA))

        'XDATA hinzufügen:
        AddXdataToLISEGApart(objSol, strLiArtikel, -99999, -99999, -99999)

        Return objSol

    End Function

    Public Function Li70_Eckig(ByVal strLiArtikel As String, ByRef Type70Dims As TYPE70) As Solid3d

        Dim vecPoint(4) As Vector
        Dim dA, dB As Double
        Dim objSol As Solid3d

        '-----------------------------------------------------------------------------------------------------------------------------
        'Typ:70 Länge(H) eindeutig aus der Bestellnummer herleitbar
        '-----------------------------------------------------------------------------------------------------------------------------

        'Grundkörper Profil
        If insertPartManual Then LiEMass = LiBreiteEing
        If LiEMass = 0 Then LiEMass = Type70Dims.H

        'Die Breite des Quaders
        'A*B mit den Bonuswerten A und B
        Select Case Mid(strLiArtikel, 5, 1)
            Case "1"
                dA = Type70Dims.A
                dB = Type70Dims.B
            Case "2"
                dA = Type70Dims.C
                dB = Type70Dims.B
            Case "3"
                dA = Type70Dims.A
                dB = Type70Dims.C
        End Select

        'Der Quader bzw Scheibe
        vecPoint(0).x = dA / 2
        vecPoint(0).y = dB / 2
        vecPoint(0).z = 0
        vecPoint(1) = vecPoint(0)
        vecPoint(1).x = -vecPoint(1).x
        vecPoint(2) = vecPoint(1)
        vecPoint(2).y = -vecPoint(2).y
        vecPoint(3) = vecPoint(2)
        vecPoint(3).x = -vecPoint(3).x

        objSol = PlaSurProj(4, vecPoint, LiEMass)

        'XDATA hinzufügen:
        AddXdataToLISEGApart(objSol, strLiArtikel, -99999, -99999, -99999)

        Return objSol

    End Function

End Module
