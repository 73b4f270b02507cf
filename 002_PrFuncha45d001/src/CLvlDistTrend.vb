' A user control that plots two trends, level and distance, taken from an IDeviceTrendContainer
' and shown in a length unit chosen by the container's configuration. SetTrendContainer must come
' first: it builds the empty trend structure, fills it through UpdateControl and draws it. Later
' UpdateControl calls append only new samples. SetLanguage translates captions and trend names,
' and UpdateControlSettings applies X-axis options. Colour changes from the configuration control,
' which is created on first access, and scale changes from the chart arrive through the event
' handlers. Raw container values are treated as millimetres and divided into the display unit.
Imports JALDETO.GUI
Imports C1.Win.C1Chart.Util
Imports C1.Win.C1Chart
Public Class CLvlDistTrend
    Implements IDeviceTrendControl

    Public Event ScaleChanged As IDeviceTrendControl.ScaleChangedEventHandler Implements IDeviceTrendControl.ScaleChanged

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Private variables "
    ''' <summary>
    ''' Declared WithEvents so that m_ConfigControl_ConfigDataChanged receives its colour changes
    ''' once ConfigControl has created it.
    ''' </summary>
    Protected WithEvents m_ConfigControl As PrFunc_ha45d001.CTrendConfig
    Protected MY_NAME As String = "LvlDistTrend"
    Protected m_TrendContainer As IDeviceTrendContainer
    Protected m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator
    Protected m_MenuEntry As String = String.Empty
    Protected m_Caption As String = String.Empty
    Protected m_Trends As CTrendControl.STrendCollection
    ''' <summary>
    ''' Display unit code 0..6, taken from the last configuration entry. It stays 0 (metres) until a
    ''' container with data has been read.
    ''' </summary>
    Private m_LengthUnitCode As Integer = 0
    Private m_YAxisTranslation As String = ""
#End Region

#Region " Set Functions "

    Public ReadOnly Property Caption() As String Implements IDeviceTrendControl.Caption
        Get
            Return m_Caption
        End Get
    End Property

    Public Sub Close() Implements IDeviceTrendControl.Close
        ' Disposes the hosting parent control, not only this control.
        Me.Parent.Dispose()
    End Sub

    Public ReadOnly Property ConfigControl() As System.Windows.Forms.UserControl Implements IDeviceTrendControl.ConfigControl
        Get
            ' Built on first access with whatever translator and trends are set at that moment,
            ' then reused on every later access.
            If m_ConfigControl Is Nothing Then
                m_ConfigControl = New CTrendConfig(m_Trends)
                m_ConfigControl.SetLanguage(m_Translator, m_Trends)
            End If
            Return m_ConfigControl
        End Get
    End Property

    Public ReadOnly Property ControlName() As String Implements IDeviceTrendControl.ControlName
        Get
            Return MY_NAME
        End Get
    End Property

    Public ReadOnly Property MenuEntry() As String Implements IDeviceTrendControl.MenuEntry
        Get
            Return m_MenuEntry
        End Get
    End Property

    Public Overridable Sub SetLanguage(ByVal a_Translator As CJaldetoPrivateGUITranslator) Implements IDeviceTrendControl.SetLanguage
        m_Translator = a_Translator

        m_MenuEntry = a_Translator.GetEntry("me_TrendGraphs")
        m_Caption = a_Translator.GetEntry("cpt_LvlDistTrend")
        m_YAxisTranslation = a_Translator.GetEntry("lbl_LvlDistValue")

        ' The caption is first built with the stored unit code. It is rebuilt below once the
        ' container's latest configuration has been read.
        CTrendControl1.YAxisCaption = m_YAxisTranslation & " [" & GetUnitText(m_LengthUnitCode) & "]"
        Select Case CTrendControl1.TrendMode
            Case CTrendControl.e_TrendMode.etm_ShowBlockNumbers
                CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_BlockNo")
            Case CTrendControl.e_TrendMode.etm_ShowTimeStamps
                CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_TimeStamp")
        End Select
        If m_TrendContainer IsNot Nothing Then
            If m_TrendContainer.Count > 0 Then
                Dim l_Settings(0) As CDeviceTrendStructures.SConfiguration
                l_Settings = m_TrendContainer.Configuration()
                ' The last configuration entry decides the display unit.
                m_LengthUnitCode = l_Settings(l_Settings.Length - 1).DisplayLengthUnit
                CTrendControl1.YAxisCaption = m_YAxisTranslation & " [" & GetUnitText(m_LengthUnitCode) & "]"
            End If
        End If
        ' Names two trends, as CreateTrendStructure creates them. Before a container is set,
        ' Trends is Nothing and naming is skipped.
        If Not m_Trends.Trends Is Nothing Then
            m_Trends.Trends(0).Name = m_Translator.GetEntry("lbl_Level")
            m_Trends.Trends(1).Name = m_Translator.GetEntry("lbl_Distance")
        End If
        If Parent IsNot Nothing Then
            Parent.Text = m_Caption
        End If
        ' Keeps an already created configuration control in the same language.
        If m_ConfigControl Is Nothing = False Then
            m_ConfigControl.SetLanguage(m_Translator, m_Trends)
        End If
    End Sub

    Public Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer) Implements IDeviceTrendControl.SetTrendContainer
        m_TrendContainer = a_Container
        'Daten aus Trendcontainer abholen.
        CreateTrendStructure()
        ' X scale and position are copied from the container after the data is loaded, and then
        ' the whole collection is drawn.
        CTrendControl1.XScale = m_TrendContainer.XAxisSettings.XScale
        CTrendControl1.XValue = m_TrendContainer.XAxisSettings.XPos
        CTrendControl1.DrawTrend(m_Trends)
    End Sub

    Public Overridable Sub UpdateControl() Implements IDeviceTrendControl.UpdateControl
        Dim l_Settings(0) As CDeviceTrendStructures.SConfiguration


        ' Needs a container set through SetTrendContainer. With no samples, the Y range defaults
        ' to 0..10.
        If m_TrendContainer.Count > 0 Then
            l_Settings = m_TrendContainer.Configuration()
            m_LengthUnitCode = l_Settings(l_Settings.Length - 1).DisplayLengthUnit
            CTrendControl1.YAxisCaption = m_YAxisTranslation & " [" & GetUnitText(m_LengthUnitCode) & "]"
            ' GetMaxYValue returns the larger of every tank height converted to millimetres and
            ' every plotted value. That result is then divided into the display unit like a
            ' millimetre value; for example, 2000 with unit code 0 becomes 2.
            m_Trends.YMax = GetTankHeightInDisplayUnit(GetMaxYValue(), l_Settings(l_Settings.Length - 1).LengthUnit, m_LengthUnitCode)
            m_Trends.YMin = GetTankHeightInDisplayUnit(GetMinYValue(), l_Settings(l_Settings.Length - 1).LengthUnit, m_LengthUnitCode)
        Else
            m_Trends.YMin = 0
            m_Trends.YMax = 10
        End If

        Dim elem As CDeviceTrendStructures.SNumericalData
        Dim i As Integer
        Dim l_range As Integer
        Dim l_CoolShape As CDeviceTrendStructures.SXAxisConfigData
        ' Only samples beyond those already held are fetched. With 3 held and Count 5, indices 3
        ' and 4 are read, converted and time-stamped.
        If m_Trends.Trends(0).Values.Length < m_TrendContainer.Count Then
            l_range = m_Trends.Trends(0).Values.Length
            ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.Trends(1).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)
            For i = l_range To m_TrendContainer.Count - 1
                elem = m_TrendContainer.GetNumericalData(i)

                m_Trends.Trends(0).Values(i) = GetNewUnitValue(elem.valLevel, m_LengthUnitCode)
                m_Trends.Trends(1).Values(i) = GetNewUnitValue(elem.valDistance, m_LengthUnitCode)
                m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
            Next i
            ' When exactly one sample was held before, index 0 is overwritten with the values at
            ' index 1.
            If l_range = 1 Then
                m_Trends.Trends(0).Values(0) = m_Trends.Trends(0).Values(1)
                m_Trends.Trends(1).Values(0) = m_Trends.Trends(1).Values(1)
            End If

        Else
            ' When Count is not larger than the held length, the arrays are cut to Count. Count 0
            ' leaves them empty, with upper bound -1.
            ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.Trends(1).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)
        End If
        l_CoolShape = m_TrendContainer.XAxisSettings
        CTrendControl1.XScale = l_CoolShape.XScale
        l_CoolShape = m_TrendContainer.XAxisSettings
        CTrendControl1.XValue = l_CoolShape.XPos
        CTrendControl1.DrawTrend(m_Trends)
    End Sub

    Public Sub UpdateControlSettings() Implements IDeviceTrendControl.UpdateControlSettings
        CTrendControl1.XScale = m_TrendContainer.XAxisSettings.XScale
        CTrendControl1.XValue = m_TrendContainer.XAxisSettings.XPos
        CTrendControl1.ShapesVisible = m_TrendContainer.XAxisSettings.ShowShapes
        ' Redraws only when the trend mode actually switches, while scale, position and shape
        ' visibility are applied either way. For example, ShowTimeStamps true while already in
        ' time-stamp mode leaves flag False and skips DrawTrend.
        Dim flag As Boolean = True
        If m_TrendContainer.XAxisSettings.ShowTimeStamps Then
            If CTrendControl1.TrendMode = CTrendControl.e_TrendMode.etm_ShowTimeStamps Then
                flag = False
            End If
            CTrendControl1.TrendMode = CTrendControl.e_TrendMode.etm_ShowTimeStamps
            CTrendControl1.XAxisCaption = m_Translator.GetEntry("lbl_TimeStamp")
        Else
            If CTrendControl1.TrendMode = CTrendControl.e_TrendMode.etm_ShowBlockNumbers Then
                flag = False
            End If
            CTrendControl1.TrendMode = CTrendControl.e_TrendMode.etm_ShowBlockNumbers
            CTrendControl1.XAxisCaption = m_Translator.GetEntry("lbl_BlockNo")
        End If
        If flag Then
            CTrendControl1.DrawTrend(m_Trends)
        End If
    End Sub

    Protected Overridable Sub CreateTrendStructure()

        ' Two trends, level and distance, created empty. UpdateControl appends the container's
        ' samples converted into the display unit and sets the axis range.
        ReDim m_Trends.Trends(1)
        ' An upper bound of -1 gives zero-length arrays, so the first UpdateControl fetches every
        ' sample from index 0.
        ReDim m_Trends.TimeStamps(-1)
        m_Trends.Trends(0).Name = "Level"
        m_Trends.Trends(0).Color = Drawing.Color.Blue
        ReDim m_Trends.Trends(0).Values(-1)
        m_Trends.Trends(1).Name = "Distance"
        m_Trends.Trends(1).Color = Drawing.Color.Red
        ReDim m_Trends.Trends(1).Values(-1)
        UpdateControl()

    End Sub

    ''' <summary>
    ''' Starts at 0, so a collection that is empty or holds only negative values returns 0.
    ''' </summary>
    Protected Function GetMaxValue(ByVal a_Trendcollection As CTrendControl.STrendCollection) As Double
        Dim max As Double = 0
        Dim l_trend As CTrendControl.STrend
        Dim l_Value As Double
        For Each l_trend In a_Trendcollection.Trends
            For Each l_Value In l_trend.Values
                If l_Value > max Then
                    max = l_Value
                End If
            Next l_Value
        Next l_trend
        Return max
    End Function

    ''' <summary>
    ''' Codes 4, 5 and 6 all show feet.
    ''' </summary>
    Private Function GetUnitText(ByVal a_UnitCode As Integer) As String
        Select Case a_UnitCode
            Case 0
                Return ("m")
            Case 1
                Return ("cm")
            Case 2
                Return ("mm")
            Case 3
                Return ("inch")
            Case 4, 5, 6
                Return ("ft")
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' The input is taken as millimetres: code 3 turns 254 into 10 inches, and codes 4 to 6 turn
    ''' 304.8 into 1 foot.
    ''' </summary>
    Private Function GetNewUnitValue(ByVal a_Value As Double, ByVal a_UnitCode As Integer) As Double
        Select Case a_UnitCode
            Case 0
                Return (a_Value / 1000)
            Case 1
                Return (a_Value / 10)
            Case 2
                Return (a_Value)
            Case 3
                Return (a_Value / 25.4)
            Case 4, 5, 6
                Return (a_Value / 304.8)
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Only a_DisplayUnitCode selects the factor, and a_Value is treated as millimetres, the same
    ''' as in GetNewUnitValue.
    ''' </summary>
    Private Function GetTankHeightInDisplayUnit(ByVal a_Value As Double, ByVal a_HartUnitCode As Integer, ByVal a_DisplayUnitCode As Integer) As Double
        'Length_CODE_ft = 44
        'Length_CODE_m = 45
        'Length_CODE_in = 47
        'Length_CODE_cm = 48
        'Length_CODE_mm = 49
        Select Case a_DisplayUnitCode
            Case 0
                Return (a_Value * 0.001)
            Case 1
                Return (a_Value * 0.1)
            Case 2
                Return (a_Value)
            Case 3
                Return (a_Value / 25.4)
            Case 4, 5, 6
                Return (a_Value / 304.8)
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Example: 2.5 with code 45 gives 2500.
    ''' </summary>
    Private Function GetLengthValueInMillimeters(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
        'Unit_LENGTH = 40
        'Length_CODE_ft = 44
        'Length_CODE_m = 45
        'Length_CODE_in = 47
        'Length_CODE_cm = 48
        'Length_CODE_mm = 49

        Select Case a_unitCode

            Case 44
                'feet -> milimeters
                Return (a_value * 304.8)

            Case 45
                'meters -> milimeters
                Return (a_value * 1000.0)

            Case 47
                'inches -> milimeters
                Return (a_value * 25.4)

            Case 48
                'centimeters -> milimeters
                Return (a_value * 10.0)

            Case 49
                'milimeters -> milimeters
                Return (a_value)

        End Select
    End Function

    Private Function GetMaxYValue() As Double
        Dim l_trend As CTrendControl.STrend
        Dim l_config As CDeviceTrendStructures.SConfiguration
        Dim l_Value As Double
        Dim l_convertedvalue As Double
        ' Starts at Double.MinValue, so with no configurations and no values that value itself is
        ' returned.
        Dim l_max As Double = Double.MinValue
        For Each l_config In m_TrendContainer.Configuration
            l_convertedvalue = GetLengthValueInMillimeters(l_config.TankHeight, l_config.LengthUnit)
            If l_convertedvalue > l_max Then
                l_max = l_convertedvalue
            End If
        Next l_config
        For Each l_trend In m_Trends.Trends
            For Each l_Value In l_trend.Values
                If l_Value > l_max Then
                    l_max = l_Value
                End If
            Next l_Value
        Next l_trend
        Return l_max
    End Function

    Private Function GetMinYValue() As Double
        Dim l_trend As CTrendControl.STrend
        Dim l_config As CDeviceTrendStructures.SConfiguration

        Dim l_Value As Double
        ' The result never exceeds 0; only negative plotted values lower it.
        Dim l_min As Double = 0
        For Each l_config In m_TrendContainer.Configuration
            l_min = 0
        Next l_config

        For Each l_trend In m_Trends.Trends
            For Each l_Value In l_trend.Values
                If l_Value < l_min Then
                    l_min = l_Value
                End If
            Next l_Value
        Next l_trend
        Return l_min
    End Function

#End Region

    Protected Overridable Sub m_ConfigControl_ConfigDataChanged(ByVal a_Trends As CTrendControl.STrendCollection) Handles m_ConfigControl.ConfigDataChanged
        Dim i As Integer
        ' Copies only the colours, index by index, so a_Trends needs at least as many trends as
        ' m_Trends.
        For i = 0 To m_Trends.Trends.Length - 1
            m_Trends.Trends(i).Color = a_Trends.Trends(i).Color
        Next i
        CTrendControl1.DrawTrend(m_Trends)
    End Sub

    Private Sub CTrendControl1_ScaleChanged(ByVal a_scale As Double, ByVal a_value As Double) Handles CTrendControl1.ScaleChanged
        Dim settings As CDeviceTrendStructures.SXAxisConfigData
        ' Takes the container's current X settings, overwrites position and scale with the chart's
        ' new values and passes them to listeners of ScaleChanged.
        settings = m_TrendContainer.XAxisSettings
        settings.XPos = a_value
        settings.XScale = a_scale
        RaiseEvent ScaleChanged(settings)
    End Sub
End Class
