Partial Class CTrendContainer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CTrendContainer))
        Me.pnl_Main = New System.Windows.Forms.Panel()
        Me.pnl_TrendArea = New System.Windows.Forms.Panel()
        Me.lbl_StartCyclicUpdate = New System.Windows.Forms.Label()
        Me.spl_VSplitter = New System.Windows.Forms.Splitter()
        Me.pnl_SettingsArea = New System.Windows.Forms.Panel()
        Me.tbx_ActualBlock = New System.Windows.Forms.TextBox()
        Me.tbx_NoOfBlocks = New System.Windows.Forms.TextBox()
        Me.lbl_ActualBlock = New System.Windows.Forms.Label()
        Me.lbl_AvailableBlocks = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbx_SpectrumMode = New System.Windows.Forms.ComboBox()
        Me.lbl_Spectrum = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbx_TrendMode = New System.Windows.Forms.ComboBox()
        Me.lbl_XAxisSettings = New System.Windows.Forms.Label()
        Me.chb_ShowMeasurementPoints = New System.Windows.Forms.CheckBox()
        Me.lbl_TrendSettings = New System.Windows.Forms.Label()
        Me.pnl_ControlArea = New System.Windows.Forms.Panel()
        Me.lbl_RecFileName = New System.Windows.Forms.Label()
        Me.nud_PlaybackInterval = New System.Windows.Forms.NumericUpDown()
        Me.lbl_PbInterval = New System.Windows.Forms.Label()
        Me.CAuxRecordingPanel1 = New PrFunc_ha45d001.CAuxRecordingPanel()
        Me.pnl_HeadArea = New System.Windows.Forms.Panel()
        Me.pnl_ToolBar = New System.Windows.Forms.Panel()
        Me.btn_TrendSelection = New System.Windows.Forms.Button()
        Me.ToolbarIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.btn_LoadFile = New System.Windows.Forms.Button()
        Me.btn_SaveFile = New System.Windows.Forms.Button()
        Me.btn_ClearAllData = New System.Windows.Forms.Button()
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.cbx_TrendSettingsVisible = New System.Windows.Forms.CheckBox()
        Me.btn_ArrangeTrendWindows = New System.Windows.Forms.Button()
        Me.lbl_Headline = New System.Windows.Forms.Label()
        Me.ctm_TrendSelection = New System.Windows.Forms.ContextMenu()
        Me.tim_PlaybackIntervalTimer = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDlg = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDlg = New System.Windows.Forms.SaveFileDialog()
        Me.pnl_Main.SuspendLayout()
        Me.pnl_TrendArea.SuspendLayout()
        Me.pnl_SettingsArea.SuspendLayout()
        Me.pnl_ControlArea.SuspendLayout()
        CType(Me.nud_PlaybackInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_HeadArea.SuspendLayout()
        Me.pnl_ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_Main
        '
        Me.pnl_Main.Controls.Add(Me.pnl_TrendArea)
        Me.pnl_Main.Controls.Add(Me.spl_VSplitter)
        Me.pnl_Main.Controls.Add(Me.pnl_SettingsArea)
        Me.pnl_Main.Controls.Add(Me.pnl_ControlArea)
        Me.pnl_Main.Controls.Add(Me.pnl_HeadArea)
        Me.pnl_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Main.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Main.Name = "pnl_Main"
        Me.pnl_Main.Size = New System.Drawing.Size(552, 400)
        Me.pnl_Main.TabIndex = 0
        '
        'pnl_TrendArea
        '
        Me.pnl_TrendArea.AutoScroll = True
        Me.pnl_TrendArea.BackColor = System.Drawing.Color.White
        Me.pnl_TrendArea.Controls.Add(Me.lbl_StartCyclicUpdate)
        Me.pnl_TrendArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_TrendArea.Location = New System.Drawing.Point(0, 32)
        Me.pnl_TrendArea.Name = "pnl_TrendArea"
        Me.pnl_TrendArea.Size = New System.Drawing.Size(397, 304)
        Me.pnl_TrendArea.TabIndex = 7
        '
        'lbl_StartCyclicUpdate
        '
        Me.lbl_StartCyclicUpdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_StartCyclicUpdate.Location = New System.Drawing.Point(16, 24)
        Me.lbl_StartCyclicUpdate.Name = "lbl_StartCyclicUpdate"
        Me.lbl_StartCyclicUpdate.Size = New System.Drawing.Size(368, 23)
        Me.lbl_StartCyclicUpdate.TabIndex = 0
        Me.lbl_StartCyclicUpdate.Text = "To start recording press Record Button..."
        '
        'spl_VSplitter
        '
        Me.spl_VSplitter.Dock = System.Windows.Forms.DockStyle.Right
        Me.spl_VSplitter.Enabled = False
        Me.spl_VSplitter.Location = New System.Drawing.Point(397, 32)
        Me.spl_VSplitter.MinSize = 152
        Me.spl_VSplitter.Name = "spl_VSplitter"
        Me.spl_VSplitter.Size = New System.Drawing.Size(3, 304)
        Me.spl_VSplitter.TabIndex = 6
        Me.spl_VSplitter.TabStop = False
        '
        'pnl_SettingsArea
        '
        Me.pnl_SettingsArea.BackColor = System.Drawing.Color.White
        Me.pnl_SettingsArea.Controls.Add(Me.tbx_ActualBlock)
        Me.pnl_SettingsArea.Controls.Add(Me.tbx_NoOfBlocks)
        Me.pnl_SettingsArea.Controls.Add(Me.lbl_ActualBlock)
        Me.pnl_SettingsArea.Controls.Add(Me.lbl_AvailableBlocks)
        Me.pnl_SettingsArea.Controls.Add(Me.Label7)
        Me.pnl_SettingsArea.Controls.Add(Me.cbx_SpectrumMode)
        Me.pnl_SettingsArea.Controls.Add(Me.lbl_Spectrum)
        Me.pnl_SettingsArea.Controls.Add(Me.Label5)
        Me.pnl_SettingsArea.Controls.Add(Me.cbx_TrendMode)
        Me.pnl_SettingsArea.Controls.Add(Me.lbl_XAxisSettings)
        Me.pnl_SettingsArea.Controls.Add(Me.chb_ShowMeasurementPoints)
        Me.pnl_SettingsArea.Controls.Add(Me.lbl_TrendSettings)
        Me.pnl_SettingsArea.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnl_SettingsArea.Location = New System.Drawing.Point(400, 32)
        Me.pnl_SettingsArea.Name = "pnl_SettingsArea"
        Me.pnl_SettingsArea.Size = New System.Drawing.Size(152, 304)
        Me.pnl_SettingsArea.TabIndex = 5
        '
        'tbx_ActualBlock
        '
        Me.tbx_ActualBlock.BackColor = System.Drawing.Color.White
        Me.tbx_ActualBlock.Location = New System.Drawing.Point(104, 48)
        Me.tbx_ActualBlock.Name = "tbx_ActualBlock"
        Me.tbx_ActualBlock.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tbx_ActualBlock.Size = New System.Drawing.Size(40, 20)
        Me.tbx_ActualBlock.TabIndex = 11
        Me.tbx_ActualBlock.Text = "0"
        '
        'tbx_NoOfBlocks
        '
        Me.tbx_NoOfBlocks.BackColor = System.Drawing.Color.White
        Me.tbx_NoOfBlocks.Location = New System.Drawing.Point(104, 24)
        Me.tbx_NoOfBlocks.Name = "tbx_NoOfBlocks"
        Me.tbx_NoOfBlocks.ReadOnly = True
        Me.tbx_NoOfBlocks.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tbx_NoOfBlocks.Size = New System.Drawing.Size(40, 20)
        Me.tbx_NoOfBlocks.TabIndex = 10
        Me.tbx_NoOfBlocks.Text = "0"
        '
        'lbl_ActualBlock
        '
        Me.lbl_ActualBlock.Location = New System.Drawing.Point(8, 48)
        Me.lbl_ActualBlock.Name = "lbl_ActualBlock"
        Me.lbl_ActualBlock.Size = New System.Drawing.Size(96, 24)
        Me.lbl_ActualBlock.TabIndex = 9
        Me.lbl_ActualBlock.Text = "Actual Block"
        Me.lbl_ActualBlock.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_AvailableBlocks
        '
        Me.lbl_AvailableBlocks.Location = New System.Drawing.Point(8, 24)
        Me.lbl_AvailableBlocks.Name = "lbl_AvailableBlocks"
        Me.lbl_AvailableBlocks.Size = New System.Drawing.Size(96, 24)
        Me.lbl_AvailableBlocks.TabIndex = 8
        Me.lbl_AvailableBlocks.Text = "Available Blocks"
        Me.lbl_AvailableBlocks.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(8, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(136, 16)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Information"
        '
        'cbx_SpectrumMode
        '
        Me.cbx_SpectrumMode.Location = New System.Drawing.Point(8, 248)
        Me.cbx_SpectrumMode.Name = "cbx_SpectrumMode"
        Me.cbx_SpectrumMode.Size = New System.Drawing.Size(136, 21)
        Me.cbx_SpectrumMode.TabIndex = 6
        Me.cbx_SpectrumMode.Text = "ComboBox1"
        Me.cbx_SpectrumMode.Visible = False
        '
        'lbl_Spectrum
        '
        Me.lbl_Spectrum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Spectrum.Location = New System.Drawing.Point(8, 232)
        Me.lbl_Spectrum.Name = "lbl_Spectrum"
        Me.lbl_Spectrum.Size = New System.Drawing.Size(136, 16)
        Me.lbl_Spectrum.TabIndex = 5
        Me.lbl_Spectrum.Text = "Spectrum"
        Me.lbl_Spectrum.Visible = False
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 184)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(136, 16)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Trends"
        '
        'cbx_TrendMode
        '
        Me.cbx_TrendMode.Location = New System.Drawing.Point(8, 200)
        Me.cbx_TrendMode.Name = "cbx_TrendMode"
        Me.cbx_TrendMode.Size = New System.Drawing.Size(136, 21)
        Me.cbx_TrendMode.TabIndex = 3
        Me.cbx_TrendMode.Text = "ComboBox1"
        '
        'lbl_XAxisSettings
        '
        Me.lbl_XAxisSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_XAxisSettings.Location = New System.Drawing.Point(8, 160)
        Me.lbl_XAxisSettings.Name = "lbl_XAxisSettings"
        Me.lbl_XAxisSettings.Size = New System.Drawing.Size(136, 23)
        Me.lbl_XAxisSettings.TabIndex = 2
        Me.lbl_XAxisSettings.Text = "X-Axis Settings"
        '
        'chb_ShowMeasurementPoints
        '
        Me.chb_ShowMeasurementPoints.Location = New System.Drawing.Point(8, 112)
        Me.chb_ShowMeasurementPoints.Name = "chb_ShowMeasurementPoints"
        Me.chb_ShowMeasurementPoints.Size = New System.Drawing.Size(136, 32)
        Me.chb_ShowMeasurementPoints.TabIndex = 1
        Me.chb_ShowMeasurementPoints.Text = "Show Measurement points"
        '
        'lbl_TrendSettings
        '
        Me.lbl_TrendSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_TrendSettings.Location = New System.Drawing.Point(8, 88)
        Me.lbl_TrendSettings.Name = "lbl_TrendSettings"
        Me.lbl_TrendSettings.Size = New System.Drawing.Size(136, 24)
        Me.lbl_TrendSettings.TabIndex = 0
        Me.lbl_TrendSettings.Text = "Trend Settings"
        Me.lbl_TrendSettings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnl_ControlArea
        '
        Me.pnl_ControlArea.Controls.Add(Me.lbl_RecFileName)
        Me.pnl_ControlArea.Controls.Add(Me.nud_PlaybackInterval)
        Me.pnl_ControlArea.Controls.Add(Me.lbl_PbInterval)
        Me.pnl_ControlArea.Controls.Add(Me.CAuxRecordingPanel1)
        Me.pnl_ControlArea.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_ControlArea.Location = New System.Drawing.Point(0, 336)
        Me.pnl_ControlArea.Name = "pnl_ControlArea"
        Me.pnl_ControlArea.Size = New System.Drawing.Size(552, 64)
        Me.pnl_ControlArea.TabIndex = 1
        '
        'lbl_RecFileName
        '
        Me.lbl_RecFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_RecFileName.Location = New System.Drawing.Point(8, 8)
        Me.lbl_RecFileName.Name = "lbl_RecFileName"
        Me.lbl_RecFileName.Size = New System.Drawing.Size(536, 16)
        Me.lbl_RecFileName.TabIndex = 3
        Me.lbl_RecFileName.Text = "Actual Recording Filename:"
        '
        'nud_PlaybackInterval
        '
        Me.nud_PlaybackInterval.DecimalPlaces = 1
        Me.nud_PlaybackInterval.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nud_PlaybackInterval.Location = New System.Drawing.Point(344, 32)
        Me.nud_PlaybackInterval.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nud_PlaybackInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nud_PlaybackInterval.Name = "nud_PlaybackInterval"
        Me.nud_PlaybackInterval.Size = New System.Drawing.Size(48, 20)
        Me.nud_PlaybackInterval.TabIndex = 2
        Me.nud_PlaybackInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nud_PlaybackInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lbl_PbInterval
        '
        Me.lbl_PbInterval.Location = New System.Drawing.Point(192, 32)
        Me.lbl_PbInterval.Name = "lbl_PbInterval"
        Me.lbl_PbInterval.Size = New System.Drawing.Size(152, 23)
        Me.lbl_PbInterval.TabIndex = 1
        Me.lbl_PbInterval.Text = "Playback interval in sec"
        Me.lbl_PbInterval.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CAuxRecordingPanel1
        '
        Me.CAuxRecordingPanel1.BackColor = System.Drawing.SystemColors.WindowFrame
        Me.CAuxRecordingPanel1.DockPadding.Top = 50
        Me.CAuxRecordingPanel1.GoFirstButtonEnabled = True
        Me.CAuxRecordingPanel1.GoLastButtonEnabled = True
        Me.CAuxRecordingPanel1.GoNextButtonEnabled = True
        Me.CAuxRecordingPanel1.GoPreviousButtonEnabled = True
        Me.CAuxRecordingPanel1.Location = New System.Drawing.Point(8, 32)
        Me.CAuxRecordingPanel1.Name = "CAuxRecordingPanel1"
        Me.CAuxRecordingPanel1.PlaybackButtonEnabled = True
        Me.CAuxRecordingPanel1.RecordingButtonEnabled = True
        Me.CAuxRecordingPanel1.Size = New System.Drawing.Size(171, 24)
        Me.CAuxRecordingPanel1.TabIndex = 0
        '
        'pnl_HeadArea
        '
        Me.pnl_HeadArea.Controls.Add(Me.pnl_ToolBar)
        Me.pnl_HeadArea.Controls.Add(Me.lbl_Headline)
        Me.pnl_HeadArea.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_HeadArea.Location = New System.Drawing.Point(0, 0)
        Me.pnl_HeadArea.Name = "pnl_HeadArea"
        Me.pnl_HeadArea.Size = New System.Drawing.Size(552, 32)
        Me.pnl_HeadArea.TabIndex = 0
        '
        'pnl_ToolBar
        '
        Me.pnl_ToolBar.BackColor = System.Drawing.Color.Black
        Me.pnl_ToolBar.Controls.Add(Me.btn_TrendSelection)
        Me.pnl_ToolBar.Controls.Add(Me.btn_LoadFile)
        Me.pnl_ToolBar.Controls.Add(Me.btn_SaveFile)
        Me.pnl_ToolBar.Controls.Add(Me.btn_ClearAllData)
        Me.pnl_ToolBar.Controls.Add(Me.btn_Help)
        Me.pnl_ToolBar.Controls.Add(Me.cbx_TrendSettingsVisible)
        Me.pnl_ToolBar.Controls.Add(Me.btn_ArrangeTrendWindows)
        Me.pnl_ToolBar.Location = New System.Drawing.Point(144, 3)
        Me.pnl_ToolBar.Name = "pnl_ToolBar"
        Me.pnl_ToolBar.Size = New System.Drawing.Size(171, 26)
        Me.pnl_ToolBar.TabIndex = 6
        '
        'btn_TrendSelection
        '
        Me.btn_TrendSelection.BackColor = System.Drawing.Color.White
        Me.btn_TrendSelection.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btn_TrendSelection.ImageIndex = 0
        Me.btn_TrendSelection.ImageList = Me.ToolbarIcons
        Me.btn_TrendSelection.Location = New System.Drawing.Point(2, 2)
        Me.btn_TrendSelection.Name = "btn_TrendSelection"
        Me.btn_TrendSelection.Size = New System.Drawing.Size(24, 23)
        Me.btn_TrendSelection.TabIndex = 0
        '
        'ToolbarIcons
        '
        Me.ToolbarIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.ToolbarIcons.ImageStream = CType(resources.GetObject("ToolbarIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToolbarIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'btn_LoadFile
        '
        Me.btn_LoadFile.BackColor = System.Drawing.Color.White
        Me.btn_LoadFile.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btn_LoadFile.ImageIndex = 5
        Me.btn_LoadFile.ImageList = Me.ToolbarIcons
        Me.btn_LoadFile.Location = New System.Drawing.Point(26, 2)
        Me.btn_LoadFile.Name = "btn_LoadFile"
        Me.btn_LoadFile.Size = New System.Drawing.Size(24, 23)
        Me.btn_LoadFile.TabIndex = 1
        '
        'btn_SaveFile
        '
        Me.btn_SaveFile.BackColor = System.Drawing.Color.White
        Me.btn_SaveFile.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btn_SaveFile.ImageIndex = 1
        Me.btn_SaveFile.ImageList = Me.ToolbarIcons
        Me.btn_SaveFile.Location = New System.Drawing.Point(50, 2)
        Me.btn_SaveFile.Name = "btn_SaveFile"
        Me.btn_SaveFile.Size = New System.Drawing.Size(24, 23)
        Me.btn_SaveFile.TabIndex = 2
        '
        'btn_ClearAllData
        '
        Me.btn_ClearAllData.BackColor = System.Drawing.Color.White
        Me.btn_ClearAllData.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btn_ClearAllData.ImageIndex = 2
        Me.btn_ClearAllData.ImageList = Me.ToolbarIcons
        Me.btn_ClearAllData.Location = New System.Drawing.Point(74, 2)
        Me.btn_ClearAllData.Name = "btn_ClearAllData"
        Me.btn_ClearAllData.Size = New System.Drawing.Size(24, 23)
        Me.btn_ClearAllData.TabIndex = 3
        '
        'btn_Help
        '
        Me.btn_Help.BackColor = System.Drawing.Color.White
        Me.btn_Help.Enabled = False
        Me.btn_Help.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btn_Help.ImageIndex = 4
        Me.btn_Help.ImageList = Me.ToolbarIcons
        Me.btn_Help.Location = New System.Drawing.Point(122, 2)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(24, 23)
        Me.btn_Help.TabIndex = 5
        '
        'cbx_TrendSettingsVisible
        '
        Me.cbx_TrendSettingsVisible.Appearance = System.Windows.Forms.Appearance.Button
        Me.cbx_TrendSettingsVisible.BackColor = System.Drawing.Color.White
        Me.cbx_TrendSettingsVisible.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.cbx_TrendSettingsVisible.ImageIndex = 3
        Me.cbx_TrendSettingsVisible.ImageList = Me.ToolbarIcons
        Me.cbx_TrendSettingsVisible.Location = New System.Drawing.Point(98, 2)
        Me.cbx_TrendSettingsVisible.Name = "cbx_TrendSettingsVisible"
        Me.cbx_TrendSettingsVisible.Size = New System.Drawing.Size(24, 23)
        Me.cbx_TrendSettingsVisible.TabIndex = 7
        '
        'btn_ArrangeTrendWindows
        '
        Me.btn_ArrangeTrendWindows.BackColor = System.Drawing.Color.White
        Me.btn_ArrangeTrendWindows.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btn_ArrangeTrendWindows.ImageIndex = 6
        Me.btn_ArrangeTrendWindows.ImageList = Me.ToolbarIcons
        Me.btn_ArrangeTrendWindows.Location = New System.Drawing.Point(146, 2)
        Me.btn_ArrangeTrendWindows.Name = "btn_ArrangeTrendWindows"
        Me.btn_ArrangeTrendWindows.Size = New System.Drawing.Size(24, 23)
        Me.btn_ArrangeTrendWindows.TabIndex = 7
        Me.btn_ArrangeTrendWindows.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Headline
        '
        Me.lbl_Headline.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Headline.Location = New System.Drawing.Point(8, 5)
        Me.lbl_Headline.Name = "lbl_Headline"
        Me.lbl_Headline.Size = New System.Drawing.Size(128, 23)
        Me.lbl_Headline.TabIndex = 0
        Me.lbl_Headline.Text = "Analysis Values"
        Me.lbl_Headline.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ctm_TrendSelection
        '
        '
        'tim_PlaybackIntervalTimer
        '
        '
        'OpenFileDlg
        '
        Me.OpenFileDlg.Filter = "Record Files (*.dat)|*.dat"
        '
        'SaveFileDlg
        '
        Me.SaveFileDlg.Filter = "Record Files (*.dat)|*.dat"
        '
        'CTrendContainer
        '
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(552, 400)
        Me.Controls.Add(Me.pnl_Main)
        Me.Name = "CTrendContainer"
        Me.Size = New System.Drawing.Size(552, 400)
        Me.pnl_Main.ResumeLayout(False)
        Me.pnl_TrendArea.ResumeLayout(False)
        Me.pnl_SettingsArea.ResumeLayout(False)
        Me.pnl_ControlArea.ResumeLayout(False)
        CType(Me.nud_PlaybackInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_HeadArea.ResumeLayout(False)
        Me.pnl_ToolBar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnl_Main As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents pnl_HeadArea As System.Windows.Forms.Panel
    Friend WithEvents pnl_ControlArea As System.Windows.Forms.Panel
    Friend WithEvents btn_TrendSelection As System.Windows.Forms.Button
    Friend WithEvents ToolbarIcons As System.Windows.Forms.ImageList
    Friend WithEvents ctm_TrendSelection As System.Windows.Forms.ContextMenu
    Friend WithEvents lbl_Headline As System.Windows.Forms.Label
    Friend WithEvents CAuxRecordingPanel1 As PrFunc_ha45d001.CAuxRecordingPanel
    Friend WithEvents pnl_TrendArea As System.Windows.Forms.Panel
    Friend WithEvents pnl_SettingsArea As System.Windows.Forms.Panel
    Friend WithEvents spl_VSplitter As System.Windows.Forms.Splitter
    Friend WithEvents btn_LoadFile As System.Windows.Forms.Button
    Friend WithEvents btn_SaveFile As System.Windows.Forms.Button
    Friend WithEvents btn_ClearAllData As System.Windows.Forms.Button
    Friend WithEvents btn_Help As System.Windows.Forms.Button
    Friend WithEvents pnl_ToolBar As System.Windows.Forms.Panel
    Friend WithEvents cbx_TrendSettingsVisible As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_PbInterval As System.Windows.Forms.Label
    Friend WithEvents nud_PlaybackInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents tim_PlaybackIntervalTimer As System.Windows.Forms.Timer
    Friend WithEvents OpenFileDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents chb_ShowMeasurementPoints As System.Windows.Forms.CheckBox
    Friend WithEvents cbx_TrendMode As System.Windows.Forms.ComboBox
    Friend WithEvents SaveFileDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cbx_SpectrumMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbx_NoOfBlocks As System.Windows.Forms.TextBox
    Friend WithEvents tbx_ActualBlock As System.Windows.Forms.TextBox
    Friend WithEvents lbl_ActualBlock As System.Windows.Forms.Label
    Friend WithEvents lbl_AvailableBlocks As System.Windows.Forms.Label
    Friend WithEvents lbl_TrendSettings As System.Windows.Forms.Label
    Friend WithEvents lbl_XAxisSettings As System.Windows.Forms.Label
    Friend WithEvents lbl_StartCyclicUpdate As System.Windows.Forms.Label
    Friend WithEvents lbl_Spectrum As System.Windows.Forms.Label
    Friend WithEvents btn_ArrangeTrendWindows As System.Windows.Forms.Button
    Friend WithEvents lbl_RecFileName As System.Windows.Forms.Label

End Class
