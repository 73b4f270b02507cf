Partial Class CCurrentSimulation
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents tbxCurrentVal As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents lbl_CurrentRange As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnStop As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents btnStart As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Current As System.Windows.Forms.Label
    Friend WithEvents lbl_HourMin As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lbl_TrackBar_Min As System.Windows.Forms.Label
    Friend WithEvents lbl_TrackBar_Max As System.Windows.Forms.Label
    Friend WithEvents pnl_CurrentState As System.Windows.Forms.Panel
    Friend WithEvents lbl_CurrentSaturated As System.Windows.Forms.Label
    Friend WithEvents lbl_TimeStampValue As System.Windows.Forms.Label
    Friend WithEvents lbl_TimeStamp As System.Windows.Forms.Label
    Friend WithEvents lbl_FixedValue As System.Windows.Forms.Label
    Friend WithEvents lbl_ActualCurrent As System.Windows.Forms.Label
    Friend WithEvents cbx_StopAfter As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_ProcessName As System.Windows.Forms.Label
    Friend WithEvents tbxProcessVal As System.Windows.Forms.TextBox
    Friend WithEvents lbl_ProcessUnit As System.Windows.Forms.Label
    Friend WithEvents lbl_ProcessRange As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblHeader = New System.Windows.Forms.Label
        Me.tbxProcessVal = New System.Windows.Forms.TextBox
        Me.tbxCurrentVal = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TrackBar1 = New System.Windows.Forms.TrackBar
        Me.lbl_TrackBar_Min = New System.Windows.Forms.Label
        Me.lbl_TrackBar_Max = New System.Windows.Forms.Label
        Me.lbl_ProcessRange = New System.Windows.Forms.Label
        Me.lbl_CurrentRange = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lbl_HourMin = New System.Windows.Forms.Label
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker
        Me.cbx_StopAfter = New System.Windows.Forms.CheckBox
        Me.btnStop = New JALDETO.GUI.Controls.CJaldetoButton
        Me.btnStart = New JALDETO.GUI.Controls.CJaldetoButton
        Me.lbl_ProcessUnit = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lbl_ProcessName = New System.Windows.Forms.Label
        Me.lbl_Current = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnl_CurrentState = New System.Windows.Forms.Panel
        Me.lbl_TimeStampValue = New System.Windows.Forms.Label
        Me.lbl_FixedValue = New System.Windows.Forms.Label
        Me.lbl_CurrentSaturated = New System.Windows.Forms.Label
        Me.lbl_TimeStamp = New System.Windows.Forms.Label
        Me.lbl_ActualCurrent = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.pnl_CurrentState.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblHeader
        '
        Me.lblHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.lblHeader.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(576, 32)
        Me.lblHeader.TabIndex = 29
        Me.lblHeader.Text = "Current  Simulation"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbxProcessVal
        '
        Me.tbxProcessVal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxProcessVal.Location = New System.Drawing.Point(205, 55)
        Me.tbxProcessVal.Name = "tbxProcessVal"
        Me.tbxProcessVal.Size = New System.Drawing.Size(80, 21)
        Me.tbxProcessVal.TabIndex = 33
        Me.tbxProcessVal.Text = "2.000"
        '
        'tbxCurrentVal
        '
        Me.tbxCurrentVal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxCurrentVal.Location = New System.Drawing.Point(205, 136)
        Me.tbxCurrentVal.Name = "tbxCurrentVal"
        Me.tbxCurrentVal.Size = New System.Drawing.Size(80, 21)
        Me.tbxCurrentVal.TabIndex = 36
        Me.tbxCurrentVal.Text = "2.000"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.TrackBar1)
        Me.Panel1.Controls.Add(Me.lbl_TrackBar_Min)
        Me.Panel1.Controls.Add(Me.lbl_TrackBar_Max)
        Me.Panel1.Location = New System.Drawing.Point(389, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(56, 240)
        Me.Panel1.TabIndex = 44
        '
        'TrackBar1
        '
        Me.TrackBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TrackBar1.Location = New System.Drawing.Point(0, 22)
        Me.TrackBar1.Maximum = 1000
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.TrackBar1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TrackBar1.Size = New System.Drawing.Size(42, 194)
        Me.TrackBar1.TabIndex = 32
        Me.TrackBar1.TickFrequency = 50
        Me.TrackBar1.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'lbl_TrackBar_Min
        '
        Me.lbl_TrackBar_Min.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_TrackBar_Min.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_TrackBar_Min.Location = New System.Drawing.Point(0, 222)
        Me.lbl_TrackBar_Min.Name = "lbl_TrackBar_Min"
        Me.lbl_TrackBar_Min.Size = New System.Drawing.Size(56, 16)
        Me.lbl_TrackBar_Min.TabIndex = 1
        Me.lbl_TrackBar_Min.Text = "Min"
        '
        'lbl_TrackBar_Max
        '
        Me.lbl_TrackBar_Max.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_TrackBar_Max.Location = New System.Drawing.Point(0, -2)
        Me.lbl_TrackBar_Max.Name = "lbl_TrackBar_Max"
        Me.lbl_TrackBar_Max.Size = New System.Drawing.Size(56, 16)
        Me.lbl_TrackBar_Max.TabIndex = 0
        Me.lbl_TrackBar_Max.Text = "Max"
        Me.lbl_TrackBar_Max.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_ProcessRange
        '
        Me.lbl_ProcessRange.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ProcessRange.Location = New System.Drawing.Point(24, 85)
        Me.lbl_ProcessRange.Name = "lbl_ProcessRange"
        Me.lbl_ProcessRange.Size = New System.Drawing.Size(160, 20)
        Me.lbl_ProcessRange.TabIndex = 46
        Me.lbl_ProcessRange.Text = "3000..5600 m"
        Me.lbl_ProcessRange.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_CurrentRange
        '
        Me.lbl_CurrentRange.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_CurrentRange.Location = New System.Drawing.Point(24, 161)
        Me.lbl_CurrentRange.Name = "lbl_CurrentRange"
        Me.lbl_CurrentRange.Size = New System.Drawing.Size(176, 20)
        Me.lbl_CurrentRange.TabIndex = 47
        Me.lbl_CurrentRange.Text = "3.6 .. 22.0 mA"
        Me.lbl_CurrentRange.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.Panel2.Controls.Add(Me.lbl_HourMin)
        Me.Panel2.Controls.Add(Me.DateTimePicker1)
        Me.Panel2.Controls.Add(Me.cbx_StopAfter)
        Me.Panel2.Controls.Add(Me.btnStop)
        Me.Panel2.Controls.Add(Me.btnStart)
        Me.Panel2.Location = New System.Drawing.Point(0, 288)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(576, 72)
        Me.Panel2.TabIndex = 51
        '
        'lbl_HourMin
        '
        Me.lbl_HourMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_HourMin.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.lbl_HourMin.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_HourMin.Location = New System.Drawing.Point(281, 28)
        Me.lbl_HourMin.Name = "lbl_HourMin"
        Me.lbl_HourMin.Size = New System.Drawing.Size(48, 21)
        Me.lbl_HourMin.TabIndex = 48
        Me.lbl_HourMin.Text = "hh:mm"
        Me.lbl_HourMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DateTimePicker1.CalendarFont = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateTimePicker1.CustomFormat = "HH:mm"
        Me.DateTimePicker1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker1.Location = New System.Drawing.Point(212, 28)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DateTimePicker1.ShowUpDown = True
        Me.DateTimePicker1.Size = New System.Drawing.Size(60, 21)
        Me.DateTimePicker1.TabIndex = 47
        '
        'cbx_StopAfter
        '
        Me.cbx_StopAfter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbx_StopAfter.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.cbx_StopAfter.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbx_StopAfter.Location = New System.Drawing.Point(21, 28)
        Me.cbx_StopAfter.Name = "cbx_StopAfter"
        Me.cbx_StopAfter.Size = New System.Drawing.Size(168, 16)
        Me.cbx_StopAfter.TabIndex = 46
        Me.cbx_StopAfter.Text = "Stop simulation after"
        '
        'btnStop
        '
        Me.btnStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStop.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnStop.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStop.Location = New System.Drawing.Point(360, 43)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.ParentBackColorWhite = False
        Me.btnStop.Size = New System.Drawing.Size(152, 21)
        Me.btnStop.StyleGuide = JALDETO.GUI.eStyleGuide.CancelButtonStyle
        Me.btnStop.TabIndex = 45
        Me.btnStop.Text = "Stop Simulation"
        Me.btnStop.TranslatorKey = Nothing
        '
        'btnStart
        '
        Me.btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnStart.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStart.Location = New System.Drawing.Point(360, 11)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.ParentBackColorWhite = False
        Me.btnStart.Size = New System.Drawing.Size(152, 21)
        Me.btnStart.StyleGuide = JALDETO.GUI.eStyleGuide.CancelButtonStyle
        Me.btnStart.TabIndex = 44
        Me.btnStart.Text = "Set Current"
        Me.btnStart.TranslatorKey = Nothing
        '
        'lbl_ProcessUnit
        '
        Me.lbl_ProcessUnit.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ProcessUnit.Location = New System.Drawing.Point(288, 55)
        Me.lbl_ProcessUnit.Name = "lbl_ProcessUnit"
        Me.lbl_ProcessUnit.Size = New System.Drawing.Size(64, 20)
        Me.lbl_ProcessUnit.TabIndex = 52
        Me.lbl_ProcessUnit.Text = "inch"
        Me.lbl_ProcessUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(288, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 20)
        Me.Label1.TabIndex = 53
        Me.Label1.Text = "mA"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_ProcessName
        '
        Me.lbl_ProcessName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ProcessName.Location = New System.Drawing.Point(24, 56)
        Me.lbl_ProcessName.Name = "lbl_ProcessName"
        Me.lbl_ProcessName.Size = New System.Drawing.Size(176, 20)
        Me.lbl_ProcessName.TabIndex = 54
        Me.lbl_ProcessName.Text = "Distance"
        Me.lbl_ProcessName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Current
        '
        Me.lbl_Current.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Current.Location = New System.Drawing.Point(24, 137)
        Me.lbl_Current.Name = "lbl_Current"
        Me.lbl_Current.Size = New System.Drawing.Size(176, 20)
        Me.lbl_Current.TabIndex = 55
        Me.lbl_Current.Text = "Current"
        Me.lbl_Current.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnl_CurrentState
        '
        Me.pnl_CurrentState.Controls.Add(Me.lbl_TimeStampValue)
        Me.pnl_CurrentState.Controls.Add(Me.lbl_FixedValue)
        Me.pnl_CurrentState.Controls.Add(Me.lbl_CurrentSaturated)
        Me.pnl_CurrentState.Controls.Add(Me.lbl_TimeStamp)
        Me.pnl_CurrentState.Controls.Add(Me.lbl_ActualCurrent)
        Me.pnl_CurrentState.Location = New System.Drawing.Point(16, 189)
        Me.pnl_CurrentState.Name = "pnl_CurrentState"
        Me.pnl_CurrentState.Size = New System.Drawing.Size(368, 96)
        Me.pnl_CurrentState.TabIndex = 57
        Me.pnl_CurrentState.Visible = False
        '
        'lbl_TimeStampValue
        '
        Me.lbl_TimeStampValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_TimeStampValue.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_TimeStampValue.Location = New System.Drawing.Point(221, 60)
        Me.lbl_TimeStampValue.Name = "lbl_TimeStampValue"
        Me.lbl_TimeStampValue.Size = New System.Drawing.Size(88, 21)
        Me.lbl_TimeStampValue.TabIndex = 60
        Me.lbl_TimeStampValue.Text = "22:37"
        Me.lbl_TimeStampValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_FixedValue
        '
        Me.lbl_FixedValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_FixedValue.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_FixedValue.Location = New System.Drawing.Point(222, 25)
        Me.lbl_FixedValue.Name = "lbl_FixedValue"
        Me.lbl_FixedValue.Size = New System.Drawing.Size(88, 21)
        Me.lbl_FixedValue.TabIndex = 58
        Me.lbl_FixedValue.Text = " 17.322 mA"
        Me.lbl_FixedValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_CurrentSaturated
        '
        Me.lbl_CurrentSaturated.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_CurrentSaturated.Location = New System.Drawing.Point(222, 8)
        Me.lbl_CurrentSaturated.Name = "lbl_CurrentSaturated"
        Me.lbl_CurrentSaturated.Size = New System.Drawing.Size(136, 14)
        Me.lbl_CurrentSaturated.TabIndex = 61
        Me.lbl_CurrentSaturated.Text = "Saturated"
        Me.lbl_CurrentSaturated.Visible = False
        '
        'lbl_TimeStamp
        '
        Me.lbl_TimeStamp.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_TimeStamp.Location = New System.Drawing.Point(5, 60)
        Me.lbl_TimeStamp.Name = "lbl_TimeStamp"
        Me.lbl_TimeStamp.Size = New System.Drawing.Size(208, 21)
        Me.lbl_TimeStamp.TabIndex = 59
        Me.lbl_TimeStamp.Text = "Time Stamp"
        '
        'lbl_ActualCurrent
        '
        Me.lbl_ActualCurrent.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ActualCurrent.Location = New System.Drawing.Point(6, 25)
        Me.lbl_ActualCurrent.Name = "lbl_ActualCurrent"
        Me.lbl_ActualCurrent.Size = New System.Drawing.Size(208, 21)
        Me.lbl_ActualCurrent.TabIndex = 57
        Me.lbl_ActualCurrent.Text = "Current Output is fixed at: "
        '
        'CCurrentSimulation
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.pnl_CurrentState)
        Me.Controls.Add(Me.lbl_Current)
        Me.Controls.Add(Me.lbl_ProcessName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbl_ProcessUnit)
        Me.Controls.Add(Me.lbl_CurrentRange)
        Me.Controls.Add(Me.lbl_ProcessRange)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.tbxCurrentVal)
        Me.Controls.Add(Me.tbxProcessVal)
        Me.Controls.Add(Me.lblHeader)
        Me.Name = "CCurrentSimulation"
        Me.Size = New System.Drawing.Size(576, 360)
        Me.Panel1.ResumeLayout(False)
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.pnl_CurrentState.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
