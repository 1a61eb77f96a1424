' Subscribes to one database's ObjectErased event and records erased objects whose XData marks
' them as hangermark supports. It records them as ObjectId and name pairs in a list exposed
' through SelectedSupports. A flag keeps the handler attached at most once, and the constructor
' attaches it immediately.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports DRALAVIK.Log
Imports Autodesk.AutoCAD.Runtime

Public Class ObjectEventManager

	''' <summary>
	''' Guards against attaching twice, which would run the handler twice per erase and add
	''' duplicate entries.
	''' </summary>
	Private HandlersActive As Boolean = False
	Private m_oids As New List(Of KeyValuePair(Of ObjectId, String))
	Private m_db As Database = Nothing

	''' <summary>
	''' Returns the live list, so callers see entries added by later erase events.
	''' </summary>
	Public ReadOnly Property SelectedSupports As List(Of KeyValuePair(Of ObjectId, String))
		Get
			Return m_oids
		End Get
	End Property

	Public Sub New(ByVal dbToUse As Database)
		Dim CurMethod As String = Reflection.MethodBase.GetCurrentMethod.Name
		GlobalFunctions.LogAndPrint(Me.ToString & "." & CurMethod & " started")
		m_db = dbToUse
		' switch on object eraser...
		EnableEventHandling()
	End Sub

	Public Sub EnableEventHandling()
		Dim CurMethod As String = Reflection.MethodBase.GetCurrentMethod.Name
		GlobalFunctions.LogAndPrint(Me.ToString & "." & CurMethod & " started")

		If Not HandlersActive Then
			HandlersActive = True

			Try
				AddHandler m_db.ObjectErased, AddressOf ObjectErasedEventHandler
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				GlobalFunctions.LogAndPrint(ex)
			End Try
		End If
	End Sub

	Public Sub DisableEventHandling()
		Dim CurMethod As String = Reflection.MethodBase.GetCurrentMethod.Name
		GlobalFunctions.LogAndPrint(Me.ToString & "." & CurMethod & " started")

		If HandlersActive Then
			HandlersActive = False

			Try
				RemoveHandler m_db.ObjectErased, AddressOf ObjectErasedEventHandler
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				GlobalFunctions.LogAndPrint(ex)
			End Try
		End If
	End Sub

	Private Sub ObjectErasedEventHandler(ByVal sender As Object, ByVal e As ObjectErasedEventArgs)
		Dim CurMethod As String = Reflection.MethodBase.GetCurrentMethod.Name
		GlobalFunctions.LogAndPrint(Me.ToString & "." & CurMethod & " started")

		' Unerasing, for example by undo, is only logged; earlier entries stay in the list.
		If e.Erased Then
			GlobalFunctions.LogAndPrint(e.DBObject.GetRXClass.ToString & " is being erased")

			Dim rbuf As ResultBuffer = Nothing
			Try
				rbuf = e.DBObject.XData
				If rbuf IsNot Nothing Then
					Dim oids As New ObjectId

					oids = Nothing
					Dim hm_name As String = ""

					Dim idx3 As Integer = -1

					Try
						If rbuf IsNot Nothing Then
							Dim idx1 As Integer = -1
							Dim idx2 As Integer = -1

							' An object qualifies when a 1000 string follows a "Hangermark" string
							' and "LICAD_OLE" appeared earlier. For example, 1001 app,
							' "LICAD_OLE", "Hangermark", "HM-12" gives idx3 = 1 and idx1 = 2, and
							' then "HM-12" is taken at index 3. The loop exits right after the
							' name, so a "LICAD_OLE" placed after it is never seen.
							For Each rb As TypedValue In rbuf.AsArray
								idx2 += 1
								If idx1 = -1 And rb.TypeCode = 1000 Then
									If rb.Value.ToString = "Hangermark" Then idx1 = idx2
								End If
								If idx1 + 1 = idx2 And rb.TypeCode = 1000 Then
									oids = e.DBObject.ObjectId
									hm_name = CStr(rb.Value)
									Exit For
								End If

								If idx3 = -1 And rb.TypeCode = 1000 Then
									If rb.Value.ToString = "LICAD_OLE" Then idx3 = idx2
								End If
							Next

							If idx3 <> -1 And Not IsNothing(oids) And hm_name <> "" Then
								m_oids.Add(New KeyValuePair(Of ObjectId, String)(oids, hm_name))
							End If
						End If
					Catch ex As System.Exception
						GlobalFunctions.ShowExceptionMessage(ex)
					End Try

				End If
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				GlobalFunctions.LogAndPrint(ex)
			Finally
				' The XData buffer is disposed here whether reading succeeded or threw.
				If rbuf IsNot Nothing Then rbuf.Dispose()
			End Try

		Else
			GlobalFunctions.LogAndPrint(e.DBObject.GetRXClass.ToString & " is being unerased !!!")
		End If

	End Sub

End Class
