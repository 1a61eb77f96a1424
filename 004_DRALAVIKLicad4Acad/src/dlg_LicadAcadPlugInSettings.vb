' Settings dialog for the plug-in, read and written through My.LicadAcadPlugInSettings. The
' constructor fills both layer combo boxes from the active drawing's layer table. Load then runs,
' so those items already exist when it selects the stored layers, and it copies the other stored
' values into the controls. FormClosing copies every control back into the settings object and
' saves it.
Option Explicit On

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core

Public Class dlg_LicadAcadPlugInSettings

    ''' <summary>
    ''' Zoom to support is only offered together with change to model space; unchecking also clears
    ''' it, so a disabled option is saved as False.
    ''' </summary>
    Private Sub chkbChangeToModelSpace_CheckedChanged(sender As Object, e As EventArgs) Handles chkbChangeToModelSpace.CheckedChanged
        If chkbChangeToModelSpace.Checked = False Then
            chkbZoomToSupport.Checked = False
            chkbZoomToSupport.Enabled = False
        Else
            chkbZoomToSupport.Enabled = True
        End If
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            ' The transaction only reads and is disposed without Commit, which in AutoCAD aborts
            ' it, so nothing in the drawing changes.
            Using acTrans As Transaction = db.TransactionManager.StartTransaction

                ' Layer table is opened for read 
                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(db.LayerTableId, OpenMode.ForRead)

                ' Each name goes into both lists in the same order, so an index means the same
                ' layer in either combo box.
                For Each objId As ObjectId In acLyrTbl
                    Dim acLyrTblRec As LayerTableRecord
                    acLyrTblRec = acTrans.GetObject(objId, OpenMode.ForRead)
                    cbLayerSupport.Items.Add(acLyrTblRec.Name)
                    cbLayerHangermark.Items.Add(acLyrTblRec.Name)
                Next

            End Using

        ' Picks the first layer as a default; Load replaces it with the stored layer when that
        ' layer exists.
        cbLayerSupport.SelectedIndex = 0
        cbLayerHangermark.SelectedIndex = 0
        TabControl1.SelectedIndex = 0

    End Sub

    Private Sub BtnDone_Click(sender As Object, e As EventArgs) Handles BtnDone.Click
        Me.Close()
    End Sub

    Private Sub SetLblVersionText()
        ' Puts the version label 4 pixels right of the caption, e.g. caption Left 10 and Width 120
        ' give Left 134.
        lblVersion.Left = lblCaption.Left + lblCaption.Width + 4
        ' Appends with &= so any designer text stays in front of the version number.
        lblVersion.Text &= "Version " & My.Application.Info.Version.ToString
    End Sub
    Private Sub il3dialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' CInt throws on non-numeric font height such as "abc"; the properties assigned before it
        ' keep their new values, the later ones and saveUserSettings are skipped, and the message
        ' is shown.
        Try
            My.LicadAcadPlugInSettings.Layer_Hangermark = cbLayerHangermark.SelectedItem
            My.LicadAcadPlugInSettings.Layer_Support = cbLayerSupport.SelectedItem
            My.LicadAcadPlugInSettings.ChangeToModelSpace = chkbChangeToModelSpace.Checked
            My.LicadAcadPlugInSettings.SkipOverrideDialog = chkbSkipConfirmOverride.Checked
            My.LicadAcadPlugInSettings.HangermarkVisible = chkbWriteHangermark.Checked
            My.LicadAcadPlugInSettings.ZoomToSupport = chkbZoomToSupport.Checked
            My.LicadAcadPlugInSettings.HangermarkFontHeight = CInt(tbFontHeight.Text)
            My.LicadAcadPlugInSettings.PartAsBlock = cbPartAsBlock.Checked
            My.LicadAcadPlugInSettings.LoggingEnabled = chkbLoggingEanabled.Checked
            My.LicadAcadPlugInSettings.saveUserSettings()
        Catch ex As Exception
            GlobalFunctions.ShowExceptionMessage(ex)
        End Try

    End Sub
    Private Sub il3dialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetLblVersionText()

        ' IndexOf gives -1 when the stored layer is not in this drawing, and the fallback selects
        ' the first layer.
        cbLayerHangermark.SelectedIndex = cbLayerHangermark.Items.IndexOf(My.LicadAcadPlugInSettings.Layer_Hangermark)
        If cbLayerHangermark.SelectedIndex < 0 Then
            cbLayerHangermark.SelectedIndex = 0
        End If

        cbLayerSupport.SelectedIndex = cbLayerSupport.Items.IndexOf(My.LicadAcadPlugInSettings.Layer_Support)
        If cbLayerSupport.SelectedIndex < 0 Then
            cbLayerSupport.SelectedIndex = 0
        End If

        chkbChangeToModelSpace.Checked = My.LicadAcadPlugInSettings.ChangeToModelSpace
        chkbSkipConfirmOverride.Checked = My.LicadAcadPlugInSettings.SkipOverrideDialog
        chkbWriteHangermark.Checked = My.LicadAcadPlugInSettings.HangermarkVisible
        chkbZoomToSupport.Checked = My.LicadAcadPlugInSettings.ZoomToSupport
        tbFontHeight.Text = CStr(My.LicadAcadPlugInSettings.HangermarkFontHeight)
        cbPartAsBlock.Checked = My.LicadAcadPlugInSettings.PartAsBlock
        chkbLoggingEanabled.Checked = My.LicadAcadPlugInSettings.LoggingEnabled
        ' Setting Checked raises CheckedChanged only when the value changes, so the handler is
        ' called directly to set the zoom checkbox state either way.
        chkbChangeToModelSpace_CheckedChanged(chkbChangeToModelSpace, EventArgs.Empty)

    End Sub

End Class
