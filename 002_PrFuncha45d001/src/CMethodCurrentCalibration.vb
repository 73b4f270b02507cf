''' <summary>
''' Guides the user through a two-point current calibration as a wizard driven by the Next, Back and
''' Cancel buttons. Each button press in StateChanged starts a device read or write and disables the
''' form. The CommTransactionsFinished handler then advances a main state (initial, low value, high
''' value) and a sub-state that tracks the transfers within each step, and refreshes the labels
''' through UpdateGUI. Function arguments 3 and 4 hold the low and high calibration points read from
''' the device. Argument 0 is written with the point the current should sit at and reset to 0
''' afterwards, while arguments 1 and 2 receive the values the user types.
''' </summary>
Public Class CMethodCurrentCalibration
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod

    Private Structure T_StateInfo
        Public Prm() As CParameter
    End Structure

    ''' <summary>
    ''' Main wizard states kept in m_ActualState; Back also hands this number to the base State
    ''' property.
    ''' </summary>
    Private Const STATE_INITIAL As Integer = 0
    Private Const STATE_ENTER_LOW_VALUE As Integer = 1
    Private Const STATE_ENTER_HIGH_VALUE As Integer = 2
    Private m_ActualState As Integer
    ''' <summary>
    ''' 0 right after a button press starts a transfer, 1 once the finish handler has issued its
    ''' follow-up write, and 2 after Cancel so that the finish handler takes neither branch and only
    ''' refreshes the screen.
    ''' </summary>
    Private m_ActualSubState As Integer
    ''' <summary>
    ''' The two arguments read in one batch when the wizard starts.
    ''' </summary>
    Private m_FunArg() As IKS.DTM.PrivateFunctions.IFunctionArgument
    ''' <summary>
    ''' Calibration points read from arguments 3 and 4; they are shown in the prompt and prefilled
    ''' into TextBox1.
    ''' </summary>
    Private m_LowCalPoint As Double
    Private m_HighCalPoint As Double
    ''' <summary>
    ''' Set once the constructor has registered the dictionary; until then SetLanguage skips its
    ''' label text.
    ''' </summary>
    Private m_DictionaryAdded As Boolean

    Public Sub New(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)
        InitializeComponent()
        ' The dictionary is registered before SetLanguage and UpdateGUI because both look up
        ' entries from it.
        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")
        m_DictionaryAdded = True
        Me.SetLanguage(a_env.Language)
        Me.UpdateGUI()
    End Sub

    ''' <summary>
    ''' Only builds the controls; with no dictionary added, SetLanguage stays limited to the base
    ''' buttons.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Close is refused while a calibration is under way: outside the initial state a warning is
    ''' shown and False returned, so the control stays open.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        If m_ActualState = STATE_INITIAL Then
            Try
            Catch ex As Exception
            End Try
            MyBase.Dispose(True)

            Return MyBase.Close
        Else
            Dim m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator
            m_Translator = Me.Translator
            With m_Translator
                Me.AppEnvironment.ShowMessage(.GetEntry("msg_MethodInProgress"), .GetEntry("Ctrl_MethodCurrentCalibration"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End With
            Return False
        End If

    End Function
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            'Call the MyBase Setlanguage which takes care of the general buttons of kmethods.
            MyBase.SetLanguage(a_lng)

            If Not m_DictionaryAdded Then Exit Sub

            ' Only the instruction label follows the state here; in the low and high states it
            ' gets just the prompt, without the fixed-current line that UpdateGUI puts before it.
            Select Case m_ActualState
                Case STATE_INITIAL
                    Me.Label2.Text = Me.Translator.GetEntry("MethodCurrentCalibration_StartText")
                Case STATE_ENTER_LOW_VALUE
                    Me.Label2.Text = Me.Translator.GetEntry("MethodCurrentCalibration_LowPoint")
                Case STATE_ENTER_HIGH_VALUE
                    Me.Label2.Text = Me.Translator.GetEntry("MethodCurrentCalibration_HighPoint")
            End Select
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes the parsed TextBox1 value into a_arg only when it lies in the inclusive range
    ''' a_low..a_high; otherwise it shows an error and returns False, so the caller starts no device
    ''' write.
    ''' </summary>
    Private Function SetValueFromTextBox(ByVal a_arg As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_low As Single, ByVal a_high As Single) As Boolean
        Dim l_str As String
        Dim l_sin As Single
        Dim l_flg As Boolean
        l_str = Me.TextBox1.Text


        l_flg = True
        ' Comma and point both become the current culture's separator, so "4.5" and "4,5" each
        ' parse as 4.5 in any culture; with a_low 4 and a_high 8 that passes, while 8.1 gets the
        ' out-of-range message ending in "4..8".
        l_str = l_str.Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        l_str = l_str.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        If IsNumeric(l_str) Then l_sin = CSng(l_str) Else l_flg = False

        If l_flg Then
            If l_sin >= a_low And l_sin <= a_high Then
                a_arg.DoubleValue = l_sin
                Return True
            Else
                Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("MethodCurrentCalibration_ValueOutOfRange") & a_low & ".." & a_high, Me.Translator.GetEntry("Ctrl_MethodCurrentCalibration"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If
        Else
            Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("msg_IncorrectInput"), Me.Translator.GetEntry("Ctrl_MethodCurrentCalibration"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
            Return False
        End If

    End Function
    Private Sub UpdateGUI()
        ' The Back button is disabled in every state.
        Me.CJaldetoProgressBar1.BackButtonEnabled = False
        Select Case m_ActualState
            Case STATE_INITIAL
                Me.Label2.Text = Me.Translator.GetEntry("MethodCurrentCalibration_StartText")

                Me.TextBox1.Visible = False
                Me.Label3.Visible = False


            Case STATE_ENTER_LOW_VALUE
                Me.Label2.Text = Me.Translator.GetEntry("MethodCurrentCalibration_CurrentFixedAt") _
                            & "   " & m_LowCalPoint & vbCrLf & vbCrLf _
                            & Me.Translator.GetEntry("MethodCurrentCalibration_LowPoint")
                Me.TextBox1.Visible = True
                Me.Label3.Visible = True


            ' Visibility is left as set in the low state, so TextBox1 and Label3 stay shown here.
            Case STATE_ENTER_HIGH_VALUE
                Me.Label2.Text = Me.Translator.GetEntry("MethodCurrentCalibration_CurrentFixedAt") _
                                            & "" & m_HighCalPoint & vbCrLf & vbCrLf _
                                            & Me.Translator.GetEntry("MethodCurrentCalibration_HighPoint")


        End Select
    End Sub
    Private Sub StartReadingCalibrationValues()

        ' Both calibration points are read in one call; the finish handler picks them up while the
        ' sub-state is 0.
        ReDim m_FunArg(1)
        m_FunArg(0) = Me.FunctionArguments(3)
        m_FunArg(1) = Me.FunctionArguments(4)
        m_ActualSubState = 0
        ' Disabling the form blocks further button presses until one of the two finish handlers
        ' enables it again.
        Me.Enabled = False
        Me.ReadFromDevice(m_FunArg)

    End Sub
    Private Sub WriteToDeviceWithBtnDisable(ByVal a_arg As IKS.DTM.PrivateFunctions.IFunctionArgument)
        Me.Enabled = False
        Me.WriteToDevice(a_arg)

    End Sub
    ''' <summary>
    ''' Runs after each completed batch. In the initial state, sub-state 0 stores the points and
    ''' writes the low point to argument 0, and sub-state 1 enters the low state. In the low state,
    ''' sub-state 0 (user value written) writes the high point, and sub-state 1 enters the high
    ''' state. In the high state, sub-state 0 writes 0, and sub-state 1 returns to initial. Every
    ''' path ends in UpdateGUI.
    ''' </summary>
    Private Sub DeviceOperationFinished() Handles MyBase.CommTransactionsFinished
        Me.Enabled = True
        Select Case m_ActualState
            Case STATE_INITIAL
                If m_ActualSubState = 0 Then    'Parameter lesen Parameter Low und Parameter High 
                    m_ActualSubState = 1
                    m_LowCalPoint = Me.FunctionArguments(3).DoubleValue
                    m_HighCalPoint = Me.FunctionArguments(4).DoubleValue
                    'Lowtrim Schreiben, damit vom Analogsignal auf auswertbares Signal übergeblendet wird
                    Me.FunctionArguments(0).DoubleValue = Me.FunctionArguments(3).DoubleValue
                    Me.WriteToDeviceWithBtnDisable(Me.FunctionArguments(0))
                ElseIf m_ActualSubState = 1 Then
                    Me.TextBox1.Text = CStr(m_LowCalPoint)
                    m_ActualState = STATE_ENTER_LOW_VALUE
                End If
            Case STATE_ENTER_LOW_VALUE
                If m_ActualSubState = 0 Then 'Lowtrim geschrieben, nun Hightrim schreiben
                    m_ActualSubState = 1
                    Me.FunctionArguments(0).DoubleValue = Me.FunctionArguments(4).DoubleValue
                    Me.WriteToDeviceWithBtnDisable(Me.FunctionArguments(0))
                Else
                    Me.TextBox1.Text = CStr(m_HighCalPoint)
                    m_ActualState = STATE_ENTER_HIGH_VALUE
                End If
            Case STATE_ENTER_HIGH_VALUE


                If m_ActualSubState = 0 Then 'Hightrim geschrieben, nun übergeblendet wird auf Analogwert
                    m_ActualSubState = 1
                    Me.FunctionArguments(0).DoubleValue = 0
                    Me.WriteToDeviceWithBtnDisable(Me.FunctionArguments(0))
                Else
                    m_ActualState = STATE_INITIAL
                End If

        End Select
        Me.UpdateGUI()

    End Sub
    ''' <summary>
    ''' After a failed transfer only the form is enabled again; state and sub-state stay unchanged,
    ''' so pressing Next retries the current step from its first write, or restarts the read in the
    ''' initial state.
    ''' </summary>
    Private Sub DeviceOperationFinishedWithError(ByVal a_args As IKS.DTM.PrivateFunctions.ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        Me.Enabled = True

    End Sub
    Protected Overrides Sub StateChanged(ByVal Sender As JALDETO.GUI.Controls.CJaldetoButton, ByVal a_NewState As Integer)
        Try
            If Sender Is Nothing Then Exit Sub
            ' An empty communication item on argument 0 is treated as no connected device: the
            ' user is warned and both the base state and the wizard state are reset.
            If Me.FunctionArguments(0).CommunicationItem = "" Then

                Dim l_caption As String
                Dim l_text As String

                l_caption = Me.Translator.GetEntry("Ctrl_MethodCurrentCalibration")
                l_text = Me.Translator.GetEntry("msg_DeviceIsNotConnected")
                Me.AppEnvironment.ShowMessage(l_text, l_caption, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                If a_NewState <> 0 Then Me.State = 0
                m_ActualState = 0
                UpdateGUI()
                Exit Sub
            End If


            Dim l_tag As String
            l_tag = CType(Sender.Tag, String)
            ' Cancel returns to the initial state and writes 0 to argument 0; sub-state 2 makes
            ' the finish handler only refresh the screen afterwards.
            If l_tag = "Cancel" Then
                m_ActualState = 0
                m_ActualSubState = 2
                Me.FunctionArguments(0).DoubleValue = 0
                Me.WriteToDeviceWithBtnDisable(Me.FunctionArguments(0))
                Exit Sub
            End If

            If l_tag = "Back" Then

                ' Back writes the current wizard state into the base State and leaves the wizard
                ' where it is.
                Me.State = m_ActualState
                Exit Sub
            End If

            Select Case m_ActualState
                Case STATE_INITIAL
                    If l_tag = "Next" Then
                        Me.StartReadingCalibrationValues()
                    End If
                Case STATE_ENTER_LOW_VALUE
                    If l_tag = "Next" Then
                        ' The measured low value must lie between 4 and 8 and the high value
                        ' between 16 and 20; once the write finishes, the handler sees sub-state 0
                        ' and writes the next point.
                        If Me.SetValueFromTextBox(Me.FunctionArguments(1), 4, 8) Then
                            m_ActualSubState = 0
                            WriteToDeviceWithBtnDisable(Me.FunctionArguments(1))
                        End If
                    End If

                Case STATE_ENTER_HIGH_VALUE

                    If l_tag = "Next" Then
                        If Me.SetValueFromTextBox(Me.FunctionArguments(2), 16, 20) Then
                            m_ActualSubState = 0
                            WriteToDeviceWithBtnDisable(Me.FunctionArguments(2))
                        End If
                    End If
            End Select


        Catch ex As Exception

        End Try
    End Sub
End Class
