<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlg_LicadAcadPlugInSettings
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlg_LicadAcadPlugInSettings))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.tbFontHeight = New System.Windows.Forms.TextBox()
        Me.cbLayerHangermark = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkbWriteHangermark = New System.Windows.Forms.CheckBox()
        Me.chkbSkipConfirmOverride = New System.Windows.Forms.CheckBox()
        Me.chkbZoomToSupport = New System.Windows.Forms.CheckBox()
        Me.chkbChangeToModelSpace = New System.Windows.Forms.CheckBox()
        Me.BtnDone = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageDrwOpt = New System.Windows.Forms.TabPage()
        Me.cbPartAsBlock = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbLayerSupport = New System.Windows.Forms.ComboBox()
        Me.TabPageL3dOpt = New System.Windows.Forms.TabPage()
        Me.TabPageLogging = New System.Windows.Forms.TabPage()
        Me.chkbLoggingEanabled = New System.Windows.Forms.CheckBox()
        Me.lblVersion = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPageDrwOpt.SuspendLayout()
        Me.TabPageL3dOpt.SuspendLayout()
        Me.TabPageLogging.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Dralavik
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'lblCaption
        '
        resources.ApplyResources(Me.lblCaption, "lblCaption")
        Me.lblCaption.Name = "lblCaption"
        '
        'tbFontHeight
        '
        resources.ApplyResources(Me.tbFontHeight, "tbFontHeight")
        Me.tbFontHeight.Name = "tbFontHeight"
        '
        'cbLayerHangermark
        '
        Me.cbLayerHangermark.FormattingEnabled = True
        resources.ApplyResources(Me.cbLayerHangermark, "cbLayerHangermark")
        Me.cbLayerHangermark.Name = "cbLayerHangermark"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'chkbWriteHangermark
        '
        resources.ApplyResources(Me.chkbWriteHangermark, "chkbWriteHangermark")
        Me.chkbWriteHangermark.Name = "chkbWriteHangermark"
        Me.chkbWriteHangermark.UseVisualStyleBackColor = True
        '
        'chkbSkipConfirmOverride
        '
        resources.ApplyResources(Me.chkbSkipConfirmOverride, "chkbSkipConfirmOverride")
        Me.chkbSkipConfirmOverride.Name = "chkbSkipConfirmOverride"
        Me.chkbSkipConfirmOverride.UseVisualStyleBackColor = True
        '
        'chkbZoomToSupport
        '
        resources.ApplyResources(Me.chkbZoomToSupport, "chkbZoomToSupport")
        Me.chkbZoomToSupport.Name = "chkbZoomToSupport"
        Me.chkbZoomToSupport.UseVisualStyleBackColor = True
        '
        'chkbChangeToModelSpace
        '
        resources.ApplyResources(Me.chkbChangeToModelSpace, "chkbChangeToModelSpace")
        Me.chkbChangeToModelSpace.Name = "chkbChangeToModelSpace"
        Me.chkbChangeToModelSpace.UseVisualStyleBackColor = True
        '
        'BtnDone
        '
        Me.BtnDone.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.BtnDone, "BtnDone")
        Me.BtnDone.Name = "BtnDone"
        Me.BtnDone.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageDrwOpt)
        Me.TabControl1.Controls.Add(Me.TabPageL3dOpt)
        Me.TabControl1.Controls.Add(Me.TabPageLogging)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPageDrwOpt
        '
        Me.TabPageDrwOpt.Controls.Add(Me.cbPartAsBlock)
        Me.TabPageDrwOpt.Controls.Add(Me.Label7)
        Me.TabPageDrwOpt.Controls.Add(Me.cbLayerSupport)
        resources.ApplyResources(Me.TabPageDrwOpt, "TabPageDrwOpt")
        Me.TabPageDrwOpt.Name = "TabPageDrwOpt"
        Me.TabPageDrwOpt.UseVisualStyleBackColor = True
        '
        'cbPartAsBlock
        '
        resources.ApplyResources(Me.cbPartAsBlock, "cbPartAsBlock")
        Me.cbPartAsBlock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbPartAsBlock.Name = "cbPartAsBlock"
        Me.cbPartAsBlock.UseVisualStyleBackColor = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'cbLayerSupport
        '
        Me.cbLayerSupport.FormattingEnabled = True
        resources.ApplyResources(Me.cbLayerSupport, "cbLayerSupport")
        Me.cbLayerSupport.Name = "cbLayerSupport"
        Me.cbLayerSupport.Sorted = True
        '
        'TabPageL3dOpt
        '
        Me.TabPageL3dOpt.Controls.Add(Me.tbFontHeight)
        Me.TabPageL3dOpt.Controls.Add(Me.chkbChangeToModelSpace)
        Me.TabPageL3dOpt.Controls.Add(Me.chkbSkipConfirmOverride)
        Me.TabPageL3dOpt.Controls.Add(Me.Label4)
        Me.TabPageL3dOpt.Controls.Add(Me.chkbZoomToSupport)
        Me.TabPageL3dOpt.Controls.Add(Me.Label3)
        Me.TabPageL3dOpt.Controls.Add(Me.cbLayerHangermark)
        Me.TabPageL3dOpt.Controls.Add(Me.chkbWriteHangermark)
        resources.ApplyResources(Me.TabPageL3dOpt, "TabPageL3dOpt")
        Me.TabPageL3dOpt.Name = "TabPageL3dOpt"
        Me.TabPageL3dOpt.UseVisualStyleBackColor = True
        '
        'TabPageLogging
        '
        Me.TabPageLogging.Controls.Add(Me.chkbLoggingEanabled)
        resources.ApplyResources(Me.TabPageLogging, "TabPageLogging")
        Me.TabPageLogging.Name = "TabPageLogging"
        Me.TabPageLogging.UseVisualStyleBackColor = True
        '
        'chkbLoggingEanabled
        '
        resources.ApplyResources(Me.chkbLoggingEanabled, "chkbLoggingEanabled")
        Me.chkbLoggingEanabled.Name = "chkbLoggingEanabled"
        Me.chkbLoggingEanabled.UseVisualStyleBackColor = True
        '
        'lblVersion
        '
        resources.ApplyResources(Me.lblVersion, "lblVersion")
        Me.lblVersion.Name = "lblVersion"
        '
        'dlg_LicadAcadPlugInSettings
        '
        Me.AcceptButton = Me.BtnDone
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.BtnDone)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.PictureBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlg_LicadAcadPlugInSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageDrwOpt.ResumeLayout(False)
        Me.TabPageDrwOpt.PerformLayout()
        Me.TabPageL3dOpt.ResumeLayout(False)
        Me.TabPageL3dOpt.PerformLayout()
        Me.TabPageLogging.ResumeLayout(False)
        Me.TabPageLogging.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents lblCaption As Label
    Friend WithEvents chkbWriteHangermark As CheckBox
    Friend WithEvents cbLayerHangermark As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents tbFontHeight As TextBox
    Friend WithEvents chkbSkipConfirmOverride As CheckBox
    Friend WithEvents chkbZoomToSupport As CheckBox
    Friend WithEvents chkbChangeToModelSpace As CheckBox
    Friend WithEvents BtnDone As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPageDrwOpt As TabPage
    Friend WithEvents TabPageL3dOpt As TabPage
    Friend WithEvents Label7 As Label
    Friend WithEvents cbLayerSupport As ComboBox
    Friend WithEvents cbPartAsBlock As CheckBox
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents lblVersion As Label
    Friend WithEvents TabPageLogging As TabPage
    Friend WithEvents chkbLoggingEanabled As CheckBox
End Class
