' Builds AutoCAD Solid3d bodies from simple profiles. A closed outline of curves or points becomes
' a Region through Region.CreateFromCurves, and the first resulting region is extruded or
' revolved. The cylinder and cone builders instead create the body along Z at the origin, align
' that axis with the start-to-end direction through GetAlignZMatrix, and shift it to the start
' point with MoveObject. Each builder disposes its temporary curves, collections and regions
' before returning. The caller owns the returned solid, which is not added to any database here.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module Draw3Dobjects
    ''' <summary>
    ''' Joins the given curves into one region and extrudes it by dicke. The input entities are
    ''' disposed in Finally whether or not the extrusion succeeds, so callers must not use them
    ''' afterwards.
    ''' </summary>
    Public Function PlaSurProjFromFaceDef(ByVal entity() As Entity, ByVal dicke As Double, Optional ByVal FacePlane As String = "YZ") As Object
        'you must Dispose the solid
        Dim PT3dc As New DBObjectCollection

        For i As Integer = LBound(entity) To UBound(entity)
            PT3dc.Add(entity(i))
        Next
        Try
            Dim rgncoll As DBObjectCollection = Region.CreateFromCurves(PT3dc)

            ' Only the first region is used; curves forming several closed loops give extra
            ' regions that are not extruded.
            Dim rgn As Region = rgncoll(0)

            ' Reverses the extrusion when any component of the region normal is negative. For
            ' example, normal (0,0,-1) with dicke 5 extrudes by -5, and normal (0.6,-0.8,0) flips
            ' as well because the test joins all three axes with Or.
            If rgn.Normal.X < 0 Or rgn.Normal.Y < 0 Or rgn.Normal.Z < 0 Then
                dicke = -dicke
            End If
            Dim x As New Solid3d
            x.Extrude(rgn, dicke, 0)

            'Dispose
            rgncoll.Dispose()
            rgn.Dispose()
            Return x

        Catch ex As System.Exception
            PlaSurProjFromFaceDef = Nothing
            Throw ex
        Finally
            For Each o As Entity In PT3dc
                o.Dispose()
            Next
            PT3dc.Dispose()

            'Dispose
            For i As Integer = LBound(entity) To UBound(entity)
                entity(i).Dispose()
            Next
        End Try
       
    End Function

    ''' <summary>
    ''' Uses the first num entries of vectors as corners of a closed 3D polyline, so vectors must
    ''' hold at least num items and the corners must lie in one plane for a region to form.
    ''' </summary>
    Function PlaSurProj(ByVal num As Integer, ByRef vectors() As Vector, ByVal dicke As Double) As Object
        'Creates a  3d Solidy from a set of 3 Point3d list (3Dpolylines)
        'you must Dispose the solid

        Dim pl As Solid3d = Nothing


        Dim point3dc As New Point3dCollection
        For i As Integer = 0 To num - 1
            point3dc.Add(New Point3d(vectors(i).x, vectors(i).y, vectors(i).z))
        Next


        Dim poly3d As New Polyline3d(Poly3dType.SimplePoly, point3dc, True)
        Dim dbcollection As New DBObjectCollection From {
                poly3d
            }
        Try

            Dim rgn As Region = Region.CreateFromCurves(dbcollection)(0)

            ' Applies the same sign rule as PlaSurProjFromFaceDef, so an outline with the same
            ' normal extrudes to the same side in both.
            If rgn.Normal.X < 0 Or rgn.Normal.Y < 0 Or rgn.Normal.Z < 0 Then
                dicke = -dicke
            End If
            pl = New Solid3d

            pl.Extrude(rgn, dicke, 0)

            'Dispose
            rgn.Dispose()

        Catch ex As System.Exception

            Throw ex
        Finally
            For Each o As Entity In dbcollection
                o.Dispose()
            Next
            dbcollection.Dispose()
            poly3d.Dispose()
        End Try


        Return pl

    End Function
    ''' <summary>
    ''' Builds the same closed outline as PlaSurProj but revolves its region about the line through
    ''' AxisPoint along Axisdir by angle, in radians as Solid3d.Revolve expects; no normal-based
    ''' sign change is applied here.
    ''' </summary>
    Public Function PlaSurRevolve(ByVal num As Integer, ByRef vectors() As Vector, ByRef AxisPoint As Vector, ByRef Axisdir As Vector, ByVal angle As Double) As Object
        'Creates a  3d Solidy from a set of 3 Point3d list (3Dpolylines)
        'you must Dispose the solid

        Dim pl As Solid3d = Nothing
        Dim point3dc As New Point3dCollection
        For i As Integer = 0 To num - 1
            point3dc.Add(New Point3d(vectors(i).x, vectors(i).y, vectors(i).z))
        Next
        'Dispose
        Using poly3d As New Polyline3d(Poly3dType.SimplePoly, point3dc, True)
            Using dbcollection As New DBObjectCollection From {
                    poly3d
                }
                Try
                    Dim rgncoll As DBObjectCollection = Region.CreateFromCurves(dbcollection)
                    Dim rgn As Region = rgncoll(0)
                    Dim axisPt As New Point3d(AxisPoint.x, AxisPoint.y, AxisPoint.z)
                    Dim axisVec As New Vector3d(Axisdir.x, Axisdir.y, Axisdir.z)
                    pl = New Solid3d
                    pl.Revolve(rgn, axisPt, axisVec, angle)

                    'Dispose
                    rgncoll.Dispose()
                    rgn.Dispose()
                Finally
                    For Each o As Entity In dbcollection
                        o.Dispose()
                    Next
                End Try

            End Using
        End Using
        Return pl
    End Function


    ''' <summary>
    ''' Builds a cylinder of the given diameter from StartPoint to EndPoint, or returns Nothing when
    ''' the two points are less than 0.001 apart.
    ''' </summary>
    Function PlaZyl(ByVal StartPoint As Vector, ByVal EndPoint As Vector, ByVal diameter As Double) As Object
        Dim plaZylinder As New Solid3d
        Dim r As Double = diameter / 2.0#
        Dim dx As Double = EndPoint.x - StartPoint.x
        Dim dy As Double = EndPoint.y - StartPoint.y
        Dim dz As Double = EndPoint.z - StartPoint.z
        Dim L As Double = XYZDistance(StartPoint, EndPoint)


        If Math.Abs(L) < 0.001 Then
            plaZylinder.Dispose()
            Return Nothing
        End If

        ' CreateFrustum centres the body on the origin, so shifting it up by half the length puts
        ' its base at z=0: for L=10 it spans z -5..5 before the shift and 0..10 after.
        Dim center As New Point3d(0.0#, 0.0#, L / 2.0#)

        plaZylinder.CreateFrustum(L, r, r, r)
        MoveObject(plaZylinder, center.X, center.Y, center.Z)

        ' Rotate the cylinder so it follows the vectors from start to end
        Dim mat(3, 3) As Double

        'Align Z Axis of temp frustom with vector
        dx = EndPoint.x - StartPoint.x
        dy = EndPoint.y - StartPoint.y
        dz = EndPoint.z - StartPoint.z
        ' The base must already sit at the origin so that aligning Z with (dx,dy,dz) pivots about
        ' the start face and the final move lands that face on StartPoint.
        GetAlignZMatrix(mat, (dx), (dy), (dz))
        Dim array(15) As Double
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                ' Flattens the 4x4 matrix row by row into the 16 values the Matrix3d constructor
                ' reads.
                array(i * 4 + j) = mat(i, j)
            Next
        Next

        Dim Matrixzu3 As New Matrix3d(array)
        plaZylinder.TransformBy(Matrixzu3)

        'move to true location
        MoveObject(plaZylinder, StartPoint.x, StartPoint.y, StartPoint.z)
        Return plaZylinder
    End Function

    ''' <summary>
    ''' Builds a cone frustum from StartPoint to EndPoint whose diameter runs from Dstart to Dend by
    ''' extruding a tapered disc, or returns Nothing for points less than 0.001 apart.
    ''' </summary>
    Function PlaKonZyl(ByVal StartPoint As Vector, ByVal EndPoint As Vector, ByVal Dstart As Double, ByVal Dend As Double) As Object
        Dim dx As Double
        Dim dy As Double
        Dim dz As Double

        Dim L As Double = XYZDistance(StartPoint, EndPoint)

        If Math.Abs(L) < 0.001 Then
            Return Nothing
        End If

        ' The circle keeps its default centre at the origin and Z normal, so the extrusion grows
        ' along +Z and the alignment and move below work as in PlaZyl.
        Dim c As New Circle()
        c.Radius = Dstart / 2.0#

        Dim dbc As New DBObjectCollection()
        dbc.Add(c)

        Dim rgns As DBObjectCollection = Region.CreateFromCurves(dbc)

        Dim rgn As Region = rgns(0)
        ' Taper from half the diameter difference over the length: Dstart 10, Dend 6, L 20 gives
        ' Atan2(2, 20), whose tangent 0.1 over 20 units changes the radius by 2, from 5 to 3. A
        ' Dend larger than Dstart gives a negative angle.
        Dim Ang As Double = Math.Atan2((Dstart - Dend) / 2.0#, L)
        Dim e As New Solid3d()
        e.Extrude(rgn, L, Ang)

        ' Rotate the cylinder so it follows the vectors from start to end

        Dim mat(3, 3) As Double

        'Align Z Axis of temp frustom with vector
        dx = EndPoint.x - StartPoint.x
        dy = EndPoint.y - StartPoint.y
        dz = EndPoint.z - StartPoint.z

        GetAlignZMatrix(mat, (dx), (dy), (dz))

        Dim array(15) As Double
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                array(i * 4 + j) = mat(i, j)
            Next
        Next
        Dim Matrixzu3 As New Matrix3d(array)
        e.TransformBy(Matrixzu3)

        'move to true location
        MoveObject(e, StartPoint.x, StartPoint.y, StartPoint.z)

        c.Dispose()
        For Each o As Entity In dbc
            o.Dispose()
        Next
        dbc.Dispose()
        rgns.Dispose()
        rgn.Dispose()
        Return e
    End Function


    ''' <summary>
    ''' Cross product of two three-element values indexed from 0, resolved late because Option
    ''' Strict is off. For a=(1,0,0) and B=(0,1,0) it gives (0,0,1) as a new Double array of length
    ''' 3.
    ''' </summary>
    Function Cross3D(ByVal a As Object, ByVal B As Object) As Object
        Dim crossp(2) As Double
        crossp(0) = (a(1) * B(2)) - (a(2) * B(1))
        crossp(1) = -((a(0) * B(2)) - (a(2) * B(0)))
        crossp(2) = (a(0) * B(1)) - (a(1) * B(0))
        Return crossp
    End Function

    ''' <summary>
    ''' Revolves a disc about an axis through Center pointing along -X by drehwinkel. The disc lies
    ''' in a plane parallel to XY and spans the y range between upkt(0) and upkt(1).
    ''' </summary>
    Function PlaRob(ByVal drehwinkel As Double, ByVal Center As Vector, ByVal upkt() As Vector) As Object 'ReturnObject
        Dim ptCenter As New Point3d(Center.x, Center.y, Center.z)
        Dim cirr As Double
        PlaRob = Nothing
        ' Only the y of upkt(1) is read; x and z come from upkt(0). For y values 10 and 14 the
        ' circle centre gets y 12 and radius 2.
        Dim cirCenter As New Point3d(upkt(0).x, upkt(0).y + ((upkt(1).y - upkt(0).y) / 2.0#), upkt(0).z)

        cirr = Math.Abs(upkt(0).y - upkt(1).y) / 2.0#
        Dim c As New Circle(cirCenter, Vector3d.ZAxis, cirr)
        Dim cirCol As New DBObjectCollection()
        cirCol.Add(c)

        Dim drbcoll1 As DBObjectCollection = Region.CreateFromCurves(cirCol)
        Dim cirReg As Region = CType(drbcoll1(0), Region)
        Dim sec2 As Solid3d = New Solid3d()
        ' The axis direction is fixed, so the sign of drehwinkel alone decides the turning sense
        ' of the sweep.
        Dim drvect As New Vector3d(-1, 0, 0)
        sec2.Revolve(cirReg, ptCenter, drvect, drehwinkel)
        c.Dispose()
        drbcoll1.Dispose()
        cirReg.Dispose()

        'dispose
        For Each o As Entity In cirCol
            o.Dispose()
        Next
        cirCol.Dispose()


        PlaRob = sec2
    End Function


    ''' <summary>
    ''' Revolves the quadrilateral given by the first four entries of ecken about an axis through
    ''' Center along +X by winkel, so ecken must hold at least four corners.
    ''' </summary>
    Function PlaEckbo(ByRef ecken() As Vector, ByVal Center As Vector, ByVal achse As Integer, ByVal winkel As Double) As Object
        Dim pl As Solid3d = Nothing
        Dim point3dc As New Point3dCollection
        For i As Integer = 0 To 3
            point3dc.Add(New Point3d(ecken(i).x, ecken(i).y, ecken(i).z))
        Next


        Dim poly3d As New Polyline3d(Poly3dType.SimplePoly, point3dc, True)
        Dim dbcollection As New DBObjectCollection From {
                    poly3d
                }
        Dim rgncoll As DBObjectCollection = Region.CreateFromCurves(dbcollection)
        Dim rgn As Region = rgncoll(0)
        Dim Center1 As New Point3d(Center.x, Center.y, Center.z)
        Dim AxisDir As New Vector3d(1, 0, 0)

        pl = New Solid3d

        ' Here the axis points along +X, opposite to PlaRob, so equal angles sweep in opposite
        ' senses in the two functions.
        pl.Revolve(rgn, Center1, AxisDir, winkel)


        'Dispose
        point3dc.Dispose()
        poly3d.Dispose()

        For Each o As Entity In dbcollection
            o.Dispose()
        Next
        dbcollection.Dispose()
        rgncoll.Dispose()
        rgn.Dispose()

        Return pl
    End Function

End Module
