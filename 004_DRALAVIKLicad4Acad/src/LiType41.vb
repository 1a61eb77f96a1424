' Builds the solid for type 41 articles. Li41 picks one of two builders from the sixth character
' of the article code and attaches article xdata to whatever comes back. Both builders read their
' dimension record, lay a closed loop of lines and arcs in the plane y = -t/2, and pass it with
' thickness t to PlaSurProjFromFaceDef. Li41_1 closes a rectangular base with one arc centred on x
' = 0. Li41_3 joins two arcs, one around the origin and one around a computed centre, then moves
' the solid so that this centre lands at x = 0, z = 0.
Imports Autodesk
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime


Module LiType41

#Region "Li 41"

    ''' <summary>
    ''' dispatches the type 41 device
    ''' </summary>
    ''' <param name="strLiArtikel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Li41(strLiArtikel As String) As Solid3d

        ' Mid is 1-based and the result is compared as text, so a sixth character of 0, 1 or 2
        ' selects Li41_1, and 3 or higher selects Li41_3.
        If Mid(strLiArtikel, 6, 1) < "3" Then
            Li41 = Li41_1(strLiArtikel)
        Else
            Li41 = Li41_3(strLiArtikel)
        End If

        ' Xdata is added here, once, for both branches; neither builder adds any itself.
        Call xDataFuncs.AddXdataToLISEGApart(Li41, strLiArtikel, -99999, -99999, -99999)

    End Function


    ''' <summary>
    ''' Schwerlasttragkonsole
    ''' </summary>
    ''' <param name="strLiArtikel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Li41_1(strLiArtikel As String) As Solid3d
        Dim TYPE41_1               As TypeStructs.TYPE41_1
        Dim winkel          As Double
        Dim xyz(9 + 6)      As TypeDefs.Vector
        Dim li(6 - 1)       As Entity                   ' Array Draht(48,47)
        Dim li3d(2)         As Double
        Dim ii                      As Integer

        ii = 6
        TYPE41_1 = DimDataDb.LiDB_GetType41_1(strLiArtikel)

        '================ seitliche Bleche ==================

        ' inputs


        xyz(2).x = -TYPE41_1.a / 2  '------ left point of front panel
        ' Points 1 to 4 form a base of width a, from z = -h up by g, symmetric about x = 0, all in
        ' the plane y = -t/2.
        xyz(2).y = -TYPE41_1.t / 2
        xyz(2).z = -TYPE41_1.h

        xyz(3) = xyz(2)
        xyz(3).x = xyz(3).x + TYPE41_1.a '------ right point

        xyz(1) = xyz(2)
        xyz(1).z = xyz(1).z + TYPE41_1.g

        xyz(4) = xyz(3)
        xyz(4).z = xyz(4).z + TYPE41_1.g

        xyz(10).x = 0   '------ center of arc
        xyz(10).y = xyz(2).y
        ' The arc centre lies on x = 0 at c - r, so the top of the arc's circle reaches z = c.
        xyz(10).z = TYPE41_1.c - TYPE41_1.r


        ' calc_schnittpunkte gets xyz(1)'s x and z, the centre and r, and writes two candidates
        ' into xyz(8) and xyz(9); the one with the smaller x becomes xyz(0). Only x and z are
        ' written, so y is copied from xyz(1) to keep the point in the profile plane.
        calc_schnittpunkte(xyz(1).x, xyz(1).z, xyz(10).x, xyz(10).z, TYPE41_1.r,
                                 xyz(8).x, xyz(9).x, xyz(8).z, xyz(9).z)
        If (xyz(8).x < xyz(9).x) Then
            xyz(0) = xyz(8)
            xyz(0).y = xyz(1).y
        Else
            xyz(0) = xyz(9)
            xyz(0).y = xyz(1).y
        End If


        ' Same step for xyz(4), keeping the candidate with the larger x as xyz(5). Because xyz(1)
        ' and xyz(4) mirror each other about x = 0, where the centre also lies, xyz(0) and xyz(5)
        ' mirror each other too.
        calc_schnittpunkte(xyz(4).x, xyz(4).z, xyz(10).x, xyz(10).z, TYPE41_1.r,
                                 xyz(8).x, xyz(9).x, xyz(8).z, xyz(9).z)
        If (xyz(8).x > xyz(9).x) Then
            xyz(5) = xyz(8)
            xyz(5).y = xyz(1).y
        Else
            xyz(5) = xyz(9)
            xyz(5).y = xyz(1).y
        End If

        ' create the array of lines
        For i = 0 To ii - 1 - 1

            ' The loop runs i = 0 to 4, giving five chained lines xyz(0)→1→2→3→4→5, and the arc in
            ' li(5) closes the loop from xyz(5) back to xyz(0).
            li(i) = Draw2dFuncs.CreateLine(xyz(i), xyz(i + 1), "Y")

        Next

        ' winkel is the angle of xyz(5) above the centre, and sweeping from winkel to π - winkel
        ' reaches its mirror point xyz(0). For example, if xyz(5) lies r/2 above the centre,
        ' winkel is π/6 and the arc spans 30° to 150°.
        winkel = Math.Asin((xyz(5).z - xyz(10).z) / TYPE41_1.r)
        li(6 - 1) = Draw2dFuncs.CreateArc(xyz(10), TYPE41_1.r, winkel, Math.PI - winkel, "Y")

        ' Draw object
        Li41_1 = draw3dobjects.PlaSurProjFromFaceDef(li, TYPE41_1.t, "XZ")

    End Function


    ''' <summary>
    ''' Schwerlasttragkonsole
    ''' </summary>
    ''' <param name="strLiArtikel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Li41_3(strLiArtikel As String) As Solid3d
        Dim TYPE41_3     As TypeStructs.TYPE41_3
        Dim arcObj          As Arc
        Dim winkel          As Double
        Dim xyz(15)       As TypeDefs.Vector
        Dim li(4)           As Entity                ' Array Draht(48,47)
        Dim li3d(2)         As Double

        TYPE41_3 = DimDataDb.LiDB_GetType41_3(strLiArtikel)

        ' a1 and a2 arrive in degrees and are turned into radians in place, so every later use is
        ' in radians.
        TYPE41_3.a1 = TYPE41_3.a1 * Math.PI / 180
        TYPE41_3.a2 = TYPE41_3.a2 * Math.PI / 180

        '================ seitliche Bleche ==================

        'Punkt 1 im Uhrzeigersinn
        xyz(1).x = TYPE41_3.RA * Math.Cos(Math.PI - TYPE41_3.a1)
        ' Points 1 and 2 lie on the circle of radius RA around the origin, at angles π - a1 and π
        ' - a2; point 5 lies 10 further out on the same ray as point 1.
        xyz(1).y = -TYPE41_3.t / 2
        xyz(1).z = TYPE41_3.RA * Math.Sin(Math.PI - TYPE41_3.a1)
        xyz(6) = xyz(1)
        ' Punkt 2 im Uhrzeigersinn
        xyz(2).x = TYPE41_3.RA * Math.Cos(Math.PI - TYPE41_3.a2)
        xyz(2).y = xyz(2 - 1).y
        xyz(2).z = TYPE41_3.RA * Math.Sin(Math.PI - TYPE41_3.a2)

        ' Punkt 5 im Uhrzeigersinn
        xyz(5).x = (TYPE41_3.RA + 10) * Math.Cos(Math.PI - TYPE41_3.a1)
        xyz(5).y = xyz(2).y
        xyz(5).z = (TYPE41_3.RA + 10) * Math.Sin(Math.PI - TYPE41_3.a1)

        'Mittelpunkt für rechten Bogen
        xyz(10).x = -TYPE41_3.r
        xyz(10).y = xyz(2).y
        ' This is the centre of the second arc, at x = -r and z = r + e + g; the finished solid is
        ' later shifted by minus these values.
        xyz(10).z = TYPE41_3.r + TYPE41_3.e + TYPE41_3.g  '451.3-43; C => e_ist

        ' The candidate with the smaller x, from xyz(5)'s coordinates against the radius R1
        ' circle, becomes xyz(4), with y restored because only x and z are written.
        calc_schnittpunkte(xyz(5).x, xyz(5).z, xyz(10).x, xyz(10).z, TYPE41_3.R1,
                                           xyz(8).x, xyz(9).x, xyz(8).z, xyz(9).z)
        If (xyz(8).x < xyz(9).x) Then
            xyz(4) = xyz(8)
            xyz(4).y = xyz(1).y
        Else
            xyz(4) = xyz(9)
            xyz(4).y = xyz(1).y
        End If


        ' Likewise, starting from xyz(2), the candidate with the larger x becomes xyz(3).
        calc_schnittpunkte(xyz(2).x, xyz(2).z, xyz(10).x, xyz(10).z, TYPE41_3.R1,
                                 xyz(8).x, xyz(9).x, xyz(8).z, xyz(9).z)
        If (xyz(8).x > xyz(9).x) Then
            xyz(3) = xyz(8)
            xyz(3).y = xyz(1).y
        Else
            xyz(3) = xyz(9)
            xyz(3).y = xyz(1).y
        End If


        winkel = Math.Asin((xyz(3).z - xyz(10).z) / TYPE41_3.R1)

        'erzeuge rechten Bogen
        arcObj = Draw2dFuncs.CreateArc(xyz(10), TYPE41_3.R1, winkel, Math.PI - (winkel * 2), "-Y")
        li(0) = arcObj
        ' xyz(3) and xyz(4) are replaced by the arc's own start and end points, so the lines drawn
        ' to them meet the arc exactly, whatever end angle was produced.
        xyz(3).x = arcObj.StartPoint.X
        xyz(3).y = arcObj.StartPoint.Y
        xyz(3).z = arcObj.StartPoint.Z

        xyz(4).x = arcObj.EndPoint.X
        xyz(4).y = arcObj.EndPoint.Y
        xyz(4).z = arcObj.EndPoint.Z

        'Mittelpunkt für linken Bogen


        winkel = Math.PI - TYPE41_3.a1

        'linker Bogen
        xyz(0).x = 0
        xyz(0).y = xyz(1).y
        xyz(0).z = 0

        ' The left arc on radius RA runs from π - a2 to π - a1, and its end points replace xyz(2)
        ' and xyz(1) so the lines join it without gaps.
        arcObj = Draw2dFuncs.CreateArc(xyz(0), TYPE41_3.RA, Math.PI - TYPE41_3.a2, Math.PI - TYPE41_3.a1, "-Y")
        li(3) = arcObj
        xyz(2).x = arcObj.StartPoint.X
        xyz(2).y = arcObj.StartPoint.Y
        xyz(2).z = arcObj.StartPoint.Z

        xyz(1).x = arcObj.EndPoint.X
        xyz(1).y = arcObj.EndPoint.Y
        xyz(1).z = arcObj.EndPoint.Z

        ' obere Linie linker Bogen
        li(1) = Draw2dFuncs.CreateLine(xyz(4), xyz(5), "X")

        li(2) = Draw2dFuncs.CreateLine(xyz(5), xyz(1), "X")
        li(4) = Draw2dFuncs.CreateLine(xyz(2), xyz(3), "X")

        'erzeuge Endlement
        Dim rv As Solid3d
        ' The solid is then shifted by (-xyz(10).x, 0, -xyz(10).z), which puts the right arc's
        ' centre at x = 0, z = 0; for example, r 100, e 20 and g 10 give a centre of (-100, 130)
        ' and a shift of (100, -130).
        rv = Draw3Dobjects.PlaSurProjFromFaceDef(li, TYPE41_3.t, "YZ")

        ' objects
        MoveObject(rv, -xyz(10).x, 0, -xyz(10).z)
        Li41_3 = rv

    End Function

#End Region

End Module
