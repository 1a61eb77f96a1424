' Stand-in for the CAD host's .NET API: namespaces Autodesk.AutoCAD.ApplicationServices (+ .Core), Windows,
' Interop, GraphicsInterface and Colors. Documents and their events; the host program (AcadHost) drives them.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Internal

<Assembly: InternalsVisibleTo("AcadHost")>

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    ''' <summary>The application (core part). Everything shared lives here; ApplicationServices.Application inherits it.</summary>
    Public Class Application
        Protected Sub New()
        End Sub
        Private Shared ReadOnly s_DocMan As New DocumentCollection()
        Private Shared ReadOnly s_Window As New Windows.Window()
        Private Shared s_Version As New Version(21, 0)

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return s_DocMan
            End Get
        End Property
        Public Shared ReadOnly Property MainWindow As Windows.Window
            Get
                Return s_Window
            End Get
        End Property
        ''' <summary>Host version; the host program sets it (--version N).</summary>
        Public Shared Property Version As Version
            Get
                Return s_Version
            End Get
            Friend Set(value As Version)
                s_Version = value
            End Set
        End Property
        ''' <summary>Printed as "** message" (does not block).</summary>
        Public Shared Sub ShowAlertDialog(message As String)
            HostLink.WriteLine("** " & message)
        End Sub
        ''' <summary>
        ''' Does nothing in this stub; AutoCAD redraws its display here.
        ''' </summary>
        Public Shared Sub UpdateScreen()
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices

    Public NotInheritable Class Application
        Inherits Core.Application
        Private Sub New()
        End Sub
        ''' <summary>Shows the form without blocking; the host's input loop keeps its messages pumped.</summary>
        Public Shared Sub ShowModelessDialog(owner As IntPtr, formToShow As Form)
            ' The owner handle is dropped, so the form gets no parent window in this stub; AutoCAD
            ' shows the form owned by that window.
            ShowModelessDialog(formToShow)
        End Sub
        Public Shared Sub ShowModelessDialog(formToShow As Form)
            HostLink.FormsShown = True
            formToShow.Show()
        End Sub
        Public Shared ReadOnly Property AcadApplication As Object
            Get
                Return New StandInAcadApplication()
            End Get
        End Property
    End Class

    Public NotInheritable Class DocumentCollectionEventArgs
        Inherits EventArgs
        Public ReadOnly Property Document As Document
        Friend Sub New(doc As Document)
            Document = doc
        End Sub
    End Class

    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)

    Public NotInheritable Class CommandEventArgs
        Inherits EventArgs
        Public ReadOnly Property GlobalCommandName As String
        Friend Sub New(name As String)
            GlobalCommandName = name
        End Sub
    End Class

    Public Delegate Sub CommandEventHandler(sender As Object, e As CommandEventArgs)

    Public NotInheritable Class DocumentLock
        Implements IDisposable
        Friend Sub New()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The open drawings. A new drawing becomes current at once (DocumentCreated, then DocumentBecameCurrent).</summary>
    Public NotInheritable Class DocumentCollection
        Implements IEnumerable
        Private ReadOnly m_Docs As New List(Of Document)
        Private m_Active As Document
        Private m_Counter As Integer
        Public Event DocumentCreated As DocumentCollectionEventHandler
        Public Event DocumentBecameCurrent As DocumentCollectionEventHandler
        Public Event DocumentToBeDestroyed As DocumentCollectionEventHandler
        Friend Sub New()
        End Sub

        Public Property MdiActiveDocument As Document
            Get
                Return m_Active
            End Get
            Set(value As Document)
                If value IsNot m_Active Then MakeCurrent(value)
            End Set
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return m_Docs.Count
            End Get
        End Property

        ''' <summary>A new drawing (the template is ignored).</summary>
        Public Function Add(templateFileName As String) As Document
            m_Counter += 1
            Dim doc As New Document("Drawing" & m_Counter.ToString() & ".dwg")
            m_Docs.Add(doc)
            m_Active = doc
            HostApplicationServices.WorkingDatabase = doc.Database
            RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs(doc))
            RaiseEvent DocumentBecameCurrent(Me, New DocumentCollectionEventArgs(doc))
            Return doc
        End Function

        Friend Sub MakeCurrent(doc As Document)
            m_Active = doc
            HostApplicationServices.WorkingDatabase = If(doc Is Nothing, Nothing, doc.Database)
            If doc IsNot Nothing Then RaiseEvent DocumentBecameCurrent(Me, New DocumentCollectionEventArgs(doc))
        End Sub

        Friend Sub Close(doc As Document)
            If Not m_Docs.Contains(doc) Then Return
            RaiseEvent DocumentToBeDestroyed(Me, New DocumentCollectionEventArgs(doc))
            m_Docs.Remove(doc)
            If doc Is m_Active Then MakeCurrent(m_Docs.LastOrDefault())
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Docs.ToArray().GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class Document
        Inherits Runtime.DisposableWrapper
        Public ReadOnly Property Name As String
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor
        ''' <summary>Strings given to AcadDocument.SendCommand (recorded and printed, not run).</summary>
        Public ReadOnly Property SentCommands As New List(Of String)
        Public Event CommandWillStart As CommandEventHandler
        Public Event CommandEnded As CommandEventHandler
        Public Event CommandCancelled As CommandEventHandler
        Public Event CommandFailed As CommandEventHandler

        Friend Sub New(name As String)
            Me.Name = name
            Database = New Database(True, False)
            Editor = New Editor(Me)
        End Sub

        Friend Enum CommandEvent
            WillStart
            Ended
            Cancelled
            Failed
        End Enum
        Friend Sub RaiseCommandEvent(kind As CommandEvent, globalName As String)
            Dim e As New CommandEventArgs(globalName)
            Select Case kind
                Case CommandEvent.WillStart : RaiseEvent CommandWillStart(Me, e)
                Case CommandEvent.Ended : RaiseEvent CommandEnded(Me, e)
                Case CommandEvent.Cancelled : RaiseEvent CommandCancelled(Me, e)
                Case Else : RaiseEvent CommandFailed(Me, e)
            End Select
        End Sub

        ''' <summary>
        ''' The returned object locks nothing in this stub, so code that skips the lock still runs
        ''' here. In AutoCAD the document stays locked until the DocumentLock is disposed, and
        ''' writes to an unlocked document from outside a command throw.
        ''' </summary>
        Public Function LockDocument() As DocumentLock
            Return New DocumentLock()
        End Function

        ''' <summary>Queues the string as typed input, run after the current command (a space ends each answer).</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            If HostLink.SendString IsNot Nothing Then HostLink.SendString(Me, command)
        End Sub

        ''' <summary>"Saves" the drawing as the text LIST prints (a plain stand-in for a DWG file) and closes it.</summary>
        Public Sub CloseAndSave(fileName As String)
            IO.File.WriteAllText(fileName, HostLink.Dump(Database))
            Core.Application.DocumentManager.Close(Me)
        End Sub
        Public Sub CloseAndDiscard()
            Core.Application.DocumentManager.Close(Me)
        End Sub

        Public Function GetAcadDocument() As Object
            Return New StandInAcadDocument(Me)
        End Function

        Public Overrides Sub Dispose()
        End Sub
    End Class

    Friend NotInheritable Class StandInAcadDocument
        Implements Interop.AcadDocument
        Private ReadOnly m_Doc As Document
        Friend Sub New(doc As Document)
            m_Doc = doc
        End Sub
        Public Sub SendCommand(command As String) Implements Interop.AcadDocument.SendCommand
            m_Doc.SentCommands.Add(command)
            HostLink.WriteLine("SendCommand: " & command)
        End Sub
    End Class

    Friend NotInheritable Class StandInAcadApplication
        Implements Interop.AcadApplication
        Public ReadOnly Property ActiveDocument As Interop.AcadDocument Implements Interop.AcadApplication.ActiveDocument
            Get
                Return New StandInAcadDocument(Core.Application.DocumentManager.MdiActiveDocument)
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Windows
    Public Class Window
        Public Property Visible As Boolean = True
        Public ReadOnly Property Handle As IntPtr
            Get
                ' Always zero in this stub, unlike AutoCAD, which gives the handle of its main
                ' window. Anything parented to this handle gets no real owner.
                Return IntPtr.Zero
            End Get
        End Property
    End Class
End Namespace

Namespace Autodesk.AutoCAD.Interop
    Public Interface AcadDocument
        Sub SendCommand(command As String)
    End Interface
    Public Interface AcadApplication
        ReadOnly Property ActiveDocument As AcadDocument
    End Interface
End Namespace

Namespace Autodesk.AutoCAD.Colors
    ''' <summary>Not used by the plug-in; the namespace has to exist.</summary>
    Public NotInheritable Class Color
        Private Sub New()
        End Sub
    End Class
End Namespace

Namespace Autodesk.AutoCAD.GraphicsInterface

    Public MustInherit Class Drawable
        Inherits Runtime.RXObject
    End Class

    Public Class Geometry
        ''' <summary>Preview drawing: accepted, not shown.</summary>
        Public Function Draw(value As Drawable) As Boolean
            Return True
        End Function
    End Class

    Public Class WorldGeometry
        Inherits Geometry
    End Class

    Public Class WorldDraw
        Public ReadOnly Property Geometry As New WorldGeometry()
    End Class

    Public Enum TransientDrawingMode
        DirectShortTerm = 0
        Highlight = 1
        DirectTopmost = 2
        Main = 3
        Contrast = 4
    End Enum

    ''' <summary>Keeps the transient markers added and not yet erased.</summary>
    Public Class TransientManager
        Public Shared ReadOnly Property CurrentTransientManager As New TransientManager()
        Public ReadOnly Property Transients As New List(Of Drawable)
        ''' <summary>
        ''' The mode, sub-mode and viewport numbers are ignored and nothing is drawn. AutoCAD
        ''' displays the marker with that mode in the listed viewports.
        ''' </summary>
        Public Function AddTransient(drawable As Drawable, mode As TransientDrawingMode, subDrawingMode As Integer, viewportNumbers As Global.Autodesk.AutoCAD.Geometry.IntegerCollection) As Boolean
            Transients.Add(drawable)
            Return True
        End Function
        Public Sub EraseTransient(drawable As Drawable, viewportNumbers As Global.Autodesk.AutoCAD.Geometry.IntegerCollection)
            Transients.Remove(drawable)
        End Sub
    End Class

End Namespace
