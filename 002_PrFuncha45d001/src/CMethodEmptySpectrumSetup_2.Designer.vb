Partial Class CMethodEmptySpectrumSetup_2
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblInfo = New System.Windows.Forms.Label
        Me.HBT_1 = New CHartBlockTransfer
        Me.ctlSpectrumDisplay = New CSpectrumDisplay
        Me.UpDownLoadProgBar = New CProgressBar
        Me.pnlForRadioBtn = New System.Windows.Forms.Panel
        Me.rbWithoutUpDownloading = New System.Windows.Forms.RadioButton
        Me.rbWithDownloading = New System.Windows.Forms.RadioButton
        Me.rbWithUploading = New System.Windows.Forms.RadioButton
        Me.pnlForRadioBtn.SuspendLayout()
        Me.SuspendLayout()
        '
        'CJaldetoProgressBar1
        '
        Me.CJaldetoProgressBar1.Location = New System.Drawing.Point(0, 392)
        Me.CJaldetoProgressBar1.Name = "CJaldetoProgressBar1"
        Me.CJaldetoProgressBar1.Size = New System.Drawing.Size(680, 72)
        Me.CJaldetoProgressBar1.Steps = 8
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.Color.Silver
        Me.lblInfo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(16, 43)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(592, 197)
        Me.lblInfo.TabIndex = 3
        Me.lblInfo.Text = "Information"
        '
        'HBT_1
        '
        Me.HBT_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.HBT_1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HBT_1.ForeColor = System.Drawing.Color.Black
        Me.HBT_1.Location = New System.Drawing.Point(24, 42)
        Me.HBT_1.Name = "HBT_1"
        Me.HBT_1.Size = New System.Drawing.Size(440, 64)
        Me.HBT_1.TabIndex = 5
        Me.HBT_1.TransferText = "Something in progress"
        Me.HBT_1.Visible = False
        '
        'ctlSpectrumDisplay
        '
        Me.ctlSpectrumDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlSpectrumDisplay.Location = New System.Drawing.Point(0, 63)
        Me.ctlSpectrumDisplay.Name = "ctlSpectrumDisplay"
        Me.ctlSpectrumDisplay.Size = New System.Drawing.Size(680, 319)
        Me.ctlSpectrumDisplay.TabIndex = 15
        '
        'UpDownLoadProgBar
        '
        Me.UpDownLoadProgBar.BackColor = System.Drawing.SystemColors.ControlLight
        Me.UpDownLoadProgBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.UpDownLoadProgBar.EndValue = 100
        Me.UpDownLoadProgBar.Location = New System.Drawing.Point(16, 128)
        Me.UpDownLoadProgBar.Name = "UpDownLoadProgBar"
        Me.UpDownLoadProgBar.PB_BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.UpDownLoadProgBar.PB_ForeColor = System.Drawing.Color.Magenta
        Me.UpDownLoadProgBar.PercentAutoCalc = True
        Me.UpDownLoadProgBar.PercentText = "0%"
        Me.UpDownLoadProgBar.ShowPercents = True
        Me.UpDownLoadProgBar.Size = New System.Drawing.Size(432, 24)
        Me.UpDownLoadProgBar.StartValue = 0
        Me.UpDownLoadProgBar.TabIndex = 18
        Me.UpDownLoadProgBar.Value = 0
        '
        'pnlForRadioBtn
        '
        Me.pnlForRadioBtn.Controls.Add(Me.rbWithoutUpDownloading)
        Me.pnlForRadioBtn.Controls.Add(Me.rbWithDownloading)
        Me.pnlForRadioBtn.Controls.Add(Me.rbWithUploading)
        Me.pnlForRadioBtn.Location = New System.Drawing.Point(24, 150)
        Me.pnlForRadioBtn.Name = "pnlForRadioBtn"
        Me.pnlForRadioBtn.Size = New System.Drawing.Size(368, 80)
        Me.pnlForRadioBtn.TabIndex = 20
        '
        'rbWithoutUpDownloading
        '
        Me.rbWithoutUpDownloading.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbWithoutUpDownloading.Location = New System.Drawing.Point(0, 0)
        Me.rbWithoutUpDownloading.Name = "rbWithoutUpDownloading"
        Me.rbWithoutUpDownloading.Size = New System.Drawing.Size(360, 24)
        Me.rbWithoutUpDownloading.TabIndex = 3
        Me.rbWithoutUpDownloading.Text = "WithoutUpDownloading"
        '
        'rbWithDownloading
        '
        Me.rbWithDownloading.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbWithDownloading.Location = New System.Drawing.Point(0, 48)
        Me.rbWithDownloading.Name = "rbWithDownloading"
        Me.rbWithDownloading.Size = New System.Drawing.Size(360, 24)
        Me.rbWithDownloading.TabIndex = 2
        Me.rbWithDownloading.Text = "WithDownloading"
        '
        'rbWithUploading
        '
        Me.rbWithUploading.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbWithUploading.Location = New System.Drawing.Point(0, 24)
        Me.rbWithUploading.Name = "rbWithUploading"
        Me.rbWithUploading.Size = New System.Drawing.Size(360, 24)
        Me.rbWithUploading.TabIndex = 1
        Me.rbWithUploading.Text = "WithUploading"
        '
        'CMethodEmptySpectrumSetup_2
        '
        Me.AutoScroll = True
        Me.Caption = "Ctrl_EmptySpectrumSetup"
        Me.Controls.Add(Me.pnlForRadioBtn)
        Me.Controls.Add(Me.UpDownLoadProgBar)
        Me.Controls.Add(Me.HBT_1)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.ctlSpectrumDisplay)
        Me.Name = "CMethodEmptySpectrumSetup_2"
        Me.ShowErrorDlg = False
        Me.Size = New System.Drawing.Size(680, 464)
        Me.Steps = 8
        Me.TranslatorKey = "Ctrl_EmptySpectrumSetup"
        Me.Controls.SetChildIndex(Me.ctlSpectrumDisplay, 0)
        Me.Controls.SetChildIndex(Me.lblInfo, 0)
        Me.Controls.SetChildIndex(Me.HBT_1, 0)
        Me.Controls.SetChildIndex(Me.CJaldetoProgressBar1, 0)
        Me.Controls.SetChildIndex(Me.UpDownLoadProgBar, 0)
        Me.Controls.SetChildIndex(Me.pnlForRadioBtn, 0)
        Me.pnlForRadioBtn.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HBT_1 As CHartBlockTransfer
    Friend WithEvents ctlSpectrumDisplay As CSpectrumDisplay
    Friend WithEvents UpDownLoadProgBar As CProgressBar
    Friend WithEvents pnlForRadioBtn As System.Windows.Forms.Panel
    Friend WithEvents rbWithDownloading As System.Windows.Forms.RadioButton
    Friend WithEvents rbWithUploading As System.Windows.Forms.RadioButton
    Friend WithEvents rbWithoutUpDownloading As System.Windows.Forms.RadioButton
End Class
