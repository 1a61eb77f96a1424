' Stand-in for the LICAD design program, which the plug-in reaches by COM late binding (CreateObject with the
' ProgIds below). Only the members the plug-in calls. Settings (environment variables):
'   LICAD_STANDIN_VERSION   version LICAD reports (default "1.0.0")
'   LICAD_STANDIN_PARTLIST  part-list file standing in for the support the user designs in LICAD: one part per
'                           line, whitespace separated, first line names the columns (PartNo X Y Z Rot90 Kipp E
'                           Pipe Width, any order, missing columns are 0). No setting or unreadable file = cancelled.
Namespace LicadStandIn

    <System.Runtime.InteropServices.ProgId("Licad2020.Point")>
    Public Class Point
        Public X, Y, Z As Double
    End Class

    Public Class PipeOrientation
        Public xDir As New Point, yDir As New Point, zDir As New Point
    End Class

    <System.Runtime.InteropServices.ProgId("Licad2020.Pipe")>
    Public Class Pipe
        Public X, Y, Z, Load, Diameter, Insulation, Temperature As Double
        Public IsHotLoad As Boolean
        Public Movement As New Point
        Public Orientation As New PipeOrientation
    End Class

    ''' <summary>List as LICAD hands it out: ItemCount and Item(i), zero based.</summary>
    Public Class ItemList
        Public ReadOnly Items As New List(Of Object)
        Public ReadOnly Property ItemCount As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Function Item(i As Integer) As Object
            Return Items(i)
        End Function
    End Class

    <System.Runtime.InteropServices.ProgId("Licad2020.ConnectionPointCollection")>
    Public Class ConnectionPointCollection
        Inherits ItemList
        Public Sub Add(x As Double, y As Double, z As Double)
            Items.Add(New Point With {.X = x, .Y = y, .Z = z})
        End Sub
    End Class

    <System.Runtime.InteropServices.ProgId("Licad2020.SupportInputData")>
    Public Class SupportInputData
        Public HangerMarkNo, LicadDrwNo, CustomerDrwNo, ProjectDatabasePath As String
        Public ConfigurationNumber As Integer
        Public Trapeze2ZOffset, Width As Double
        Public BuildingConnectionPoints, Pipe, SupportxDirection, ProjectID As Object
    End Class

    ''' <summary>The support LICAD returns from GenerateSupport.</summary>
    Public Class Support
        Inherits SupportInputData
        Public Height, WidthDB As Double
        Public PartList As New ItemList
    End Class

    Public Class Part
        Public PartNo, OrderPartNo As String
        Public L3D_X, L3D_Y, L3D_Z, E_Dim, L3D_ROHR, L3D_BRT As Double
        Public L3D_DREH90, L3D_KIPP As Integer
    End Class

    <System.Runtime.InteropServices.ProgId("Licad2020.Application")>
    Public Class Application

        Public ReadOnly Property Version As String
            Get
                Dim v As String = Environment.GetEnvironmentVariable("LICAD_STANDIN_VERSION")
                Return If(String.IsNullOrEmpty(v), "1.0.0", v)
            End Get
        End Property

        ''' <summary>The file in the project folder that holds a stored support.</summary>
        Friend Shared Function SupportFile(projectDir As String, hangerMark As String) As String
            Return IO.Path.Combine(projectDir, hangerMark & ".support.txt")
        End Function

        ''' <summary>
        ''' Returns the support the user designed (the part-list file), or Nothing as if the user cancelled.
        ''' </summary>
        Public Function GenerateSupport(input As Object) As Object
            Dim lines() As String
            Try
                lines = IO.File.ReadAllLines(Environment.GetEnvironmentVariable("LICAD_STANDIN_PARTLIST"))
            Catch
                Return Nothing
            End Try

            Dim s As New Support With {.HangerMarkNo = input.HangerMarkNo, .LicadDrwNo = input.LicadDrwNo,
                .Pipe = input.Pipe, .BuildingConnectionPoints = input.BuildingConnectionPoints,
                .ProjectDatabasePath = input.ProjectDatabasePath, .Width = input.Width, .WidthDB = input.Width}
            ' Height: vertical distance from the pipe centre to the first building connection point.
            If s.BuildingConnectionPoints IsNot Nothing AndAlso s.BuildingConnectionPoints.ItemCount > 0 Then
                s.Height = Math.Abs(s.BuildingConnectionPoints.Item(0).Z - s.Pipe.Z)
            End If

            Dim sep() As Char = {" "c, ControlChars.Tab}
            Dim cols() As String = {}
            For Each line As String In lines
                Dim f() As String = line.Split(sep, StringSplitOptions.RemoveEmptyEntries)
                If f.Length = 0 Then Continue For
                If cols.Length = 0 Then
                    cols = f
                    Continue For
                End If
                Dim v = Function(name As String) As String
                            Dim i As Integer = Array.FindIndex(cols, Function(c) String.Equals(c, name, StringComparison.OrdinalIgnoreCase))
                            Return If(i >= 0 AndAlso i < f.Length, f(i), "0")
                        End Function
                s.PartList.Items.Add(New Part With {.PartNo = v("PartNo"), .OrderPartNo = v("PartNo"),
                    .L3D_X = Val(v("X")), .L3D_Y = Val(v("Y")), .L3D_Z = Val(v("Z")),
                    .L3D_DREH90 = CInt(Val(v("Rot90"))), .L3D_KIPP = CInt(Val(v("Kipp"))),
                    .E_Dim = Val(v("E")), .L3D_ROHR = Val(v("Pipe")), .L3D_BRT = Val(v("Width"))})
            Next

            If Not String.IsNullOrEmpty(s.ProjectDatabasePath) AndAlso IO.Directory.Exists(s.ProjectDatabasePath) Then
                IO.File.WriteAllLines(SupportFile(s.ProjectDatabasePath, s.HangerMarkNo), {"ConfigurationNumber " & CStr(input.ConfigurationNumber), "PipeDiameter " & CStr(input.Pipe.Diameter)}.Concat(lines))
            End If
            Return s
        End Function
    End Class

    <System.Runtime.InteropServices.ProgId("licad2010.Application")>
    Public Class Application2010
        ''' <summary>0 deleted, 1 not in the project, -1 project folder missing, -2 project folder not given.</summary>
        Public Function DeleteSupport(hangerMark As String, drawingNo As String, projectDir As String) As Integer
            If String.IsNullOrEmpty(projectDir) Then Return -2
            If Not IO.Directory.Exists(projectDir) Then Return -1
            Dim f As String = Application.SupportFile(projectDir, hangerMark)
            If Not IO.File.Exists(f) Then Return 1
            IO.File.Delete(f)
            Return 0
        End Function
    End Class

End Namespace
