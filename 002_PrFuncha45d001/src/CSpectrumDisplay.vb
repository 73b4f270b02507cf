''' <summary>
''' CSpectrumDisplay
''' This UserControl is used to show the spectrum signal
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' </history>


Imports System.ComponentModel
Imports JALDETO.GUI
Imports C1.Win.C1Chart

''' <summary>
''' This control renders spectra as chart series and draws the window bars, peak triangles and
''' tank-bottom area directly in Paint. Series and labels are addressed by position and name as the
''' designer property bag lays them out.
''' </summary>
Public Class CSpectrumDisplay
#Region "Declarations" 'for the members of this class
    'variables
    Private m_PenPlaus As Pen
    Private m_PenSrch As Pen
    Private m_PenTol As Pen
    Private m_BrushLocal As Brush
    Private m_BrushIndex As Brush
    Private m_BrushFTB As Brush
    Private m_BrushBottom As Brush
    Private m_GainFactor As Integer
    Private m_EmptyGainFactor As Integer
    Private m_SpectrumType As EnSpectrumType
    Private m_SpectSignals As SSpectSignals
    Private m_SpectInternal As SSpectData
    Private m_spc As Integer()
    Private m_corr As Integer()
    Private m_xFactor As Double
    Private m_xOffset As Double
    Private m_oldSpcVal As Integer
    Private m_oldGain As Integer
    ''' <summary>
    ''' These hold the last visible X and Y maxima seen in Paint, used to decide whether the lines
    ''' need rebuilding.
    ''' </summary>
    Private m_oldXMax As Double
    Private m_oldYMax As Double
    Private m_XAxis As EnXAxis
    ''' <summary>
    '''<para> <b><u>GAIN_MAX</u></b> </para>
    '''<para><b>Description:</b> maximum value for gain</para>
    ''' </summary>
    Private Const GAIN_MAX As Integer = 8
    ''' <summary>
    '''<para> <b><u>Y_AMPLITUDE</u></b> </para>
    '''<para><b>Description:</b> represents 100% of the amplitude in the chart <BR/>
    ''' <zero.Value></zero.Value></para>
    ''' </summary>
    Private Const Y_AMPLITUDE As Integer = 35000
    ''' <summary>
    '''<para> <b><u>TANK_BOT_1</u></b> </para>
    '''<para><b>Description:</b> length scaled factor for the bottom scraper</para>
    ''' </summary>
    Private Const TANK_BOT_1 As Integer = 10
    ''' <summary>
    '''<para> <b><u>TANK_BOT_2</u></b> </para>
    '''<para><b>Description:</b> higher length scaled factor for the bottom scraper</para>
    ''' </summary>
    Private Const TANK_BOT_2 As Integer = 20
    ''' <summary>
    '''<para> <b><u>SCR_WIDTH</u></b> </para>
    '''<para><b>Description:</b> chart scroll bar width</para>
    ''' </summary>
    Private Const SCR_WIDTH As Integer = 15
    ''' <summary>
    '''<para> <b><u>PLAUS_Y</u></b> </para>
    '''<para><b>Description:</b> chart's plausible window plot position</para>
    ''' </summary>
    Private Const PLAUS_Y As Integer = 39
    ''' <summary>
    '''<para> <b><u>SEARCH_Y</u></b> </para>
    '''<para><b>Description:</b> chart's search window plot position</para>
    ''' </summary>
    Private Const SEARCH_Y As Integer = 43
    ''' <summary>
    '''<para> <b><u>FTB_TOL_Y</u></b> </para>
    '''<para><b>Description:</b> chart's ftb tolerance window plot position</para>
    ''' </summary>
    Private Const FTB_TOL_Y As Integer = 6
    ''' <summary>
    '''<para> <b><u>PEAK_LOCAL_Y</u></b> </para>
    '''<para><b>Description:</b> chart's peak local y axis coordinate</para>
    ''' </summary>
    Private Const PEAK_LOCAL_Y As Integer = 35
    ''' <summary>
    '''<para> <b><u>PEAK_INDEX_Y</u></b> </para>
    '''<para><b>Description:</b> chart's peak index y axis coordinate</para>
    ''' </summary>
    Private Const PEAK_INDEX_Y As Integer = 43
    ''' <summary>
    '''<para> <b><u>PEAK_CORR_Y</u></b> </para>
    '''<para><b>Description:</b> chart's peak corrected y axis coordinate</para>
    ''' </summary>
    Private Const PEAK_CORR_Y As Integer = 17
    ''' <summary>
    '''<para> <b><u>PEAK_COMP_Y</u></b> </para>
    '''<para><b>Description:</b> chart's peak computer y axis coordinate</para>
    ''' </summary>
    Private Const PEAK_COMP_Y As Integer = 17
    ''' <summary>
    '''<para> <b><u>LINEWIDTH</u></b> </para>
    '''<para><b>Description:</b> chart's horizontal line width</para>
    ''' </summary>
    Private Const LINEWIDTH As Integer = 2
    ''' <summary>
    '''<para> <b><u>m_Caption</u></b> </para>
    '''<para><b>Description:</b> This member contains the caption of the trend object</para>
    ''' </summary>
    Private m_Caption As String = "Time Signal"
    ''' <summary>
    '''<para> <b><u>m_MenuEntry</u></b> </para>
    '''<para><b>Description:</b> This member contains the menu entry of the trend object</para>
    ''' </summary>
    Private m_MenuEntry As String = "Time Signal"
    ''' <summary>
    '''<para> <b><u>m_TrendContainer/u></b> </para>
    '''<para><b>Description:</b> This member is the reference to the trend - container of the CDeviceTrend</para>
    ''' </summary>
    Private m_TrendContainer As IDeviceTrendContainer
    ''' <summary>
    '''<para> <b><u>m_Translator</u></b> </para>
    '''<para><b>Description:</b>translator Object</para>
    ''' </summary>
    Private m_Translator As CJaldetoPrivateGUITranslator
    ''' <summary>
    '''<para> <b><u>m_DrawCorrected</u></b> </para>
    '''<para><b>Description:</b>Draw corrected Horizontal-Line</para>
    ''' </summary>
    Private m_DrawCorrected As Boolean = False
    '''<para> <b><u>m_ConfigControl</u></b> </para>
    '''<para><b>Description:</b>to access to the TimeSignalConfigControl</para>
    ''' </summary>
    Private m_ConfigControl As CTimeSignalConfigControl

#End Region
#Region "Events" 'Events that this control can send to its parents
    ''' <summary>
    ''' None means no spectrum is shown: updates are ignored and mouse positions are not reported.
    ''' </summary>
    Enum EnSpectrumType
        None
        PowerSpectrum
        CorrectedSpectrum
        EmptySpectrum
        CombinedSpectrum
    End Enum

    Enum EnXAxis
        Indices
        Meters
    End Enum

    ''' <summary>
    ''' Index fields are spectrum bins. Each is placed at bin times m_xFactor plus m_xOffset.
    ''' </summary>
    Structure SSpectData
        Dim nSigVal As Integer         'power spetrum size
        Dim nDftVal As Integer         'power spetrum FFT size
        Dim nSpcVal As Integer         'spectrum size
        Dim actualGain As Integer       'spectrum total gain (VCO + bridge)
        Dim WinFunc As Integer         'apodizing window function
        Dim ignFirstSigVal As Boolean     'ignore first signal value ?
        Dim PowerShiftOffset As Integer   'positive shift operation for power spectrum
        Dim espActive As Boolean          'espectrum in Power-Spectra
        Dim espCmplx As Boolean           'espectrum complex or real
        Dim emptyGain As Integer          'espctrum total gain (VCO + bridge)
        Dim ofdActive As Boolean          'overfill detect algoritm active
        Dim ftbFunc As Integer         'flow to bypass function
        Dim MaxPeakAmp As Integer      'corr. peak amplitude
        Dim MaxPeakIndex As Integer    'corr. peak input index
        Dim MinPeakAmp As Integer      'minimum peak amplitude
        Dim ftbMaxPeakIndex As Integer 'maximum peak index
        Dim Threshold As Integer       'threshold
        Dim ThresHigh As Integer       'threshold up
        Dim ftbThreshold As Integer    'threshold for TBF
        Dim bdeMaxIndex As Integer     'OFD max. peak index
        Dim bdeMaxAmp As Integer       'OFD max. peak amplitude
        Dim BotLoIndex As Integer      'TB index low
        Dim BotHiIndex As Integer      'TB index high
        Dim PlausMin As Integer        'plausible minimum
        Dim PlausMax As Integer        'plausible maximum
        Dim ftbPlausMin As Integer     'plausible minimum for TBF
        Dim ftbPlausMax As Integer     'plausible maximum for TBF
        Dim ftbTolMin As Integer       'tollerance minimum for TBF
        Dim ftbTolMax As Integer       'tollerance maximum for TBF
        Dim StartIndex As Integer      'search window start index
        Dim StopIndex As Integer       'search window stop index
        Dim ftbStopIndex As Integer    'search window stop index
        Dim CorrPeakLoc As Integer     'corr. peak sub-bin location
        Dim CorrPeakIndex As Integer   'corr. peak input index
        Dim ftbCorrPeak As Integer     'first TBF peak sub-bin location
        Dim ftbCompPeak As Integer     'second TBF peak sub-bin location
        Dim MreActive As Boolean           'MRE algoritm active
        Dim MreInd() As Integer         'MRE peaks index
        Dim GainCorrected As Boolean       'gain corrected ?
        Dim vcoScaleFact As Double     'VCO scale factor
        Dim offset As Double           'correction offset
        Dim antElong As UInt16         'antenna elongation
        Dim flangeDist As UInt16       'flange distance
        Dim corrFact As Double         'correction factor
        Dim pipeEna As Boolean             'piep measure
        Dim pipeDia As Single          'pipe diameter
    End Structure

    Structure SSpectSignals
        Dim sig() As Integer       'power spetrum signal
        Dim esp() As Integer       'espctrum aboute signal
        Dim espCmplx() As Integer  'complex espctrum signal
    End Structure

    ''' <summary>
    ''' a_pX and a_pY are pixel positions on the chart, and a_dX and a_dY are data coordinates.
    ''' </summary>
    Event MouseOverChart(ByVal a_pX As Integer, ByVal a_pY As Integer, ByVal a_dX As Double, ByVal a_dY As Double)


#End Region
#Region "Constructors" 'Constructors

    ''' <summary>
    '''<para> <b><u>New</u></b> </para>
    ''' <para><b>Parameter:</b></para>
    ''' <para><b>Description:</b> Standard Constructor</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PrivateInit()
    End Sub
#End Region
#Region "PublicProperties"
    ''' <summary>
    ''' Drawing relies on the series order and label names, so changing them through this property
    ''' can break it.
    ''' </summary>
    Public ReadOnly Property Chart() As C1.Win.C1Chart.C1Chart
        Get
            Return Me.C1Chart1
        End Get
    End Property
#End Region
#Region "Implementation" 'Implementation of the Methods and properties specified in the interface

    ''' <summary>
    '''<para> <b><u>PrivateInit</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para><b>Description:</b> Init initialisation</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>    
    Private Sub PrivateInit()
        ' These stock brushes come from the shared Brushes class and are not disposed in
        ' PrivateDone. Only the pens and m_BrushBottom are disposed.
        m_BrushLocal = Brushes.SlateBlue
        m_BrushIndex = Brushes.Blue
        m_BrushFTB = Brushes.DeepPink
        ' Alpha 128 of 255 keeps the spectrum bars visible under the tank-bottom area.
        m_BrushBottom = New SolidBrush(Color.FromArgb(128, Color.MediumSlateBlue))
        m_PenPlaus = New Pen(Color.SlateBlue, LINEWIDTH)
        m_PenSrch = New Pen(Color.Blue, LINEWIDTH)
        m_PenTol = New Pen(Color.DeepSkyBlue, LINEWIDTH)
        m_XAxis = EnXAxis.Indices
        m_xFactor = 1
        m_xOffset = 0
        ' Zero in m_oldSpcVal and m_oldGain means nothing has been drawn yet, which forces the
        ' first draw to reset zoom and the Y range.
        m_oldSpcVal = 0
        m_oldGain = 0
    End Sub

    ''' <summary>
    '''<para> <b><u>PrivateDone</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para><b>Description:</b> PrivateDone release all members</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>     
    Private Sub PrivateDone()
        If Not IsNothing(m_PenPlaus) Then m_PenPlaus.Dispose()
        If Not IsNothing(m_PenSrch) Then m_PenSrch.Dispose()
        If Not IsNothing(m_PenTol) Then m_PenTol.Dispose()
        If Not IsNothing(m_BrushBottom) Then m_BrushBottom.Dispose()
    End Sub

    ''' <summary>
    '''<para> <b><u>CorrectGain</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para><b>Description:</b> Correct the spectra gain factor</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>    
    Private Sub CorrectGain()
        ' Both factors are always 1, so amplitudes are plotted unscaled and the Y range stays 0 to
        ' Y_AMPLITUDE.
        m_GainFactor = 1
        m_EmptyGainFactor = 1
    End Sub

    ''' <summary>
    '''<para> <b><u>CalcXAxis</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para><b>Description:</b> Calculate the X Axis factor and offset</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>    
    Private Sub CalcXAxis()
        Dim factor As Double

        If (m_XAxis = EnXAxis.Indices) Then
            'index based x-axis
            m_xFactor = 1
            m_xOffset = 0
        Else
            'meter based x-axis
            m_xOffset = -(m_SpectInternal.offset + m_SpectInternal.antElong * 0.58 + m_SpectInternal.flangeDist * 0.00158)
            m_xFactor = m_SpectInternal.corrFact * m_SpectInternal.vcoScaleFact
            'pipe diameter correction
            If m_SpectInternal.pipeEna And m_SpectInternal.pipeDia > 0 Then
                ' This correction applies only when pipeDia exceeds 19.3556, and it shrinks the
                ' factor by sqrt(1 - factor²). Example: pipeDia 38.7112 gives factor 0.5 and a
                ' multiplier of about 0.866.
                factor = 19.3556 / m_SpectInternal.pipeDia
                If factor < 1 Then
                    m_xFactor = m_xFactor * Math.Sqrt(1 - (factor * factor))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    '''<para> <b><u>CalcSpectrum</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para><b>Description:</b>Calculate the spectrum data</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>    
    Private Sub CalcSpectrum()
        ' sig must be no longer than nDftVal, or CopyTo throws; shorter input leaves zeros at the
        ' end. Only the first nSpcVal bins are kept.
        ReDim m_spc(m_SpectInternal.nDftVal - 1)
        m_SpectSignals.sig.CopyTo(m_spc, 0)

        ReDim m_corr(m_SpectInternal.nDftVal - 1)
        ' m_corr starts as an exact copy of m_spc, and nothing in this method changes it.
        m_spc.CopyTo(m_corr, 0)

        ReDim Preserve m_spc(m_SpectInternal.nSpcVal - 1)
        ReDim Preserve m_corr(m_SpectInternal.nSpcVal - 1)
    End Sub


    ''' <summary>
    '''<para> <b><u>CalcAbsEsp</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para><b>Description:</b>Calculate the spectrum</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Private Sub CalcAbsEsp()
        ' espCmplx is copied as is into an nDftVal-long array with zero padding, then cut to
        ' nSpcVal bins. It must not be longer than nDftVal, or CopyTo throws.
        ReDim m_SpectSignals.esp(m_SpectInternal.nDftVal - 1)
        m_SpectSignals.espCmplx.CopyTo(m_SpectSignals.esp, 0)
        ReDim Preserve m_SpectSignals.esp(m_SpectInternal.nSpcVal - 1)
    End Sub

    ''' <summary>
    '''<para> <b><u>DrawChartLines</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para><b>Description:</b>Draws the chart lines</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Private Sub DrawChartLines()
        Dim serMax, serMin, serThres, serBlkDi, serBot, serIdx As ChartDataSeries
        Dim lblMax, lblMin, lblBlk As C1.Win.C1Chart.Label

        ' Series are taken by position in Group0 as the property bag lays them out: 0 maximum
        ' peak, 1 minimum peak, 2 control threshold, 3 block distance, 4 tank bottom, 5 tbf index.
        ' Reordering them in the chart breaks this method and the label anchors.
        serMax = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0)
        serMin = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(1)
        serThres = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(2)
        serBlkDi = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(3)
        serBot = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(4)
        serIdx = C1Chart1.ChartGroups.Group0.ChartData.SeriesList(5)
        lblMax = C1Chart1.ChartLabels("LblMax")
        lblMin = C1Chart1.ChartLabels("LblMin")
        lblBlk = C1Chart1.ChartLabels("LblBlk")

        If (m_SpectrumType = EnSpectrumType.CorrectedSpectrum) Or (m_SpectrumType = EnSpectrumType.CombinedSpectrum) Then

            'corrected peak index
            With serMax
                .X.Clear()
                .Y.Clear()
                ' Three points at one height draw a flat line from the peak to the end of the
                ' spectrum. The middle point sits on the visible right edge because LblMax is
                ' attached to point 1 of this series, so the label follows the view. For that
                ' reason Paint rebuilds these lines whenever AxisX.Max changes.
                .X.Add((m_SpectInternal.MaxPeakIndex * m_xFactor + m_xOffset))
                .X.Add(C1Chart1.ChartArea.AxisX.Max)
                .X.Add((m_SpectInternal.nSpcVal * m_xFactor + m_xOffset))
                .Y.Add(m_GainFactor * m_SpectInternal.MaxPeakAmp)
                .Y.Add(m_GainFactor * m_SpectInternal.MaxPeakAmp)
                .Y.Add(m_GainFactor * m_SpectInternal.MaxPeakAmp)
            End With
            lblMax.Text = (m_GainFactor * m_SpectInternal.MaxPeakAmp).ToString

            'minimum peak amplitude
            With serMin
                .X.Clear()
                .Y.Clear()
                .X.Add((m_xOffset))
                .X.Add(C1Chart1.ChartArea.AxisX.Max)
                .X.Add((m_SpectInternal.nSpcVal * m_xFactor + m_xOffset))
                .Y.Add(m_GainFactor * m_SpectInternal.MinPeakAmp)
                .Y.Add(m_GainFactor * m_SpectInternal.MinPeakAmp)
                .Y.Add(m_GainFactor * m_SpectInternal.MinPeakAmp)
            End With
            lblMin.Text = "Min. " + (m_GainFactor * m_SpectInternal.MinPeakAmp).ToString

            'threshold
            With serThres
                .X.Clear()
                .Y.Clear()
                ' This is a step line. ThresHigh runs from the start to BotLoIndex, where the
                ' repeated x makes a vertical drop to Threshold. With ftbFunc > 0, a second drop
                ' at StopIndex switches to ftbThreshold up to the end. The X and Y lists must grow
                ' in step, so both If blocks use the same test and each list gets four or six
                ' points.
                .X.Add((m_xOffset))
                .X.Add((m_SpectInternal.BotLoIndex * m_xFactor + m_xOffset))
                .X.Add((m_SpectInternal.BotLoIndex * m_xFactor + m_xOffset))
                If m_SpectInternal.ftbFunc > 0 Then
                    .X.Add((m_SpectInternal.StopIndex * m_xFactor + m_xOffset))
                    .X.Add((m_SpectInternal.StopIndex * m_xFactor + m_xOffset))
                End If
                .X.Add((m_SpectInternal.nSpcVal * m_xFactor + m_xOffset))

                .Y.Add(m_GainFactor * m_SpectInternal.ThresHigh)
                .Y.Add(m_GainFactor * m_SpectInternal.ThresHigh)
                .Y.Add(m_GainFactor * m_SpectInternal.Threshold)
                .Y.Add(m_GainFactor * m_SpectInternal.Threshold)
                If m_SpectInternal.ftbFunc > 0 Then
                    .Y.Add(m_GainFactor * m_SpectInternal.ftbThreshold)
                    .Y.Add(m_GainFactor * m_SpectInternal.ftbThreshold)
                End If
            End With

            'bock distance
            With serBlkDi
                .X.Clear()
                .Y.Clear()
                If (m_SpectInternal.ofdActive) Then
                    With serBlkDi
                        ' This is a vertical line at bdeMaxIndex. Point 1 is at the visible top so
                        ' that LblBlk, attached to it, stays in view, and point 2 reaches the top
                        ' of the full Y range. When ofdActive is False the series stays empty and
                        ' LblBlk keeps its previous text.
                        .X.Add((m_SpectInternal.bdeMaxIndex * m_xFactor + m_xOffset))
                        .X.Add((m_SpectInternal.bdeMaxIndex * m_xFactor + m_xOffset))
                        .X.Add((m_SpectInternal.bdeMaxIndex * m_xFactor + m_xOffset))
                        .Y.Add(0)
                        .Y.Add(C1Chart1.ChartArea.AxisY.Max)
                        .Y.Add(C1Chart1.ChartArea.AxisY.ScrollBar.Max)
                    End With
                    lblBlk.Text = "BD " + vbNewLine + m_SpectInternal.bdeMaxAmp.ToString("G6")
                End If
            End With

            'tbf index
            With serIdx
                .X.Clear()
                .Y.Clear()
                If m_SpectInternal.ftbFunc > 0 Then
                    ' This is a vertical line from 0 to the top of the full AxisY2 range.
                    .X.Add((m_SpectInternal.StopIndex * m_xFactor + m_xOffset))
                    .X.Add((m_SpectInternal.StopIndex * m_xFactor + m_xOffset))
                    .Y.Add(0)
                    .Y.Add(C1Chart1.ChartArea.AxisY2.ScrollBar.Max)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    '''<para> <b><u>DrawTriangle</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para>a_Graphics As Graphics, a_Brush As Brush, a_X As Integer, a_Y As Integer, a_Size As Integer</para>
    '''<para><b>Description:</b>Draws the triangle</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Private Sub DrawTriangle(ByVal a_Graphics As Graphics, ByVal a_Brush As Brush, ByVal a_X As Integer, ByVal a_Y As Integer, ByVal a_Size As Integer)
        Dim s(3) As Point

        ' This fills a triangle with its apex at (a_X, a_Y) and its base a_Size pixels lower, so
        ' it points up. With a_Size 6 the base is 12 pixels wide. s(3) repeats s(0) to close the
        ' outline.
        s(0).X = a_X
        s(0).Y = a_Y
        s(1).X = a_X + a_Size
        s(1).Y = a_Y + a_Size
        s(2).X = a_X - a_Size
        s(2).Y = a_Y + a_Size
        s(3) = s(0)

        a_Graphics.FillPolygon(a_Brush, s)
    End Sub

    ''' <summary>
    '''<para> <b><u>DrawChartExtras</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para><b>Parameter:</b></a_Graphicsa_Graphics to draw the chart's extras</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Private Sub DrawChartExtras(ByVal a_Graphics As Graphics)
        Dim iIndexY1 As Integer
        Dim iIndexY2 As Integer
        Dim iPlausL2R As Integer
        Dim iPlausR2L As Integer
        Dim iPlausMin As Integer
        Dim iPlausMax As Integer
        Dim iStop As Integer
        Dim iStlEndY As Integer
        Dim iStlEndLft As Integer
        Dim iStlEndRgt As Integer
        Dim iCompPeakX As Integer
        Dim iStlMidRgt As Integer
        Dim iCloPeakY As Integer
        Dim iLocPeakY As Integer
        Dim chartMax As Double
        Dim chartMin As Double
        Dim iCloPeakX As Integer
        Dim iLocPeakX As Integer
        Dim iOrigPeakX As Integer
        Dim iPlausY As Integer
        Dim iTolY As Integer
        Dim iSrchY As Integer
        Dim aP(6) As Point

        If (m_SpectrumType = EnSpectrumType.CorrectedSpectrum) Or (m_SpectrumType = EnSpectrumType.CombinedSpectrum) Then
            'get the maximum and minimum value in the y axe
            chartMax = C1Chart1.ChartArea.AxisY.Max
            chartMin = C1Chart1.ChartArea.AxisY.Min

            With C1Chart1.ChartGroups.Group0

                ' These are the pixel corners of the visible plot. iOrigPeakX and iPlausY get the
                ' left and bottom edges, and iStop and iSrchY get the right and top edges. Every
                ' shape below is measured from these four values, whatever the names suggest.
                .DataCoordToCoord(C1Chart1.ChartArea.AxisX.Min, chartMin, iOrigPeakX, iPlausY)
                .DataCoordToCoord(C1Chart1.ChartArea.AxisX.Max, chartMax, iStop, iSrchY)

                'y-axis plaus
                .DataCoordToCoord((m_SpectInternal.PlausMin * m_xFactor + m_xOffset), 0, iPlausL2R, iStlEndY)
                .DataCoordToCoord((m_SpectInternal.PlausMax * m_xFactor + m_xOffset), 0, iPlausR2L, iStlEndY)
                'y-axis search
                .DataCoordToCoord((m_SpectInternal.StartIndex * m_xFactor + m_xOffset), 0, iIndexY2, iStlEndY)
                If m_SpectInternal.ftbFunc > 0 Then
                    .DataCoordToCoord((m_SpectInternal.ftbStopIndex * m_xFactor + m_xOffset), 0, iIndexY1, iStlEndY)
                    'x-axis FTB plaus
                    .DataCoordToCoord((m_SpectInternal.ftbPlausMin * m_xFactor + m_xOffset), 0, iPlausMin, iStlEndY)
                    .DataCoordToCoord((m_SpectInternal.ftbPlausMax * m_xFactor + m_xOffset), 0, iPlausMax, iStlEndY)
                    'x-axis FTB tolerance
                    .DataCoordToCoord((m_SpectInternal.ftbTolMin * m_xFactor + m_xOffset), 0, iTolY, iStlEndY)
                    .DataCoordToCoord((m_SpectInternal.ftbTolMax * m_xFactor + m_xOffset), 0, iLocPeakY, iStlEndY)

                    .DataCoordToCoord((m_SpectInternal.ftbCorrPeak * m_xFactor + m_xOffset), 0, iCloPeakY, iStlEndY)
                    .DataCoordToCoord((m_SpectInternal.ftbCompPeak * m_xFactor + m_xOffset), 0, iCompPeakX, iStlEndY)
                Else
                    .DataCoordToCoord((m_SpectInternal.StopIndex * m_xFactor + m_xOffset), 0, iIndexY1, iStlEndY)
                    ' Without TBF, the third plausible segment collapses onto the right edge. Its
                    ' test below then fails, and the second segment runs to the right edge.
                    iPlausMin = iStop
                    iPlausMax = iStop
                End If
                'x-axis for the local peak
                .DataCoordToCoord((m_SpectInternal.CorrPeakLoc * m_xFactor + m_xOffset), 0, iLocPeakX, iStlEndY)
                'x-axis for the corrected peak
                .DataCoordToCoord((m_SpectInternal.CorrPeakIndex * m_xFactor + m_xOffset), 0, iCloPeakX, iStlEndY)

                'x-axis for the tank bottom
                .DataCoordToCoord((m_SpectInternal.BotHiIndex * m_xFactor + m_xOffset), 0, iStlEndRgt, iStlEndY)
                .DataCoordToCoord((m_SpectInternal.BotLoIndex * m_xFactor + m_xOffset), 0, iStlEndLft, iStlEndY)
                .DataCoordToCoord((m_SpectInternal.StopIndex * m_xFactor + m_xOffset), 0, iStlMidRgt, iStlEndY)
            End With

            ' The plausible-window bar, PLAUS_Y pixels below the plot bottom, marks the ranges
            ' outside the windows. These run from the left edge to PlausMin, from PlausMax to
            ' ftbPlausMin, and from ftbPlausMax to the right edge. Each end is clamped to the
            ' visible x range.
            If iPlausL2R > iOrigPeakX Then a_Graphics.DrawLine(m_PenPlaus, (iOrigPeakX), (iPlausY + PLAUS_Y), (Math.Min(iPlausL2R, iStop)), (iPlausY + PLAUS_Y))

            If (iStop > iPlausR2L And iOrigPeakX < iPlausMin) Then a_Graphics.DrawLine(m_PenPlaus, (Math.Max(iPlausR2L, iOrigPeakX)), (iPlausY + PLAUS_Y), (Math.Min(iPlausMin, iStop)), (iPlausY + PLAUS_Y))

            If iPlausMax < iStop Then a_Graphics.DrawLine(m_PenPlaus, (Math.Max(iPlausMax, iOrigPeakX)), (iPlausY + PLAUS_Y), iStop, (iPlausY + PLAUS_Y))

            ' The search bar, SEARCH_Y pixels below the bottom, covers the left edge to StartIndex
            ' and the stop index to the right edge. With TBF the stop index is ftbStopIndex.
            If iIndexY2 > iOrigPeakX Then a_Graphics.DrawLine(m_PenSrch, (iOrigPeakX), (iPlausY + SEARCH_Y), (Math.Min(iIndexY2, iStop)), (iPlausY + SEARCH_Y))

            If iIndexY1 < iStop Then a_Graphics.DrawLine(m_PenSrch, (Math.Max(iIndexY1, iOrigPeakX)), (iPlausY + SEARCH_Y), iStop, (iPlausY + SEARCH_Y))

            If (m_SpectInternal.ftbFunc > 0) Then
                If iStop > iTolY And iOrigPeakX < iLocPeakY Then
                    ' The TBF tolerance bar is drawn FTB_TOL_Y pixels above the plot top, between
                    ' ftbTolMin and ftbTolMax.
                    a_Graphics.DrawLine(m_PenTol, (Math.Max(iTolY, iOrigPeakX)), (iSrchY - FTB_TOL_Y), (Math.Min(iLocPeakY, iStop)), (iSrchY - FTB_TOL_Y))
                End If
            End If

            ' A marker is drawn only when its x pixel lies inside the visible range.
            If (iLocPeakX >= iOrigPeakX And iLocPeakX <= iStop) Then
                DrawTriangle(a_Graphics, m_BrushLocal, iLocPeakX, iPlausY + PEAK_LOCAL_Y, 6)
            End If

            If (iCloPeakX >= iOrigPeakX And iCloPeakX <= iStop) Then
                DrawTriangle(a_Graphics, m_BrushIndex, iCloPeakX, (iPlausY + SEARCH_Y), 6)
            End If


            If (m_SpectInternal.ftbFunc > 0) Then
                If (iCloPeakY >= iOrigPeakX And iCloPeakY <= iStop) Then
                    DrawTriangle(a_Graphics, m_BrushFTB, iCloPeakY, (iPlausY + PEAK_COMP_Y), 6)
                End If


                If (iCompPeakX >= iOrigPeakX And iCompPeakX <= iStop) Then
                    DrawTriangle(a_Graphics, m_BrushFTB, iCompPeakX, (iPlausY + PEAK_CORR_Y), 6)
                End If
            End If


            ' Vertices, given as pixel heights above the plot bottom: BotHiIndex at 0 and
            ' TANK_BOT_1, BotLoIndex at TANK_BOT_1 and TANK_BOT_2, StopIndex at TANK_BOT_2 and 0.
            ' aP(6) closes the outline.
            aP(0).X = iStlEndRgt
            aP(0).Y = iPlausY
            aP(1).X = iStlEndRgt
            aP(1).Y = iPlausY - TANK_BOT_1
            aP(2).X = iStlEndLft
            aP(2).Y = iPlausY - TANK_BOT_1
            aP(3).X = iStlEndLft
            aP(3).Y = iPlausY - TANK_BOT_2
            aP(4).X = iStlMidRgt
            aP(4).Y = iPlausY - TANK_BOT_2
            aP(5).X = iStlMidRgt
            aP(5).Y = iPlausY
            aP(6) = aP(0)

            ' The fill is clipped to the visible plot rectangle so that parts scrolled out of view
            ' are not painted over the axes. The height is the bottom pixel minus the top pixel,
            ' which is positive since screen y grows downward.
            a_Graphics.Clip = New Region(New Rectangle((iOrigPeakX), (iSrchY), (iStop - iOrigPeakX), (iPlausY - iSrchY)))
            a_Graphics.FillPolygon(m_BrushBottom, aP)
            ' Clearing the clip keeps any later drawing on the shared paint Graphics from being
            ' confined to the plot.
            a_Graphics.ResetClip()
        End If
    End Sub

    ''' <summary>
    '''<para> <b><u>DrawChartSpectrum</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para><b>Description:</b>Draws the chart spectrum</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Private Sub DrawChartSpectrum()
        Dim i As Integer
        Dim iGain As Integer
        Dim arrMreLabel() As C1.Win.C1Chart.Label = {C1Chart1.ChartLabels("LblMre0"), C1Chart1.ChartLabels("LblMre1"), C1Chart1.ChartLabels("LblMre2"), C1Chart1.ChartLabels("LblMre3"), C1Chart1.ChartLabels("LblMre4"), C1Chart1.ChartLabels("LblMre5")}
        Dim dXMax As Double
        Dim dYMax As Double
        Dim dScale As Double

        'draw the corrected spectrum
        C1Chart1.ChartArea.AxisX.ScrollBar.Min = m_xOffset
        C1Chart1.ChartArea.AxisX.ScrollBar.Max = m_SpectInternal.nSpcVal * m_xFactor + m_xOffset

        ' Zoom and scroll reset only when the spectrum length changes, so repeated updates of the
        ' same size keep the user's view.
        If (m_SpectInternal.nSpcVal <> m_oldSpcVal) Then
            C1Chart1.ChartArea.AxisX.ScrollBar.Value = 0
            C1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1
            m_oldSpcVal = m_SpectInternal.nSpcVal
        End If

        If (m_SpectrumType = EnSpectrumType.EmptySpectrum) Then
            iGain = m_EmptyGainFactor
        Else
            iGain = m_GainFactor
        End If

        ' A zero m_oldGain marks the first draw, which sets the full Y range of 0 to gain times
        ' Y_AMPLITUDE on both Y axes.
        If m_oldGain = 0 Then
            C1Chart1.ChartArea.AxisY.ScrollBar.Min = 0
            C1Chart1.ChartArea.AxisY.ScrollBar.Max = iGain * Y_AMPLITUDE
            C1Chart1.ChartArea.AxisY2.ScrollBar.Min = 0
            C1Chart1.ChartArea.AxisY2.ScrollBar.Max = iGain * Y_AMPLITUDE
            C1Chart1.ChartArea.AxisY.ScrollBar.Value = 0
            C1Chart1.ChartArea.AxisY2.ScrollBar.Value = 0
            C1Chart1.ChartArea.AxisY.ScrollBar.Scale = 1
            C1Chart1.ChartArea.AxisY2.ScrollBar.Scale = 1

            m_oldGain = iGain

        End If

        If m_oldGain <> iGain Then

            ' On a gain change, the Y range grows with the new gain while the scale is cut by old
            ' gain over new gain, so the visible amplitude span stays the same. Example: with old
            ' gain 1, scale 1 and new gain 2, the range becomes 0 to 70000 and dScale is 0.5,
            ' still showing 35000. A gain drop would need a scale above 1 and leaves the axes as
            ' they are. dXMax holds the visible Y minimum and is restored afterwards.
            dXMax = C1Chart1.ChartArea.AxisY.Min
            dScale = (C1Chart1.ChartArea.AxisY.ScrollBar.Scale * C1Chart1.ChartArea.AxisY.ScrollBar.Max / iGain) / Y_AMPLITUDE
            If dScale <= 1 Then

                C1Chart1.ChartArea.AxisY.ScrollBar.Min = 0
                C1Chart1.ChartArea.AxisY.ScrollBar.Max = iGain * Y_AMPLITUDE
                C1Chart1.ChartArea.AxisY2.ScrollBar.Min = 0
                C1Chart1.ChartArea.AxisY2.ScrollBar.Max = iGain * Y_AMPLITUDE

                C1Chart1.ChartArea.AxisY.ScrollBar.Scale = dScale
                C1Chart1.ChartArea.AxisY2.ScrollBar.Scale = dScale
                C1Chart1.ChartArea.AxisY.Min = dXMax
                C1Chart1.ChartArea.AxisY2.Min = dXMax
            End If
            m_oldGain = iGain
        End If
        With C1Chart1.ChartGroups.Group1.ChartData
            ' All three series are emptied on each draw, so the raw and maximum series stay blank
            ' unless the current type fills them. Series 1 gets one X per bin for every type, and
            ' the Select decides its Y.
            .SeriesList(0).PointData.Clear()
            .SeriesList(1).PointData.Clear()
            .SeriesList(2).PointData.Clear()
            For i = 0 To (m_SpectInternal.nSpcVal - 1)
                .SeriesList(1).X.Add((i * m_xFactor + m_xOffset))
                Select Case m_SpectrumType
                    Case EnSpectrumType.CombinedSpectrum
                        .SeriesList(1).Y.Add(m_GainFactor * m_corr(i))
                        .SeriesList(0).X.Add((i * m_xFactor + m_xOffset))
                        .SeriesList(0).Y.Add(m_GainFactor * m_spc(i))
                        ' The spectrum max series gets a point at MaxPeakIndex, and also at
                        ' ftbMaxPeakIndex when TBF is on. If both indices match, the bin is added
                        ' once.
                        If i = m_SpectInternal.MaxPeakIndex Or ((m_SpectInternal.ftbFunc > 0) And i = m_SpectInternal.ftbMaxPeakIndex) Then
                            With .SeriesList(2)
                                .X.Add((i * m_xFactor + m_xOffset))
                                .Y.Add(m_GainFactor * m_corr(i))
                            End With
                        End If
                    Case EnSpectrumType.CorrectedSpectrum
                        .SeriesList(1).Y.Add(m_GainFactor * m_corr(i))
                        If i = m_SpectInternal.MaxPeakIndex Or ((m_SpectInternal.ftbFunc > 0) And i = m_SpectInternal.ftbMaxPeakIndex) Then
                            With .SeriesList(2)
                                .X.Add((i * m_xFactor + m_xOffset))
                                .Y.Add(m_GainFactor * m_corr(i))
                            End With
                        End If
                    Case EnSpectrumType.PowerSpectrum
                        .SeriesList(1).Y.Add(m_GainFactor * m_spc(i))
                    Case EnSpectrumType.EmptySpectrum
                        ' esp is read up to nSpcVal - 1; UpdateSpectrum resizes it to exactly that
                        ' length beforehand.
                        .SeriesList(1).Y.Add(m_EmptyGainFactor * m_SpectSignals.esp(i))
                End Select
            Next i
        End With
        'do the MRE 
        If m_SpectrumType = EnSpectrumType.CorrectedSpectrum Then
            For i = 0 To 5 Step 1
                ' A zero entry in MreInd means no peak, so label i is hidden. Six entries are
                ' read, matching the six labels.
                If (m_SpectInternal.MreActive And m_SpectInternal.MreInd(i) <> 0) Then
                    arrMreLabel(i).AttachMethodData.SeriesIndex = 0
                    arrMreLabel(i).AttachMethodData.PointIndex = m_SpectInternal.MreInd(i)
                    arrMreLabel(i).Text = i.ToString
                    arrMreLabel(i).Visible = True
                Else
                    arrMreLabel(i).Visible = False
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    '''<para> <b><u>C1Chart1_Paint</u></b> </para>
    '''<para><b>Parameter:</b></para>
    '''<para><c-i>Object            :</c-i></para>
    '''<para><b>Description:</b>Draws the chart paint method</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>    
    Private Sub C1Chart1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles C1Chart1.Paint
        ' The overlay is GDI drawing on the paint surface rather than chart data, so it must be
        ' redrawn on every paint.
        DrawChartExtras(e.Graphics)

        ' The line series depend on the visible maxima through their label anchor points. They are
        ' rebuilt only when AxisX.Max or AxisY.Max has moved since the last paint.
        If ((m_SpectrumType = EnSpectrumType.CombinedSpectrum) Or (m_SpectrumType = EnSpectrumType.CorrectedSpectrum)) AndAlso ((C1Chart1.ChartArea.AxisX.Max <> m_oldXMax) Or (C1Chart1.ChartArea.AxisY.Max <> m_oldYMax)) Then
            'chart line and the chart fields
            DrawChartLines()
        End If


        m_oldXMax = C1Chart1.ChartArea.AxisX.Max
        m_oldYMax = C1Chart1.ChartArea.AxisY.Max

        ' AxisY2 follows the Y zoom and scroll after each paint, so lines measured on AxisY2 stay
        ' aligned with AxisY.
        C1Chart1.ChartArea.AxisY2.ScrollBar.Value = C1Chart1.ChartArea.AxisY.ScrollBar.Value
        C1Chart1.ChartArea.AxisY2.ScrollBar.Scale = C1Chart1.ChartArea.AxisY.ScrollBar.Scale
    End Sub

    ''' <summary>
    '''<para> <b><u>DrawSpectrum</u></b> </para>
    '''<para><b>Parameter:</b></para>
    '''<para>a_WhichSpectrum As EnSpectrumType, a_SpectData As SSpectData, a_SpectSignals As SSpectSignals</para>
    '''<para><b>Description:</b>Draws the spectrum</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Public Sub DrawSpectrum(ByVal a_WhichSpectrum As EnSpectrumType, ByVal a_SpectData As SSpectData, ByVal a_SpectSignals As SSpectSignals)

        ' Changing the type clears all series and sets the type to None. The new type is stored
        ' again before UpdateSpectrum, which would otherwise return at once.
        If (m_SpectrumType <> a_WhichSpectrum) Then ClearChart()

        ' When no absolute empty spectrum is given, it is derived from espCmplx. CalcAbsEsp works
        ' on the members, so they are loaded first.
        If IsNothing(a_SpectSignals.esp) Then
            m_SpectInternal = a_SpectData
            m_SpectSignals = a_SpectSignals
            CalcAbsEsp()

            ' a_SpectSignals is a local copy of the structure, so giving it a new esp array leaves
            ' the caller's value untouched.
            ReDim a_SpectSignals.esp(UBound(m_SpectSignals.esp))
            m_SpectSignals.esp.CopyTo(a_SpectSignals.esp, 0)
        End If

        m_SpectrumType = a_WhichSpectrum
        UpdateSpectrum(a_SpectData, a_SpectSignals)

    End Sub

    Public Sub DrawSpectrum(ByVal a_WhichSpectrum As EnSpectrumType, ByVal a_Cfg As CDeviceTrendStructures.SConfiguration, ByVal a_ES As CDeviceTrendStructures.SEmptySpectrum, ByVal a_AS As CDeviceTrendStructures.SAnalogSignal, ByVal a_Num As CDeviceTrendStructures.SNumericalData)

        ' Errors while converting or drawing are passed on to the caller.
        'convert the spectrum to SSpectData
        Dim l_SpcData As SSpectData = GetSpData(a_Cfg, a_ES, a_AS, a_Num)
        'convert the signal
        Dim l_Signals As SSpectSignals = GetSpSignals(l_SpcData, a_ES, a_AS)
        DrawSpectrum(a_WhichSpectrum, l_SpcData, l_Signals)
    End Sub

    Public Sub UpdateSpectrum(ByVal a_Cfg As CDeviceTrendStructures.SConfiguration, ByVal a_ES As CDeviceTrendStructures.SEmptySpectrum, ByVal a_AS As CDeviceTrendStructures.SAnalogSignal, ByVal a_Num As CDeviceTrendStructures.SNumericalData)
        Dim l_OldData As SSpectData = m_SpectInternal
        Dim l_OldSignals As SSpectSignals = m_SpectSignals

        Try
            'convert the spectrum to SSpectData
            Dim l_SpcData As SSpectData = GetSpData(a_Cfg, a_ES, a_AS, a_Num)
            'convert the signal
            Dim l_Signals As SSpectSignals = GetSpSignals(l_SpcData, a_ES, a_AS)

            UpdateSpectrum(l_SpcData, l_Signals)
        Catch ex As Exception
            m_SpectInternal = l_OldData
            m_SpectSignals = l_OldSignals
            Throw
        End Try
    End Sub

    ''' <summary>
    '''<para> <b><u>UpdateSpectrum</u></b> </para>
    '''<para><b>Parameter:</b></para>
    '''<para>a_SpectData As SSpectData, a_SpectSignals As SSpectSignals</para>
    '''<para><b>Description:</b>Update the spectrum</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Public Sub UpdateSpectrum(ByVal a_SpectData As SSpectData, ByVal a_SpectSignals As SSpectSignals)
        ' Nothing is drawn until DrawSpectrum has set a type; ClearChart also leads to this exit.
        If (m_SpectrumType = EnSpectrumType.None) Then Exit Sub

        m_SpectInternal = a_SpectData
        m_SpectSignals = a_SpectSignals

        'copy data from m_SpectrumData  
        ReDim Preserve m_SpectInternal.MreInd(5)
        ReDim Preserve m_SpectSignals.sig(m_SpectInternal.nSigVal - 1)
        ReDim Preserve m_SpectSignals.esp(m_SpectInternal.nSpcVal - 1)
        ReDim Preserve m_SpectSignals.espCmplx(m_SpectInternal.nDftVal - 1)

        ' The order matters. Gain and axis factor feed every value computed below, and
        ' CalcSpectrum fills m_spc and m_corr for DrawChartSpectrum. DrawChartSpectrum then sets
        ' the X scroll range before DrawChartLines reads the axis limits.
        CorrectGain()
        CalcXAxis()
        CalcSpectrum()
        DrawChartSpectrum()
        If (m_SpectrumType = EnSpectrumType.CorrectedSpectrum Or m_SpectrumType = EnSpectrumType.CombinedSpectrum) Then DrawChartLines()
    End Sub

    ''' <summary>
    '''<para> <b><u>ClearChart</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para><b>Description:</b>Clears the chart</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Public Sub ClearChart()
        ' Only series points are cleared here; label texts stay.
        m_SpectrumType = EnSpectrumType.None

        Dim i As Integer
        With C1Chart1.ChartGroups.Group0.ChartData.SeriesList
            For i = 0 To (.Count - 1)
                .Item(i).PointData.Clear()
            Next i
        End With
        With C1Chart1.ChartGroups.Group1.ChartData.SeriesList
            For i = 0 To (.Count - 1)
                .Item(i).PointData.Clear()
            Next i
        End With

    End Sub

    ''' <summary>
    '''<para> <b><u>ShowHelp</u></b> </para>
    '''<para><b>Parameter:</b></para>
    '''<para>a_show As Boolean</para>
    '''<para><b>Description:</b>Show the help</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Public Sub ShowHelp(ByVal a_show As Boolean)
        PictureBox1.Visible = a_show
    End Sub

    ''' <summary>
    '''<para> <b><u>SetXAxis</u></b> </para>
    '''<para><b>Parameter:</b></para>
    '''<para><u>a_XAxis    </u></para>
    '''<para><b>Description:</b>sets the x axis for the spectrum</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Public Sub SetXAxis(ByVal a_XAxis As EnXAxis)
        m_XAxis = a_XAxis
        ' This recomputes with the stored data and does nothing until a type has been set.
        UpdateSpectrum(m_SpectInternal, m_SpectSignals)
    End Sub

    ''' <summary>
    '''<para> <b><u>AutoScale</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para><c-i>Object</c-i></para>
    '''<para><b>Description:</b>Draws the chart autoscale method</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>  
    Public Sub AutoScale()
        Dim dScale As Double

        If (m_SpectrumType = EnSpectrumType.EmptySpectrum) Then
            dScale = m_EmptyGainFactor
        Else
            dScale = m_GainFactor
        End If

        With C1Chart1.ChartArea

            ' Both axes reset to the full data range: X over the spectrum in the current unit, and
            ' Y from 0 to gain times Y_AMPLITUDE.
            .AxisX.ScrollBar.Min = m_xOffset
            .AxisX.ScrollBar.Max = m_xFactor * m_SpectInternal.nSpcVal + m_xOffset
            .AxisX.ScrollBar.Value = 0
            .AxisX.ScrollBar.Scale = 1
            .AxisY.ScrollBar.Min = 0
            .AxisY.ScrollBar.Max = dScale * Y_AMPLITUDE
            .AxisY2.ScrollBar.Min = 0
            .AxisY2.ScrollBar.Max = dScale * Y_AMPLITUDE
            .AxisY.ScrollBar.Value = 0
            .AxisY.ScrollBar.Scale = 1
            .AxisY2.ScrollBar.Value = 0
            .AxisY2.ScrollBar.Scale = 1
        End With

    End Sub

    ''' <summary>
    '''<para> <b><u>GetSpData</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para><c-i></c-i></para>
    '''<para><b>Description:</b></para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>
    Private Function GetSpData(ByVal a_Cfg As CDeviceTrendStructures.SConfiguration, ByVal a_ES As CDeviceTrendStructures.SEmptySpectrum, ByVal a_AS As CDeviceTrendStructures.SAnalogSignal, ByVal a_Num As CDeviceTrendStructures.SNumericalData) As SSpectData
        Dim l_SpcData As SSpectData

        ' Each Integer.Parse throws when the text is outside the Integer range; the public callers
        ' catch the exception.
        l_SpcData.nSigVal = Integer.Parse(a_AS.nDftVal.ToString()) 'power spetrum size
        l_SpcData.nDftVal = l_SpcData.nSigVal 'power spetrum FFT size
        ' CInt rounds halves to even, so an odd nDftVal may round down or up: 5 gives 2 and 7
        ' gives 4.
        l_SpcData.nSpcVal = CInt(l_SpcData.nDftVal / 2) 'spectrum size
        ' Convert.ToInt16 throws OverflowException for values above 32767.
        l_SpcData.actualGain = Convert.ToInt16(a_Num.usActualGain) 'spectrum total gain (VCO + bridge)
        l_SpcData.WinFunc = 1 'apodizing window function
        l_SpcData.ignFirstSigVal = True 'ignore first signal value ?
        l_SpcData.PowerShiftOffset = 2      'positive shift operation for power spectrum
        l_SpcData.emptyGain = a_ES.Gain 'espctrum total gain (VCO + bridge)
        ' A zero empty-spectrum gain marks the empty spectrum inactive, and GetSpSignals reads no
        ' empty-spectrum data in that case.
        If (l_SpcData.emptyGain = 0) Then
            l_SpcData.espActive = False 'espectrum in Power-Spectra
        Else
            l_SpcData.espActive = True 'espectrum in Power-Spectra
        End If
        l_SpcData.espCmplx = False 'espectrum complex or real
        If (a_Cfg.OverfillDetectionEnable = 0) Then
            l_SpcData.ofdActive = False 'overfill detect algoritm active
        Else
            l_SpcData.ofdActive = True 'overfill detect algoritm active
        End If
        ' Any MeasuringMode above 0 turns on every TBF overlay and threshold step.
        l_SpcData.ftbFunc = Integer.Parse(a_Cfg.MeasuringMode.ToString()) 'flow to bypass function

        l_SpcData.MaxPeakAmp = Integer.Parse(a_Num.usMaxiPeakAmplitude.ToString()) 'corr. peak amplitude
        l_SpcData.MaxPeakIndex = Integer.Parse(a_Num.usMaxiPeakIndex.ToString()) 'corr. peak input index
        l_SpcData.MinPeakAmp = Integer.Parse(a_Cfg.MiniPeakRequired.ToString()) 'minimum peak amplitude
        l_SpcData.ftbMaxPeakIndex = Integer.Parse(a_Num.usTbfMaxiPeakIndex.ToString()) 'maximum peak index
        l_SpcData.Threshold = Integer.Parse(a_Num.usThresholdBottom.ToString()) 'threshold
        l_SpcData.ThresHigh = Integer.Parse(a_Num.usThresholdUp.ToString()) 'threshold up
        l_SpcData.ftbThreshold = Integer.Parse(a_Num.usThresholdTBF.ToString())
        ' The block distance line sits two bins left of the search window start.
        l_SpcData.bdeMaxIndex = Integer.Parse(a_Num.usSearchWindowStartIndex.ToString()) - 2 'OFD max. peak index
        l_SpcData.bdeMaxAmp = Integer.Parse(a_Cfg.OverfillDetectionThreshold.ToString()) 'OFD max. peak amplitude
        l_SpcData.BotLoIndex = Integer.Parse(a_Num.usTankBottomAreaStartIndex.ToString()) 'TB index low
        l_SpcData.BotHiIndex = Integer.Parse(a_Num.usTankBottomAreaEndIndex.ToString()) 'TB index high
        l_SpcData.PlausMin = Integer.Parse(a_Num.usPlausibleWindowStartIndex.ToString()) 'plausible minimum
        l_SpcData.PlausMax = Integer.Parse(a_Num.usPlausibleWindowEndIndex.ToString()) 'plausible maximum
        l_SpcData.ftbPlausMin = Integer.Parse(a_Num.usTBFPlausWinStartIndex.ToString()) 'plausible minimum for TBF
        l_SpcData.ftbPlausMax = Integer.Parse(a_Num.usTBFPlausWinEndIndex.ToString()) 'plausible maximum for TBF
        l_SpcData.ftbTolMin = 0 'tollerance minimum for TBF
        l_SpcData.ftbTolMax = 0 'tollerance maximum for TBF
        l_SpcData.StartIndex = Integer.Parse(a_Num.usSearchWindowStartIndex.ToString()) 'search window start index
        l_SpcData.StopIndex = Integer.Parse(a_Num.usSearchWindowEndIndex.ToString()) 'search window stop index
        ' This is a fixed TBF search stop, used by the search bar when ftbFunc > 0.
        l_SpcData.ftbStopIndex = 1024

        ' Both values come from the same field, so the local and corrected peak triangles share
        ' one x position.
        l_SpcData.CorrPeakLoc = Integer.Parse(a_Num.usCorrectedPeakIndex.ToString()) 'corr. peak sub-bin location
        l_SpcData.CorrPeakIndex = Integer.Parse(a_Num.usCorrectedPeakIndex.ToString()) 'corr. peak input index
        l_SpcData.ftbCorrPeak = Integer.Parse(a_Num.usTbfCorrectedPeakIndex.ToString()) 'first TBF peak sub-bin location
        l_SpcData.ftbCompPeak = Integer.Parse(a_Num.usTbfComputedPeakIndex.ToString()) 'second TBF peak sub-bin location

        If (a_Cfg.MultipleReflectionEnable = 0) Then
            l_SpcData.MreActive = False 'MRE algoritm active
        Else
            l_SpcData.MreActive = True 'MRE algoritm active
        End If

        ReDim l_SpcData.MreInd(5) 'MRE peaks index

        l_SpcData.MreInd(0) = Integer.Parse(a_Num.usPeak_1_Index.ToString())
        l_SpcData.MreInd(1) = Integer.Parse(a_Num.usPeak_2_Index.ToString())
        l_SpcData.MreInd(2) = Integer.Parse(a_Num.usPeak_3_Index.ToString())
        l_SpcData.MreInd(3) = Integer.Parse(a_Num.usPeak_4_Index.ToString())
        l_SpcData.MreInd(4) = Integer.Parse(a_Num.usPeak_5_Index.ToString())
        l_SpcData.MreInd(5) = Integer.Parse(a_Num.usPeak_6_Index.ToString())

        l_SpcData.GainCorrected = True 'gain corrected ?
        ' The record's line scale is in mm per spectrum line; the metre based x-axis needs metres.
        l_SpcData.vcoScaleFact = a_Num.fSpectraLinesScale / 1000 'VCO scale factor
        l_SpcData.offset = a_Cfg.CorrectionOffset 'correction offset
        l_SpcData.antElong = a_Cfg.AntennaExtension 'antenna elongation
        l_SpcData.flangeDist = a_Cfg.DistancePiece 'flange distance
        l_SpcData.corrFact = a_Cfg.CorrectionFactor 'correction factor
        If (a_Cfg.PipeEnable = 0) Then
            l_SpcData.pipeEna = False 'piep measure
        Else
            l_SpcData.pipeEna = True 'piep measure
        End If
        l_SpcData.pipeDia = a_Cfg.PipeDiameter 'pipe diameter

        Return l_SpcData
    End Function

    Private Function GetIntegerFromInt8(ByVal a_b As Byte) As Int32
        Dim i_Temp As Int32

        ' This sign-extends an 8-bit two's complement value: &H7F gives 127, &H80 gives -128 and
        ' &HFF gives -1.
        If ((a_b And &H80) <> 0) Then
            i_Temp = -(128 - (a_b And &H7F))
        Else
            i_Temp = a_b
        End If


        Return i_Temp
    End Function

    ''' <summary>
    '''<para> <b><u>GetSpSignals</u></b> </para>
    '''<para><b>Parameter:</b> </para>
    '''<para><c-i></c-i></para>
    '''<para><b>Description:</b></para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>
    Private Function GetSpSignals(ByVal a_SD As SSpectData, ByVal a_ES As CDeviceTrendStructures.SEmptySpectrum, ByVal a_AS As CDeviceTrendStructures.SAnalogSignal) As SSpectSignals
        Dim l_Spec As SSpectSignals
        Dim l_len As Integer
        Dim l_i As Integer

        ReDim l_Spec.sig(a_AS.sigField.Length - 1)
        l_len = a_AS.sigField.Length
        For l_i = 0 To (l_len - 1)
            l_Spec.sig(l_i) = GetIntegerFromInt8(a_AS.sigField(l_i))
        Next

        ' Empty-spectrum bytes are read as Int16 pairs in the machine's byte order, and an odd
        ' trailing byte is dropped. A gain of 0 or below gives an empty array.
        If (a_ES.Gain > 0) Then
            l_len = a_ES.EmptySpectrumData.Length \ 2
            ReDim l_Spec.espCmplx(l_len - 1)
            For l_i = 0 To (l_len - 1)
                l_Spec.espCmplx(l_i) = BitConverter.ToInt16(a_ES.EmptySpectrumData, l_i * 2)
            Next
        Else
            ReDim l_Spec.espCmplx(-1)
        End If

        ' CalcAbsEsp works only on the members, so this overwrites the display's current data and
        ' signals as a side effect. esp ends up nSpcVal long and all zeros when espCmplx is empty.
        m_SpectInternal = a_SD
        m_SpectSignals = l_Spec
        CalcAbsEsp()

        ' The copy keeps the returned structure from sharing the member's esp array.
        ReDim l_Spec.esp(UBound(m_SpectSignals.esp))
        m_SpectSignals.esp.CopyTo(l_Spec.esp, 0)
        Return l_Spec

    End Function

    ''' <summary>
    '''<para> <b><u>PictureBox1_Click</u></b> </para>
    '''<para><b>Parameter:</b></para>
    '''<para><c-i>Object            :</c-i></para>
    '''<para><c-i>EventArgs              :</c-i></para>
    '''<para><b>Description:</b> Picture box click</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        PictureBox1.Visible = False
    End Sub

    ''' <summary>
    '''<para> <b><u>C1Chart1_Resize</u></b> </para>
    '''<para><b>Parameter:</b></para>
    '''<para><c-i>Object            :</c-i></para>
    '''<para><c-i>EventArgs              :</c-i></para>
    '''<para><b>Description:</b> Resizes the chart</para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Private Sub C1Chart1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1Chart1.Resize
        ' This centres the help picture on the chart; integer division can leave it one pixel off.
        PictureBox1.Left = C1Chart1.Left + C1Chart1.Width \ 2 - PictureBox1.Width \ 2
        PictureBox1.Top = C1Chart1.Top + C1Chart1.Height \ 2 - PictureBox1.Height \ 2
    End Sub

    ''' <summary>
    '''<para> <b><u>C1Chart1_MouseMove</u></b> </para>
    '''<para><b>Parameter:</b></para>
    '''<para><c-i>Object            :</c-i></para>
    '''<para><c-i>EventArgs              :</c-i></para>
    '''<para><b>Description:</b></para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Private Sub C1Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1Chart1.MouseMove
        Dim r As C1.Win.C1Chart.ChartRegionEnum

        Dim d_X As Double
        Dim d_Y As Double

        ' The position is reported only when a spectrum is shown and the pointer is inside the
        ' plot area.
        If (m_SpectrumType <> EnSpectrumType.None) Then
            'What is the ChartRegion where the mouse ?
            r = C1Chart1.ChartRegionFromCoord(e.X, e.Y)

            'Get delta Coordinaten
            If r = ChartRegionEnum.PlotArea Then
                With C1Chart1.ChartGroups.Group1
                    ' The conversion uses the spectrum group, so a_dX is in the current x unit
                    ' (index or metres) and a_dY is an amplitude.
                    .CoordToDataCoord(e.X, e.Y, d_X, d_Y)
                End With

                RaiseEvent MouseOverChart(e.X, e.Y, d_X, d_Y)
            End If
        End If
    End Sub

    ''' <summary>
    '''<para> <b><u>C1Chart1_Transform</u></b> </para>
    '''<para><b>Parameter:</b></para>
    '''<para><c-i>Object            :</c-i></para>
    '''<para><c-i>EventArgs              :</c-i></para>
    '''<para><b>Description:</b></para>
    ''' </summary>
    ''' <CreatedBy></CreatedBy>
    ''' <ChangedBy></ChangedBy>
    ''' <ChangedDate></ChangedDate>    
    ''' <Changes></changes>   
    Private Sub C1Chart1_Transform(ByVal sender As Object, ByVal e As C1.Win.C1Chart.TransformEventArgs) Handles C1Chart1.Transform
        Dim xMin As Double
        Dim xMax As Double
        Dim yMin As Double
        Dim yMax As Double


        With C1Chart1.ChartArea
            'Get the delta beween
            xMin = .AxisX.Min - e.MinX
            xMax = .AxisX.Max - e.MaxX
            yMin = .AxisY.Min - e.MinY
            yMax = .AxisY.Max - e.MaxY

            'The Event will be canceled , if the new X-limits are outside the values
            'in the ScrollBar
            If Math.Abs(xMin - xMax) < 0.00001 And Math.Abs(yMin - yMax) < 0.00001 Then
                e.Cancel = ((e.MinX < .AxisX.ScrollBar.Min) Or (e.MaxX > .AxisX.ScrollBar.Max) _
                       Or (e.MinY < .AxisY.ScrollBar.Min) Or (e.MaxY > .AxisY.ScrollBar.Max))
            End If
        End With
    End Sub
#End Region
End Class
