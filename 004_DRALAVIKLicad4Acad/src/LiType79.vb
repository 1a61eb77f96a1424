' Builds AutoCAD 3D solids for the type 79 article codes. Li79 picks one builder from the sixth
' character of the code, and for 9 and 7 also from characters 5–6. Each builder reads dimensions
' from DimDataDb using the code and the global LiBreiteEing. It then unites extruded outlines and
' cylinders into one Solid3d, disposing each merged piece, and attaches Xdata through
' AddXdataToLISEGApart. Li_79_15, Li_79_17 and Li_79_19 derive codes of other article types from
' characters of the type 79 code and reuse those types' builders. They steer those builders
' through the shared globals LiEMass and insertPartManual, so they save LiEMass and put it back
' before returning.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DRALAVIK.Licad4Acad.GlobalVars
Imports DRALAVIK.Licad4Acad.GlobalModuleVars

Module LiType79
	Function Li79(ByVal strLiArtikel As String) As Solid3d
		' A sixth character that is not a digit makes CType throw instead of reaching Case Else.
		' For example, "791419" has sixth character 9 and characters 5–6 "19", so it goes to
		' Li_79_19.
		Select Case CType(Mid(strLiArtikel, 6, 1), Integer)
			Case 1
				Li79 = Li_79_11(strLiArtikel)
			Case 4
				Li79 = Li_79_34_39(strLiArtikel)
			Case 9
				' Codes whose characters 5–6 are 39 or 89 share the builder used for sixth
				' character 4.
				If Mid(strLiArtikel, 5, 2) = "39" Or Mid(strLiArtikel, 5, 2) = "89" Then
					Li79 = Li_79_34_39(strLiArtikel)
				Else
					Li79 = Li_79_19(strLiArtikel)
				End If
			Case 5
				Li79 = Li_79_15(strLiArtikel)
			Case 7
				' Only 17 and 27 get the built-up hanger; any other code with sixth character 7
				' gets the single profile of Li_79_37.
				If Mid(strLiArtikel, 5, 2) = "17" Or Mid(strLiArtikel, 5, 2) = "27" Then
					Li79 = Li_79_17(strLiArtikel)
				Else
					Li79 = Li_79_37(strLiArtikel)
				End If
			Case Else
				' The caller receives Nothing here and must check for it before using the solid.
				MsgBox(String.Format(My.Resources.Resources.Unknown_Type_0, strLiArtikel), MsgBoxStyle.Critical)
				Li79 = Nothing
		End Select
	End Function
	''' <summary>
	''' Builds two mirrored halves, one per U pass, each made of two horizontal strips, a vertical
	''' strip between them and an outer plate. An optional centre plate is added after the loop, and
	''' every box is united into Add.
	''' </summary>
	Function Li_79_34_39(ByVal strLiArtikel As String) As Solid3d
        Dim Lcl As TypeStructs.TYPE79_34_39
		Dim U As Integer
        Dim V As Integer
        Dim edge(15) As TypeDefs.Vector
		Dim Add As Solid3d = Nothing
		Dim Dif As Solid3d = Nothing

		' ----- Daten aus DB lesen
		Lcl = DimDataDb.LiDB_GetType79_34_39(strLiArtikel, LiBreiteEing)

        ' Only manual insertion copies the catalogue e into the global LiEMass; the boxes below
        ' are positioned from Lcl.e in both cases.
        If insertPartManual = True Then LiEMass = Lcl.e

        For U = 0 To 1
            For V = 0 To 1
                edge(0).x = -(Lcl.B / 2) * posneg(U)
                edge(0).y = -LiBreiteEing / 2 - Lcl.w
                ' With posneg(V) = 1 the strip starts at e, with -1 at e - U; e.g. e = 200 and U =
                ' 100 give 200 or 100. Edge(4) then sends it t toward the other strip.
                edge(0).z = Lcl.e - Lcl.U / 2 + Lcl.U / 2 * posneg(V)
                edge(1) = edge(0)
                edge(1).x = edge(0).x + Lcl.v * posneg(U)
                edge(2) = edge(1)
                ' The y range covers the input width plus w on each side.
                edge(2).y = edge(1).y + LiBreiteEing + 2 * Lcl.w
                edge(3) = edge(2)
                edge(3).x = edge(0).x
                edge(4) = edge(0)
                edge(4).z = edge(0).z - Lcl.t * posneg(V)
                ' Points 0–3 are the base quadrilateral, and the signed z offset from edge(0) to
                ' edge(4) is passed as the third argument.
                Dif = PlaSurProj(4, edge, edge(4).z - edge(0).z)
				' The first box seeds Add; each later box is merged into it and then disposed.
				If Add Is Nothing Then
					Add = Dif
				Else
					Add.BooleanOperation(BooleanOperationType.BoolUnite, Dif)
					Dif.Dispose()
				End If

			Next V

            ' A strip t thick at the inner edge of the horizontal strips, running from e - t down
            ' to e - U + t, so it fits between them.
            edge(0).x = -((Lcl.B / 2 - Lcl.v)) * posneg(U)
            edge(0).y = -LiBreiteEing / 2 - Lcl.w
            edge(0).z = Lcl.e - Lcl.t
            edge(1) = edge(0)
            edge(1).x = edge(0).x - Lcl.t * posneg(U)
            edge(2) = edge(1)
            edge(2).y = edge(1).y + LiBreiteEing + 2 * Lcl.w
            edge(3) = edge(2)
            edge(3).x = edge(0).x
            edge(4) = edge(0)
            edge(4).z = edge(0).z - (Lcl.U - 2 * Lcl.t)
            Dif = PlaSurProj(4, edge, edge(4).z - edge(0).z)
            ' Add is already set at this point because the V loop always seeds it.
            Add.BooleanOperation(BooleanOperationType.BoolUnite, Dif)
            Dif.Dispose()

            edge(0).x = -Lcl.c / 2
            ' A c by s plate centred in x whose y range is centred on the input-width edge of this
            ' U side.
            edge(0).y = -((LiBreiteEing / 2 + Lcl.s / 2) * posneg(U))
            ' This uses posneg(0), not posneg(U), so both passes get the same start height; the
            ' plate is r - t high.
            edge(0).z = Lcl.e - Lcl.U / 2 + ((Lcl.U / 2) - Lcl.t) * -posneg(0)
            edge(1) = edge(0)
            edge(1).x = edge(0).x + Lcl.c
            edge(2) = edge(1)
            edge(2).y = edge(1).y + Lcl.s * posneg(U)
            edge(3) = edge(2)
            edge(3).x = edge(0).x
            edge(4) = edge(0)
            edge(4).z = edge(0).z + (Lcl.r - Lcl.t) * posneg(0)
            Dif = PlaSurProj(4, edge, edge(4).z - edge(0).z)
            Add.BooleanOperation(BooleanOperationType.BoolUnite, Dif)
            Dif.Dispose()

        Next U

        ' The centre plate is built only when both Q and P are nonzero. Its y range of Q is
        ' centred on 0.
        If Lcl.Q <> 0 And Lcl.P <> 0 Then
            edge(0).x = -Lcl.c / 2
            edge(0).y = -Lcl.Q / 2
            edge(0).z = Lcl.e - Lcl.U / 2 + ((Lcl.U / 2) - Lcl.t) * posneg(0)
            edge(1) = edge(0)
            edge(1).x = edge(0).x + Lcl.c
            edge(2) = edge(1)
            edge(2).y = edge(1).y + Lcl.Q
            edge(3) = edge(2)
            edge(3).x = edge(0).x
            edge(4) = edge(0)
            edge(4).z = edge(0).z - (Lcl.r - Lcl.t) * posneg(0)
            Dif = PlaSurProj(4, edge, edge(4).z - edge(0).z)
            Add.BooleanOperation(BooleanOperationType.BoolUnite, Dif)
            Dif.Dispose()
        End If

		' ----- Xdata abspeichern
		AddXdataToLISEGApart(Add, strLiArtikel, -99999, LiBreiteEing, -99999)

        Li_79_34_39 = Add
    End Function
    ''' <summary>
    ''' Builds two type 11 parts at the input-width edges and adds plates around them, using a type
    ''' 11 code derived from this code.
    ''' </summary>
    Function Li_79_15(ByVal strLiArtikel As String) As Solid3d
        Dim Lcl As TypeStructs.TYPE79_15
        Dim BoTmp As TypeStructs.TYPE11
        Dim U As Integer
        Dim V As Integer
        Dim edge(15) As TypeDefs.Vector
        Dim Dif As Solid3d
        Dim LiArtikel As String
        Dim SaveEMass As Double

        ' ----- Daten aus DB lesen
        LiArtikel = strLiArtikel
        Lcl = DimDataDb.LiDB_GetType79_15(strLiArtikel, LiBreiteEing)
        ' LiEMass is a shared global read while the type 11 part is built, so its value is saved
        ' for the restore below.
        SaveEMass = LiEMass
        ' Derives the type 11 code. "792475" becomes "112465", "79C375" becomes "11C369", and
        ' "792455" becomes "112455".
        If Mid(strLiArtikel, 3, 1) <> "C" And Mid(strLiArtikel, 3, 1) <> "D" And Mid(strLiArtikel, 5, 1) = "7" Then
            strLiArtikel = "11" + Mid(strLiArtikel, 3, 2) + "6" + Mid(strLiArtikel, 6, 1)
        ElseIf (Mid(strLiArtikel, 3, 1) = "C" Or Mid(strLiArtikel, 3, 1) = "D") And Mid(strLiArtikel, 5, 1) <> "7" Then
            strLiArtikel = "11" + Mid(strLiArtikel, 3, 2) + Mid(strLiArtikel, 5, 1) + "9"
        ElseIf (Mid(strLiArtikel, 3, 1) = "C" Or Mid(strLiArtikel, 3, 1) = "D") And Mid(strLiArtikel, 5, 1) = "7" Then
            strLiArtikel = "11" + Mid(strLiArtikel, 3, 2) + "69"
        Else
            strLiArtikel = "11" + Mid(strLiArtikel, 3, 4)
        End If
        BoTmp = DimDataDb.LiDB_GetType11(strLiArtikel)
        ' Shifts E by the difference between the two base e values: LiEMass 300, Lcl.e 120 and
        ' BoTmp.e 80 give 260.
        LiEMass = BoTmp.e + (LiEMass - Lcl.e)
        Dim Bolzen As Solid3d = LiType11.Li11(strLiArtikel)
        ' Both rotations are applied before cloning, so both copies share the orientation.
        RotateObjectAboutZ(Bolzen, Math.PI / 2)
        RotateObjectAboutX(Bolzen, Math.PI)
        Dim BolzenDif As Solid3d = Bolzen.Clone()
        ' The copies are placed with the shifted LiEMass, before it is restored.
        MoveObject(Bolzen, 0, LiBreiteEing / 2, -LiEMass)
        MoveObject(BolzenDif, 0, -LiBreiteEing / 2, -LiEMass)
        ' The restored code and E are what the plates below position against and what the Xdata
        ' records.
        strLiArtikel = LiArtikel
        LiEMass = SaveEMass
        Bolzen.BooleanOperation(BooleanOperationType.BoolUnite, BolzenDif)
        BolzenDif.Dispose()

        ' For each U, a plate PH high and PD thick along x sits at the a/2 offset of the type 11
        ' data and spans the input width plus B. The V loop adds a PB-wide strip PD high at its
        ' top (V = 0) and its bottom (V = 1).
        For U = 0 To 1
            edge(0).x = (BoTmp.a / 2) * posneg(U)
            edge(0).y = -LiBreiteEing / 2 - Lcl.B / 2
            edge(0).z = -LiEMass
            edge(1) = edge(0)
            edge(1).y = edge(1).y + LiBreiteEing + Lcl.B
            edge(2) = edge(1)
            edge(2).z = edge(2).z - Lcl.PH
            edge(3) = edge(2)
            edge(3).y = edge(0).y
            edge(4) = edge(0)
            edge(4).x = edge(4).x + Lcl.PD * posneg(U)
            Dif = PlaSurProj(4, edge, edge(4).x - edge(0).x)
            Bolzen.BooleanOperation(BooleanOperationType.BoolUnite, Dif)
            Dif.Dispose()

            For V = 0 To 1
                edge(0).x = (BoTmp.a / 2) * posneg(U)
                edge(0).y = -LiBreiteEing / 2 - Lcl.B / 2
                ' V acts here as a 0/1 multiplier and, through posneg(V), as the sign of the strip
                ' height.
                edge(0).z = -LiEMass - Lcl.PH * V
                edge(1) = edge(0)
                edge(1).y = edge(1).y + LiBreiteEing + Lcl.B
                edge(2) = edge(1)
                edge(2).z = edge(2).z + Lcl.PD * posneg(V)
                edge(3) = edge(2)
                edge(3).y = edge(0).y
                edge(4) = edge(0)
                edge(4).x = edge(4).x + Lcl.PB * posneg(U)
                Dif = PlaSurProj(4, edge, edge(4).x - edge(0).x)
                Bolzen.BooleanOperation(BooleanOperationType.BoolUnite, Dif)
                Dif.Dispose()
            Next V
        Next U

        ' Same construction turned a quarter turn: plates across the a-wide span at y = 50 *
        ' posneg(U), a fixed offset not scaled by the input width, sized by T3PH, T3PD and T3PB.
        For U = 0 To 1
            edge(0).x = -BoTmp.a / 2
            edge(0).y = 50 * posneg(U)
            edge(0).z = -LiEMass
            edge(1) = edge(0)
            edge(1).x = edge(1).x + BoTmp.a
            edge(2) = edge(1)
            edge(2).z = edge(2).z - Lcl.T3PH
            edge(3) = edge(2)
            edge(3).x = edge(0).x
            edge(4) = edge(0)
            edge(4).y = edge(4).y + Lcl.T3PD * posneg(U)
            Dif = PlaSurProj(4, edge, edge(4).y - edge(0).y)
            Bolzen.BooleanOperation(BooleanOperationType.BoolUnite, Dif)
            Dif.Dispose()

            For V = 0 To 1
                edge(0).x = -BoTmp.a / 2
                edge(0).y = 50 * posneg(U)
                edge(0).z = -LiEMass - Lcl.T3PH * V
                edge(1) = edge(0)
                edge(1).x = edge(1).x + BoTmp.a
                edge(2) = edge(1)
                edge(2).z = edge(2).z + Lcl.T3PD * posneg(V)
                edge(3) = edge(2)
                edge(3).x = edge(0).x
                edge(4) = edge(0)
                edge(4).y = edge(4).y + Lcl.T3PB * posneg(U)
                Dif = PlaSurProj(4, edge, edge(4).y - edge(0).y)
                Bolzen.BooleanOperation(BooleanOperationType.BoolUnite, Dif)
                Dif.Dispose()
            Next V
        Next U

        ' ----- Xdata abspeichern
        AddXdataToLISEGApart(Bolzen, strLiArtikel, LiEMass, LiBreiteEing, -99999)

        Li_79_15 = Bolzen
	End Function
	''' <summary>
	''' Builds two horizontal plates joined by a centre web, plus stacked cylinders at both
	''' input-width edges.
	''' </summary>
	Function Li_79_11(ByVal strLiArtikel As String) As Solid3d
        Dim Lcl As TypeStructs.TYPE79_11
        Dim U As Integer
        Dim edge(15) As TypeDefs.Vector
        Dim Add As Solid3d
        Dim Dif As Solid3d

        ' ----- Daten aus DB lesen
        Lcl = DimDataDb.LiDB_GetType79_11(strLiArtikel, LiBreiteEing)

        edge(0).x = -Lcl.a / 2
        edge(0).y = -LiBreiteEing / 2
        edge(0).z = -LiEMass
        edge(1) = edge(0)
        edge(1).x = edge(0).x + Lcl.a
        edge(2) = edge(1)
        edge(2).y = edge(1).y + LiBreiteEing
        edge(3) = edge(2)
        edge(3).x = edge(0).x
        edge(4) = edge(0)
        ' The top plate hangs U/10 below -LiEMass.
        edge(4).z = edge(0).z - Lcl.U / 10
        Add = PlaSurProj(4, edge, edge(4).z - edge(0).z)
        edge(0).x = -Lcl.a / 2
        edge(0).y = -LiBreiteEing / 2
        ' The bottom plate's underside sits at -LiEMass - U and rises U/10.
        edge(0).z = -LiEMass - Lcl.U
        edge(1) = edge(0)
        edge(1).x = edge(0).x + Lcl.a
        edge(2) = edge(1)
        edge(2).y = edge(1).y + LiBreiteEing
        edge(3) = edge(2)
        edge(3).x = edge(0).x
        edge(4) = edge(0)
        edge(4).z = edge(0).z + Lcl.U / 10
        Dif = PlaSurProj(4, edge, edge(4).z - edge(0).z)
        Add.BooleanOperation(BooleanOperationType.BoolUnite, Dif)
        Dif.Dispose()

        ' The web is a/10 wide. With U = 100 and LiEMass = 200: top plate -200..-210, bottom
        ' -290..-300, web -210..-300.
        edge(0).x = -Lcl.a / 20
        edge(0).y = -LiBreiteEing / 2
        edge(0).z = -LiEMass - Lcl.U / 10
        edge(1) = edge(0)
        edge(1).x = edge(0).x + Lcl.a / 10
        edge(2) = edge(1)
        edge(2).y = edge(1).y + LiBreiteEing
        edge(3) = edge(2)
        edge(3).x = edge(0).x
        edge(4) = edge(0)
        edge(4).z = edge(0).z - Lcl.U + Lcl.U / 10
        Dif = PlaSurProj(4, edge, edge(4).z - edge(0).z)
        Add.BooleanOperation(BooleanOperationType.BoolUnite, Dif)
        Dif.Dispose()

        ' The loop index U is separate from Lcl.U. U = 0 places the cylinders at -LiBreiteEing/2
        ' and U = 1 at +LiBreiteEing/2.
        For U = 0 To 1
            edge(0).x = 0
            edge(0).y = -LiBreiteEing / 2 + U * LiBreiteEing
            edge(0).z = Lcl.x
            edge(1) = edge(0)
            edge(1).z = -LiEMass + Lcl.H1
            ' The first cylinder runs from z = Lcl.x to -LiEMass + H1 with a/2 as its size
            ' argument.
            Dif = PlaZyl(edge(0), edge(1), Lcl.a / 2)
            Add.BooleanOperation(BooleanOperationType.BoolUnite, Dif)
            Dif.Dispose()

            edge(0).x = 0
            edge(0).y = -LiBreiteEing / 2 + U * LiBreiteEing
            edge(0).z = -LiEMass + Lcl.H1
            edge(1) = edge(0)
            edge(1).z = -Lcl.h
            ' The second cylinder continues from -LiEMass + H1 to -h with twice that size
            ' argument.
            Dif = PlaZyl(edge(0), edge(1), Lcl.a)
            Add.BooleanOperation(BooleanOperationType.BoolUnite, Dif)
            Dif.Dispose()
        Next U

        ' ----- Xdata abspeichern
        AddXdataToLISEGApart(Add, strLiArtikel, LiEMass, LiBreiteEing, -99999)

        Li_79_11 = Add
	End Function
    ''' <summary>
    ''' Assembles the given hanger solid at both input-width edges, together with a clamp half and a
    ''' turned part for each, and a centred stop. Each sub-part is built with LiEMass set for it,
    ''' and the caller's E is restored at the end.
    ''' </summary>
    Private Function Hängertraverse(strLiArtikel As String, Hänger_E As Double, Hänger_X As Double, Hänger As Solid3d) As Solid3d
        Dim edge(15) As TypeDefs.Vector
        Dim U As Integer
        Dim BoVec As TypeDefs.Vector
        Dim tmp As String
        Dim tmp2 As String
        Dim SaveEMass As Double
        Dim MTraverseDif As Double
        Dim ZTraverseDif As Double
        Dim ZKlammer As Double
        Dim ZAnschlag As Double
        Dim EKlammer As Double
        Dim EAnschlag As Double
        Dim sm65 As String
        Dim sm61 As String
        Dim Z1 As Double
        Dim Zges As Double
        Dim Zvers As Double
        Dim Lcltyp79_19 As TypeStructs.TYPE79_19
        Dim Lcltyp79_34_39 As TypeStructs.TYPE79_34_39
        Dim Lgmanueinfogen As Integer
        Dim AddHänger As Solid3d = Nothing
        Dim HängerTeil As Solid3d = Nothing

        MTraverseDif = 0

        ' CType(True, Integer) is -1 in VB, which is why the restore tests against 0.
        Lgmanueinfogen = CType(insertPartManual = True, Integer)
        ' ----- Daten aus DB lesen
        tmp = strLiArtikel
        Lcltyp79_19 = DimDataDb.LiDB_GetType79_19(strLiArtikel, LiBreiteEing)
        SaveEMass = LiEMass
        ' Zges is the offset of the requested E from the catalogue e, and Zvers shifts the
        ' hanger's own E by it.
        Zges = LiEMass - Lcltyp79_19.e
        Zvers = Hänger_E + Zges
        ZTraverseDif = 0

        ' ----- Schl. Klammerhälfte
        sm65 = "67" + Mid(tmp, 3, 2)
        If Mid(sm65, 3, 1) = "C" Or Mid(sm65, 3, 1) = "D" Then
            sm65 = sm65 + "19"
        Else
            sm65 = sm65 + "13"
        End If
        ' A size character 1 becomes 2, so "671413" turns into "672413".
        If Mid(sm65, 3, 1) = "1" Then sm65 = Left(sm65, 2) + "2" + Mid(sm65, 4, 3)
        ZKlammer = -Zvers + Hänger_X
        BoVec.z = MTraverseDif

        ' ----- Drehteil zwischen Rohrabnehmer und Klammer
        sm61 = "61" + Mid(strLiArtikel, 3, 1) + "9"
        If Mid(sm61, 3, 1) = "C" Or Mid(sm61, 3, 1) = "D" Then
            sm61 = sm61 + "19"
        Else
            sm61 = sm61 + "12"
        End If
        If Mid(sm61, 3, 1) = "1" Then sm61 = Left(sm61, 2) + "2" + Mid(sm61, 4, 3)
        Z1 = DimDataDb.LiDB_GetType61(sm61).e
        ' E-Maß ändern

        Dim Baugroesse As String = Mid(tmp, 3, 1)
        ' Characters not listed, such as C, stay as a single character and make tmp2 one character
        ' shorter.
        Select Case Baugroesse
            Case "1"
                Baugroesse = "22"
            Case "2"
                Baugroesse = "32"
            Case "3"
                Baugroesse = "42"
            Case "4"
                Baugroesse = "52"
            Case "5"
                Baugroesse = "62"
            Case "6"
                Baugroesse = "82"
            Case "7"
                Baugroesse = "92"
            Case "8"
                Baugroesse = "92"
            Case "9"
                Baugroesse = "10"
            Case "D"
                Baugroesse = "22"
        End Select
        ' For example, size "4" gives "795234".
        tmp2 = "79" + Baugroesse + "34"
        Lcltyp79_34_39 = DimDataDb.LiDB_GetType79_34_39(tmp2, LiBreiteEing)

        ' The stop sits at -SaveEMass - e, and the turned parts at the mirrored offset -SaveEMass
        ' + e.
        ZAnschlag = (-SaveEMass - Lcltyp79_34_39.e)

        ' Anschlag
        EAnschlag = -Lcltyp79_34_39.e

        MTraverseDif = -SaveEMass + Lcltyp79_34_39.e
        EKlammer = ZKlammer - MTraverseDif

        BoVec.x = 0
        For U = 0 To 1
            ' BoVec.y takes the input-width edge for this side.
            BoVec.y = posneg(U) * LiBreiteEing / 2
            LiEMass = Zvers
            BoVec.z = ZTraverseDif
            ' Hänger (Mutternschweißteil ) einfügen
            HängerTeil = Hänger.Clone()
            MoveObject(HängerTeil, BoVec.x, BoVec.y, BoVec.z)
            If AddHänger Is Nothing Then
                AddHänger = HängerTeil
            Else
                AddHänger.BooleanOperation(BooleanOperationType.BoolUnite, HängerTeil)
                HängerTeil.Dispose()
            End If

            ' Klammerhälfte einfügen
            insertPartManual = False
            LiEMass = EKlammer
            BoVec.z = ZKlammer
            HängerTeil = LiType65.Li65(sm65)
            MoveObject(HängerTeil, BoVec.x, BoVec.y, BoVec.z)
            AddHänger.BooleanOperation(BooleanOperationType.BoolUnite, HängerTeil)
            HängerTeil.Dispose()
            insertPartManual = (Lgmanueinfogen <> 0)

            ' Drehteil von Spanngurt
            LiEMass = Z1
            BoVec.z = MTraverseDif
            HängerTeil = LiType61.Li61(sm61)
            ' The turned part is flipped half a turn about X before being moved to MTraverseDif.
            RotateObjectAboutX(HängerTeil, Math.PI)
            MoveObject(HängerTeil, BoVec.x, BoVec.y, BoVec.z)
            AddHänger.BooleanOperation(BooleanOperationType.BoolUnite, HängerTeil)
            HängerTeil.Dispose()
        Next U
        ' The caller's solid is disposed here, so callers must not use it afterwards.
        Hänger.Dispose()
        ' Anschlag einfügen
        LiEMass = EAnschlag
        BoVec.y = 0
        BoVec.z = ZAnschlag
        ' With insertPartManual True, Li_79_34_39 overwrites LiEMass; the restore below undoes
        ' that.
        HängerTeil = Li_79_34_39(tmp2)
        MoveObject(HängerTeil, BoVec.x, BoVec.y, BoVec.z)
        AddHänger.BooleanOperation(BooleanOperationType.BoolUnite, HängerTeil)
        HängerTeil.Dispose()
        strLiArtikel = tmp
        LiEMass = SaveEMass

        ' ----- Xdata abspeichern
        AddXdataToLISEGApart(AddHänger, strLiArtikel, LiEMass, LiBreiteEing, -99999)

        Hängertraverse = AddHänger
	End Function
    ''' <summary>
    ''' Derives a type 21 code ("791419" gives "211418", or suffix 19 for size C or D) and hands the
    ''' built part to Hängertraverse with that type's e and x.
    ''' </summary>
    Function Li_79_19(ByVal strLiArtikel As String) As Solid3d
        Dim tmp As String

        ' ----- Klammerspanngurt zusammenbauen
        tmp = "21" + Mid(strLiArtikel, 3, 2)
        If Mid(tmp, 3, 1) = "C" Or Mid(tmp, 3, 1) = "D" Then
            tmp = tmp + "19"
        Else
            tmp = tmp + "18"
        End If

        Dim tmpTYPE21 As TypeStructs.TYPE21 = DimDataDb.LiDB_GetType21(tmp)
        Dim K_Spangurt As Solid3d = LiType21.Li21(tmp)

        ' ----- Bude um die Hänger zusammensetzen
        Li_79_19 = Hängertraverse(strLiArtikel, tmpTYPE21.e, tmpTYPE21.x, K_Spangurt)
	End Function
    ''' <summary>
    ''' Derives a type 18 code from characters 3–6 ("791417" gives "181417"), builds that part and
    ''' hands it to Hängertraverse.
    ''' </summary>
    Function Li_79_17(ByVal strLiArtikel As String) As Solid3d
        Dim tmp As String

        ' ----- Klammerspanngurt zusammenbauen
        tmp = "18" + Mid(strLiArtikel, 3, 2) + Mid(strLiArtikel, 5, 2)
        Dim tmpTYPE18 As TypeStructs.TYPE18 = DimDataDb.LiDB_GetType18(tmp)
        Dim K_Spangurt As Solid3d = LiType18.Li18(tmp)
        ' The part is turned a quarter turn about Z before assembly, unlike the type 21 part.
        RotateObjectAboutZ(K_Spangurt, Math.PI / 2)

        ' ----- Bude um die Hänger zusammensetzen
        Li_79_17 = Hängertraverse(strLiArtikel, tmpTYPE18.E, tmpTYPE18.x, K_Spangurt)
	End Function
    ''' <summary>
    ''' Extrudes an L-shaped profile along y across the input width plus 40 on each side.
    ''' </summary>
    Function Li_79_37(ByVal strLiArtikel As String) As Solid3d
        Dim Lcl As TypeStructs.TYPE79_37
        Dim edge(15) As TypeDefs.Vector
        Dim Add As Solid3d

        ' ----- Daten aus DB lesen
        Lcl = DimDataDb.LiDB_GetType79_37(strLiArtikel, LiBreiteEing)
        ' Unlike Li_79_34_39, the profile is positioned from LiEMass, so manual insertion changes
        ' its height.
        If insertPartManual Then LiEMass = Lcl.e

        ' Points 0–5 outline an L in x-z. With a = 50 and s = 5, relative to (-B, -LiEMass) they
        ' are (0,0), (50,0), (50,-5), (5,-5), (5,-50) and (0,-50).
        edge(0).x = -Lcl.B
        edge(0).y = -LiBreiteEing / 2 - 40
        edge(0).z = -LiEMass
        edge(1) = edge(0)
        edge(1).x = edge(1).x + Lcl.a
        edge(2) = edge(1)
        edge(2).z = edge(2).z - Lcl.s
        edge(3) = edge(2)
        edge(3).x = edge(0).x + Lcl.s
        edge(4) = edge(3)
        edge(4).z = edge(0).z - Lcl.a
        edge(5) = edge(4)
        edge(5).x = edge(5).x - Lcl.s
        ' Edge(6) is edge(0) moved LiBreiteEing + 80 along y, and that y offset is the extrusion
        ' distance.
        edge(6) = edge(0)
        edge(6).y = edge(6).y + LiBreiteEing + 2 * 40
        Add = PlaSurProj(6, edge, edge(6).y - edge(0).y)

        ' ----- Xdata abspeichern
        AddXdataToLISEGApart(Add, strLiArtikel, -99999, LiBreiteEing, -99999)

        Li_79_37 = Add
    End Function
End Module
