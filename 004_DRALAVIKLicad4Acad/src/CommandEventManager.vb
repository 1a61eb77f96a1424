' Watches one drawing's commands so that supports removed by ERASE are also deleted through LICAD.
' The constructor attaches only CommandWillStart. When ERASE starts, the cancel, end and fail
' handlers are attached, and recorders are created on the document's database to collect
' ObjectId/string pairs. When the command ends, the pairs are read, the exit handlers and
' recorders are torn down, and each string is passed to LICAD.DelSupport. A cancelled or failed
' command only tears them down. Two flags keep each group of handlers from being attached or
' removed twice.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class CommandEventManager

	Private m_Doc As Document = Nothing
	''' <summary>
	''' This recorder exists only between the start of ERASE and the end of that command.
	''' </summary>
	Private ObjEventMgr As ObjectEventManager = Nothing
	''' <summary>
	''' This recorder is typed Object, so SelectedSupports and DisableEventHandling are resolved by
	''' late binding at run time.
	''' </summary>
	Private SupportObjEventMgr As Object = Nothing

	''' <summary>
	''' Makes a second erase recorder beside ObjectEventManager, set where a plug-in start runs (the Plant 3D
	''' plug-in's, for its supports); Nothing in the Acad plug-in.
	''' </summary>
	Public Shared CreateSupportObjectEventManager As Func(Of Database, Object) = Nothing

	Public Sub New(ForDoc As Document)
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")

		Me.m_Doc = ForDoc
		Me.EnableEventHandling()
	End Sub

	Public ReadOnly Property Document As Document
		Get
			Return Me.m_Doc
		End Get
	End Property

	Private CmdWillStartHandlersActive As Boolean = False
	Private Sub CommandWillStartEventHandler(ByVal sender As Object, ByVal e As CommandEventArgs)
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")

		LogAndPrint(e.GlobalCommandName & " was started")
		' Only ERASE arms the exit handlers; every other command is just logged.
		If e.GlobalCommandName.ToUpper.Equals("ERASE") Then
			EnableCmdExitEventHandling()
		End If
	End Sub

	Private Sub CommandCancelledEventHandler(sender As Object, e As CommandEventArgs)
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")

		LogAndPrint(e.GlobalCommandName & " was canceled")
		DisableCmdExitEventHandling()
	End Sub

	Private Sub CommandEndedEventHandler(sender As Object, e As CommandEventArgs)
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")

		LogAndPrint(e.GlobalCommandName & " ended")
		' Without a recorder there is no list to process, so the handler throws instead of
		' deleting.
		If ObjEventMgr Is Nothing Then
			Throw New Exception(My.Resources.Resources.ObjectEventManagerIsnTAssigned)
		End If
		' The list must be read before DisableCmdExitEventHandling, because that call sets both
		' recorders to Nothing.
		Dim s As List(Of KeyValuePair(Of ObjectId, String)) = ObjEventMgr.SelectedSupports
		' The second recorder's pairs are added to the same list, so both sets go through one
		' delete loop.
		If SupportObjEventMgr IsNot Nothing Then s.AddRange(SupportObjEventMgr.SelectedSupports)
		' The exit handlers are removed before any LICAD call, so command events raised while
		' deleting no longer reach this class.
		DisableCmdExitEventHandling()
		Try
			If e.GlobalCommandName.ToUpper.Equals("ERASE") Then
				' Each string value is passed to LICAD.DelSupport. Exceptions of the Autodesk
				' type are logged and the remaining supports are still processed.
				For Each t As KeyValuePair(Of ObjectId, String) In s
					' delete support
					Try
						LICAD.DelSupport(t.Value)
					Catch ex As Autodesk.AutoCAD.Runtime.Exception
						LogAndPrint(ex)
					End Try
				Next
			End If
		Catch ex As Autodesk.AutoCAD.Runtime.Exception

		End Try
	End Sub

	Private Sub CommandFailedEventHandler(sender As Object, e As CommandEventArgs)
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")
		LogAndPrint(e.GlobalCommandName & " failed")
		DisableCmdExitEventHandling()
	End Sub

	''' <summary>
	''' enables CommandEvents for the document
	''' </summary>
	Public Sub EnableEventHandling()
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")
		' The flag makes a repeated call do nothing, so CommandWillStart is never attached twice.
		If Not CmdWillStartHandlersActive Then
			Try
				If Not m_Doc Is Nothing Then
					AddHandler m_Doc.CommandWillStart, AddressOf CommandWillStartEventHandler
					CmdWillStartHandlersActive = True
				End If
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				LogAndPrint(ex)
			End Try
		End If
	End Sub

	''' <summary>
	''' disables CommandEvents for the document
	''' </summary>
	Public Sub DisableEventHandling()
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")
		' The exit handlers and recorders are torn down first, so a document closed during ERASE
		' is left with no handler of this class attached.
		DisableCmdExitEventHandling()
		If CmdWillStartHandlersActive Then
			Try
				If Not m_Doc Is Nothing Then
					RemoveHandler m_Doc.CommandWillStart, AddressOf CommandWillStartEventHandler
					CmdWillStartHandlersActive = False
				End If
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				LogAndPrint(ex)
			End Try
		End If
	End Sub

	Private CmdExitHandlersActive As Boolean = False
	Private Sub EnableCmdExitEventHandling()
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")
		If Not CmdExitHandlersActive Then
			Try
				' This is a System.Exception, which the Autodesk.AutoCAD.Runtime.Exception catch
				' below does not handle, so it leaves the method.
				If Not ObjEventMgr Is Nothing Then
					Throw New Exception(My.Resources.Resources.ObjectEventManagerIsStillExisting)
				End If
				If Not m_Doc Is Nothing Then
					AddHandler m_Doc.CommandCancelled, AddressOf CommandCancelledEventHandler
					AddHandler m_Doc.CommandEnded, AddressOf CommandEndedEventHandler
					AddHandler m_Doc.CommandFailed, AddressOf CommandFailedEventHandler
					CmdExitHandlersActive = True
					' The recorder is created only after all three exit handlers are attached and
					' the flag is set.
					ObjEventMgr = New ObjectEventManager(m_Doc.Database)
					' The factory is optional; when it is Nothing, only the first recorder
					' collects supports.
					If CreateSupportObjectEventManager IsNot Nothing Then SupportObjEventMgr = CreateSupportObjectEventManager(m_Doc.Database)
				Else
					Throw New Exception(String.Format(My.Resources.Resources.X0X1M_DocIsNothing, Me, ActMethod))
				End If
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				LogAndPrint(ex)
			End Try
		End If
	End Sub

	Private Sub DisableCmdExitEventHandling()
		Dim ActMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
		LogAndPrint(Me.ToString & "." & ActMethod & " started")
		If CmdExitHandlersActive Then
			Try
				' The flag is cleared only when m_Doc is set, so with no document a later call
				' goes through this block again.
				ObjEventMgr.DisableEventHandling()
				ObjEventMgr = Nothing
				If SupportObjEventMgr IsNot Nothing Then SupportObjEventMgr.DisableEventHandling()
				SupportObjEventMgr = Nothing
				If Not m_Doc Is Nothing Then
					RemoveHandler m_Doc.CommandCancelled, AddressOf CommandCancelledEventHandler
					RemoveHandler m_Doc.CommandEnded, AddressOf CommandEndedEventHandler
					RemoveHandler m_Doc.CommandFailed, AddressOf CommandFailedEventHandler
					CmdExitHandlersActive = False
				End If
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				LogAndPrint(ex)
			End Try
		End If

	End Sub
End Class
