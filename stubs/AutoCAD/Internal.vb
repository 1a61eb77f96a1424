' Stand-in for the CAD host's .NET API: namespace Autodesk.AutoCAD.Internal (not used by the plug-in, it only
' imports it) and the stand-in's link to the host program: command-line output, answer lines, queued strings,
' and the text form of a drawing that LIST prints and CloseAndSave writes.
Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Plant3DStandIn")>

Namespace Autodesk.AutoCAD.Internal

    ''' <summary>Marks the stand-in assembly.</summary>
    Public NotInheritable Class StandInInfo
        Public Const Description As String = "Stand-in for the CAD host's .NET API"
        Private Sub New()
        End Sub
    End Class

    ''' <summary>Set by the host program (AcadHost).</summary>
    Friend NotInheritable Class HostLink
        Friend Const CancelWord As String = "*Cancel*"
        ''' <summary>Gets the answer to a prompt: a line, or Nothing at end of input.</summary>
        Friend Shared ReadLine As Func(Of String, String) = Function(p) Nothing
        Friend Shared Out As IO.TextWriter = Console.Out
        ''' <summary>Queues a string as typed input (Document.SendStringToExecute).</summary>
        Friend Shared SendString As Action(Of Document, String)
        ''' <summary>Set when a prompt was cancelled (the host then reports the command as cancelled).</summary>
        Friend Shared CancelSeen As Boolean
        ''' <summary>Set once a modeless form was shown (the host then pumps window messages).</summary>
        Friend Shared FormsShown As Boolean
        Private Shared s_AtLineStart As Boolean = True

        Friend Shared Sub Write(text As String)
            ' A message's leading line break is not repeated at the start of a line.
            If s_AtLineStart AndAlso text IsNot Nothing Then text = If(text.StartsWith(vbCrLf), text.Substring(2), If(text.StartsWith(vbLf), text.Substring(1), text))
            If String.IsNullOrEmpty(text) Then Return
            Out.Write(text)
            Out.Flush()
            s_AtLineStart = text.EndsWith(vbLf) OrElse text.EndsWith(vbCr)
        End Sub

        ''' <summary>Writes text at the start of a line.</summary>
        Friend Shared Sub StartLine(text As String)
            If Not s_AtLineStart Then Write(vbLf)
            Write(text)
        End Sub

        ''' <summary>Writes text on a line of its own.</summary>
        Friend Shared Sub WriteLine(text As String)
            StartLine(text & vbLf)
        End Sub

        ''' <summary>Shows the prompt on a new line, waits for the answer and echoes it.</summary>
        Friend Shared Function Ask(prompt As String) As String
            StartLine(prompt & " ")
            Dim line As String = ReadLine(prompt)
            Write(If(line, CancelWord) & vbLf)
            Return line
        End Function

        ''' <summary>"x,y,z" or "x,y" (invariant culture).</summary>
        Friend Shared Function TryParsePoint(s As String, ByRef p As Point3d) As Boolean
            Dim parts As String() = s.Split(","c)
            If parts.Length < 2 OrElse parts.Length > 3 Then Return False
            Dim v(2) As Double
            For i As Integer = 0 To parts.Length - 1
                If Not Double.TryParse(parts(i).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, v(i)) Then Return False
            Next
            p = New Point3d(v(0), v(1), v(2))
            Return True
        End Function

        ''' <summary>Ids of the live objects whose hex handles are listed (spaces or commas); Nothing if one is unknown.</summary>
        Friend Shared Function ParseHandles(db As Database, line As String) As List(Of ObjectId)
            Dim ids As New List(Of ObjectId)
            For Each t In line.Split({" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim h As Long
                If Not Long.TryParse(t, NumberStyles.HexNumber, CultureInfo.InvariantCulture, h) Then Return Nothing
                Dim o As DBObject = db.Find(h)
                If o Is Nothing OrElse o.IsErased Then Return Nothing
                ids.Add(o.ObjectId)
            Next
            Return ids
        End Function

        Friend Shared Function Num(d As Double) As String
            Return (Math.Round(d, 6) + 0.0).ToString("0.######", CultureInfo.InvariantCulture)
        End Function
        Friend Shared Function Pt(p As Point3d) As String
            Return "(" & Num(p.X) & "," & Num(p.Y) & "," & Num(p.Z) & ")"
        End Function

        ''' <summary>One line for an entity: type, hex handle, layer and its defining data.</summary>
        Friend Shared Function Describe(e As Entity) As String
            Dim s As String = e.GetType().Name & " " & e.Handle.ToString("X") & "  layer=" & e.Layer
            If TypeOf e Is BlockReference Then
                Dim br = DirectCast(e, BlockReference)
                s &= "  block=" & br.Name & "  position=" & Pt(br.Position) & "  rotation=" & Num(br.Rotation * 180 / Math.PI)
                If (br.Normal - Vector3d.ZAxis).Length > 0.000001 Then s &= "  normal=" & Pt(Point3d.Origin + br.Normal)
            ElseIf TypeOf e Is DBText Then
                Dim t = DirectCast(e, DBText)
                s &= "  text=""" & t.TextString & """  position=" & Pt(t.Position) & "  height=" & Num(t.Height)
            ElseIf TypeOf e Is Line Then
                s &= "  from=" & Pt(DirectCast(e, Line).StartPoint) & "  to=" & Pt(DirectCast(e, Line).EndPoint)
            ElseIf TypeOf e Is Circle Then
                s &= "  center=" & Pt(DirectCast(e, Circle).Center) & "  radius=" & Num(DirectCast(e, Circle).Radius)
            Else
                s &= e.ListText()
            End If
            Dim xd As ResultBuffer = e.XData
            If xd IsNot Nothing Then s &= vbLf & "      xdata: " & xd.ToString()
            Return s
        End Function

        ''' <summary>The drawing as text: layers, model-space entities, block definitions with entities and xdata.</summary>
        Friend Shared Function Dump(db As Database) As String
            Dim sb As New Text.StringBuilder()
            Dim table = Function(id As ObjectId) DirectCast(id.Target, SymbolTable).Cast(Of ObjectId)().Select(Function(i) DirectCast(i.Target, SymbolTableRecord))
            sb.Append("Measurement: ").Append(db.Measurement.ToString()).Append(vbLf)
            sb.Append("Layers: ").Append(String.Join(", ", table(db.LayerTableId).Select(Function(r) r.Name))).Append(vbLf)
            sb.Append("Model space:").Append(vbLf)
            For Each id As ObjectId In DirectCast(db.ModelSpaceId.Target, BlockTableRecord)
                sb.Append("  ").Append(Describe(DirectCast(id.Target, Entity))).Append(vbLf)
            Next
            sb.Append("Block definitions:").Append(vbLf)
            For Each btr As BlockTableRecord In table(db.BlockTableId)
                If btr.IsLayout Then Continue For
                sb.Append("  ").Append(btr.Name).Append(" ").Append(btr.Handle.ToString("X"))
                If btr.XData IsNot Nothing Then sb.Append(vbLf).Append("      xdata: ").Append(btr.XData.ToString())
                sb.Append(vbLf)
                For Each id As ObjectId In btr
                    sb.Append("    ").Append(Describe(DirectCast(id.Target, Entity))).Append(vbLf)
                Next
            Next
            Return sb.ToString()
        End Function
    End Class

End Namespace
