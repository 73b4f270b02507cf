' Hosts a chart that plots the device's empty spectrum as a single amplitude curve and shows a
' tooltip describing the point under the mouse. The host hands over an IDeviceTrendContainer
' through SetTrendContainer, which redraws at once; UpdateControl and the tooltip handler both
' read that container, so it must be set before either runs. UpdateControl turns the container's
' raw byte buffer into 16-bit samples and plots them against their index. The tooltip handler
' turns a hovered index into a distance using the latest configuration's offset, factor, antenna,
' distance-piece and pipe corrections. SetLanguage replaces the English tooltip defaults with
' translated strings.
Imports System.ComponentModel

Imports System.Convert
Imports System.Drawing
Imports System.Math
Imports System.Text
Imports System.Runtime.InteropServices.Marshal
Imports C1.Win.C1Chart
Imports IXRIRIO.CommonTools2
Imports System.BitConverter

Public Class CEmptySpectrum

    Implements IDeviceTrendControl

    Public Event ScaleChanged As IDeviceTrendControl.ScaleChangedEventHandler Implements IDeviceTrendControl.ScaleChanged

    ''' <summary>
    ''' Value handed back by ControlName; it is fixed and never translated.
    ''' </summary>
    Dim MY_NAME As String = "EmptySpectrumGraph"

    ''' <summary>
    ''' Stays Nothing until SetLanguage runs, and is then also copied to the parent's Text.
    ''' </summary>
    Dim m_Caption As String

    Dim m_MenuEntry As String

    Dim m_TrendContainer As IDeviceTrendContainer

    Dim m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator

    ''' <summary>
    ''' Tooltip labels for the recording type; the tooltip handler picks one of the four by the
    ''' Recording code 0 to 3.
    ''' </summary>
    Dim m_RecordingType As String
    Dim m_AverageFull As String
    Dim m_AveragePartial As String
    Dim m_MaxiFull As String
    Dim m_MaxiPartial As String

    ''' <summary>
    ''' Label placed before the recorded range in the tooltip, only for partial recordings (codes 2
    ''' and 3).
    ''' </summary>
    Dim m_Distance As String

    ''' <summary>
    ''' Codes compared against the configuration's AntennaType; only the two horn codes select the
    ''' shorter guide wavelength, and only PTFE gets the dielectric correction.
    ''' </summary>
    Private Const WAVE_HORN_PP As Byte = 0
    Private Const WAVE_HORN_PTFE As Byte = 1
    Private Const METALLIC_HORN As Byte = 2
    Private Const WAVE_STICK As Byte = 3
    Private Const WAVE_GUIDE As Byte = 4

    Private Const SPEED_OF_LIGHT As Double = 2.99792458E+08
    ''' <summary>
    ''' Kept in metres so that dividing lambdaWG (also in metres) by 1.7 times this diameter gives a
    ''' plain ratio.
    ''' </summary>
    Private Const ANTENNA_EXTENSION_DIAMETER As Double = 22.0 / 1000.0
    Private Const DISTANCE_PIECE_DIAMETER As Double = 22.0 / 1000.0
    ''' <summary>
    ''' Relative permittivity of PTFE; Sqrt(2.2) - 1 is about 0.483, the share of the antenna
    ''' extension added to the offset.
    ''' </summary>
    Private Const EPSILONR_PTFE As Double = 2.2

    ''' <summary>
    ''' Compared with the configuration's PipeEnable byte to switch the pipe correction on.
    ''' </summary>
    Private Const NOT_ACTIVATED As Byte = 0
    Private Const ACTIVATED As Byte = 1


    ''' <summary>
    ''' English defaults for tooltip text, used until SetLanguage overwrites them with translator
    ''' entries.
    ''' </summary>
    Private tt_DeadZone As String = "-----Dead Zone-----"
    Private tt_Gain As String = "Gain = "
    Private tt_Index As String = "Index = "
    Private tt_Amplitude As String = "Amplitude = "
    Private tt_Plausible_Window As String = "------------Plausible Window------------"
    Private tt_TbfPlausibleWindow As String = "-----TBF Plausible Window-----"
    Private tt_CorrectedSpectrum As String = "---------- Corrected Spectrum ----------"
    Private tt_CorrectedLevelIndex As String = "Corrected Level Index = "
    Private tt_CorrectedDistance As String = "Corrected Distance = "
    Private tt_EmptySpecEnableFALSE As String = "Empty Spectrum Enable = FALSE "
    Private tt_EmptySpecEnableTRUE As String = "Empty Spectrum Enable = TRUE "
    Private tt_Threshold As String = "Threshold"
    Private tt_Distance As String = "Distance = "

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.C1Chart1.ToolTip.Enabled = True
        ' Zero delays make the point tooltip appear and move with the cursor without waiting.
        Me.C1Chart1.ToolTip.InitialDelay = 0
        Me.C1Chart1.ToolTip.ReshowDelay = 0

    End Sub

#End Region

#Region " Implementation of IDeviceTrendControl "

    Public Sub Close() Implements IDeviceTrendControl.Close

    End Sub

    Public ReadOnly Property Caption() As String Implements IDeviceTrendControl.Caption
        Get
            Return m_Caption
        End Get
    End Property

    Public ReadOnly Property ConfigControl() As System.Windows.Forms.UserControl Implements IDeviceTrendControl.ConfigControl
        Get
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
            Return m_MenuEntry
        End Get
    End Property

    Public Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator) Implements IDeviceTrendControl.SetLanguage
        m_Translator = a_Translator
        m_MenuEntry = a_Translator.GetEntry("cpt_SpectrumSignals")
        m_Caption = a_Translator.GetEntry("cpt_EmptySpectrumGraph")

        m_RecordingType = a_Translator.GetEntry("lbl_RecordingType")
        m_AverageFull = a_Translator.GetEntry("lbl_AverageFull")
        m_AveragePartial = a_Translator.GetEntry("lbl_AveragePartial")
        m_MaxiFull = a_Translator.GetEntry("lbl_MaxiFull")
        m_MaxiPartial = a_Translator.GetEntry("lbl_MaxiPartial")

        m_Distance = m_Translator.GetEntry("lbl_Distance")

        tt_DeadZone = m_Translator.GetEntry("tt_DeadZone")
        tt_Gain = m_Translator.GetEntry("tt_Gain")
        tt_Index = m_Translator.GetEntry("tt_Index")
        tt_Amplitude = m_Translator.GetEntry("tt_Amplitude")
        tt_Plausible_Window = m_Translator.GetEntry("tt_Plausible_Window")
        tt_TbfPlausibleWindow = m_Translator.GetEntry("tt_TbfPlausibleWindow")
        tt_CorrectedSpectrum = m_Translator.GetEntry("tt_CorrectedSpectrum")
        tt_CorrectedLevelIndex = m_Translator.GetEntry("tt_CorrectedLevelIndex")
        tt_CorrectedDistance = m_Translator.GetEntry("tt_CorrectedDistance")
        tt_EmptySpecEnableFALSE = m_Translator.GetEntry("tt_EmptySpecEnableFALSE")
        tt_EmptySpecEnableTRUE = m_Translator.GetEntry("tt_EmptySpecEnableTRUE")
        tt_Threshold = m_Translator.GetEntry("tt_Threshold")
        tt_Distance = m_Translator.GetEntry("ttt_Distance")

        ' Only a control that is already hosted can pass its caption on to the parent window.
        If Not Me.Parent Is Nothing Then
            Me.Parent.Text = m_Caption
        End If
    End Sub

    Public Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer) Implements IDeviceTrendControl.SetTrendContainer
        ' Redrawing here means a newly assigned container is shown without a separate update call.
        m_TrendContainer = a_Container
        UpdateControl()
    End Sub

    Public Sub UpdateControl() Implements IDeviceTrendControl.UpdateControl

        ' An empty container clears every series in the Else branch rather than drawing stale
        ' data.
        If m_TrendContainer.Count > 0 Then

            Dim emptySpectrumData As CDeviceTrendStructures.SEmptySpectrum = m_TrendContainer.EmptySpectrum

            'Computation of signals
            Dim arraySize As Integer = emptySpectrumData.EmptySpectrumData.Length \ 2
            ' Each sample is two bytes read by BitConverter.ToInt16 in the machine's byte order,
            ' so 1024 bytes give 512 samples; an odd trailing byte is dropped by the integer
            ' division.
            Dim emptySpectSignals As CSpectrumDisplay.SSpectSignals
            ReDim emptySpectSignals.espCmplx(arraySize - 1)

            For i As Integer = 0 To arraySize - 1
                emptySpectSignals.espCmplx(i) = System.BitConverter.ToInt16(emptySpectrumData.EmptySpectrumData, i * 2)
            Next

            'Draw Power Curve
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries()
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).FillStyle.Color1 = Color.Blue
            C1Chart1.ChartGroups.Group0.ShowOutline = False

            'Draw Corrected Power Curve
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries()
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList(1).FillStyle.Color1 = Color.Blue

            'Update Chart Header
            C1Chart1.Header.Text = Convert.ToString(m_TrendContainer.GetTimeStamp(m_TrendContainer.Count - 1))

            'Computation and draw of empty spectrum
            Dim val As Integer
            ' Starting at zero means the Y scroll range never goes below zero, even if every
            ' sample is negative.
            Dim speMax As Integer = 0

            ' The X value of each point is its sample index, which the tooltip later relies on to
            ' find the point again.
            For i As Integer = 0 To emptySpectSignals.espCmplx.Length - 1
                C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).X.Add(i)
                val = CType(emptySpectSignals.espCmplx(i), Integer)
                C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y.Add(val)
                If val > speMax Then
                    speMax = val
                End If
            Next

            ' The X range is fixed at 0 to 512 whatever the sample count, while the Y range
            ' follows the largest sample.
            C1Chart1.ChartArea.AxisX.ScrollBar.Max = 512
            C1Chart1.ChartArea.AxisX.ScrollBar.Min = 0
            C1Chart1.ChartArea.AxisX.AutoMajor = True

            C1Chart1.ChartArea.AxisY.ScrollBar.Min = 0
            C1Chart1.ChartArea.AxisY.ScrollBar.Max = speMax
            C1Chart1.ChartArea.AxisY.AutoMajor = True

            C1Chart1.ChartArea.AxisY.ScrollBar.Visible = True
            C1Chart1.ChartArea.AxisX.ScrollBar.Visible = True

        Else
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()
        End If
    End Sub

    Public Sub UpdateControlSettings() Implements IDeviceTrendControl.UpdateControlSettings
        'Intentionally not implemented
    End Sub

    Private Sub CenterLabel()
        ' The division is floating point and is rounded to the nearest even integer on assignment,
        ' e.g. (301 - 100) / 2 = 100.5 becomes 100.
        Dim curXPos As Integer = (Me.Width - lbl_NoEmptySpectrum.Width) / 2
        Dim curYPos As Integer = (Me.Height - lbl_NoEmptySpectrum.Height) / 2
        lbl_NoEmptySpectrum.Location = New Point(curXPos, curYPos)
    End Sub

    Private Function GetMaximumValue(ByVal a_ChartCtrl As C1.Win.C1Chart.C1Chart) As Double

        Dim maxValue As Double = 0.0
        For Each curGroup As C1.Win.C1Chart.ChartGroup In a_ChartCtrl.ChartGroups.ChartGroupsCollection
            For Each curSeries As C1.Win.C1Chart.ChartDataSeries In curGroup.ChartData.SeriesList
                For Each val As Double In curSeries.Y
                    If val > maxValue Then
                        maxValue = val
                    End If
                Next
            Next
        Next

        Return maxValue
    End Function

    ''' <summary>
    ''' Unit codes 44 to 49 map to foot, metre, inch, centimetre and millimetre; any other code
    ''' leaves the result at its default of 0. Example: 2.5 with code 45 gives 2500.
    ''' </summary>
    Private Function GetLengthValueInMillimeters(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double

        Dim convertedValue As Double

        Select Case a_unitCode
            Case 44 ' Foot
                convertedValue = (a_value * 304.8)
            Case 45 ' Meter
                convertedValue = (a_value * 1000.0)
            Case 47 ' Inch
                convertedValue = (a_value * 25.4)
            Case 48 ' Centimeter
                convertedValue = (a_value * 10.0)
            Case 49 ' Millimeter
                convertedValue = (a_value * 1.0)
        End Select

        Return convertedValue
    End Function
#End Region

    Private Sub CEmptySpectrum_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Keeps the no-data label centred whenever the control changes size.
        CenterLabel()
    End Sub

    Private Sub C1Chart1_ShowTooltip(ByVal sender As Object, ByVal e As C1.Win.C1Chart.ShowTooltipEventArgs) Handles C1Chart1.ShowTooltip

        Dim emptySpectrumData As CDeviceTrendStructures.SEmptySpectrum = m_TrendContainer.EmptySpectrum

        ' C-style patterns passed to CAnsiCFormatProvider: width 5, with one or zero decimals.
        Dim fmtDecimal As String = "%5.1lf"
        Dim fmtInteger As String = "%5.0lf"
        Dim recordingTypeString As String

        ' No tooltip text is set while the container holds no entries.
        If m_TrendContainer.Count > 0 Then
            Dim lastEmptSpecData As CDeviceTrendStructures.SNumericalData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)
            ' The distance uses the last configuration and last numerical record, so it reflects
            ' the newest settings rather than the ones in force when the spectrum was recorded.
            Dim lastConfiguration As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration(m_TrendContainer.Configuration.Length - 1)

            ' Only points on the plotted amplitude series get a tooltip.
            If sender.Equals(C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0)) = True Then

                ' Because X values equal their positions (0, 1, 2, ...), looking up the point
                ' index among them returns the same index.
                Dim curSerieIndex As Integer = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).X.IndexOf(e.PointIndex)
                Dim curYaxisValue As Integer = System.Convert.ToInt16(C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y.Item(curSerieIndex))

                ' Codes 1 and 3 are average, 0 and 2 are maximum; the partial variants also show
                ' the recorded range in mm. An unknown code leaves the string Nothing, which
                ' concatenates as empty text.
                Select Case emptySpectrumData.Recording

                    Case 1
                        recordingTypeString = (m_RecordingType & " = " & m_AverageFull & ChrW(10) & tt_Gain & string.Format(new IXRIRIO.CommonTools2.CAnsiCFormatProvider(), "{0:" & fmtInteger & "}",emptySpectrumData.Gain))

                    Case 3
                        recordingTypeString = (m_RecordingType & " = " & m_AveragePartial & ChrW(10) & tt_Gain & string.Format(new IXRIRIO.CommonTools2.CAnsiCFormatProvider(), "{0:" & fmtInteger & "}", emptySpectrumData.Gain) & ChrW(10) & m_Distance & " = " & string.Format(new IXRIRIO.CommonTools2.CAnsiCFormatProvider(), "{0:" & fmtDecimal & "}", emptySpectrumData.Range) & " mm")

                    Case 0
                        recordingTypeString = (m_RecordingType & " = " & m_MaxiFull & ChrW(10) & tt_Gain & string.Format(new IXRIRIO.CommonTools2.CAnsiCFormatProvider(), "{0:" & fmtInteger & "}", emptySpectrumData.Gain))

                    Case 2
                        recordingTypeString = (m_RecordingType & " = " & m_MaxiPartial & ChrW(10) & tt_Gain & string.Format(new IXRIRIO.CommonTools2.CAnsiCFormatProvider(), "{0:" & fmtInteger & "}", emptySpectrumData.Gain) & ChrW(10) & m_Distance & " = " & string.Format(new IXRIRIO.CommonTools2.CAnsiCFormatProvider(), "{0:" & fmtDecimal & "}", emptySpectrumData.Range) & " mm")

                End Select

                Dim antPosCoeff As Double
                Dim distPieceCoeff As Double
                Dim epsCoeff As Double

                Dim corrOffset As Double
                Dim corrFactor As Double
                Dim pipeDiam As Double
                Dim tankHeight As Double
                Dim lambdaWG As Double

                Dim curDistance As Double

                ' Guide wavelength in metres; horn antennas use about 0.0311 and all other types
                ' about 0.0329.
                If lastConfiguration.AntennaType = WAVE_HORN_PTFE Or lastConfiguration.AntennaType = WAVE_HORN_PP Then
                    lambdaWG = 0.03106657595854922
                Else
                    lambdaWG = 0.03294422615384615
                End If

                ' Offset, pipe diameter and tank height are brought to millimetres so they match
                ' the scaled index; the correction factor has no unit.
                corrOffset = GetLengthValueInMillimeters(lastConfiguration.CorrectionOffset, lastConfiguration.LengthUnit)
                pipeDiam = GetLengthValueInMillimeters(lastConfiguration.PipeDiameter, lastConfiguration.LengthUnit)
                tankHeight = GetLengthValueInMillimeters(lastConfiguration.TankHeight, lastConfiguration.LengthUnit)
                corrFactor = lastConfiguration.CorrectionFactor

                'Correction for Antenna extension
                If Convert.ToDouble(lastConfiguration.AntennaExtension) > 0.0 Then
                    If lastConfiguration.AntennaType = WAVE_HORN_PTFE Then
                        antPosCoeff = Sqrt(EPSILONR_PTFE) - 1.0
                        corrOffset = (corrOffset + (antPosCoeff * Convert.ToDouble(lastConfiguration.AntennaExtension)))
                    Else
                        antPosCoeff = lambdaWG / (1.7 * ANTENNA_EXTENSION_DIAMETER)
                        ' for low frequencies let antenna extension parameter in LocalParameters without affect
                        If antPosCoeff < 1.0 Then
                            antPosCoeff = 1.0 / Sqrt(1.0 - (antPosCoeff * antPosCoeff))
                            corrOffset = (corrOffset + ((antPosCoeff - 1.0) * Convert.ToDouble(lastConfiguration.AntennaExtension)))
                        End If
                    End If
                End If

                'Correction for Distance piece extension
                If Convert.ToDouble(lastConfiguration.DistancePiece) > 0.0 Then
                    distPieceCoeff = lambdaWG / (1.7 * DISTANCE_PIECE_DIAMETER)
                    ' for low frequencies let antenna extension parameter in LocalParameters without affect
                    If distPieceCoeff < 1.0 Then
                        distPieceCoeff = 1.0 / Sqrt(1.0 - (distPieceCoeff * distPieceCoeff))
                        corrOffset = (corrOffset + (distPieceCoeff * Convert.ToDouble(lastConfiguration.DistancePiece)))
                    End If
                End If

                'Correction taking into account the sound pipe disturbances
                If lastConfiguration.PipeEnable = ACTIVATED Then
                    If pipeDiam > 0.0 Then
                        epsCoeff = (lambdaWG * 1000.0) / (1.7 * pipeDiam)
                        If epsCoeff < 1.0 Then
                            epsCoeff = Sqrt(1.0 - (epsCoeff * epsCoeff))
                            corrFactor = (corrFactor * epsCoeff)
                        End If
                    End If
                End If

                ' Example: index 100 with a line scale of 5 gives 500; subtracting an offset of 20
                ' gives 480, and a factor of 0.922 gives about 442.6 mm.
                curDistance = (((curSerieIndex * lastEmptSpecData.fSpectraLinesScale) - corrOffset) * corrFactor)

                ' The tooltip lists the recording header, a separator, the raw amplitude, the
                ' index and the corrected distance, one per line.
                e.TooltipText = (recordingTypeString & ChrW(10) & "-------------------------------------------- " & ChrW(10) & tt_Amplitude & curYaxisValue.ToString & ChrW(10) & tt_Index & string.Format(new IXRIRIO.CommonTools2.CAnsiCFormatProvider(), "{0:" & fmtInteger & "}",curSerieIndex ) & ChrW(10) & tt_Distance & string.Format(new IXRIRIO.CommonTools2.CAnsiCFormatProvider(), "{0:" & fmtDecimal & "}", curDistance) & " mm")

            End If

        End If

    End Sub


End Class
