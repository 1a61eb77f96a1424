' Registers the plug-in's AutoCAD commands in the L4P_ group and sends each one to a dialog, an
' L3D import routine or support creation. Every command logs its call. Commands that touch the
' drawing first run the database settings check and then IsDwgOk4PlugIn, and stop when the open
' drawing isn't part of the current Plant project. The LICAD commands share m_LastConfigNo: the
' numbered variants store 1 to 5, plain LICAD reuses the last stored number, LICADmod passes -1
' for a single run, and all of them end in lise_RunLicad_int. Each command catches its own
' exceptions and shows them through ShowExceptionMessage.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.ProcessPower.PlantInstance
Imports Autodesk.ProcessPower.ProjectManager

Imports DRALAVIK.Licad4Plant3D.GlobalVars
Imports DRALAVIK.Licad4Plant3D.GlobalConstants

Public Class Commands

    ''' <summary>
    ''' Each constant is both the name typed at the AutoCAD prompt and the text written to the log.
    ''' </summary>
    Private Const CMD_OPEN_SET_DIALOG As String = "LISET"
    Private Const CMD_PLACE_PART As String = "LIPART"
    Private Const CMD_L3D_IMPORT As String = "L3DIMP"
    ''' <summary>
    ''' The leading hyphen marks the prompt-driven form of L3DIMP, which reads the file path from
    ''' the command line instead of showing a file dialog.
    ''' </summary>
    Private Const CMD_L3D_IMPORT_NO_GUI As String = "-L3DIMP"
    Private Const CMD_RUN_LICAD As String = "LICAD"
    Private Const CMD_RUN_LICAD1 As String = "LICAD1"
    Private Const CMD_RUN_LICAD2 As String = "LICAD2"
    Private Const CMD_RUN_LICAD3 As String = "LICAD3"
    Private Const CMD_RUN_LICAD4 As String = "LICAD4"
    Private Const CMD_RUN_LICAD5 As String = "LICAD5"
    Private Const CMD_RUN_LICAD_MOD As String = "LICADmod"

    ''' <summary>
    ''' Configuration number handed to LICAD.CreateSupport. It is Shared and survives between
    ''' commands, so plain LICAD repeats whichever numbered variant ran last.
    ''' </summary>
    Protected Friend Shared m_LastConfigNo As Integer = 1

    ''' <summary>
    ''' Returns True only when a Plant project is open and the active drawing belongs to it. Any
    ''' exception from the project query counts as False, and whenever the result is False the
    ''' reason is logged and also written to the command line.
    ''' </summary>
    Private Shared Function IsDwgOk4PlugIn() As Boolean
        Dim EvalRes As Boolean = False

        Try
            If (PlantApplication.CurrentProject IsNot Nothing) Then
                Dim CurrentProjectsPID As String = ""
                Dim CurrentProjectsDataDir As String = ""

                ' The PID and data-directory strings are filled by reference but not used
                ' afterwards; only the DwgProject result is compared.
                EvalRes = (PnPProjectUtils.DoesCurrentDwgBelongtoCurrentProject(CurrentProjectsPID, CurrentProjectsDataDir) = DwgProject.IsFromCurrentProject)
            End If

        Catch
        End Try

        If Not EvalRes Then
            Dim MsgStr As String
            MsgStr = My.Resources.Licad4Plant3DTheCurrentDwgFilesIsnTPartOfT
            LogAndPrint(MsgStr)
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & MsgStr & vbCrLf)
        End If

        Return EvalRes
    End Function

    <CommandMethod("L4P_", CMD_OPEN_SET_DIALOG, CommandFlags.Modal)> _
    Public Shared Sub lise_set()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint("Command " & CMD_OPEN_SET_DIALOG & " / method( " & MethodName & " ) called")

        ' Unlike the other commands, this one announces the log file in an alert box rather than
        ' on the command line.
        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            ShowAlertDialog(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        Try
            ' The settings dialog opens without the settings or project checks, so it stays
            ' reachable from any drawing.
            Dim mydlg_LicadAcadPlugInSettings As New dlg_LicadAcadPlugInSettings

            ShowModelessDialog(MainWindow.Handle, mydlg_LicadAcadPlugInSettings)

        Catch ex As System.Exception
            ShowExceptionMessage(ex)
        End Try

    End Sub

    <CommandMethod("L4P_", CMD_PLACE_PART, CommandFlags.Modal)> _
    Public Shared Sub lise_part()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint("Command " & CMD_PLACE_PART & " / method( " & MethodName & " ) called")

        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        ' Database settings are checked first, then project membership, and the dialog is created
        ' only after IsDwgOk4PlugIn passes.
        CheckSettings.CheckDbSettings(False)

        If Not IsDwgOk4PlugIn() Then
            Exit Sub
        End If

        Try
            Dim mydlg_InsPartManDialog As New InsPartManDialog

            ShowModelessDialog(MainWindow.Handle, mydlg_InsPartManDialog)

        Catch ex As System.Exception
            ShowExceptionMessage(ex)
        End Try

    End Sub

    <CommandMethod("L4P_", CMD_L3D_IMPORT, CommandFlags.Modal)> _
    Public Shared Sub lise_L3Dimport()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name


        LogAndPrint("Command " & CMD_L3D_IMPORT & " / method( " & MethodName & " ) called")

        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        CheckSettings.CheckDbSettings(False)

        If Not IsDwgOk4PlugIn() Then
            Exit Sub
        End If

        Try
            ' File selection and import both happen inside SelectL3DFiles, so errors from either
            ' step reach the Catch below.
            L3DfileFuncs.SelectL3DFiles()

        Catch ex As System.Exception
            ShowExceptionMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the other commands, this is an instance method rather than a Shared one.
    ''' </summary>
    <CommandMethod("L4P_", CMD_L3D_IMPORT_NO_GUI, CommandFlags.Modal)> _
    Public Sub lise_L3DimportNoGui()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint("Command " & CMD_L3D_IMPORT_NO_GUI & " / method( " & MethodName & " ) called")

        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        CheckSettings.CheckDbSettings(False)

        If Not IsDwgOk4PlugIn() Then
            Exit Sub
        End If

        Try
            Dim myPromptResult As PromptResult

            ' AllowSpaces lets the user type a path that contains spaces; without it, the space
            ' bar would end the input.
            myPromptResult = Application.DocumentManager.MdiActiveDocument.Editor.GetString(New PromptStringOptions(My.Resources.EnterCompleteL3DFilePath) With {.AllowSpaces = True})
            ' Escape or any other non-OK status prints the cancel message and imports nothing.
            If myPromptResult.Status <> PromptStatus.OK Then
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & String.Format(My.Resources.X0CommandCanceled, CMD_L3D_IMPORT_NO_GUI) & vbCrLf)
                Exit Sub
            End If

            L3DfileFuncs.ImportL3DFile(myPromptResult.StringResult)
        Catch ex As System.Exception
            ShowExceptionMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' UsePickSet lets the command work with objects that were already selected before it started,
    ''' unlike the Modal import commands.
    ''' </summary>
    <CommandMethod("L4P_", CMD_RUN_LICAD, CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint("Command " & CMD_RUN_LICAD & " / method( " & MethodName & " ) called")

        ' Repairs an out-of-range stored value before reusing it; for example, 0 or 7 becomes 1.
        If m_LastConfigNo < 1 Or m_LastConfigNo > 5 Then m_LastConfigNo = 1

        lise_RunLicad_int()
    End Sub

    <CommandMethod("L4P_", CMD_RUN_LICAD1, CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad1()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint("Command " & CMD_RUN_LICAD1 & " / method( " & MethodName & " ) called")
        ' Stored so that a later plain LICAD repeats configuration 1; the other numbered commands
        ' do the same with their own number.
        m_LastConfigNo = 1

        lise_RunLicad_int()
    End Sub

    <CommandMethod("L4P_", CMD_RUN_LICAD2, CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad2()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint("Command " & CMD_RUN_LICAD2 & " / method( " & MethodName & " ) called")
        m_LastConfigNo = 2

        lise_RunLicad_int()
    End Sub

    <CommandMethod("L4P_", CMD_RUN_LICAD3, CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad3()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint("Command " & CMD_RUN_LICAD3 & " / method( " & MethodName & " ) called")
        m_LastConfigNo = 3

        lise_RunLicad_int()
    End Sub

    <CommandMethod("L4P_", CMD_RUN_LICAD4, CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad4()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint("Command " & CMD_RUN_LICAD4 & " / method( " & MethodName & " ) called")
        m_LastConfigNo = 4

        lise_RunLicad_int()
    End Sub

    <CommandMethod("L4P_", CMD_RUN_LICAD5, CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad5()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        LogAndPrint("Command " & CMD_RUN_LICAD5 & " / method( " & MethodName & " ) called")
        m_LastConfigNo = 5

        lise_RunLicad_int()
    End Sub

    <CommandMethod("L4P_", CMD_RUN_LICAD_MOD, CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad_Mod()
        ' Worked case: after LICAD3, LICADmod runs with -1 and the Finally then restores 3. A
        ' following LICAD therefore uses 3 again, instead of the range check turning -1 into 1.
        Dim LastConfigNoBackup As Integer = m_LastConfigNo
        Try
            Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

            LogAndPrint("Command " & CMD_RUN_LICAD_MOD & " / method( " & MethodName & " ) called")
            ' -1 lies outside the 1 to 5 range used by the other commands and reaches
            ' CreateSupport only for this run.
            m_LastConfigNo = -1
            lise_RunLicad_int()
        Finally
            m_LastConfigNo = LastConfigNoBackup
        End Try
    End Sub

    ''' <summary>
    ''' Every LICAD entry point goes through this one path: reset the manual-insertion flag, log,
    ''' announce the log file, check the settings and support layer, verify the drawing's project,
    ''' then create the support with the current configuration number.
    ''' </summary>
    Public Shared Sub lise_RunLicad_int()
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        Try
            ' Reset before any check can exit, so the flag is False even when the command stops
            ' early.
            insertPartManual = False
            LogAndPrint(String.Format("method( {0} ) called, Configno = {1}", MethodName, m_LastConfigNo.ToString()))

            If My.LicadAcadPlugInSettings.LoggingEnabled Then
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
            End If

            CheckSettings.CheckDbSettings(False)
            CheckSettings.CheckDoc4DralavikSupportLayer(False)

            If Not IsDwgOk4PlugIn() Then
                Exit Sub
            End If
            LICAD.CreateSupport(m_LastConfigNo)

        Catch ex As System.Exception
            ShowExceptionMessage(ex)
        End Try

    End Sub

End Class
