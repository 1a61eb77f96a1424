' Records supports as they are erased from one drawing database. The constructor stores the
' database and subscribes to its ObjectErased event. The handler scans each erased object's
' extended data and, when it finds a "LICAD_OLE" marker and a string following "Hangermark",
' appends the object's id and that string to the list exposed by SelectedSupports.
' EnableEventHandling and DisableEventHandling toggle the subscription, and HandlersActive keeps
' it from being added twice.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Reflection

Public Class ObjectEventManager
    ''' <summary>
    ''' Without this guard a second AddHandler would run the handler twice per erase and record each
    ''' support twice.
    ''' </summary>
    Dim HandlersActive As Boolean = False
    Dim m_oids As New List(Of KeyValuePair(Of ObjectId, String))()
    Dim m_db As Database = Nothing

    ''' <summary>
    ''' Returns the live list, so entries stay until the caller removes them; this class only adds.
    ''' </summary>
    Public ReadOnly Property SelectedSupports As List(Of KeyValuePair(Of ObjectId, String))
        Get
            Return m_oids
        End Get
    End Property

    Public Sub New(ByVal dbToUse As Database)
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint(ToString() & "." & currentMethod & " started")

        m_db = dbToUse
        EnableEventHandling()
    End Sub

    Public Sub EnableEventHandling()
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint(ToString() & "." & currentMethod & " started")

        If Not HandlersActive Then
            HandlersActive = True
            Try
                'Add event handling to the database
                AddHandler m_db.ObjectErased, AddressOf ObjectErasedEventHandler
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                LogAndPrint(ex)
            End Try
        End If
    End Sub

    Public Sub DisableEventHandling()
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint(ToString() & "." & currentMethod & " started")

        If HandlersActive Then
            HandlersActive = False
            Try
                'Remove event handling from the database
                RemoveHandler m_db.ObjectErased, AddressOf ObjectErasedEventHandler
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                LogAndPrint(ex)
            End Try
        End If
    End Sub

    Private Sub ObjectErasedEventHandler(ByVal sender As Object, ByVal e As ObjectErasedEventArgs)
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint(ToString() & "." & currentMethod & " started")

        ' ObjectErased also fires on unerase, such as an undo, with Erased False; that case is
        ' only logged and does not remove an entry already recorded.
        If e.Erased Then
            LogAndPrint(e.DBObject.GetRXClass.ToString() & " is being erased")
            Dim rb As ResultBuffer = Nothing

            Try
                'get the extended data
                rb = e.DBObject.XData
                If rb IsNot Nothing Then
                    Dim oid As ObjectId = New ObjectId()
                    Dim hangmarkstring As String = ""
                    Dim licadOleIndex As Integer = -1

                    Try
                        If rb IsNot Nothing Then
                            Dim i1 As Integer = -1
                            Dim i2 As Integer = -1
                            Dim tv() As TypedValue = rb.AsArray()

                            ' The marker must come before "Hangermark". For example, app name,
                            ' "LICAD_OLE", "Hangermark", "M1" sets licadOleIndex at 1 and i1 at 2,
                            ' then captures "M1" at 3 and exits; if "LICAD_OLE" came after the
                            ' mark value, the loop would already have stopped and nothing would be
                            ' recorded.
                            For Each v As TypedValue In tv
                                i2 = i2 + 1
                                If i1 = -1 And v.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                    If v.Value.ToString = "Hangermark" Then i1 = i2
                                End If

                                ' Only an ASCII string directly after "Hangermark" is taken; any
                                ' other type there means i1 + 1 never matches again and
                                ' hangmarkstring stays empty.
                                If i1 + 1 = i2 And v.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                    oid = e.DBObject.ObjectId
                                    hangmarkstring = CType(v.Value, String)
                                    Exit For
                                End If

                                If licadOleIndex = -1 And v.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                    If v.Value.ToString = "LICAD_OLE" Then
                                        licadOleIndex = i2
                                    End If
                                End If
                            Next

                            'add the OLE object only if the ole index and the hangermark string are filled
                            If licadOleIndex <> -1 And Not IsNothing(oid) And hangmarkstring <> "" Then
                                ' There is no duplicate check, so an object that is erased,
                                ' restored and erased again is added again.
                                m_oids.Add(New KeyValuePair(Of ObjectId, String)(oid, hangmarkstring))
                            End If
                        End If
                    Catch ex As Exception
                        ShowExceptionMessage(ex)
                    End Try
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                LogAndPrint(ex)
            Finally
                ' The buffer is disposed on every path once it has been read.
                If rb IsNot Nothing Then rb.Dispose()
            End Try
        Else
            LogAndPrint(e.DBObject.GetRXClass.ToString() & " is being unerased !!!")
        End If
    End Sub
End Class
