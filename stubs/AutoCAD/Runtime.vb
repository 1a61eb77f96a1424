' Stand-in for the CAD host's .NET API: namespace Autodesk.AutoCAD.Runtime (command attribute, extension
' application interface, host exception, DisposableWrapper base and runtime class identity). Only what the plug-in calls.
Namespace Autodesk.AutoCAD.Runtime

    <Flags>
    Public Enum CommandFlags
        Modal = 0
        Transparent = 1
        UsePickSet = 2
    End Enum

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GroupName As String
        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property Flags As CommandFlags
        Public Sub New(groupName As String, globalName As String, flags As CommandFlags)
            Me.GroupName = groupName : Me.GlobalName = globalName : Me.Flags = flags
        End Sub
        Public Sub New(globalName As String)
            Me.New("", globalName, CommandFlags.Modal)
        End Sub
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    Public Enum ErrorStatus
        OK = 0
        InvalidInput = 3
        KeyNotFound = 5
        DuplicateRecordName = 12
        NullObjectId = 15
        WasErased = 30
        UnknownHandle = 42
        AlreadyInDb = 52
        NotInDatabase = 160
        InvalidLayer = 163
        NotApplicable = 161
    End Enum

    ''' <summary>Host-side failure (thrown by the stand-in where the host throws).</summary>
    Public Class Exception
        Inherits System.Exception
        Public ReadOnly Property ErrorStatus As ErrorStatus
        Public Sub New(status As ErrorStatus, Optional message As String = Nothing)
            MyBase.New(If(message, status.ToString()))
            ErrorStatus = status
        End Sub
    End Class

    ''' <summary>Base of the API objects. Dispose never destroys database state; = and &lt;&gt; compare references.</summary>
    Public MustInherit Class DisposableWrapper
        Implements IDisposable
        Protected Sub New()
        End Sub
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return m_Disposed
            End Get
        End Property
        Private m_Disposed As Boolean
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            m_Disposed = True
        End Sub
        Public Shared Operator =(a As DisposableWrapper, b As DisposableWrapper) As Boolean
            Return a Is b
        End Operator
        Public Shared Operator <>(a As DisposableWrapper, b As DisposableWrapper) As Boolean
            Return a IsNot b
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return obj Is Me
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Me)
        End Function
    End Class

    Public Class RXObject
        Inherits DisposableWrapper
        Public Function GetRXClass() As RXClass
            Return RXClass.Of(Me.GetType())
        End Function
        ''' <summary>Member-wise copy, not in any database; subclasses deep-copy their own lists.</summary>
        Public Overridable Function Clone() As Object
            Return MemberwiseClone()
        End Function
        Public Shared Function GetClass(t As Type) As RXClass
            Return RXClass.Of(t)
        End Function
    End Class

    Public Class RXClass
        Inherits RXObject
        Public ReadOnly Property Type As Type
        Private Sub New(t As Type)
            Type = t
        End Sub
        Private Shared ReadOnly s_Classes As New Dictionary(Of Type, RXClass)
        Friend Shared Function [Of](t As Type) As RXClass
            If t Is Nothing Then Return Nothing
            SyncLock s_Classes
                If Not s_Classes.ContainsKey(t) Then s_Classes(t) = New RXClass(t)
                Return s_Classes(t)
            End SyncLock
        End Function
        ''' <summary>
        ''' In this stub Name is the .NET type name, such as Line, whereas AutoCAD reports the
        ''' ObjectARX class name, such as AcDbLine; IsDerivedFrom here likewise follows .NET
        ''' assignability.
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                Return Type.Name
            End Get
        End Property
        Public Function IsDerivedFrom(other As RXClass) As Boolean
            Return other IsNot Nothing AndAlso other.Type.IsAssignableFrom(Type)
        End Function
        Public Overrides Function ToString() As String
            Return Type.Name
        End Function
    End Class

End Namespace
