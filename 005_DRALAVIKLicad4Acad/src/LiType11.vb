' Builds the type 11 DRALAVIK solid from a dimension record looked up by part number, optionally
' joined to a type 71 part. Li11 reads the record, keeps its e value in the module field
' DimE_Typ11, and unites a projected leg profile, several cylinders and a rectangular block into
' one solid tagged with xdata. Li11m calls Li11 and then reads DimE_Typ11 to lift the type 11
' solid onto the type 71 solid, so Li11 must run first. Li11m also clears the shared mZoffset
' after use.
Imports Autodesk.AutoCAD.DatabaseServices
Friend Module LiType11
    ''' <summary>
    ''' Holds the e value of the most recently built type 11 part; Li11 writes it and Li11m reads it
    ''' right after.
    ''' </summary>
    Private DimE_Typ11 As Double


    '***********************************************************************
    'Introduction   : LiType11m
    'Parameter      : strLiArtikel     -    DRALAVIK part number
    'Return         : soTYP11          -    DRALAVIK part
    'Date of Changes: 2004/03/16, 11/11/2010
    '***********************************************************************
    '
    Public Function Li11m(ByVal strLiArtikel As String) As Solid3d
        Dim returnSoLi As Solid3d = Nothing
        Dim solidType71 As Solid3d = Nothing
        Dim solidType11 As Solid3d = Nothing

        'Add the bracket to type 11
        If WithType_71_72 = True Then
            'read the Sattel Typ 71
            solidType71 = Li71m("71" + Mid(strLiArtikel, 3, 2) + "6" + Mid(strLiArtikel, 6, 1))
            ' The type 71 number above is formed from characters 3 and 4 and character 6 of this
            ' number around a fixed "6", so "112345..." gives "712365". Li11 runs here, before
            ' DimE_Typ11 is read for the lift below.
            solidType11 = Li11(strLiArtikel)

            'moving the part
            TransformObjFuncs.MoveObject(solidType11, 0, 0, mZoffset + DimE_Typ11)
            '-DimE_Typ11 Type11 = 11TTSP0000E0000
            'Stuetzenbacke TYP 71
            solidType71.BooleanOperation(BooleanOperationType.BoolUnite, solidType11)
            ' The union has merged this solid into solidType71, so the separate object is
            ' released.
            solidType11.Dispose()
        Else
            ' Without the bracket option, the plain type 11 solid is returned through the same
            ' variable.
            solidType71 = Li11(strLiArtikel)
        End If

        ' mZoffset is reset in both branches so that a later call does not inherit this offset.
        mZoffset = 0

        returnSoLi = solidType71
        Return returnSoLi

    End Function


    '***********************************************************************
    'Introduction   : LiType11
    'Parameter      : strLiArtikel     -    DRALAVIK part number
    'Return         : soTYP11          -    DRALAVIK part
    '***********************************************************************
    Public Function Li11(ByVal strLiArtikel As String) As Solid3d
        'variables definition
        Dim SolidPart1 As Solid3d
        Dim SolidPart2 As Solid3d
        Dim closedVectList(7) As TypeDefs.Vector

        'DimValue definition 
        Dim knownDimValue As TypeStructs.TYPE11

        'initialisation
        'vector initialization
        closedVectList(0).x = 0.0#
        ' Every dimension below comes from this record, and DimE_Typ11 is stored here for Li11m.
        knownDimValue = GlobalDbVar.DimDataDb.LiDB_GetType11(strLiArtikel)
        DimE_Typ11 = knownDimValue.e

        ' The eight points trace a closed profile in the plane x = -d/2, symmetric about y = 0.
        ' For example, a = 40 puts points 1 and 2 at y = -20 and points 5 and 6 at y = +20, while
        ' l sets the width of the foot at z = x - h.
        closedVectList(0).x = -knownDimValue.d / 2
        closedVectList(0).y = -knownDimValue.x
        closedVectList(0).z = knownDimValue.x

        closedVectList(1).x = closedVectList(0).x
        closedVectList(1).y = -knownDimValue.a / 2
        closedVectList(1).z = -knownDimValue.O

        closedVectList(2) = closedVectList(1)
        closedVectList(2).z = closedVectList(1).z - knownDimValue.P

        closedVectList(3).x = closedVectList(2).x
        closedVectList(3).y = -knownDimValue.l / 2
        closedVectList(3).z = closedVectList(0).z - knownDimValue.h

        closedVectList(4) = closedVectList(3)
        closedVectList(4).y = closedVectList(3).y + knownDimValue.l

        closedVectList(5) = closedVectList(2)
        closedVectList(5).y = closedVectList(2).y + knownDimValue.a

        closedVectList(6) = closedVectList(1)
        closedVectList(6).y = closedVectList(1).y + knownDimValue.a

        closedVectList(7) = closedVectList(0)
        closedVectList(7).y = closedVectList(0).y + 2 * knownDimValue.x

        'Legs
        SolidPart1 = Draw3Dobjects.PlaSurProj(8, closedVectList, knownDimValue.d)

        'Anlaufstutzen
        closedVectList(0).x = 0
        closedVectList(0).y = 0
        closedVectList(0).z = knownDimValue.x - knownDimValue.h
        closedVectList(1) = closedVectList(0)
        closedVectList(1).z = closedVectList(0).z - knownDimValue.F
        ' A cylinder of size DL runs down by F from the underside of the profile at z = x - h.
        SolidPart2 = Draw3Dobjects.PlaZyl(closedVectList(0), closedVectList(1), knownDimValue.DL)

        'Union of the two part
        SolidPart1.BooleanOperation(BooleanOperationType.BoolUnite, SolidPart2)
        SolidPart2.Dispose()

        'Einschnitt
        closedVectList(0).x = -knownDimValue.g / 2
        closedVectList(0).y = -knownDimValue.c / 2
        closedVectList(0).z = knownDimValue.x - knownDimValue.h - knownDimValue.F
        closedVectList(1) = closedVectList(0)
        closedVectList(1).x = closedVectList(1).x + knownDimValue.g

        closedVectList(2) = closedVectList(1)
        closedVectList(2).y = closedVectList(2).y + knownDimValue.c

        closedVectList(3) = closedVectList(2)
        closedVectList(3).x = closedVectList(0).x
        ' The g by c rectangle starts at the lower end of that cylinder and is projected by -t1,
        ' matching the next cylinder's start depth of x - h - F - t1.
        SolidPart2 = Draw3Dobjects.PlaSurProj(4, closedVectList, -knownDimValue.t1)

        SolidPart1.BooleanOperation(BooleanOperationType.BoolUnite, SolidPart2)
        SolidPart2.Dispose()

        'Abdrehung
        closedVectList(0).x = 0
        closedVectList(0).y = 0
        closedVectList(0).z = knownDimValue.x - knownDimValue.h - knownDimValue.F - knownDimValue.t1
        closedVectList(1) = closedVectList(0)
        ' The lower cylinder ends at -LiEMass - x, so its length follows the global LiEMass rather
        ' than the record.
        closedVectList(1).z = -GlobalVars.LiEMass - knownDimValue.x
        SolidPart2 = Draw3Dobjects.PlaZyl(closedVectList(0), closedVectList(1), knownDimValue.DL1)

        SolidPart1.BooleanOperation(BooleanOperationType.BoolUnite, SolidPart2)
        SolidPart2.Dispose()


        closedVectList(0).x = 0
        closedVectList(0).y = -knownDimValue.z / 2
        closedVectList(0).z = knownDimValue.x - knownDimValue.h
        closedVectList(1) = closedVectList(0)
        closedVectList(1).z = closedVectList(0).z - knownDimValue.F - 2 * knownDimValue.t1
        ' Two cylinders of size m, at y = -z/2 and y = +z/2, each reach down F + 2·t1 from z = x -
        ' h, and both are united into the part.
        SolidPart2 = Draw3Dobjects.PlaZyl(closedVectList(0), closedVectList(1), knownDimValue.m)
        SolidPart1.BooleanOperation(BooleanOperationType.BoolUnite, SolidPart2)
        SolidPart2.Dispose()

        'Bohrung vorne
        closedVectList(0).x = 0
        closedVectList(0).y = knownDimValue.z / 2
        closedVectList(0).z = knownDimValue.x - knownDimValue.h
        closedVectList(1) = closedVectList(0)
        closedVectList(1).z = closedVectList(0).z - knownDimValue.F - 2 * knownDimValue.t1
        SolidPart2 = Draw3Dobjects.PlaZyl(closedVectList(0), closedVectList(1), knownDimValue.m)
        SolidPart1.BooleanOperation(BooleanOperationType.BoolUnite, SolidPart2)
        ' The xdata carries the part number and LiEMass. It is attached after the last union, so
        ' it sits on the final solid.
        xDataFuncs.AddXdataToLISEGApart(SolidPart1, strLiArtikel, GlobalVars.LiEMass, -99999, -99999)
        SolidPart2.Dispose()
        Li11 = SolidPart1

    End Function

End Module
