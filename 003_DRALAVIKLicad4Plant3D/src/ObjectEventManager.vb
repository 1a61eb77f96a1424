' Watches one drawing database for erased support objects and records those whose symbol carries a
' hanger mark. The constructor keeps the database and subscribes at once; EnableEventHandling and
' DisableEventHandling use the HandlersActive flag so the handler is attached at most once. On
' each erase the handler reads the XData of the support's symbol and, when it finds the
' "LICAD_OLE" marker and a string after "Hangermark", appends the object id and that mark to
' m_oids. Callers read the collected pairs through SelectedSupports; nothing in this class removes
' entries, so the list grows with every matching erase.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices

Public Class ObjectEventManager
    ' Flag to keep our object event handlers from being run multiple times
    Private HandlersActive As Boolean = False
    ''' <summary>
    ''' Returns the live list itself, so callers see later additions and any change they make
    ''' affects this object.
    ''' </summary>
    Public ReadOnly Property SelectedSupports As System.Collections.Generic.List(Of KeyValuePair(Of ObjectId, String))
        Get
            Return m_oids
        End Get
    End Property

    ''' <summary>
    ''' Each pair is the ObjectId of an erased support and its hanger mark, in the order the erase
    ''' events arrived.
    ''' </summary>
    Private m_oids As New System.Collections.Generic.List(Of KeyValuePair(Of ObjectId, String))
    Private m_db As Database = Nothing

    Public Sub New(dbToUse As Database)
        Dim msMethod As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
        LogAndPrint(ToString() & "." & msMethod & " started")
        m_db = dbToUse
        ' Subscribing in the constructor means erasures are recorded from the moment the object
        ' exists.
        EnableEventHandling()
    End Sub

    Public Sub EnableEventHandling()
        Dim msMethod As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
        LogAndPrint(ToString() & "." & msMethod & " started")
        ' Add our object event handlers, but only if not
        ' already done
        If HandlersActive = False Then
            ' The flag is set before subscribing, so repeated calls do not add the handler again;
            ' VB AddHandler would otherwise attach duplicates and each erase would be recorded
            ' twice.
            HandlersActive = True

            ' Object Erased
            Try
                AddHandler m_db.ObjectErased, AddressOf ObjectErasedEventHandler
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                LogAndPrint(ex)
            End Try
        End If
    End Sub

    Public Sub DisableEventHandling()
        Dim msMethod As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
        LogAndPrint(ToString() & "." & msMethod & " started")
        If HandlersActive = True Then
            HandlersActive = False
            Try
                ' AddressOf builds a delegate equal to the one added, so RemoveHandler detaches
                ' that subscription.
                RemoveHandler m_db.ObjectErased, AddressOf ObjectErasedEventHandler
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                LogAndPrint(ex)
            End Try
        End If
    End Sub

    Private Sub ObjectErasedEventHandler(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.ObjectErasedEventArgs)
        Dim msMethod As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
        LogAndPrint(ToString() & "." & msMethod & " started")
        ' The event fires for both erase and unerase; an unerase (for example after undo) is only
        ' logged and leaves m_oids unchanged.
        If e.Erased = True Then
            LogAndPrint(e.DBObject.GetRXClass().ToString & " is being erased")
            Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = Nothing
            Try
                ' Only DRALAVIK_Support objects or types derived from it are examined.
                If (e.DBObject.GetRXClass().IsDerivedFrom(Autodesk.AutoCAD.Runtime.RXObject.GetClass(GetType(SupportClasses.DRALAVIK_Support)))) Then
                    Dim o As Autodesk.ProcessPower.PnP3dObjects.Support = e.DBObject
                    If Not IsDBNull(o) Then
                        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = e.DBObject.[Database].TransactionManager.StartTransaction()
                            ' The XData is read from the object at o.SymbolId, not from the
                            ' support entity, opened read-only inside a short transaction.
                            Using xobj As Autodesk.AutoCAD.DatabaseServices.DBObject = tr.GetObject(o.SymbolId, OpenMode.ForRead)
                                rb = xobj.XData
                                xobj.Dispose()
                            End Using
                        End Using
                    End If
                End If

                If Not rb Is Nothing Then
                    Dim oid As Autodesk.AutoCAD.DatabaseServices.ObjectId = New ObjectId()
                    Dim HangerMark As String = ""
                    Dim iIndxLicado As Integer = -1
                    Try
                        If Not rb Is Nothing Then
                            Dim iIndxHangermark As Integer = -1
                            Dim iIndxCount As Integer = -1
                            For Each typValue As Autodesk.AutoCAD.DatabaseServices.TypedValue In rb.AsArray()
                                iIndxCount += 1

                                ' Remembers the position of the first string value "Hangermark";
                                ' 1000 is the XData type code for a string.
                                If iIndxHangermark = -1 And typValue.TypeCode = CType(1000, Short) AndAlso typValue.Value.ToString = "Hangermark" Then
                                    iIndxHangermark = iIndxCount
                                End If


                                ' The string right after "Hangermark" is taken as the mark; for
                                ' XData of a regapp name, "LICAD_OLE", "Hangermark", "H-12" the
                                ' mark is "H-12" at index 3 and the loop stops there.
                                If iIndxHangermark + 1 = iIndxCount And typValue.TypeCode = CType(1000, Short) Then
                                    oid = e.DBObject.ObjectId
                                    HangerMark = CType(typValue.Value, String)
                                    Exit For
                                End If

                                ' Because the loop stops at the mark value, "LICAD_OLE" is only
                                ' seen if it comes before that value.
                                If iIndxLicado = -1 And typValue.TypeCode = CType(1000, Short) AndAlso typValue.Value.ToString = "LICAD_OLE" Then
                                    iIndxLicado = iIndxCount
                                End If
                            Next

                            ' A pair is recorded only when both the marker and a non-empty mark
                            ' were found.
                            If iIndxLicado <> -1 And Not IsNothing(oid) And HangerMark <> "" Then
                                m_oids.Add(New System.Collections.Generic.KeyValuePair(Of ObjectId, String)(oid, HangerMark))
                            End If
                        End If
                    Catch ex As System.Exception
                        ' Errors inside the XData scan are shown to the user, while AutoCAD
                        ' exceptions from the outer block are only logged.
                        ShowExceptionMessage(ex)
                    End Try
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                LogAndPrint(ex)
            Finally
                ' The result buffer is disposed in every path, whether or not a mark was found.
                If rb IsNot Nothing Then rb.Dispose()
            End Try
        Else
            LogAndPrint(e.DBObject.GetRXClass().ToString & " is being unerased !!!")
        End If
    End Sub
End Class
