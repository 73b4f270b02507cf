''' <summary>
''' Turns the status registers of every logged device sample into per-flag True/False rows and hands
''' them to the embedded error trend area for drawing. SetTrendContainer stores the sample source
''' and rebuilds all rows with CreateErrorTrendStructure. Later UpdateControl calls extend the rows
''' through SetNewValues for samples added since, then redraw. Every row and the TimeStamps array in
''' m_ErrorTrends share one index per sample, and a row's slot is its eErrorTrend value. SetLanguage
''' swaps the caption, menu entry and flag names through the translator. Scrolling or scaling in the
''' area is passed on as a ScaleChanged event carrying the container's axis settings.
''' </summary>
Public Class CErrorTrend
    Implements IDeviceTrendControl

    ''' <summary>
    ''' Returned by ControlName. Unlike Caption, SetLanguage never replaces it, so it stays the same
    ''' in every language.
    ''' </summary>
    Private Const MY_NAME As String = "ErrorTrend"

    ''' <summary>
    ''' English default shown until SetLanguage replaces it with the translated cpt_ErrorTrend
    ''' entry.
    ''' </summary>
    Private m_Caption As String = "Error Trend"
    ''' <summary>
    ''' English default until SetLanguage replaces it with the translated me_TrendGraphs entry.
    ''' </summary>
    Private m_MenuEntry As String = "Trend Graphs"

    ''' <summary>
    ''' Stays Nothing until SetLanguage runs. It is kept afterwards so that SetTrendContainer can
    ''' translate the flag names again once it has rebuilt them.
    ''' </summary>
    Private m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator
    ''' <summary>
    ''' Source of samples, time stamps and x-axis settings. UpdateControl, UpdateControlSettings and
    ''' the scale handler read it without a check, so SetTrendContainer must run before any of them.
    ''' </summary>
    Private m_TrendContainer As IDeviceTrendContainer  'hold reference to trend container to access settings
    ''' <summary>
    ''' Holds one row per eErrorTrend value, each with a display name, a flag type and one Boolean
    ''' per sample, plus TimeStamps. Values(i) of every row and TimeStamps(i) describe the same
    ''' sample i of the container.
    ''' </summary>
    Private m_ErrorTrends As IErrorTrend.st_ErrorTrendCollection

    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent because it configures CErrorTrendArea1, which the
        ' designer code must have created first.
        MyInitialize()
    End Sub

    Private Sub MyInitialize()
        ' Starts with block numbers on the x axis. UpdateControl and UpdateControlSettings switch
        ' to time when the container's ShowTimeStamps is set.
        CErrorTrendArea1.setMode(MConst.eAxisMode.eam_Blocknumber)
        CErrorTrendArea1.BlockAlign = MConst.eBlockAlign.eba_AlignNumbersMiddle
    End Sub

    ''' <summary>
    ''' Rebuilds every row from scratch. It sets each flag's English name and type, then, if the
    ''' container holds samples, sizes all arrays to the sample count and decodes every sample.
    ''' Earlier names, translations and values are all discarded, which is why SetTrendContainer
    ''' translates again afterwards.
    ''' </summary>
    Private Sub CreateErrorTrendStructure()
        Dim i As Integer
        ' Receives one sample per loop pass. Its register fields are read through their string
        ' form below.
        Dim oTemp As CDeviceTrendStructures.SNumericalData

        ' An upper bound of LAST - 1 gives exactly LAST rows, indexes 0 to LAST - 1, so every
        ' eErrorTrend value used below must be lower than LAST. The new rows start without Values
        ' arrays.
        ReDim m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LAST - 1)

        'define respective colors and text
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.HWERROR).Name = "Hardware error"
        ' The Type set with each name places the flag among error, maintenance warning,
        ' out-of-range warning or status info. SetLanguage later changes only the names, never
        ' these types.
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.HWERROR).Type = MConst.eFlagType.eft_Error

        ' These name texts are only English defaults. After translation the displayed text comes
        ' from the flg_ keys looked up in SetLanguage.
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOSTIN_TANKBOTTOMINFO).Name = "Peak Lost in Tank Bottom"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOSTIN_TANKBOTTOMINFO).Type = MConst.eFlagType.eft_Status_Info

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADSPECTRUMQUALITY_INFO).Name = "Spectrum Quality Bad"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADSPECTRUMQUALITY_INFO).Type = MConst.eFlagType.eft_Status_Info

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADMEASUREMENTQUALITY_WARNING).Name = "Bad Measurement Quality warning"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADMEASUREMENTQUALITY_WARNING).Type = MConst.eFlagType.eft_Warning_Maintenance

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILL_WARNING).Name = "Overfill warning"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILL_WARNING).Type = MConst.eFlagType.eft_Warning_OOR

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_WARNING).Name = "Peak lost warning"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_WARNING).Type = MConst.eFlagType.eft_Warning_OOR

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.EMPTYSPECTRUM_WARNING).Name = "Empty spectrum Invalid warning"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.EMPTYSPECTRUM_WARNING).Type = MConst.eFlagType.eft_Warning_Maintenance

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALWEAK_WARNING).Name = "Signal weak warning"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALWEAK_WARNING).Type = MConst.eFlagType.eft_Warning_Maintenance

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALSTRONG_WARNING).Name = "Signal strong warning"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALSTRONG_WARNING).Type = MConst.eFlagType.eft_Warning_Maintenance

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_ERROR).Name = "Peak lost (level lost) error"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILLED_ERROR).Name = "Overfill error"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILLED_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOSIGNAL_ERROR).Name = "Sensor no signal"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOSIGNAL_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOTCOMPATIBLE_ERROR).Name = "Sensor not compatible"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOTCOMPATIBLE_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_ERROR).Name = "temperature out of range"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.INTERNALCOMMUNICATION_ERROR).Name = "Internal Communication error"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.INTERNALCOMMUNICATION_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORVOLTAGE_ERROR).Name = "sensor voltage error"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORVOLTAGE_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERVOLTAGE_ERROR).Name = "Converter Voltage error"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERVOLTAGE_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.MIRCOWAVE_ERROR).Name = "Sensor microwave error"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.MIRCOWAVE_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CAPACITANCEDRIFT_ERROR).Name = "Current Output drift"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CAPACITANCEDRIFT_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORROMERROR_ERROR).Name = "Sensor ROM error"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORROMERROR_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORRAM_ERROR).Name = "Sensor RAM Error"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORRAM_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSOREEPROM_ERROR).Name = "Sensor EEPROM Error"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSOREEPROM_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERROM_ERROR).Name = "Converter ROM Error"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERROM_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERRAM_ERROR).Name = "Converter RAM Error"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERRAM_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTEREEPROM_ERROR).Name = "Converter EEPROM Error"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTEREEPROM_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORPROCESSINGFAILURE_ERROR).Name = "Sensor Processing Failure"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORPROCESSINGFAILURE_ERROR).Type = MConst.eFlagType.eft_Error

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREBELOWM35degC_WARNING).Name = "Temperature Below -35°C"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREBELOWM35degC_WARNING).Type = MConst.eFlagType.eft_Warning_Maintenance

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREABOVE75degC_WARNING).Name = "Temperature Above +75°C"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREABOVE75degC_WARNING).Type = MConst.eFlagType.eft_Warning_Maintenance

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_WARNING).Name = "Temperature Out of Range"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_WARNING).Type = MConst.eFlagType.eft_Warning_OOR

        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LOCALOPERATION_INFO).Name = "Local Operation"
        m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LOCALOPERATION_INFO).Type = MConst.eFlagType.eft_Status_Info

        ' With an empty container no Values arrays are allocated and TimeStamps is left as it was.
        ' The UpdateControl call that follows in SetTrendContainer then sizes all of them to zero
        ' length through SetNewValues.
        If m_TrendContainer.Count > 0 Then
            ' An upper bound of Count - 1 gives one time stamp per sample; for example, Count 5
            ' gives indexes 0 to 4.
            ReDim m_ErrorTrends.TimeStamps(m_TrendContainer.Count - 1)

            ' Every row gets a Values array of the same length as TimeStamps, which keeps the
            ' per-sample index valid in all rows.
            For j = 0 To m_ErrorTrends.ErrorTrends.Length - 1
                ReDim m_ErrorTrends.ErrorTrends(j).Values(m_TrendContainer.Count - 1)
            Next

            ' Decodes each sample on its own. The same register-to-flag mapping is repeated in
            ' SetNewValues, so a changed bit or a new flag must be made in both places. Otherwise
            ' rows built here and rows appended later would disagree.
            For i = 0 To m_TrendContainer.Count - 1
                ' Sample and time stamp are fetched with the same index i, so TimeStamps(i) is the
                ' time of the registers decoded into each Values(i).
                oTemp = m_TrendContainer.GetNumericalData(i)
                m_ErrorTrends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)

                'hw error: 2. HardwareStatus = Hardware status register, 4. VoltageStatus = Voltage status register, 5. PeakErrorStatus = Peak error status register
                If Int32.Parse(oTemp.HardwareStatus.ToString()) <> 0 Or Int32.Parse(oTemp.VoltageStatus.ToString()) <> 0 Or Int32.Parse(oTemp.PeakErrorStatus.ToString()) <> 0 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.HWERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.HWERROR).Values(i) = False
                End If

                'surface low: 7. InfoStatus = Info status register
                If (Int32.Parse(oTemp.InfoStatus.ToString()) And 4) = 4 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOSTIN_TANKBOTTOMINFO).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOSTIN_TANKBOTTOMINFO).Values(i) = False
                End If

                'surface low: 7. InfoStatus = Info status register
                If (Int32.Parse(oTemp.InfoStatus.ToString()) And 2) = 2 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADSPECTRUMQUALITY_INFO).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADSPECTRUMQUALITY_INFO).Values(i) = False
                End If

                'bad measurement quality warning: 3. MeasureStatus = Measurement status register, bit 5 (0x20)	Flag A
                If (Int32.Parse(oTemp.MeasureStatus.ToString()) And 32) = 32 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADMEASUREMENTQUALITY_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADMEASUREMENTQUALITY_WARNING).Values(i) = False
                End If

                'surface low: 8. AdditionalWarningStatus = Additional warning status register, 16 (0x10) A010, 17 (0x11) Overfill warning
                If (Int32.Parse(oTemp.AdditionalWarningStatus.ToString()) And 16) = 16 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILL_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILL_WARNING).Values(i) = False
                End If
                'surface low: 8. AdditionalWarningStatus = Additional warning status register, 8 (0x08) A008, 9 (0x09) Tank bottom warning
                If (Int32.Parse(oTemp.AdditionalWarningStatus.ToString()) And 8) = 8 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_WARNING).Values(i) = False
                End If

                'surface low: 3. MeasureStatus = Measurement status register, bit 2 (0x04)	Flag C
                If (Int32.Parse(oTemp.MeasureStatus.ToString()) And 4) = 4 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.EMPTYSPECTRUM_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.EMPTYSPECTRUM_WARNING).Values(i) = False
                End If
                ' Weak (bit 8) and strong (bit 16) are separate bits. A register value with both
                ' set, such as 24, marks both flags True for the same sample.
                If (Int32.Parse(oTemp.MeasureStatus.ToString()) And 8) = 8 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALWEAK_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALWEAK_WARNING).Values(i) = False
                End If
                ' MeasureStatus 16 sets signal strong and leaves signal weak False.
                If (Int32.Parse(oTemp.MeasureStatus.ToString()) And 16) = 16 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALSTRONG_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALSTRONG_WARNING).Values(i) = False
                End If

                'surface low: 5. PeakErrorStatus = Peak error status register
                If (Int32.Parse(oTemp.PeakErrorStatus.ToString()) And 1) = 1 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_ERROR).Values(i) = False
                End If

                ' PeakErrorStatus 2 alone sets overfilled error and leaves level lost error False.
                If (Int32.Parse(oTemp.PeakErrorStatus.ToString()) And 2) = 2 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILLED_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILLED_ERROR).Values(i) = False
                End If

                'hw error: 4. VoltageStatus = Voltage status register
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 32) = 32 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOSIGNAL_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOSIGNAL_ERROR).Values(i) = False
                End If
                ' VoltageStatus 16 sets only sensor not compatible among these rows.
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 16) = 16 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOTCOMPATIBLE_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOTCOMPATIBLE_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 8) = 8 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 4) = 4 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.INTERNALCOMMUNICATION_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.INTERNALCOMMUNICATION_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 2) = 2 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORVOLTAGE_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORVOLTAGE_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 1) = 1 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERVOLTAGE_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERVOLTAGE_ERROR).Values(i) = False
                End If

                'hw error: 2. HardwareStatus = Hardware status register
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 128) = 128 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.MIRCOWAVE_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.MIRCOWAVE_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 64) = 64 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CAPACITANCEDRIFT_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CAPACITANCEDRIFT_ERROR).Values(i) = False
                End If
                ' HardwareStatus 48 (32 + 16) sets sensor ROM and sensor RAM error.
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 32) = 32 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORROMERROR_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORROMERROR_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 16) = 16 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORRAM_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORRAM_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 8) = 8 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSOREEPROM_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSOREEPROM_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 4) = 4 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERROM_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERROM_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 2) = 2 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERRAM_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERRAM_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 1) = 1 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTEREEPROM_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTEREEPROM_ERROR).Values(i) = False
                End If
                ' Placed after the hardware bits, but it reads VoltageStatus bit 64, not
                ' HardwareStatus.
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 64) = 64 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORPROCESSINGFAILURE_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORPROCESSINGFAILURE_ERROR).Values(i) = False
                End If
                ' Bits 64 and 128 of MeasureStatus carry the two temperature limit warnings.
                ' MeasureStatus 192 would set both for the same sample.
                If (Int32.Parse(oTemp.MeasureStatus.ToString()) And 64) = 64 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREBELOWM35degC_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREBELOWM35degC_WARNING).Values(i) = False
                End If
                If (Int32.Parse(oTemp.MeasureStatus.ToString()) And 128) = 128 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREABOVE75degC_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREABOVE75degC_WARNING).Values(i) = False
                End If
                ' Bit 4 of AdditionalWarningStatus feeds the out-of-range temperature warning,
                ' which is separate from the VoltageStatus bit 8 used for the temperature out of
                ' range error.
                If (Int32.Parse(oTemp.AdditionalWarningStatus.ToString()) And 4) = 4 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_WARNING).Values(i) = False
                End If
                ' AdditionalWarningStatus 32 sets local operation, a status info row, without
                ' touching the warning rows above.
                If (Int32.Parse(oTemp.AdditionalWarningStatus.ToString()) And 32) = 32 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LOCALOPERATION_INFO).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LOCALOPERATION_INFO).Values(i) = False
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Brings the rows up to the container's current sample count without recalculating samples
    ''' already decoded. When the container has grown, the arrays are enlarged with Preserve and
    ''' only the new indexes are decoded; otherwise they are trimmed or kept at the container's
    ''' count. For example, with 10 stored and 13 in the container, indexes 10 to 12 are decoded and
    ''' 0 to 9 kept; with 10 stored and 8 in the container, the arrays are cut to 8 and nothing is
    ''' decoded.
    ''' </summary>
    Private Sub SetNewValues()
        Dim NewStart As Int32 = 0, DatasetCount As Int32, oTemp As CDeviceTrendStructures.SNumericalData
        ' The length of TimeStamps counts the samples already converted; it is 0 when TimeStamps
        ' was never allocated. The rows are taken to have the same length because every path sizes
        ' them together.
        If m_ErrorTrends.TimeStamps IsNot Nothing Then NewStart = m_ErrorTrends.TimeStamps.Length

        If m_TrendContainer.Count > NewStart Then
            ' The loop starts at the old length, so the first new sample index equals the number
            ' of samples already held.
            DatasetCount = m_ErrorTrends.TimeStamps.Length

            ' Preserve keeps the existing time stamps. The new slots hold the element type's
            ' default until the loop fills them.
            ReDim Preserve m_ErrorTrends.TimeStamps(m_TrendContainer.Count - 1)

            For j = 0 To m_ErrorTrends.ErrorTrends.Length - 1
                ' Each row grows to the same length as TimeStamps, so the shared index stays
                ' valid.
                ReDim Preserve m_ErrorTrends.ErrorTrends(j).Values(m_TrendContainer.Count - 1)
            Next

            ' Decodes only indexes not yet present. An earlier index whose registers changed in
            ' the container is not read again here; only a full rebuild through SetTrendContainer
            ' picks that up.
            For i = DatasetCount To m_TrendContainer.Count - 1
                oTemp = m_TrendContainer.GetNumericalData(i)
                m_ErrorTrends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
                'hw error: 2. HardwareStatus = Hardware status register, 4. VoltageStatus = Voltage status register, 5. PeakErrorStatus = Peak error status register
                If Int32.Parse(oTemp.HardwareStatus.ToString()) <> 0 Or Int32.Parse(oTemp.VoltageStatus.ToString()) <> 0 Or Int32.Parse(oTemp.PeakErrorStatus.ToString()) <> 0 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.HWERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.HWERROR).Values(i) = False
                End If

                'surface low: 7. InfoStatus = Info status register
                If (Int32.Parse(oTemp.InfoStatus.ToString()) And 4) = 4 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOSTIN_TANKBOTTOMINFO).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOSTIN_TANKBOTTOMINFO).Values(i) = False
                End If

                'surface low: 7. InfoStatus = Info status register
                If (Int32.Parse(oTemp.InfoStatus.ToString()) And 2) = 2 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADSPECTRUMQUALITY_INFO).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADSPECTRUMQUALITY_INFO).Values(i) = False
                End If

                'bad measurement quality warning: 3. MeasureStatus = Measurement status register, bit 5 (0x20)	Flag A
                If (Int32.Parse(oTemp.MeasureStatus.ToString()) And 32) = 32 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADMEASUREMENTQUALITY_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADMEASUREMENTQUALITY_WARNING).Values(i) = False
                End If

                'surface low: 8. AdditionalWarningStatus = Additional warning status register, 16 (0x10) A010, 17 (0x11) Overfill warning
                If (Int32.Parse(oTemp.AdditionalWarningStatus.ToString()) And 16) = 16 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILL_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILL_WARNING).Values(i) = False
                End If
                'surface low: 8. AdditionalWarningStatus = Additional warning status register, 8 (0x08) A008, 9 (0x09) Tank bottom warning
                If (Int32.Parse(oTemp.AdditionalWarningStatus.ToString()) And 8) = 8 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_WARNING).Values(i) = False
                End If

                'surface low: 3. MeasureStatus = Measurement status register, bit 2 (0x04)	Flag C
                If (Int32.Parse(oTemp.MeasureStatus.ToString()) And 4) = 4 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.EMPTYSPECTRUM_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.EMPTYSPECTRUM_WARNING).Values(i) = False
                End If
                If (Int32.Parse(oTemp.MeasureStatus.ToString()) And 8) = 8 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALWEAK_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALWEAK_WARNING).Values(i) = False
                End If
                If (Int32.Parse(oTemp.MeasureStatus.ToString()) And 16) = 16 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALSTRONG_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALSTRONG_WARNING).Values(i) = False
                End If

                'surface low: 5. PeakErrorStatus = Peak error status register
                If (Int32.Parse(oTemp.PeakErrorStatus.ToString()) And 1) = 1 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_ERROR).Values(i) = False
                End If

                If (Int32.Parse(oTemp.PeakErrorStatus.ToString()) And 2) = 2 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILLED_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILLED_ERROR).Values(i) = False
                End If

                'hw error: 4. VoltageStatus = Voltage status register
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 32) = 32 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOSIGNAL_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOSIGNAL_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 16) = 16 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOTCOMPATIBLE_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOTCOMPATIBLE_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 8) = 8 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 4) = 4 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.INTERNALCOMMUNICATION_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.INTERNALCOMMUNICATION_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 2) = 2 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORVOLTAGE_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORVOLTAGE_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 1) = 1 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERVOLTAGE_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERVOLTAGE_ERROR).Values(i) = False
                End If

                'hw error: 2. HardwareStatus = Hardware status register
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 128) = 128 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.MIRCOWAVE_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.MIRCOWAVE_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 64) = 64 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CAPACITANCEDRIFT_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CAPACITANCEDRIFT_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 32) = 32 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORROMERROR_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORROMERROR_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 16) = 16 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORRAM_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORRAM_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 8) = 8 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSOREEPROM_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSOREEPROM_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 4) = 4 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERROM_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERROM_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 2) = 2 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERRAM_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERRAM_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.HardwareStatus.ToString()) And 1) = 1 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTEREEPROM_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTEREEPROM_ERROR).Values(i) = False
                End If
                ' Reads VoltageStatus bit 64, as the rebuild does.
                If (Int32.Parse(oTemp.VoltageStatus.ToString()) And 64) = 64 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORPROCESSINGFAILURE_ERROR).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORPROCESSINGFAILURE_ERROR).Values(i) = False
                End If
                If (Int32.Parse(oTemp.MeasureStatus.ToString()) And 64) = 64 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREBELOWM35degC_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREBELOWM35degC_WARNING).Values(i) = False
                End If
                If (Int32.Parse(oTemp.MeasureStatus.ToString()) And 128) = 128 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREABOVE75degC_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREABOVE75degC_WARNING).Values(i) = False
                End If
                If (Int32.Parse(oTemp.AdditionalWarningStatus.ToString()) And 4) = 4 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_WARNING).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_WARNING).Values(i) = False
                End If
                ' AdditionalWarningStatus bit 32, the same local operation bit as in the rebuild.
                If (Int32.Parse(oTemp.AdditionalWarningStatus.ToString()) And 32) = 32 Then
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LOCALOPERATION_INFO).Values(i) = True
                Else
                    m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LOCALOPERATION_INFO).Values(i) = False
                End If

            Next
        Else
            ' Reached when the container holds no more samples than are stored. With equal counts
            ' the arrays keep their size and content, and with fewer, Preserve drops the trailing
            ' samples. With Count 0 the upper bound -1 leaves empty arrays. No sample is decoded
            ' in this branch.
            ReDim Preserve m_ErrorTrends.TimeStamps(m_TrendContainer.Count - 1)
            ' Rows are trimmed to the same length as TimeStamps so that every row still matches
            ' it. A row with no Values array yet gets a new one of that length.
            For j = 0 To m_ErrorTrends.ErrorTrends.Length - 1
                ReDim Preserve m_ErrorTrends.ErrorTrends(j).Values(m_TrendContainer.Count - 1)
            Next
        End If
    End Sub

#Region " Interface Implementation "

    ''' <summary>
    ''' Returns the English default until SetLanguage stores the translated text.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements IDeviceTrendControl.Caption
        Get
            Return m_Caption
        End Get
    End Property

    ''' <summary>
    ''' The body is empty, so closing releases nothing and leaves the stored container and rows in
    ''' place.
    ''' </summary>
    Public Sub Close() Implements IDeviceTrendControl.Close

    End Sub

    ''' <summary>
    ''' Always Nothing, so this trend view supplies no configuration control.
    ''' </summary>
    Public ReadOnly Property ConfigControl() As System.Windows.Forms.UserControl Implements IDeviceTrendControl.ConfigControl
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Fixed identifier from MY_NAME, the same whatever language is set.
    ''' </summary>
    Public ReadOnly Property ControlName() As String Implements IDeviceTrendControl.ControlName
        Get
            Return MY_NAME
        End Get
    End Property

    ''' <summary>
    ''' Returns m_MenuEntry: the English default until SetLanguage stores the translated
    ''' me_TrendGraphs entry.
    ''' </summary>
    Public ReadOnly Property MenuEntry() As String Implements IDeviceTrendControl.MenuEntry
        Get
            Return m_MenuEntry
        End Get
    End Property

    ''' <summary>
    ''' Stores the translator and then fetches translated texts by key. a_Translator is used without
    ''' a check, so Nothing fails at the first GetEntry call.
    ''' </summary>
    Public Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator) Implements IDeviceTrendControl.SetLanguage
        m_Translator = a_Translator
        m_Caption = m_Translator.GetEntry("cpt_ErrorTrend")
        m_MenuEntry = m_Translator.GetEntry("me_TrendGraphs")
        CErrorTrendArea1.SetLanguage(m_Translator)

        ' Flag names are translated only once the structure exists, that is after
        ' SetTrendContainer. Called earlier, only caption, menu entry and the area change, and
        ' SetTrendContainer applies the stored translator to the flag names afterwards.
        If m_ErrorTrends.ErrorTrends IsNot Nothing Then
            ' Each row's translation key is fixed here, while the Type of every row stays as
            ' CreateErrorTrendStructure set it.
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.HWERROR).Name = m_Translator.GetEntry("flg_HWError")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOSTIN_TANKBOTTOMINFO).Name = m_Translator.GetEntry("flg_PeakLostInTankBottomInfo")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADSPECTRUMQUALITY_INFO).Name = m_Translator.GetEntry("flg_SpectrumQualityBadInfo")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.BADMEASUREMENTQUALITY_WARNING).Name = m_Translator.GetEntry("flg_BadMeasurementQuality")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILL_WARNING).Name = m_Translator.GetEntry("flg_TankOverfilledWarning")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_WARNING).Name = m_Translator.GetEntry("flg_PeakLostWarning")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.EMPTYSPECTRUM_WARNING).Name = m_Translator.GetEntry("flg_EmptySpectrumInvalid")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALWEAK_WARNING).Name = m_Translator.GetEntry("flg_SignalWeak")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SIGNALSTRONG_WARNING).Name = m_Translator.GetEntry("flg_SignalStrong")

            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LEVELLOST_ERROR).Name = m_Translator.GetEntry("flg_LevelLostError")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.OVERFILLED_ERROR).Name = m_Translator.GetEntry("flg_TankOverfilled")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOSIGNAL_ERROR).Name = m_Translator.GetEntry("flg_NoSignal")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORNOTCOMPATIBLE_ERROR).Name = m_Translator.GetEntry("flg_SensorNotCompatible")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_ERROR).Name = m_Translator.GetEntry("flg_TempOOR")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.INTERNALCOMMUNICATION_ERROR).Name = m_Translator.GetEntry("flg_MeasOld")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORVOLTAGE_ERROR).Name = m_Translator.GetEntry("flg_SensorVoltageError")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERVOLTAGE_ERROR).Name = m_Translator.GetEntry("flg_ConverterVoltageError")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.MIRCOWAVE_ERROR).Name = m_Translator.GetEntry("flg_MicrowaveError")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CAPACITANCEDRIFT_ERROR).Name = m_Translator.GetEntry("flg_CurrentOutputDrift")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORROMERROR_ERROR).Name = m_Translator.GetEntry("flg_SensorRomError")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORRAM_ERROR).Name = m_Translator.GetEntry("flg_SensorRamError")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSOREEPROM_ERROR).Name = m_Translator.GetEntry("flg_SensorEepromError")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERROM_ERROR).Name = m_Translator.GetEntry("flg_ConverterRomError")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTERRAM_ERROR).Name = m_Translator.GetEntry("flg_ConverterRamError")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.CONVERTEREEPROM_ERROR).Name = m_Translator.GetEntry("flg_ConverterEepromError")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.SENSORPROCESSINGFAILURE_ERROR).Name = m_Translator.GetEntry("flg_SensorProcessingFailure")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREBELOWM35degC_WARNING).Name = m_Translator.GetEntry("flg_TempBelow35Warning")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREABOVE75degC_WARNING).Name = m_Translator.GetEntry("flg_TempAbove75Warning")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.TEMPERATUREOUTOFRANGE_WARNING).Name = m_Translator.GetEntry("flg_TempOutOfSpecWarning")
            m_ErrorTrends.ErrorTrends(IErrorTrend.eErrorTrend.LOCALOPERATION_INFO).Name = m_Translator.GetEntry("flg_LocalOperation")

            ' Redraws so that the new names appear without waiting for the next UpdateControl.
            ' This only runs when rows exist.
            CErrorTrendArea1.DrawErrorTrends(m_ErrorTrends)
        End If
    End Sub

    ''' <summary>
    ''' The order matters. The rows must be built before UpdateControl draws them, and translation
    ''' must follow the rebuild because CreateErrorTrendStructure writes the English names back into
    ''' every row.
    ''' </summary>
    Public Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer) Implements IDeviceTrendControl.SetTrendContainer
        m_TrendContainer = a_Container
        CreateErrorTrendStructure()
        ' Right after the rebuild, TimeStamps already has Count entries, so SetNewValues takes its
        ' else branch and decodes nothing. This call mainly sets the axis mode and draws; with an
        ' empty container it also sizes all arrays to zero length.
        UpdateControl()
        ' Skipped when SetLanguage has not run yet. In that case the rows keep their English names
        ' until a later SetLanguage call, which also redraws.
        If m_Translator IsNot Nothing Then SetLanguage(m_Translator)
    End Sub

    ''' <summary>
    ''' Called when samples are added. SetNewValues appends only what is new, the axis mode follows
    ''' the container's ShowTimeStamps setting, and the area redraws every row.
    ''' </summary>
    Public Sub UpdateControl() Implements IDeviceTrendControl.UpdateControl
        SetNewValues()
        If m_TrendContainer.XAxisSettings.ShowTimeStamps Then
            CErrorTrendArea1.setMode(MConst.eAxisMode.eam_Time)
        Else
            CErrorTrendArea1.setMode(MConst.eAxisMode.eam_Blocknumber)
        End If
        CErrorTrendArea1.DrawErrorTrends(m_ErrorTrends)
    End Sub

    ''' <summary>
    ''' Copies the container's XScale and XPos into the area and picks a time or block number axis.
    ''' Unlike UpdateControl, it neither touches the rows nor calls DrawErrorTrends.
    ''' </summary>
    Public Sub UpdateControlSettings() Implements IDeviceTrendControl.UpdateControlSettings
        CErrorTrendArea1.XScale = m_TrendContainer.XAxisSettings.XScale
        CErrorTrendArea1.XValue = m_TrendContainer.XAxisSettings.XPos
        If m_TrendContainer.XAxisSettings.ShowTimeStamps Then
            CErrorTrendArea1.setMode(MConst.eAxisMode.eam_Time)
        Else
            CErrorTrendArea1.setMode(MConst.eAxisMode.eam_Blocknumber)
        End If
    End Sub

    ''' <summary>
    ''' Raised from the area's ScaleChanged handler below with the container's axis settings plus
    ''' the new position and scale. This control does not write them back to the container itself.
    ''' </summary>
    Public Event ScaleChanged(ByVal a_NewSettings As CDeviceTrendStructures.SXAxisConfigData) Implements IDeviceTrendControl.ScaleChanged

#End Region

#Region " Eventhandling Objects "

    ''' <summary>
    ''' a_Value becomes XPos and a_Scale becomes XScale, the reverse of the copy in
    ''' UpdateControlSettings.
    ''' </summary>
    Private Sub CErrorTrendArea1_ScaleChanged(ByVal a_Scale As Double, ByVal a_Value As Double) Handles CErrorTrendArea1.ScaleChanged
        Dim newSettings As CDeviceTrendStructures.SXAxisConfigData

        ' Fields other than XPos and XScale, such as ShowTimeStamps, are taken from the
        ' container's current settings, so listeners receive a complete settings value.
        newSettings = m_TrendContainer.XAxisSettings
        newSettings.XPos = a_Value
        newSettings.XScale = a_Scale
        RaiseEvent ScaleChanged(newSettings)
    End Sub

#End Region

End Class
