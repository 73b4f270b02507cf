''' <summary>
''' A Windows Forms control that draws a horizontal progress bar by widening a filled label inside a
''' panel to match where a value sits between a start and an end bound, with an optional percent
''' label beside it. Value, StartValue, EndValue and both SetValue overloads all go through
''' SetProgValue, which clamps the value, works out an integer percent, resizes the bar and, in auto
''' mode, rewrites the percent text. The bounds may be given in either order.
''' </summary>
Public Class CProgressBar
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Private Const "
#End Region

#Region " Properties "

    Public Property BorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return Me.Panel1.BorderStyle
        End Get
        Set(ByVal Value As System.Windows.Forms.BorderStyle)
            Me.Panel1.BorderStyle = Value
        End Set
    End Property

    Public Property PB_BackColor() As Color
        Get
            Return Me.Panel1.BackColor
        End Get
        Set(ByVal Value As Color)
            Me.Panel1.BackColor = Value
            lblPercent.BackColor = Value
        End Set
    End Property

    Public Property PB_ForeColor() As Color
        Get
            ' The bar's color is the filled label's back color, and the percent text uses the same
            ' color.
            Return Me.lblActualValue.BackColor
        End Get
        Set(ByVal Value As Color)
            Me.lblActualValue.BackColor = Value
            lblPercent.ForeColor = Value
        End Set
    End Property

    Public Property PercentAutoCalc() As Boolean
        Get
            Return m_Auto
        End Get
        Set(ByVal Value As Boolean)
            m_Auto = Value
        End Set
    End Property

    Public Property ShowPercents() As Boolean
        Get
            Return Me.lblPercent.Visible
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                ' The bar's width is recalculated from the last stored percent, so the fill keeps
                ' its proportion when the panel shrinks or grows.
                Me.Panel1.Width = Me.Width - Me.lblPercent.Width
            Else
                Me.Panel1.Width = Me.Width
            End If

            lblPercent.Visible = Value
            Me.lblActualValue.Width = CInt(Me.Panel1.Width * (m_IntValue / 100))
        End Set
    End Property

    Public Property PercentText() As String
        Get
            Return Me.lblPercent.Text
        End Get
        Set(ByVal Value As String)
            ' In auto mode SetProgValue overwrites the text on every update, so manual text is
            ' ignored.
            If m_Auto = False Then Me.lblPercent.Text = Value
        End Set
    End Property

    Public Property Value() As Double
        Get
            Return Me.m_Value
        End Get
        Set(ByVal Value As Double)
            SetProgValue(Value)
        End Set
    End Property

    Public Property EndValue() As Double
        Get
            Return Me.m_EndValue
        End Get
        Set(ByVal Value As Double)
            ' A bound equal to the other is silently rejected, keeping the range non-zero.
            If Value = Me.m_StartValue Then Exit Property
            Me.m_EndValue = Value
            SetProgValue(Me.m_Value)
        End Set
    End Property

    Public Property StartValue() As Double
        Get
            Return Me.m_StartValue
        End Get
        Set(ByVal Value As Double)
            If Value = Me.m_EndValue Then Exit Property
            Me.m_StartValue = Value
            SetProgValue(Me.m_Value)
        End Set
    End Property

#End Region

#Region " Methods "

    Public Sub SetValue(ByVal a_Val As Double)
        SetProgValue(a_Val)
    End Sub

    Public Sub SetValue(ByVal a_Val As Double, ByVal a_start As Double, ByVal a_end As Double)
        ' Equal bounds are ignored, but the value is still applied to the existing range.
        If Not (a_start = a_end) Then
            Me.m_StartValue = a_start
            Me.m_EndValue = a_end
        End If

        SetProgValue(a_Val)
    End Sub

#End Region

#Region " Private Methods "

    Private Sub SetProgValue(ByVal a_Value As Double)
        Dim l_max As Double
        Dim l_min As Double

        Me.m_Value = a_Value

        If (Me.m_StartValue < Me.m_EndValue) Then
            l_min = Me.m_StartValue
            l_max = Me.m_EndValue
        Else
            l_max = Me.m_StartValue
            l_min = Me.m_EndValue
        End If

        If m_Value < l_min Then m_Value = l_min
        If m_Value > l_max Then m_Value = l_max
        Try
            ' The percent measures distance from the start bound: with start 100, end 0 and value
            ' 25, |25-100|*100/100 gives 75. If the conversion throws, the previous percent stays.
            m_IntValue = CInt(System.Math.Abs(m_Value - m_StartValue) * 100 / (l_max - l_min))
        Catch ex As Exception

        End Try

        ' A 200-pixel panel at 75 gives a 150-pixel bar.
        Me.lblActualValue.Width = CInt(Me.Panel1.Width * (m_IntValue / 100))

        If m_Auto Then Me.lblPercent.Text = m_IntValue & "%"
    End Sub

#End Region

#Region " Variables "

    Private m_Value As Double = 0
    ''' <summary>
    ''' This is the last computed percent (0 to 100), which ShowPercents reuses when it resizes the
    ''' bar.
    ''' </summary>
    Private m_IntValue As Integer = 0
    Private m_EndValue As Double = 100
    Private m_StartValue As Double = 0
    Private m_Auto As Boolean = True

#End Region

End Class
