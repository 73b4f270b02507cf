' Shows the newest radar spectrum from a trend container as a chart, with a tank diagram kept in
' step beside it. UpdateControl reads the last numerical record, the last configuration and the
' last analog signal. It turns the signal bytes into 16-bit samples, derives a corrected X-axis
' end from tank height, correction factor and offset, plots the samples in Group0 and fills three
' Group1 window series. The DrawDataSeries handler then redraws the tank diagram once per update
' from the same correction math and the plot area's pixel bounds; the TankViewUpdated flag, which
' UpdateControl and ChartChanged reset, limits this to one redraw. SetTrendContainer must run
' before UpdateControl or any tooltip, since neither checks m_TrendContainer for Nothing.
Option Explicit On 

Imports System.ComponentModel
Imports C1.Win.C1Chart
Imports PrFunc_ha45d001.ExternalControls
Imports PrFunc_ha45d001.CDeviceTrendStructures
Imports IXRIRIO.CommonTools2

''' <summary>
'''   Tank Overview.
'''   (TankView is a Device Trend View, which implements the <see cref="IDeviceTrendControl"/> interface.)
''' </summary>

Public Class CTankOverview
  Inherits System.Windows.Forms.UserControl
  Implements IDeviceTrendControl

#Region "   Constants   "

  ' ----------------------
  '   Constants
  ' ----------------------
  Private Const MY_NAME As String = "TankOverview"
  Private Const WAVE_HORN_PP As Byte = 0
  Private Const WAVE_HORN_PTFE As Byte = 1
  Private Const METALLIC_HORN As Byte = 2
  Private Const WAVE_STICK As Byte = 3
  Private Const WAVE_GUIDE As Byte = 4
  Private Const SPEED_OF_LIGHT As Double = 299792458 'in m/sec
  ''' <summary>
  ''' Divided into ModifiedLength after scaling by 1.7 to get the ratio for the non-PTFE antenna
  ''' extension correction in all three correction blocks.
  ''' </summary>
  Private Const ANTENNA_EXTENSION_DIAMETER As Double = 0.022 'in m
  Private Const DISTANCE_PIECE_DIAMETER As Double = 0.022 'in m
  ''' <summary>
  ''' Only AntennaType 1 extensions use this value: sqrt(2.2) - 1 ≈ 0.483 is added to the offset per
  ''' unit of extension, so an extension of 100 adds about 48.3.
  ''' </summary>
  Private Const EPSILONR_PTFE As Double = 2.2  'PTFE = Teflon (Polyfluortetraethylen)
  Private Const NOT_ACTIVATED As Byte = 0
  Private Const ACTIVATED As Byte = 1

#End Region

#Region "   Init   "

  ' ----------------------
  '   Init
  ' ----------------------
  Private m_Caption As String = MY_NAME
  ''' <summary>
  ''' Default menu and caption texts; SetLanguage replaces them with translated entries.
  ''' </summary>
  Private m_MenuEntry As String = "Signal"
  ''' <summary>
  ''' Set by SetTrendContainer and read by every drawing and tooltip method, which always take the
  ''' last record and the last configuration entry.
  ''' </summary>
  Private m_TrendContainer As IDeviceTrendContainer
  Private m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator
  ''' <summary>
  ''' Labels for the tank picture tooltip built in C1Chart1_DrawDataSeries; SetLanguage overwrites
  ''' them.
  ''' </summary>
  Private m_TankHeight As String = "Tank Height"
  Private m_BlockDistance As String = "Blocking Distance"
  Private m_Level As String = "Level"
  Private m_Distance As String = "Distance"
  ''' <summary>
  ''' Used to turn the UInt16 window indices of a record into Integer loop bounds.
  ''' </summary>
  Dim m_RC As New CRawConv
  Dim vStartDeadZone As Int32 = 0
  Dim vEndDeadZone As Int32 = 0
  ''' <summary>
  ''' Default English tooltip texts, each replaced in SetLanguage by the translator entry of the
  ''' same key.
  ''' </summary>
  Dim tt_DeadZone As String = "-----Dead Zone-----"
  Dim tt_Gain As String = "Gain = "
  Dim tt_Index As String = "Index = "
  Dim tt_Amplitude As String = "Amplitude = "

  Dim tt_Plausible_Window As String = "------------Plausible Window------------"
  Dim tt_TbfPlausibleWindow As String = "-----TBF Plausible Window-----"
  Dim tt_CorrectedSpectrum As String = "---------- Corrected Spectrum ----------"
  Dim tt_CorrectedLevelIndex As String = "Corrected Level Index = "
  Dim tt_CorrectedDistance As String = "Corrected Distance = "
  Dim tt_EmptySpecEnableFALSE As String = "Empty Spectrum Enable = FALSE "
  Dim tt_EmptySpecEnableTRUE As String = "Empty Spectrum Enable = TRUE "
  Dim tt_Threshold As String = "Threshold"
  Dim tt_Distance As String = "Distance = "

#End Region

#Region "   Component Designer generated code   "

  Public Sub New()
    MyBase.New()

    ' This call is required by the Windows.Forms Form Designer.
    InitializeComponent()

    ' Must follow InitializeComponent, because it configures C1Chart1, which that call creates.
    MyInitialize()

  End Sub

#End Region

#Region "   My   "

  ' ----------------------
  '    My   
  ' ----------------------

  Private Sub MyInitialize()

    ' X runs 0..511 only until UpdateControl sets its Max to the corrected tank-bottom index;
    ' SetLanguage later blanks this title and switches X to AutoMin.
    Me.C1Chart1.ChartArea.AxisX.Text = "Sample Number"
    Me.C1Chart1.ChartArea.AxisY.Text = ""
    Me.C1Chart1.ChartArea.AxisX.AutoMajor = True
    Me.C1Chart1.ChartArea.AxisY.Min = 0
    Me.C1Chart1.ChartArea.AxisY.AutoMax = True
    Me.C1Chart1.ChartArea.AxisY.AutoMajor = True
    Me.C1Chart1.ChartArea.AxisX.Min = 0
    Me.C1Chart1.ChartArea.AxisX.Max = 511
    Me.C1Chart1.ToolTip.Enabled = True
    Me.C1Chart1.ToolTip.InitialDelay() = 0
    Me.C1Chart1.ToolTip.ReshowDelay() = 0
    Me.C1Chart1.Header.Visible = True
    Me.C1Chart1.Interaction.Enabled = False

  End Sub

  ''' <summary>
  ''' Each byte is read as a two's-complement value and shifted by the DC offset, so byte &amp;HF0
  ''' with offset 100 gives -16 + 100 = 84; an empty input gives an empty array.
  ''' </summary>
  Private Function GetTimeSignal(ByVal a_TimeSignal() As Byte, ByVal a_Gain As Integer, ByVal a_DcOffset As UInt16) As Double()
    Dim rval() As Double
    Dim TimeSignal() As Double
    Dim i As Int32
    Dim tmp As Int32
    Dim DcOffset As Integer
    ReDim TimeSignal(a_TimeSignal.Length - 1)

    For i = 0 To a_TimeSignal.Length - 1
      tmp = ConvertByteToSignedInteger(a_TimeSignal(i))
      DcOffset = Int32.Parse(a_DcOffset.ToString)
      TimeSignal(i) = tmp + DcOffset
    Next

    rval = TimeSignal
    Return rval

  End Function

  ''' <summary>
  ''' A set top bit means a negative value, so 256 is subtracted: &amp;H7F gives 127, &amp;H80 gives
  ''' -128 and &amp;HFF gives -1.
  ''' </summary>
  Private Function ConvertByteToSignedInteger(ByVal a_Byte As Byte) As Int32

    Dim rval As Int32
    Dim tmp As New Int32

    tmp = a_Byte
    If (a_Byte And &H80) = &H80 Then
      rval = tmp - 256
    Else
      rval = tmp
    End If

    Return rval

  End Function

#End Region

#Region "   IDeviceTrendControl implementation   "

  ' --------------------------------------------
  '   IDeviceTrendControl implementation
  ' --------------------------------------------

  ''' <summary>
  '''   Event raised when the scale properties change.
  ''' </summary>
  ''' <seealso cref="IDeviceTrendControl.ScaleChangedEventHandler"/>
  Public Event ScaleChanged As IDeviceTrendControl.ScaleChangedEventHandler Implements IDeviceTrendControl.ScaleChanged

  ''' <summary>
  ''' MY_NAME until SetLanguage supplies the translated caption.
  ''' </summary>
  Public ReadOnly Property Caption() As String Implements IDeviceTrendControl.Caption
    Get
      Return m_Caption
    End Get
  End Property

  Public Sub Close() Implements IDeviceTrendControl.Close
  End Sub

  ''' <summary>
  '''   Configuration UserControl or NULL - currently not used.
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
  ''' The translator must not be Nothing, since it is used at once. New texts show only on the next
  ''' update, tooltip or draw; this method does not redraw anything itself.
  ''' </summary>
  Public Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator) Implements IDeviceTrendControl.SetLanguage
    m_Translator = a_Translator
    m_Caption = m_Translator.GetEntry("cpt_TankOverview")
    m_MenuEntry = m_Translator.GetEntry("cpt_SpectrumSignals")

    m_TankHeight = m_Translator.GetEntry("lbl_TankHeight")
    m_BlockDistance = m_Translator.GetEntry("lbl_BlockDistance")
    m_Level = m_Translator.GetEntry("lbl_Level")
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

    ' Overrides the axis setup of MyInitialize: the X title is cleared and X now picks its own
    ' minimum.
    Me.C1Chart1.ChartArea.AxisX.Text = ""
    Me.C1Chart1.ChartArea.AxisY.Min = 0
    Me.C1Chart1.ChartArea.AxisY.AutoMax = True
    Me.C1Chart1.ChartArea.AxisY.Origin = 0
    Me.C1Chart1.ChartArea.AxisX.Visible = True
    Me.C1Chart1.ChartArea.AxisY.Visible = True
    Me.C1Chart1.ChartArea.AxisX.AutoMin = True
  End Sub

  Public Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer) Implements IDeviceTrendControl.SetTrendContainer
    m_TrendContainer = a_Container
    ' The diagram image is looked up under the application path, and backslashes are turned into
    ' forward slashes before the path is handed to TankDiagram1.
    Dim Path As String = String.Concat(m_TrendContainer.GetApplicationPath(), _
                                   "\Resources\PrivateImages\", _
                                   "Tank\tank_radar2.bmp")
    Path = Path.Replace("\", "/")
    Me.TankDiagram1.ImagePath = Path
    ' Draws at once, so the container must already answer Count and its data calls.
    UpdateControl()
  End Sub

  ''' <summary>
  ''' Unit codes 44 feet, 45 metres, 47 inches, 48 centimetres and 49 millimetres are scaled to mm,
  ''' so 2.5 with code 45 gives 2500. Any other code leaves the result at 0.
  ''' </summary>
  Private Function GetLengthValueInMillimeters(ByVal a_value As Double, ByVal a_unitCode As Integer) As Double
    Dim rval As Double
    Select Case (a_unitCode)
      Case 44 'feet
        rval = a_value * 304.8
      Case 45 'meters
        rval = a_value * 1000
      Case 47 'inches
        rval = a_value * 25.4
      Case 48 'centimeters
        rval = a_value * 10
      Case 49 'millimeters
        rval = a_value * 1
    End Select
    GetLengthValueInMillimeters = rval
  End Function

  ''' <summary>
  ''' Shared by UpdateControl, C1Chart1_DrawDataSeries and C1Chart1_ChartChanged so that the tank
  ''' diagram is redrawn once after each data or chart change, not on every series draw.
  ''' </summary>
  Dim TankViewUpdated As Boolean
  Public Sub UpdateControl() Implements IDeviceTrendControl.UpdateControl
    Dim EspectRec As CSpectrumDisplay.SSpectSignals
    If m_TrendContainer.Count > 0 Then

      ' Cleared so that the next DrawDataSeries event redraws the tank diagram from this record.
      TankViewUpdated = False
      Dim data As CDeviceTrendStructures.SNumericalData = m_TrendContainer.GetNumericalData(m_TrendContainer.Count - 1)
      ' The configuration index comes from the Configuration array's own length, not from Count.
      Dim conf As CDeviceTrendStructures.SConfiguration = m_TrendContainer.Configuration(m_TrendContainer.Configuration.Length - 1)
      Dim sigLevel As CDeviceTrendStructures.SAnalogSignal = m_TrendContainer.GetAnalogSignal(m_TrendContainer.Count - 1)
      Dim i As Integer
      Dim EndPlausibleWindow As Integer
      Dim StartPlausibleWindow As Integer
      Dim ModifiedLength As Double
      Dim correctionFactor As Double
      Dim correctionOffset As Double
      Dim pipeDiameter As Double
      Dim tankHeight As Double
      Dim percentPipeDiameter As Double
      Dim antennaPlusPipeDiameterCoef As Double
      Dim tbfplswin As C1.Win.C1Chart.ChartDataSeries
      Dim plswin As C1.Win.C1Chart.ChartDataSeries
      Dim lvlsearchwin As C1.Win.C1Chart.ChartDataSeries
      Dim t As C1.Win.C1Chart.Title
      Dim y_max As Integer = 0
      Dim j As Integer
      Dim y_val As Integer
      Dim ModifiedCorrIndOffset As Double
      Dim correctionPipe As Double

      ' Convert received data to short. A record without a spectrum gives no samples; the check
      ' further down then leaves the chart empty.
      Dim nEspectruSize As Integer = If(sigLevel.sigField Is Nothing, 0, sigLevel.sigField.Length \ 2)
      ' Two bytes make one sample, read in the machine's byte order; an odd trailing byte is
      ' dropped by the integer division, and a size of 0 gives an empty array.
      ReDim EspectRec.espCmplx(nEspectruSize - 1)
      For i = 0 To nEspectruSize - 1
        EspectRec.espCmplx(i) = System.BitConverter.ToInt16(sigLevel.sigField, i * 2)
      Next

      ' Compute length in [mm] for CpantsArray.xml - we take : 31.06657595854922mm  
      ' for DN80-2 antenna, we take : 32.94422615384615mm
      If ((conf.AntennaType = 1) Or (conf.AntennaType = 0)) Then
        ' The value is in metres. The pipe correction multiplies it by 1000 against a diameter in
        ' mm, while the extension and distance piece corrections divide it directly by diameters
        ' in metres.
        ModifiedLength = 0.03106657595854922
      Else
        ModifiedLength = 0.03294422615384615
      End If

      ' Compute length correction offset
      correctionOffset = GetLengthValueInMillimeters(conf.CorrectionOffset, conf.LengthUnit)
      pipeDiameter = GetLengthValueInMillimeters(conf.PipeDiameter, conf.LengthUnit)
      tankHeight = GetLengthValueInMillimeters(conf.TankHeight, conf.LengthUnit)
      correctionFactor = conf.CorrectionFactor

      If Convert.ToDouble(conf.AntennaExtension) > 0 Then
        If (conf.AntennaType = 1) Then
          antennaPlusPipeDiameterCoef = Math.Sqrt(EPSILONR_PTFE) - 1
          correctionOffset = correctionOffset + antennaPlusPipeDiameterCoef * Convert.ToDouble(conf.AntennaExtension)
        Else
          ' For the first ModifiedLength the ratio is 0.031067 / (0.022 × 1.7) ≈ 0.831, giving 1 /
          ' sqrt(1 - 0.690) ≈ 1.796, so 0.796 per unit of extension is added. For the second
          ' length the ratio is ≈ 0.881 and the coefficient ≈ 2.113.
          antennaPlusPipeDiameterCoef = ModifiedLength / (ANTENNA_EXTENSION_DIAMETER * 1.7)
          If antennaPlusPipeDiameterCoef < 1 Then
            antennaPlusPipeDiameterCoef = 1 / Math.Sqrt(1 - antennaPlusPipeDiameterCoef * antennaPlusPipeDiameterCoef)

            correctionOffset = correctionOffset + (antennaPlusPipeDiameterCoef - 1) * Convert.ToDouble(conf.AntennaExtension)
          End If
        End If
      End If

      If Convert.ToDouble(conf.DistancePiece) > 0 Then
        ' Same ratio as the extension case, but the whole coefficient is added, not coefficient -
        ' 1: with the first length a piece of 50 adds about 89.8. A ratio of 1 or more adds
        ' nothing.
        antennaPlusPipeDiameterCoef = ModifiedLength / (DISTANCE_PIECE_DIAMETER * 1.7)
        If antennaPlusPipeDiameterCoef < 1 Then
          antennaPlusPipeDiameterCoef = 1 / Math.Sqrt(1 - antennaPlusPipeDiameterCoef * antennaPlusPipeDiameterCoef)

          correctionOffset = correctionOffset + antennaPlusPipeDiameterCoef * Convert.ToDouble(conf.DistancePiece)
        End If
      End If

      If conf.PipeEnable = 1 Then
        If pipeDiameter > 0 Then
          ' Correct correction factor 'See coefPipeDiameter calculation in DiagnosisCorAdjust 
          percentPipeDiameter = (ModifiedLength * 1000) / (1.7 * pipeDiameter)

          If percentPipeDiameter < 1 Then
            percentPipeDiameter = Math.Sqrt(1 - (percentPipeDiameter * percentPipeDiameter))

            correctionFactor = (correctionFactor * percentPipeDiameter)
          End If
        End If
      End If

      ' Sum of tank height and offset in mm, divided by the mm per spectrum line, giving the
      ' sample index of the tank bottom. For tank 10000, factor 1, offset 200 and scale 20 this is
      ' 10200 / 20 = 510. A factor of 0 makes the result Infinity.
      correctionPipe = ((tankHeight / correctionFactor) + correctionOffset)
      ModifiedCorrIndOffset = correctionPipe / data.fSpectraLinesScale

      ' Group0 is rebuilt with exactly one series, which the tooltip handler recognises by its
      ' position 0.
      Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()
      Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries()

      Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).FillStyle.Color1 = System.Drawing.Color.Black
      Me.C1Chart1.ChartGroups.Group0.ShowOutline() = False
      Me.C1Chart1.ChartArea.AxisX.Max() = ModifiedCorrIndOffset
      t = Me.C1Chart1.Header
      ' The header shows the time stamp of the newest record.
      t.Text = Convert.ToString(m_TrendContainer.GetTimeStamp(m_TrendContainer.Count - 1))

      ' Leaving here keeps an empty spectrum series but leaves the Group1 windows from the
      ' previous update as they were.
      If sigLevel.sigField Is Nothing Then
        Exit Sub
      End If
      ' y_max starts at 0, so a spectrum with only negative samples still gives a Y maximum of 0.
      y_max = 0
      For j = 0 To EspectRec.espCmplx.Length - 1
        Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).X.Add(j)
        y_val = EspectRec.espCmplx(j)
        If y_val > y_max Then
          y_max = y_val
        End If
        Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y.Add(y_val)
      Next

      C1Chart1.ChartArea.AxisY.ScrollBar.Visible = False
      C1Chart1.ChartArea.AxisX.ScrollBar.Visible = False
      ' Also used as the height of every window point below, so the window bands fill the plot
      ' height.
      Me.C1Chart1.ChartArea.AxisY.Max = y_max

      ' Group1 MUST be filled in this specific order
      tbfplswin = Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList(0)
      plswin = Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList(1)
      lvlsearchwin = Me.C1Chart1.ChartGroups.Group1.ChartData.SeriesList(2)

      tbfplswin.FillStyle.Color1 = Color.White
      tbfplswin.FillStyle.Color2 = Color.Orange
      tbfplswin.FillStyle.FillType = FillTypeEnum.Gradient
      tbfplswin.FillStyle.HatchStyle = HatchStyleEnum.Percent20

      plswin.FillStyle.Color1 = Color.White
      plswin.FillStyle.Color2 = Color.Green
      plswin.FillStyle.FillType = FillTypeEnum.Gradient
      plswin.FillStyle.HatchStyle = HatchStyleEnum.Percent20

      lvlsearchwin.FillStyle.FillType = FillTypeEnum.Gradient
      lvlsearchwin.FillStyle.Color2 = Color.Gray
      lvlsearchwin.FillStyle.Color1 = Color.White
      lvlsearchwin.FillStyle.HatchStyle = HatchStyleEnum.BackwardDiagonal

      tbfplswin.X.Clear()
      tbfplswin.Y.Clear()
      ' MeasuringMode 2 leaves series 0 empty and mode 0 leaves series 1 empty; any other mode
      ' shows both. Each window gets one point per index, and a start above the end adds none.
      If conf.MeasuringMode <> 2 Then
        StartPlausibleWindow = m_RC.UInt16ToInt(data.usPlausibleWindowStartIndex)
        EndPlausibleWindow = m_RC.UInt16ToInt(data.usPlausibleWindowEndIndex)

        With tbfplswin
          For j = StartPlausibleWindow To EndPlausibleWindow Step 1
            .X.Add(j)
            .Y.Add(y_max)
          Next
        End With
      End If

      plswin.X.Clear()
      plswin.Y.Clear()
      If conf.MeasuringMode <> 0 Then
        StartPlausibleWindow = m_RC.UInt16ToInt(data.usTBFPlausWinStartIndex)
        EndPlausibleWindow = m_RC.UInt16ToInt(data.usTBFPlausWinEndIndex)
        With plswin
          For j = StartPlausibleWindow To EndPlausibleWindow Step 1
            .X.Add(j)
            .Y.Add(y_max)
          Next
        End With
      End If

      lvlsearchwin.X.Clear()
      lvlsearchwin.Y.Clear()

      ' The gray band covers every index from 0 up to the search window start, marking the region
      ' before the search begins.
      StartPlausibleWindow = 0
      EndPlausibleWindow = m_RC.UInt16ToInt(data.usSearchWindowStartIndex)

      With lvlsearchwin
        For j = StartPlausibleWindow To EndPlausibleWindow Step 1
          .X.Add(j)
          .Y.Add(y_max)
        Next
      End With

    Else
      Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()
      Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries()
    End If

  End Sub

  Public Sub UpdateControlSettings() Implements IDeviceTrendControl.UpdateControlSettings
  End Sub

  Private Sub ConfigurationChanged()
    ' Rebuilds the chart from the newest record.
    UpdateControl()
  End Sub

  ''' <summary>
  ''' Only points of Group0 series 0 get a tooltip; Group1 window points fall through. The
  ''' correction math here and in C1Chart1_DrawDataSeries repeats UpdateControl's, so a formula
  ''' change must be made in all three places.
  ''' </summary>
  Private Sub C1Chart1_ShowTooltip(ByVal sender As Object, ByVal e As C1.Win.C1Chart.ShowTooltipEventArgs) Handles C1Chart1.ShowTooltip

    ' printf-style patterns that CAnsiCFormatProvider turns into text: one decimal for the
    ' distance and none for the index.
    Dim precision As String = "%5.1lf"
    Dim precAmp As String = "%5.0lf"

    If Me.m_TrendContainer.Count > 0 Then
      Dim data As CDeviceTrendStructures.SNumericalData = Me.m_TrendContainer.GetNumericalData(Me.m_TrendContainer.Count - 1)
      Dim conf As CDeviceTrendStructures.SConfiguration = Me.m_TrendContainer.Configuration(Me.m_TrendContainer.Configuration.Length - 1)

      If (sender.Equals(Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0))) Then

        Dim chg As C1.Win.C1Chart.ChartGroup = C1Chart1.ChartGroups.Group0

        Dim index As Integer
        Dim amplitude As Integer
        Dim ModifiedLength As Double
        Dim correctionFactor As Double
        Dim correctionOffset As Double
        Dim pipeDiameter As Double
        Dim tankHeight As Double
        Dim percentPipeDiameter As Double
        Dim antennaPlusPipeDiameterCoef As Double

        ' X values were added as 0..n-1, so looking up the point index among them returns that
        ' same position.
        index = Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).X.IndexOf(e.PointIndex)
        amplitude = Convert.ToInt16(Me.C1Chart1.ChartGroups.Group0.ChartData.SeriesList(0).Y(index))

        ' Compute length in [mm] for CpantsArray.xml - we take : 31.06657595854922mm  
        ' for DN80-2 antenna, we take : 32.94422615384615mm
        If ((conf.AntennaType = 1) Or (conf.AntennaType = 0)) Then
          ModifiedLength = 0.03106657595854922
        Else
          ModifiedLength = 0.03294422615384615
        End If

        ' Compute length correction offset
        correctionOffset = GetLengthValueInMillimeters(conf.CorrectionOffset, conf.LengthUnit)
        pipeDiameter = GetLengthValueInMillimeters(conf.PipeDiameter, conf.LengthUnit)
        tankHeight = GetLengthValueInMillimeters(conf.TankHeight, conf.LengthUnit)
        correctionFactor = conf.CorrectionFactor

        If Convert.ToDouble(conf.AntennaExtension) > 0 Then
          If (conf.AntennaType = 1) Then
            antennaPlusPipeDiameterCoef = Math.Sqrt(EPSILONR_PTFE) - 1
            correctionOffset = correctionOffset + antennaPlusPipeDiameterCoef * Convert.ToDouble(conf.AntennaExtension)
          Else
            antennaPlusPipeDiameterCoef = ModifiedLength / (ANTENNA_EXTENSION_DIAMETER * 1.7)
            If antennaPlusPipeDiameterCoef < 1 Then
              antennaPlusPipeDiameterCoef = 1 / Math.Sqrt(1 - antennaPlusPipeDiameterCoef * antennaPlusPipeDiameterCoef)

              correctionOffset = correctionOffset + (antennaPlusPipeDiameterCoef - 1) * Convert.ToDouble(conf.AntennaExtension)
            End If
          End If
        End If

        If Convert.ToDouble(conf.DistancePiece) > 0 Then
          antennaPlusPipeDiameterCoef = ModifiedLength / (DISTANCE_PIECE_DIAMETER * 1.7)
          If antennaPlusPipeDiameterCoef < 1 Then
            antennaPlusPipeDiameterCoef = 1 / Math.Sqrt(1 - antennaPlusPipeDiameterCoef * antennaPlusPipeDiameterCoef)

            correctionOffset = correctionOffset + antennaPlusPipeDiameterCoef * Convert.ToDouble(conf.DistancePiece)
          End If
        End If

        If conf.PipeEnable = 1 Then
          If pipeDiameter > 0 Then
            ' Correct correction factor 'See coefPipeDiameter calculation in DiagnosisCorAdjust 
            percentPipeDiameter = (ModifiedLength * 1000) / (1.7 * pipeDiameter)

            If percentPipeDiameter < 1 Then
              percentPipeDiameter = Math.Sqrt(1 - (percentPipeDiameter * percentPipeDiameter))

              correctionFactor = (correctionFactor * percentPipeDiameter)
            End If
          End If
        End If

        ' Inverse of the X-axis end in UpdateControl: index 510 with scale 20, offset 200 and
        ' factor 1 gives (10200 - 200) × 1 = 10000, the tank height. Index 300 gives 5800 mm.
        Dim distance As Double = (index * data.fSpectraLinesScale - correctionOffset) * correctionFactor

        e.TooltipText = (tt_Amplitude & amplitude.ToString & vbLf & tt_Index & String.Format(New CAnsiCFormatProvider, "{0:" + precAmp + "}", index) _
         & vbLf & tt_Distance & String.Format(New CAnsiCFormatProvider, "{0:" + precision + "}", distance) & " mm")
        chg = Nothing
      End If
    End If
  End Sub

  ''' <summary>
  ''' Only moves inside the plot area are reported, as both pixel and Group0 data coordinates.
  ''' </summary>
  Private Sub C1Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1Chart1.MouseMove
    Dim x_data As Double
    Dim y_data As Double
    If C1Chart1.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.PlotArea Then
      Dim chg As C1.Win.C1Chart.ChartGroup = C1Chart1.ChartGroups.Group0
      chg.CoordToDataCoord(e.X, e.Y, x_data, y_data)
      chg = Nothing

      RaiseEvent MouseOverChart(e.X, e.Y, x_data, y_data)
    End If
  End Sub

  ''' <summary>
  ''' When both ends of each axis move by the same amount (within 0.00001), the change is a pan; it
  ''' is cancelled if it would leave the scrollbar ranges. Zooms pass unchecked.
  ''' </summary>
  Private Sub C1Chart1_Transform(ByVal sender As Object, ByVal e As C1.Win.C1Chart.TransformEventArgs) Handles C1Chart1.Transform
    Dim area As C1.Win.C1Chart.Area = C1Chart1.ChartArea
    Dim x_wdt As Double = area.AxisX.Min - e.MinX
    Dim x_wdt1 As Double = area.AxisX.Max - e.MaxX
    Dim y_wdt As Double = area.AxisY.Min - e.MinY
    Dim y_wdt1 As Double = area.AxisY.Max - e.MaxY

    If Math.Abs(x_wdt - x_wdt1) < 0.00001 And Math.Abs(y_wdt - y_wdt1) < 0.00001 Then
      e.Cancel = e.MinX < area.AxisX.ScrollBar.Min Or e.MaxX > area.AxisX.ScrollBar.Max Or e.MinY < area.AxisY.ScrollBar.Min Or e.MaxY > area.AxisY.ScrollBar.Max
    End If
    area = Nothing
  End Sub

  Private Sub C1Chart1_DrawDataSeries(ByVal sender As Object, ByVal e As C1.Win.C1Chart.DrawDataSeriesEventArgs) Handles C1Chart1.DrawDataSeries
    ' Runs once per update thanks to TankViewUpdated; it maps mm values onto pixel rows of the
    ' chart's plot area.
    If Not m_TrendContainer Is Nothing AndAlso m_TrendContainer.Count > 0 AndAlso TankViewUpdated = False Then

      TankViewUpdated = True
      Me.TankDiagram1.Visible = True

      Dim i As Integer
      Dim limit1 As Integer = 0
      Dim limit2 As Integer = 0
      Dim data As CDeviceTrendStructures.SNumericalData = Me.m_TrendContainer.GetNumericalData(Me.m_TrendContainer.Count - 1)
      Dim conf As CDeviceTrendStructures.SConfiguration = Me.m_TrendContainer.Configuration(Me.m_TrendContainer.Configuration.Length - 1)
      Dim ModifiedLength As Double
      Dim correctionFactor As Double
      Dim correctionOffset As Double
      Dim pipeDiameter As Double
      Dim tankHeight As Double
      Dim blockingDistance As Double
      Dim percentPipeDiameter As Double
      Dim antennaPlusPipeDiameterCoef As Double

      ' Top and bottom pixel rows of the plot area, which bound the tank drawing.
      limit1 = Me.C1Chart1.ChartArea.PlotArea.Location.Y
      limit2 = Me.C1Chart1.ChartArea.PlotArea.Location.Y + Me.C1Chart1.ChartArea.PlotArea.Size.Height

      ' Compute length in [mm] for CpantsArray.xml - we take : 31.06657595854922mm  
      ' for DN80-2 antenna, we take : 32.94422615384615mm
      If ((conf.AntennaType = 1) Or (conf.AntennaType = 0)) Then
        ModifiedLength = 0.03106657595854922
      Else
        ModifiedLength = 0.03294422615384615
      End If

      ' Compute length correction offset
      correctionOffset = GetLengthValueInMillimeters(conf.CorrectionOffset, conf.LengthUnit)
      pipeDiameter = GetLengthValueInMillimeters(conf.PipeDiameter, conf.LengthUnit)
      tankHeight = GetLengthValueInMillimeters(conf.TankHeight, conf.LengthUnit)
      blockingDistance = GetLengthValueInMillimeters(conf.BlockingDistance, conf.LengthUnit)
      correctionFactor = conf.CorrectionFactor

      If Convert.ToDouble(conf.AntennaExtension) > 0 Then
        If (conf.AntennaType = 1) Then
          antennaPlusPipeDiameterCoef = Math.Sqrt(EPSILONR_PTFE) - 1
          correctionOffset = correctionOffset + (antennaPlusPipeDiameterCoef * Convert.ToDouble(conf.AntennaExtension))
        Else
          antennaPlusPipeDiameterCoef = ModifiedLength / (ANTENNA_EXTENSION_DIAMETER * 1.7)
          If antennaPlusPipeDiameterCoef < 1 Then
            antennaPlusPipeDiameterCoef = 1 / Math.Sqrt(1 - antennaPlusPipeDiameterCoef * antennaPlusPipeDiameterCoef)
            correctionOffset = correctionOffset + ((antennaPlusPipeDiameterCoef - 1) * Convert.ToDouble(conf.AntennaExtension))
          End If
        End If
      End If

      If Convert.ToDouble(conf.DistancePiece) > 0 Then
        antennaPlusPipeDiameterCoef = ModifiedLength / (DISTANCE_PIECE_DIAMETER * 1.7)
        If antennaPlusPipeDiameterCoef < 1 Then
          antennaPlusPipeDiameterCoef = 1 / Math.Sqrt(1 - antennaPlusPipeDiameterCoef * antennaPlusPipeDiameterCoef)
          correctionOffset = correctionOffset + (antennaPlusPipeDiameterCoef * Convert.ToDouble(conf.DistancePiece))
        End If
      End If

      If conf.PipeEnable = 1 Then
        If pipeDiameter > 0 Then
          ' Correct correction factor 'See coefPipeDiameter calculation in DiagnosisCorAdjust 
          percentPipeDiameter = (ModifiedLength * 1000) / (1.7 * pipeDiameter)

          If percentPipeDiameter < 1 Then
            percentPipeDiameter = Math.Sqrt(1 - (percentPipeDiameter * percentPipeDiameter))
            correctionFactor = correctionFactor * percentPipeDiameter
          End If
        End If
      End If

      ' The top moves down by the offset's share of the plot height. For 400 px, tank 10000 and
      ' offset 200 this is 400 / 10200 × 200 ≈ 7.84, rounded to 8 px.
      limit1 = limit1 + Convert.ToInt32(((limit2 - limit1) / (tankHeight + correctionOffset)) * correctionOffset)
      ' Rows are scaled by the remaining height over the tank height. With 392 px and tank 10000,
      ' a distance of 5000 lands 196 px below the shifted top.
      Dim dist_line As Integer = limit1 + CInt(data.valDistance * (limit2 - limit1) / tankHeight)
      Dim block_line As Integer = limit1 + CInt(blockingDistance * (limit2 - limit1) / tankHeight)
      i = 0

      ' One tick per major X unit plus one: Max 510, Min 0 and UnitMajor 100 give 6.1, which CInt
      ' rounds to 6.
      Dim ticks As Integer = CInt((Me.C1Chart1.ChartArea.AxisX.Max - Me.C1Chart1.ChartArea.AxisX.Min) / Me.C1Chart1.ChartArea.AxisX.UnitMajor + 1)

      Dim labels(ticks) As String
      Dim lim(ticks - 1) As Integer
      ' Resized to exactly one label per tick, matching lim.
      ReDim labels(ticks - 1)
      Dim precision As String = "%5.0lf"
      i = limit1
      Dim auxl As Double = 0.0
      ' Pixel rows step by a rounded equal share of the height, and labels climb from 0 to the
      ' tank height in mm, so rounding can leave the last row short of the bottom.
      For j As Int32 = 0 To ticks - 1
        lim(j) = i
        i = i + CInt((limit2 - limit1) / (ticks - 1))
        labels(j) = String.Format(New CAnsiCFormatProvider, "{0:" + precision + "}", auxl) + " mm"
        auxl = auxl + tankHeight / (ticks - 1)
      Next

      Dim dt As CDeviceTrendStructures.SNumericalData = Me.m_TrendContainer.GetNumericalData(Me.m_TrendContainer.Count - 1)

      ' Tank height and blocking distance pass through text and Single before formatting; level
      ' and distance are taken from the record as they are.
      TankDiagram1.TankPix.ToolTipText = (m_TankHeight + " = " _
      & String.Format(New CAnsiCFormatProvider, "{0:" + precision + "}", Convert.ToSingle(tankHeight.ToString)) & " mm" & vbLf) & (m_BlockDistance + " = " _
      & String.Format(New CAnsiCFormatProvider, "{0:" + precision + "}", Convert.ToSingle(blockingDistance.ToString)) & " mm" & vbLf) & (m_Level + " = " _
      & String.Format(New CAnsiCFormatProvider, "{0:" + precision + "}", dt.valLevel) & " mm" & vbLf) & (m_Distance + " = " _
      & String.Format(New CAnsiCFormatProvider, "{0:" + precision + "}", dt.valDistance) & " mm")

      ' Hands the distance, blocking and boundary rows plus the tick rows and labels to the tank
      ' picture.
      Me.TankDiagram1.TankPix.UpdateTank(dist_line, -1, block_line, limit2, limit1, lim, labels)
    End If
  End Sub

  Private Sub C1Chart1_ChartChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1Chart1.ChartChanged
    ' A chart change can move the plot area, so the tank diagram is redrawn on the next series
    ' draw.
    TankViewUpdated = False
  End Sub

#End Region

#Region "   User events   "
  ' -------------------------
  '   User events
  ' -------------------------

  Public Event MouseOverChart(ByVal a_pX As Int32, ByVal a_pY As Int32, ByVal a_dX As Double, ByVal a_dY As Double)

#End Region

End Class
