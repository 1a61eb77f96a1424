' Registers the plug-in's AutoCAD commands in the "L4A_" group. Each command logs its call, tells
' the user where the log file is when logging is on, runs the drawing settings check and then
' opens a modeless dialog, imports L3D files or creates a support through LICAD.CreateSupport. The
' LICAD commands share m_LastConfigNo: the numbered commands store 1 to 5, the plain command
' reuses the stored number, and the mod command passes -1 for one run and then restores the
' earlier value. Exceptions inside each Try reach the user through ShowExceptionMessage.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Windows
Imports System.Reflection
Imports Dralavik.Log.DefaultLogWriter
Imports Dralavik.Log.Base

Public Class Commands
    Private Const CMD_PREFIX_1 As String = "L4A"
    Private Const CMD_PREFIX_2 As String = "L10"   'possible backup in case we decide to switch between L4A and L10 later 
    Private Const CMD_PREFIX As String = "L4AL10" 'CMD_PREFIX was previously "L10" but changed since LICAD needs L10L... as commands
    ''' <summary>
    ''' These are the global command names passed to CommandMethod with the group name; users type
    ''' them at the command line.
    ''' </summary>
    Private Const CMD_OPEN_SET_DIALOG As String = "L4AL10SET"
    Private Const CMD_PLACE_PART As String = "L4AL10PART"
    Private Const CMD_EXPORT_PARTS As String = "L4AL10EXPORT"
    Private Const CMD_L3D_IMPORT As String = "L4AL10L3DIMP"
    ''' <summary>
    ''' A leading hyphen follows the AutoCAD convention for the command-line form of a command; this
    ''' one prompts for a path instead of opening a file dialog.
    ''' </summary>
    Private Const CMD_L3D_IMPORT_NO_GUI As String = "-L4AL10L3DIMP"
    Private Const CMD_RUN_LICAD As String = "L4AL10LICAD"
    Private Const CMD_RUN_LICAD1 As String = "L4AL10LICAD1"
    Private Const CMD_RUN_LICAD2 As String = "L4AL10LICAD2"
    Private Const CMD_RUN_LICAD3 As String = "L4AL10LICAD3"
    Private Const CMD_RUN_LICAD4 As String = "L4AL10LICAD4"
    Private Const CMD_RUN_LICAD5 As String = "L4AL10LICAD5"
    Private Const CMD_RUN_LICAD_MOD As String = "L4AL10LICADmod"
    ''' <summary>
    ''' Lives for the whole AutoCAD session and is shared by every open document, starting at 1;
    ''' Protected Friend lets other code in the assembly read or change it.
    ''' </summary>
    Protected Friend Shared m_LastConfigNo As Integer = 1
    Private Shared Function IsDwgOk4PlugIn() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The only command here that shows the log file path in an alert box, and the only one that
    ''' skips CheckDbSettings.
    ''' </summary>
    <CommandMethod("L4A_", CMD_OPEN_SET_DIALOG, CommandFlags.Modal)> _
    Public Shared Sub lise_set()
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint("Command " + CMD_OPEN_SET_DIALOG + " / method( " + currentMethod + " ) called")
        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            Application.ShowAlertDialog(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        Try
            'just open the set-dialog
            Dim dlgSettings As New dlg_LicadAcadPlugInSettings
            ' ShowModelessDialog returns at once, so the command ends while the dialog stays open,
            ' owned by the AutoCAD main window.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(Application.MainWindow.Handle, dlgSettings)
        Catch ex As System.Exception
            ShowExceptionMessage(ex)
        End Try
    End Sub

    <CommandMethod("L4A_", CMD_PLACE_PART, CommandFlags.Modal)> _
    Public Shared Sub lise_part()
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint("Command " + CMD_PLACE_PART + " / method( " + currentMethod + " ) called")
        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        ' The check is outside the Try, so an exception from it goes straight to AutoCAD instead
        ' of ShowExceptionMessage, and the dialog is not opened.
        CheckSettings.CheckDbSettings(False)

        If IsDwgOk4PlugIn() Then
            Try
                Dim formInsPartManager As New InsPartManDialog
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(Application.MainWindow.Handle, formInsPartManager)
            Catch ex As System.Exception
                ShowExceptionMessage(ex)
            End Try
        End If
    End Sub

    <CommandMethod("L4A_", CMD_EXPORT_PARTS, CommandFlags.Modal)> _
    Public Shared Sub lise_export()
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint("Command " + CMD_EXPORT_PARTS + " / method( " + currentMethod + " ) called")
        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        CheckSettings.CheckDbSettings(False)

        If IsDwgOk4PlugIn() Then
            Try
                Dim formExport As New ExportDialog
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(Application.MainWindow.Handle, formExport)
            Catch ex As System.Exception
                ShowExceptionMessage(ex)
            End Try
        End If
    End Sub

    <CommandMethod("L4A_", CMD_L3D_IMPORT, CommandFlags.Modal)> _
    Public Shared Sub lise_L3Dimport()
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint("Command " + CMD_L3D_IMPORT + " / method( " + currentMethod + " ) called")
        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        CheckSettings.CheckDbSettings(False)

        If IsDwgOk4PlugIn() Then
            Try
                ' File selection and import are left entirely to L3DfileFuncs; this command reads
                ' no path itself.
                L3DfileFuncs.SelectL3DFiles()
            Catch ex As System.Exception
                ShowExceptionMessage(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other commands this is an instance method, so AutoCAD creates a Commands object
    ''' per document to run it; the method uses no instance state.
    ''' </summary>
    <CommandMethod("L4A_", CMD_L3D_IMPORT_NO_GUI, CommandFlags.Modal)> _
    Public Sub lise_L3DimportNoGui()
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint("Command " + CMD_L3D_IMPORT_NO_GUI + " / method( " + currentMethod + " ) called")
        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        CheckSettings.CheckDbSettings(False)

        If IsDwgOk4PlugIn() Then
            Try
                ' Spaces are accepted, so only Enter ends the entry.
                Dim resDlg As PromptResult = Application.DocumentManager.MdiActiveDocument.Editor.GetString(New PromptStringOptions(My.Resources.EnterCompleteL3DFilePath) With {.AllowSpaces = True})
                ' Escape or any other non-OK status prints the canceled message and stops without
                ' importing.
                If resDlg.Status <> PromptStatus.OK Then
                    Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbNewLine & String.Format(My.Resources.X0CommandCanceled, CMD_L3D_IMPORT_NO_GUI) & vbNewLine)
                    Exit Sub
                End If

                L3DfileFuncs.ImportL3DFile(resDlg.StringResult)
            Catch ex As System.Exception
                ShowExceptionMessage(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' UsePickSet gives the command access to the objects the user selected before starting it.
    ''' </summary>
    <CommandMethod("L4A_", CMD_RUN_LICAD, CommandFlags.Modal Or CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad()
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint("Command " + CMD_RUN_LICAD + " / method( " + currentMethod + " ) called")

        ' Resets any stored value outside 1 to 5, for example 0, to 1 before the run.
        If m_LastConfigNo < 1 Or m_LastConfigNo > 5 Then
            m_LastConfigNo = 1
        End If

        lise_RunLicad_int()
    End Sub

    <CommandMethod("L4A_", CMD_RUN_LICAD1, CommandFlags.Modal Or CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad1()
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint("Command " + CMD_RUN_LICAD1 + " / method( " + currentMethod + " ) called")

        ' Storing the number makes a later plain L4AL10LICAD repeat this configuration.
        m_LastConfigNo = 1
        lise_RunLicad_int()
    End Sub

    <CommandMethod("L4A_", CMD_RUN_LICAD2, CommandFlags.Modal Or CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad2()
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint("Command " + CMD_RUN_LICAD2 + " / method( " + currentMethod + " ) called")

        m_LastConfigNo = 2
        lise_RunLicad_int()
    End Sub

    <CommandMethod("L4A_", CMD_RUN_LICAD3, CommandFlags.Modal Or CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad3()
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint("Command " + CMD_RUN_LICAD3 + " / method( " + currentMethod + " ) called")

        m_LastConfigNo = 3
        lise_RunLicad_int()
    End Sub

    <CommandMethod("L4A_", CMD_RUN_LICAD4, CommandFlags.Modal Or CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad4()
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint("Command " + CMD_RUN_LICAD4 + " / method( " + currentMethod + " ) called")

        m_LastConfigNo = 4
        lise_RunLicad_int()
    End Sub

    <CommandMethod("L4A_", CMD_RUN_LICAD5, CommandFlags.Modal Or CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad5()
        Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        LogAndPrint("Command " + CMD_RUN_LICAD5 + " / method( " + currentMethod + " ) called")

        m_LastConfigNo = 5
        lise_RunLicad_int()
    End Sub

    <CommandMethod("L4A_", CMD_RUN_LICAD_MOD, CommandFlags.Modal Or CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunLicad_Mod()
        ' Saves the stored number so the -1 used for this single run does not replace it.
        Dim myOldConfig As Integer = m_LastConfigNo
        Try
            Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
            LogAndPrint("Command " + CMD_RUN_LICAD_MOD + " / method( " + currentMethod + " ) called")

            m_LastConfigNo = -1
            lise_RunLicad_int()
        Finally
            ' Restores the number even if the run throws, so L4AL10LICAD keeps repeating the last
            ' numbered configuration.
            m_LastConfigNo = myOldConfig
        End Try
    End Sub

    ''' <summary>
    ''' Runs one support creation with the current m_LastConfigNo: it clears
    ''' GlobalVars.insertPartManual so a flag set earlier does not carry over, runs the settings and
    ''' support-layer checks, then calls LICAD.CreateSupport; every exception is caught here and
    ''' shown, so callers see none.
    ''' </summary>
    Public Shared Sub lise_RunLicad_int()
        Try
            'reset plugin manual mode
            GlobalVars.insertPartManual = False

            Dim currentMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name
            LogAndPrint(String.Format("method( {0} ) called, Configno = {1}", currentMethod, m_LastConfigNo.ToString))
            If My.LicadAcadPlugInSettings.LoggingEnabled Then
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
            End If

            CheckSettings.CheckDbSettings(False)
            ' Only the LICAD path checks the support layer; the dialog and import commands skip
            ' it.
            CheckSettings.CheckDoc4DralavikSupportLayer(False)

            If Not IsDwgOk4PlugIn() Then
                Exit Sub
            End If

            ' Within this class only lise_RunLicad_Mod sets -1.
            LICAD.CreateSupport(m_LastConfigNo)
        Catch ex As System.Exception
            ShowExceptionMessage(ex)
        End Try
    End Sub
End Class
