Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Reflection
Imports DRALAVIK.Log

#Region "General Information"
' General notes

' Path for xml configuration file
' ..\Users\All Users\AutoCAD 2021\

#End Region

''' <summary>
''' Command entry points. They share m_LastConfigNo, which selects the preset configuration passed
''' to CreateSupport.
''' </summary>
Public Class Commands


    Private Const CMD_OPEN_SET_DIALOG = "LISET" ' Open settings dialogue
    Private Const CMD_PLACE_PART = "LIPART" ' Call Part manager
    Private Const CMD_L3D_IMPORT = "L3DIMP"
    Private Const CMD_L3D_IMPORT_NO_GUI = "-L3DIMP"
    Private Const CMD_RUN_LICAD = "LICAD" ' Initialize support
    Private Const CMD_RUN_LICAD1 = "LICAD1" ' Initialize support
    Private Const CMD_RUN_LICAD2 = "LICAD2" ' Initialize support
    Private Const CMD_RUN_LICAD3 = "LICAD3" ' Initialize support
    Private Const CMD_RUN_LICAD4 = "LICAD4" ' Initialize support
    Private Const CMD_RUN_LICAD5 = "LICAD5" ' Initialize support
    Private Const CMD_RUN_LICAD_MOD = "LICADmod" ' Initialize support

    ''' <summary>
    ''' Shared across commands and documents. LICAD reuses the number set by the last LICAD1 to
    ''' LICAD5, and LICADmod sets it to -1 only for the duration of its call.
    ''' </summary>
    Protected Friend Shared m_LastConfigNo As Integer = 1


    ''' <summary>
    ''' Every command below runs its settings check before this gate and exits silently when it
    ''' returns False.
    ''' </summary>
    Private Shared Function IsDwgOk4PlugIn() As Boolean
        Return True
    End Function

    <CommandMethod("L4A_", CMD_OPEN_SET_DIALOG, CommandFlags.Modal)>
    Public Shared Sub lise_set()
        Dim CurMethod As String = MethodBase.GetCurrentMethod.Name
        GlobalFunctions.LogAndPrint("Command " & CMD_OPEN_SET_DIALOG & " / method( " & CurMethod & " ) called")

        ' Here the message is a blocking alert rather than a command-line line, so the settings
        ' dialog opens only after it is closed.
        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            ' If Logging is enabled, display a message for the user and tell them what we will be doing
            Application.ShowAlertDialog(
                    String.Format(My.Resources.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName)
                )
        End If

        Try
            Dim dlg As New dlg_LicadAcadPlugInSettings
            ' Modeless, so the command ends at once while the dialog stays open.
            Application.ShowModelessDialog(Application.MainWindow.Handle, dlg)
        Catch ex As System.Exception
            GlobalFunctions.ShowExceptionMessage(ex)
        End Try

    End Sub

    <CommandMethod("L4A_", CMD_PLACE_PART, CommandFlags.Modal)>
    Public Shared Sub lise_part()
        Dim CurMethod As String = MethodBase.GetCurrentMethod.Name
        GlobalFunctions.LogAndPrint("Command " & CMD_PLACE_PART & " / method( " & CurMethod & " ) called")

        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            ' If Logging is enabled, display a message for the user and tell them what we will be doing
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(
                    String.Format(My.Resources.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName)
                    )
        End If

        ' Check if all needed settings are present
        CheckSettings.CheckDbSettings(False)

        If Not IsDwgOk4PlugIn() Then
            Exit Sub
        End If

        Try
            Dim dlgPartManager As New InsPartManDialog
            Application.ShowModelessDialog(Application.MainWindow.Handle, dlgPartManager)

        Catch ex As System.Exception
            GlobalFunctions.ShowExceptionMessage(ex)
        End Try

    End Sub


    <CommandMethod("L4A_", CMD_L3D_IMPORT, CommandFlags.Modal)>
    Public Shared Sub lise_L3Dimport()
        Dim CurMethod As String = MethodBase.GetCurrentMethod.Name
        GlobalFunctions.LogAndPrint("Command " & CMD_L3D_IMPORT & " / method( " & CurMethod & " ) called")

        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            ' If Logging is enabled, display a message for the user and tell them what we will be doing
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(
                    String.Format(My.Resources.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName)
                    )
        End If

        ' Check if all needed settings are present
        CheckSettings.CheckDbSettings(False)

        If Not IsDwgOk4PlugIn() Then
            Exit Sub
        End If

        Try
            L3DfileFuncs.SelectL3DFiles()

        Catch ex As System.Exception
            GlobalFunctions.ShowExceptionMessage(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Not Shared, so AutoCAD creates an instance of Commands per document for this command.
    ''' </summary>
    <CommandMethod("L4A_", CMD_L3D_IMPORT_NO_GUI, CommandFlags.Modal)>
    Public Sub lise_L3DimportNoGui()

        Dim CurMethod As String = MethodBase.GetCurrentMethod.Name
        GlobalFunctions.LogAndPrint("Command " & CMD_L3D_IMPORT_NO_GUI & " / method( " & CurMethod & " ) called")

        If My.LicadAcadPlugInSettings.LoggingEnabled Then
            ' If Logging is enabled, display a message for the user and tell them what we will be doing
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(
                    String.Format(My.Resources.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName)
                    )
        End If

        ' Check if all needed settings are present
        CheckSettings.CheckDbSettings(False)

        If Not IsDwgOk4PlugIn() Then
            Exit Sub
        End If

        Try
            ' Ask for complete name incl. path of L3D-file
            Dim escapeL3DString As PromptResult = Application.DocumentManager.MdiActiveDocument.Editor.GetString(New PromptStringOptions(My.Resources.Resources.EnterCompleteL3DFilePath) With {.AllowSpaces = True})

            ' Escape gives a non-OK status, and then nothing is imported.
            If escapeL3DString.Status <> PromptStatus.OK Then
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbNewLine & String.Format(My.Resources.Resources.X0CommandCanceled, CMD_L3D_IMPORT_NO_GUI) & vbNewLine)
                Exit Sub
            End If

            ' The typed text is passed on as entered, and no file check happens here.
            L3DfileFuncs.ImportL3DFile(escapeL3DString.StringResult)

        Catch ex As System.Exception
            GlobalFunctions.ShowExceptionMessage(ex)
        End Try

    End Sub

#Region "Commands for running LICAD"

    ''' <summary>
    ''' UsePickSet lets the command take objects the user selected before starting it.
    ''' </summary>
    <CommandMethod("L4A_", CMD_RUN_LICAD, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad()
        Dim CurMethod As String = MethodBase.GetCurrentMethod.Name
        GlobalFunctions.LogAndPrint("Command " & CMD_RUN_LICAD & " / method( " & CurMethod & " ) called")

        ' aparently, this value needed to be account for...

        If m_LastConfigNo < 1 Or m_LastConfigNo > 5 Then
            ' Any value outside the presets 1 to 5, such as the -1 used by LICADmod, falls back to
            ' preset 1.
            m_LastConfigNo = 1
        End If

        lise_RunLicad_int()

    End Sub

    <CommandMethod("L4A_", CMD_RUN_LICAD1, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad1()
        Dim CurMethod As String = MethodBase.GetCurrentMethod.Name
        GlobalFunctions.LogAndPrint("Command " & CMD_RUN_LICAD1 & " / method( " & CurMethod & " ) called")

        ' Numbered commands store their preset so a later plain LICAD repeats it.
        m_LastConfigNo = 1

        lise_RunLicad_int()

    End Sub

    <CommandMethod("L4A_", CMD_RUN_LICAD2, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad2()
        Dim CurMethod As String = MethodBase.GetCurrentMethod.Name
        GlobalFunctions.LogAndPrint("Command " & CMD_RUN_LICAD2 & " / method( " & CurMethod & " ) called")

        m_LastConfigNo = 2

        lise_RunLicad_int()

    End Sub

    <CommandMethod("L4A_", CMD_RUN_LICAD3, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad3()
        Dim CurMethod As String = MethodBase.GetCurrentMethod.Name
        GlobalFunctions.LogAndPrint("Command " & CMD_RUN_LICAD3 & " / method( " & CurMethod & " ) called")

        m_LastConfigNo = 3

        lise_RunLicad_int()

    End Sub
    <CommandMethod("L4A_", CMD_RUN_LICAD4, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad4()
        Dim CurMethod As String = MethodBase.GetCurrentMethod.Name
        GlobalFunctions.LogAndPrint("Command " & CMD_RUN_LICAD4 & " / method( " & CurMethod & " ) called")

        m_LastConfigNo = 4

        lise_RunLicad_int()

    End Sub
    <CommandMethod("L4A_", CMD_RUN_LICAD5, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad5()
        Dim CurMethod As String = MethodBase.GetCurrentMethod.Name
        GlobalFunctions.LogAndPrint("Command " & CMD_RUN_LICAD5 & " / method( " & CurMethod & " ) called")

        m_LastConfigNo = 5

        lise_RunLicad_int()

    End Sub

    <CommandMethod("L4A_", CMD_RUN_LICAD_MOD, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunLicad_Mod()
        ' we will keep away from remembering the value stored in m_LastConfigNo with this special command
        ' so we will create a copy
        Dim myLastConfigNo As Integer = m_LastConfigNo
        ' The Finally restores the saved number even if CreateSupport changes it, so LICADmod
        ' never alters which preset LICAD repeats.
        Try
            ' we will set the m_LastConfigNo var to -1 so that any code in CreateSupport will react on it accordingly
            ' there, the var m_LastConfigNo will be updated to the correct nu,ber, if the current drawing is not currently
            ' a support drawing (...)
            Dim CurMethod As String = MethodBase.GetCurrentMethod.Name
            GlobalFunctions.LogAndPrint("Command " & CMD_RUN_LICAD_MOD & " / method( " & CurMethod & " ) called")

            m_LastConfigNo = -1

            lise_RunLicad_int()
        Finally
            ' restore the default
            m_LastConfigNo = myLastConfigNo
        End Try

    End Sub

    ''' <summary>
    ''' central point for starting the LICAD command
    ''' </summary>
    Public Shared Sub lise_RunLicad_int()
        Try

            'Delete the insert part manual variable
            GlobalVars.insertPartManual = False

            Dim CurMethod As String = MethodBase.GetCurrentMethod.Name
            GlobalFunctions.LogAndPrint(String.Format("method( {0} ) called, Configno = {1}", CurMethod, m_LastConfigNo.ToString))

            If My.LicadAcadPlugInSettings.LoggingEnabled Then
                ' If Logging is enabled, display a message for the user and tell them what we will be doing
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(
                        String.Format(My.Resources.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName)
                )
            End If

            ' Check if all needed settings are present
            CheckSettings.CheckDbSettings(False)
            ' Unlike the other commands, support creation also checks the support layer in the
            ' drawing.
            CheckSettings.CheckDoc4DralavikSupportLayer(False)

            If Not IsDwgOk4PlugIn() Then
                Exit Sub
            End If

            ' Now call the actual support creation
            ' we should pass the configuration number requested via this...
            LICAD.CreateSupport(m_LastConfigNo)

        Catch ex As System.Exception
            ' Errors are shown to the user and swallowed, so the calling command and the Finally
            ' in LICADmod both complete normally.
            GlobalFunctions.ShowExceptionMessage(ex)
        End Try

    End Sub
#End Region
End Class
