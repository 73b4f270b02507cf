' Runs a device self-test as a state machine and shows its ROM and RAM error flags. A click on the
' start button writes the activation argument. Each CommTransactionsFinished event then moves
' m_ActualState from StartTest to ReadTestStatus, which repeats while the status is -1. It then
' goes to ReadTestResult and on to ShowResult, which decodes the error status into the two check
' boxes. The control stays disabled while a transaction runs, and Close refuses until the state is
' NoAction or ShowResult.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Design

Imports JALDETO
Imports JALDETO.GUI
Imports MIDETRA.DTM.PrivateFunctions
Imports System.Reflection


Class CInternalTest
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

    ' ----------------------------------------------------------------------
    Private Enum eState
        NoAction = 0
        StartTest
        ReadTestStatus
        ReadTestResult
        ShowResult
    End Enum


    ''' <summary>
    ''' Indices into the FunctionArguments array given to the constructor: activation trigger, test
    ''' status, test count and error status.
    ''' </summary>
    Private Const ActivateTest_PrmIdx As Integer = 0
    Private Const TestStatus_PrmIdx As Integer = 1
    Private Const TestCnt_PrmIdx As Integer = 2
    Private Const ErrorStatus_PrmIdx As Integer = 3

    ''' <summary>
    ''' SetState assigns this only after the step's action has been started, so the finish handlers
    ''' dispatch on the step that has just run.
    ''' </summary>
    Private m_ActualState As eState

    ' ----------------------------------------------------------------------
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        m_ActualState = eState.NoAction

        InitializeComponent()
        ' The dictionary for this type's namespace is added before SetLanguage, so that the
        ' GetEntry lookups there can find the control's texts.
        Translator.AddDictionaryFile( _
            System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Namespace)
        SetLanguage(a_env.Language)

    End Sub

    ' ----------------------------------------------------------------------
    Public Sub New()
        MyBase.New()

        m_ActualState = eState.NoAction

        InitializeComponent()
        ' Only this constructor styles the progress bar; the argument constructor leaves it as
        ' initialised.
        With ProgBar
            .PB_BackColor = Me.BackColor
            .PB_ForeColor = Color.Blue
            .lblPercent.ForeColor = Color.Black
            .Panel1.BorderStyle = BorderStyle.Fixed3D
        End With

    End Sub

    ' ----------------------------------------------------------------------
    Public Overrides Function Close() As Boolean

        ' Closing is allowed only when no transaction is pending. In StartTest, ReadTestStatus or
        ' ReadTestResult a warning is shown and False is returned.
        If m_ActualState = eState.NoAction Or m_ActualState = eState.ShowResult Then
            Dispose(True)
            Return (MyBase.Close())

        Else
            With Translator
                ' message to the user. unable to close.
                AppEnvironment.ShowMessage( _
                    .GetEntry("msg_MethodInProgress"), _
                    .GetEntry("Ctrl_InternalTest"), MessageBoxButtons.OK, _
                    MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End With

            Return False

        End If

    End Function

#Region " Translation "

    ' ----------------------------------------------------------------------
    Public Overrides Sub SetLanguage(ByVal a_lng As String)

        ' Any exception from the base call or a lookup is discarded, and the texts after the
        ' failing step keep their previous values.
        Try
            MyBase.SetLanguage(a_lng)

            With Me.Translator
                Me.lblHeader.Text = .GetEntry("Ctrl_InternalTest")
                Me.btnStartTest.Text = .GetEntry("btnStartTest")
                Me.cbxRomErr.Text = .GetEntry("txt_RomErr")
                Me.cbxRamErr.Text = .GetEntry("txt_RamErr")
            End With

        Catch ex As Exception

        End Try

    End Sub

#End Region


    ' ----------------------------------------------------------------------
    Private Sub SetState(ByVal a_state As eState)

        Select Case a_state

            Case eState.NoAction
                Me.Enabled = True

                ProgBar.Visible = False

            Case eState.StartTest
                ProgBar.SetValue(0, 0, 16)
                ProgBar.Visible = True

                ActivateTest()

            Case eState.ReadTestStatus
                ReadTestStatus()

            Case eState.ReadTestResult
                ReadTestResult()

            Case eState.ShowResult
                Me.Enabled = True

                Try
                    ' The error status is narrowed to a byte, where bit value 2 flags ROM and bit
                    ' value 4 flags RAM, so 6 checks both boxes and 1 checks neither. A value
                    ' outside 0 to 255 throws, which leaves the boxes unchanged and the bar
                    ' visible.
                    Dim Res As Byte = FunctionArguments(ErrorStatus_PrmIdx).IntValue

                    cbxRomErr.Checked = (Not (Res And 2) = 0)
                    cbxRamErr.Checked = (Not (Res And 4) = 0)

                    ProgBar.Visible = False

                Catch ex As Exception

                End Try

        End Select

        m_ActualState = a_state

    End Sub

    ' ----------------------------------------------------------------------
    Private Sub ReadTestResult()

        ' Each device step disables the control until one of the finish handlers enables it again.
        Me.Enabled = False

        ReadFromDevice(FunctionArguments(ErrorStatus_PrmIdx))

    End Sub

    ' ----------------------------------------------------------------------
    Private Sub ReadTestStatus()

        Me.Enabled = False

        Dim Args(1) As IFunctionArgument

        Args(0) = FunctionArguments(TestStatus_PrmIdx)
        Args(1) = FunctionArguments(TestCnt_PrmIdx)

        ReadFromDevice(Args)

    End Sub

    ' ----------------------------------------------------------------------
    Private Sub ActivateTest()

        Me.Enabled = False
        WriteToDevice(FunctionArguments(ActivateTest_PrmIdx))

    End Sub

    Private Sub btnStartTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStartTest.Click

        ' An empty communication item on the activation argument is treated as no device
        ' connected.
        If FunctionArguments(ActivateTest_PrmIdx).CommunicationItem <> "" Then
            SetState(eState.StartTest)

        Else
            With Translator
                ' message to the user. no device connected.
                AppEnvironment.ShowMessage( _
                    .GetEntry("msg_DeviceIsNotConnected"), _
                    .GetEntry("Ctrl_InternalTest"), MessageBoxButtons.OK, _
                    MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End With
        End If

    End Sub

    Private Sub DeviceOperationFinished() Handles MyBase.CommTransactionsFinished
        Me.Enabled = True

        Select Case m_ActualState

            Case eState.NoAction
                SetState(eState.NoAction)

            Case eState.StartTest
                ProgBar.Value = 1
                SetState(eState.ReadTestStatus)

            Case eState.ReadTestStatus
                ' A status of -1 means more items follow. The bar moves to one plus the count read
                ' (a count of 5 gives 6) and the status is read again without a change of state.
                Dim ItemCnt As Integer = FunctionArguments(TestStatus_PrmIdx).IntValue
                If (ItemCnt = -1) Then
                    ProgBar.Value = 1 + FunctionArguments(TestCnt_PrmIdx).IntValue
                    ReadTestStatus()

                Else
                    ' the last item was read
                    ' the last number was saved into the FunctionArgument(TestStatus_PrmIdx)
                    SetState(eState.ReadTestResult)
                End If

            Case eState.ReadTestResult
                SetState(eState.ShowResult)

            Case eState.ShowResult

        End Select
    End Sub

    Private Sub DeviceOperationFinishedWithError(ByVal a_args As ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        Me.Enabled = True

        Select Case m_ActualState

            ' Response code 8 on the first item ends the status loop and moves on to reading the
            ' result. Any other error, or an error in any other state, resets the control to
            ' NoAction.
            Case eState.ReadTestStatus
                ' first, read the status of all items, then read the response code of the last one.
                ' the response code 08 signals that the last value is invalid, so the response for the last
                ' item has been read.
                If a_args.ResponseCode(0) = 8 Then
                    SetState(eState.ReadTestResult)
                Else
                    SetState(eState.NoAction)
                End If

            Case Else
                SetState(eState.NoAction)
        End Select

    End Sub

End Class
