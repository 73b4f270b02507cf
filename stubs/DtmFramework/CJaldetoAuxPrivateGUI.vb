' Stand-in for the DTM vendor framework's JALDETO.GUI.CJaldetoAuxPrivateGUI: the base of a device
' function's control as the host embeds it.
Imports IKS.DTM.PrivateFunctions

Namespace JALDETO.GUI

    ''' <summary>
    ''' Holds the host's arguments and environment and a translator. The host pushes data in with
    ''' UpdateDataToExternalControl; on updateDataEvent it calls UpdateDataFromExternalControl, which
    ''' copies the control's argument values out to the host's array.
    ''' </summary>
    Public Class CJaldetoAuxPrivateGUI
        Inherits UserControl
        Implements IExternGUIControl

        Private m_Args() As IFunctionArgument
        Private m_Translator As CJaldetoPrivateGUITranslator

        Public Event updateDataEvent As UpdateDataEventHandler Implements IExternGUIControl.updateDataEvent
        Public Event UpdateDataToExternalControlFinished()
        Public Event UpdateDataFromExternalControlFinished()

        Public Sub New()
            m_Translator = New CJaldetoPrivateGUITranslator(Nothing)
        End Sub

        ''' <summary>Does not call SetLanguage: the derived control does, once its dictionary is added.</summary>
        Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            m_Args = a_args
            AppEnvironment = a_env
            m_Translator = New CJaldetoPrivateGUITranslator(a_env)
        End Sub

        Protected ReadOnly Property FunctionArguments() As IFunctionArgument()
            Get
                Return m_Args
            End Get
        End Property

        Public Property AppEnvironment As IAppEnvironment

        Public ReadOnly Property Translator() As CJaldetoPrivateGUITranslator
            Get
                Return m_Translator
            End Get
        End Property

        Public ReadOnly Property ExternControl As Control Implements IExternGUIControl.ExternControl
            Get
                Return Me
            End Get
        End Property

        Public Property Locked As Boolean Implements IExternGUIControl.Locked

        ''' <summary>Tells the host that the control has written new values into FunctionArguments.</summary>
        Protected Sub RaiseUpdateDataEvent()
            RaiseEvent updateDataEvent(Me, EventArgs.Empty)
        End Sub

        Public Overridable Function Close() As Boolean Implements IExternGUIControl.Close
            Return True
        End Function

        Public Overridable Sub SetLanguage(ByVal a_lng As String) Implements IExternGUIControl.SetLanguage
            m_Translator.RunTranslation(a_lng)
        End Sub

        Public Overridable Sub UpdateDataFromExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) Implements IExternGUIControl.UpdateDataFromExternalControl
            If a_args IsNot Nothing AndAlso m_Args IsNot Nothing Then
                For i As Integer = 0 To Math.Min(a_args.Length, m_Args.Length) - 1
                    If a_args(i) IsNot Nothing AndAlso m_Args(i) IsNot Nothing AndAlso a_args(i) IsNot m_Args(i) Then
                        a_args(i).Value = m_Args(i).Value
                        a_args(i).TreeItemFlags = m_Args(i).TreeItemFlags
                        a_args(i).ParameterFlags = m_Args(i).ParameterFlags
                    End If
                Next
            End If
            RaiseEvent UpdateDataFromExternalControlFinished()
        End Sub

        Public Overridable Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) Implements IExternGUIControl.UpdateDataToExternalControl
            m_Args = a_args
            AppEnvironment = a_env
            RaiseEvent UpdateDataToExternalControlFinished()
        End Sub

    End Class

End Namespace
