' Stand-in for the CAD host's .NET API: the drawing database (namespace Autodesk.AutoCAD.DatabaseServices).
' An in-memory model: objects by id, symbol tables, transactions that discard their new objects on abort,
' xdata, erase flags with the ObjectErased event. Entities are in Entities.vb. Only what the plug-in calls.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Enum MeasurementValue
        English = 0
        Metric = 1
    End Enum

    Public Enum DxfCode As Short
        Start = 0
        Text = 1
        BlockName = 2
        LayerName = 8
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataControlString = 1002
        ExtendedDataLayerName = 1003
        ExtendedDataHandle = 1005
        ExtendedDataXCoordinate = 1010
        ExtendedDataWorldXCoordinate = 1011
        ExtendedDataReal = 1040
        ExtendedDataDist = 1041
        ExtendedDataScale = 1042
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
    End Enum

    ''' <summary>Identifies an object of a database: the database plus a handle; Nothing is the null id.</summary>
    Public Structure ObjectId
        Private ReadOnly m_Db As Database
        Private ReadOnly m_Handle As Long
        Friend Sub New(db As Database, handle As Long)
            m_Db = db : m_Handle = handle
        End Sub
        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return m_Db Is Nothing
            End Get
        End Property
        ''' <summary>The handle (shown in hex by LIST and typed in hex to ERASE).</summary>
        Public ReadOnly Property Handle As Long
            Get
                ' A plain Long here; AutoCAD's ObjectId.Handle is a Handle structure.
                Return m_Handle
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return m_Db
            End Get
        End Property
        Friend ReadOnly Property Target As DBObject
            Get
                Return If(m_Db Is Nothing, Nothing, m_Db.Find(m_Handle))
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Dim o As DBObject = Target
                Return o IsNot Nothing AndAlso o.IsErased
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Target IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                Dim o As DBObject = Target
                Return If(o Is Nothing, Nothing, o.GetRXClass())
            End Get
        End Property
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.m_Db Is b.m_Db AndAlso a.m_Handle = b.m_Handle
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso DirectCast(obj, ObjectId) = Me
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return m_Handle.GetHashCode()
        End Function
        Public Overrides Function ToString() As String
            Return "(" & m_Handle.ToString() & ")"
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits DisposableWrapper
        Implements IEnumerable
        Private ReadOnly m_List As New List(Of ObjectId)
        Public Sub New()
        End Sub
        Public Sub New(ids As ObjectId())
            m_List.AddRange(ids)
        End Sub
        Public Function Add(id As ObjectId) As Integer
            m_List.Add(id)
            Return m_List.Count - 1
        End Function
        Public Sub Remove(id As ObjectId)
            m_List.Remove(id)
        End Sub
        Public Function Contains(id As ObjectId) As Boolean
            Return m_List.Contains(id)
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return m_List.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return m_List(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class DBObjectCollection
        Inherits DisposableWrapper
        Implements IEnumerable
        Private ReadOnly m_List As New List(Of DBObject)
        Public Sub New()
        End Sub
        Public Function Add(o As DBObject) As Integer
            m_List.Add(o)
            Return m_List.Count - 1
        End Function
        Public Sub Remove(o As DBObject)
            m_List.Remove(o)
        End Sub
        Public Sub Clear()
            m_List.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return m_List.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As DBObject
            Get
                Return m_List(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.ToArray().GetEnumerator()
        End Function
    End Class

    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode) : Me.Value = value
        End Sub
        Public Sub New(typeCode As Integer)
            Me.New(typeCode, Nothing)
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & TypeCode.ToString() & "," & Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public NotInheritable Class ResultBuffer
        Inherits DisposableWrapper
        Implements IEnumerable
        Private ReadOnly m_Values As New List(Of TypedValue)
        Public Sub New()
        End Sub
        Public Sub New(ParamArray values As TypedValue())
            m_Values.AddRange(values)
        End Sub
        Public Sub Add(value As TypedValue)
            m_Values.Add(value)
        End Sub
        Public Function AsArray() As TypedValue()
            Return m_Values.ToArray()
        End Function
        Public Function GetEnumerator() As ResultBufferEnumerator
            Return New ResultBufferEnumerator(m_Values.ToArray())
        End Function
        Private Function GetEnumeratorObj() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Public Overrides Function ToString() As String
            Return String.Join(" ", m_Values)
        End Function
    End Class

    Public NotInheritable Class ResultBufferEnumerator
        Implements IEnumerator
        Private ReadOnly m_Values As TypedValue()
        Private m_Pos As Integer = -1
        Friend Sub New(values As TypedValue())
            m_Values = values
        End Sub
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            If m_Pos < m_Values.Length Then m_Pos += 1
            Return m_Pos < m_Values.Length
        End Function
        Public ReadOnly Property Current As TypedValue
            Get
                Return m_Values(m_Pos)
            End Get
        End Property
        Private ReadOnly Property CurrentObj As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property
        Public Sub Reset() Implements IEnumerator.Reset
            m_Pos = -1
        End Sub
    End Class

    Public Class ObjectErasedEventArgs
        Inherits EventArgs
        Public ReadOnly Property DBObject As DBObject
        Public ReadOnly Property Erased As Boolean
        Public Sub New(obj As DBObject, erased As Boolean)
            DBObject = obj : Me.Erased = erased
        End Sub
    End Class

    Public Delegate Sub ObjectErasedEventHandler(sender As Object, e As ObjectErasedEventArgs)

    ''' <summary>Summary info of a drawing; only the custom properties (set with Database.SetCustomProperty).</summary>
    Public Structure DatabaseSummaryInfo
        Friend Props As Dictionary(Of String, String)
        Public ReadOnly Property CustomProperties As IDictionaryEnumerator
            Get
                Return If(Props, New Dictionary(Of String, String)).GetEnumerator()
            End Get
        End Property
    End Structure

    Public NotInheritable Class HostApplicationServices
        Private Sub New()
        End Sub
        Public Shared Property WorkingDatabase As Database
    End Class

    Public NotInheritable Class Database
        Inherits RXObject
        Private ReadOnly m_Objects As New Dictionary(Of Long, DBObject)
        Private m_NextHandle As Long = &H10
        Private ReadOnly m_Props As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Property TransactionManager As TransactionManager
        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property LayerTableId As ObjectId
        Public ReadOnly Property UcsTableId As ObjectId
        Public ReadOnly Property ViewportTableId As ObjectId
        Public ReadOnly Property RegAppTableId As ObjectId
        Friend ReadOnly ModelSpaceId As ObjectId
        Friend ReadOnly ActiveViewportId As ObjectId
        Public Property Measurement As MeasurementValue = MeasurementValue.Metric
        Public Event ObjectErased As ObjectErasedEventHandler

        ''' <summary>A new drawing: *Model_Space/*Paper_Space, layer "0", regapp "ACAD", viewport "*Active", no UCS.</summary>
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            ' Both constructor arguments are ignored, so the default tables and records are always
            ' built. AutoCAD builds an empty database when buildDefaultDrawing is False.
            TransactionManager = New TransactionManager(Me)
            BlockTableId = AddObject(New BlockTable(), Nothing)
            LayerTableId = AddObject(New LayerTable(), Nothing)
            UcsTableId = AddObject(New UcsTable(), Nothing)
            ViewportTableId = AddObject(New ViewportTable(), Nothing)
            RegAppTableId = AddObject(New RegAppTable(), Nothing)
            ModelSpaceId = AddRecord(BlockTableId, New BlockTableRecord() With {.Name = BlockTableRecord.ModelSpace})
            AddRecord(BlockTableId, New BlockTableRecord() With {.Name = BlockTableRecord.PaperSpace})
            AddRecord(LayerTableId, New LayerTableRecord() With {.Name = "0"})
            AddRecord(RegAppTableId, New RegAppTableRecord() With {.Name = "ACAD"})
            ActiveViewportId = AddRecord(ViewportTableId, New ViewportTableRecord() With {.Name = "*Active"})
        End Sub

        Private Function AddRecord(tableId As ObjectId, rec As SymbolTableRecord) As ObjectId
            Return DirectCast(tableId.Target, SymbolTable).Add(rec)
        End Function

        Public Property SummaryInfo As DatabaseSummaryInfo
            Get
                Return New DatabaseSummaryInfo() With {.Props = m_Props}
            End Get
            Set(value As DatabaseSummaryInfo)
                If value.Props IsNot Nothing AndAlso value.Props IsNot m_Props Then
                    m_Props.Clear()
                    For Each kv In value.Props : m_Props(kv.Key) = kv.Value : Next
                End If
            End Set
        End Property

        ''' <summary>Sets a custom drawing property (the host's DWGPROPS command).</summary>
        Public Sub SetCustomProperty(key As String, value As String)
            m_Props(key) = value
        End Sub

        ''' <summary>Removes from ids every block definition still inserted by a live block reference.</summary>
        Public Sub Purge(ids As ObjectIdCollection)
            ' Only block definitions are checked, and only against block references. Every other
            ' id stays in the list, layer "0" included. AutoCAD also removes ids of objects that
            ' are referenced in other ways or can never be purged, such as layer 0.
            For Each id As ObjectId In ids
                Dim btr As BlockTableRecord = TryCast(id.Target, BlockTableRecord)
                If btr IsNot Nothing AndAlso btr.GetBlockReferenceIds(True, False).Count > 0 Then ids.Remove(id)
            Next
        End Sub

        ''' <summary>All objects of the database (erased ones included), in creation order.</summary>
        Friend ReadOnly Property Objects As IEnumerable(Of DBObject)
            Get
                Return m_Objects.Values.ToArray()
            End Get
        End Property

        Friend Function Find(handle As Long) As DBObject
            Dim o As DBObject = Nothing
            m_Objects.TryGetValue(handle, o)
            Return o
        End Function

        Friend Function AddObject(obj As DBObject, owner As ObjectId) As ObjectId
            If obj.Database IsNot Nothing Then Throw New Runtime.Exception(ErrorStatus.AlreadyInDb)
            Dim h As Long = m_NextHandle
            m_NextHandle += 1
            m_Objects(h) = obj
            obj.SetDatabase(Me, h, owner)
            TransactionManager.NoteAdded(obj)
            Return obj.ObjectId
        End Function

        ''' <summary>Takes a new object out again (transaction abort).</summary>
        Friend Sub RemoveObject(obj As DBObject)
            Dim owner = obj.OwnerId.Target
            If TypeOf owner Is BlockTableRecord Then DirectCast(owner, BlockTableRecord).m_Entities.Remove(obj.ObjectId)
            If TypeOf owner Is SymbolTable Then DirectCast(owner, SymbolTable).m_Records.Remove(obj.ObjectId)
            m_Objects.Remove(obj.Handle)
            obj.SetDatabase(Nothing, 0, Nothing)
        End Sub

        Friend Sub OnErased(obj As DBObject, erased As Boolean)
            RaiseEvent ObjectErased(Me, New ObjectErasedEventArgs(obj, erased))
        End Sub

        Friend Function LayerExists(name As String) As Boolean
            Return DirectCast(LayerTableId.Target, SymbolTable).Has(name)
        End Function

        Public Overrides Sub Dispose()
            ' The drawing stays usable: Dispose on a Database only releases the wrapper.
        End Sub
    End Class

    Public Class TransactionManager
        Inherits RXObject
        Private ReadOnly m_Db As Database
        Friend ReadOnly m_Stack As New List(Of Transaction)
        Friend Sub New(db As Database)
            m_Db = db
        End Sub
        Public Function StartTransaction() As Transaction
            Dim tr As New Transaction(Me)
            m_Stack.Add(tr)
            Return tr
        End Function
        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(m_Stack.Count = 0, Nothing, m_Stack(m_Stack.Count - 1))
            End Get
        End Property
        Public ReadOnly Property NumberOfActiveTransactions As Integer
            Get
                Return m_Stack.Count
            End Get
        End Property
        Friend Sub NoteAdded(obj As DBObject)
            If TopTransaction IsNot Nothing Then TopTransaction.m_Added.Add(obj)
        End Sub
        Public Overrides Sub Dispose()
        End Sub
    End Class

    ''' <summary>Commit keeps the objects added while it was the top transaction (passing them to an outer one);
    ''' Abort, or Dispose without Commit, removes them again. Other changes are not rolled back.</summary>
    Public Class Transaction
        Inherits RXObject
        Private ReadOnly m_Mgr As TransactionManager
        Friend ReadOnly m_Added As New List(Of DBObject)
        Private m_Done As Boolean
        Friend Sub New(mgr As TransactionManager)
            m_Mgr = mgr
        End Sub
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return m_Mgr
            End Get
        End Property

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(id, mode, openErased, False)
        End Function
        ''' <summary>
        ''' The open mode and forceOpenOnLockedLayer are ignored, and the same in-memory object is
        ''' handed back every time. Objects opened ForRead can therefore be changed in this stub.
        ''' AutoCAD throws when an object opened for read is modified, and refuses write access on a
        ''' locked layer unless forced.
        ''' </summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            If id.IsNull Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            Dim o As DBObject = id.Target
            If o Is Nothing Then Throw New Runtime.Exception(ErrorStatus.UnknownHandle)
            If o.IsErased AndAlso Not openErased Then Throw New Runtime.Exception(ErrorStatus.WasErased)
            Return o
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            ' With add set to True nothing happens here, because Database.AddObject already tied
            ' the object to the top transaction, even if this call is never made. In AutoCAD the
            ' object joins the transaction only through this call.
            If Not add AndAlso obj.Database IsNot Nothing Then obj.Database.RemoveObject(obj)
        End Sub

        Public Sub Commit()
            If m_Done Then Throw New Runtime.Exception(ErrorStatus.NotApplicable, "Transaction already ended")
            Finish()
            If m_Mgr.TopTransaction IsNot Nothing Then m_Mgr.TopTransaction.m_Added.AddRange(m_Added)
            m_Added.Clear()
        End Sub

        Public Sub Abort()
            If m_Done Then Return
            Finish()
            For i As Integer = m_Added.Count - 1 To 0 Step -1
                If m_Added(i).Database IsNot Nothing Then m_Added(i).Database.RemoveObject(m_Added(i))
            Next
            m_Added.Clear()
        End Sub

        Private Sub Finish()
            m_Done = True
            m_Mgr.m_Stack.Remove(Me)
        End Sub

        Public Overrides Sub Dispose()
            If Not m_Done Then Abort()
            MyBase.Dispose()
        End Sub
    End Class

    ''' <summary>Base of every database object. Dispose does not touch the database.</summary>
    Public MustInherit Class DBObject
        Inherits GraphicsInterface.Drawable
        Private m_Db As Database
        Private m_Handle As Long
        Private m_Owner As ObjectId
        Private m_Erased As Boolean
        Private m_XData As TypedValue()

        Friend Overridable Sub SetDatabase(db As Database, handle As Long, owner As ObjectId)
            m_Db = db : m_Handle = handle : m_Owner = owner
        End Sub
        Public ReadOnly Property Database As Database
            Get
                Return m_Db
            End Get
        End Property
        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(m_Db Is Nothing, ObjectId.Null, New ObjectId(m_Db, m_Handle))
            End Get
        End Property
        Public ReadOnly Property Handle As Long
            Get
                Return m_Handle
            End Get
        End Property
        Public ReadOnly Property OwnerId As ObjectId
            Get
                Return m_Owner
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return m_Erased
            End Get
        End Property

        ''' <summary>Extended data; the getter hands back a new buffer holding what was set (Nothing if none).</summary>
        Public Property XData As ResultBuffer
            Get
                Return If(m_XData Is Nothing, Nothing, New ResultBuffer(m_XData))
            End Get
            Set(value As ResultBuffer)
                m_XData = If(value Is Nothing, Nothing, value.AsArray())
            End Set
        End Property

        ''' <summary>
        ''' UpgradeOpen and DowngradeOpen do nothing in this stub, since open modes are not tracked.
        ''' In AutoCAD they switch an opened object between read and write access.
        ''' </summary>
        Public Sub UpgradeOpen()
        End Sub
        Public Sub DowngradeOpen()
        End Sub

        Public Sub [Erase]()
            [Erase](True)
        End Sub
        Public Sub [Erase](eraseIt As Boolean)
            ' No open-for-write check is made here. AutoCAD throws when an object opened only for
            ' read is erased.
            If m_Db Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            If m_Erased = eraseIt Then Return
            m_Erased = eraseIt
            m_Db.OnErased(Me, eraseIt)
        End Sub

        ''' <summary>A copy that belongs to no database.</summary>
        Public Overrides Function Clone() As Object
            Dim c As DBObject = DirectCast(MyBase.Clone(), DBObject)
            c.m_Db = Nothing : c.m_Handle = 0 : c.m_Owner = Nothing : c.m_Erased = False
            Return c
        End Function

        Public Overrides Function ToString() As String
            Return Me.GetType().Name & If(m_Db Is Nothing, "", " " & m_Handle.ToString("X"))
        End Function
    End Class

    ' ---- symbol tables -------------------------------------------------------------------------------------

    ''' <summary>Names compare case-insensitively. Has(name) also sees erased records (as the host does);
    ''' the indexer prefers a live record; enumeration skips erased records (IncludingErased does not).</summary>
    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable
        Friend ReadOnly m_Records As New List(Of ObjectId)

        Public Function Add(value As SymbolTableRecord) As ObjectId
            If Database Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            If String.IsNullOrEmpty(value.Name) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "Empty symbol name")
            If Find(value.Name, False) IsNot Nothing Then Throw New Runtime.Exception(ErrorStatus.DuplicateRecordName, "Duplicate record name: " & value.Name)
            Dim id As ObjectId = Database.AddObject(value, ObjectId)
            m_Records.Add(id)
            value.OnAdded()
            Return id
        End Function

        Friend Function Find(name As String, includeErased As Boolean) As SymbolTableRecord
            Dim erased As SymbolTableRecord = Nothing
            For Each id In m_Records
                Dim r As SymbolTableRecord = DirectCast(id.Target, SymbolTableRecord)
                If String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase) Then
                    If Not r.IsErased Then Return r
                    erased = r
                End If
            Next
            Return If(includeErased, erased, Nothing)
        End Function

        Public Function Has(key As String) As Boolean
            Return Find(key, True) IsNot Nothing
        End Function
        Public Function Has(id As ObjectId) As Boolean
            Return m_Records.Contains(id)
        End Function

        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Dim r As SymbolTableRecord = Find(key, True)
                If r Is Nothing Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, "Key not found: " & key)
                Return r.ObjectId
            End Get
        End Property

        Public ReadOnly Property IncludingErased As IEnumerable
            Get
                Return m_Records.ToArray()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Records.Where(Function(id) Not id.IsErased).ToArray().GetEnumerator()
        End Function
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Private m_Name As String = ""
        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                Dim table As SymbolTable = TryCast(OwnerId.Target, SymbolTable)
                If table IsNot Nothing Then
                    Dim other As SymbolTableRecord = table.Find(value, False)
                    If other IsNot Nothing AndAlso other IsNot Me Then Throw New Runtime.Exception(ErrorStatus.DuplicateRecordName, "Duplicate record name: " & value)
                End If
                m_Name = value
            End Set
        End Property
        Friend Overridable Sub OnAdded()
        End Sub
    End Class

    Public NotInheritable Class BlockTable
        Inherits SymbolTable
    End Class

    ''' <summary>A block definition: holds its entities (AppendEntity before the record is in the database
    ''' keeps them until SymbolTable.Add).</summary>
    Public NotInheritable Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable
        Public Shared ReadOnly Property ModelSpace As String = "*Model_Space"
        Public Shared ReadOnly Property PaperSpace As String = "*Paper_Space"
        Friend ReadOnly m_Entities As New List(Of ObjectId)
        Private ReadOnly m_Pending As New List(Of Entity)
        Public Property Origin As Point3d

        Public Function AppendEntity(e As Entity) As ObjectId
            If e.Database IsNot Nothing Then Throw New Runtime.Exception(ErrorStatus.AlreadyInDb)
            If Database Is Nothing Then
                m_Pending.Add(e)
                Return ObjectId.Null
            End If
            Dim id As ObjectId = Database.AddObject(e, ObjectId)
            m_Entities.Add(id)
            Return id
        End Function

        Friend Overrides Sub OnAdded()
            For Each e In m_Pending : AppendEntity(e) : Next
            m_Pending.Clear()
        End Sub

        Public ReadOnly Property IsLayout As Boolean
            Get
                Return Name.StartsWith("*Model", StringComparison.OrdinalIgnoreCase) OrElse Name.StartsWith("*Paper", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        ''' <summary>Ids of the live block references that insert this definition.</summary>
        Public Function GetBlockReferenceIds(directOnly As Boolean, forceValidity As Boolean) As ObjectIdCollection
            ' directOnly and forceValidity are ignored. Only references whose own definition is
            ' this record are found, so insertions nested inside other blocks are missed even when
            ' directOnly is False; AutoCAD includes those indirect references in that case.
            Dim ids As New ObjectIdCollection()
            If Database Is Nothing Then Return ids
            For Each o In Database.Objects
                Dim br As BlockReference = TryCast(o, BlockReference)
                If br IsNot Nothing AndAlso Not br.IsErased AndAlso br.BlockTableRecord = ObjectId Then ids.Add(br.ObjectId)
            Next
            Return ids
        End Function

        Public ReadOnly Property IncludingErased As IEnumerable
            Get
                Return m_Entities.ToArray()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Entities.Where(Function(id) Not id.IsErased).ToArray().GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class LayerTable
        Inherits SymbolTable
    End Class

    Public NotInheritable Class LayerTableRecord
        Inherits SymbolTableRecord
    End Class

    Public NotInheritable Class RegAppTable
        Inherits SymbolTable
    End Class

    Public NotInheritable Class RegAppTableRecord
        Inherits SymbolTableRecord
    End Class

    Public NotInheritable Class UcsTable
        Inherits SymbolTable
    End Class

    Public NotInheritable Class UcsTableRecord
        Inherits SymbolTableRecord
        Public Property Origin As Point3d
        Public Property XAxis As Vector3d = Vector3d.XAxis
        Public Property YAxis As Vector3d = Vector3d.YAxis
    End Class

    Public NotInheritable Class ViewportTable
        Inherits SymbolTable
    End Class

    Public NotInheritable Class ViewportTableRecord
        Inherits SymbolTableRecord
        Public Property IconAtOrigin As Boolean
        Public Property IconEnabled As Boolean = True
        Public ReadOnly Property UcsName As ObjectId

        Public Sub SetUcs(ucsId As ObjectId)
            If Not TypeOf ucsId.Target Is UcsTableRecord Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "Not a UCS")
            _UcsName = ucsId
        End Sub

        ''' <summary>The UCS set with SetUcs, else the world system.</summary>
        Public ReadOnly Property Ucs As CoordinateSystem3d
            Get
                Dim r As UcsTableRecord = TryCast(UcsName.Target, UcsTableRecord)
                If r Is Nothing Then Return New CoordinateSystem3d(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis)
                Return New CoordinateSystem3d(r.Origin, r.XAxis, r.YAxis)
            End Get
        End Property
    End Class

End Namespace
