' Records, for one drawing database, the supports whose erasure it observes. The constructor
' subscribes to the database's ObjectErased event. For each erased object whose class derives from
' DRALAVIK_Support, the handler searches the XData of the support's symbol for a LICAD_OLE marker
' and a Hangermark value. Matches are appended as ObjectId/hangermark pairs to the list exposed
' through SelectedSupports. EnableEventHandling and DisableEventHandling toggle the subscription,
' guarded by a flag so the handler is attached at most once.
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.ProcessPower.PnP3dObjects

Imports DRALAVIK.Licad4Plant3D.SupportClasses


Public Class ObjectEventManager

    ''' <summary>
    ''' Guards against adding or removing the handler twice. A double subscription would run the
    ''' handler twice per erase and add duplicate entries.
    ''' </summary>
    Private HandlersActive As Boolean = False

    Private m_oids As New List(Of KeyValuePair(Of ObjectId, String))
    Public ReadOnly Property SelectedSupports() As List(Of KeyValuePair(Of ObjectId, String))
        Get
            ' Returns the live list itself, so callers see entries as they are added; nothing in
            ' this class clears it.
            Return m_oids
        End Get
    End Property

    Private m_db As Database = Nothing

    Private Sub ObjectErasedEventHandler(ByVal sender As Object, ByVal e As ObjectErasedEventArgs)
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint(ToString() & "." & MethodName & " started")

        ' An un-erase, for example through Undo, is only logged, and an entry added at erase time
        ' stays in the list.
        If e.Erased Then
            LogAndPrint(e.DBObject.GetRXClass().ToString + " is being erased")

            Dim oemXDataBuffer As ResultBuffer = Nothing
            Try

                If e.DBObject.GetRXClass().IsDerivedFrom(RXObject.GetClass(GetType(DRALAVIK_Support))) Then

                    Dim oemSupport As Support = CType(e.DBObject, Support)
                    If Not IsDBNull(oemSupport) Then
                        Using myTransaction As Transaction = e.DBObject.Database.TransactionManager.StartTransaction
                            ' The XData is read from the support's symbol object rather than from
                            ' the erased object itself. The transaction only reads and is never
                            ' committed.
                            Using MyDBObject As DBObject = myTransaction.GetObject(oemSupport.SymbolId, OpenMode.ForRead)
                                oemXDataBuffer = MyDBObject.XData
                                MyDBObject.Dispose()
                            End Using
                        End Using
                    End If
                End If

                If Not oemXDataBuffer Is Nothing Then
                    Dim oemOid As New ObjectId
                    Dim oemHangermark As String = ""
                    ' Actually OLE is not inserted as visible, but the 1000 string is still used for indicating the related LICAD_OLE
                    Dim oemOLEIndex As Integer = -1
                    Try
                        If oemXDataBuffer IsNot Nothing Then
                            Dim oemHangermarkIndex As Integer = -1
                            Dim oemTypedValueCount As Integer = -1
                            ' Example: the values [1001 app, 1000 LICAD_OLE, 1000 Hangermark, 1000
                            ' H-1] get counts 0 to 3. LICAD_OLE sets index 1 and Hangermark sets
                            ' index 2, so the string at 3 becomes the hangermark and the loop
                            ' exits.
                            Dim tva() As TypedValue = oemXDataBuffer.AsArray()
                            For Each tv As TypedValue In tva
                                oemTypedValueCount += 1

                                If oemHangermarkIndex = -1 And tv.TypeCode = CInt(DxfCode.ExtendedDataAsciiString) Then
                                    If tv.Value.ToString = "Hangermark" Then
                                        oemHangermarkIndex = oemTypedValueCount
                                    End If
                                End If
                                ' The loop exits at the hangermark value, so a LICAD_OLE marker
                                ' placed after it is never seen and the pair is not added.
                                If oemHangermarkIndex + 1 = oemTypedValueCount And tv.TypeCode = CInt(DxfCode.ExtendedDataAsciiString) Then
                                    ' The stored id is the erased support's own id, not the id of
                                    ' the symbol the XData came from.
                                    oemOid = e.DBObject.ObjectId
                                    oemHangermark = CType(tv.Value, String)
                                    Exit For
                                End If
                                If oemOLEIndex = -1 And tv.TypeCode = CInt(DxfCode.ExtendedDataAsciiString) Then
                                    If tv.Value.ToString = "LICAD_OLE" Then
                                        oemOLEIndex = oemTypedValueCount
                                    End If
                                End If

                            Next
                            If Not oemOLEIndex = -1 And Not IsNothing(oemOid) And Not oemHangermark = "" Then
                                m_oids.Add(New KeyValuePair(Of ObjectId, String)(oemOid, oemHangermark))
                            End If
                        End If
                    Catch ex As System.Exception
                        ShowExceptionMessage(ex)
                    End Try
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                LogAndPrint(ex)
            Finally
                ' The buffer is disposed whether or not parsing succeeded. Parsing errors go to
                ' ShowExceptionMessage, while AutoCAD runtime errors from opening the symbol are
                ' only logged.
                If oemXDataBuffer IsNot Nothing Then oemXDataBuffer.Dispose()
            End Try
        Else
            LogAndPrint(e.DBObject.GetRXClass().ToString + " is being unerased !!!")
        End If
    End Sub

    Public Sub EnableEventHandling()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint(ToString() & "." & MethodName & " started")

        If Not HandlersActive Then
            HandlersActive = True
            Try
                ' Requires m_db to be set; the constructor assigns it before calling this method.
                AddHandler m_db.ObjectErased, AddressOf ObjectErasedEventHandler
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                LogAndPrint(ex)
            End Try
        End If
    End Sub

    Public Sub DisableEventHandling()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint(ToString() & "." & MethodName & " started")

        If HandlersActive Then
            HandlersActive = False
            Try
                ' A new AddressOf still detaches the same handler, because delegates to the same
                ' instance method compare as equal.
                RemoveHandler m_db.ObjectErased, AddressOf ObjectErasedEventHandler
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                LogAndPrint(ex)
            End Try
        End If
    End Sub

    Public Sub New(ByVal dbToUse As Database)
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint(ToString() & "." & MethodName & " started")

        m_db = dbToUse
        ' Handling starts as soon as the object exists, so erasures are recorded from construction
        ' onward.
        EnableEventHandling()
    End Sub
End Class
