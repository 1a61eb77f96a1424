' Builds the AutoCAD 3D solid for a type 12 article and for its coupled variant, uniting
' primitives from PlaZyl, PlaSurProj and LiType11.Li11 with dimensions read from DimDataDb. Li12
' picks the builder from the fourth character of the article: "9" builds an eye plate in
' Li_12_oese, and anything else builds a row of rods in Li_12_haenger. Each result gets xdata
' carrying the current LiEMass. The functions share module-level state rather than parameters:
' LiEMass shrinks as parts are taken off it, mZoffset accumulates vertical offsets, LiKipp chooses
' how the eye is built and placed, and HaengerN hands the rod spacing from Li_12_oese to
' Li_12_haenger. Li12m therefore builds its link before the hanger, and without WithType_71_72
' that link is an eye whose call sets the spacing.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Module LiType12

    ''' <summary>
    ''' A method to add type 12 as ouple object
    ''' </summary>
    Function Li12m(ByVal strLiArtikel As String) As Solid3d
        ' Unites three solids: a link, the hanger rods of strLiArtikel shifted by an offset, and a
        ' second eye built with LiKipp = 1. The link is the type 71 part when WithType_71_72 is
        ' set, otherwise an eye from strArt. mZoffset is reset first because every builder adds to
        ' it.
        mZoffset = 0
        Dim myResult As Solid3d
        Dim dZOffset As Double
        Dim myCoupleLInk As Solid3d = Nothing    'Stange
        Dim myTempPart As Solid3d = Nothing
        Dim BT11 As TYPE11
        Dim BT12_9 As TYPE12_9
        Dim BT71 As TYPE71

        ' The type 11 article takes the third and fourth characters, so 219501 gives "11" & "95" &
        ' "15" = "119515".
        Dim strArt11 As String = "11" & Mid(strLiArtikel, 3, 2) & "15"
        Dim strArt As String
        Dim dblArt As Long = CLng(strLiArtikel)
        Dim dblRingnummer As Long
        ' Keeps the digits third to fifth from the right. For 219501: 219501 - 200000 = 19501,
        ' minus 01 gives 19500, and divided by 100 gives 195. The value 195 picks the 905 eye, and
        ' any other value picks 915.
        dblRingnummer = (dblArt - Int(dblArt / 100000.0#) * 100000.0# - dblArt Mod 100) / 100
        If dblRingnummer = 195 Then
            ''' hanger with fix height for 901 equal not change
            strArt = Left(strLiArtikel, 3) & "905"
        Else
            strArt = Left(strLiArtikel, 3) & "915"
        End If

        ' For 219501 this is "71" & "95" & "6" & (1 + 4) = "719565".
        Dim strArt71 As String = "71" & Mid(strLiArtikel, 3, 2) & "6" & CStr(CInt(Mid(strLiArtikel, 2, 1)) + 4)


        BT11 = DimDataDb.LiDB_GetType11(strArt11)
        BT12_9 = DimDataDb.LiDB_GetType12_9(strArt)
        BT71 = DimDataDb.LiDB_GetType71(strArt71)

        LiKipp = 0   'immer 0 da über Parameter gesteuert
        If WithType_71_72 = True Then
            myCoupleLInk = LiType71.Li71m(strArt71)
        Else
            ' strArt always has "9" as its fourth character, so Li12 routes it to Li_12_oese,
            ' which also sets HaengerN and adds w to mZoffset.
            myCoupleLInk = Li12(strArt)
        End If
        'Stange 1/2

        dZOffset = mZoffset  'wegen li_11
        ' dZOffset is captured before the hanger call because Li_12_haenger adds to mZoffset. The
        ' remaining length loses two eye heights w and the gap y.
        LiEMass = LiEMass - BT12_9.w * 2 - BT12_9.y
        myTempPart = Li12(strLiArtikel)
        If WithType_71_72 = True Then
            ' With the type 71 link, the hanger shift comes from the type 71 and type 11 e values
            ' instead. mZoffset is then rebuilt from that shift and the reduced LiEMass for the
            ' second eye.
            dZOffset = -BT71.e - BT11.e
            mZoffset = dZOffset + LiEMass
        End If
        MoveObject(myTempPart, 0, 0, -dZOffset)
        myCoupleLInk.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
        myTempPart.Dispose()
        'Stange 2/2
        LiKipp = 1  'immer 1 da über Parameter gesteuert
        ' Uses mZoffset as the hanger call left it, so the second eye is offset by the full
        ' accumulated amount.
        dZOffset = mZoffset  'wegen li_11
        myTempPart = Li12(strArt)
        MoveObject(myTempPart, 0, 0, -dZOffset)
        myCoupleLInk.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
        myTempPart.Dispose()

        'Back
        myResult = myCoupleLInk
        myCoupleLInk = Nothing
        myTempPart = Nothing
        ' Left at 0 so a later Li_12_oese call skips the rod stubs and the final move.
        LiKipp = 0
        Li12m = myResult
    End Function

    Function Li12(ByVal strLiArtikel As String) As Solid3d
        ' Only the fourth character decides: "9" means an eye plate, and anything else means a rod
        ' hanger.
        If "9" = Mid(strLiArtikel, 4, 1) Then
            Li12 = Li_12_oese(strLiArtikel)
        Else
            Li12 = Li_12_haenger(strLiArtikel)
        End If
        ' add xdata. 0 = pipestress L<>new from cii bentley startversion 34
        Call AddXdataToLISEGApart(Li12, strLiArtikel, LiEMass, -99999, -99999)
    End Function
    ''' <summary>
    ''' LI-Artikel 12 erzeugen und movieren 
    ''' </summary>
    Function Li_12_haenger(ByVal strLiArtikel As String) As Solid3d
        Dim myTmpHExt(7) As Vector
        Dim n As Integer
        Dim XRoll As Double
        Dim i As Integer
        Dim BT11 As TYPE11

        Dim ptTM As Vector, LitartLiTyp11 As String
        Dim myResult As Solid3d = Nothing
        Dim myTempPart As Solid3d = Nothing

        ' The second character is the rod count i. A non-digit there makes CInt throw.
        i = CInt(Mid(strLiArtikel, 2, 1)) - CInt("0")
        LitartLiTyp11 = "11" & Mid(strLiArtikel, 3, 2) & "15"

        'Hanger
        XRoll = HaengerN

        ' XRoll comes from HaengerN, which only Li_12_oese sets, so the spacing is whatever the
        ' last eye build stored.
        BT11 = DimDataDb.LiDB_GetType11(LitartLiTyp11)

        LiEMass = LiEMass - BT11.x

        ptTM.y = 0
        ptTM.z = -BT11.x
        For n = 0 To i - 1
            ' Centres the i rods on x = 0: i = 1 gives 0, i = 2 gives -X/2 and X/2, and i = 3
            ' gives -X, 0 and X.
            ptTM.x = (((i + 1) Mod 2) * XRoll / 2 - Int(i / 2) * XRoll + n * XRoll)

            myTempPart = LiType11.Li11(LitartLiTyp11)
            MoveObject(myTempPart, ptTM.x, ptTM.y, ptTM.z)
            ' The first rod becomes the result. Later rods are united into it and their temporary
            ' solids are disposed.
            If IsNothing(myResult) Then
                myResult = myTempPart
            Else
                myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
                myTempPart.Dispose()
            End If
        Next n
        'workaround with Zoffset
        ' mZoffset additive !!

        If WithType_71_72 = True Then
            ' LiEMass was already reduced by BT11.x, so the plain branch effectively adds the
            ' length held before the call. The type 71 branch subtracts BT11.O instead.
            mZoffset = mZoffset + LiEMass - BT11.O
        Else
            mZoffset = mZoffset + LiEMass + BT11.x
        End If
        Li_12_haenger = myResult
        myResult = Nothing
        myTempPart = Nothing
    End Function

    ''' <summary>
    '''  LI-Artikel 12 erzeugen und movieren 
    ''' </summary>
    Function Li_12_oese(ByVal strLiArtikel As String) As Solid3d
        ' Builds a plate l by B by s at z = -w with a six-sided overlap on it, plus one cylinder
        ' per rod when LiKipp = 1. Every call adds w to mZoffset and publishes the spacing n in
        ' HaengerN.
        Dim myResult As Solid3d = Nothing
        Dim myTempPart As Solid3d = Nothing

        Dim n, i As Integer
        Dim dblXHang As Double
        Dim myPT(7) As Vector
        Dim BT12_9 As TYPE12_9

        'Stange oder Koppel +---------------------------------+
        BT12_9 = DimDataDb.LiDB_GetType12_9(strLiArtikel)

        myPT(0).x = 0
        myPT(0).y = 0
        myPT(0).z = 0

        i = CInt(Mid(strLiArtikel, 2, 1)) - CInt("0")
        mZoffset = mZoffset + BT12_9.w

        HaengerN = BT12_9.n 'abstand global set

        ' Rod stubs of diameter D2 run from z = -w down by y + 2s. They use the same centring
        ' formula as the hanger rods.
        If LiKipp = 1 Then

            myPT(0).x = 0
            myPT(0).y = 0
            myPT(0).z = -BT12_9.w
            myPT(1) = myPT(0)
            myPT(1).z = myPT(1).z - BT12_9.y - 2 * BT12_9.s  '1.. koppelgroesse
            For n = 0 To i - 1
                dblXHang = (((i + 1) Mod 2) * BT12_9.n / 2 - Int(i / 2) * BT12_9.n + n * BT12_9.n)
                myTempPart = PlaZyl(myPT(0), myPT(1), BT12_9.D2)
                MoveObject(myTempPart, dblXHang, 0, 0)
                If IsNothing(myResult) Then
                    myResult = myTempPart
                Else
                    myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
                    myTempPart.Dispose()
                End If
            Next n
        End If

        myPT(0).x = -BT12_9.l / 2
        myPT(0).y = -BT12_9.B / 2
        myPT(0).z = -BT12_9.w
        myPT(1) = myPT(0)
        myPT(1).x = myPT(1).x + BT12_9.l
        myPT(2) = myPT(1)
        myPT(2).y = myPT(2).y + BT12_9.B
        myPT(3) = myPT(2)
        myPT(3).x = myPT(0).x
        myPT(4) = myPT(0)
        myPT(4).z = myPT(4).z + BT12_9.s
        ' The height is myPT(4).z - myPT(0).z = s, so the plate spans z = -w to -w + s.
        myTempPart = PlaSurProj(4, myPT, myPT(4).z - myPT(0).z)
        If IsNothing(myResult) Then  ' need only if LiKipp =0
            myResult = myTempPart
        Else
            myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
            myTempPart.Dispose()
        End If

        ' Overlap
        myPT(0).x = -BT12_9.B / 2
        ' The outline lies in the xz plane: width B at z = r, widening to l at z = -w + 4s, then
        ' straight down to -w + s. It is extruded s thick, centred on y = 0.
        myPT(0).y = -BT12_9.s / 2
        myPT(0).z = BT12_9.r

        myPT(1).x = -BT12_9.l / 2
        myPT(1).y = -BT12_9.s / 2
        myPT(1).z = -BT12_9.w + 4 * BT12_9.s
        myPT(2) = myPT(1)
        myPT(2).z = myPT(2).z - 3 * BT12_9.s
        myPT(3) = myPT(2)
        myPT(3).x = myPT(3).x + BT12_9.l
        myPT(4) = myPT(1)
        myPT(4).x = myPT(4).x + BT12_9.l
        myPT(5) = myPT(0)
        myPT(5).x = myPT(5).x + BT12_9.B
        myPT(6) = myPT(0)
        myPT(6).y = myPT(6).y + BT12_9.s
        myTempPart = PlaSurProj(6, myPT, myPT(6).y - myPT(0).y)

        ' myResult cannot be Nothing here, since the plate was either assigned to it or united
        ' into it.
        myResult.BooleanOperation(BooleanOperationType.BoolUnite, myTempPart)
        myTempPart.Dispose()
        ' wenn Abbild (liKipp =0) Abbild stehend gedreht
        If LiKipp = 1 Then
            ' For manual insertion the eye is turned half a turn about x and moved down by w + y.
            ' Otherwise it is moved up by w + y.
            If insertPartManual = True Then
                RotateObjectAboutX(myResult, PI)
                MoveObject(myResult, 0, 0, -(BT12_9.w + BT12_9.y))
            Else
                MoveObject(myResult, 0, 0, CDbl(BT12_9.w) + BT12_9.y)
            End If
        End If
        Li_12_oese = myResult
        myResult = Nothing
        myTempPart = Nothing

    End Function

End Module
