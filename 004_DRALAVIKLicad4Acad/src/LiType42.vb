' Builds solids for type 42 articles and for a concrete insert point. Li42 routes an article code
' to one of three builders and attaches article xdata to the result. Li__IP is a separate entry
' that only draws a cylinder along x and adds no xdata. Each builder reads its dimension record
' and, when insertPartManual is set, resets the module-level LiDreh90 to 0 and sets LiRohrDM,
' which sizes every pipe-related coordinate. The profile builders chain lines end to end, turn the
' closed loop into a solid with PlaSurProjFromFaceDef, and unite further pieces into it, disposing
' each helper afterwards.
Imports Autodesk
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime


Module LiType42

#Region "Li 42"

    ''' <summary>
    ''' create concrete insert point
    ''' </summary>
    ''' <param name="strLiArtikel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Li__IP(strLiArtikel As String) As Solid3d
        Dim TYPE__IP       As TypeStructs.TYPE__IP
        Dim xyz(2)              As TypeDefs.Vector
        Dim objSol      As Solid3d
        TYPE__IP = DimDataDb.LiDB_GetType__IP(strLiArtikel)

        ' The pipe size has three sources. Manual insertion always looks it up from the clamp
        ' number. Otherwise, a value below 1 in magnitude is treated as not yet read and is also
        ' looked up. Any other value is kept as already set from the pipe.
        If insertPartManual Then
            ' define pipe size and dreh90
            LiDreh90 = 0
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        ElseIf Math.Abs(LiRohrDM) < 1 Then
            'catch if the variable was not read before
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        Else
            ' pipe size defined from the pipe itself  
        End If


        ' This is a cylinder along x from -b/2 to b/2 through the origin, with LiRohrDM as its
        ' size argument.
        xyz(0).x = -TYPE__IP.b / 2
        xyz(0).y = 0
        xyz(0).z = 0

        xyz(1).x = -xyz(0).x
        xyz(1).y = xyz(0).y
        xyz(1).z = xyz(0).z

        objSol = draw3dobjects.PlaZyl(xyz(0), xyz(1), LiRohrDM)

        Li__IP = objSol

    End Function

    ''' <summary>
    ''' dispatches the type 42 device
    ''' </summary>
    ''' <param name="strLiArtikel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Li42(strLiArtikel As String) As Solid3d

        ' The order matters: "00" at characters 3–4 wins over "17" at characters 5–6 (Mid is
        ' 1-based), so a code matching both goes to Li_42_00, and any other code goes to
        ' Li_42standard.
        If Mid(strLiArtikel, 3, 2) = "00" Then
            Li42 = Li_42_00(strLiArtikel)
        ElseIf Mid(strLiArtikel, 5, 2) = "17" Then
            Li42 = Li_42_17(strLiArtikel)
        Else
            Li42 = Li_42standard(strLiArtikel)
        End If

        ' Xdata is attached here for all three branches; none of the builders adds it.
        Call xDataFuncs.AddXdataToLISEGApart(Li42, strLiArtikel, -99999, -99999, -99999)

    End Function

    ''' <summary>
    ''' draw a valve ball connections
    ''' </summary>
    ''' <param name="strLiArtikel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Li_42_00(strLiArtikel As String) As Solid3d
        Dim TYPE4200                  As TypeStructs.TYPE4200
        Dim xyz(2)                  As TypeDefs.Vector
        Dim objSol          As Solid3d
        TYPE4200 = DimDataDb.LiDB_GetType4200(strLiArtikel)

        If insertPartManual Then
            ' define pipe size and dreh90
            LiDreh90 = 0
            ' Manual insertion uses the fixed size 323.9 instead of a clamp lookup; otherwise
            ' LiRohrDM keeps its current value.
            LiRohrDM = 323.9
        End If


        ' This is the same cylinder shape as in Li__IP, along x over the record's B.
        xyz(0).x = -TYPE4200.B / 2
        xyz(0).y = 0
        xyz(0).z = 0

        xyz(1).x = -xyz(0).x
        xyz(1).y = xyz(0).y
        xyz(1).z = xyz(0).z

        objSol = draw3dobjects.PlaZyl(xyz(0), xyz(1), LiRohrDM)

        Li_42_00 = objSol

    End Function


    ''' <summary>
    ''' 'Quersteg FL
    ''' </summary>
    ''' <param name="strLiArtikel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Li_42_17(strLiArtikel As String) As Solid3d
        Dim TYPE42_17                   As TypeStructs.TYPE42_17
        Dim xyz(15)                 As TypeDefs.Vector
        Dim li(11)                  As Entity
        Dim objSol, temp        As Solid3d
        TYPE42_17 = DimDataDb.LiDB_GetType42_17(strLiArtikel)


        If insertPartManual Then
            ' define pipe size and dreh90
            LiDreh90 = 0
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If

        Dim tan, sin As Double
        With TYPE42_17
            ' F is raised by 10 in this local copy of the record, so every later F in this
            ' function includes the extra 10.
            .F = .F + 10.0
            'calculate phi
            tan = .F - 0.5 * .g 'think as x
            sin = Math.Atan2((0.5 * LiRohrDM + .s - 0.5 * .a), tan)
            tan = .s * Math.Sin(sin)
        End With


        ' init the array line draw from bottom to top
        '                ----------------------------
        '                ____________    
        '               |            |          P
        '               |            |          Ø
        '            .a |        L_  |          L
        '               |           |          A
        '               |____________|          .
        '                ----------------------------


        xyz(0).x = -TYPE42_17.a / 2
        ' Every point of this profile keeps x = -a/2. Writing Z0 for -e + B - s - F, the start is
        ' y = -(0.5·LiRohrDM + 2s), z = Z0 - 1.5g.
        xyz(0).y = -(0.5 * LiRohrDM + 2 * TYPE42_17.s)
        xyz(0).z = -TYPE42_17.e + TYPE42_17.B - TYPE42_17.s - TYPE42_17.F - TYPE42_17.g - 0.5 * TYPE42_17.g
        xyz(1).x = xyz(0).x
        xyz(1).y = xyz(0).y
        xyz(1).z = xyz(0).z + 2 * TYPE42_17.g + tan
        ' Each following segment starts at the previous end, because xyz(0) takes over xyz(1)
        ' before xyz(1) is moved.
        li(0) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")


        '                ----------------------------
        '                ____________    
        '               |            |          
        '               |            |          
        '            .a |            |    
        '               |            | \        
        '               |____________|_ \_

        xyz(0) = xyz(1)
        ' The outer top runs at z = -e + B and is widened by tan beyond ±0.5·a on both sides.
        xyz(1).y = -0.5 * TYPE42_17.a - tan
        xyz(1).z = -TYPE42_17.e + TYPE42_17.B
        li(1) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")


        '                ----------------------------
        '                ____________    
        '               |            |          
        '               |            |          
        '            .a |            |    
        '               |            |          
        '               |____________|_/-.F

        xyz(0) = xyz(1)
        xyz(1).y = 0.5 * TYPE42_17.a + tan
        li(2) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")

        ' Punkt 1 der Abwinklung
        xyz(0) = xyz(1)
        xyz(1).y = 0.5 * LiRohrDM + 2 * TYPE42_17.s
        ' The +y side mirrors the -y side. The profile goes out to y = 0.5·LiRohrDM + 2s, drops
        ' down a tab of height 2g + tan to Z0 - 1.5g, steps s inward, and rises 2g back to Z0 +
        ' 0.5g.
        xyz(1).z = -TYPE42_17.e + TYPE42_17.B - TYPE42_17.s - TYPE42_17.F + 0.5 * TYPE42_17.g + tan

        li(3) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")


        ' Punkt 2 der Abwinklung
        xyz(0) = xyz(1)
        xyz(1).z = xyz(1).z - 2 * TYPE42_17.g - tan

        li(4) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")

        '                ----------------------------
        '                ____________   :_______   
        '               |_           :________ |
        '               |/          P:ØL_______ |
        '            .a |           :          |_
        '               |           :          |
        '               |____________________  |
        '                ----------------------------

        xyz(0) = xyz(1)
        xyz(1).y = xyz(1).y - TYPE42_17.s
        li(5) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")


        '                ----------------------------
        '                ____________   :_______   
        '               |_           :________ |
        '               |/          P:ØL_______ |
        '            .a |           :          |_
        '               |           :          |
        '               |____________/_________|/
        '                ----------------------------
        xyz(0) = xyz(1)
        xyz(1).z = xyz(1).z + 2 * TYPE42_17.g
        li(6) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")


        '                ----------------------------
        '                ____________   :_        
        '               |_           :/ |      :_

        xyz(0) = xyz(1)
        xyz(1).y = 0.5 * TYPE42_17.a
        ' The inner top at z = -e + B - s lies s below the outer top, so the strip is s thick
        ' there.
        xyz(1).z = -TYPE42_17.e + TYPE42_17.B - TYPE42_17.s
        li(7) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")

        '                ----------------------------
        '                ____________   :_        
        '               |_           :/ |      

        xyz(0) = xyz(1)
        xyz(1).y = -0.5 * TYPE42_17.a
        li(8) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")


        ' Punkt 2 der Abwinklung
        xyz(0) = xyz(1)
        ' Back on the -y side, at y = -0.5·LiRohrDM - s, the steps repeat. After li(11) the point
        ' is again (-(0.5·LiRohrDM + 2s), Z0 - 1.5g), so the twelve lines close the loop.
        xyz(1).y = -0.5 * LiRohrDM - TYPE42_17.s
        xyz(1).z = -TYPE42_17.e + TYPE42_17.B - TYPE42_17.s - TYPE42_17.F + 0.5 * TYPE42_17.g
        li(9) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")

        ' Punkt 1 der Abwinklung
        xyz(0) = xyz(1)
        xyz(1).z = xyz(1).z - 2 * TYPE42_17.g
        li(10) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")


        ' -------------------------------------------------
        xyz(0) = xyz(1)
        xyz(1).y = xyz(1).y - TYPE42_17.s

        li(11) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")

        objSol = draw3dobjects.PlaSurProjFromFaceDef(li, TYPE42_17.a, "YZ")

        Dim li2(7) As Entity

        '--------------------------------------------------------------------
        ' cut this contour out

        '                ----------------------------
        '                 _____________  
        '                |        _____|___
        '                |       /         \
        '                |      |     P     |
        '                |      |     Ø     |
        '                |      |___________|
        '                |__________________|
        '                |          
        '                ----------------------------

        xyz(0).x = -TYPE42_17.a / 2
        ' The second loop also lies at x = -a/2. It has two legs of width s, from y =
        ' ±0.5·LiRohrDM outward, each reaching from z = -e up to Z0 + 0.5g.
        xyz(0).y = -0.5 * LiRohrDM - TYPE42_17.s
        xyz(0).z = -TYPE42_17.e
        xyz(1) = xyz(0)
        xyz(1).z = -TYPE42_17.e + TYPE42_17.B - TYPE42_17.s - TYPE42_17.F + 0.5 * TYPE42_17.g
        li2(0) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")


        xyz(0) = xyz(1)
        xyz(1).y = xyz(1).y + TYPE42_17.s
        li2(1) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")


        xyz(0) = xyz(1)
        xyz(1).z = -TYPE42_17.e
        li2(2) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")


        xyz(3).x = xyz(0).x
        xyz(3).y = 0
        xyz(3).z = -TYPE42_17.e
        ' 4 / 2 * Math.PI is 2π, so this arc and li2(7) both span π to 2π around (x, 0, -e). Their
        ' radii, 0.5·LiRohrDM and 0.5·LiRohrDM + s, match the inner and outer faces of the legs at
        ' z = -e.
        li2(3) = draw2dFuncs.CreateArc(xyz(3), 0.5 * LiRohrDM, Math.PI, 4 / 2 * Math.PI, "X")


        '                ----------------------------
        '
        '                      __
        '                     /  \
        '                    |    |
        '                    |    |
        '                    |    |
        '======================\__/~~~~~~~~~~~~~~~~~~~
        '====================================
        xyz(2) = xyz(0)

        ' xyz(2) holds the top of the -y leg, (-0.5·LiRohrDM, Z0 + 0.5g), and xyz(1) holds its
        ' bottom at -e. Setting y to +0.5·LiRohrDM on both gives the mirrored +y leg, drawn from
        ' bottom to top.
        xyz(0) = xyz(1)
        xyz(0).y = 0.5 * LiRohrDM
        xyz(1) = xyz(2)
        xyz(1).y = xyz(0).y
        li2(4) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")

        xyz(0) = xyz(1)
        xyz(1).y = xyz(1).y + TYPE42_17.s
        li2(5) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")

        xyz(0) = xyz(1)
        xyz(1).z = -TYPE42_17.e
        li2(6) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")

        li2(7) = draw2dFuncs.CreateArc(xyz(3), 0.5 * LiRohrDM + TYPE42_17.s, Math.PI, 4 / 2 * Math.PI, "X")

        ' This loop also gets depth a, and its solid is united into the main one before the helper
        ' is disposed.
        temp = draw3dobjects.PlaSurProjFromFaceDef(li2, TYPE42_17.a, "YZ")

        ' objects
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, temp)
        temp.Dispose()

        '----------------------------------------------

        ' create stift 
        xyz(0).x = 0
        xyz(0).y = -0.5 * LiRohrDM - 2 * TYPE42_17.s - 1.5 * TYPE42_17.g
        ' The pin runs along y at x = 0 and z = Z0 - 0.5g, the middle of the 2g tabs between Z0 -
        ' 1.5g and Z0 + 0.5g. It sticks out 1.5g past the outer faces at ±(0.5·LiRohrDM + 2s), and
        ' g is its size argument.
        xyz(0).z = -TYPE42_17.e + TYPE42_17.B - TYPE42_17.s - TYPE42_17.F - 0.5 * TYPE42_17.g

        xyz(1).x = xyz(0).x
        xyz(1).y = 0.5 * LiRohrDM + 2 * TYPE42_17.s + 1.5 * TYPE42_17.g
        xyz(1).z = xyz(0).z

        temp = draw3dobjects.PlaZyl(xyz(0), xyz(1), TYPE42_17.g)
        ' objects
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, temp)
        temp.Dispose()

        Li_42_17 = objSol

    End Function


    ''' <summary>
    '''standard
    ''' </summary>
    ''' <param name="strLiArtikel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Li_42standard(strLiArtikel As String) As Solid3d
        Dim TYPE42                          As TypeStructs.TYPE42
        Dim xyz(15)                 As TypeDefs.Vector
        Dim li(7)                   As Entity
        Dim li3d(2)                     As Double
        Dim li3d1(2)                    As Double
        Dim li3d2(2)                    As Double
        Dim objSol              As Solid3d
        Dim objHlp             As Solid3d

        objSol = Nothing


        '================ seitliche Bleche ==================
        TYPE42 = DimDataDb.LiDB_GetType42(strLiArtikel)
        '

        If insertPartManual Then
            ' define pipe size and dreh90
            LiDreh90 = 0
            LiRohrDM = DimDataDb.GetLiRohrDMFromClampNo(strLiArtikel)
        End If

        'calculate OESI82AT

        Dim alpha1, alpha2 As Double
        Dim abstd1, abstd2 As Double

        '----------------------------------------------------
        alpha1 = Math.Asin(TYPE42.F / LiRohrDM)
        abstd1 = LiRohrDM / 2 * Math.Cos(alpha1)
        'z.B.:    ùê¥ùêµùëá = (414.2 / 2)*(COS(ASIN(59.3 / 414.2))) = 201.18

        '----------------------------------------------------
        alpha2 = Math.Asin((TYPE42.F + 2 * TYPE42.s) / (LiRohrDM + 2 * TYPE42.s))
        abstd2 = (LiRohrDM / 2 + TYPE42.s) * Math.Cos(alpha2)
        ' z.B.: ùê¥ùêµùëá = (414.2 / 2 + 5)*(COS(ASIN((59.3 + 2 * 5) / (414.2 + 2 * 5)))) = 206.38

        xyz(10).x = -TYPE42.B / 2
        xyz(10).y = 0
        xyz(10).z = -TYPE42.e
        ' der Punkt muss vom Stempel vorgegeben werden.

        '                ----------------------------
        '
        '                ****************************
        '               0_-------------------------
        '              2|_|--------------------------
        '                                  |1
        '                |                 |---
        '                |-----------------| \
        '                |                 |  \
        '                |                 |  -\_
        '                |                 | 7 (--)
        '======================\__/~~~~~~~~~~~~~~~~~~~
        '2
        '           ______|3    |
        '                \-4     | 5 I--* 6
        '                 \      |----\
        '====================================

        '------------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------------
        'Punkt 10' Mittelpunkt
        xyz(11) = xyz(10)
        xyz(11).x = TYPE42.B / 2
        'Punkt 11 am Trageflügel
        '------------------------------------------------------------------------------------------------
        'Punkt 0 im Uhrzeigersinn - aussen
        xyz(0).x = xyz(10).x
        ' The strip starts at the top, z = c, between y = -F/2 - s and -F/2, so it is s thick.
        xyz(0).y = -TYPE42.F / 2 - TYPE42.s
        xyz(0).z = TYPE42.c

        'Punkt 1 im Uhrzeigersinn - aussen
        xyz(1) = xyz(0)
        xyz(1).y = xyz(1).y + TYPE42.s
        li(0) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")

        xyz(0) = xyz(1)
        ' The inner line stops at z = -e + abstd1, where the arc of radius 0.5·LiRohrDM begins.
        xyz(1).z = xyz(10).z + abstd1
        li(1) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")

        'Radius
        li(2) = draw2dFuncs.CreateArc(xyz(10), 0.5 * LiRohrDM, Math.PI / 2 + alpha1, 3 * Math.PI / 2 - alpha1, "X")


        ' Read as radius times (cos, sin), the angle π/2 + alpha1 gives (-F/2, abstd1) and 3π/2 -
        ' alpha1 gives (-F/2, -abstd1), the two ends of the inner lines. xyz(0) keeps x and y and
        ' moves to the lower end at -e - abstd1.
        xyz(0).z = -TYPE42.e - abstd1
        xyz(1) = xyz(0)
        ' xyz(10).z - e - c evaluates to -2e - c, the lowest point of the strip, where li(4) steps
        ' s outward.
        xyz(1).z = xyz(10).z - TYPE42.e - TYPE42.c
        li(3) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")

        ' Punkt 1 der Abwinklung
        xyz(0) = xyz(1)
        xyz(1).y = xyz(1).y - TYPE42.s
        li(4) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")

        xyz(0) = xyz(1)
        xyz(1).z = xyz(10).z - abstd2
        li(5) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")

        ' The outer arc on radius 0.5·LiRohrDM + s uses alpha2 in the same way, so its ends at
        ' (-F/2 - s, ±abstd2) meet the outer lines. li(7) then climbs back to z = c and ends at
        ' the first point.
        li(6) = draw2dFuncs.CreateArc(xyz(10), 0.5 * LiRohrDM + TYPE42.s, Math.PI / 2 + alpha2, 3 * Math.PI / 2 - alpha2, "X")

        xyz(0) = xyz(1)
        xyz(0).z = xyz(10).z + abstd2
        xyz(1).z = TYPE42.c
        li(7) = draw2dFuncs.CreateLine(xyz(0), xyz(1), "X")


        ' The eight entities are given depth B.
        objSol = draw3dobjects.PlaSurProjFromFaceDef(li, TYPE42.B, "YZ")

        '--------------------------------------------------------------------
        ' schiene mit 5 ausschneiden

        objHlp = objSol.Clone()
        ' A half-turn about Z maps (x, y) to (-x, -y), so the copy places a matching strip on the
        ' +y side, and the union joins both halves.
        RotateObjectAboutZ(objHlp, Math.PI)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHlp)
        objHlp.Dispose()

        ' Prepare name of temp object to cut
        '                ----------------------------
        '
        '                ****************************
        '               0_-------------------------
        '              2|_|--------------------------
        '                                  |1
        '                |                 |
        '                |-----------------| \
        '                |                 |  \
        '                |                 |  -\_
        '                |                 | 7 (--)|
        '======================\__/~~~~~~~~~~~~~~~|~~~~~~~
        '2
        '               |    |e=c   |------------e---------|
        '               |    |
        '               |----|       ______|       |     /
        '  F1=2.5*F     |    |F2=3/2F    \--|---|-----\
        '============================================================

        xyz(0).x = 0
        ' Two cylinders run along y, each 4F long from y = -2F to 2F and sized D2, one at z = 0
        ' and one at z = -2e. Each is united and its helper disposed.
        xyz(0).y = -2 * TYPE42.F
        xyz(0).z = 0
        xyz(1) = xyz(0)
        xyz(1).y = xyz(0).y + 4 * TYPE42.F

        objHlp = draw3dobjects.PlaZyl(xyz(0), xyz(1), TYPE42.D2)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHlp)
        objHlp.Dispose()

        ' Prepare name of temp object to cut
        '                ----------------------------
        '
        '                ****************************
        '              0-------------------------- | 8
        '              2-------------------------  (4.9.e)
        '                                  |1
        '                |                 |
        '                |-----------------| \
        '                |                 |  \
        '                |                 |  -\_
        '                |                 | 7 (-4.9.c--)|
        '======================\__9/~~~~~~~~~~~~~~~|~~~~~~~
        '2
        '               |    |     |------------e--10-----|
        '               |    |
        '               |----|       ______|       |     /
        '  F1=2.5*F     |    |       \_____|_______|____
        '============================================================


        xyz(0).x = 0
        xyz(0).y = -2 * TYPE42.F
        xyz(0).z = -2 * TYPE42.e
        xyz(1) = xyz(0)
        xyz(1).y = xyz(0).y + 4 * TYPE42.F

        objHlp = draw3dobjects.PlaZyl(xyz(0), xyz(1), TYPE42.D2)
        objSol.BooleanOperation(BooleanOperationType.BoolUnite, objHlp)
        objHlp.Dispose()

        Li_42standard = objSol

    End Function

#End Region

End Module
