' Example host program (stand-in for the CAD host): the host's part and no more. It opens a drawing, loads a
' plug-in as NETLOAD does, and runs typed lines: a line is a command name (case-insensitive, leading "_" or "."
' allowed) or, while a prompt waits, the answer to it (point "x,y,z", keyword, empty line = Enter,
' "*Cancel*" = cancel; the jig/Drag protocol is described in the stand-in's EditorInput.vb).
' Host commands:
'   ERASE        next line: hex handles (as LIST shows them) separated by spaces/commas, or L = last entity added
'                to model space; erases them (Database.ObjectErased) inside the command events "ERASE"
'   SELECT       next line: hex handles; they become the pick-first set (Editor.SelectImplied) of the next commands
'   NEW          opens a new drawing and makes it current
'   MEASUREMENT  next line: 0 (English) or 1 (Metric); Enter keeps the value
'   ZOOM         its window part: "_W" then two points (or a point and the opposite corner); the window is
'                printed and recorded (ZoomWindows); other options are not simulated
'   LIST         prints the drawing: layers, model-space entities, block definitions with entities and xdata
'   LAYER        next line: a layer name; makes that layer in the current drawing (as -LAYER New)
'   DWGPROPS     next lines: a custom property's name and its value (an empty name changes nothing)
'   PLANTPROJECT next line: a folder; opens it as the Plant project (PlantApplication.CurrentProject)
'   PLANTDWG     makes the current drawing part of the open Plant project
'   PIPE         next lines: start point, end point, outer diameter; routes a straight Plant pipe in model space
'   PLANTSUPPORT next lines: hex handles of a support block reference and of the pipe it sits on, then a support class
'                (a loaded type of that name deriving from Support); the reference becomes a support of that class
'                in its place, whose symbol is the reference's block, connected to the pipe
' Strings sent with Document.SendStringToExecute are queued as typed input and run after the current command
' (a space ends each answer). Every command raises CommandWillStart and CommandEnded / CommandCancelled (a prompt
' was cancelled) / CommandFailed (it threw) on the current document.
' Input is read on the caller's thread (Execute) or a background thread (RunConsole); while a command waits for
' a line the UI thread keeps pumping window messages, so modeless dialogs stay alive.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.ProcessPower.PlantInstance
Imports Autodesk.ProcessPower.PnP3dObjects
Imports Autodesk.ProcessPower.ProjectManager

''' <summary>One host session; also the in-process API for tests (one session at a time per process).</summary>
Public Class HostSession
    Private ReadOnly m_Out As CaptureWriter
    Private ReadOnly m_Input As New Queue(Of String)
    Private ReadOnly m_Sent As New Queue(Of String)
    Private ReadOnly m_Front As New Queue(Of String)
    Private ReadOnly m_Signal As New AutoResetEvent(False)
    Private m_InputOpen As Boolean
    Private m_App As IExtensionApplication
    Private ReadOnly m_Commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_Instances As New Dictionary(Of Document, Dictionary(Of Type, Object))
    Private Shared ReadOnly s_HostCommands As String() = {"ERASE", "SELECT", "NEW", "MEASUREMENT", "ZOOM", "LIST", "LAYER", "DWGPROPS", "PLANTPROJECT", "PLANTDWG", "PIPE", "PLANTSUPPORT"}

    ''' <summary>Zoom windows (two corners each) the ZOOM command was given.</summary>
    Public ReadOnly Property ZoomWindows As New List(Of Point3d())

    ''' <param name="echo">Also write the output here (the console); all output is kept in Transcript anyway.</param>
    Public Sub New(Optional echo As TextWriter = Nothing)
        m_Out = New CaptureWriter(echo)
    End Sub

    Public ReadOnly Property Transcript As String
        Get
            Return m_Out.Log.ToString()
        End Get
    End Property
    Public ReadOnly Property Document As Document
        Get
            Return Core.Application.DocumentManager.MdiActiveDocument
        End Get
    End Property
    Public ReadOnly Property Database As Database
        Get
            Return Document.Database
        End Get
    End Property
    ''' <summary>The plug-in's IExtensionApplication (Nothing if none was loaded or Initialize failed).</summary>
    Public ReadOnly Property ExtensionApplication As IExtensionApplication
        Get
            Return m_App
        End Get
    End Property
    Public ReadOnly Property CommandNames As IEnumerable(Of String)
        Get
            Return m_Commands.Keys.ToList()
        End Get
    End Property

    ''' <summary>Opens a new drawing and loads the plug-in (if a path is given). False if the load failed.</summary>
    Public Function Start(pluginPath As String, Optional version As Integer = 21) As Boolean
        Core.Application.Version = New Version(version, 0)
        HostLink.Out = m_Out
        HostLink.ReadLine = Function(p) NextLine(False)
        HostLink.SendString = AddressOf QueueSent
        PlantApplication.CurrentProject = Nothing
        Core.Application.DocumentManager.Add("")
        Return pluginPath Is Nothing OrElse Load(pluginPath)
    End Function

    ''' <summary>NETLOAD: finds and initializes the IExtensionApplication, then registers every CommandMethod.</summary>
    Private Function Load(path As String) As Boolean
        Dim types As Type()
        Dim folder As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(path))
        ' Like a binding redirect: a reference to another version of an assembly beside the plug-in binds to that file
        ' (e.g. the resource reader System.Resources.Extensions 4.0.0.0 named in preserialized resources).
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim file As String = IO.Path.Combine(folder, New AssemblyName(e.Name).Name & ".dll")
                Return If(IO.File.Exists(file), Assembly.LoadFrom(file), Nothing)
            End Function
        Try
            types = TypesOf(Assembly.LoadFrom(IO.Path.GetFullPath(path)))
            Dim appType As Type = types.FirstOrDefault(Function(t) t.IsClass AndAlso Not t.IsAbstract AndAlso GetType(IExtensionApplication).IsAssignableFrom(t))
            If appType IsNot Nothing Then
                Dim app = DirectCast(Activator.CreateInstance(appType, True), IExtensionApplication)
                app.Initialize()
                m_App = app
            End If
        Catch ex As System.Exception
            HostLink.WriteLine("Cannot load assembly. Error details: " & Inner(ex).ToString())
            Return False
        End Try
        For Each t In types
            For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                For Each a As CommandMethodAttribute In m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                    m_Commands(a.GlobalName) = m
                Next
            Next
        Next
        Return True
    End Function

    ''' <summary>The types of the assembly that can be loaded.</summary>
    Private Shared Function TypesOf(asm As Assembly) As Type()
        Try
            Return asm.GetTypes()
        Catch ex As ReflectionTypeLoadException
            Return ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
    End Function

    ''' <summary>Feeds the lines as if typed, runs them, and returns the output they produced. A prompt that finds
    ''' no line left is cancelled.</summary>
    Public Function Execute(ParamArray lines As String()) As String
        Dim start As Integer = m_Out.Log.Length
        Feed(lines)
        RunLoop()
        Return m_Out.Log.ToString(start, m_Out.Log.Length - start)
    End Function

    ''' <summary>Queues answer lines without running them, for prompts that come from outside a command (e.g. a
    ''' dialog button a test clicks). Lines left over are run by the next Execute.</summary>
    Public Sub Feed(ParamArray lines As String())
        SyncLock m_Input
            For Each l In lines : m_Input.Enqueue(l) : Next
        End SyncLock
    End Sub

    ''' <summary>Reads the lines of input on a background thread and runs them until it ends.</summary>
    Public Sub RunConsole(input As TextReader)
        m_InputOpen = True
        Dim reader As New Thread(
            Sub()
                Dim l As String
                Do
                    l = input.ReadLine()
                    SyncLock m_Input
                        If l Is Nothing Then m_InputOpen = False Else m_Input.Enqueue(l)
                    End SyncLock
                    m_Signal.Set()
                Loop While l IsNot Nothing
            End Sub) With {.IsBackground = True}
        reader.Start()
        RunLoop()
    End Sub

    ''' <summary>Calls the plug-in's Terminate and closes the modeless dialogs.</summary>
    Public Sub Finish()
        If m_App IsNot Nothing Then
            Try
                m_App.Terminate()
            Catch ex As System.Exception
                HostLink.WriteLine("Error in Terminate: " & Inner(ex).ToString())
            End Try
            m_App = Nothing
        End If
        HostLink.StartLine("")
        If HostLink.FormsShown Then
            For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                f.Close()
            Next
        End If
    End Sub

    ''' <summary>Lets the modeless dialogs handle their pending window messages.</summary>
    Public Sub DoEvents()
        If HostLink.FormsShown Then System.Windows.Forms.Application.DoEvents()
    End Sub

    ' ---- input ---------------------------------------------------------------------------------------------

    Private Sub QueueSent(doc As Document, text As String)
        Dim parts As String() = text.Replace(vbCr, "").Replace(vbLf, " ").Split(" "c)
        Dim n As Integer = If(text.EndsWith(" ") OrElse text.EndsWith(vbLf), parts.Length - 1, parts.Length)
        For i As Integer = 0 To n - 1 : m_Sent.Enqueue(parts(i)) : Next
    End Sub

    ''' <summary>The next input line: sent strings first (they start only at the command prompt), then typed lines.
    ''' Nothing at end of input. Pumps window messages while waiting.</summary>
    Private Function NextLine(topLevel As Boolean) As String
        If topLevel AndAlso m_Front.Count = 0 Then
            While m_Sent.Count > 0 : m_Front.Enqueue(m_Sent.Dequeue()) : End While
        End If
        If m_Front.Count > 0 Then Return m_Front.Dequeue()
        Do
            SyncLock m_Input
                If m_Input.Count > 0 Then Return m_Input.Dequeue()
                If Not m_InputOpen Then Return Nothing
            End SyncLock
            DoEvents()
            m_Signal.WaitOne(10)
        Loop
    End Function

    Private Function HasInput() As Boolean
        SyncLock m_Input
            Return m_InputOpen OrElse m_Input.Count > 0 OrElse m_Front.Count > 0 OrElse m_Sent.Count > 0
        End SyncLock
    End Function

    Private Sub RunLoop()
        While HasInput()
            HostLink.StartLine("Command: ")
            Dim line As String = NextLine(True)
            HostLink.Write(If(line, "") & vbLf)
            If line Is Nothing Then Exit While
            RunCommand(line.Trim())
        End While
    End Sub

    ' ---- commands ------------------------------------------------------------------------------------------

    Private Sub RunCommand(line As String)
        Dim name As String = line.TrimStart("_"c, "."c).ToUpperInvariant()
        If name = "" OrElse name = HostLink.CancelWord.ToUpperInvariant() Then Return
        Dim method As MethodInfo = Nothing
        If Not s_HostCommands.Contains(name) AndAlso Not m_Commands.TryGetValue(name, method) Then
            HostLink.WriteLine("Unknown command """ & name & """.  Press F1 for help.")
            Return
        End If
        Dim doc As Document = Document
        HostLink.CancelSeen = False
        Raise(doc, Document.CommandEvent.WillStart, name)
        Try
            If method Is Nothing Then
                RunHostCommand(name, doc)
            Else
                method.Invoke(If(method.IsStatic, Nothing, InstanceFor(doc, method.DeclaringType)), Nothing)
            End If
            Raise(doc, If(HostLink.CancelSeen, Document.CommandEvent.Cancelled, Document.CommandEvent.Ended), name)
        Catch ex As System.Exception
            HostLink.WriteLine("Error in command " & name & ": " & Inner(ex).ToString())
            Raise(doc, Document.CommandEvent.Failed, name)
        End Try
    End Sub

    ''' <summary>Instance command methods get one object per document.</summary>
    Private Function InstanceFor(doc As Document, t As Type) As Object
        If Not m_Instances.ContainsKey(doc) Then m_Instances(doc) = New Dictionary(Of Type, Object)
        If Not m_Instances(doc).ContainsKey(t) Then m_Instances(doc)(t) = Activator.CreateInstance(t, True)
        Return m_Instances(doc)(t)
    End Function

    Private Sub Raise(doc As Document, kind As Document.CommandEvent, name As String)
        Try
            doc.RaiseCommandEvent(kind, name)
        Catch ex As System.Exception
            HostLink.WriteLine("Exception in a " & kind.ToString() & " handler: " & Inner(ex).Message)
        End Try
    End Sub

    Private Sub RunHostCommand(name As String, doc As Document)
        Dim ed = doc.Editor, db = doc.Database
        Select Case name
            Case "SELECT"
                Dim a As String = ed.Ask("Select objects (hex handles):", Nothing)
                If a = HostLink.CancelWord Then Return
                Dim ids As List(Of ObjectId) = HostLink.ParseHandles(db, a)
                If ids Is Nothing Then HostLink.WriteLine("*Invalid selection*") Else ed.SetImpliedSelection(ids.ToArray())
            Case "PLANTPROJECT"
                Dim a As String = ed.Ask("Project folder:", Nothing)
                If a = HostLink.CancelWord Then Return
                If IO.Directory.Exists(a) Then PlantApplication.CurrentProject = New PlantProject(a) Else HostLink.WriteLine("Folder not found.")
            Case "PLANTDWG"
                If PlantApplication.CurrentProject Is Nothing Then
                    HostLink.WriteLine("No Plant project is open.")
                ElseIf Not PlantApplication.CurrentProject.Drawings.Contains(db) Then
                    PlantApplication.CurrentProject.Drawings.Add(db)
                End If
            Case "PIPE"
                Dim p1, p2 As Point3d
                If Not AskPoint(ed, "Start point:", p1) OrElse Not AskPoint(ed, "End point:", p2) Then Return
                Dim a As String = ed.Ask("Outer diameter:", Nothing)
                Dim d As Double
                If Not Double.TryParse(a, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then HostLink.WriteLine("Requires a number.") : Return
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim p As New Pipe(p1, p2, d)
                    DirectCast(tr.GetObject(db.ModelSpaceId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(p)
                    tr.AddNewlyCreatedDBObject(p, True)
                    tr.Commit()
                End Using
            Case "PLANTSUPPORT"
                Dim block As List(Of ObjectId) = HostLink.ParseHandles(db, ed.Ask("Support block (hex handle):", Nothing))
                Dim pipe As List(Of ObjectId) = HostLink.ParseHandles(db, ed.Ask("Pipe it sits on (hex handle):", Nothing))
                Dim className As String = ed.Ask("Support class:", Nothing)
                If block Is Nothing OrElse block.Count <> 1 OrElse Not TypeOf block(0).Target Is BlockReference OrElse
                   pipe Is Nothing OrElse pipe.Count <> 1 OrElse Not TypeOf pipe(0).Target Is Pipe Then HostLink.WriteLine("*Invalid selection*") : Return
                Dim supportType As Type = AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) Not a.IsDynamic).SelectMany(AddressOf TypesOf) _
                    .FirstOrDefault(Function(t) t.Name = className AndAlso GetType(Support).IsAssignableFrom(t))
                If supportType Is Nothing Then HostLink.WriteLine("Support class """ & className & """ not found.") : Return
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim br = DirectCast(tr.GetObject(block(0), OpenMode.ForWrite), BlockReference)
                    Dim support = DirectCast(Activator.CreateInstance(supportType), Support)
                    support.SymbolId = br.BlockTableRecord : support.Transform = br.BlockTransform : support.Layer = br.Layer
                    DirectCast(tr.GetObject(db.ModelSpaceId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(support)
                    tr.AddNewlyCreatedDBObject(support, True)
                    br.Erase()
                    tr.Commit()
                    ConnectionManager.Connections.Add(New Connection(support.ObjectId, pipe(0)))
                End Using
            Case "NEW"
                Core.Application.DocumentManager.Add("")
            Case "LAYER"
                Dim a As String = ed.Ask("Enter name for new layer:", Nothing)
                If a = "" OrElse a = HostLink.CancelWord Then Return
                If db.LayerExists(a) Then HostLink.WriteLine("Layer """ & a & """ already exists.") : Return
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim layer As New LayerTableRecord With {.Name = a}
                    DirectCast(tr.GetObject(db.LayerTableId, OpenMode.ForWrite), LayerTable).Add(layer)
                    tr.AddNewlyCreatedDBObject(layer, True)
                    tr.Commit()
                End Using
            Case "DWGPROPS"
                Dim key As String = ed.Ask("Custom property name:", Nothing)
                If key = "" OrElse key = HostLink.CancelWord Then Return
                Dim value As String = ed.Ask("Value:", Nothing)
                If value <> HostLink.CancelWord Then db.SetCustomProperty(key, value)
            Case "LIST"
                HostLink.WriteLine(HostLink.Dump(db).TrimEnd(ChrW(10)))
            Case "MEASUREMENT"
                Dim a As String = ed.Ask("Enter new value for MEASUREMENT <" & CInt(db.Measurement).ToString() & ">:", Nothing)
                If a = "0" OrElse a = "1" Then
                    db.Measurement = CType(CInt(a), MeasurementValue)
                ElseIf a <> "" AndAlso a <> HostLink.CancelWord Then
                    HostLink.WriteLine("Requires an integer between 0 and 1.")
                End If
            Case "ZOOM"
                Dim a As String = ed.Ask("Specify corner of window, enter a scale factor (nX or nXP), or [All/Center/Dynamic/Extents/Previous/Scale/Window/Object] <real time>:", Nothing)
                Dim p1, p2 As Point3d
                If a.TrimStart("_"c).Equals("W", StringComparison.OrdinalIgnoreCase) OrElse a.TrimStart("_"c).Equals("Window", StringComparison.OrdinalIgnoreCase) Then
                    If Not AskPoint(ed, "Specify first corner:", p1) Then Return
                ElseIf Not HostLink.TryParsePoint(a, p1) Then
                    If a <> HostLink.CancelWord Then HostLink.WriteLine("Only the window zoom is simulated.")
                    Return
                End If
                If Not AskPoint(ed, "Specify opposite corner:", p2) Then Return
                ZoomWindows.Add({p1, p2})
                HostLink.WriteLine("Zoom window " & HostLink.Pt(p1) & " " & HostLink.Pt(p2))
            Case "ERASE"
                Dim a As String = ed.Ask("Select objects (hex handles, or L for the last entity):", Nothing)
                If a = HostLink.CancelWord Then Return
                Dim ids As List(Of ObjectId)
                If a.Equals("L", StringComparison.OrdinalIgnoreCase) Then
                    Dim ms = DirectCast(db.ModelSpaceId.Target, BlockTableRecord).Cast(Of ObjectId)()
                    ids = If(ms.Any(), New List(Of ObjectId) From {ms.Last()}, New List(Of ObjectId))
                Else
                    ids = HostLink.ParseHandles(db, a)
                    If ids Is Nothing Then
                        HostLink.WriteLine("*Invalid selection*")
                        Return
                    End If
                End If
                HostLink.WriteLine(ids.Count.ToString() & " found")
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    For Each id In ids
                        tr.GetObject(id, OpenMode.ForWrite).Erase()
                    Next
                    tr.Commit()
                End Using
        End Select
    End Sub

    Private Function AskPoint(ed As Autodesk.AutoCAD.EditorInput.Editor, prompt As String, ByRef p As Point3d) As Boolean
        Do
            Dim a As String = ed.Ask(prompt, Nothing)
            If a = HostLink.CancelWord Then Return False
            If HostLink.TryParsePoint(a, p) Then Return True
            HostLink.WriteLine("Invalid point.")
        Loop
    End Function

    Private Shared Function Inner(ex As System.Exception) As System.Exception
        While TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing
            ex = ex.InnerException
        End While
        Return ex
    End Function

    ''' <summary>Keeps all output (Transcript) and passes it on to the echo writer.</summary>
    Private NotInheritable Class CaptureWriter
        Inherits TextWriter
        Friend ReadOnly Log As New StringBuilder()
        Private ReadOnly m_Echo As TextWriter
        Friend Sub New(echo As TextWriter)
            m_Echo = echo
        End Sub
        Public Overrides ReadOnly Property Encoding As Encoding
            Get
                Return Encoding.UTF8
            End Get
        End Property
        Public Overrides Sub Write(value As Char)
            Log.Append(value)
            If m_Echo IsNot Nothing Then m_Echo.Write(value)
        End Sub
        Public Overrides Sub Write(value As String)
            Log.Append(value)
            If m_Echo IsNot Nothing Then m_Echo.Write(value)
        End Sub
        Public Overrides Sub Flush()
            If m_Echo IsNot Nothing Then m_Echo.Flush()
        End Sub
    End Class
End Class
