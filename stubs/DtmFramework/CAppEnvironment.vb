' The framework host's side, not a stand-in: the environment the host hands to the device functions.
Imports IKS.DTM.PrivateFunctions

Namespace IKS.DTM.FDT.Runtime

    ''' <summary>
    ''' The host's environment. ShowMessage shows a message box, or, when MessageAnswer is set, asks
    ''' that instead (text, caption, buttons, icon, default button).
    ''' </summary>
    Public Class CAppEnvironment
        Implements IAppEnvironment

        Public Property AppPath As String = "" Implements IAppEnvironment.AppPath
        Public Property Language As String = "" Implements IAppEnvironment.Language
        Public Property Communication As ICommunication Implements IAppEnvironment.Communication
        Public Property CurrentAction As TCurrentAction Implements IAppEnvironment.CurrentAction
        Public Property PrivateDialogEnabled As Boolean Implements IAppEnvironment.PrivateDialogEnabled
        Public Property UserLevel As Integer Implements IAppEnvironment.UserLevel
        Public Property MessageAnswer As Func(Of String, String, MessageBoxButtons, MessageBoxIcon, MessageBoxDefaultButton, DialogResult)

        Public Function ShowMessage(ByVal a_text As String, ByVal a_caption As String, Optional ByVal a_buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal a_icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal a_defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult Implements IAppEnvironment.ShowMessage
            If MessageAnswer IsNot Nothing Then Return MessageAnswer(a_text, a_caption, a_buttons, a_icon, a_defaultButton)
            Return MessageBox.Show(a_text, a_caption, a_buttons, a_icon, a_defaultButton)
        End Function

    End Class

End Namespace
