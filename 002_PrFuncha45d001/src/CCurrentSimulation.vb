' Lets the user choose a current setpoint and holds the device's current output at that value,
' resending it every minute until stopped. The trackbar, the current textbox and the process
' textbox are kept in step by linear mapping, and the chosen value ends up in
' m_DesiredCurrentValue. Start or Stop copies a value into m_CapturedCurrentValue and arms Timer1
' for one second. Each tick writes that value through SetCurrentOutput, and the write's completion
' triggers a read of the output value and device status. After the read, TransactionFinished sets
' the output state and re-enables the buttons, and the flag pairs keep button clicks, ticks and
' transactions from overlapping.
Imports JALDETO.GUI
Imports JALDETO.GUI.Controls
Imports MIDETRA.DTM.PrivateFunctions
Imports PrFunc_ha45d001.Functions

Public Class CCurrentSimulation

#Region "Members"

    ''' <summary>
    ''' Indices into the function argument array passed to the constructor and exposed as
    ''' FunctionArguments.
    ''' </summary>
    Private Const FIXED_VALUE As Integer = 0
    Private Const CURRENT_OUTPUT_RANGE As Integer = 1
    Private Const CURRENT_OUTPUT_FUNCTION As Integer = 2
    Private Const OUTPUT_FUNCTION_TABLE As Integer = 3
    Private Const LEVEL_0_per As Integer = 4
    Private Const LEVEL_100_per As Integer = 5
    Private Const DISTANCE_0_per As Integer = 6
    Private Const DISTANCE_100_per As Integer = 7
    Private Const REFLECTION_0_per As Integer = 8
    Private Const REFLECTION_100_per As Integer = 9
    Private Const CONVERSION_0_per As Integer = 10
    Private Const CONVERSION_100_per As Integer = 11
    Private Const ULLAGE_0_per As Integer = 12
    Private Const ULLAGE_100_per As Integer = 13
    Private Const DISPLAY_FORMAT_LENGTH As Integer = 14
    Private Const DISPLAY_FORMAT_VOLUME As Integer = 15
    Private Const CMD_002_VALUE As Integer = 16
    Private Const DEVICE_STATUS As Integer = 17

    ''' <summary>
    ''' Format used to show the time of the last value change in lbl_TimeStampValue.
    ''' </summary>
    Private Const C_DEFAULT_DATE_FORMAT As String = "HH:mm:ss"

    ''' <summary>
    ''' Current range in mA, either 4..20 or 3.8..20.5 depending on the CURRENT_OUTPUT_RANGE
    ''' argument.
    ''' </summary>
    Private m_C_0_per As Single
    Private m_C_100_per As Single
    ''' <summary>
    ''' Argument indices chosen in the constructor for the process values that map to the two
    ''' current range ends.
    ''' </summary>
    Private m_P_Index_4mA As Integer
    Private m_P_Index_20mA As Integer
    Private m_P_0_per As Single
    Private m_P_100_per As Single
    Private m_ProcessDisplayFormat As String
    Private m_CurrentDisplayFormat As String

    ''' <summary>
    ''' Value most recently chosen in the UI. It is only sent to the device when Start copies it
    ''' into m_CapturedCurrentValue.
    ''' </summary>
    Private m_DesiredCurrentValue As Single
    ''' <summary>
    ''' Value the timer writes to the device. Stop and the auto-stop countdown force it to 0.
    ''' </summary>
    Private m_CapturedCurrentValue As Single
    Private m_CurrentOutputState As E_OUTPUT_STATE
    ''' <summary>
    ''' Set before a write and cleared only after the following status read completes, so the
    ''' buttons stay disabled for the whole write-then-read cycle.
    ''' </summary>
    Private m_CommunicationInProgress As Boolean
    ''' <summary>
    ''' Tells TransactionFinished whether the finished transaction was the write (True) or the
    ''' status read (False).
    ''' </summary>
    Private m_Cmd40_InProgress As Boolean
    Private m_TimeStamp As DateTime
    ''' <summary>
    ''' Starts True so the first successful write records a timestamp. Afterwards it is set only
    ''' when the sent value changes.
    ''' </summary>
    Private m_UpdateTimeStamp As Boolean = True

    ''' <summary>
    ''' Re-entrancy guards: a click is ignored while a tick is running, and a tick is ignored while
    ''' a click handler is running.
    ''' </summary>
    Private m_Button_ClickEvent As Boolean
    Private m_Timer_TickEvent As Boolean
    Private m_StopSimulation As Boolean = False

#End Region

#Region "Constructor/Destructor"

    ''' <summary>
    ''' Chooses which pair of process arguments the current range maps onto, based on the output
    ''' function code. For example, code 2 selects arguments 6 and 7 with the length format, and
    ''' unknown codes fall back to the level pair 4 and 5.
    ''' </summary>
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        InitializeComponent()

        Translator.AddDictionaryFile("PrFunc_ha45d001")
        SetLanguage(a_env.Language)

        m_CurrentDisplayFormat = "%2.3lf"
        Select Case a_args(CURRENT_OUTPUT_FUNCTION).IntValue
            Case 2
                m_P_Index_4mA = DISTANCE_0_per
                m_P_Index_20mA = DISTANCE_100_per
                m_ProcessDisplayFormat = a_args(DISPLAY_FORMAT_LENGTH).Value
            Case 3
                m_P_Index_4mA = CONVERSION_0_per
                m_P_Index_20mA = CONVERSION_100_per
                m_ProcessDisplayFormat = a_args(DISPLAY_FORMAT_VOLUME).Value
            Case 5
                m_P_Index_4mA = REFLECTION_0_per
                m_P_Index_20mA = REFLECTION_100_per
                ' Reflection values use a fixed display format instead of a format argument.
                m_ProcessDisplayFormat = "%3.0lf"
            Case 4
                m_P_Index_4mA = ULLAGE_0_per
                m_P_Index_20mA = ULLAGE_100_per
                m_ProcessDisplayFormat = a_args(DISPLAY_FORMAT_VOLUME).Value
            Case Else
                m_P_Index_4mA = LEVEL_0_per
                m_P_Index_20mA = LEVEL_100_per
                m_ProcessDisplayFormat = a_args(DISPLAY_FORMAT_LENGTH).Value
        End Select
        ' The process range comes from whichever argument pair was selected above. The unit shown
        ' is taken from the 100% argument.
        m_P_0_per = a_args(m_P_Index_4mA).DoubleValue
        m_P_100_per = a_args(m_P_Index_20mA).DoubleValue
        lbl_ProcessRange.Text = CUtils.GetFormattedValue(m_P_0_per.ToString(), m_ProcessDisplayFormat) & " ... " & CUtils.GetFormattedValue(m_P_100_per.ToString(), m_ProcessDisplayFormat) & " " & a_args(m_P_Index_20mA).Unit
        tbxProcessVal.Text = CUtils.GetFormattedValue(m_P_0_per.ToString(), m_ProcessDisplayFormat)
        lbl_ProcessUnit.Text = a_args(m_P_Index_20mA).Unit

        ' Range code 0 gives 4..20 mA, and any other code gives 3.8..20.5 mA.
        If a_args(CURRENT_OUTPUT_RANGE).IntValue = 0 Then
            m_C_0_per = 4.0F
            m_C_100_per = 20.0F
        Else
            m_C_0_per = 3.8F
            m_C_100_per = 20.5F
        End If
        lbl_CurrentRange.Text = m_C_0_per & " ... " & m_C_100_per & " mA"
        tbxCurrentVal.Text = CUtils.GetFormattedValue(m_C_0_per.ToString(), m_CurrentDisplayFormat)
        m_DesiredCurrentValue = m_C_0_per
        m_CurrentOutputState = E_OUTPUT_STATE.INITIAL

        ' Default auto-stop countdown of ten minutes. Only the hour and minute parts are used by
        ' the timer.
        DateTimePicker1.Value = DateTime.Parse("00:10:00")
        btnStop.Enabled = False

        ' Without a communication item the control starts disabled. UpdateData_To enables it later
        ' once an item is attached.
        If a_args(FIXED_VALUE).CommunicationItem = "" Then
            a_env.ShowMessage(Translator.GetEntry("msg_DeviceIsNotConnected"), lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Enabled = False
        End If
    End Sub

    'Required for Designer support - do not modify
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Private Classes"

#End Region

#Region "Properties"

#End Region

#Region "Enums"

    Private Enum E_OUTPUT_STATE
        INITIAL
        FIXED
        UNFIXED
        UNDEFINED
    End Enum

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Asks for confirmation when the output may still be held, that is in the FIXED or UNDEFINED
    ''' state. Returning False keeps the function open.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        If m_CurrentOutputState = E_OUTPUT_STATE.INITIAL Or m_CurrentOutputState = E_OUTPUT_STATE.UNFIXED Then
        Else
            If Me.AppEnvironment.ShowMessage(Translator.GetEntry("SetCurr_OutputStillFixed"), lblHeader.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then
                Return False
            End If
        End If
        Timer1.Enabled = False
        ' Pending transactions are aborted before disposal so no completion handler runs against
        ' disposed controls.
        If ICommunication IsNot Nothing Then ICommunication.abortAllAsync()
        Dispose(True)
        Return (MyBase.Close())
    End Function

    ''' <summary>
    ''' Applies translated captions. Exceptions are swallowed, so a missing dictionary entry or
    ''' argument leaves the captions unchanged.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)

            ' Returns early while the designer controls do not exist yet.
            If IsNothing(lblHeader) Then Exit Sub

            ' The process name is looked up in the value list of argument 3 using the output
            ' function code in argument 2.
            Dim ValueList As String = CExtraction.GetValueList(FunctionArguments(3).Value, Me.AppEnvironment)
            lbl_ProcessName.Text = CExtraction.GetNameTextFromValueList(ValueList, FunctionArguments(2).Value)

            With Translator
                lblHeader.Text = "  " + .GetEntry("SetCurr_Header")
                lbl_Current.Text = .GetEntry("SetCurr_Current")
                lbl_ActualCurrent.Text = .GetEntry("SetCurr_ActualCurrent")
                lbl_TimeStamp.Text = .GetEntry("SetCurr_TimeStamp")
                btnStart.Text = .GetEntry("SetCurr_Start")
                btnStop.Text = .GetEntry("SetCurr_Stop")
                cbx_StopAfter.Text = .GetEntry("SetCurr_StopAfter")
            End With
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' The panel showing the held value and its timestamp is visible only in the FIXED state.
    ''' </summary>
    Private Sub UpdateGUI()
        If m_CurrentOutputState = E_OUTPUT_STATE.FIXED Then
            pnl_CurrentState.Visible = True
        Else
            pnl_CurrentState.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Linear interpolation from the input range onto the output range. For example, in=50 with
    ''' 0..100 mapped to 4..20 gives 4 + 16/100*50 = 12. Returns False when the result is outside
    ''' Out_0..Out_100, which assumes Out_0 &lt;= Out_100. The callers here ignore the result. In_0
    ''' must differ from In_100, or the Single division yields infinity or NaN.
    ''' </summary>
    Private Function GetCorrelatedValue(ByRef a_OutVal As Single, ByVal a_Out_0 As Single, ByVal a_Out_100 As Single, ByVal a_InVal As Single, ByVal a_In_0 As Single, ByVal a_In_100 As Single) As Boolean
        a_OutVal = a_Out_0 + (a_Out_100 - a_Out_0) / (a_In_100 - a_In_0) * (a_InVal - a_In_0)
        If a_OutVal < a_Out_0 Or a_OutVal > a_Out_100 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reads the output value and the status word in one request. Its completion reaches
    ''' TransactionFinished with m_Cmd40_InProgress already False.
    ''' </summary>
    Private Sub ReadCurrentOutput()
        Dim p(1) As IFunctionArgument
        p(0) = Me.FunctionArguments(CMD_002_VALUE)
        p(1) = Me.FunctionArguments(DEVICE_STATUS)
        ReadFromDevice(p)
    End Sub

    ''' <summary>
    ''' Both flags are set before WriteToDevice so the completion handler treats this transaction as
    ''' the write phase.
    ''' </summary>
    Private Sub SetCurrentOutput(ByVal a_Val As Double)
        Me.FunctionArguments(FIXED_VALUE).DoubleValue = a_Val
        m_CommunicationInProgress = True
        m_Cmd40_InProgress = True
        WriteToDevice(Me.FunctionArguments(FIXED_VALUE))
    End Sub

    ''' <summary>
    ''' An interval of 1000 marks the first tick after Start, Stop or the end of the countdown, and
    ''' it does not count down. Only 60-second ticks subtract a minute from the picker.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If m_Button_ClickEvent Then Exit Sub
        m_Timer_TickEvent = True
        Timer1.Enabled = False
        If Timer1.Interval <> 1000 Then
            If cbx_StopAfter.Checked Then
                Dim Span As TimeSpan = New TimeSpan(0, 1, 0)
                With DateTimePicker1
                    ' A picker left at 00:00 becomes 23:59 on the first subtraction, so the
                    ' countdown then runs a full day.
                    .Value = .Value.Subtract(Span)
                    ' When the countdown reaches zero, this same tick falls through to the stop
                    ' branch below and writes 0 without re-arming the timer.
                    If .Value.Hour = 0 And .Value.Minute = 0 Then
                        m_StopSimulation = True
                        Timer1.Interval = 1000
                    End If
                End With
            End If
        End If
        ' While a transaction is still running, the timer is re-armed with its current interval to
        ' retry, and nothing is sent.
        If m_CommunicationInProgress = False Then
            If m_StopSimulation = False Then
                Timer1.Interval = 60000
                Timer1.Enabled = True
            Else
                m_CapturedCurrentValue = 0.0
            End If
            ' The timestamp is refreshed only when the value sent differs from the last one
            ' written. Periodic resends of the same value keep the original time.
            If Me.FunctionArguments(FIXED_VALUE).DoubleValue <> m_CapturedCurrentValue Then
                m_UpdateTimeStamp = True
            End If
            SetCurrentOutput(m_CapturedCurrentValue)
        Else
            Timer1.Enabled = True
        End If
        m_Timer_TickEvent = False
    End Sub

    ''' <summary>
    ''' Captures the chosen setpoint and schedules an immediate send. Both buttons stay disabled
    ''' until TransactionFinished re-enables them after the status read.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        If m_Timer_TickEvent Then Exit Sub
        m_Button_ClickEvent = True
        Timer1.Enabled = False
        btnStart.Enabled = False
        btnStop.Enabled = False
        m_CapturedCurrentValue = m_DesiredCurrentValue
        Timer1.Interval = 1000
        m_StopSimulation = False
        Timer1.Enabled = True
        m_Button_ClickEvent = False
    End Sub

    ''' <summary>
    ''' Sends 0 once. m_StopSimulation keeps the tick from re-arming the periodic resend.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        If m_Timer_TickEvent Then Exit Sub
        m_Button_ClickEvent = True
        Timer1.Enabled = False
        btnStart.Enabled = False
        btnStop.Enabled = False
        m_CapturedCurrentValue = 0.0F
        Timer1.Interval = 1000
        m_StopSimulation = True
        Timer1.Enabled = True
        m_Button_ClickEvent = False
    End Sub

    ''' <summary>
    ''' The picker is locked while auto-stop is active, so the countdown cannot be edited mid-run.
    ''' Checking the box with 00:00 selected shows a notice.
    ''' </summary>
    Private Sub AutoStop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_StopAfter.CheckedChanged
        With DateTimePicker1
            .Enabled = Not cbx_StopAfter.Checked
            If (Not .Enabled AndAlso .Value.Hour = 0 AndAlso .Value.Minute = 0) Then
                Me.AppEnvironment.ShowMessage(Translator.GetEntry("SetCurr_YouSelect24"), lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Maps the trackbar position onto both the current range and the process range. The
    ''' programmatic Text changes do not cascade, because TextChanged ignores unfocused boxes.
    ''' </summary>
    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        Dim NewVal As Single
        With TrackBar1
            GetCorrelatedValue(NewVal, m_C_0_per, m_C_100_per, .Value, .Minimum, .Maximum)
            tbxCurrentVal.Text = CUtils.GetFormattedValue(NewVal.ToString(), m_CurrentDisplayFormat)
            m_DesiredCurrentValue = NewVal

            GetCorrelatedValue(NewVal, m_P_0_per, m_P_100_per, .Value, .Minimum, .Maximum)
            tbxProcessVal.Text = CUtils.GetFormattedValue(NewVal.ToString(), m_ProcessDisplayFormat)
            tbxProcessVal.ForeColor = Color.Black
        End With
    End Sub

    ''' <summary>
    ''' Both '.' and ',' are accepted as the decimal separator by mapping them to the culture's
    ''' separator.
    ''' </summary>
    Private Sub TextBox_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxProcessVal.LostFocus, tbxCurrentVal.LostFocus
        Dim DecSep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        With DirectCast(sender, TextBox)
            Dim NewVal As Single
            Dim NewValStr As String
            ' The current box is always reset to the last accepted setpoint, which discards an
            ' out-of-range red entry.
            If .Name = tbxCurrentVal.Name Then
                ' User left focus of the current value.
                .Text = CUtils.GetFormattedValue(m_DesiredCurrentValue.ToString(), m_CurrentDisplayFormat)
                .ForeColor = Color.Black
            Else
                ' User left focus of the process value.
                NewValStr = .Text.Replace(".", DecSep)
                NewValStr = NewValStr.Replace(",", DecSep)
                ' Invalid text is replaced by the process value that corresponds to the current
                ' setpoint.
                If IsNumeric(NewValStr) = False Then
                    ' User typed in non numerical value.
                    GetCorrelatedValue(NewVal, m_P_0_per, m_P_100_per, m_DesiredCurrentValue, m_C_0_per, m_C_100_per)
                    .Text = CUtils.GetFormattedValue(NewVal.ToString(), m_ProcessDisplayFormat)
                    .ForeColor = Color.Black
                Else
                    .Text = CUtils.GetFormattedValue(NewValStr, m_ProcessDisplayFormat)
                    ' Parses the formatted text, so the display format must produce something
                    ' Single.Parse accepts. Out-of-range values keep the blue color set by
                    ' TextChanged.
                    NewVal = Single.Parse(.Text)
                    If NewVal >= m_P_0_per And NewVal <= m_P_100_per Then
                        .ForeColor = Color.Black
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Validates each keystroke and propagates a valid entry to the other box and the trackbar.
    ''' </summary>
    Private Sub TextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxProcessVal.TextChanged, tbxCurrentVal.TextChanged
        Dim DecSep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim InColor As Boolean = True
        Dim InputVal As Single
        Dim NewVal As Single
        Dim NewValStr As String

        ' Only handle this trigger, if the triggering event came from the user.
        If DirectCast(sender, TextBox).Focused = False Then Exit Sub

        With DirectCast(sender, TextBox)
            NewValStr = .Text.Replace(".", DecSep)
            NewValStr = NewValStr.Replace(",", DecSep)

            ' Check if the user typed in anything else but numbers.
            If IsNumeric(NewValStr) = False And NewValStr <> "" Then
                ' User typed in non numerical value. Undo the last keypress.
                If .CanUndo Then

                    ' After Undo, the cursor is placed one position left of where it was, clamped
                    ' at 0.
                    Dim CurPos As Integer = .SelectionStart - 1
                    If (CurPos < 0) Then
                        CurPos = 0
                    End If

                    .Undo()
                    .SelectionStart = CurPos
                End If
                Exit Sub
            Else
                ' Clearing the undo buffer on valid text makes the next Undo revert only the
                ' single invalid keypress.
                .ClearUndo()
            End If

            ' If the textbox is empty, we leave the function here.
            If NewValStr = "" Then Exit Sub

            ' IsNumeric has already accepted the text with the culture separator, so this parse
            ' uses the same culture.
            InputVal = Single.Parse(NewValStr)

            ' Check the input value ranges.
            If .Name = tbxCurrentVal.Name Then
                ' User changed the newest current setpoint value.
                If InputVal >= m_C_0_per And InputVal <= m_C_100_per Then
                    ' The input range is ok. Check the corresponding process value range.
                    GetCorrelatedValue(NewVal, m_P_0_per, m_P_100_per, InputVal, m_C_0_per, m_C_100_per)
                    tbxProcessVal.Text = CUtils.GetFormattedValue(NewVal.ToString(), m_ProcessDisplayFormat)
                    GetCorrelatedValue(NewVal, TrackBar1.Minimum, TrackBar1.Maximum, InputVal, m_C_0_per, m_C_100_per)
                    ' The Single is converted implicitly to the trackbar's integer Value, so it is
                    ' rounded.
                    TrackBar1.Value = NewVal
                    m_DesiredCurrentValue = InputVal
                Else
                    ' The input range is wrong. This textbox gets marked red.
                    InColor = False
                End If
                If InColor = True Then
                    .ForeColor = Color.Black
                Else
                    .ForeColor = Color.Red
                End If
            Else
                ' User changed the newest process value.
                If InputVal < m_P_0_per Then
                    InputVal = m_P_0_per
                    InColor = False
                ElseIf InputVal > m_P_100_per Then
                    InputVal = m_P_100_per
                    InColor = False
                End If
                GetCorrelatedValue(NewVal, m_C_0_per, m_C_100_per, InputVal, m_P_0_per, m_P_100_per)
                tbxCurrentVal.Text = CUtils.GetFormattedValue(NewVal.ToString(), m_CurrentDisplayFormat)
                m_DesiredCurrentValue = NewVal
                GetCorrelatedValue(NewVal, TrackBar1.Minimum, TrackBar1.Maximum, InputVal, m_P_0_per, m_P_100_per)
                TrackBar1.Value = NewVal
                If InColor = True Then
                    .ForeColor = Color.Black
                Else
                    .ForeColor = Color.Blue
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs twice per send. After the write it records the timestamp and starts the status read.
    ''' After the read it decodes the status word and ends the communication cycle.
    ''' </summary>
    Private Sub TransactionFinished() Handles MyBase.CommTransactionsFinished
        If m_Cmd40_InProgress Then
            m_Cmd40_InProgress = False
            If m_UpdateTimeStamp Then
                m_TimeStamp = DateTime.Now
                m_UpdateTimeStamp = False
            End If
            ReadCurrentOutput()
        Else
            ' When the status bit with mask 8 is set, the state is FIXED and the read value and
            ' timestamp are displayed. Otherwise the state is UNFIXED.
            If (Me.FunctionArguments(DEVICE_STATUS).IntValue And 8) <> 0 Then
                m_CurrentOutputState = E_OUTPUT_STATE.FIXED
                lbl_FixedValue.Text = CUtils.GetFormattedValue(FunctionArguments(CMD_002_VALUE).Value, m_CurrentDisplayFormat) & "  mA"
                lbl_TimeStampValue.Text = m_TimeStamp.ToString(C_DEFAULT_DATE_FORMAT, System.Globalization.CultureInfo.CurrentCulture)
            Else
                m_CurrentOutputState = E_OUTPUT_STATE.UNFIXED
            End If
            If (Me.FunctionArguments(DEVICE_STATUS).IntValue And 4) <> 0 Then
                ' Device is in simulaiton mode.
            End If
            m_CommunicationInProgress = False
        End If
        ' After the write phase m_CommunicationInProgress is still True, so the buttons are
        ' re-enabled only after the read. Stop is offered only in the FIXED state.
        If m_CommunicationInProgress = False Then
            btnStart.Enabled = True
            If m_CurrentOutputState = E_OUTPUT_STATE.FIXED Then btnStop.Enabled = True
        End If
        UpdateGUI()
    End Sub

    ''' <summary>
    ''' Any communication error ends the periodic resend and sets the state to UNDEFINED. Close then
    ''' asks for confirmation, and both buttons are enabled so the user can retry.
    ''' </summary>
    Private Sub TransactionFinishedWithError(ByVal a_args As ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        m_StopSimulation = True
        Timer1.Enabled = False
        ICommunication.abortAllAsync()
        Me.AppEnvironment.ShowMessage(Translator.GetEntry("SetCurr_CommunicationError") & ControlChars.NewLine & a_args.ResponseCodeText, lblHeader.Text, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        m_CurrentOutputState = E_OUTPUT_STATE.UNDEFINED
        m_CommunicationInProgress = False
        btnStart.Enabled = True
        btnStop.Enabled = True
        UpdateGUI()
    End Sub

    Private Sub UpdateData_To() Handles MyBase.UpdateDataToExternalControlFinished
        'enable control if a communication item is attached
        Me.Enabled = Me.FunctionArguments(FIXED_VALUE).CommunicationItem <> ""
    End Sub

#End Region

End Class
