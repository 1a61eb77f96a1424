' Builds the constant-support solid in two forms, chosen by the suffix of the article's table
' name. Both forms start from Körper, which stacks a rail profile, a block, a short tube and the
' main tube upward from a given z offset. The offset and tube length are chosen so that the top
' part ends exactly at GlobalVars.LiEMass. The plain form adds mirrored C-shaped brackets below
' the rail and a dowel on top. The joint form reads a TYPE19_G record, builds the body from the
' TYPE19 record it references, then adds a plate, an overturned lug from LiType18.Lasche and an
' eye assembly from Auge raised to LiEMass.
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Math

''' <summary>
''' die konstantstütze
''' </summary>
Module LiType19

    Function Li19(ByVal strLiArtikel As String) As Solid3d

        ' Only a table name ending in "_G" selects the joint variant; every other name builds the
        ' plain support.
        If Right(GlobalDbVar.DimDataDb.TableName(strLiArtikel), 2) = "_G" Then
            Li19 = Li19_Konstantgelenkstütze(strLiArtikel)
        Else
            Li19 = Li19_Konstantstütze(strLiArtikel)
        End If
    End Function
    Function Li19_Konstantstütze(ByVal strLiArtikel As String) As Solid3d
        Dim Li19Dims As TypeStructs.TYPE19
        Dim Line3d(0 To 10) As TypeDefs.Vector
        Dim externalSolid3d As Solid3d
        Dim I19soild3d As Solid3d

        Li19Dims = GlobalDbVar.DimDataDb.LiDB_GetType19(strLiArtikel)

        ' With offsetZ = U+h, the rail bottom lands at z=U, on top of the brackets. The tube top
        ' is offsetZ + length = LiEMass - t3, which is where the dowel below begins. For example,
        ' with U=30, h=20, t3=10 and LiEMass=500, the tube ends at 490.
        I19soild3d = Körper(Li19Dims, Li19Dims.U + Li19Dims.h, GlobalVars.LiEMass - Li19Dims.U - Li19Dims.h - Li19Dims.t3)
        '''''''''''''''''''''''''''''''''''''''''''''
        ' laschen
        ''''''''''''''''''''''''''''''''''''''''''''''
        Line3d(0).x = Li19Dims.U1 / 2 - Li19Dims.U2
        Line3d(0).y = -Li19Dims.X_KS / 2
        Line3d(0).z = 0

        Line3d(1) = Line3d(0)
        Line3d(1).x = Line3d(1).x + Li19Dims.U2

        Line3d(2) = Line3d(1)
        Line3d(2).z = Line3d(2).z + Li19Dims.U

        Line3d(3) = Line3d(2)
        Line3d(3).x = Line3d(3).x - Li19Dims.U2

        Line3d(4) = Line3d(3)
        Line3d(4).z = Line3d(4).z - Li19Dims.t3

        Line3d(5) = Line3d(4)
        Line3d(5).x = Line3d(5).x + Li19Dims.U2 - Li19Dims.t3

        Line3d(6) = Line3d(5)
        Line3d(6).z = Line3d(6).z - Li19Dims.U + 2 * Li19Dims.t3

        Line3d(7) = Line3d(6)
        Line3d(7).x = Line3d(0).x

        externalSolid3d = CType(Draw3Dobjects.PlaSurProj(8, Line3d, Li19Dims.X_KS), Solid3d)
        I19soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'negative X spiegeln
        For Each h As Integer In New Integer() {0, 1, 2, 3, 4, 5, 6, 7}
            Line3d(h).x = -Line3d(h).x ' 2 rechts 2 unbedingt positiv und negativ mit der z koordinate
        Next
        externalSolid3d = CType(Draw3Dobjects.PlaSurProj(8, Line3d, Li19Dims.X_KS), Solid3d)
        I19soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Dübel
        Line3d(0).x = 0  'Bohrungwert
        Line3d(0).y = 0  'Bohrungwert
        Line3d(0).z = +GlobalVars.LiEMass  'Länge

        Line3d(1) = Line3d(0)
        Line3d(1).z = GlobalVars.LiEMass - Li19Dims.t3  'Länge
        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), Li19Dims.D3), Solid3d)  'Bohrungwert
        I19soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        Li19_Konstantstütze = I19soild3d
    End Function

    ''' <summary>
    '''  sucht die referenz
    ''' </summary>
    ''' <param name="typNr"></param>
    ''' <returns></returns>
    Function Referenz(ByVal typNr As String) As Object
        ' Keeps the first four characters and the last one. The fifth character is mapped 3→1,
        ' 4→2, 8→6 and 7→5, and any other fifth character is kept. For six characters, "191238"
        ' gives "191218"; for longer input, characters between the fifth and the last are dropped.
        Dim part As String = Mid(typNr, 5, 1)
        Select Case part
            Case "3"
                part = "1"
            Case "4"
                part = "2"
            Case "8"
                part = "6"
            Case "7"
                part = "5"
        End Select
        Referenz = Left(typNr, 4) & part & Right(typNr, 1)
    End Function

    ''' <summary>
    ''' sucht die referenz zum gelenk und baut es
    ''' </summary>
    ''' <param name="strLiArtikel"></param>
    ''' <returns></returns>
    Function Li19_Konstantgelenkstütze(ByVal strLiArtikel As String) As Solid3d
        Dim Line3d(0 To 10) As TypeDefs.Vector
        Dim I19soild3d As Solid3d
        Dim externalSolid3d As Solid3d
        Dim Li19Dims As TypeStructs.TYPE19
        Dim d19_G As TypeStructs.TYPE19_G = GlobalDbVar.DimDataDb.LiDB_GetType19_G(strLiArtikel)
        ' The body dimensions come from the referenced article's TYPE19 record, while the plate,
        ' lug and eye use this article's TYPE19_G values.
        Li19Dims = GlobalDbVar.DimDataDb.LiDB_GetType19(d19_G.Referenz) ' referenz bauen
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim a As Double = d19_G.U + d19_G.t + Li19Dims.h

        ' The rail bottom lands at a-h = U+t, and the tube top is at LiEMass-J-EF. That is exactly
        ' where Auge's pin begins after the move, e.g. J=40, EF=10 and LiEMass=500 give 450.
        I19soild3d = Körper(Li19Dims, a, GlobalVars.LiEMass - a - d19_G.J - d19_G.EF)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' scheibe
        Line3d(0).x = d19_G.B / 2
        Line3d(0).y = d19_G.A / 2
        Line3d(0).z = d19_G.U

        Line3d(1) = Line3d(0)
        Line3d(1).x = -Line3d(1).x

        Line3d(2) = Line3d(1)
        Line3d(2).y = -Line3d(2).y

        Line3d(3) = Line3d(2)
        Line3d(3).x = -Line3d(3).x

        Line3d(4) = Line3d(3)
        Line3d(4).y = -Line3d(4).y

        externalSolid3d = CType(Draw3Dobjects.PlaSurProj(4, Line3d, d19_G.t), Solid3d)

        I19soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()
        '''''''''''''''''''''''''''''''''''''
        'Laschen
        externalSolid3d = LiType18.Lasche(d19_G.C, d19_G.U, d19_G.R, d19_G.s, d19_G.d1)
        TransformObjFuncs.RotateObjectAboutZ(externalSolid3d, PI / 2)
        TransformObjFuncs.RotateObjectAboutX(externalSolid3d, PI)
        I19soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        '''''''''''''''''''''''''''''''''''''''''''''''
        'Auge
        externalSolid3d = Auge(d19_G.GewG, d19_G.V, d19_G.R, d19_G.SG, d19_G.d3, d19_G.J, d19_G.EF, d19_G.SW, d19_G.dAS)

        ' Auge is built relative to z=0 with its parts at negative z, so lifting it by LiEMass
        ' places the lug eye at the support's top level.
        TransformObjFuncs.MoveObject(externalSolid3d, 0.0, 0.0, GlobalVars.LiEMass)
        I19soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        Li19_Konstantgelenkstütze = I19soild3d
    End Function


    ''' <summary>
    ''' der Körper
    ''' </summary>
    ''' <param name="Typ19Dims"></param>
    ''' <param name="offsetZ"></param>
    ''' <param name="längeRohr"></param>
    ''' <returns></returns>
    Function Körper(ByVal Typ19Dims As TypeStructs.TYPE19, _
                    ByVal offsetZ As Double, _
                    ByVal längeRohr As Double) As Solid3d
        ' offsetZ is the rail's top face, and the rail hangs h below it. längeRohr is measured
        ' from offsetZ and already includes Pt and Pt1.
        Dim Line3D(0 To 10) As TypeDefs.Vector
        Dim externalSolid3d As Solid3d
        Dim I19soild3d As Solid3d


        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Laufschiene unten
        Line3D(0).x = -Typ19Dims.B_G / 2
        Line3D(0).y = -Typ19Dims.l / 2
        Line3D(0).z = offsetZ

        ' This is the same ten-point symmetric profile as the LiType18 plate, built in the same
        ' index order.
        Line3D(2) = Line3D(0)
        Line3D(2).y = -Typ19Dims.A / 2
        Line3D(2).z = Line3D(0).z - Typ19Dims.O

        Line3D(1) = Line3D(2)
        Line3D(1).y = Line3D(2).y + Typ19Dims.GRADE


        Line3D(3) = Line3D(2)
        Line3D(3).z = Line3D(2).z - Typ19Dims.k1

        Line3D(4) = Line3D(3)
        Line3D(4).y = -Typ19Dims.x / 2
        Line3D(4).z = Line3D(0).z - Typ19Dims.h

        Line3D(5) = Line3D(4)
        Line3D(5).y = Line3D(4).y + Typ19Dims.x

        Line3D(6) = Line3D(3)
        Line3D(6).y = Line3D(3).y + Typ19Dims.A

        Line3D(7) = Line3D(2)
        Line3D(7).y = Line3D(2).y + Typ19Dims.A

        Line3D(8) = Line3D(7)
        Line3D(8).y = Line3D(7).y - Typ19Dims.GRADE

        Line3D(9) = Line3D(0)
        Line3D(9).y = Line3D(0).y + Typ19Dims.l

        I19soild3d = CType(Draw3Dobjects.PlaSurProj(10, Line3D, Typ19Dims.B_G), Solid3d)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Line3D(0).x = -(Typ19Dims.B_G / 2)
        ' A rectangle Z3 wide in y and Pt tall, standing on offsetZ at x=-B_G/2 and extruded over
        ' B_G.
        Line3D(0).y = (Typ19Dims.Z3) / 2
        Line3D(0).z = offsetZ

        Line3D(1) = Line3D(0)
        Line3D(1).z = Line3D(1).z + Typ19Dims.Pt

        Line3D(2) = Line3D(1)
        Line3D(2).y = Line3D(2).y - Typ19Dims.Z3

        Line3D(3) = Line3D(2)
        Line3D(3).z = Line3D(3).z - Typ19Dims.Pt

        externalSolid3d = CType(Draw3Dobjects.PlaSurProj(4, Line3D, Typ19Dims.B_G), Solid3d)
        I19soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        ' Rohr Laufschiene
        '-----------------

        Line3D(0).x = 0  'Bohrungwert
        Line3D(0).y = 0  'Bohrungwert
        ' The D1 tube sits on the block, from offsetZ+Pt to offsetZ+Pt+Pt1.
        Line3D(0).z = offsetZ + Typ19Dims.Pt

        Line3D(1) = Line3D(0)
        Line3D(1).z = Line3D(1).z + Typ19Dims.Pt1

        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3D(0), Line3D(1), Typ19Dims.D1), Solid3d)
        I19soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Line3D(0).x = 0  'Bohrungwert
        Line3D(0).y = 0  'Bohrungwert
        Line3D(0).z = offsetZ + Typ19Dims.Pt + Typ19Dims.Pt1

        Line3D(1) = Line3D(0)
        ' The main D2 tube continues from the D1 tube's top to offsetZ+längeRohr.
        Line3D(1).z = offsetZ + längeRohr 'Länge

        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3D(0), Line3D(1), Typ19Dims.D2), Solid3d)

        I19soild3d.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        Körper = I19soild3d
    End Function
    ''' <summary>
    ''' Gaugen endteil geht unter das fundament
    ''' BMstütz mit Reduzierk
    ''' </summary>
    ''' <param name="GewG"></param>
    ''' <param name="V"></param>
    ''' <param name="R"></param>
    ''' <param name="SG"></param>
    ''' <param name="d1"></param>
    ''' <param name="J"></param>
    ''' <param name="EF"></param>
    ''' <param name="SW"></param>
    ''' <param name="dAS"></param>
    ''' <returns></returns>
    Function Auge(ByVal GewG As Double, _
                  ByVal V As Double, _
                  ByVal R As Double, _
                  ByVal SG As Double, _
                  ByVal d1 As Double, _
                  ByVal J As Double, _
                  ByVal EF As Double, _
                  ByVal SW As Double, _
                  ByVal dAS As Double) As Solid3d

        ' Builds a lug with its eye at the origin and base at z=-V, turned a quarter turn about Z.
        ' Below it, a pin of diameter dAS spans -J-EF..-J. Two cylinders, based on SW and GewG,
        ' span -J-EF..-V. Line3d(0) stays at z=-J-EF for all three cylinders.
        Dim Line3d(0 To 3) As TypeDefs.Vector
        Dim externalSolid3d As Solid3d

        Auge = LiType18.Lasche(GewG, V, R, SG, d1)
        TransformObjFuncs.RotateObjectAboutZ(Auge, PI / 2)

        '''''''''''''''''''''''''''''''''''''''''''''''''
        ' Stift für bmstütz
        Line3d(0).x = 0.0  'Bohrungwert
        ' For example, with J=40, EF=10 and V=15, the pin occupies z -50..-40.
        Line3d(0).y = 0.0  'Bohrungwert
        Line3d(0).z = -J - EF 'Bohrungwert

        Line3d(1) = Line3d(0)
        Line3d(1).z = Line3d(0).z + EF

        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), dAS), Solid3d)  'Bohrungwert
        Auge.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Schlüssel SW24 unbedingt freigängig machen
        Line3d(1).z = Line3d(0).z + EF + (J - V) 'Länge
        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), SW / (Math.nmWurzel(3) / 2)), Solid3d)  'Bohrungwert
        Auge.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()
        '''''''''''''''''''''''''''''''''''''''''''''''
        ' zylinder nun 
        Line3d(1).z = -V 'Länge
        externalSolid3d = CType(Draw3Dobjects.PlaZyl(Line3d(0), Line3d(1), GewG), Solid3d)  'Bohrungwert
        Auge.BooleanOperation(BooleanOperationType.BoolUnite, externalSolid3d)
        externalSolid3d.Dispose()

    End Function

End Module
