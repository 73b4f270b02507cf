' Shows the newest trend sample as six percentage bars with translated labels in a chart, for
' level, distance, volume, ullage, reflection and current output. SetTrendContainer stores the
' data source, and SetLanguage loads the caption and label templates and refreshes the chart once
' a container is present. UpdateControl reads the last numeric sample, the last configuration
' entry and the conversion table. It converts the configured limits to millimeters or liters,
' formats each value in the chosen display unit, and scales it to a percentage of its range.
' UpdateControl needs both calls done first, because it dereferences the container and calls
' Replace on the templates.
Imports JALDETO.GUI

Partial Public Class CMeasurementValues
    Implements IDeviceTrendControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MyInitialize()

    End Sub

#Region "New Interface"

    Public Event ScaleChanged As IDeviceTrendControl.ScaleChangedEventHandler Implements IDeviceTrendControl.ScaleChanged

    ''' <summary>
    ''' Filled by SetLanguage and returned by both Caption and MenuEntry, so both stay Nothing until
    ''' a translator has been set.
    ''' </summary>
    Private m_Caption As String
    Private m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator
    Private m_TrendContainer As IDeviceTrendContainer

    ''' <summary>
    ''' Equals the &amp;H2D code that GetLengthValueInMillimeters scales by 1000.
    ''' </summary>
    Private Const METER_UNIT_CODE As Integer = &H2D
    ''' <summary>
    ''' Lower limit, in percent, for every bar, so a value of zero or below still draws a small
    ''' visible bar.
    ''' </summary>
    Private Const MIN_VALUE As Double = 0.2

    ''' <summary>
    ''' Each template holds a {$VALUE} placeholder that UpdateControl replaces with the bracketed,
    ''' formatted value.
    ''' </summary>
    Private m_LevelTranslation As String
    Private m_DistanceTranslation As String
    Private m_VolumeTranslation As String
    Private m_UllageTranslation As String
    Private m_ReflectionTranslation As String
    Private m_CurrentOutputTranslation As String

    ''' <summary>
    ''' Fixed identifier returned by ControlName, independent of the language.
    ''' </summary>
    Private Const MY_NAME As String = "MeasurementValues"

    'private functions
    Private Sub MyInitialize()
        ' UpdateControl writes the timestamp of the shown sample into this header.
        C1Chart1.Header.Visible = True
    End Sub

    ''' <summary>
    ''' Treats a_value as millimeters, since format 2 prints it unscaled, and converts it to the
    ''' unit chosen by a_OutputFormat; an unknown format returns an empty string. The three-section
    ''' format strings cover positive, negative and zero values, for example 1500 with format 0
    ''' gives "1.5 m".
    ''' </summary>
    Private Function GetLengthValueString(ByVal a_value As Double, ByVal a_OutputFormat As Integer) As String
        Dim l_string As String = ""

        Select Case a_OutputFormat
            Case 0  '   meter
                l_string = (a_value * 0.001).ToString("0.###;-0.###;0.###") & " m"
            Case 1  'cm
                l_string = (a_value * 0.1).ToString("0.#;-0.#;0.#") & " cm"
            Case 2  'mm
                l_string = a_value.ToString("0;-0;0") & " mm"
            Case 3  'inch
                l_string = (a_value / 25.4).ToString("0.#;-0.#;0.#") & " inch"
            Case 4  'feet
                l_string = (a_value / 304.8).ToString("0.##;-0.##;0.##") & " ft"
            ' Splits inches into feet, inches and truncated sixteenths: 1000 mm gives 39.370
            ' inches, a remainder of 3.370 after whole feet, and a fraction of 0.370, which times
            ' 16 is 5.92 and truncates to 5, so the result is "3' 3'' 5/16''". The negative
            ' section of "0;0;0" has no minus sign, so a negative length prints unsigned.
            Case 5  'foot/inch/16
                Dim l_Inch As Double = a_value / 25.4
                Dim l_FullFeet As Double = l_Inch Mod 12
                Dim l_FullInch As Double = l_FullFeet Mod 1
                Dim l_Inch16 As Double = (l_FullInch * 16) Mod 1
                Dim l_RetFeet As Double = (l_Inch - l_FullFeet) / 12
                Dim l_RetInch As Double = (l_FullFeet - l_FullInch)
                Dim l_Ret16 As Double = (l_FullInch * 16) - l_Inch16

                Return l_RetFeet.ToString("0;0;0") + "' " + _
                       l_RetInch.ToString("0;0;0") + "'' " + _
                       l_Ret16.ToString("0;0;0") + "/16''"
            ' Same split with thirty-seconds: 1000 mm leaves 0.370 inch, and 0.370 times 32 is
            ' 11.84, which truncates to 11, giving "3' 3'' 11/32''".
            Case 6  'foot/inch/32
                Dim l_Inch As Double = a_value / 25.4
                Dim l_FullFeet As Double = l_Inch Mod 12
                Dim l_FullInch As Double = l_FullFeet Mod 1
                Dim l_Inch32 As Double = (l_FullInch * 32) Mod 1
                Dim l_RetFeet As Double = (l_Inch - l_FullFeet) / 12
                Dim l_RetInch As Double = (l_FullFeet - l_FullInch)
                Dim l_Ret32 As Double = (l_FullInch * 32) - l_Inch32

                Return l_RetFeet.ToString("0;0;0") + "' " + _
                       l_RetInch.ToString("0;0;0") + "'' " + _
                       l_Ret32.ToString("0;0;0") + "/32''"

        End Select
        Return l_string
    End Function

    ''' <summary>
    ''' Scales one base number by a_OutputFormat: formats 0 to 5 read it as liters, 6 to 9 as
    ''' kilograms, 10 to 14 as millimeters, and 15 and 16 as liters per hour. For example, 3785.41
    ''' with format 2 times 0.264172 gives "1000 US Gal". Every negative format section lacks a
    ''' minus sign, so negative values print unsigned, and an unknown format returns an empty
    ''' string.
    ''' </summary>
    Private Function GetVolumeValueString(ByVal a_value As Double, ByVal a_OutputFormat As Integer) As String
        Dim l_string As String = ""

        Select Case a_OutputFormat
            Case 0  'm3
                l_string = (a_value * 0.001).ToString("0.###;0.###;0.###") & " m3"
            Case 1
                l_string = a_value.ToString("0;0;0") & " l"
            Case 2
                l_string = (a_value * 0.26417205124155846).ToString("0.###;0.###;0.###") + " US Gal"
            Case 3
                l_string = (a_value * 0.21996924829908776).ToString("0.###;0.###;0.###") + " GB Gal"
            Case 4
                l_string = (a_value * 0.03531466671151158).ToString("0.##;0.##;0.##") + " ft3"
            Case 5
                l_string = (a_value * 0.006292141618489835).ToString("0.##;0.##;0.##") + " bbl"
            Case 6  'kg
                l_string = a_value.ToString("0;0;0") & " Kg"
            Case 7  't
                l_string = (a_value * 0.001).ToString("0.###;0.###;0.###") & " Ton"
            Case 8  'LT
                l_string = (a_value * 0.0009842065361352905).ToString("0.###;0.###;0.###") & " L Ton"
            Case 9  'ST
                l_string = (a_value * 0.0011023170704821535).ToString("0.###;0.###;0.###") & " S Ton"
            Case 10  'meter
                l_string = (a_value * 0.001).ToString("0.###;0.###;0.###") & " m"
            Case 11  'cm
                l_string = (a_value * 0.1).ToString("0.#;0.#;0.#") & " cm"
            Case 12  'mm
                l_string = (a_value).ToString("0;0;0") & " mm"
            Case 13  'inch
                l_string = (a_value * 0.03937007874015748).ToString("0.#;0.#;0.#") & " in"
            Case 14  'feet
                l_string = (a_value * 0.0032808398950131233).ToString("0.##;0.##;0.##") & " ft"
            Case 15  'm3/h
                l_string = (a_value * 0.001).ToString("0.###;0.###;0.###") & " m3/h"
            Case 16  'ft3/h
                l_string = (a_value * 0.03531466671151158).ToString("0.###;0.###;0.###") & " ft3/h"

        End Select
        Return l_string
    End Function

    ''' <summary>
    ''' Multiplies by a per-code factor; a code not listed leaves the function without Return, so it
    ''' yields the Double default 0.
    ''' </summary>
    Private Function GetLengthValueInMeters(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
        Select Case a_unitCode
            Case &H2C
                Return (a_value * 0.3048)
            Case &H2D
                Return (a_value * 0.001)
            Case &H2F
                Return (a_value * 0.0254)
            Case &H30
                Return (a_value * 0.1)
            Case &H31
                Return a_value
        End Select
    End Function

    ''' <summary>
    ''' Multiplies by a per-code factor, and any other code returns 0, the Double default.
    ''' </summary>
    Private Function GetVolumeValueInCubicMeters(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
        'return value in m3

        Select Case a_unitCode
            Case &H28
                Return (a_value * 0.001 * 0.003785411784)

            Case &H29
                Return a_value

            Case &H2A
                Return (a_value * 0.001 * 0.00454609)

            Case &H2B
                Return (a_value * 0.001)

            Case &H2E
                Return (a_value * 0.001 * 0.15898284)

            Case &H70
                Return (a_value * 0.001 * 0.02831684659)

        End Select
    End Function

    ''' <summary>
    ''' Returns millimeters for the configured length unit, for example code &amp;H2C with 10 gives
    ''' 3048. Any other code returns 0, and a zero tank height makes the level and distance
    ''' percentages divide by zero, which gives infinity or NaN for doubles.
    ''' </summary>
    Private Function GetLengthValueInMillimeters(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
        Select Case a_unitCode
            Case &H2C
                Return (a_value * 304.8)
            Case &H2D
                Return (a_value * 1000)
            Case &H2F
                Return (a_value * 25.4)
            Case &H30
                Return (a_value * 10)
            Case &H31
                Return (a_value * 1)
        End Select
    End Function

    ''' <summary>
    ''' Returns liters for the configuration's conversion unit, for example code &amp;H28 with 100
    ''' gives 378.54. It also accepts the length codes with the same factors as
    ''' GetLengthValueInMillimeters, plus a few further codes. An unlisted code returns 0.
    ''' </summary>
    Private Function GetVolumeValueInLiter(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double

        Select Case a_unitCode
            Case &H28
                Return (a_value * 3.785411784)
            Case &H29
                Return (a_value * 1)
            Case &H2A
                Return (a_value * 4.54609)
            Case &H2B
                Return (a_value * 1000)
            Case &H2E
                Return (a_value * 158.98284)
            Case &H70
                Return (a_value * 28.3168466)
            Case &H2C
                Return (a_value * 304.8)
            Case &H2D
                Return (a_value * 1000)
            Case &H2F
                Return (a_value * 25.4)
            Case &H30
                Return (a_value * 10)
            Case &H31
                Return (a_value * 1)
            Case &H13
                Return (a_value * 1000)
            Case &H82
                Return (a_value * 28.3168466)
            Case &H3D
                Return (a_value * 1)
            Case &H3E
                Return (a_value * 1000)
            Case &H41
                Return (a_value * 1016.0469)
            Case &H40
                Return (a_value * 907.18)
        End Select
    End Function

#End Region

#Region "IDeviceTrendControl"

    Public ReadOnly Property Caption() As String Implements IDeviceTrendControl.Caption
        Get
            Return m_Caption
        End Get
    End Property

    ''' <summary>
    ''' Disposes the hosting Parent, not only this control, and throws NullReferenceException if the
    ''' control has no parent yet.
    ''' </summary>
    Public Sub Close() Implements IDeviceTrendControl.Close
        Me.Parent.Dispose()
    End Sub

    Public ReadOnly Property ConfigControl() As System.Windows.Forms.UserControl Implements IDeviceTrendControl.ConfigControl
        Get
            ' Returning Nothing tells the host that this view has no configuration panel.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ControlName() As String Implements IDeviceTrendControl.ControlName
        Get
            Return MY_NAME
        End Get
    End Property

    Public ReadOnly Property MenuEntry() As String Implements IDeviceTrendControl.MenuEntry
        Get
            Return m_Caption
        End Get
    End Property

    ''' <summary>
    ''' Loads every translated string before the refresh at the end, because UpdateControl calls
    ''' Replace on the templates.
    ''' </summary>
    Public Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator) Implements IDeviceTrendControl.SetLanguage
        m_Translator = a_Translator

        m_Caption = m_Translator.GetEntry("cpt_MeasuredValues")

        m_LevelTranslation = m_Translator.GetEntry("mvv_LevelValue")
        m_DistanceTranslation = m_Translator.GetEntry("mvv_DistanceValue")
        m_VolumeTranslation = m_Translator.GetEntry("mvv_VolumeValue")
        m_UllageTranslation = m_Translator.GetEntry("mvv_UllageValue")
        m_ReflectionTranslation = m_Translator.GetEntry("mvv_Reflection")
        m_CurrentOutputTranslation = m_Translator.GetEntry("mvv_CurrentOutput")

        ' Parent is Nothing until the control is placed in a host, so the title is set only when a
        ' host exists.
        If Not (Me.Parent Is Nothing) Then
            Me.Parent.Text = m_Caption
        End If

        ' Skips the refresh until SetTrendContainer has run, because UpdateControl reads
        ' m_TrendContainer.Count without checking.
        If Not (m_TrendContainer Is Nothing) Then
            UpdateControl()
        End If

    End Sub

    Public Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer) Implements IDeviceTrendControl.SetTrendContainer
        m_TrendContainer = a_Container
    End Sub

    ''' <summary>
    ''' With an empty container the defaults stay, so every bar falls to MIN_VALUE (level 0 of 10,
    ''' current 4 mA gives 0 %), and the header keeps its previous text.
    ''' </summary>
    Public Sub UpdateControl() Implements IDeviceTrendControl.UpdateControl
        Dim l_level As Double = 0
        Dim l_levelMin As Double = 0
        Dim l_levelMax As Double = 10
        Dim l_displayUnitLevel As Integer = 0
        Dim l_levelPercent As Double

        Dim l_distance As Double = 0
        Dim l_distanceMin As Double = 0
        Dim l_distanceMax As Double = 10
        Dim l_displayUnitDistance As Integer = 0
        Dim l_distancePercent As Double

        Dim l_volume As Double = 0
        Dim l_volumeMin As Double = 0
        Dim l_volumeMax As Double = 100
        Dim l_displayUnitVolume As Integer = 0
        Dim l_volumePercent As Double

        Dim l_ullage As Double = 0
        Dim l_ullageMin As Double = 0
        Dim l_ullageMax As Double = 100
        Dim l_displayUnitUllage As Integer = 0
        Dim l_ullagePercent As Double

        Dim l_reflection As Double = 0      'used as '%'
        Dim l_reflectionPercent As Double

        Dim l_currentOutput As Double = 4          'mA
        Dim l_currentOutputPercent As Double

        ' Takes the newest sample at index Count - 1 and the newest configuration entry, and an
        ' empty Configuration array would throw IndexOutOfRangeException.
        If m_TrendContainer.Count > 0 Then
            'use last values
            Dim l_actValues As CDeviceTrendStructures.SNumericalData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)
            Dim l_actConfig As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration(m_TrendContainer.Configuration.Length - 1)
            Dim l_actConversion As CDeviceTrendStructures.SConversion = m_TrendContainer.Conversion
            Dim l_actVolume As Double
            ' The last conversion point's volume is the upper bound of both the volume and ullage
            ' bars. With fewer than two points it is 0, and the percentages then divide by zero.
            If l_actConversion.PointsNum > 1 Then
                l_actVolume = l_actConversion.Volume(l_actConversion.PointsNum - 1)
            Else
                l_actVolume = 0
            End If

            C1Chart1.Header.Text = Convert.ToString(m_TrendContainer.GetTimeStamp(m_TrendContainer.Count - 1))

            l_level = l_actValues.valLevel
            l_levelMin = 0
            ' The level bar runs from 0 to the tank height converted to millimeters, so valLevel
            ' is compared in millimeters.
            l_levelMax = GetLengthValueInMillimeters(l_actConfig.TankHeight, l_actConfig.LengthUnit)
            l_displayUnitLevel = l_actConfig.DisplayLengthUnit

            l_distance = l_actValues.valDistance
            ' The distance bar starts at the blocking distance: with a blocking distance of 300
            ' mm, a height of 3000 mm and a distance of 1650 mm, (1350 * 100) / 2700 gives 50 %.
            l_distanceMin = GetLengthValueInMillimeters(l_actConfig.BlockingDistance, l_actConfig.LengthUnit)
            l_distanceMax = GetLengthValueInMillimeters(l_actConfig.TankHeight, l_actConfig.LengthUnit)
            l_displayUnitDistance = l_actConfig.DisplayLengthUnit

            l_volume = l_actValues.valVolume
            l_volumeMin = 0
            ' Volume and ullage share the same limits and the same display unit.
            l_volumeMax = GetVolumeValueInLiter(l_actVolume, l_actConfig.ConversionUnit)
            l_displayUnitVolume = l_actConfig.DisplayVolumeUnit

            l_ullage = l_actValues.valUllage
            l_ullageMin = 0
            l_ullageMax = GetVolumeValueInLiter(l_actVolume, l_actConfig.ConversionUnit)
            l_displayUnitUllage = l_actConfig.DisplayVolumeUnit

            l_reflection = l_actValues.valReflection

            l_currentOutput = l_actValues.valCurrent

        End If

        ' Labels 0 to 5 and points Y(0) to Y(5) follow one fixed order (level, distance, volume,
        ' ullage, reflection, current), so the chart must have at least six labels and six points.
        C1Chart1.ChartLabels.LabelsCollection(0).Text = m_LevelTranslation.Replace("{$VALUE}", "[" & GetLengthValueString(l_level, l_displayUnitLevel) & "]")
        ' For example, a level of 1500 mm in a 3000 mm tank gives 50.
        l_levelPercent = ((l_level - l_levelMin) * 100) / (l_levelMax - l_levelMin)
        ' Written as Not (x < MIN_VALUE), so a NaN from a zero-width range passes and is drawn as
        ' NaN instead of being clamped. No upper cap exists, so values above 100 % pass through.
        If Not (l_levelPercent < MIN_VALUE) Then
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(0) = l_levelPercent
        Else
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(0) = MIN_VALUE
        End If

        C1Chart1.ChartLabels.LabelsCollection(1).Text = m_DistanceTranslation.Replace("{$VALUE}", "[" & GetLengthValueString(l_distance, l_displayUnitDistance) & "]")
        l_distancePercent = ((l_distance - l_distanceMin) * 100) / (l_distanceMax - l_distanceMin)
        If Not (l_distancePercent < MIN_VALUE) Then
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(1) = l_distancePercent
        Else
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(1) = MIN_VALUE
        End If

        C1Chart1.ChartLabels.LabelsCollection(2).Text = m_VolumeTranslation.Replace("{$VALUE}", "[" & GetVolumeValueString(l_volume, l_displayUnitVolume) & "]")
        l_volumePercent = ((l_volume - l_volumeMin) * 100) / (l_volumeMax - l_volumeMin)
        If Not (l_volumePercent < MIN_VALUE) Then
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(2) = l_volumePercent
        Else
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(2) = MIN_VALUE
        End If


        C1Chart1.ChartLabels.LabelsCollection(3).Text = m_UllageTranslation.Replace("{$VALUE}", "[" & GetVolumeValueString(l_ullage, l_displayUnitUllage) & "]")
        l_ullagePercent = ((l_ullage - l_ullageMin) * 100) / (l_ullageMax - l_ullageMin)
        If Not (l_ullagePercent < MIN_VALUE) Then
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(3) = l_ullagePercent
        Else
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(3) = MIN_VALUE
        End If

        ' Reflection already arrives as a percentage, so it is drawn directly without a range
        ' conversion.
        C1Chart1.ChartLabels.LabelsCollection(4).Text = m_ReflectionTranslation.Replace("{$VALUE}", "[" & l_reflection.ToString("0.###;0.###;0.###") & " %]")
        l_reflectionPercent = l_reflection
        If Not (l_reflectionPercent < MIN_VALUE) Then
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(4) = l_reflectionPercent
        Else
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(4) = MIN_VALUE
        End If

        C1Chart1.ChartLabels.LabelsCollection(5).Text = m_CurrentOutputTranslation.Replace("{$VALUE}", "[" & l_currentOutput.ToString("0.##;0.##;0.##") & " mA]")
        ' Maps 4 to 20 mA onto 0 to 100 %: 12 mA gives 50 %, and 3.8 mA gives -1.25 %, which is
        ' raised to MIN_VALUE.
        l_currentOutputPercent = ((l_currentOutput - 4) * 100) / (20 - 4)
        If Not (l_currentOutputPercent < MIN_VALUE) Then
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(5) = l_currentOutputPercent
        Else
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(5) = MIN_VALUE
        End If
    End Sub

    ''' <summary>
    ''' Left empty, so calling it has no effect on the chart.
    ''' </summary>
    Public Sub UpdateControlSettings() Implements IDeviceTrendControl.UpdateControlSettings
    End Sub

#End Region

End Class
