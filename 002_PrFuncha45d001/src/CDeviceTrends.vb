' Two trend views, both derived from CLvlDistTrend, turn the records held by m_TrendContainer into
' series that CTrendControl1 draws. One view plots valCurrent. The other plots valVolume and
' valUllage, converted to a display unit. In each view, CreateTrendStructure builds m_Trends from
' all stored records. UpdateControl later fills only the records added since then, or cuts the
' arrays to the container's count, and then redraws. SetLanguage refreshes captions and series
' names. UpdateControl indexes m_Trends.Trends(0) directly, so the series array must already exist
' when it runs. The conversion view keeps its display unit code in a field shared by its caption,
' axis scaling and value conversion.
Option Strict On

Public Class CCurrentOutputTrend
  Inherits PrFunc_ha45d001.CLvlDistTrend

  Sub New()
    MyBase.New()
    MyInitialize()
  End Sub

  Private Sub MyInitialize()
    MY_NAME = "CurrentOutputTrend"
  End Sub

  ''' <summary>
  ''' Takes every visible string from the translator. The x-axis label is chosen by TrendMode; a
  ''' mode matching neither case leaves the old x caption in place. The series name, the parent's
  ''' Text and the config control are touched only when they exist, so this can run before
  ''' CreateTrendStructure or before the control is hosted.
  ''' </summary>
  Public Overrides Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator)
    m_Translator = a_Translator
    m_MenuEntry = a_Translator.GetEntry("me_TrendGraphs")
    m_Caption = a_Translator.GetEntry("cpt_CurrentOutputTrend")
    CTrendControl1.YAxisCaption = a_Translator.GetEntry("lbl_CurrentOutput")
    Select Case CTrendControl1.TrendMode
      Case CTrendControl.e_TrendMode.etm_ShowBlockNumbers
        CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_BlockNo")
      Case CTrendControl.e_TrendMode.etm_ShowTimeStamps
        CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_TimeStamp")
    End Select

    If Not m_Trends.Trends Is Nothing Then
      m_Trends.Trends(0).Name = m_Translator.GetEntry("lbl_CurrentOutput")
    End If

    If Not Me.Parent Is Nothing Then
      Me.Parent.Text = m_Caption
    End If
    If Not m_ConfigControl Is Nothing Then
      m_ConfigControl.SetLanguage(m_Translator, m_Trends)
    End If

  End Sub

  ''' <summary>
  ''' Grows the series incrementally: only indexes from the previous length up to Count - 1 are read
  ''' from the container, so points already stored are never re-read. Example: 5 stored values and a
  ''' Count of 8 grow both arrays to 8 entries and fill indexes 5 to 7.
  ''' </summary>
  Public Overrides Sub UpdateControl()
    Dim i As Integer

    If CType(m_Trends.Trends(0).Values, Double()).Length < m_TrendContainer.Count() Then
      Dim PrevLength As Integer = (CType(m_Trends.Trends(0).Values, Double())).Length
      ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count() - 1)
      ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)

      For i = PrevLength To m_TrendContainer.Count() - 1
        m_Trends.Trends(0).Values(i) = m_TrendContainer.GetNumericalData(i).valCurrent
        m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
      Next i
    Else
      ' When the container has not grown, ReDim Preserve keeps or cuts the arrays to Count
      ' entries; a Count of 0 gives empty arrays.
      ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count() - 1)
      ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count() - 1)
    End If
    CTrendControl1.DrawTrend(m_Trends)
  End Sub

  ''' <summary>
  ''' Rebuilds the single series from scratch. ReDim without Preserve discards earlier data, and a
  ''' container with no records yields zero-length Values and TimeStamps arrays.
  ''' </summary>
  Protected Overrides Sub CreateTrendStructure()
    Dim i As Integer
    ReDim m_Trends.Trends(0)
    ReDim m_Trends.TimeStamps(m_TrendContainer.Count - 1)
    m_Trends.Trends(0).Name = "Current Output"
    m_Trends.Trends(0).Color = System.Drawing.Color.Blue
    ReDim m_Trends.Trends(0).Values(m_TrendContainer.Count() - 1)
    For i = 0 To m_TrendContainer.Count() - 1
      m_Trends.Trends(0).Values(i) = m_TrendContainer.GetNumericalData(i).valCurrent
      m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
    Next i
    ' The y-range is fixed at 0 to 24, whatever the data holds.
    m_Trends.YMin = 0
    m_Trends.YMax = 24
  End Sub

End Class
Public Class CConversionTrend
  Inherits PrFunc_ha45d001.CLvlDistTrend
  ''' <summary>
  ''' Display unit code used as the key into GetUnitText, GetNewUnitValue and GetVolumeValue. It is
  ''' refreshed from the newest configuration entry whenever the container has records, and stays 0
  ''' otherwise.
  ''' </summary>
  Private m_ConversionUnitCode As Integer = 0
  Private m_YAxisTranslation As String = ""
  Sub New()
    MyBase.New()
    MyInitialize()
  End Sub

  Private Sub MyInitialize()
    MY_NAME = "ConversionTrend"
  End Sub

  ''' <summary>
  ''' Maps display unit codes 0 to 16 to axis labels; any other code leaves the result as Nothing.
  ''' </summary>
  Private Function GetUnitText(ByVal a_UnitCode As Integer) As String
    Select Case a_UnitCode
      Case 0
        GetUnitText = "m3"
      Case 1
        GetUnitText = "l"
      Case 2
        GetUnitText = "US Gal"
      Case 3
        GetUnitText = "GB Gal"
      Case 4
        GetUnitText = "ft3"
      Case 5
        GetUnitText = "barrel"
      Case 6
        GetUnitText = "Kg"
      Case 7
        GetUnitText = "Ton"
      Case 8
        GetUnitText = "GB Ton"
      Case 9
        GetUnitText = "US Ton"
      Case 10
        GetUnitText = "m"
      Case 11
        GetUnitText = "cm"
      Case 12
        GetUnitText = "mm"
      Case 13
        GetUnitText = "in"
      Case 14
        GetUnitText = "ft"
      Case 15
        GetUnitText = "m3/h"
      Case 16
        GetUnitText = "ft3/h"
    End Select
  End Function

  ''' <summary>
  ''' Converts a stored value into the display unit by dividing by a per-code factor. The volume
  ''' codes treat the input as liters: code 0 divides by 1000 and code 2 by 3.7854118, so 3785.4118
  ''' becomes 1000. Codes 10 to 14 treat it as millimetres, for example code 13 divides by 25.4.
  ''' Unlisted codes return 0.
  ''' </summary>
  Private Function GetNewUnitValue(ByVal a_Value As Double, ByVal a_UnitCode As Integer) As Double
    Select Case a_UnitCode
      Case 0
        GetNewUnitValue = a_Value / 1000
      Case 1
        GetNewUnitValue = a_Value
      Case 2
        GetNewUnitValue = a_Value / 3.7854118
      Case 3
        GetNewUnitValue = a_Value / 4.54609
      Case 4
        GetNewUnitValue = a_Value / 28.3168466
      Case 5
        GetNewUnitValue = a_Value / 158.98284
      Case 6
        GetNewUnitValue = a_Value
      Case 7
        GetNewUnitValue = a_Value / 1000
      Case 8
        GetNewUnitValue = a_Value / 1016.0469
      Case 9
        GetNewUnitValue = a_Value / 907.18
      Case 10
        GetNewUnitValue = a_Value / 1000
      Case 11
        GetNewUnitValue = a_Value / 10
      Case 12
        GetNewUnitValue = a_Value
      Case 13
        GetNewUnitValue = a_Value / 25.4
      Case 14
        GetNewUnitValue = a_Value / 304.8
      Case 15
        GetNewUnitValue = a_Value / 1000
      Case 16
        GetNewUnitValue = a_Value / 28.3168466
    End Select
  End Function

  ''' <summary>
  ''' The y caption is built twice: first from the current field, then, if records exist, from the
  ''' DisplayVolumeUnit of the last configuration entry, so the label follows the newest device
  ''' setting.
  ''' </summary>
  Public Overrides Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator)
    m_Translator = a_Translator
    m_MenuEntry = a_Translator.GetEntry("me_TrendGraphs")
    m_Caption = a_Translator.GetEntry("cpt_ConversionTrend")
    m_YAxisTranslation = a_Translator.GetEntry("lbl_Conversion")
    CTrendControl1.YAxisCaption = m_YAxisTranslation + " [" + GetUnitText(m_ConversionUnitCode) + "]"
    Select Case CTrendControl1.TrendMode
      Case CTrendControl.e_TrendMode.etm_ShowBlockNumbers
        CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_BlockNo")
      Case CTrendControl.e_TrendMode.etm_ShowTimeStamps
        CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_TimeStamp")
    End Select
    If Not m_TrendContainer Is Nothing AndAlso m_TrendContainer.Count > 0 Then
      Dim newConfig() As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration
      m_ConversionUnitCode = newConfig(newConfig.Length - 1).DisplayVolumeUnit
      CTrendControl1.YAxisCaption = m_YAxisTranslation + " [" + GetUnitText(m_ConversionUnitCode) + "]"
    End If
    ' When series exist, this assumes there are two of them, as CreateTrendStructure in this class
    ' builds.
    If Not m_Trends.Trends Is Nothing Then
      m_Trends.Trends(0).Name = m_Translator.GetEntry("lbl_Conversion")
      m_Trends.Trends(1).Name = m_Translator.GetEntry("lbl_UllageConversion")
    End If
    If Not Me.Parent Is Nothing Then
      Me.Parent.Text = m_Caption
    End If
    If Not m_ConfigControl Is Nothing Then
      m_ConfigControl.SetLanguage(m_Translator, m_Trends)
    End If
  End Sub

  ''' <summary>
  ''' Scales a value given in the device's conversion unit code to liters by multiplying with a
  ''' per-code factor. Codes not listed return 0, which then makes YMax 0 in the callers.
  ''' </summary>
  Private Function GetVolumeValueInLiter(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
    Select Case a_unitCode
      Case 40
        GetVolumeValueInLiter = a_value * 3.785411784
      Case 41
        GetVolumeValueInLiter = a_value * 1
      Case 42
        GetVolumeValueInLiter = a_value * 4.54609
      Case 43
        GetVolumeValueInLiter = a_value * 1000
      Case 46
        GetVolumeValueInLiter = a_value * 158.98284
      Case 112
        GetVolumeValueInLiter = a_value * 28.3168466
      Case 44
        GetVolumeValueInLiter = a_value * 304.8
      Case 45
        GetVolumeValueInLiter = a_value * 1000
      Case 47
        GetVolumeValueInLiter = a_value * 25.4
      Case 48
        GetVolumeValueInLiter = a_value * 10
      Case 49
        GetVolumeValueInLiter = a_value * 1
      Case 19
        GetVolumeValueInLiter = a_value * 1000
      Case 130
        GetVolumeValueInLiter = a_value * 28.3168466
      Case 61
        GetVolumeValueInLiter = a_value * 1
      Case 62
        GetVolumeValueInLiter = a_value * 1000
      Case 65
        GetVolumeValueInLiter = a_value * 1016.0469
      Case 64
        GetVolumeValueInLiter = a_value * 907.18
    End Select
  End Function


  ''' <summary>
  ''' Works in the opposite direction from the liter table: it multiplies liters by reciprocal
  ''' factors for the same display codes as GetNewUnitValue. Example: 2000 with code 0 gives 2; 254
  ''' with code 13 gives 10.
  ''' </summary>
  Private Function GetVolumeValue(ByVal a_value As Double, ByVal a_OutputFormat As Integer) As Double
    '-> Returns the volume value (a_value is in liters) in the requested unit (outputFormat)

    Select Case a_OutputFormat
      Case 0
        GetVolumeValue = a_value * 0.001
      Case 1
        GetVolumeValue = a_value
      Case 2
        GetVolumeValue = a_value * 0.26417205124155846
      Case 3
        GetVolumeValue = a_value * 0.21996924829908776
      Case 4
        GetVolumeValue = a_value * 0.03531466671151158
      Case 5
        GetVolumeValue = a_value * 0.006292141618489835
      Case 6
        GetVolumeValue = a_value
      Case 7
        GetVolumeValue = a_value * 0.001
      Case 8
        GetVolumeValue = a_value * 0.0009842065361352905
      Case 9
        GetVolumeValue = a_value * 0.0011023170704821535
      Case 10
        GetVolumeValue = a_value * 0.001
      Case 11
        GetVolumeValue = a_value * 0.1
      Case 12
        GetVolumeValue = a_value
      Case 13
        GetVolumeValue = a_value * 0.03937007874015748
      Case 14
        GetVolumeValue = a_value * 0.0032808398950131233
      Case 15
        GetVolumeValue = a_value * 0.001
      Case 16
        GetVolumeValue = a_value * 0.03531466671151158
    End Select
  End Function

  ''' <summary>
  ''' Recomputes the axis range on every refresh. YMax is the volume of the conversion table's last
  ''' point, scaled from ConversionUnit to liters and then to the display unit; with fewer than two
  ''' points, 100 is used instead. Example: a last volume of 100 with a factor-1 unit and display
  ''' code 0 gives a YMax of 0.1. An empty container gives a fixed range of 0 to 10.
  ''' </summary>
  Public Overrides Sub UpdateControl()
    Dim i As Integer
    If m_TrendContainer.Count > 0 Then
      Dim curConfig() As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration
      m_ConversionUnitCode = curConfig(curConfig.Length - 1).DisplayVolumeUnit
      Dim curConversionUnitCode As CDeviceTrendStructures.SConversion = m_TrendContainer.Conversion
      Dim volumeValue As Double
      If curConversionUnitCode.PointsNum > 1 Then
        volumeValue = curConversionUnitCode.Volume(curConversionUnitCode.PointsNum - 1)
      Else : volumeValue = 100
      End If
      Dim volumeInLiters As Double = GetVolumeValueInLiter(volumeValue, curConfig(curConfig.Length - 1).ConversionUnit)
      CTrendControl1.YAxisCaption = m_YAxisTranslation + " [" + GetUnitText(m_ConversionUnitCode) + "]"
      m_Trends.YMax = GetVolumeValue(volumeInLiters, m_ConversionUnitCode)
      m_Trends.YMin = 0
    Else
      m_Trends.YMin = 0
      m_Trends.YMax = 10
    End If

    ' Both series are sized by the length of series 0, so they must always stay the same length.
    If (CType(m_Trends.Trends(0).Values, Double())).Length < m_TrendContainer.Count() Then
      Dim PrevLength As Integer = (CType(m_Trends.Trends(0).Values, Double())).Length
      ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count() - 1)
      ReDim Preserve m_Trends.Trends(1).Values(m_TrendContainer.Count() - 1)
      ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)

      Dim newConfig() As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration
      ' The unit is re-read before new points are converted, so only the appended points use the
      ' current unit; older points keep the unit they were converted with.
      m_ConversionUnitCode = newConfig(newConfig.Length - 1).DisplayVolumeUnit
      CTrendControl1.YAxisCaption = m_YAxisTranslation + " [" + GetUnitText(m_ConversionUnitCode) + "]"

      For i = PrevLength To m_TrendContainer.Count() - 1
        m_Trends.Trends(0).Values(i) = GetNewUnitValue(m_TrendContainer.GetNumericalData(i).valVolume, m_ConversionUnitCode)
        m_Trends.Trends(1).Values(i) = GetNewUnitValue(m_TrendContainer.GetNumericalData(i).valUllage, m_ConversionUnitCode)
        m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
      Next i
      ' When exactly one point existed before the growth, it is overwritten with the second
      ' point's values, so the first two points plot the same level.
      If PrevLength = 1 Then
        m_Trends.Trends(0).Values(0) = m_Trends.Trends(0).Values(1)
        m_Trends.Trends(1).Values(0) = m_Trends.Trends(1).Values(1)
      End If
    Else
      ' With no growth, all three arrays are kept at or cut to Count entries together, keeping
      ' them in step.
      ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count() - 1)
      ReDim Preserve m_Trends.Trends(1).Values(m_TrendContainer.Count() - 1)
      ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count() - 1)
    End If
    CTrendControl1.DrawTrend(m_Trends)
  End Sub

  ''' <summary>
  ''' The second ReDim replaces the first, leaving Trends with index 0 for volume (blue) and index 1
  ''' for ullage (red).
  ''' </summary>
  Protected Overrides Sub CreateTrendStructure()
    Dim i As Integer
    ReDim m_Trends.Trends(0)
    ReDim m_Trends.Trends(1)
    ReDim m_Trends.TimeStamps(m_TrendContainer.Count - 1)
    m_Trends.Trends(0).Name = "Conversion"
    m_Trends.Trends(0).Color = System.Drawing.Color.Blue
    ReDim m_Trends.Trends(0).Values(m_TrendContainer.Count() - 1)

    m_Trends.Trends(1).Name = "Ullage Conversion"
    m_Trends.Trends(1).Color = System.Drawing.Color.Red
    ReDim m_Trends.Trends(1).Values(m_TrendContainer.Count() - 1)
    ' Uses the same range calculation as UpdateControl, so a freshly built view and a refreshed
    ' one share one scale.
    If m_TrendContainer.Count > 0 Then
      Dim newConfig() As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration
      m_ConversionUnitCode = newConfig(newConfig.Length - 1).DisplayVolumeUnit
      Dim curConversionUnitCode As CDeviceTrendStructures.SConversion = m_TrendContainer.Conversion

      Dim volumeValue As Double
      If curConversionUnitCode.PointsNum > 1 Then
        volumeValue = curConversionUnitCode.Volume(curConversionUnitCode.PointsNum - 1)
      Else : volumeValue = 100
      End If
      Dim volumeInLiters As Double = GetVolumeValueInLiter(volumeValue, newConfig(newConfig.Length - 1).ConversionUnit)
      CTrendControl1.YAxisCaption = m_YAxisTranslation + " [" + GetUnitText(m_ConversionUnitCode) + "]"
      m_Trends.YMax = GetVolumeValue(volumeInLiters, m_ConversionUnitCode)
      m_Trends.YMin = 0
    Else
      m_Trends.YMin = 0
      m_Trends.YMax = 10
    End If
    CTrendControl1.YAxisCaption = m_YAxisTranslation + " [" + GetUnitText(m_ConversionUnitCode) + "]"

    ' Every stored record is converted with the single current unit code.
    For i = 0 To m_TrendContainer.Count() - 1
      m_Trends.Trends(0).Values(i) = GetNewUnitValue(m_TrendContainer.GetNumericalData(i).valVolume, m_ConversionUnitCode)
      m_Trends.Trends(1).Values(i) = GetNewUnitValue(m_TrendContainer.GetNumericalData(i).valUllage, m_ConversionUnitCode)
      m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
    Next i
  End Sub


End Class
