''' <summary>
''' Builds one 3D solid for a Typ48 part from dimension data looked up by article number and entered
''' width. Li48 follows the same flow as Li46 and first adjusts a and c to the entered width. Two
''' passes then add a base plate and a buffer plate for each side, plus a cylinder when D4 is
''' positive, and all pieces are united into one result. The shared GlobalVars width and tube
''' diameter values are read here, and set on manual insertion, before extended data is attached.
''' </summary>
Module LiType48
    ' ----------------------------------------------------------------------
    ' LiCAD
    ' DRALAVIK CAD System
    '
    ' $Revision: 1.1 $
    ' ----------------------------------------------------------------------
    ' Name / Beschreibung    : Friktionslager
    ' ----------------------------------------------------------------------------------------------------
    Function Li48(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d
        Dim Pkt(15) As TypeDefs.Vector

        Dim solidResult As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim solidLeftRight As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing

        Dim Typ48 As TypeStructs.TYPE48

        Typ48 = GlobalDbVar.DimDataDb.LiDB_GetType48(strLiArtikel, GlobalVars.LiBreiteEing)
        If GlobalVars.insertPartManual Then
            GlobalVars.LiBreiteOrig = Typ48.l
            GlobalVars.LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If

        ' Both a and c shrink by the difference between the original and entered widths, so 300
        ' and 250 reduce each by 50; c also sets the y spacing of the cylinders.
        Typ48.a = Typ48.a - (GlobalVars.LiBreiteOrig - GlobalVars.LiBreiteEing)
        Typ48.c = Typ48.c - (GlobalVars.LiBreiteOrig - GlobalVars.LiBreiteEing)
        For j = 0 To 1
            'Bodenplate links,rechts
            Pkt(0).x = -Typ48.r : Pkt(0).y = -GlobalVars.LiBreiteEing / 2 - Typ48.s1 / 2 + j * GlobalVars.LiBreiteEing : Pkt(0).z = Typ48.r
            Pkt(1).x = -(Typ48.n + 4) / 2 : Pkt(1).y = Pkt(0).y : Pkt(1).z = Typ48.r - Typ48.d + Typ48.B / 2
            'oberer Teil
            Pkt(2) = Pkt(1) : Pkt(2).x = -Typ48.F / 2
            Pkt(3) = Pkt(2) : Pkt(3).z = Pkt(3).z - Typ48.B / 2
            Pkt(4) = Pkt(3) : Pkt(4).x = Pkt(4).x + Typ48.F
            Pkt(5) = Pkt(2) : Pkt(5).x = Pkt(4).x
            Pkt(6) = Pkt(1) : Pkt(6).x = Pkt(6).x + (Typ48.n + 4)
            Pkt(7) = Pkt(0) : Pkt(7).x = Pkt(0).x + 2 * Typ48.r
            Pkt(8) = Pkt(0) : Pkt(8).y = Pkt(8).y + Typ48.s
            solidLeftRight = Draw3Dobjects.PlaSurProj(8, Pkt, Typ48.s)

            ' The first base plate starts the result, and the buffer plate and cylinder blocks
            ' depend on solidResult already being set.
            If (solidResult Is Nothing) Then
                solidResult = solidLeftRight
            Else
                solidResult.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solidLeftRight)
                solidLeftRight.Dispose()
            End If

            'Pufferplatte
            Pkt(0).x = -(Typ48.n + 4) / 2 + j * (Typ48.n + 4) : Pkt(0).y = -Typ48.a / 2 : Pkt(0).z = Typ48.r - Typ48.d + Typ48.B / 2
            Pkt(1) = Pkt(0) : Pkt(1).y = Pkt(0).y + Typ48.a
            Pkt(2) = Pkt(1) : Pkt(2).z = Pkt(2).z - Typ48.B / 2
            Pkt(3).x = Pkt(0).x : Pkt(3).y = 1 / 4 * Typ48.B : Pkt(3).z = Pkt(0).z - Typ48.B
            Pkt(4) = Pkt(3) : Pkt(4).y = Pkt(3).y - Typ48.B / 2
            Pkt(5) = Pkt(2) : Pkt(5).y = Pkt(0).y
            Pkt(6) = Pkt(0) : Pkt(6).x = Pkt(6).x + Typ48.s * Utils.posneg(j)

            ' The depth is passed as s for both sides, while Pkt(6) is offset by s times
            ' posneg(j).
            solidLeftRight = Draw3Dobjects.PlaSurProj(6, Pkt, Typ48.s)
            solidResult.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solidLeftRight)
            solidLeftRight.Dispose()

            'Kipplagerung mit Bohrung
            If (Typ48.D4 > 0.0) Then
                ' The cylinder runs along x across the width F at y = -c/2 for j = 0 and +c/2 for
                ' j = 1, and sits 0.1*B above r - d.
                Pkt(0).x = -Typ48.F / 2 : Pkt(0).y = -Typ48.c / 2 + j * Typ48.c : Pkt(0).z = Typ48.r - Typ48.d + 0.1 * Typ48.B
                Pkt(1) = Pkt(0)
                Pkt(1).x = Pkt(1).x + Typ48.F
                solidLeftRight = Draw3Dobjects.PlaZyl(Pkt(0), Pkt(1), Typ48.D4)
                solidResult.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solidLeftRight)
                solidLeftRight.Dispose()
            End If
        Next

        ' Extended data carries the article and the entered width; the two remaining slots get
        ' -99999.
        AddXdataToLISEGApart(solidResult, strLiArtikel, -99999, GlobalVars.LiBreiteEing, -99999)
        Li48 = solidResult

    End Function

End Module
