<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InsPartManDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InsPartManDialog))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lBlockPos = New System.Windows.Forms.Label()
        Me.lEdim = New System.Windows.Forms.Label()
        Me.lLdim = New System.Windows.Forms.Label()
        Me.lEdimInfo = New System.Windows.Forms.Label()
        Me.lLdimInfo = New System.Windows.Forms.Label()
        Me.lBlockPosInfo = New System.Windows.Forms.Label()
        Me.lBlockPosUnits = New System.Windows.Forms.Label()
        Me.lEdimUnits = New System.Windows.Forms.Label()
        Me.lLDimUnits = New System.Windows.Forms.Label()
        Me.tbBlockPos = New System.Windows.Forms.TextBox()
        Me.tbEdim = New System.Windows.Forms.TextBox()
        Me.tbLdim = New System.Windows.Forms.TextBox()
        Me.cbArtNo = New System.Windows.Forms.ComboBox()
        Me.cbType71_72 = New System.Windows.Forms.CheckBox()
        Me.btnInsertPart = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.gbDims = New System.Windows.Forms.GroupBox()
        Me.cbType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDims.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'lBlockPos
        '
        resources.ApplyResources(Me.lBlockPos, "lBlockPos")
        Me.lBlockPos.Name = "lBlockPos"
        '
        'lEdim
        '
        resources.ApplyResources(Me.lEdim, "lEdim")
        Me.lEdim.Name = "lEdim"
        '
        'lLdim
        '
        resources.ApplyResources(Me.lLdim, "lLdim")
        Me.lLdim.Name = "lLdim"
        '
        'lEdimInfo
        '
        resources.ApplyResources(Me.lEdimInfo, "lEdimInfo")
        Me.lEdimInfo.Name = "lEdimInfo"
        '
        'lLdimInfo
        '
        resources.ApplyResources(Me.lLdimInfo, "lLdimInfo")
        Me.lLdimInfo.Name = "lLdimInfo"
        '
        'lBlockPosInfo
        '
        resources.ApplyResources(Me.lBlockPosInfo, "lBlockPosInfo")
        Me.lBlockPosInfo.Name = "lBlockPosInfo"
        '
        'lBlockPosUnits
        '
        resources.ApplyResources(Me.lBlockPosUnits, "lBlockPosUnits")
        Me.lBlockPosUnits.Name = "lBlockPosUnits"
        '
        'lEdimUnits
        '
        resources.ApplyResources(Me.lEdimUnits, "lEdimUnits")
        Me.lEdimUnits.Name = "lEdimUnits"
        '
        'lLDimUnits
        '
        resources.ApplyResources(Me.lLDimUnits, "lLDimUnits")
        Me.lLDimUnits.Name = "lLDimUnits"
        '
        'tbBlockPos
        '
        resources.ApplyResources(Me.tbBlockPos, "tbBlockPos")
        Me.tbBlockPos.Name = "tbBlockPos"
        '
        'tbEdim
        '
        resources.ApplyResources(Me.tbEdim, "tbEdim")
        Me.tbEdim.Name = "tbEdim"
        '
        'tbLdim
        '
        resources.ApplyResources(Me.tbLdim, "tbLdim")
        Me.tbLdim.Name = "tbLdim"
        '
        'cbArtNo
        '
        Me.cbArtNo.FormattingEnabled = True
        resources.ApplyResources(Me.cbArtNo, "cbArtNo")
        Me.cbArtNo.Name = "cbArtNo"
        '
        'cbType71_72
        '
        resources.ApplyResources(Me.cbType71_72, "cbType71_72")
        Me.cbType71_72.Name = "cbType71_72"
        Me.cbType71_72.UseVisualStyleBackColor = True
        '
        'btnInsertPart
        '
        resources.ApplyResources(Me.btnInsertPart, "btnInsertPart")
        Me.btnInsertPart.Name = "btnInsertPart"
        Me.btnInsertPart.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Typ11
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'gbDims
        '
        Me.gbDims.Controls.Add(Me.tbLdim)
        Me.gbDims.Controls.Add(Me.lBlockPos)
        Me.gbDims.Controls.Add(Me.lEdim)
        Me.gbDims.Controls.Add(Me.lLdim)
        Me.gbDims.Controls.Add(Me.cbType71_72)
        Me.gbDims.Controls.Add(Me.lEdimInfo)
        Me.gbDims.Controls.Add(Me.lLdimInfo)
        Me.gbDims.Controls.Add(Me.lBlockPosInfo)
        Me.gbDims.Controls.Add(Me.lBlockPosUnits)
        Me.gbDims.Controls.Add(Me.lEdimUnits)
        Me.gbDims.Controls.Add(Me.tbEdim)
        Me.gbDims.Controls.Add(Me.lLDimUnits)
        Me.gbDims.Controls.Add(Me.tbBlockPos)
        resources.ApplyResources(Me.gbDims, "gbDims")
        Me.gbDims.Name = "gbDims"
        Me.gbDims.TabStop = False
        '
        'cbType
        '
        resources.ApplyResources(Me.cbType, "cbType")
        Me.cbType.Name = "cbType"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'InsPartManDialog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.gbDims)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnInsertPart)
        Me.Controls.Add(Me.cbArtNo)
        Me.Controls.Add(Me.cbType)
        Me.Controls.Add(Me.Label2)
        Me.Name = "InsPartManDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDims.ResumeLayout(False)
        Me.gbDims.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lBlockPos As System.Windows.Forms.Label
    Friend WithEvents lEdim As System.Windows.Forms.Label
    Friend WithEvents lLdim As System.Windows.Forms.Label
    Friend WithEvents lEdimInfo As System.Windows.Forms.Label
    Friend WithEvents lLdimInfo As System.Windows.Forms.Label
    Friend WithEvents lBlockPosInfo As System.Windows.Forms.Label
    Friend WithEvents lBlockPosUnits As System.Windows.Forms.Label
    Friend WithEvents lEdimUnits As System.Windows.Forms.Label
    Friend WithEvents lLDimUnits As System.Windows.Forms.Label
    Friend WithEvents tbBlockPos As System.Windows.Forms.TextBox
    Friend WithEvents tbEdim As System.Windows.Forms.TextBox
    Friend WithEvents tbLdim As System.Windows.Forms.TextBox
    Friend WithEvents cbArtNo As System.Windows.Forms.ComboBox
    Friend WithEvents cbType71_72 As System.Windows.Forms.CheckBox
    Friend WithEvents btnInsertPart As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents gbDims As System.Windows.Forms.GroupBox
    Friend WithEvents cbType As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Timer1 As Timer
End Class
