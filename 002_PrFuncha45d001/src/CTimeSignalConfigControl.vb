' Lets the user choose whether time-signal Y values are shown as raw ADC values or in volts,
' through a two-entry combo box. Each selection change updates a flag read through ADCValueInVolt
' and raises ConfigChanged. SetLanguage stores a translator, relabels the controls and rebuilds
' the combo entries while keeping the current selection index.
Option Explicit On
Option Strict On

Partial Public Class CTimeSignalConfigControl

#Region " Windows Form Designer generated code "


    Public Delegate Sub ConfigChangedEventHandler()
    Public Event ConfigChanged As ConfigChangedEventHandler

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        MyInitialize()

        'Add any initialization after the InitializeComponent() call.
    End Sub

#End Region

#Region " Members "
    ''' <summary>
    ''' False matches the raw ADC entry selected at index 0 on startup.
    ''' </summary>
    Dim m_ADCValueInVolt As Boolean = False

    Dim m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator = Nothing

#End Region

#Region " private Methods "
    Private Sub MyInitialize()
        InitModeCombobox()
    End Sub

    Private Sub InitModeCombobox()
        Dim iPreviousSelection As Integer
        ' The index is captured before clearing because Clear drops the selection. It can be
        ' restored afterwards because both branches add the two entries in the same order.
        iPreviousSelection = cbx_TimeSignalMode.SelectedIndex

        cbx_TimeSignalMode.Items.Clear()
        If m_Translator Is Nothing Then
            cbx_TimeSignalMode.Items.Add("ADC Value")
            cbx_TimeSignalMode.Items.Add("ADC Value in [V]")
        Else
            cbx_TimeSignalMode.Items.Add(m_Translator.GetEntry("tms_ADCValue"))
            cbx_TimeSignalMode.Items.Add(m_Translator.GetEntry("tms_ADCValueInV"))
        End If

        If iPreviousSelection >= 0 Then
            cbx_TimeSignalMode.SelectedIndex = iPreviousSelection
        Else
            ' -1 means nothing was selected, as on the first call from the constructor, so raw ADC
            ' mode becomes the default.
            cbx_TimeSignalMode.SelectedIndex = 0
        End If
    End Sub


#End Region

#Region " Public Methods "
    Public Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator)
        m_Translator = a_Translator

        ' The translator is used directly here, so a non-Nothing argument is required.
        Me.lbl_Settings.Text = m_Translator.GetEntry("lbl_Settings")
        Me.lbl_YAxis.Text = m_Translator.GetEntry("lbl_YAxis")

        InitModeCombobox()
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property ADCValueInVolt() As Boolean
        Get
            ADCValueInVolt = m_ADCValueInVolt
        End Get
    End Property
#End Region

#Region " Control Events "
    Private Sub cbx_TimeSignalMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_TimeSignalMode.SelectedIndexChanged
        ' Index 0 gives raw values and 1 gives volts. Any other index, such as -1, leaves the flag
        ' unchanged but still raises ConfigChanged.
        Select Case cbx_TimeSignalMode.SelectedIndex
            Case 0 : m_ADCValueInVolt = False
            Case 1 : m_ADCValueInVolt = True
        End Select

        RaiseEvent ConfigChanged()
    End Sub
#End Region

End Class
