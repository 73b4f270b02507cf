' Stand-in for the DTM vendor framework's JALDETO.GUI.CJaldetoAuxGUIMethod: the frame of a wizard,
' with its header and its navigation bar (the field CJaldetoProgressBar1).
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI.Controls

Namespace JALDETO.GUI

    ''' <summary>
    ''' The header shows the translated TranslatorKey; the bar at the bottom shows the step (states
    ''' 0..Steps). A click on the bar proposes a state (Next: State+1, past the last step 0; Back:
    ''' State-1; Cancel: 0), moves the bar there and calls StateChanged, which may move it elsewhere
    ''' through State.
    ''' </summary>
    Public Class CJaldetoAuxGUIMethod
        Inherits CJaldetoAuxPrivateGUIComm

        Protected CJaldetoProgressBar1 As CJaldetoProgressBar
        Private ReadOnly m_Header As New Label
        Private m_TranslatorKey As String

        Public Sub New()
            Init()
        End Sub

        Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            MyBase.New(a_args, a_env)
            Init()
        End Sub

        Private Sub Init()
            m_Header.Dock = DockStyle.Top
            m_Header.Height = 32
            m_Header.Font = New Font("Arial", 10, FontStyle.Bold)
            m_Header.TextAlign = ContentAlignment.MiddleLeft
            CJaldetoProgressBar1 = New CJaldetoProgressBar With {.Dock = DockStyle.Bottom}
            Controls.Add(m_Header)
            Controls.Add(CJaldetoProgressBar1)
            For Each l_Button As CJaldetoButton In CJaldetoProgressBar1.Buttons
                AddHandler l_Button.Click, AddressOf Navigate
            Next
        End Sub

        ''' <summary>The last step.</summary>
        Public Property Steps As Integer
            Get
                Return CJaldetoProgressBar1.Steps
            End Get
            Set(ByVal a_value As Integer)
                CJaldetoProgressBar1.Steps = a_value
            End Set
        End Property

        ''' <summary>The step the bar shows.</summary>
        Public Property State As Integer
            Get
                Return CJaldetoProgressBar1.State
            End Get
            Set(ByVal a_value As Integer)
                CJaldetoProgressBar1.State = a_value
            End Set
        End Property

        Public Property TranslatorKey As String
            Get
                Return m_TranslatorKey
            End Get
            Set(ByVal a_value As String)
                m_TranslatorKey = a_value
                m_Header.Text = "  " & Translator.GetEntry(a_value)
            End Set
        End Property

        Public Property Caption As String

        ''' <summary>Whether a failed device transaction is reported by the frame.</summary>
        Public Property ShowErrorDlg As Boolean = True

        Public Overrides Sub SetLanguage(ByVal a_lng As String)
            MyBase.SetLanguage(a_lng)
            TranslatorKey = m_TranslatorKey
            For Each l_Button As CJaldetoButton In CJaldetoProgressBar1.Buttons
                l_Button.Text = Translator.GetEntry(CStr(l_Button.Tag))
            Next
        End Sub

        Protected Overridable Sub StateChanged(ByVal Sender As CJaldetoButton, ByVal a_NewState As Integer)
        End Sub

        Private Sub Navigate(ByVal sender As Object, ByVal e As EventArgs)
            Dim l_NewState As Integer = 0
            Select Case CStr(CType(sender, CJaldetoButton).Tag)
                Case "Next" : If State < Steps Then l_NewState = State + 1
                Case "Back" : l_NewState = Math.Max(State - 1, 0)
            End Select
            State = l_NewState
            StateChanged(CType(sender, CJaldetoButton), l_NewState)
        End Sub

        Private Sub ReportError(ByVal a_args As ICommunicationItemEventArgs) Handles Me.CommTransactionsFinishedWithError
            If ShowErrorDlg AndAlso AppEnvironment IsNot Nothing Then
                AppEnvironment.ShowMessage(a_args.ResponseCodeText, Translator.GetEntry(m_TranslatorKey), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Sub

    End Class

    ''' <summary>The wizard's navigation bar: the step position and the Back, Next and Cancel buttons.</summary>
    Public Class CJaldetoProgressBar
        Inherits UserControl

        Private ReadOnly m_Progress As New ProgressBar
        Private m_State As Integer
        Private ReadOnly m_Back As New CJaldetoButton With {.Tag = "Back", .Text = "Back"}
        Private ReadOnly m_Next As New CJaldetoButton With {.Tag = "Next", .Text = "Next"}
        Private ReadOnly m_Cancel As New CJaldetoButton With {.Tag = "Cancel", .Text = "Cancel"}

        Public Sub New()
            Size = New Size(656, 72)
            m_Progress.SetBounds(8, 8, Width - 16, 14)
            m_Progress.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            m_Progress.Maximum = 0
            Controls.Add(m_Progress)
            For i As Integer = 0 To 2
                Buttons(i).SetBounds(Width - 8 - (3 - i) * 96, 34, 88, 26)
                Buttons(i).Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
                Controls.Add(Buttons(i))
            Next
        End Sub

        ''' <summary>Back, Next and Cancel, tagged "Back", "Next" and "Cancel".</summary>
        Public ReadOnly Property Buttons As CJaldetoButton()
            Get
                Return New CJaldetoButton() {m_Back, m_Next, m_Cancel}
            End Get
        End Property

        Public Property Steps As Integer
            Get
                Return m_Progress.Maximum
            End Get
            Set(ByVal a_value As Integer)
                m_Progress.Maximum = Math.Max(a_value, 0)
                State = m_State
            End Set
        End Property

        ''' <summary>The state; the bar shows it within 0..Steps and offers Back and Next again (the function may disable them after).</summary>
        Public Property State As Integer
            Get
                Return m_State
            End Get
            Set(ByVal a_value As Integer)
                m_State = a_value
                m_Progress.Value = Math.Min(Math.Max(a_value, 0), m_Progress.Maximum)
                m_Back.Enabled = True
                m_Next.Enabled = True
            End Set
        End Property

        Public Property BackButtonEnabled As Boolean
            Get
                Return m_Back.Enabled
            End Get
            Set(ByVal a_value As Boolean)
                m_Back.Enabled = a_value
            End Set
        End Property

        Public Property NextButtonEnabled As Boolean
            Get
                Return m_Next.Enabled
            End Get
            Set(ByVal a_value As Boolean)
                m_Next.Enabled = a_value
            End Set
        End Property

        Public Property CancelButtonEnabled As Boolean
            Get
                Return m_Cancel.Enabled
            End Get
            Set(ByVal a_value As Boolean)
                m_Cancel.Enabled = a_value
            End Set
        End Property

    End Class

End Namespace
