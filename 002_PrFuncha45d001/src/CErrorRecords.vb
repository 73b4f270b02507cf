' Reads a device's error protocol, decodes it into event rows and lets the user clear stored
' errors. A raw protocol string is parsed by CreateProtocolData into a T_ErrorProtocol, turned
' into T_EventData rows by T_EventInfo.Init, and written to FG by UpdateTable. That string is
' either the one saved in the function arguments, shown at startup, or one freshly read through
' HBT_1. Rows keep translation keys rather than text, so SetLanguage can redraw them in another
' language. SetButtonsState gates the controls on whether a communication item exists and whether
' a transfer or delete is running.
Imports JALDETO.GUI

Friend Class CErrorRecords
    Inherits CJaldetoAuxPrivateGUIComm

    ''' <summary>
    ''' One displayable event. Type, Name and State hold translation keys that are only resolved to
    ''' text in UpdateTable. The two UndefinedCode fields carry the raw number when a key falls back
    ''' to txt_ER_CodeNotDefined.
    ''' </summary>
    Private Structure T_EventData
        Public TimeGroup As Integer
        Public Index As Integer
        Public Type As String
        Public Name As String
        Public State As String
        Public TimeMark As String
        Public PC_Time As String
        Public Temperature As String
        Public TypeUndefinedCode As String
        Public NameUndefinedCode As String
        ''' <summary>
        ''' It is assumed that so called tank timer is 21 milliseconds
        ''' </summary>
        ''' <remarks></remarks>
        Friend Sub Init(ByVal a_time As DateTime, ByVal a_pe As T_ProtocolEntry, _
                        ByVal a_idx As Integer, ByVal a_GroupIdx As Integer)
            TimeGroup = a_GroupIdx
            Index = a_idx
            SetEventTexts(a_pe.EventCode)
            ' Converts timer ticks to milliseconds. For example, an EventTime of 200000 becomes
            ' 4,200,000 ms, which GetTimeMark renders as "0/01:10:00".
            Dim t_interval As Long = a_pe.EventTime * 21
            ' Only group 0 shares a timer with PowerOnTime, so only its events get an absolute PC
            ' time. PowerOnTime plus the interval gives that time.
            If TimeGroup = 0 Then
                PC_Time = a_time.AddMilliseconds(t_interval).ToString(C_DEFAULT_DATE_FORMAT)
            Else   'all errors in TimeGroup > 0 appeared at the same time
                PC_Time = ""
            End If
            TimeMark = GetTimeMark(t_interval)
            ' Divides by 100, so a raw value of 2350 is shown as 23.5 °C. The decimal separator
            ' comes from the current culture.
            Temperature = CStr(a_pe.Temperature / 100.0F) & " °C"
        End Sub


        ''' <summary>
        ''' Formats as days/HH:mm:ss. Hours, minutes and seconds are padded to two digits, but days
        ''' are not, so 90,061,000 ms gives "1/01:01:01".
        ''' </summary>
        Private Function GetTimeMark(ByVal a_interval As Long) As String
            Dim ts1 = TimeSpan.FromMilliseconds(a_interval)

            Dim h_str = ts1.Hours.ToString()
            Dim m_str = ts1.Minutes.ToString()
            Dim s_str = ts1.Seconds.ToString()

            If h_str.Length < 2 Then h_str = "0" & h_str
            If m_str.Length < 2 Then m_str = "0" & m_str
            If s_str.Length < 2 Then s_str = "0" & s_str

            Return ts1.Days.ToString() & "/" & h_str & ":" & m_str & ":" & s_str
        End Function


        Private Sub SetEventTexts(ByVal a_code As Integer)

            'BD_3949  #11. Clarification of translation of Texts
            Dim t_time_type As Integer = 0
            Dim t_time_name As Integer = 0
            Dim t_time_state As Boolean = False

            ' The low 4 bits select the event within its group. Bits 4 to 14 select the group, and
            ' bit 15 is the on/off state. For example, &H8023 decodes to group 2, event 3, state
            ' ON.
            t_time_name = a_code And &HF
            t_time_type = (a_code And &H7FF0) >> 4
            t_time_state = (a_code And &H8000) <> 0


            Dim t_code_type As String
            Dim t_code_name As String

            Select Case t_time_type
                Case 0
                    t_code_type = "txt_ER_Group_0_Name"
                    Select Case t_time_name
                        Case 0
                            t_code_name = "txt_ER_NVRamErr"
                        Case Else
                            t_code_name = "txt_ER_CodeNotDefined"
                    End Select
                Case 1
                    t_code_type = "txt_ER_Group_1_Name"
                    Select Case t_time_name
                        Case 0
                            t_code_name = "txt_ER_NoSignal"
                        Case 1
                            t_code_name = "txt_ER_NoMeasuring"
                        Case 2
                            t_code_name = "txt_ER_MicrowaveErr"
                        Case 3
                            t_code_name = "txt_ER_VoltageLow"
                        Case Else
                            t_code_name = "txt_ER_CodeNotDefined"
                    End Select
                Case 2
                    t_code_type = "txt_ER_Group_2_Name"
                    Select Case t_time_name
                        Case 5
                            t_code_name = "txt_ER_ESInvalid"
                        Case 10
                            t_code_name = "txt_ER_ScanErr"
                        Case 13
                            t_code_name = "txt_ER_TempHigh"
                        Case Else
                            t_code_name = "txt_ER_CodeNotDefined"
                    End Select
                Case 3
                    t_code_type = "txt_ER_Group_3_Name"
                    Select Case t_time_name
                        Case 0
                            t_code_name = "txt_ER_MeasDetected"
                        Case 1
                            t_code_name = "txt_ER_TankBottomDetected"
                        Case 2
                            t_code_name = "txt_ER_CurrTestMode"
                        Case 3
                            t_code_name = "txt_ER_MeasFrozen"
                        Case 6
                            t_code_name = "txt_ER_OverfillDetected"
                        Case 10
                            t_code_name = "txt_ER_ESRecording"
                        Case Else
                            t_code_name = "txt_ER_CodeNotDefined"
                    End Select
                Case 4
                    t_code_type = "txt_ER_Group_4_Name"
                    Select Case t_time_name
                        Case 2
                            t_code_name = "txt_ER_SweepLow"
                        Case 12
                            t_code_name = "txt_ER_MicrowaveScanErr"
                        Case 14
                            t_code_name = "txt_ER_Err"
                        Case 15
                            t_code_name = "txt_ER_Ready"
                        Case Else
                            t_code_name = "txt_ER_CodeNotDefined"
                    End Select
                Case Else
                    t_code_type = "txt_ER_CodeNotDefined"
                    t_code_name = "txt_ER_CodeNotDefined"
            End Select

            If t_time_state = True Then
                State = "txt_ON"
            Else
                State = "txt_OFF"
            End If

            Type = t_code_type
            Name = t_code_name

            TypeUndefinedCode = ""
            If t_code_type = "txt_ER_CodeNotDefined" Then TypeUndefinedCode = " - " & t_time_type.ToString()

            NameUndefinedCode = ""
            If t_code_name = "txt_ER_CodeNotDefined" Then NameUndefinedCode = " - " & t_time_name.ToString()
        End Sub
    End Structure


    ''' <summary>
    ''' Converts a whole protocol into event rows. Each entry's TimeGroup counts how many times the
    ''' event timer ran backwards between it and the newest entry.
    ''' </summary>
    Private Structure T_EventInfo
        Public PowerOnTime As DateTime
        Public RevisionCode As Integer
        Public EventData() As T_EventData
        Friend Sub Init(ByVal a_ep As T_ErrorProtocol, _
                        ByVal a_time As DateTime)
            Dim groupIndex As Integer = 0

            ' With no entries, EventData and PowerOnTime keep whatever they held before.
            If a_ep.Entries Is Nothing Then Exit Sub

            ' Steps back from the read timestamp by the global timer, in the same 21 ms ticks. A
            ' GloTimer of 1000 read at 12:00:21 gives a PowerOnTime of 12:00:00.
            PowerOnTime = a_time.AddMilliseconds(-a_ep.GloTimer * 21)

            Dim I As Int32
            Dim V As Int32 = a_ep.Entries.Length - 1
            ReDim EventData(V)
            ' The last entry is the reference and always gets group 0.
            EventData(V).Init(PowerOnTime, a_ep.Entries(V), V, groupIndex)
            For I = V - 1 To 0 Step -1
                ' When an entry's time is larger than that of the entry after it, the timer
                ' restarted in between. Everything from that point toward index 0 moves to a
                ' higher group. For EventTimes 50, 80, 10, 30 the groups become 1, 1, 0, 0.
                If a_ep.Entries(I).EventTime > a_ep.Entries(I + 1).EventTime Then
                    groupIndex += 1
                End If

                EventData(I).Init(PowerOnTime, a_ep.Entries(I), I, groupIndex)
            Next
        End Sub
    End Structure


    Public Structure T_ProtocolEntry
        Public EventTime As Long
        Public EventCode As Integer
        Public Temperature As Integer
    End Structure

    Public Structure T_ErrorProtocol
        Public Size As Integer
        Public GloTimer As Long
        Public RevisionCode As Integer
        Public Entries() As T_ProtocolEntry
    End Structure


    ''' <summary>
    ''' Indices into the function argument array passed to the constructor. C_PORT_131_OFFSET is
    ''' only passed through to ReadPort131.
    ''' </summary>
    Private Const C_PORT_131_OFFSET As Integer = 11
    Private Const C_DeleteErrorSelector As Integer = 15
    Private Const C_ActualAccesslevel As Integer = 16
    Private Const C_LastProtocol As Integer = 17
    Private Const C_LastTimeStamp As Integer = 18
    Private Const C_MaxTelDataLength As Integer = 19
    Private Const C_DEFAULT_DATE_FORMAT As String = "MM/dd/yyyy HH:mm:ss"

    ''' <summary>
    ''' m_EventsInfo keeps the last decoded protocol so that SetLanguage can redraw it. m_TimeStamp
    ''' records when the current read started.
    ''' </summary>
    Private m_RC As New CRawConv()
    Private m_EventsInfo As T_EventInfo
    Private m_TimeStamp As DateTime
    Private m_TelDataLen As Byte


    Public Sub New(ByVal a_args As MIDETRA.DTM.PrivateFunctions.IFunctionArgument(), ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")
        Me.SetLanguage(a_env.Language)

        ' cbMaxNumber must have a selection before SetLanguage rebuilds its items, because that
        ' method saves and restores SelectedIndex.
        cbxSelector.SelectedIndex = 0
        cbMaxNumber.SelectedIndex = 0  '0 - default         

        ' Byte.Parse throws if the configured length is outside 0 to 255.
        m_TelDataLen = Byte.Parse(a_args(C_MaxTelDataLength).IntValue.ToString())

        ' Shows the protocol stored from a previous read with the "no records" message suppressed.
        ' An empty or short stored string simply leaves FG unfilled.
        CreateProtocolData(a_args(C_LastTimeStamp).Value, a_args(C_LastProtocol).Value, True)

        ' An empty communication item means no device is attached. SetButtonsState below then
        ' disables every control.
        If a_args(0).CommunicationItem = "" Then
            'Device is not connected 
            Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_DeviceIsNotConnected"), Me.lblHeader.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning, 0)
        End If
        SetButtonsState(True)
    End Sub


    ''' <summary>
    ''' This ctor only for design time, and will not be used on runtime.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Closes the transfer helper before disposing, so no transfer outlives the form.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        HBT_1.Close()
        Dispose(True)
        Return MyBase.Close()
    End Function

    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        ' Any exception while translating is swallowed, so a missing control item or key never
        ' aborts a language switch.
        Try
            MyBase.SetLanguage(a_lng)
            With Me.Translator
                Me.lblHeader.Text = "  " & .GetEntry("ErrRec_Header")
                btnUpdate.Text = .GetEntry("btn_Update")
                btnClearErrors.Text = .GetEntry("btn_ClearErrors")
                btnCancel.Text = .GetEntry("btn_Cancel")

                ' Replaces items in place, so the designer must already provide at least two.
                ' Their order gives the index written in btnClearErrors_Click: 0 for all records,
                ' 1 for old records.
                cbxSelector.Items(0) = .GetEntry("txt_AllRecords")
                cbxSelector.Items(1) = .GetEntry("txt_OldRecords")

                ' The items are rebuilt from scratch, so the selection is saved first and restored
                ' afterwards. Their order must match the Select Case in btnUpdate_Click.
                Dim pos As Integer = cbMaxNumber.SelectedIndex
                cbMaxNumber.Items.Clear()
                cbMaxNumber.Items.Add(.GetEntry("txt_ReadAllRecords"))
                cbMaxNumber.Items.Add(.GetEntry("txt_Last") & " " & 10 & " " & .GetEntry("txt_Records"))
                cbMaxNumber.Items.Add(.GetEntry("txt_Last") & " " & 20 & " " & .GetEntry("txt_Records"))
                cbMaxNumber.Items.Add(.GetEntry("txt_Last") & " " & 50 & " " & .GetEntry("txt_Records"))
                cbMaxNumber.SelectedIndex = pos

                FG.Item(0, 0) = .GetEntry("ErrRec_SNum")
                FG.Item(0, 1) = .GetEntry("ErrRec_Type")
                FG.Item(0, 2) = .GetEntry("ErrRec_Event")
                FG.Item(0, 3) = .GetEntry("ErrRec_State")
                FG.Item(0, 4) = .GetEntry("ErrRec_TimeMark")
                FG.Item(0, 5) = .GetEntry("ErrRec_PCTime")
                FG.Item(0, 6) = .GetEntry("ErrRec_Temperature")

                HBT_1.TransferText = .GetEntry("txt_UploadErrProtocol")
                ' Redraws existing rows so their stored keys are translated into the new language.
                UpdateTable(1, m_EventsInfo.EventData)
            End With
        Catch e As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Writes events from row a_TabRowIdx onward. Row 0 holds the captions set in SetLanguage. A
    ''' separator row of "=" is inserted wherever the TimeGroup drops. Within one protocol the
    ''' groups never increase with index.
    ''' </summary>
    Private Sub UpdateTable(ByVal a_TabRowIdx As Integer, ByVal a_EventData() As T_EventData)
        Dim tmp_line As String = "==============================="
        If a_EventData Is Nothing Then Exit Sub

        If a_TabRowIdx < 1 Then a_TabRowIdx = 1
        Dim ii As Int32
        Dim len As Int32 = a_EventData.Length
        FG.Rows.Count = a_TabRowIdx + len
        Dim row_num As Integer = a_TabRowIdx 'row_num

        ' BD_8713 - correct indexing
        Dim temp_time As Integer
        With Me.Translator
            temp_time = a_EventData(0).TimeGroup
            For ii = 0 To len - 1
                ' Each separator shifts all later rows down by one through a_TabRowIdx. For groups
                ' 1, 1, 0, 0 starting at row 1, events fill rows 1, 2, 4 and 5, and row 3 is the
                ' separator.
                If temp_time > a_EventData(ii).TimeGroup Then
                    temp_time = a_EventData(ii).TimeGroup
                    FG.Rows.Count += 1
                    FG.Rows(ii + a_TabRowIdx)(1) = tmp_line
                    FG.Rows(ii + a_TabRowIdx)(2) = tmp_line
                    FG.Rows(ii + a_TabRowIdx)(3) = tmp_line
                    FG.Rows(ii + a_TabRowIdx)(4) = tmp_line
                    FG.Rows(ii + a_TabRowIdx)(5) = tmp_line
                    FG.Rows(ii + a_TabRowIdx)(6) = tmp_line
                    a_TabRowIdx = a_TabRowIdx + 1
                End If
                ' Numbering uses row_num, the unshifted start, so event numbers stay consecutive
                ' despite separator rows.
                FG.Rows(ii + a_TabRowIdx)(0) = ii + row_num
                FG.Rows(ii + a_TabRowIdx)(1) = .GetEntry(a_EventData(ii).Type) & a_EventData(ii).TypeUndefinedCode
                FG.Rows(ii + a_TabRowIdx)(2) = .GetEntry(a_EventData(ii).Name) & a_EventData(ii).NameUndefinedCode
                FG.Rows(ii + a_TabRowIdx)(3) = .GetEntry(a_EventData(ii).State)
                FG.Rows(ii + a_TabRowIdx)(4) = a_EventData(ii).TimeMark
                FG.Rows(ii + a_TabRowIdx)(5) = a_EventData(ii).PC_Time
                FG.Rows(ii + a_TabRowIdx)(6) = a_EventData(ii).Temperature
            Next
        End With
    End Sub


    Private Sub CreateProtocolData(ByVal a_time As String, ByVal a_str As String, _
                                   ByVal a_SuppressMessage As Boolean)
        ' Anything shorter than a 16-character header plus one 16-character entry counts as no
        ' records.
        If a_str.Length < 32 Then
            If Not a_SuppressMessage Then
                'There are no Error Records in the device. Error Record will not be generated until at least one error has occurred
                Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_NoErrorRecords"), _
                                       Translator.GetEntry("ErrRec_Header"), _
                                       Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information, 0)
            End If
            Exit Sub
        End If

        Dim ep As T_ErrorProtocol
        ' The header fields sit at offsets 0, 4 and 12 of the first 16 characters. Size is read
        ' but not used afterwards.
        ep.Size = m_RC.GetIntegerFromUint16(a_str, 0)
        ep.GloTimer = m_RC.GetLongFromUint32(a_str, 4)
        ep.RevisionCode = m_RC.GetIntegerFromUint16(a_str, 12)
        a_str = a_str.Remove(0, 16)  'remove always len of T_ProtocolEntry structure

        ' Integer division ignores a trailing partial entry. The length check above guarantees at
        ' least one full entry, so the array is never empty.
        Dim t_entriesCount As Integer = a_str.Length \ 16
        ReDim ep.Entries(t_entriesCount - 1)  ' 0..t_entriesCount -1         
        For idx As Integer = 0 To t_entriesCount - 1
            ' Within each 16-character entry, the time is at offset 0, the code at 8 and the
            ' signed temperature at 12.
            ep.Entries(idx).EventTime = m_RC.GetLongFromUint32(a_str, idx * 16)
            ep.Entries(idx).EventCode = m_RC.GetIntegerFromUint16(a_str, idx * 16 + 8)
            ep.Entries(idx).Temperature = m_RC.GetIntegerFromInt16(a_str, idx * 16 + 12)
        Next idx

        ' In a custom format, "/" and ":" become the current culture's separators, which may
        ' differ between sessions, so only the digits of the stored timestamp are parsed.
        Dim t_digits As String = System.Text.RegularExpressions.Regex.Replace(a_time, "[^0-9]", "")
        ' Requires exactly 14 digits in month, day, year, hour, minute, second order. This matches
        ' C_DEFAULT_DATE_FORMAT once the separators are stripped.
        Dim t_time As DateTime = DateTime.ParseExact(t_digits, "MMddyyyyHHmmss", System.Globalization.CultureInfo.InvariantCulture)
        m_EventsInfo.Init(ep, t_time)
        Me.UpdateTable(1, m_EventsInfo.EventData)
        FG.Visible = True

    End Sub

    Private Sub SetButtonsState(ByVal a_Enabled As Boolean)
        ' Despite its name, DockStyle only records whether a communication item is present.
        Dim DockStyle As Boolean = (Me.FunctionArguments(0).CommunicationItem <> "")
        If DockStyle = False Then
            btnUpdate.Enabled = False
            cbxSelector.Enabled = False
            cbMaxNumber.Enabled = False
            btnClearErrors.Enabled = False
            btnCancel.Enabled = False
        Else
            ' While a transfer or delete runs (a_Enabled False), only Cancel is usable; otherwise
            ' every control except Cancel is usable.
            btnUpdate.Enabled = a_Enabled
            cbxSelector.Enabled = a_Enabled
            cbMaxNumber.Enabled = a_Enabled
            btnClearErrors.Enabled = a_Enabled
            btnCancel.Enabled = Not a_Enabled
        End If


    End Sub


    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdate.Click
        ' FG stays hidden until the read ends. JobFinished or the error handler makes it visible
        ' again.
        FG.Visible = False
        HBT_1.Init(Me.FunctionArguments, Me.AppEnvironment, 0)

        Dim maxItems As Byte
        ' Maps the list positions built in SetLanguage to a record limit. A limit of 0 means read
        ' everything.
        Select Case cbMaxNumber.SelectedIndex
            Case 1
                maxItems = 10
            Case 2
                maxItems = 20
            Case 3
                maxItems = 50
            Case Else
                maxItems = 0  'first -Read all
        End Select


        ' A True result means the transfer started. The PC time is captured now and later becomes
        ' the reference time for PowerOnTime.
        If HBT_1.ReadPort131(C_PORT_131_OFFSET, 0, 968, maxItems, m_TelDataLen) Then
            m_TimeStamp = DateTime.Now
            HBT_1.Visible = True
            btnCancel.Visible = True
            SetButtonsState(False)
        Else
            FG.Visible = True
        End If
    End Sub 'btnUpdate_Click

    Private Sub btnClearErrors_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClearErrors.Click
        ' Access levels below 2 are refused before anything is written to the device.
        If Me.FunctionArguments(C_ActualAccesslevel).IntValue < 2 Then
            Dim caption As String = Translator.GetEntry("ErrRec_Header")
            Dim msg As String = Translator.GetEntry("msg_EnterServicePassword")
            AppEnvironment.ShowMessage(msg, caption, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, 0)
            Exit Sub
        End If

        SetButtonsState(False)
        FunctionArguments(C_DeleteErrorSelector).IntValue = cbxSelector.SelectedIndex   'BD_6658 #9

        ' The outcome arrives asynchronously. Success goes to ICommunication_WriteAsyncEvent and
        ' failure goes to ICommunication_ErrorAsyncEvent, which both re-enable the controls.
        Me.WriteToDevice(FunctionArguments(C_DeleteErrorSelector))
    End Sub 'btnClearErrors_Click

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        HBT_1.CancelJob(CHartBlockTransfer.eJobFinishedReason.UserRequest)
    End Sub


    Private Sub JobFinished(ByVal a_Reason As CHartBlockTransfer.eJobFinishedReason) Handles HBT_1.JobFinished
        Dim caption As String
        Dim msg As String

        HBT_1.Visible = False
        btnCancel.Visible = False
        SetButtonsState(True)

        ' The raw data and its timestamp are stored in the arguments before the host is notified.
        ' The same strings are reloaded by the constructor next time.
        If a_Reason = CHartBlockTransfer.eJobFinishedReason.Success Then
            Dim str_time As String = m_TimeStamp.ToString(C_DEFAULT_DATE_FORMAT, System.Globalization.CultureInfo.CurrentCulture)
            '---- BD_0277
            FunctionArguments(C_LastProtocol).Value = HBT_1.ExtractedData
            FunctionArguments(C_LastTimeStamp).Value = str_time

            Me.RaiseUpdateDataEvent()
            '---- BD_0277 end
            CreateProtocolData(str_time, HBT_1.ExtractedData, False)
        ElseIf a_Reason = CHartBlockTransfer.eJobFinishedReason.UserRequest Then
            ' A user cancel returns before HBT_1.Close and shows the previously loaded rows again.
            FG.Visible = True
            Exit Sub
        Else
            caption = Translator.GetEntry("ErrRec_Header")
            msg = Translator.GetEntry("msg_ER_UploadFailed")
            FG.Visible = True
            AppEnvironment.ShowMessage(msg, caption, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, 0)
            AppEnvironment.Communication.abortAllAsync()
        End If
        HBT_1.Close()
    End Sub

    Protected Overrides Sub ICommunication_ErrorAsyncEvent(ByVal a_args As MIDETRA.DTM.PrivateFunctions.ICommunicationItemEventArgs)
        HBT_1.Visible = False
        btnCancel.Visible = False
        SetButtonsState(True)

        ' Uses the failing item to tell a failed delete from a failed read, since both report
        ' here.
        If a_args.Item = FunctionArguments(C_DeleteErrorSelector).CommunicationItem Then    'err occurs on delete command
            AppEnvironment.ShowMessage(Translator.GetEntry("msg_ErrorDeletingFailed") & _
                                       Chr(13) & Chr(10) & "Response code - " & a_args.ResponseCode(0).ToString(), _
                                         lblHeader.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning, 0)
        Else
            FG.Visible = True
            AppEnvironment.ShowMessage(Translator.GetEntry("msg_ReadErrRecordsFailed"), _
                                       lblHeader.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning, 0)
        End If
    End Sub

    Protected Overrides Sub ICommunication_WriteAsyncEvent(ByVal a_args As MIDETRA.DTM.PrivateFunctions.ICommunicationItemEventArgs)
        SetButtonsState(True)
        AppEnvironment.ShowMessage(Translator.GetEntry("msg_ErrorDeletingSuccess"),
                                   lblHeader.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning, 0)
    End Sub

    Private Sub DataToExternalControlUpdated() Handles MyBase.UpdateDataToExternalControlFinished
        SetButtonsState(True)
    End Sub

End Class  'CErrorRecords
