' Serves as the base for the plug-in's AutoCAD extension application. AutoCAD calls Initialize
' when the assembly loads and Terminate when it unloads. Initialize loads plug-in settings and
' refuses to continue unless AutoCAD's major version equals the number each subclass supplies. It
' then sets up the Windows user, logs assembly, log-file, OS and AutoCAD version details, obtains
' the document event manager and runs the settings checks. On any failure it reports to the log, a
' message box and the active editor, disables event handling and rethrows; Terminate saves user
' settings and disables the handlers, so both share the DocEventMgr field.
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Excep = Autodesk.AutoCAD.Runtime.Exception
Imports Rtm = Autodesk.AutoCAD.Runtime
Imports Aped = Autodesk.AutoCAD.EditorInput

Imports Result = Autodesk.AutoCAD.EditorInput.PromptStatus

Public MustInherit Class CustomClass_Licad4AcadAppExt
	Implements IExtensionApplication

    Private cmds As New Commands
	''' <summary>
	''' Document event manager from DocumentEventManager.GetInstance, set near the end of Initialize
	''' and cleared by the failure path in Initialize and by Terminate.
	''' </summary>
	Private DocEventMgr As DocumentEventManager
    ''' <summary>
    ''' Each concrete subclass returns the AutoCAD major version its build targets; Initialize
    ''' passes it to CheckVersionAndShowConflict.
    ''' </summary>
    Public MustOverride ReadOnly Property AssembyCompiled4AcadMajorVersion() As Integer

    ''' <summary>
    ''' Compares only the Major part of Application.Version with the expected number, so minor and
    ''' revision differences pass. For example, an expected 24 with a running 24.3 passes, while a
    ''' running 25.0 logs the formatted message and throws, which Initialize's Catch then reports.
    ''' </summary>
    Private Sub CheckVersionAndShowConflict(ByVal MajorVersionNo As Integer)
		Dim sMethName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
		GlobalFunctions.LogAndPrint(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName & "." & sMethName & " started")


		Dim Ver As Version = Application.Version
		'Gets the current version of AutoCAD.

		If (Not Ver.Major.Equals(MajorVersionNo)) Then
            Dim errorstr As String
            ' Placeholder 0 receives the expected major version, 1 a line break and 2 the full
            ' running version string.
            errorstr = String.Format(My.Resources.AssemblyDesignedForAutoCADVersionX0XX1Plea, MajorVersionNo, vbCrLf, Ver.ToString())

			GlobalFunctions.LogAndPrint(errorstr)
			Throw New System.Exception(errorstr)
			'Throw an exception.
		End If
	End Sub

	Public Shared Function Is64Process() As Boolean
        Return Environment.Is64BitProcess
    End Function

    Public Sub Initialize() Implements IExtensionApplication.Initialize
		Dim sMethName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
		GlobalFunctions.LogAndPrint(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName & "." & sMethName & " started")

        Dim scurrdomain As AppDomain = AppDomain.CurrentDomain

		Try
			' Settings come first because later steps read LoggingEnabled and use the log writer.
			My.LicadAcadPlugInSettings.Initialize()

            ' Runs before user setup and logging so a version mismatch stops loading early.
            Call CheckVersionAndShowConflict(AssembyCompiled4AcadMajorVersion)

			If (GlobalDbVar.DimDataDb.Dbok()) Then
				Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & My.Resources.ErrorDuringPlugInInitialization2 & vbCrLf)
				Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & My.Resources.LoadingAborted & vbCrLf)
				Throw New System.Exception("Aborting, because database connection failure!")
			End If


			Dim ed As Aped.Editor = Application.DocumentManager.MdiActiveDocument.Editor

            Call My.User.InitializeWithWindowsUser()

			' Path of the loaded plug-in assembly, shown in the log and in the editor message.
			Dim sLoadedAssembly As String = System.Reflection.Assembly.GetExecutingAssembly.Location

			' Writes to the default file log only when logging is enabled in the settings.
			If (My.LicadAcadPlugInSettings.LoggingEnabled) Then
				My.Application.Log.DefaultFileLogWriter.WriteLine(String.Format(My.Resources.AssemblyX0Loaded, sLoadedAssembly))
			End If

			GlobalFunctions.LogAndPrint("Log file location : """ & My.Application.Log.DefaultFileLogWriter.Location & """")
			GlobalFunctions.LogAndPrint("Log file name """ & My.Application.Log.DefaultFileLogWriter.BaseFileName & """")
			GlobalFunctions.LogAndPrint("Full Log file """ & My.Application.Log.DefaultFileLogWriter.FullLogFileName & """")

			Dim OSVers As OperatingSystem = Environment.OSVersion
			GlobalFunctions.LogAndPrint("OS version info : VersionString : """ & OSVers.VersionString & """")
			'OSVers.VersionString : Microsoft Windows NT 6.2.9200.0
			GlobalFunctions.LogAndPrint("OS version info : ServicePack   : """ & OSVers.ServicePack & """")
			GlobalFunctions.LogAndPrint("OS version info : Platform      : """ & OSVers.Platform.ToString() & """")

			GlobalFunctions.LogAndPrint("OS version info : Build         : """ & OSVers.Version.Build.ToString() & """")
			GlobalFunctions.LogAndPrint("OS version info : Major         : """ & OSVers.Version.Major.ToString() & """")
			GlobalFunctions.LogAndPrint("OS version info : MajorRevision : """ & OSVers.Version.MajorRevision.ToString() & """")
			GlobalFunctions.LogAndPrint("OS version info : Minor         : """ & OSVers.Version.Minor.ToString() & """")
			GlobalFunctions.LogAndPrint("OS version info : MinorRevision : """ & OSVers.Version.MinorRevision.ToString() & """")
			GlobalFunctions.LogAndPrint("OS version info : Revision      : """ & OSVers.Version.Revision.ToString() & """")

			GlobalFunctions.LogAndPrint("-------------------------------------------------------------------------")
			Dim Ver As Version = Application.Version
			GlobalFunctions.LogAndPrint("AutoCAD version        : """ & Ver.ToString() & """")
			GlobalFunctions.LogAndPrint("AutoCAD major version  : """ & Ver.Major.ToString() & """")
			GlobalFunctions.LogAndPrint("AutoCAD MajorRevision  : """ & Ver.MajorRevision.ToString() & """")
			GlobalFunctions.LogAndPrint("AutoCAD minor version  : """ & Ver.Minor.ToString() & """")
			GlobalFunctions.LogAndPrint("AutoCAD MinorRevision  : """ & Ver.MinorRevision.ToString() & """")
			GlobalFunctions.LogAndPrint("AutoCAD Revision       : """ & Ver.Revision.ToString() & """")


			ed.WriteMessage(vbCrLf & String.Format(My.Resources.DOTNET_assembly_XXX_loaded, sLoadedAssembly, My.Application.Info.Version.ToString()) & vbCrLf)

			' Obtained after all the logging, so a failure in the earlier steps finds no manager
			' to disable.
			DocEventMgr = DocumentEventManager.GetInstance()

			CheckSettings.CheckAll(True)

        Catch ex As System.Exception
            GlobalFunctions.LogAndPrint(ex)
            ' An empty message would show the user nothing, so the full ToString text with type
            ' and stack trace is shown instead; otherwise only the message appears.
            If (ex.Message.Equals(String.Empty)) Then
                MsgBox(ex.ToString, vbExclamation, My.Resources.ErrorDuringPlugInInitialization)
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & ex.ToString & vbCrLf)
            Else
                MsgBox(ex.Message, vbExclamation, My.Resources.ErrorDuringPlugInInitialization1)
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & ex.Message & vbCrLf)
            End If

			Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & My.Resources.ErrorDuringPlugInInitialization2 & vbCrLf)
			Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & My.Resources.LoadingAborted & vbCrLf)

            ' A failure in CheckAll happens after the manager exists, so its handlers are disabled
            ' and the reference released here.
            If (DocEventMgr IsNot Nothing) Then
                DocEventMgr.DisableEventHandling()
                DocEventMgr = Nothing
            End If

            ' Rethrows after cleanup so the failure reaches the caller of Initialize.
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Saves user settings before removing the document event handlers.
    ''' </summary>
    Public Sub Terminate() Implements IExtensionApplication.Terminate
		Dim sMethName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        GlobalFunctions.LogAndPrint(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName & "." & sMethName & " started")
		My.LicadAcadPlugInSettings.saveUserSettings()

        ' remove document event handlers
        DocEventMgr.DisableEventHandling()
        DocEventMgr = Nothing

    End Sub

End Class
