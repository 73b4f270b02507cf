' Hosts a device trend user control in a form: the control fills one panel and, if it exposes a
' configuration control, that fills a second panel beside a splitter. The legend checkbox
' collapses and restores the second panel, remembering its width. Moving the form makes the
' enclosing trend container recompute its scroll area.
Imports JALDETO.GUI

Public Class CTrendItemForm

#Region "Variable Declarations"

    Private m_TrendCtrl As System.Windows.Forms.UserControl
    ''' <summary>
    ''' Width saved when the checkbox collapses the config panel, restored when it is unchecked.
    ''' </summary>
    Private m_PreviousConfigCtrlWidth As Integer = 0

#End Region


    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Sub New(ByVal a_TrendCtrl As System.Windows.Forms.UserControl)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        MyInitialize(a_TrendCtrl)

    End Sub

#Region "Initialization routines"

    ''' <summary>
    ''' The control must implement IDeviceTrendControl, as every cast here and in SetLanguage
    ''' assumes. Without a config control the panel stays at width 0 with the checkbox disabled, so
    ''' it cannot be reopened.
    ''' </summary>
    Private Sub MyInitialize(ByVal a_TrendCtrl As System.Windows.Forms.UserControl)
        m_TrendCtrl = a_TrendCtrl
        pnl_TrendControl.Controls.Add(m_TrendCtrl)
        m_TrendCtrl.Dock = DockStyle.Fill

        If Not (CType(m_TrendCtrl, IDeviceTrendControl).ConfigControl Is Nothing) Then

            pnl_ConfigControl.Controls.Add(CType(m_TrendCtrl, IDeviceTrendControl).ConfigControl)
            CType(m_TrendCtrl, IDeviceTrendControl).ConfigControl.Dock = DockStyle.Fill

        Else

            cbx_LegendVisible.Enabled = False
            Splitter1.Visible = False
            pnl_ConfigControl.Width = 0

        End If

        SetJaldetoStyleGuideColors()

    End Sub

    Public Sub SetFdtStyleGuideColors()
        Splitter1.BackColor = System.Drawing.SystemColors.ControlDark
        pnl_Toolbar.BackColor = System.Drawing.SystemColors.ControlDark
    End Sub

    Private Sub SetJaldetoStyleGuideColors()
        Splitter1.BackColor = CJaldetoStyleGuideColors.COLOR_JALDETO_BACK_ORIENTATION
        pnl_Toolbar.BackColor = CJaldetoStyleGuideColors.COLOR_JALDETO_BACK_ORIENTATION
    End Sub

    ''' <summary>
    ''' Needs the constructor that takes a trend control, or m_TrendCtrl is Nothing.
    ''' </summary>
    Public Sub SetLanguage()

        Me.Text = (CType(m_TrendCtrl, IDeviceTrendControl).Caption)

    End Sub

#End Region

    Private Sub cbx_LegendVisible_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_LegendVisible.CheckedChanged

        If CType(sender, System.Windows.Forms.CheckBox).Checked Then

            m_PreviousConfigCtrlWidth = pnl_ConfigControl.Width
            pnl_ConfigControl.Width = 0
            Splitter1.Visible = False

        Else

            pnl_ConfigControl.Width = m_PreviousConfigCtrlWidth
            Splitter1.Visible = True

        End If

    End Sub

    Private Sub CTrendItemForm_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move

        ' Assumes the form sits three parent levels below a CTrendContainer.
        CType(Me.Parent.Parent.Parent, CTrendContainer).SetAutoScrollMinSize()

    End Sub

End Class
