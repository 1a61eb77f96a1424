' Stand-in for the CAD host's .NET API: namespace Autodesk.AutoCAD.EditorInput (command line, prompts, jigs).
' Prompts read typed answer lines from the host program (Internal.HostLink). Answer forms:
'   a point    "x,y,z" or "x,y" (UCS, z = 0)      a keyword  its name or a unique abbreviation ("_" prefix allowed)
'   Enter      an empty line                       cancel     "*Cancel*" (also end of input)
' Editor.Drag(jig), one answer line per call: a point line moves the cursor there (PointMonitor is raised inside
' JigPrompts.AcquirePoint with that point, then the jig's Sampler sees OK; if the Sampler returns OK, WorldDraw
' (DrawJig) or Update (EntityJig) runs) and accepts it: Drag returns OK with the point. A keyword line: Drag returns
' Keyword with StringResult = the keyword. "*Cancel*": Cancel. Empty line: None. Drag always returns a PromptPointResult.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal

Namespace Autodesk.AutoCAD.EditorInput

    ''' <summary>
    ''' Command-line prompting for the host's editor namespace. Each Get method and Drag sends a
    ''' prompt through Editor.Ask, which reads one typed answer line from HostLink and turns end of
    ''' input into the cancel word. The answer line is then made into a result carrying a
    ''' PromptStatus. Keyword answers are resolved by KeywordCollection.Match. Jig points are moved
    ''' from UCS to world by CurrentUserCoordinateSystem, and PointMonitor is raised for each one
    ''' accepted.
    ''' </summary>
    Public Enum PromptStatus
        [Error] = -5001
        Cancel = -5002
        Keyword = -5005
        None = 5000
        Modeless = 5027
        Other = 5028
        OK = 5100
    End Enum

    Public Enum SamplerStatus
        OK = 0
        NoChange = 1
        Cancel = 2
    End Enum

    <Flags>
    Public Enum UserInputControls
        GovernedByOrthoMode = 1
        NullResponseAccepted = 2
        DontEchoCancelForCtrlC = 4
        DontUpdateLastPoint = 8
        NoDwgLimitsChecking = 16
        NoZeroResponseAccepted = 32
        NoNegativeResponseAccepted = 64
        Accept3dCoordinates = 128
        AcceptMouseUpAsPoint = 256
        AnyBlankTerminatesInput = 512
        InitialBlankTerminatesInput = 1024
        AcceptOtherInputString = 2048
    End Enum

    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
        Friend Sub New(status As PromptStatus, s As String)
            Me.Status = status : StringResult = If(s, "")
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & Status.ToString() & "," & StringResult & ")"
        End Function
    End Class

    Public NotInheritable Class PromptPointResult
        Inherits PromptResult
        Public ReadOnly Property Value As Point3d
        Friend Sub New(status As PromptStatus, Optional value As Point3d = Nothing, Optional s As String = "")
            MyBase.New(status, s)
            Me.Value = value
        End Sub
    End Class

    Public NotInheritable Class KeywordCollection
        Implements IEnumerable
        Private ReadOnly m_Names As New List(Of String)
        Public Property [Default] As String = ""
        Public Sub Add(globalName As String)
            m_Names.Add(globalName)
        End Sub
        ''' <summary>
        ''' In this stub localName is dropped, so only the global name is shown and matched, while
        ''' the host displays and accepts the local name.
        ''' </summary>
        Public Sub Add(globalName As String, localName As String)
            m_Names.Add(globalName)
        End Sub
        Public Sub Clear()
            m_Names.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return m_Names.Count
            End Get
        End Property
        ''' <summary>"[A/B/C]", plus " &lt;Default&gt;" unless showNoDefault.</summary>
        Public Function GetDisplayString(showNoDefault As Boolean) As String
            If m_Names.Count = 0 Then Return ""
            Return "[" & String.Join("/", m_Names) & "]" & If(showNoDefault OrElse [Default] = "", "", " <" & [Default] & ">")
        End Function
        ''' <summary>The keyword an answer names: exact, its capital-letter abbreviation, or a unique prefix.</summary>
        Friend Function Match(answer As String) As String
            Dim a As String = answer.TrimStart("_"c)
            If a = "" Then Return Nothing
            For Each k In m_Names
                If String.Equals(k, a, StringComparison.OrdinalIgnoreCase) Then Return k
            Next
            Dim hits = m_Names.Where(Function(k) k.StartsWith(a, StringComparison.OrdinalIgnoreCase)).ToList()
            Return If(hits.Count = 1, hits(0), Nothing)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Names.GetEnumerator()
        End Function
    End Class

    Public MustInherit Class PromptOptions
        Public Property Message As String = ""
        Public ReadOnly Property Keywords As New KeywordCollection()
        Public Property AppendKeywordsToMessage As Boolean = True
        Protected Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class PromptKeywordOptions
        Inherits PromptOptions
        ''' <summary>
        ''' AllowNone is never read here, so an empty answer without a default gives None either
        ''' way, whereas the host accepts Enter alone only when AllowNone is true.
        ''' </summary>
        Public Property AllowNone As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptStringOptions
        Inherits PromptOptions
        Public Property AllowSpaces As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class JigPromptOptions
        Inherits PromptOptions
        ''' <summary>
        ''' AcquirePoint ignores these flags, so an empty line always gives None, while the host
        ''' accepts Enter at a jig point prompt only with NullResponseAccepted.
        ''' </summary>
        Public Property UserInputControls As UserInputControls
        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class JigPromptGeometryOptions
        Inherits JigPromptOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class JigPromptPointOptions
        Inherits JigPromptGeometryOptions
        Public Sub New()
            MyBase.New("")
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public NotInheritable Class SelectionTextInputEventArgs
        Inherits EventArgs
        Public ReadOnly Property Input As String
        Friend Sub New(input As String)
            Me.Input = input
        End Sub
    End Class

    Public Delegate Sub SelectionTextInputEventHandler(sender As Object, e As SelectionTextInputEventArgs)

    Public Class PromptSelectionOptions
        Public Property MessageForAdding As String = ""
        Public Property SingleOnly As Boolean
        Public ReadOnly Property Keywords As New KeywordCollection()
        Public Event KeywordInput As SelectionTextInputEventHandler
        Public Sub New()
        End Sub
        Friend Sub OnKeywordInput(keyword As String)
            RaiseEvent KeywordInput(Me, New SelectionTextInputEventArgs(keyword))
        End Sub
    End Class

    Public NotInheritable Class SelectionFilter
        Private ReadOnly m_Values As TypedValue()
        Public Sub New(values As TypedValue())
            m_Values = values
        End Sub
        Public Function GetFilter() As TypedValue()
            Return m_Values
        End Function
    End Class

    Public MustInherit Class SelectionSet
        Implements IEnumerable
        Public MustOverride Function GetObjectIds() As ObjectId()
        Public MustOverride ReadOnly Property Count As Integer
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetObjectIds().GetEnumerator()
        End Function
    End Class

    Friend NotInheritable Class IdSelectionSet
        Inherits SelectionSet
        Private ReadOnly m_Ids As ObjectId()
        Friend Sub New(ids As IEnumerable(Of ObjectId))
            m_Ids = ids.ToArray()
        End Sub
        Public Overrides Function GetObjectIds() As ObjectId()
            Return CType(m_Ids.Clone(), ObjectId())
        End Function
        Public Overrides ReadOnly Property Count As Integer
            Get
                Return m_Ids.Length
            End Get
        End Property
    End Class

    Public NotInheritable Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet
        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status : Me.Value = value
        End Sub
    End Class

    Public NotInheritable Class InputPointContext
        Public ReadOnly Property ComputedPoint As Point3d
        Public ReadOnly Property RawPoint As Point3d
        Public ReadOnly Property PointComputed As Boolean
        Friend Sub New(p As Point3d)
            ComputedPoint = p : RawPoint = p : PointComputed = True
        End Sub
    End Class

    Public NotInheritable Class PointMonitorEventArgs
        Inherits EventArgs
        Public ReadOnly Property Context As InputPointContext
        Friend Sub New(p As Point3d)
            Context = New InputPointContext(p)
        End Sub
        ''' <summary>The tooltip is printed as a line "  Tooltip: ...".</summary>
        Public Sub AppendToolTipText(value As String)
            HostLink.WriteLine("  Tooltip: " & value)
        End Sub
    End Class

    Public Delegate Sub PointMonitorEventHandler(sender As Object, e As PointMonitorEventArgs)

    ' ---- jigs ----------------------------------------------------------------------------------------------

    Public MustInherit Class Jig
        Protected Sub New()
        End Sub
        Protected Friend MustOverride Function Sampler(prompts As JigPrompts) As SamplerStatus
    End Class

    Public MustInherit Class DrawJig
        Inherits Jig
        Protected Friend MustOverride Function WorldDraw(draw As GraphicsInterface.WorldDraw) As Boolean
    End Class

    Public MustInherit Class EntityJig
        Inherits Jig
        Private ReadOnly m_Entity As Entity
        Protected Sub New(entity As Entity)
            m_Entity = entity
        End Sub
        Protected ReadOnly Property Entity As Entity
            Get
                Return m_Entity
            End Get
        End Property
        Protected Friend MustOverride Function Update() As Boolean
    End Class

    Public MustInherit Class JigPrompts
        Public MustOverride Function AcquirePoint(options As JigPromptPointOptions) As PromptPointResult
    End Class

    Friend NotInheritable Class TypedJigPrompts
        Inherits JigPrompts
        Private ReadOnly m_Ed As Editor
        Friend Last As PromptPointResult
        Friend Sub New(ed As Editor)
            m_Ed = ed
        End Sub
        Public Overrides Function AcquirePoint(options As JigPromptPointOptions) As PromptPointResult
            Do
                Dim line As String = m_Ed.Ask(options.Message, options.Keywords)
                Dim p As Point3d
                If line = HostLink.CancelWord Then
                    Last = New PromptPointResult(PromptStatus.Cancel)
                ElseIf line = "" Then
                    Last = New PromptPointResult(PromptStatus.None)
                ElseIf HostLink.TryParsePoint(line, p) Then
                    p = p.TransformBy(m_Ed.CurrentUserCoordinateSystem)
                    m_Ed.OnPointMonitor(p)
                    Last = New PromptPointResult(PromptStatus.OK, p)
                ElseIf options.Keywords.Match(line) IsNot Nothing Then
                    Last = New PromptPointResult(PromptStatus.Keyword, Nothing, options.Keywords.Match(line))
                Else
                    HostLink.WriteLine("Point or option keyword required.")
                    Continue Do
                End If
                Return Last
            Loop
        End Function
    End Class

    ' ---- editor --------------------------------------------------------------------------------------------

    Public NotInheritable Class Editor
        Private ReadOnly m_Doc As Document
        Private m_Implied As ObjectId() = {}
        Friend Sub New(doc As Document)
            m_Doc = doc
        End Sub
        Public ReadOnly Property Document As Document
            Get
                Return m_Doc
            End Get
        End Property
        Public Property CurrentUserCoordinateSystem As Matrix3d = Matrix3d.Identity
        Public ReadOnly Property ActiveViewportId As ObjectId
            Get
                Return m_Doc.Database.ActiveViewportId
            End Get
        End Property
        Public Event PointMonitor As PointMonitorEventHandler
        Friend Sub OnPointMonitor(p As Point3d)
            RaiseEvent PointMonitor(Me, New PointMonitorEventArgs(p))
        End Sub

        ''' <summary>Shows the prompt and returns the answer line (the cancel word for cancel or end of input).</summary>
        Friend Function Ask(message As String, keywords As KeywordCollection) As String
            Dim msg As String = If(message, "").Trim(ChrW(13), ChrW(10), " "c)
            If keywords IsNot Nothing AndAlso keywords.Count > 0 Then msg = msg.TrimEnd(":"c, " "c) & " " & keywords.GetDisplayString(False) & ":"
            Dim line As String = HostLink.Ask(msg)
            If line Is Nothing OrElse line.Trim() = HostLink.CancelWord Then
                HostLink.CancelSeen = True
                Return HostLink.CancelWord
            End If
            Return line.Trim()
        End Function

        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            HostLink.Write(If(parameter Is Nothing OrElse parameter.Length = 0, message, String.Format(message, parameter)))
        End Sub

        ''' <summary>The answer ends at its first space (spaces not allowed).</summary>
        Public Function GetString(message As String) As PromptResult
            Return GetString(New PromptStringOptions(message))
        End Function

        ''' <summary>With AllowSpaces the whole line is the answer; else it ends at its first space.</summary>
        Public Function GetString(options As PromptStringOptions) As PromptResult
            Dim line As String = Ask(options.Message, Nothing)
            If line = HostLink.CancelWord Then Return New PromptResult(PromptStatus.Cancel, "")
            Dim sp As Integer = If(options.AllowSpaces, -1, line.IndexOf(" "c))
            Return New PromptResult(PromptStatus.OK, If(sp < 0, line, line.Substring(0, sp)))
        End Function

        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Do
                Dim line As String = Ask(options.Message, options.Keywords)
                If line = HostLink.CancelWord Then Return New PromptResult(PromptStatus.Cancel, "")
                If line = "" Then
                    If options.Keywords.Default <> "" Then Return New PromptResult(PromptStatus.OK, options.Keywords.Default)
                    Return New PromptResult(PromptStatus.None, "")
                End If
                Dim k As String = options.Keywords.Match(line)
                If k IsNot Nothing Then Return New PromptResult(PromptStatus.OK, k)
                HostLink.WriteLine("Invalid option keyword.")
            Loop
        End Function

        ''' <summary>Answer: hex handles separated by spaces or commas, a keyword (raises KeywordInput), Enter (= Error,
        ''' nothing selected) or cancel. The filter is not applied: the typed handles decide. The keywords are not added
        ''' to the message (the caller writes them into it).</summary>
        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            Do
                Dim line As String = Ask(If(options.MessageForAdding = "", "Select objects:", options.MessageForAdding), Nothing)
                If line = HostLink.CancelWord Then Return New PromptSelectionResult(PromptStatus.Cancel, Nothing)
                If line = "" Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
                Dim k As String = options.Keywords.Match(line)
                If k IsNot Nothing Then
                    options.OnKeywordInput(k)
                    Continue Do
                End If
                Dim ids As List(Of ObjectId) = HostLink.ParseHandles(m_Doc.Database, line)
                If ids Is Nothing Then
                    HostLink.WriteLine("*Invalid selection*")
                    Continue Do
                End If
                If options.SingleOnly AndAlso ids.Count > 1 Then ids = ids.Take(1).ToList()
                Return New PromptSelectionResult(PromptStatus.OK, New IdSelectionSet(ids))
            Loop
        End Function
        Public Function GetSelection(options As PromptSelectionOptions) As PromptSelectionResult
            Return GetSelection(options, Nothing)
        End Function

        ''' <summary>The pick-first set (set with SetImpliedSelection): OK with it, or Error when empty.</summary>
        Public Function SelectImplied() As PromptSelectionResult
            If m_Implied.Length = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New IdSelectionSet(m_Implied))
        End Function
        Public Sub SetImpliedSelection(selectedObjects As ObjectId())
            m_Implied = If(selectedObjects, {})
        End Sub

        Public Function Drag(jig As Jig) As PromptResult
            Dim prompts As New TypedJigPrompts(Me)
            Dim st As SamplerStatus = jig.Sampler(prompts)
            Dim res As PromptPointResult = If(prompts.Last, New PromptPointResult(PromptStatus.Error))
            If st = SamplerStatus.OK Then
                If TypeOf jig Is DrawJig Then DirectCast(jig, DrawJig).WorldDraw(New GraphicsInterface.WorldDraw())
                If TypeOf jig Is EntityJig Then DirectCast(jig, EntityJig).Update()
            End If
            If st = SamplerStatus.Cancel AndAlso res.Status = PromptStatus.OK Then Return New PromptPointResult(PromptStatus.Cancel, res.Value)
            Return res
        End Function

        ''' <summary>
        ''' Returns the point's X and Y unchanged and ignores viewportNumber, whereas the host
        ''' converts the point to screen coordinates of that viewport.
        ''' </summary>
        Public Function PointToScreen(pt As Point3d, viewportNumber As Integer) As System.Windows.Point
            Return New System.Windows.Point(pt.X, pt.Y)
        End Function
        ''' <summary>
        ''' Regen, UpdateScreen and UpdateTiledViewportsFromDatabase have empty bodies here, while
        ''' in the host they regenerate and refresh the drawing display.
        ''' </summary>
        Public Sub Regen()
        End Sub
        Public Sub UpdateScreen()
        End Sub
        Public Sub UpdateTiledViewportsFromDatabase()
        End Sub
    End Class

End Namespace
