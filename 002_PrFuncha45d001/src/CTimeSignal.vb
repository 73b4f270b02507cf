' Plots the newest spectrum record from a trend container as series 0 of Group0 and overlays a
' threshold line, shaded index windows and two peak markers. It also supplies tooltips showing
' distances and device configuration. SetTrendContainer stores the container and calls
' UpdateControl, which rebuilds the series, sets the scroll-bar limits, then calls DrawChartLines
' and PositionLabels. Chart events keep the view in step: a Transform sets a flag that makes the
' next plot-area paint run UpdateControl again, and each Paint re-runs PositionLabels when the
' record count, an axis maximum or the chart-area size has changed. MaxAmplitude and the stored
' unzoomed Y peak are shared by UpdateControl and PositionLabels, so zone heights follow either
' the data's peak or the zoomed axis. SetLanguage swaps the default English texts for
' translations.
Imports PrFunc_ha45d001.LanguageResources
Imports C1.Win.C1Chart
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
''' <summary>
''' Implements IDeviceTrendControl as a user control holding the C1Chart1 spectrum chart and the two
''' markers that InitializeComponent creates.
''' </summary>
Public Class CTimeSignal
    Inherits System.Windows.Forms.UserControl
    Implements IDeviceTrendControl

#Region "Declaration"


    ''' <summary>
    ''' Fixed control name returned by ControlName; also the caption until SetLanguage supplies a
    ''' translated one.
    ''' </summary>
    Private Const MY_NAME As String = "Spectrum"

    ''' <summary>
    ''' Returned by Caption; starts as MY_NAME and is replaced by a translator entry in SetLanguage.
    ''' </summary>
    Dim m_Caption As String = MY_NAME
    ''' <summary>
    ''' Text for the selection menu, returned by MenuEntry and overwritten by SetLanguage.
    ''' </summary>
    Dim m_MenuEntry As String = "Signal"
    ''' <summary>
    ''' Source of every displayed value; UpdateControl, PositionLabels, DrawChartLines and the
    ''' tooltip handler each read its last record (Count - 1) and its last configuration entry.
    ''' </summary>
    Private m_TrendContainer As IDeviceTrendContainer
    Private m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator

    ''' <summary>
    ''' Converter used by DrawChartLines to turn the unsigned threshold into the Integer plotted on
    ''' the threshold line.
    ''' </summary>
    Private m_RC As New CRawConv

    ''' <summary>
    ''' Set by each Transform event and cleared by the next PaintPlotArea after it has re-run
    ''' UpdateControl, so a pan or zoom triggers one rebuild of series, zones and labels.
    ''' </summary>
    Private m_IsUpdateOfAlarmAreaToDo As Boolean = False
    ''' <summary>
    ''' Y peak recorded while the Y scroll bar was unzoomed (Scale = 1); reused as MaxAmplitude
    ''' while zoomed, so the scroll range and zone heights keep covering the full record rather than
    ''' the zoomed view.
    ''' </summary>
    Private m_MaxYScrollValueInCurrentRecordingFile As Double = 0
    ''' <summary>
    ''' Peak indexes taken from the latest numerical data in PositionLabels; the corrected one is
    ''' divided by 100, so a stored 12345 becomes X position 123.45.
    ''' </summary>
    Private m_PeakIndex As Double = 0
    Private m_CorrectedPeakIndex As Double = 0

    ''' <summary>
    ''' Largest sample of the current spectrum, scanned from a start of 0, so it is never negative;
    ''' UpdateControl sets it and PositionLabels may lower it to the visible Y maximum for the zone
    ''' heights.
    ''' </summary>
    Private MaxAmplitude As Integer

    'variables for Y Axis title resizing
    Private m_Currentblock As Integer = 0
    ''' <summary>
    ''' Together with m_Currentblock (the record count), the last chart-area size seen by the Paint
    ''' handler; a change in either value triggers PositionLabels, so the pixel-placed peak labels
    ''' follow the plot.
    ''' </summary>
    Private m_CurrentWidth As Integer = 0
    Private m_CurrentHeight As Integer = 0
    ''' <summary>
    ''' Last Y and X axis maxima seen by the Paint handler; a difference means the view was zoomed
    ''' or scrolled, which moves the peak labels' pixel positions.
    ''' </summary>
    Private m_CurrentYMax As Double = 0
    Private m_CurrentXMax As Double = 0

    ''' <summary>
    ''' English defaults for the header tooltip captions; SetLanguage overwrites each one with a
    ''' translator entry.
    ''' </summary>
    Private ttc_Level As String = "Level"
    Private ttc_Distance As String = "Distance"
    Private ttc_Conversion As String = "Conversion"
    Private ttc_UllageConversion As String = "Ullage Conversion"
    Private ttc_Reflection As String = "Reflection"
    Private ttc_4_20 As String = "4-20"
    Private ttc_4_20E22 As String = "4-20 Error 22mA"
    Private ttc_4_20E3_6 As String = "4-20 Error 3.6mA"
    Private ttc_3_8_20_5E22 As String = "3.8-20.5 Error 22mA"
    Private ttc_3_8_20_5E3_6 As String = "3.8-20.5 Error 3.6mA"
    Private ttc_Tag As String = "Tag"
    Private ttc_TankHeight As String = "Tank Height"
    Private ttc_OutputFunction As String = "Output Function"
    Private ttc_OutputRange As String = "Output Range"
    Private ttc_MinimumScale As String = "Minimum Scale"
    Private ttc_MaximumScale As String = "Maximum Scale"
    Private ttsc_BlockingDistance As String = "Blocking Distance"
    Private ttsc_TimeConstant As String = "Time Constant"
    Private ttsc_TracingVelocity As String = "Tracing Velocity"

    ''' <summary>
    ''' English defaults for the spectrum tooltip texts, also replaced in SetLanguage; tt_Distance
    ''' is read from the key "ttt_Distance".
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
    Private tt_CorrectedPeakPosition As String = "Corrected Peak Position"
    Private tt_MaximumPeakPosition As String = "Maximum Peak Position"
#End Region ' Declaration
#Region "Events"

    Public Event ScaleChanged As IDeviceTrendControl.ScaleChangedEventHandler Implements IDeviceTrendControl.ScaleChanged
    ''' <summary>
    ''' Raised by the MouseMove handler with the pixel position and the matching Group0 data
    ''' coordinates while the pointer is over the plot area.
    ''' </summary>
    Public Event MouseOverChart(ByVal a_pX As Integer, ByVal a_pY As Integer, ByVal a_dX As Double, ByVal a_dY As Double)

#End Region
#Region "Construction / Destruction"

    ''' <summary>
    ''' Designer setup runs first so that C1Chart1 and the markers exist before MyInitialize
    ''' configures them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        MyInitialize()
    End Sub
    ''' <summary>
    ''' Gives the chart its starting axis ranges and tooltip settings before any data is loaded;
    ''' SetLanguage and UpdateControl later change some of them.
    ''' </summary>
    Private Sub MyInitialize()

        C1Chart1.ChartArea.AxisX.Text = "Sample Number"
        C1Chart1.ChartArea.AxisY.Text = ""

        ' Y and Y2 start at the full unsigned 16-bit range, 0 to 65535.
        C1Chart1.ChartArea.AxisY.Min = 0
        C1Chart1.ChartArea.AxisY.Max = 65535

        C1Chart1.ChartArea.AxisY2.Min = 0
        C1Chart1.ChartArea.AxisY2.Max = 65535

        ' X covers 512 samples, index 0 to 511, matching the 512 cap that UpdateControl puts on
        ' the X scroll bar.
        C1Chart1.ChartArea.AxisX.Min = 0
        C1Chart1.ChartArea.AxisX.Max = 511

        'displaying tooltips for series
        C1Chart1.ToolTip.Enabled = True
        ' Zero delays make tooltips appear as soon as the pointer rests on a series or the header;
        ' ShowTooltip supplies the text.
        C1Chart1.ToolTip.InitialDelay = 0
        C1Chart1.ToolTip.ReshowDelay = 0

        'displaying tooltips for header
        C1Chart1.Header.Visible = True

    End Sub
    ''' <summary>
    ''' Turns raw signed-byte samples into doubles shifted by a DC offset. Each byte is read as a
    ''' two's-complement value through ConvertByteToSignedInteger, then a_DcOffset is added.
    ''' Example: byte &amp;HFE with offset 2048 gives -2 + 2048 = 2046. The result has the input's
    ''' length, so an empty array yields an empty result.
    ''' </summary>
    Private Function GetTimeSignal(ByVal a_TimeSignal() As Byte, ByVal a_Gain As Integer, ByVal a_DcOffset As UInt16) As Double()

        Dim l_TimeSignal_Signed(a_TimeSignal.Length - 1) As Double
        Dim Index As Integer
        For Index = 0 To a_TimeSignal.Length - 1
            Dim TimeSignal As Integer
            TimeSignal = Me.ConvertByteToSignedInteger(a_TimeSignal(Index)) ' the TimeSignal is now a Signed integer
            ' The unsigned 16-bit offset passes through its decimal text into an Integer, so any
            ' value from 0 to 65535 fits and the sum below stays within Integer range.
            Dim DC_Offset As Integer = Integer.Parse(a_DcOffset.ToString)
            l_TimeSignal_Signed(Index) = TimeSignal + DC_Offset

        Next

        Return l_TimeSignal_Signed
    End Function
    ''' <summary>
    ''' Reads one byte as a two's-complement signed value in the range -128 to 127.
    ''' </summary>
    Private Function ConvertByteToSignedInteger(ByVal a_Byte As Byte) As Integer
        Dim UnsignedValue As Integer = a_Byte
        Dim SignedValue As Integer

        ' With the top bit set, subtracting 256 gives the negative value: &HFF (255) becomes -1
        ' and &H80 (128) becomes -128, while &H7F stays 127.
        If (a_Byte And &H80) = &H80 Then
            SignedValue = UnsignedValue - &H100
        Else
            SignedValue = UnsignedValue
        End If

        Return SignedValue

    End Function
#End Region

#Region "IDeviceTrendControl Implementation"

    ''' <summary>
    ''' Caption shown for this view: the translated text after SetLanguage, MY_NAME before it.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements IDeviceTrendControl.Caption
        Get
            Return m_Caption
        End Get

    End Property
    ''' <summary>
    ''' Required by IDeviceTrendControl; this control performs no steps on close.
    ''' </summary>
    Public Sub Close() Implements IDeviceTrendControl.Close

    End Sub
    ''' <summary>
    ''' Returns Nothing, as this view offers no configuration control.
    ''' </summary>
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
    ''' <summary>
    ''' Stores the translator and takes the caption and menu text from it. It resets both Y axes to
    ''' a fixed 0 to 65535 range with Y2 hidden, hides both markers, and replaces each tooltip
    ''' string with the translator's entry for a fixed key.
    ''' </summary>
    Public Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator) Implements IDeviceTrendControl.SetLanguage
        m_Translator = a_Translator
        m_Caption = m_Translator.GetEntry("cpt_PowerAndCorrectedSpectrum")
        m_MenuEntry = m_Translator.GetEntry("cpt_SpectrumSignals") ' will appear in the selection menu

        ' The X axis title set in MyInitialize is cleared here; X keeps AutoMin, while both Y axes
        ' have AutoMin turned off so their minimum of 0 holds.
        C1Chart1.ChartArea.AxisX.Text = ""
        C1Chart1.ChartArea.AxisY.Min = 0
        C1Chart1.ChartArea.AxisY.Max = 65535
        C1Chart1.ChartArea.AxisY.Origin = 0
        C1Chart1.ChartArea.AxisX.Visible = True
        C1Chart1.ChartArea.AxisY.Visible = True
        C1Chart1.ChartArea.AxisX.AutoMin = True
        C1Chart1.ChartArea.AxisY2.AutoMin = False
        C1Chart1.ChartArea.AxisY2.Min = 0
        C1Chart1.ChartArea.AxisY2.Max = 65535
        C1Chart1.ChartArea.AxisY2.Origin = 0
        C1Chart1.ChartArea.AxisY.AutoMin = False
        C1Chart1.ChartArea.AxisY2.Visible = False

        ' Markers stay hidden; PositionLabels shows the peak positions with chart labels instead.
        Me.Marker1.Visible = False
        Me.Marker2.Visible = False

        'get the translations for header & Footer controls
        ttc_Level = m_Translator.GetEntry("tt_Level")
        ttc_Distance = m_Translator.GetEntry("tt_Distance")
        ttc_Conversion = m_Translator.GetEntry("tt_Conversion")
        ttc_UllageConversion = m_Translator.GetEntry("tt_UllageConversion")
        ttc_Reflection = m_Translator.GetEntry("tt_Reflection")
        ttc_4_20 = m_Translator.GetEntry("tt_4_20")
        ttc_4_20E22 = m_Translator.GetEntry("tt_4_20E22")
        ttc_4_20E3_6 = m_Translator.GetEntry("tt_4_20E3_6")
        ttc_3_8_20_5E22 = m_Translator.GetEntry("tt_3_8_20_5E22")
        ttc_3_8_20_5E3_6 = m_Translator.GetEntry("tt_3_8_20_5E3_6")
        ttc_Tag = m_Translator.GetEntry("tt_Tag")
        ttc_TankHeight = m_Translator.GetEntry("tt_TankHeight")
        ttc_OutputFunction = m_Translator.GetEntry("tt_OutputFunction")
        ttc_OutputRange = m_Translator.GetEntry("tt_OutputRange")
        ttc_MinimumScale = m_Translator.GetEntry("tt_MinimumScale")
        ttc_MaximumScale = m_Translator.GetEntry("tt_MaximumScale")
        ttsc_BlockingDistance = m_Translator.GetEntry("tts_BlockingDistance")
        ttsc_TimeConstant = m_Translator.GetEntry("tts_TimeConstant")
        ttsc_TracingVelocity = m_Translator.GetEntry("tts_TracingVelocity")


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
        tt_CorrectedPeakPosition = m_Translator.GetEntry("tt_CorrectedPeakPosition")
        tt_MaximumPeakPosition = m_Translator.GetEntry("tt_MaximumPeakPosition")

    End Sub
    ''' <summary>
    ''' Keeps the container and draws its latest record at once; UpdateControl and the chart
    ''' handlers all read from m_TrendContainer.
    ''' </summary>
    Public Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer) Implements IDeviceTrendControl.SetTrendContainer
        m_TrendContainer = a_Container
        UpdateControl()

    End Sub

#End Region


#Region "Update Control"
    ''' <summary>
    ''' Redraws from the newest record. It decodes the signal bytes into 16-bit amplitudes, fills
    ''' Group0 series 0 with index/amplitude points and puts the record's time stamp in the header.
    ''' It then sets the X and Y scroll ranges and draws the threshold line, zones and peak labels.
    ''' It expects m_TrendContainer to be set. With an empty container it only clears the series;
    ''' with a null signal field it leaves an empty series and skips the axis and overlay updates.
    ''' </summary>
    Public Sub UpdateControl() Implements IDeviceTrendControl.UpdateControl
        Dim SpectSignals As CSpectrumDisplay.SSpectSignals
        If m_TrendContainer.Count > 0 Then
            Dim l_timeSignal As CDeviceTrendStructures.SAnalogSignal
            ' Signal, configuration and numerical data all come from the last entries, so only the
            ' most recent record is shown.
            l_timeSignal = m_TrendContainer.GetAnalogSignal(m_TrendContainer.Count - 1)

            Dim nLineSpectra As Integer
            Dim config As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration(m_TrendContainer.Configuration.Length - 1)

            Dim NumericalData As CDeviceTrendStructures.SNumericalData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)
            If Not l_timeSignal.sigField Is Nothing Then
                ' Two bytes per sample: a 1024-byte field gives 512 values, index 0 to 511; an odd
                ' trailing byte is dropped by the integer division.
                ReDim SpectSignals.espCmplx(l_timeSignal.sigField.Length \ 2 - 1)

                For nLineSpectra = 0 To l_timeSignal.sigField.Length \ 2 - 1
                    ' Bytes 2n and 2n+1 form one signed Int16 in the platform's byte order.
                    SpectSignals.espCmplx(nLineSpectra) = System.BitConverter.ToInt16(l_timeSignal.sigField, nLineSpectra * 2)
                Next
            End If
            ' The series is removed and recreated on each call, so points from the previous record
            ' never accumulate; its black fill, missing symbols and label are reapplied each time.
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries()
            Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Item(0).FillStyle.Color1 = Drawing.Color.Black
            Me.C1Chart1.ChartGroups.Group0.ShowOutline = False
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Item(0).SymbolStyle.Shape = SymbolShapeEnum.None
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Item(0).Label = "Corrected Spectrum"

            With Me.C1Chart1.Header
                ' The header shows the record's time stamp as text; hovering over the header
                ' brings up the configuration tooltip in ShowTooltip.
                .Text = Convert.ToString(m_TrendContainer.GetTimeStamp(m_TrendContainer.Count - 1)) ' label is displayed on the chart area as a header

            End With

            If Not l_timeSignal.sigField Is Nothing Then
                Dim AmplitudeValue As Integer
                ' Reset before the scan; because it starts at 0, a spectrum with only zero or
                ' negative values leaves it at 0.
                MaxAmplitude = 0
                For nLineSpectra = 0 To SpectSignals.espCmplx.Length - 1
                    ' X values are the sample indexes 0, 1, 2 and so on, so a point's X equals its
                    ' position in the series, which ShowTooltip relies on when it looks up the
                    ' index.
                    Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Item(0).X.Add(nLineSpectra)
                    AmplitudeValue = SpectSignals.espCmplx(nLineSpectra)
                    If AmplitudeValue > MaxAmplitude Then
                        MaxAmplitude = AmplitudeValue
                    End If

                    Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Item(0).Y.Add(AmplitudeValue) 'Added
                Next


                'Changed to manage Spectrum shift
                Me.C1Chart1.ChartArea.AxisX.ScrollBar.Max = _
                      (Me.GetLengthValueInMillimeters(config.TankHeight, config.LengthUnit) * 2 / config.CorrectionFactor _
                        + Me.GetLengthValueInMillimeters(config.CorrectionOffset, config.LengthUnit)) / _
                      NumericalData.fSpectraLinesScale

                ' The scroll range converts the tank height to mm and doubles it. It divides that
                ' by the correction factor, adds the correction offset in mm and divides by the mm
                ' per spectral line. Example: 5 with unit 45 gives 5000 mm, doubled to 10000; with
                ' factor 1, offset 0 and a scale of 25 the result is 400. A scale of 10 would give
                ' 1000, which is capped to 512, the end of the sample range.
                If Me.C1Chart1.ChartArea.AxisX.ScrollBar.Max > 512 Then
                    Me.C1Chart1.ChartArea.AxisX.ScrollBar.Max = 512
                End If

                Me.C1Chart1.ChartArea.AxisX.ScrollBar.Min = 0
                Me.C1Chart1.ChartArea.AxisX.AutoMajor = True

                'END Changes 
                Me.C1Chart1.ChartArea.AxisY.ScrollBar.Min = 0
                ' An unzoomed Y scroll bar (Scale = 1) spans the whole data range, so the current
                ' peak is remembered; when zoomed, the remembered peak is used instead so the
                ' scroll range still covers the full record.
                If Me.C1Chart1.ChartArea.AxisY.ScrollBar.Scale = 1 Then ' no zoom on Y axis 
                    'if y scroll bar scale = 1  that means : both min and max scroll bar's shaft are on input file y min and max value.
                    m_MaxYScrollValueInCurrentRecordingFile = MaxAmplitude
                Else ' Y axis is zoomed
                    ' Uses the peak stored by the last unzoomed update.
                    MaxAmplitude = Convert.ToInt32(m_MaxYScrollValueInCurrentRecordingFile)
                End If

                ' The Y and Y2 scroll bars both run from 0 to this peak, and PaintPlotArea keeps
                ' their Scale equal, so Y2 mirrors Y.
                Me.C1Chart1.ChartArea.AxisY.ScrollBar.Max = MaxAmplitude
                C1Chart1.ChartArea.AxisY.AutoMajor = True

                'Changed for Y2 Axis values
                Me.C1Chart1.ChartArea.AxisY2.ScrollBar.Min = 0
                Me.C1Chart1.ChartArea.AxisY2.ScrollBar.Max = MaxAmplitude
                'END
                C1Chart1.ChartArea.AxisY.AutoMajor = True

                Me.C1Chart1.ChartArea.AxisY.ScrollBar.Visible = True
                Me.C1Chart1.ChartArea.AxisY2.ScrollBar.Visible = True
                Me.C1Chart1.ChartArea.AxisX.ScrollBar.Visible = True
                ' DrawChartLines adds the threshold series to Group1 first; PositionLabels then
                ' draws the zones and peak labels using the MaxAmplitude just set.
                DrawChartLines()
                PositionLabels()
            End If
        Else
            ' Without records only the spectrum series is cleared; the threshold series, zones and
            ' labels from earlier calls remain.
            C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()
        End If
    End Sub
#End Region
#Region "Draw Chart Lines"
    ''' <summary>
    ''' Rebuilds the five index zones and the two peak markers for the newest record. Each zone
    ''' spans from 0 up to about MaxAmplitude on Y and between two sample indexes on X. Labels are
    ''' placed in pixels, so this must run again whenever the axes or the size change, which the
    ''' Paint handler does. It does nothing if the chart or container is missing or the container is
    ''' empty.
    ''' </summary>
    Private Sub PositionLabels()
        If Not C1Chart1 Is Nothing Then
            If Not m_TrendContainer Is Nothing Then
                If m_TrendContainer.Count > 0 Then

                    Dim Config As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration(m_TrendContainer.Configuration.Length - 1)
                    ' When the visible Y maximum is below the scroll-bar maximum (zoomed in), the
                    ' zones are sized to the visible top instead.
                    If Convert.ToInt32(C1Chart1.ChartArea.AxisY.Max) < C1Chart1.ChartArea.AxisY.ScrollBar.Max Then
                        MaxAmplitude = Convert.ToInt32(C1Chart1.ChartArea.AxisY.Max)
                    End If
                    Dim NumericalData As CDeviceTrendStructures.SNumericalData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)

                    ' When unzoomed, the stored full-record peak replaces the value from the line
                    ' above.
                    If Me.C1Chart1.ChartArea.AxisY.ScrollBar.Scale = 1 Then
                        MaxAmplitude = Convert.ToInt32(m_MaxYScrollValueInCurrentRecordingFile)
                    End If

                    ' Zones are cleared and re-added, so the order of creation fixes the indexes 0
                    ' to 4 used below.
                    Me.C1Chart1.ChartArea.PlotArea.AlarmZones.Clear()
                    Me.C1Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone() ' adding alarm zone to plot area
                    ' Zone 0 is a transparent, blue-outlined, unpatterned rectangle over the
                    ' search window at full height.
                    C1Chart1.ChartArea.PlotArea.AlarmZones(0).BackColor = System.Drawing.Color.Transparent
                    C1Chart1.ChartArea.PlotArea.AlarmZones(0).ForeColor = System.Drawing.Color.Blue
                    C1Chart1.ChartArea.PlotArea.AlarmZones(0).LowerExtent = 0
                    C1Chart1.ChartArea.PlotArea.AlarmZones(0).Shape = AlarmZoneShapeEnum.Rectangle

                    C1Chart1.ChartArea.PlotArea.AlarmZones(0).PatternVisible = False
                    C1Chart1.ChartArea.PlotArea.AlarmZones(0).UpperExtent = MaxAmplitude

                    ' X extents are sample indexes; the unsigned device values are converted to
                    ' Integer.
                    C1Chart1.ChartArea.PlotArea.AlarmZones(0).NearExtent = Convert.ToInt32(NumericalData.usSearchWindowStartIndex)
                    C1Chart1.ChartArea.PlotArea.AlarmZones(0).FarExtent = Convert.ToInt32(NumericalData.usSearchWindowEndIndex)
                    C1Chart1.ChartArea.PlotArea.AlarmZones(0).Visible = True

                    Me.C1Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone() ' adding alarm zone to plot area
                    C1Chart1.ChartArea.PlotArea.AlarmZones(1).BackColor = System.Drawing.Color.Transparent
                    C1Chart1.ChartArea.PlotArea.AlarmZones(1).ForeColor = System.Drawing.Color.Orange
                    C1Chart1.ChartArea.PlotArea.AlarmZones(1).LowerExtent = 0
                    C1Chart1.ChartArea.PlotArea.AlarmZones(1).Shape = AlarmZoneShapeEnum.Rectangle
                    C1Chart1.ChartArea.PlotArea.AlarmZones(1).PatternStyle = System.Drawing.Drawing2D.HatchStyle.Percent20
                    C1Chart1.ChartArea.PlotArea.AlarmZones(1).PatternVisible = True
                    ' The plausible-window zones have a 20 % hatch and a top at MaxAmplitude -
                    ' 0.2, for example 999.8 when MaxAmplitude is 1000.
                    C1Chart1.ChartArea.PlotArea.AlarmZones(1).UpperExtent = MaxAmplitude - 0.2

                    C1Chart1.ChartArea.PlotArea.AlarmZones(1).NearExtent = Convert.ToInt32(NumericalData.usPlausibleWindowStartIndex)
                    C1Chart1.ChartArea.PlotArea.AlarmZones(1).FarExtent = Convert.ToInt32(NumericalData.usPlausibleWindowEndIndex)
                    C1Chart1.ChartArea.PlotArea.AlarmZones(1).Visible = True
                    C1Chart1.ChartArea.PlotArea.AlarmZones(1).Name = "Plausible Window"

                    'adding Plausible window emptying blind zone to plot area
                    Me.C1Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone()
                    C1Chart1.ChartArea.PlotArea.AlarmZones(2).BackColor = System.Drawing.Color.Transparent
                    C1Chart1.ChartArea.PlotArea.AlarmZones(2).ForeColor = System.Drawing.Color.Green
                    C1Chart1.ChartArea.PlotArea.AlarmZones(2).LowerExtent = 0
                    C1Chart1.ChartArea.PlotArea.AlarmZones(2).Shape = AlarmZoneShapeEnum.Rectangle
                    C1Chart1.ChartArea.PlotArea.AlarmZones(2).PatternStyle = System.Drawing.Drawing2D.HatchStyle.Percent20
                    C1Chart1.ChartArea.PlotArea.AlarmZones(2).PatternVisible = True
                    C1Chart1.ChartArea.PlotArea.AlarmZones(2).UpperExtent = MaxAmplitude - 0.2

                    ' Zone 2 covers the TBF plausible window with a green 20 % hatch.
                    C1Chart1.ChartArea.PlotArea.AlarmZones(2).NearExtent = Convert.ToInt32(NumericalData.usTBFPlausWinStartIndex)
                    C1Chart1.ChartArea.PlotArea.AlarmZones(2).FarExtent = Convert.ToInt32(NumericalData.usTBFPlausWinEndIndex)

                    ' Shown only for measuring modes 1 and 2; in other modes it is still created,
                    ' because the code below addresses the next zones by the fixed indexes 3 and
                    ' 4.
                    If Config.MeasuringMode = 1 Or Config.MeasuringMode = 2 Then
                        C1Chart1.ChartArea.PlotArea.AlarmZones(2).Visible = True
                    Else
                        C1Chart1.ChartArea.PlotArea.AlarmZones(2).Visible = False
                    End If
                    'End of plausible window emptying blind zone
                    Me.C1Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone()
                    ' Zones 3 and 4 grey out, with diagonal hatching, the range before the search
                    ' window (index 0 to its start) and the range after the last window up to
                    ' index 512.
                    C1Chart1.ChartArea.PlotArea.AlarmZones(3).BackColor = System.Drawing.Color.Transparent
                    C1Chart1.ChartArea.PlotArea.AlarmZones(3).ForeColor = System.Drawing.Color.Gray
                    C1Chart1.ChartArea.PlotArea.AlarmZones(3).LowerExtent = 0
                    C1Chart1.ChartArea.PlotArea.AlarmZones(3).Shape = AlarmZoneShapeEnum.Rectangle
                    C1Chart1.ChartArea.PlotArea.AlarmZones(3).PatternStyle = System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal
                    C1Chart1.ChartArea.PlotArea.AlarmZones(3).PatternVisible = True
                    C1Chart1.ChartArea.PlotArea.AlarmZones(3).UpperExtent = MaxAmplitude
                    C1Chart1.ChartArea.PlotArea.AlarmZones(3).NearExtent = 0
                    C1Chart1.ChartArea.PlotArea.AlarmZones(3).FarExtent = Convert.ToInt32(NumericalData.usSearchWindowStartIndex)
                    C1Chart1.ChartArea.PlotArea.AlarmZones(3).Visible = True
                    '''''''''''''''''''''''''''''''''''''''

                    'Add zone
                    Me.C1Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone()
                    C1Chart1.ChartArea.PlotArea.AlarmZones(4).BackColor = System.Drawing.Color.Transparent
                    C1Chart1.ChartArea.PlotArea.AlarmZones(4).ForeColor = System.Drawing.Color.Gray
                    C1Chart1.ChartArea.PlotArea.AlarmZones(4).LowerExtent = 0
                    C1Chart1.ChartArea.PlotArea.AlarmZones(4).Shape = AlarmZoneShapeEnum.Rectangle
                    C1Chart1.ChartArea.PlotArea.AlarmZones(4).PatternStyle = System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal
                    C1Chart1.ChartArea.PlotArea.AlarmZones(4).PatternVisible = True
                    C1Chart1.ChartArea.PlotArea.AlarmZones(4).UpperExtent = MaxAmplitude
                    ' In modes 1 and 2 the trailing grey zone starts at the end of the TBF window;
                    ' otherwise it starts at the end of the search window.
                    If Config.MeasuringMode = 1 Or Config.MeasuringMode = 2 Then
                        C1Chart1.ChartArea.PlotArea.AlarmZones(4).NearExtent = Convert.ToInt32(NumericalData.usTBFPlausWinEndIndex)
                    Else
                        C1Chart1.ChartArea.PlotArea.AlarmZones(4).NearExtent = Convert.ToInt32(NumericalData.usSearchWindowEndIndex)
                    End If

                    ' 512 is the same upper limit as the X scroll-bar cap in UpdateControl.
                    C1Chart1.ChartArea.PlotArea.AlarmZones(4).FarExtent = 512
                    C1Chart1.ChartArea.PlotArea.AlarmZones(4).Visible = True
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    m_PeakIndex = Convert.ToInt32(NumericalData.usMaxiPeakIndex)
                    ' The corrected index is stored multiplied by 100, so 25075 gives 250.75, a
                    ' fractional X position.
                    m_CorrectedPeakIndex = Convert.ToInt32(NumericalData.usCorrectedPeakIndex) / 100

                    C1Chart1.ChartArea.Style.Border.BorderStyle = BorderStyleEnum.None
                    'Chart label for peak index
                    C1Chart1.ChartLabels.LabelsCollection.Clear() ' Useful not call C1Chart1.ChartLabels.LabelsCollection.AddNewLabel() several times


                    C1Chart1.ChartArea.Margins.Left = 0
                    C1Chart1.ChartArea.Margins.Top = 0

                    Dim pX As Single, pY As Single, lbl As C1.Win.C1Chart.Label
                    ' DataCoordToCoord turns the peak index at Y 0 into pixels; only pX is used,
                    ' and the label is skipped when the conversion fails.
                    If C1Chart1.ChartGroups.Group0.DataCoordToCoord(m_PeakIndex, 0, pX, pY) Then
                        lbl = C1Chart1.ChartLabels.LabelsCollection.AddNewLabel()
                        lbl.Text = " "
                        lbl.Style.BackColor = System.Drawing.Color.Blue
                        lbl.AttachMethod = AttachMethodEnum.Coordinate
                        lbl.Visible = True
                        lbl.AttachMethodData.X = pX
                        ' The blue marker sits 20 pixels below the header, so its height does not
                        ' depend on the Y zoom; the orange corrected marker below sits 5 pixels
                        ' lower, at 25.
                        lbl.AttachMethodData.Y = C1Chart1.Header.Location.Y + C1Chart1.Header.Size.Height + 20
                        lbl.Connected = False
                        lbl.Offset = 10
                        lbl.Compass = LabelCompassEnum.East
                        lbl.TooltipText = tt_MaximumPeakPosition
                    End If

                    ' Same placement for the corrected peak, in orange, with offset 1 instead of
                    ' 10.
                    If C1Chart1.ChartGroups.Group0.DataCoordToCoord(m_CorrectedPeakIndex, 0, pX, pY) Then
                        lbl = C1Chart1.ChartLabels.LabelsCollection.AddNewLabel()
                        lbl.Text = " "
                        lbl.Style.BackColor = System.Drawing.Color.Orange
                        lbl.AttachMethod = AttachMethodEnum.Coordinate
                        lbl.Visible = True
                        lbl.AttachMethodData.X = pX
                        lbl.AttachMethodData.Y = C1Chart1.Header.Location.Y + C1Chart1.Header.Size.Height + 25
                        lbl.Connected = False
                        lbl.Offset = 1
                        lbl.Compass = LabelCompassEnum.East
                        lbl.TooltipText = tt_CorrectedPeakPosition
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds Group1 as a single violet series that draws the threshold as a horizontal line;
    ''' with an empty container it does nothing and leaves the previous line in place.
    ''' </summary>
    Private Sub DrawChartLines()

        If m_TrendContainer.Count > 0 Then
            Dim index As Integer
            Dim NumericalData As CDeviceTrendStructures.SNumericalData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)

            Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList.Clear()
            Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList.AddNewSeries() ' add a series for threshold level
            Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList.Item(0).LineStyle.Color = Drawing.Color.Violet
            Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList.Item(0).SymbolStyle.Shape = SymbolShapeEnum.None

            ' 511 points at indexes 0 to 510, all with the same Y value, so the line is flat
            ' across the sample range.
            For index = 0 To 510
                C1Chart1.ChartGroups.Group1.ChartData.SeriesList.Item(0).X.Add(index)
                ' The unsigned threshold goes through m_RC to the Integer plotted on each point.
                C1Chart1.ChartGroups.Group1.ChartData.SeriesList.Item(0).Y.Add(m_RC.UInt16ToInt(NumericalData.usThresholdUp))
            Next

        End If

    End Sub

    ''' <summary>
    ''' Converts a length to millimetres by unit code: 45 m, 48 cm, 49 mm, 47 in, 44 ft. For
    ''' example, 2.5 with code 45 gives 2500. An unlisted code leaves Value at its default of 0.
    ''' </summary>
    Private Function GetParameterValueInMillimeter(ByVal a_Value As Double, ByVal a_HartUnitCode As Integer) As Double

        Dim Value As Double

        Select Case a_HartUnitCode

            Case 45 'm
                Value = a_Value * 1000
            Case 48 'cm
                Value = a_Value * 10
            Case 49 'mm
                Value = a_Value
            Case 47 'in
                Value = a_Value * 25.4
            Case 44 'ft
                Value = a_Value * 304.8

        End Select

        Return Value
    End Function

#End Region

#Region "Configuration"

    ''' <summary>
    ''' Required by the interface; this control has no settings to apply.
    ''' </summary>
    Public Sub UpdateControlSettings() Implements IDeviceTrendControl.UpdateControlSettings

    End Sub
    ''' <summary>
    ''' Redraws the whole control from the latest record.
    ''' </summary>
    Private Sub ConfigurationChanged()

        UpdateControl()
    End Sub
#End Region

#Region "UnitConvertion"
    ''' <summary>
    ''' Converts a length to millimetres using the unit codes noted on each case; for example, 12
    ''' with code 47 gives 12 × 25.4 = 304.8. An unlisted code fails the debug assertion and the
    ''' function returns Double's default of 0.
    ''' </summary>
    Private Function GetLengthValueInMillimeters(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
        Select Case a_unitCode
            Case 44 'ft
                Return (a_value * 304.8)
            Case 45 'm
                Return (a_value * 1000.0)
            Case 47 'in
                Return (a_value * 25.4)
            Case 48 'cm
                Return (a_value * 10.0)
            Case 49 'mm
                Return (a_value * 1.0)
            Case Else
                Debug.Assert(False)
        End Select
    End Function
    ''' <summary>
    ''' Scales a value by a fixed factor for its unit code, covering the volume, length and mass
    ''' codes listed. Length codes give millimetre values exactly as GetLengthValueInMillimeters
    ''' does. An unlisted code fails the debug assertion and returns 0.
    ''' </summary>
    Private Function GetVolumeValueInLiter(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
        Select Case a_unitCode
            'Volume units
            Case 40
                Return (a_value * 3.785411784)
            Case 41
                ' Code 41 leaves the value unchanged; every other volume code multiplies by its
                ' listed factor.
                Return (a_value * 1.0)
            Case 42
                Return (a_value * 4.54609)
            Case 43
                Return (a_value * 1000.0)
            Case 46
                Return (a_value * 158.98284)
            Case 112
                Return (a_value * 28.3168466)
                ' Length units
            Case 44 '   FT
                Return (a_value * 304.8)
            Case 45 '   M
                Return (a_value * 1000.0)
            Case 47 '   IN
                Return (a_value * 25.4)
            Case 48 '   CM
                Return (a_value * 10.0)
            Case 49 '   MM
                Return (a_value * 1.0)
            Case 19 'M3
                ' M3 is multiplied by 1000, so 2.5 becomes 2500.
                Return (a_value * 1000)
            Case 130 'VFT
                Return (a_value * 28.3168466)
                 ' Mass units
            Case 61
                ' Each listed mass code has its own factor; code 61 passes the value through
                ' unchanged.
                Return (a_value * 1.0)
            Case 62
                Return (a_value * 1000.0)
            Case 65
                Return (a_value * 1016.0469)
            Case 64
                Return (a_value * 907.18)
            Case Else
                Debug.Assert(False)

        End Select
    End Function
#End Region

#Region "Mouse pointer on the Chart Control"


    ''' <summary>
    ''' Fills tooltip text for three senders. A spectrum point gets gain, index, amplitude and,
    ''' outside some windows, distance, with the heading chosen by the window it lies in. The header
    ''' gets the device configuration, and the threshold series gets its name. Nothing is set when
    ''' the container is empty.
    ''' </summary>
    Private Sub C1Chart1_ShowTooltip(ByVal sender As Object, ByVal e As C1.Win.C1Chart.ShowTooltipEventArgs) Handles C1Chart1.ShowTooltip
        ' C-style formats applied through CAnsiCFormatProvider: one decimal for distances and
        ' scales, none for gain and index, two for the corrected level index.
        Dim r_strFormat1 As String = "%5.1lf"
        Dim r_strFormat As String = "%5.0lf"
        Dim r_strFormat2 As String = "%5.2lf"
        If m_TrendContainer.Count > 0 Then
            Dim NumericalData As CDeviceTrendStructures.SNumericalData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)
            Dim m_Config As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration(m_TrendContainer.Configuration.Length - 1)

            If sender.Equals(Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Item(0)) Then ' tool tip for spectrum data

                With Me.C1Chart1.ChartGroups.Group0
                    ' X values equal their positions, so looking up the point index among the X
                    ' values returns that same index, which is then used for Y and the distance.
                    Dim index As Integer = C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Item(0).X.IndexOf(e.PointIndex) ' get the X index of the current datapoint
                    ' The sample was read as an Int16, so its Y value fits Convert.ToInt16.
                    Dim AmplitudeValue As Integer = Convert.ToInt16(C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Item(0).Y.Item(index)) 'get the Y value of the current datapoint
                    Dim bDeadSpectrum As Boolean = False

                    Dim DistanceValue As Double ' Will contain the distance value in mm
                    Dim CorrectionOffsetinMeter As Double
                    Dim PipeDiameter As Double
                    Dim CorrectedRefractiveIndex As Double

                    Dim intermediateVar As Double
                    Dim NominalRefractiveIndex As Double
                    Dim R_alpha As Double
                    Dim R_d As Double
                    Dim antrad As Double
                    Dim beta0d As Double
                    Dim c_d As Double

                    ' Antenna types 0 and 1 select the first constant and any other type the
                    ' second; the choice feeds the extension, distance-piece and pipe corrections
                    ' below.
                    If m_Config.AntennaType = 1 Or m_Config.AntennaType = 0 Then ' if antenna type is standard PP  or standardPP for A220 
                        beta0d = 0.03106657595854922 'set refraction
                    Else
                        beta0d = 0.03294422615384615 'set refraction
                    End If

                    ' The correction offset and pipe diameter are converted to mm using the
                    ' configured length unit; the offset is then extended by the antenna and
                    ' distance-piece terms.
                    CorrectionOffsetinMeter = Me.GetLengthValueInMillimeters(m_Config.CorrectionOffset, m_Config.LengthUnit)
                    PipeDiameter = Me.GetLengthValueInMillimeters(m_Config.PipeDiameter, m_Config.LengthUnit)
                    CorrectedRefractiveIndex = m_Config.CorrectionFactor

                    ' With an extension, type 1 adds (√2.2 − 1) ≈ 0.4832 of it, so 100 adds about
                    ' 48.3. Other types add (1/√(1 − R_d²) − 1) of it, where R_d is the constant
                    ' divided by 0.0374; that factor is about 0.796 for type 0 and about 1.1125
                    ' for types above 1.
                    If Convert.ToDouble(m_Config.AntennaExtension) > 0 Then
                        R_alpha = Math.Sqrt(2.2) - 1

                        If m_Config.AntennaType = 1 Then
                            CorrectionOffsetinMeter = CorrectionOffsetinMeter + (R_alpha * Convert.ToDouble(m_Config.AntennaExtension))
                        Else
                            R_d = beta0d / 0.037399999999999996
                            ' The square root needs R_d below 1; otherwise no extension term is
                            ' added.
                            If R_d < 1 Then
                                antrad = 1 / Math.Sqrt(1 - (R_d * R_d))
                                CorrectionOffsetinMeter = CorrectionOffsetinMeter + ((antrad - 1) * Convert.ToDouble(m_Config.AntennaExtension))
                            End If
                        End If
                    End If

                    ' A distance piece adds 1/√(1 − c_d²) times its length, the full factor rather
                    ' than the factor minus 1. That is about 1.796 for antenna types 0 and 1 and
                    ' about 2.1125 for other types. Nothing is added when c_d is not below 1.
                    If Convert.ToDouble(m_Config.DistancePiece) > 0 Then

                        c_d = beta0d / 0.037399999999999996

                        If c_d < 1 Then
                            intermediateVar = 1 / Math.Sqrt(1 - (c_d * c_d))
                            CorrectionOffsetinMeter = CorrectionOffsetinMeter + (intermediateVar * Convert.ToDouble(m_Config.DistancePiece))
                        End If
                    End If

                    ' With the pipe enabled and a positive diameter, the correction factor is
                    ' multiplied by √(1 − x²), where x = constant × 1000 / (1.7 × diameter in mm).
                    ' For types 0 and 1 with a 50 mm pipe: x ≈ 31.07 / 85 ≈ 0.3655 and √(1 −
                    ' 0.1336) ≈ 0.9308, so a factor of 1 becomes about 0.931. When x is 1 or more
                    ' the factor stays unchanged.
                    If m_Config.PipeEnable = 1 AndAlso PipeDiameter > 0 Then

                        NominalRefractiveIndex = (beta0d * 1000) / (1.7 * PipeDiameter)

                        If NominalRefractiveIndex < 1 Then
                            NominalRefractiveIndex = Math.Sqrt(1 - (NominalRefractiveIndex * NominalRefractiveIndex))
                            CorrectedRefractiveIndex = CorrectedRefractiveIndex * NominalRefractiveIndex
                        End If
                    End If

                    ' Distance in mm is the index times the mm per line, minus the corrected
                    ' offset, times the corrected factor. For example, index 100, scale 25, offset
                    ' 200 and factor 1 give (2500 − 200) × 1 = 2300 mm.
                    DistanceValue = (((index * NumericalData.fSpectraLinesScale) - CorrectionOffsetinMeter) * CorrectedRefractiveIndex)

                    ' The checks below run in order and each match overwrites the text, so a point
                    ' inside both the plausible window and the TBF window gets the TBF text.
                    ' Indexes up to and including the search-window start get the dead-zone text.
                    If index <= Convert.ToInt32(NumericalData.usSearchWindowStartIndex) Then ' if cursor is between zero and start of search window
                        e.TooltipText = tt_DeadZone + vbLf + _
                                        tt_Gain + String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat + "}", NumericalData.usActualGain) + vbLf + _
                                         tt_Index + String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat + "}", index) + vbLf + _
                                        tt_Amplitude + _
                                         AmplitudeValue.ToString

                        bDeadSpectrum = True
                    End If
                    ' The plausible-window text adds the distance plus the device's corrected
                    ' level index and corrected distance; it is skipped in measuring mode 2.
                    If m_Config.MeasuringMode <> 2 Then
                        If index >= Convert.ToInt32(NumericalData.usPlausibleWindowStartIndex) AndAlso index <= Convert.ToInt32(NumericalData.usPlausibleWindowEndIndex) Then ' if operationbel i bewteen plausible window start and stop
                            e.TooltipText = tt_Plausible_Window + vbLf + _
                                            tt_Gain + String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat + "}", NumericalData.usActualGain) + vbLf + _
                                            tt_Index + String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat + "}", index) + vbLf + _
                                            tt_Amplitude + AmplitudeValue.ToString + vbLf + _
                                            tt_Distance + String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", DistanceValue) + _
                                            " mm" + vbLf + _
                                            "-------------------------------------------- " + vbLf + _
                                            tt_CorrectedLevelIndex + String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat2 + "}", Convert.ToDouble(NumericalData.usCorrectedPeakIndex) / 100) + vbLf + _
                                            tt_CorrectedDistance + String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", NumericalData.valDistance) + " mm"

                            bDeadSpectrum = True
                        End If
                    End If


                    ' The TBF window text is skipped in measuring mode 0 and carries no distance.
                    If m_Config.MeasuringMode <> 0 Then
                        If index >= Convert.ToInt32(NumericalData.usTBFPlausWinStartIndex) AndAlso index <= Convert.ToInt32(NumericalData.usTBFPlausWinEndIndex) Then ' if operationbel i bewteen plausible window start and stop
                            e.TooltipText = tt_TbfPlausibleWindow + vbLf + _
                                            tt_Gain + String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat + "}", NumericalData.usActualGain) + vbLf + _
                                             tt_Index + String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat + "}", index) + vbLf + _
                                            tt_Amplitude + AmplitudeValue.ToString
                            bDeadSpectrum = True
                        End If
                    End If

                    ' Points outside every window get amplitude, gain, index and distance.
                    If Not bDeadSpectrum Then
                        e.TooltipText = tt_Amplitude + _
                                        AmplitudeValue.ToString + vbLf + _
                                        tt_Gain + String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat + "}", NumericalData.usActualGain) + vbLf + _
                                        tt_Index + String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat + "}", index) + vbLf + _
                                        tt_Distance + String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", DistanceValue) + _
                                        " mm" + vbLf

                    End If


                End With

            ElseIf sender.Equals(Me.C1Chart1.Header) Then ' if tooltip is for header then display scale details
                Dim r_measureUnitStrin As String = " mm"
                Dim r_maxVal As Double
                Dim r_minVal As Double
                Dim r_function As String
                Dim r_outputrange As String
                ' The output function code picks the caption and the scale conversion. Codes 1 and
                ' 2 are lengths shown in mm; 3 and 4 go through GetVolumeValueInLiter with the
                ' conversion unit and show " L"; 5 is shown as stored with " %". Code 0 and any
                ' unlisted code give scales of 0, and unlisted codes also leave the function text
                ' unset.
                Select Case m_Config.OutputFct
                    Case 0
                        r_function = "Off"
                        r_maxVal = 0
                        r_minVal = 0
                    Case 1
                        r_function = ttc_Level
                        r_maxVal = GetLengthValueInMillimeters(m_Config.CurrentScale_Max, m_Config.LengthUnit)
                        r_minVal = GetLengthValueInMillimeters(m_Config.CurrentScale_Min, m_Config.LengthUnit)
                    Case 2
                        r_function = ttc_Distance
                        r_maxVal = GetLengthValueInMillimeters(m_Config.CurrentScale_Max, m_Config.LengthUnit)
                        r_minVal = GetLengthValueInMillimeters(m_Config.CurrentScale_Min, m_Config.LengthUnit)
                    Case 3
                        r_function = ttc_Conversion
                        r_measureUnitStrin = " L"
                        r_maxVal = Me.GetVolumeValueInLiter(m_Config.CurrentScale_Max, m_Config.ConversionUnit)
                        r_minVal = Me.GetVolumeValueInLiter(m_Config.CurrentScale_Min, m_Config.ConversionUnit)
                    Case 4
                        r_function = ttc_UllageConversion
                        r_measureUnitStrin = " L"
                        r_maxVal = Me.GetVolumeValueInLiter(m_Config.CurrentScale_Max, m_Config.ConversionUnit)
                        r_minVal = Me.GetVolumeValueInLiter(m_Config.CurrentScale_Min, m_Config.ConversionUnit)
                    Case 5
                        r_function = ttc_Reflection
                        r_measureUnitStrin = " %"
                        r_maxVal = m_Config.CurrentScale_Max
                        r_minVal = m_Config.CurrentScale_Min
                End Select

                ' Output range codes 1, 2, 4, 8 and 16 each map to one range caption; other values
                ' leave it unset.
                Select Case m_Config.OutputRange
                    Case 1
                        r_outputrange = ttc_4_20
                    Case 2
                        r_outputrange = ttc_4_20E22
                    Case 4
                        r_outputrange = ttc_4_20E3_6
                    Case 8
                        r_outputrange = ttc_3_8_20_5E22
                    Case 16
                        r_outputrange = ttc_3_8_20_5E3_6
                End Select
                ' Both branches build the same configuration summary and differ only in the last
                ' line: 0 gives the FALSE text and any other value the TRUE text. Tank height and
                ' blocking distance are converted to mm, while time constant and tracing velocity
                ' are shown as stored.
                If m_Config.EmptySpectrumEnable = 0 Then ' if label is for empty spectrum
                    e.TooltipText = ttc_Tag + m_Config.Tag + vbLf + _
                                    "--------------------------------------------------------------" + vbLf + _
                                    ttc_TankHeight + (String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", GetLengthValueInMillimeters(m_Config.TankHeight, m_Config.LengthUnit))) + " mm" + vbLf + _
                                    ttc_OutputFunction + r_function + vbLf + ttc_OutputRange + r_outputrange + vbLf + _
                                    ttc_MinimumScale + (String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", r_minVal)) + r_measureUnitStrin + vbLf + _
                                    ttc_MaximumScale + (String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", r_maxVal)) + r_measureUnitStrin + vbLf + _
                                    ttsc_BlockingDistance + " = " + (String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", GetLengthValueInMillimeters(m_Config.BlockingDistance, m_Config.LengthUnit))) + " mm" + vbLf + _
                                    ttsc_TimeConstant + (String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", m_Config.TimeConstant)) + " s" + vbLf + _
                                    ttsc_TracingVelocity + (String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", m_Config.TracingVelocity)) + " m/mn" + vbLf + vbLf + _
                                    "--------------------------------------------------------------" + vbLf + _
                                    tt_CorrectedSpectrum + vbLf + _
                                    tt_EmptySpecEnableFALSE 'Corrected spectrum disabled

                Else
                    e.TooltipText = ttc_Tag + m_Config.Tag + vbLf + _
                                    "--------------------------------------------------------------" + vbLf + _
                                    ttc_TankHeight + (String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", GetLengthValueInMillimeters(m_Config.TankHeight, m_Config.LengthUnit))) + " mm" + vbLf + _
                                    ttc_OutputFunction + r_function + vbLf + ttc_OutputRange + r_outputrange + vbLf + _
                                    ttc_MinimumScale + (String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", r_minVal)) + r_measureUnitStrin + vbLf + _
                                    ttc_MaximumScale + (String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", r_maxVal)) + r_measureUnitStrin + vbLf + _
                                    ttsc_BlockingDistance + " = " + (String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", GetLengthValueInMillimeters(m_Config.BlockingDistance, m_Config.LengthUnit))) + " mm" + vbLf + _
                                    ttsc_TimeConstant + (String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", m_Config.TimeConstant)) + " s" + vbLf + _
                                    ttsc_TracingVelocity + (String.Format(New IXRIRIO.CommonTools2.CAnsiCFormatProvider, "{0:" + r_strFormat1 + "}", m_Config.TracingVelocity)) + " m/mn" + vbLf + vbLf + _
                                    "--------------------------------------------------------------" + vbLf + _
                                    tt_CorrectedSpectrum + vbLf + _
                                    tt_EmptySpecEnableTRUE
                End If
            ElseIf sender.Equals(Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList.Item(0)) Then
                ' The threshold line's tooltip is just its name.
                e.TooltipText = tt_Threshold
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reports pointer moves only inside the plot area, converting the pixels to Group0 data
    ''' coordinates first.
    ''' </summary>
    Private Sub C1Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1Chart1.MouseMove

        Dim l_DX As Double
        Dim l_DY As Double
        If C1Chart1.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.PlotArea Then
            With C1Chart1.ChartGroups.Group0
                .CoordToDataCoord(e.X, e.Y, l_DX, l_DY)
            End With
            RaiseEvent MouseOverChart(e.X, e.Y, l_DX, l_DY)

        End If
    End Sub

    ''' <summary>
    ''' Lets zooms through but blocks a pan that would leave the scroll ranges. A pan moves min and
    ''' max by the same amount, so the two differences match: X 0 to 100 moved to 10 to 110 gives
    ''' −10 and −10. That move is cancelled if 110 exceeds the X scroll-bar maximum. Unequal
    ''' differences mean a zoom, which is not limited here.
    ''' </summary>
    Private Sub C1Chart1_Transform(ByVal sender As Object, ByVal e As C1.Win.C1Chart.TransformEventArgs) Handles C1Chart1.Transform

        Dim l_DX2 As Double
        Dim l_DY2 As Double
        Dim l_DX As Double
        Dim l_DY As Double

        With Me.C1Chart1.ChartArea
            l_DX = .AxisX.Min - e.MinX
            l_DX2 = .AxisX.Max - e.MaxX
            l_DY = .AxisY.Min - e.MinY
            l_DY2 = .AxisY.Max - e.MaxY
            If (Math.Abs(l_DX - l_DX2) < 0.00001 And Math.Abs(l_DY - l_DY2) < 0.00001) Then

                e.Cancel = e.MinX < .AxisX.ScrollBar.Min Or e.MaxX > .AxisX.ScrollBar.Max Or _
                 e.MinY < .AxisY.ScrollBar.Min Or e.MaxY > .AxisY.ScrollBar.Max
            End If
        End With
        ' Every transform, whether allowed or cancelled, flags a rebuild for the next plot-area
        ' paint.
        m_IsUpdateOfAlarmAreaToDo = True

    End Sub

    ''' <summary>
    ''' Keeps the Y2 scroll-bar zoom equal to Y's, then, after a transform, rebuilds the chart.
    ''' </summary>
    Private Sub C1Chart1_PaintPlotArea(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles C1Chart1.PaintPlotArea
        Me.C1Chart1.ChartArea.AxisY2.ScrollBar.Scale = Me.C1Chart1.ChartArea.AxisY.ScrollBar.Scale
        If m_IsUpdateOfAlarmAreaToDo Then
            ' UpdateControl recomputes the scroll limits, zones and labels for the new view;
            ' clearing the flag afterwards means only the first paint after a transform does this.
            UpdateControl()
            m_IsUpdateOfAlarmAreaToDo = False
        End If
    End Sub

    ''' <summary>
    ''' Re-places the zones and peak labels when something that moves them has changed since the
    ''' last paint: the record count, the Y or X axis maximum, or the chart-area width or height.
    ''' Because the checks are ElseIf, only the first change found is recorded per paint; the others
    ''' are picked up on later paints.
    ''' </summary>
    Private Sub C1Chart1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles C1Chart1.Paint
        If m_TrendContainer.Count > 0 Then
            ' A new record count also records the current size, so the size branches do not fire
            ' again for the same change.
            If m_Currentblock <> m_TrendContainer.Count Then
                m_Currentblock = m_TrendContainer.Count
                m_CurrentWidth = Me.C1Chart1.ChartArea.Size.Width
                m_CurrentHeight = Me.C1Chart1.ChartArea.Size.Height
                PositionLabels()
            ElseIf m_CurrentYMax <> Me.C1Chart1.ChartArea.AxisY.Max Then
                m_CurrentYMax = Me.C1Chart1.ChartArea.AxisY.Max
                PositionLabels()
            ElseIf m_CurrentXMax <> Me.C1Chart1.ChartArea.AxisX.Max Then
                m_CurrentXMax = Me.C1Chart1.ChartArea.AxisX.Max
                PositionLabels()
            ElseIf Me.C1Chart1.ChartArea.Size.Width <> m_CurrentWidth Then
                m_CurrentWidth = Me.C1Chart1.ChartArea.Size.Width
                PositionLabels()
            ElseIf Me.C1Chart1.ChartArea.Size.Height <> m_CurrentHeight Then
                m_CurrentHeight = Me.C1Chart1.ChartArea.Size.Height
                PositionLabels()
            End If
        End If
    End Sub

#End Region

End Class
