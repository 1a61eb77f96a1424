' Keeps one CommandEventManager for each open drawing, for the whole session. The constructor
' wraps every document that is already open and attaches three document-collection handlers. A
' created document is checked for the support layer and gets its own manager. A document that
' becomes current is checked again. Before a document is destroyed, its managers are disabled and
' dropped. HandlersEnabled prevents attaching the handlers twice and also tells GetInstance when
' to rebuild the instance.
Imports Autodesk.AutoCAD.ApplicationServices

Public Class DocumentEventManager

	Private DocMan As DocumentCollection
	Private HandlersEnabled As Boolean = False
	''' <summary>
	''' The list can hold more than one manager per document; the destroy handler removes every
	''' match.
	''' </summary>
	Dim m_CmdEventHandlers As New List(Of CommandEventManager)

	''' <summary>
	''' The constructor is private, so instances come only from GetInstance.
	''' </summary>
	Private Sub New()
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")

		DocMan = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
		For Each doc As Document In DocMan
			m_CmdEventHandlers.Add(New CommandEventManager(doc))
		Next
		Me.EnableEventHandling()
	End Sub

	Public Shared Function GetInstance() As DocumentEventManager
		If myInstance Is Nothing OrElse Not myInstance.HandlersEnabled Then
			' The first call, and the first after Terminate disabled the handlers, builds the
			' instance, and the constructor also attaches the document handlers.
			myInstance = New DocumentEventManager
		End If
		Return myInstance
	End Function

	''' <summary>
	''' enables Document event handlers
	''' </summary>
	Public Sub EnableEventHandling()
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")
		Try
			' A repeated call is a no-op, so each handler is attached once per instance.
			If HandlersEnabled = False Then
				AddHandler DocMan.DocumentCreated, New DocumentCollectionEventHandler(AddressOf DocumentCreatedEventHandler)
				AddHandler DocMan.DocumentBecameCurrent, New DocumentCollectionEventHandler(AddressOf DocumentBecameCurrentEventHandler)
				AddHandler DocMan.DocumentToBeDestroyed, New DocumentCollectionEventHandler(AddressOf DocumentToBeDestroyedEventHandler)
				HandlersEnabled = True
			End If
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
			LogAndPrint(ex)
		End Try
	End Sub

	''' <summary>
	''' disables document event handlers
	''' </summary>
	Public Sub DisableEventHandling()
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")
		Try
			If HandlersEnabled = True Then
				RemoveHandler DocMan.DocumentCreated, AddressOf DocumentCreatedEventHandler
				RemoveHandler DocMan.DocumentBecameCurrent, AddressOf DocumentBecameCurrentEventHandler
				RemoveHandler DocMan.DocumentToBeDestroyed, AddressOf DocumentToBeDestroyedEventHandler
				HandlersEnabled = False
			End If
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
			LogAndPrint(ex)
		End Try
	End Sub

	Private Sub DocumentCreatedEventHandler(sender As Object, e As DocumentCollectionEventArgs)
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")
		Try
			' Info mode only writes to the command line, so opening a drawing never shows an alert
			' or calls lise_set.
			CheckSettings.CheckDoc4DralavikSupportLayer(True)
			LogAndPrint(e.Document.Name & " created")
			' The manager's constructor attaches CommandWillStart at once, so ERASE is watched in
			' the new drawing from the start.
			m_CmdEventHandlers.Add(New CommandEventManager(e.Document))
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
			LogAndPrint(ex)
		End Try
	End Sub

	Private Sub DocumentBecameCurrentEventHandler(sender As Object, e As DocumentCollectionEventArgs)
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")
		LogAndPrint(e.Document.Name & " activated")
		Try
			CheckSettings.CheckDoc4DralavikSupportLayer(True)
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
			LogAndPrint(ex)
		End Try
	End Sub

	Private Sub DocumentToBeDestroyedEventHandler(sender As Object, e As DocumentCollectionEventArgs)
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")

		LogAndPrint(e.Document.Name & " will be destroyed")
		Try

			' delete all event handlers for this document
			For iLoop As Integer = m_CmdEventHandlers.Count - 1 To 0 Step -1
				If m_CmdEventHandlers(iLoop).Document = e.Document Then
					' Disabling before removal detaches the manager's handlers from the closing
					' document, so nothing stays subscribed to it.
					m_CmdEventHandlers(iLoop).DisableEventHandling()
					m_CmdEventHandlers.RemoveAt(iLoop)
				End If
			Next

		Catch ex As Autodesk.AutoCAD.Runtime.Exception
			LogAndPrint(ex)
		End Try
	End Sub

	''' <summary>
	''' This field holds the single instance; GetInstance replaces it once its handlers are
	''' disabled.
	''' </summary>
	Private Shared myInstance As DocumentEventManager
End Class
