' Unlocks a service function by password, with the first function argument holding the state: 0 is
' locked and 1 is unlocked. The constructor with arguments reads that state, loads the dictionary,
' colours the panels and sets the captions. Pressing the apply button checks the entered text and
' writes the result back to the argument, raising an update event only on success and showing a
' message either way.
Imports MIDETRA.DTM.PrivateFunctions
Imports JALDETO.GUI

Public Class CServicePassword

    ''' <summary>
    ''' Skips MyInitialize, so no state, dictionary or captions are set by this constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Added constructor to pass for arguments
    Public Sub New(ByVal a_args As IFunctionArgument(), ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MyInitialize()
    End Sub

    ''' <summary>
    ''' Set once from the argument at construction and not changed by the click handler.
    ''' </summary>
    Private m_MaintenanceWindowLocked As Boolean
    Const SERVICE_PASSWORD As String = "CDF"

    Private Sub MyInitialize()
        ' Any nonzero value counts as unlocked, not just 1.
        If FunctionArguments(0).IntValue = 0 Then
            m_MaintenanceWindowLocked = True
        Else
            m_MaintenanceWindowLocked = False
        End If
        ' Must be loaded before SetLanguage below, which looks its captions up in it.
        Translator.AddDictionaryFile("PrFunc_ha45d001")
        Me.Panel1.BackColor = CJaldetoStyleGuideColors.COLOR_JALDETO_NAVIGATION
        Me.Panel2.BackColor = CJaldetoStyleGuideColors.COLOR_JALDETO_NAVIGATION
        SetLanguage(AppEnvironment.Language)
    End Sub

    Public Overrides Sub SetLanguage(ByVal a_strLanguage As String)
        MyBase.SetLanguage(a_strLanguage)

        Me.lbl_ServicePassword.Text = Translator.GetEntry("cap_ServicePassword")
        Me.lbl_ServicePassword2.Text = Translator.GetEntry("cap_ServicePassword")
        Me.btn_ApplyPasswd.Text = Translator.GetEntry("btn_ApplyPasswd")

    End Sub

    Private Sub btn_ApplyPasswd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ApplyPasswd.Click
        ' The input is uppercased before comparing, so letter case in the entry is ignored.
        If Me.tbx_ServicePassword.Text.ToUpper = SERVICE_PASSWORD Then
            FunctionArguments(0).IntValue = 1
            Me.tbx_ServicePassword.Text = ""
            ' Raised after the argument is set to 1, so listeners see the unlocked state.
            RaiseUpdateDataEvent()

            AppEnvironment.ShowMessage(Translator.GetEntry("msg_ServiceAvailable"), _
                                   Translator.GetEntry("cap_ServiceAvailable"), _
                                   System.Windows.Forms.MessageBoxButtons.OK, _
                                   System.Windows.Forms.MessageBoxIcon.Information, _
                                   System.Windows.Forms.MessageBoxDefaultButton.Button1)

        Else
            ' A wrong entry relocks even after an earlier success, and raises no update event.
            FunctionArguments(0).IntValue = 0
            AppEnvironment.ShowMessage(Translator.GetEntry("msg_InvServicePwd"), _
                                      Translator.GetEntry("cap_InvServicePwd"), _
                                      System.Windows.Forms.MessageBoxButtons.OK, _
                                      System.Windows.Forms.MessageBoxIcon.Information, _
                                      System.Windows.Forms.MessageBoxDefaultButton.Button1)

            Me.tbx_ServicePassword.Text = ""

        End If
    End Sub
End Class
