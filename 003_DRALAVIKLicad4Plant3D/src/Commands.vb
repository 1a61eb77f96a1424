' Registers AutoCAD commands in the group "L4P_" whose global names are built by joining the
' prefix constants. Most commands follow one path: log the call, optionally show where the log
' file is written, run CheckSettings.CheckDbSettings, confirm through IsDwgOk4PlugIn that the
' drawing belongs to the current Plant3D project, then open a modeless dialog or hand off to
' L3DfileFuncs or LICAD.CreateSupport. The shared m_LastConfigNo carries a configuration number
' from the numbered run commands into lise_RunLicad_int. Exceptions in each command are caught and
' shown with GlobalFunctions.ShowExceptionMessage rather than passed back to AutoCAD.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk

Public Class Commands

    Private Const CMD_PREFIX_1 As String = "L4P"
    Private Const CMD_PREFIX_2 As String = "L10"
    ''' <summary>
    ''' The two parts join to "L4PL10", so for example CMD_OPEN_SET_DIALOG becomes "L4PL10SET" and
    ''' CMD_RUN_LICAD3 becomes "L4PL10LICAD3".
    ''' </summary>
    Private Const CMD_PREFIX As String = CMD_PREFIX_1 & CMD_PREFIX_2

    Private Const CMD_OPEN_SET_DIALOG As String = CMD_PREFIX & "SET"
    Private Const CMD_PLACE_PART As String = CMD_PREFIX & "PART"

    Private Const CMD_L3D_IMPORT As String = CMD_PREFIX & "L3DIMP"
    ''' <summary>
    ''' The leading hyphen gives "-L4PL10L3DIMP", the command-line variant that asks for one file
    ''' path instead of calling SelectL3DFiles.
    ''' </summary>
    Private Const CMD_L3D_IMPORT_NO_GUI As String = "-" & CMD_L3D_IMPORT

    Private Const CMD_RUN_LICAD As String = CMD_PREFIX & "LICAD"
    Private Const CMD_RUN_LICAD1 As String = CMD_PREFIX & "LICAD1"
    Private Const CMD_RUN_LICAD2 As String = CMD_PREFIX & "LICAD2"
    Private Const CMD_RUN_LICAD3 As String = CMD_PREFIX & "LICAD3"
    Private Const CMD_RUN_LICAD4 As String = CMD_PREFIX & "LICAD4"
    Private Const CMD_RUN_LICAD5 As String = CMD_PREFIX & "LICAD5"

    Private Const CMD_RUN_LICAD_MOD As String = CMD_PREFIX & "LICADmod"

    ''' <summary>
    ''' Shared by all run commands: the numbered commands store 1 to 5 here, the plain run command
    ''' reuses the stored value, and lise_RunLicad_Mod holds -1 here only while its run lasts.
    ''' </summary>
    Protected Friend Shared m_LastConfigNo As Integer = 1       ' public used by "Run LicadOnly command" in IPartMan form 
    ' ..........................................Command methods.........................................

    Private Shared Function IsDwgOk4PlugIn() As Boolean ' True if dwg belongs to the current Plant3D project
        ' The result stays False when there is no current project, when the project check returns
        ' anything but kOk, or when any exception is thrown, because the empty Catch swallows it.
        Dim res As Boolean = False
        Try
            If Not (Autodesk.ProcessPower.PlantInstance.PlantApplication.CurrentProject Is Nothing) Then
                Dim dwg As Autodesk.ProcessPower.ProjectManager.DwgProject
                Dim dwgPath As String = ""
                Dim projPath As String = ""
                dwg = Autodesk.ProcessPower.ProjectManager.PnPProjectUtils.DoesCurrentDwgBelongtoCurrentProject(dwgPath, projPath)
                If dwg = Autodesk.ProcessPower.ProjectManager.DwgProject.kOk Then
                    res = True
                End If
            End If
        Catch
        End Try

        ' On failure the reason is logged and printed to the command line, so callers can simply
        ' Exit Sub without reporting it again.
        If res = False Then
            Dim sMsg As String = My.Resources.Licad4Plant3DTheCurrentDwgFilesIsnTPartOfT
            LogAndPrint(sMsg)
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbNewLine & sMsg & vbNewLine)
        End If

        Return res
    End Function

    ''' <summary>
    ''' The arguments are the command group, the global command name and the flags; Modal means the
    ''' command cannot run while another command is active.
    ''' </summary>
    <CommandMethod(CMD_PREFIX_1 & "_", CMD_OPEN_SET_DIALOG, CommandFlags.Modal)>
    Public Shared Sub lise_set()
        Const msUserCmd As String = "Command " & CMD_OPEN_SET_DIALOG
        Dim msMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint(msUserCmd & " / method( " & msMethod & " ) called")

        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            ' This command uses an alert box for the log-file notice, while the other commands
            ' write the same text to the command line.
            Core.Application.ShowAlertDialog(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If
        Try
            Dim l4pl = New dlg_LicadAcadPlugInSettings()
            ' Being modeless and owned by the AutoCAD main window, the dialog stays open after the
            ' command has returned.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(Core.Application.MainWindow.Handle, l4pl)
        Catch ex As System.Exception
            GlobalFunctions.ShowExceptionMessage(ex)
        End Try
    End Sub

    <CommandMethod(CMD_PREFIX_1 & "_", CMD_PLACE_PART, CommandFlags.Modal)>
    Public Shared Sub lise_part()
        Const msUserCmd As String = "Command " & CMD_PLACE_PART
        Dim msMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint(msUserCmd & " / method( " & msMethod & " ) called")

        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If
        ' Test db 
        CheckSettings.CheckDbSettings(False) ' opens automatically the StandardSettings dialog to store project specific settings
        ' The settings check runs before the drawing check, so it happens even for a drawing that
        ' is then rejected here.
        If IsDwgOk4PlugIn() = False Then Exit Sub

        ' Lise Load Part: This dialog will be displayed as a modeless dialog
        Try
            ' Load my dialog
            Dim InsParts = New InsPartManDialog
            ' Show it as modeless
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(Core.Application.MainWindow.Handle, InsParts)
        Catch ex As System.Exception
            GlobalFunctions.ShowExceptionMessage(ex)
        End Try
    End Sub

    <CommandMethod(CMD_PREFIX_1 & "_", CMD_L3D_IMPORT, CommandFlags.Modal)>
    Public Shared Sub lise_L3Dimport()
        Const msUserCmd As String = "Command " & CMD_L3D_IMPORT
        Dim msMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint(msUserCmd & " / method( " & msMethod & " ) called")

        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        ' Test db 
        CheckSettings.CheckDbSettings(False) ' opens automatically the StandardSettings dialog to store project specific settings
        If IsDwgOk4PlugIn() = False Then Exit Sub

        ' This is the main dialog
        Try
            ' Exceptions raised during file selection or import end up in the Catch below and are
            ' shown to the user.
            L3DfileFuncs.SelectL3DFiles()
        Catch ex As System.Exception
            GlobalFunctions.ShowExceptionMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other commands this is an instance method, so AutoCAD creates a Commands object
    ''' to run it.
    ''' </summary>
    <CommandMethod(CMD_PREFIX_1 & "_", CMD_L3D_IMPORT_NO_GUI, CommandFlags.Modal)>
    Public Sub lise_L3DimportNoGui() ' the I. step

        Const msUserCmd As String = "Command " & CMD_L3D_IMPORT_NO_GUI
        Dim msMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint(msUserCmd & " / method( " & msMethod & " ) called")

        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        ' Test db 
        CheckSettings.CheckDbSettings(False) ' opens automatically the StandardSettings dialog to store project specific settings
        If IsDwgOk4PlugIn() = False Then Exit Sub

        ' Now execute the import l3d file content code part.
        Try
            ' Spaces are accepted in the path, so only Enter ends the input.
            Dim psoL3D As New PromptStringOptions(My.Resources.EnterCompleteL3DFilePath)
            psoL3D.AllowSpaces = True
            Dim prDStLit As PromptResult = Core.Application.DocumentManager.MdiActiveDocument.Editor.GetString(psoL3D)
            ' Escape or any status other than OK prints the cancel message and ends the command
            ' without importing.
            If prDStLit.Status <> PromptStatus.OK Then
                Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbNewLine & String.Format(My.Resources.X0CommandCanceled, CMD_L3D_IMPORT_NO_GUI) & vbNewLine)
                Exit Sub
            End If

            ' The entered text goes to ImportL3DFile as typed, with no trimming or check on the
            ' path here.
            L3DfileFuncs.ImportL3DFile(prDStLit.StringResult)

        Catch ex As System.Exception
            GlobalFunctions.ShowExceptionMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' UsePickSet lets the run commands work with objects the user selected before starting the
    ''' command.
    ''' </summary>
    <CommandMethod(CMD_PREFIX_1 & "_", CMD_RUN_LICAD, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad()
        LogAndPrint("Command " & CMD_RUN_LICAD & " / method( " & System.Reflection.MethodBase.GetCurrentMethod.Name & " ) called")

        ' Any value outside 1 to 5 falls back to 1; otherwise the number of the last numbered
        ' command is reused, for example 4 after L4PL10LICAD4.
        If m_LastConfigNo < 1 Or m_LastConfigNo > 5 Then m_LastConfigNo = 1
        lise_RunLicad_int()
    End Sub

    <CommandMethod(CMD_PREFIX_1 & "_", CMD_RUN_LICAD1, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad1()
        LogAndPrint("Command " & CMD_RUN_LICAD1 & " / method( " & System.Reflection.MethodBase.GetCurrentMethod.Name & " ) called")
        ' Storing the number also makes it the default for later plain L4PL10LICAD runs.
        m_LastConfigNo = 1
        lise_RunLicad_int()
    End Sub

    <CommandMethod(CMD_PREFIX_1 & "_", CMD_RUN_LICAD2, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad2()
        LogAndPrint("Command " & CMD_RUN_LICAD2 & " / method( " & System.Reflection.MethodBase.GetCurrentMethod.Name & " ) called")
        m_LastConfigNo = 2
        lise_RunLicad_int()
    End Sub

    <CommandMethod(CMD_PREFIX_1 & "_", CMD_RUN_LICAD3, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad3()
        LogAndPrint("Command " & CMD_RUN_LICAD3 & " / method( " & System.Reflection.MethodBase.GetCurrentMethod.Name & " ) called")
        m_LastConfigNo = 3
        lise_RunLicad_int()
    End Sub

    <CommandMethod(CMD_PREFIX_1 & "_", CMD_RUN_LICAD4, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad4()
        LogAndPrint("Command " & CMD_RUN_LICAD4 & " / method( " & System.Reflection.MethodBase.GetCurrentMethod.Name & " ) called")
        m_LastConfigNo = 4
        lise_RunLicad_int()
    End Sub

    <CommandMethod(CMD_PREFIX_1 & "_", CMD_RUN_LICAD5, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad5()
        LogAndPrint("Command " & CMD_RUN_LICAD5 & " / method( " & System.Reflection.MethodBase.GetCurrentMethod.Name & " ) called")
        m_LastConfigNo = 5
        lise_RunLicad_int()
    End Sub

    <CommandMethod(CMD_PREFIX_1 & "_", CMD_RUN_LICAD_MOD, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad_Mod()
        ' -1 lies outside 1 to 5, so without the restore in Finally a later plain run would reset
        ' to 1; for example a stored 3 becomes -1 during this run and is 3 again afterwards, even
        ' if the run throws.
        Dim m_LastConfigNoSafe As Integer = m_LastConfigNo
        Try
            LogAndPrint("Command " & CMD_RUN_LICAD_MOD & " / method( " & System.Reflection.MethodBase.GetCurrentMethod.Name & " ) called")
            m_LastConfigNo = -1
            lise_RunLicad_int()
        Finally
            m_LastConfigNo = m_LastConfigNoSafe
        End Try
    End Sub

    ''' <summary>
    ''' Shared worker for all run commands: it resets the manual-insert flag, checks the database
    ''' settings and the support layer, checks the drawing, then creates a support with the current
    ''' m_LastConfigNo.
    ''' </summary>
    Public Shared Sub lise_RunLicad_int()
        '------ Test license
        Try
            Dim msMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
            ' Cleared at the start of every run, whichever command started it.
            GlobalVars.insertPartManual = False
            ' The logged number shows which configuration the run used, for example "Configno =
            ' -1" when started by L4PL10LICADmod.
            LogAndPrint(String.Format("method( {0} ) called, Configno = {1}", msMethod, m_LastConfigNo.ToString))

            If My.LicadAcadPlugInSettings.LoggingEnabled Then
                Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
            End If

            CheckSettings.CheckDbSettings(False) ' reomved decision dialog about changing the standard settings
            ' dobule call of checkdBSettings() led to no disconnection of the DB and so its related cached entries
            ' i.e. help entries were not UNLOCKED and thus ended in a DEADLOCK with a simultaneously running 
            ' modeless session Piping Support insertion dialog reading on tihs cahced table

            CheckSettings.CheckDoc4DralavikSupportLayer(False)

            '------ Is dwg a Plant3D dwg?
            If IsDwgOk4PlugIn() = False Then Exit Sub
            ' Insert support
            LICAD.CreateSupport(m_LastConfigNo)

        Catch ex As System.Exception
            ' Any exception from the checks or from CreateSupport stops here and is shown, so it
            ' never reaches AutoCAD.
            GlobalFunctions.ShowExceptionMessage(ex)
        End Try
    End Sub

End Class
