''' <summary>
''' Builds one 3D solid for a Typ46 part from dimension data looked up by article number and entered
''' width. Li46 reads the dimensions and shortens length a to match the entered width. It then makes
''' two passes, j = 0 and j = 1. Each pass adds a base plate, a buffer plate and two rectangular
''' segment blocks, and every piece is united into a single result solid. The shared GlobalVars
''' width and tube diameter values are read here, and on manual insertion they are also set, before
''' extended data is attached to the returned solid.
''' </summary>
Module LiType46
    ' ----------------------------------------------------------------------
    ' LiCAD
    ' DRALAVIK CAD System
    '
    ' $Revision: 1.1 $
    ' ----------------------------------------------------------------------
    ' Name / Beschreibung    : Friktionslager
    ' ----------------------------------------------------------------------------------------------------
    Function Li46(ByVal strLiArtikel As String) As Autodesk.AutoCAD.DatabaseServices.Solid3d

        Dim Pkt(15) As TypeDefs.Vector

        Dim solidResult As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing
        Dim solidLeftRight As Autodesk.AutoCAD.DatabaseServices.Solid3d = Nothing

        Dim Typ46 As TypeStructs.TYPE46

        Typ46 = GlobalDbVar.DimDataDb.LiDB_GetType46(strLiArtikel, GlobalVars.LiBreiteEing)
        ' On manual insertion the tube diameter comes from the clamp number and the original width
        ' is taken as the table length l; otherwise the values already held in GlobalVars are
        ' used.
        If GlobalVars.insertPartManual Then
            GlobalVars.LiRohrDM = GlobalDbVar.DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
            GlobalVars.LiBreiteOrig = Typ46.l
        End If

        ' Shortens a by the amount the entered width falls below the original width: an original
        ' of 300 and an entered 250 reduce a by 50, and a larger entered width lengthens it.
        Typ46.a = Typ46.a - (GlobalVars.LiBreiteOrig - GlobalVars.LiBreiteEing)

        ' Each pass places one side: the base plate starts at y = -LiBreiteEing/2 - s1/2 +
        ' j*LiBreiteEing, so a width of 200 and s1 of 10 give -105 for j = 0 and 95 for j = 1.
        For j = 0 To 1
            'Bodenplate links,rechts
            Pkt(0).x = -Typ46.r : Pkt(0).y = -GlobalVars.LiBreiteEing / 2 - Typ46.s1 / 2 + j * GlobalVars.LiBreiteEing : Pkt(0).z = Typ46.r
            Pkt(1).x = -(Typ46.n + 4) / 2 : Pkt(1).y = Pkt(0).y : Pkt(1).z = Typ46.r - Typ46.d + Typ46.B / 2
            'oberer Teil
            Pkt(2) = Pkt(1) : Pkt(2).x = -Typ46.F / 2
            Pkt(3) = Pkt(2) : Pkt(3).z = Pkt(3).z - Typ46.B / 2
            Pkt(4) = Pkt(3) : Pkt(4).x = Pkt(4).x + Typ46.F
            Pkt(5) = Pkt(2) : Pkt(5).x = Pkt(4).x
            Pkt(6) = Pkt(1) : Pkt(6).x = Pkt(6).x + (Typ46.n + 4)
            Pkt(7) = Pkt(0) : Pkt(7).x = Pkt(0).x + 2 * Typ46.r
            Pkt(8) = Pkt(0) : Pkt(8).y = Pkt(8).y + Typ46.s
            ' Passes the point count 8, the point array and the thickness s; Pkt(8) lies s along y
            ' from Pkt(0).
            solidLeftRight = Draw3Dobjects.PlaSurProj(8, Pkt, Typ46.s)

            ' The first base plate becomes the result, and every later block is united into it and
            ' then disposed; this block must run first because the later blocks call
            ' BooleanOperation on solidResult directly.
            If (solidResult Is Nothing) Then
                solidResult = solidLeftRight
            Else
                solidResult.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solidLeftRight)
                solidLeftRight.Dispose()
            End If

            'Pufferplatte
            Pkt(0).x = -(Typ46.n + 4) / 2 + j * (Typ46.n + 4) : Pkt(0).y = -Typ46.a / 2 : Pkt(0).z = Typ46.r - Typ46.d + Typ46.B / 2
            Pkt(1) = Pkt(0) : Pkt(1).y = Pkt(0).y + Typ46.a
            Pkt(2) = Pkt(1) : Pkt(2).z = Pkt(2).z - Typ46.B / 2
            ' The lower edge narrows to y from B/4 down to -B/4 at a depth of B below Pkt(0), so B
            ' = 40 gives 10 to -10.
            Pkt(3).x = Pkt(0).x : Pkt(3).y = 1 / 4 * Typ46.B : Pkt(3).z = Pkt(0).z - Typ46.B
            Pkt(4) = Pkt(3) : Pkt(4).y = Pkt(3).y - Typ46.B / 2
            Pkt(5) = Pkt(2) : Pkt(5).y = Pkt(0).y
            Pkt(6) = Pkt(0) : Pkt(6).x = Pkt(6).x + Typ46.s * Utils.posneg(j)

            ' The depth is Pkt(6).x - Pkt(0).x, which equals s times posneg(j).
            solidLeftRight = Draw3Dobjects.PlaSurProj(6, Pkt, Pkt(6).x - Pkt(0).x)
            solidResult.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solidLeftRight)
            solidLeftRight.Dispose()

            'äußerer Zylindersegmentkörper
            Pkt(0).x = Typ46.c / 2 * Utils.posneg(j) : Pkt(0).y = -GlobalVars.LiRohrDM / 2
            Pkt(0).z = Typ46.r - Typ46.d + Typ46.B / 2
            Pkt(1) = Pkt(0) : Pkt(1).y = Pkt(0).y + GlobalVars.LiRohrDM
            Pkt(2) = Pkt(1) : Pkt(2).x = GlobalVars.LiRohrDM / 2 * Utils.posneg(j)
            Pkt(3) = Pkt(2) : Pkt(3).y = Pkt(0).y
            Pkt(4) = Pkt(0) : Pkt(4).z = Pkt(4).z - Typ46.SP
            ' The outer block spans x from c/2 to LiRohrDM/2 on the side chosen by posneg(j) and
            ' the full tube diameter in y; its depth, Pkt(4).z - Pkt(0).z, equals -SP.
            solidLeftRight = Draw3Dobjects.PlaSurProj(4, Pkt, Pkt(4).z - Pkt(0).z)

            solidResult.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solidLeftRight)
            solidLeftRight.Dispose()

            'innerer Zylindersegmentkörper
            Pkt(0).x = -Typ46.c / 2 : Pkt(0).y = GlobalVars.LiRohrDM / 2 * Utils.posneg(j)
            Pkt(0).z = Typ46.r - Typ46.d + Typ46.B / 2
            Pkt(1) = Pkt(0) : Pkt(1).y = Typ46.PL / 2 * Utils.posneg(j)
            Pkt(2) = Pkt(1) : Pkt(2).x = Typ46.c / 2
            Pkt(3) = Pkt(2) : Pkt(3).y = Pkt(0).y
            Pkt(4) = Pkt(0) : Pkt(4).z = Pkt(4).z - Typ46.SP
            ' The inner block spans x from -c/2 to c/2 and y from LiRohrDM/2 to PL/2 on the
            ' posneg(j) side, again with depth -SP.
            solidLeftRight = Draw3Dobjects.PlaSurProj(4, Pkt, Pkt(4).z - Pkt(0).z)

            solidResult.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, solidLeftRight)
            solidLeftRight.Dispose()

        Next

        ' Extended data records the article and the entered width; the other two slots get -99999.
        AddXdataToLISEGApart(solidResult, strLiArtikel, -99999, GlobalVars.LiBreiteEing, -99999)
        Li46 = solidResult

    End Function

End Module
