' Shows a set of on/off error flags over time as a chart, with one row per trend on AxisX and time
' stamps or block numbers along AxisY. setTrends builds one chart series and one CErrorTrendItem
' per trend, and add then appends one block of states to every item at the shared m_Blocknumber.
' Each add records a time label and a block label for that block, and setMode chooses which of the
' two label sets AxisY shows. RedrawValueLabels thins those labels to fit the plot width, and the
' Resize handler sets how many trend rows fit the plot height. DrawErrorTrends runs clear,
' setTrends, startNewRecord and add over a whole collection, and ScaleChanged reports zoom and
' scroll changes to listeners.
Partial Public Class CErrorTrendArea
    Implements IErrorTrend

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent because it sets up C1Chart1 and ContextMenu1, which are
        ' only created there.
        MyInitialize()
        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

#Region " Member attributes "
    ''' <summary>
    ''' Starts as an empty array, not Nothing, so the Length checks in add, clear and Resize work
    ''' before setTrends has been called.
    ''' </summary>
    Private m_ErrorTrendItems() As CErrorTrendItem = {}
    ''' <summary>
    ''' Index of the next block to be added; it is also the NumericValue of that block's AxisY
    ''' labels.
    ''' </summary>
    Private m_Blocknumber As Integer = 0
    Private m_Mode As MConst.eAxisMode
    Private m_Blockalign As MConst.eBlockAlign = MConst.eBlockAlign.eba_AlignNumbersMiddle
    Private m_ValueLabelsTime As New C1.Win.C1Chart.ValueLabelsCollection
    Private m_ValueLabelsBlocks As New C1.Win.C1Chart.ValueLabelsCollection
    ''' <summary>
    ''' Points at one of the two collections above, depending on the mode; RedrawValueLabels copies
    ''' from whichever one is current.
    ''' </summary>
    Private m_ValueLabels As C1.Win.C1Chart.ValueLabelsCollection = m_ValueLabelsTime
    ''' <summary>
    ''' Set during DrawErrorTrends so that the many add calls inside it skip RedrawValueLabels,
    ''' which then runs once at the end.
    ''' </summary>
    Private m_DrawErrorTrendsCalled As Boolean = False
    Private m_LeftScale As Double = 1
    Private m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator

#End Region

#Region " Properties: XScale / XOffset "
    <System.ComponentModel.Browsable(False)> _
    Public Property BlockAlign() As MConst.eBlockAlign
        Get
            BlockAlign = m_Blockalign
        End Get
        Set(ByVal Value As MConst.eBlockAlign)
            ' The setting is passed on to every existing item, but items created later by
            ' setTrends do not get it here.
            m_Blockalign = Value
            For Each item As CErrorTrendItem In m_ErrorTrendItems
                item.setBlockAlign(Value)
            Next item

            Select Case Value
                Case MConst.eBlockAlign.eba_AlignNumbersLeft
                    ' Left alignment starts the axis at 0, so block 0 sits on the axis start;
                    ' middle alignment starts it at -0.5, half a block earlier.
                    C1Chart1.ChartArea.AxisY.ScrollBar.Value = 0
                    C1Chart1.ChartArea.AxisY.Origin = 0
                    C1Chart1.ChartArea.AxisY.ScrollBar.Min = 0
                    C1Chart1.ChartArea.AxisY.Min = 0
                Case MConst.eBlockAlign.eba_AlignNumbersMiddle
                    C1Chart1.ChartArea.AxisY.ScrollBar.Min = -0.5
                    C1Chart1.ChartArea.AxisY.Min = -0.5
                    C1Chart1.ChartArea.AxisY.Origin = -0.5
                    C1Chart1.ChartArea.AxisY.ScrollBar.Value = 0
            End Select
        End Set
    End Property
    Public Property XValue() As Double Implements IErrorTrend.XValue
        Get
            XValue = C1Chart1.ChartArea.AxisY.ScrollBar.Value
        End Get
        Set(ByVal Value As Double)
            ' Only a scroll position from 0 to 1 is accepted; any other value throws instead of
            ' being clamped.
            If Value <= 1 AndAlso Value >= 0 Then
                C1Chart1.ChartArea.AxisY.ScrollBar.Value = Value
            Else
                Throw New System.Exception("CErrorTrendArea/ViewPort: ViewPort must be between 0..1")
            End If
        End Set
    End Property
    Public Property XScale() As Double Implements IErrorTrend.XScale
        Get
            XScale = C1Chart1.ChartArea.AxisY.ScrollBar.Scale
        End Get
        Set(ByVal Value As Double)
            ' Zero or negative scales are ignored without an error, and the labels are redrawn
            ' only after a valid change.
            If Value > 0 Then
                C1Chart1.ChartArea.AxisY.ScrollBar.Scale = Value
                RedrawValueLabels()
            End If
        End Set
    End Property
    Private Sub MyInitialize()
        ' An initial range of 5 blocks; add raises it only once more than 5 blocks exist.
        C1Chart1.ChartArea.AxisY.ScrollBar.Max = 5
        C1Chart1.ChartArea.AxisY.ScrollBar.Scale = 1
        C1Chart1.ChartArea.AxisY.ScrollBar.ScaleMenu = ContextMenu1
        C1Chart1.ChartArea.AxisY.AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels

        C1Chart1.ChartArea.AxisY.Text = "Time"

        ' Nothing to clear yet, since there are no trends at this point; setMode(eam_Time) matches
        ' its static start value, so no labels are copied.
        Me.clear()
        setMode(MConst.eAxisMode.eam_Time)
    End Sub
#End Region

#Region " Methods and Function to update the contents of the error trends "
    Public Sub add(ByVal a_TimeStamp As Date, ByVal a_States() As Boolean) Implements IErrorTrend.add
        ' With no trends set up, states are dropped and m_Blocknumber does not advance.
        If m_ErrorTrendItems.Length <= 0 Then
            ' nothing to do
            Return
        End If

        If a_States.Length <> m_ErrorTrendItems.Length Then
            ' wrong array size => ignore this adding action
            Return
        End If

        For l_Idx As Integer = 0 To m_ErrorTrendItems.Length - 1
            ' Counts only rising edges: a flag that stays True over several blocks is counted
            ' once, because PreviousState is then already active.
            If a_States(l_Idx) AndAlso m_ErrorTrendItems(l_Idx).PreviousState <> MConst.eFlagState.efs_Active Then
                ' increase error counter on leading edge of a new error
                m_ErrorTrendItems(l_Idx).ErrorCount += 1
                ' Renames the trend's AxisX label to show the count, e.g. a trend named "Door"
                ' after its second error reads "Door [2]".
                C1Chart1.ChartArea.AxisX.ValueLabels(l_Idx).Text = m_ErrorTrendItems(l_Idx).Name + " [" + m_ErrorTrendItems(l_Idx).ErrorCount.ToString + "]"
            End If
            m_ErrorTrendItems(l_Idx).AddValue(a_States(l_Idx), m_Blocknumber, False)
        Next l_Idx
        ' add the value label for the x-axis (time and blocknumber)
        Dim l_ValueLabelTime As C1.Win.C1Chart.ValueLabel = m_ValueLabelsTime.AddNewLabel

        ' Both label sets get an entry at the same NumericValue, so switching modes changes only
        ' the text shown for each block.
        l_ValueLabelTime.NumericValue = m_Blocknumber
        l_ValueLabelTime.Text = a_TimeStamp.ToString("HH:mm:ss")
        l_ValueLabelTime.GridLine = True

        Dim l_ValueLabelBlock As C1.Win.C1Chart.ValueLabel = m_ValueLabelsBlocks.AddNewLabel
        l_ValueLabelBlock.NumericValue = m_Blocknumber
        l_ValueLabelBlock.Text = m_Blocknumber.ToString()
        l_ValueLabelBlock.GridLine = True

        ' look for new value
        m_Blocknumber += 1
        ' Max grows with the block count, e.g. after the 7th add m_Blocknumber is 7 and the scroll
        ' range is 0..7.
        If (m_Blocknumber > 5) Then
            C1Chart1.ChartArea.AxisY.ScrollBar.Max = m_Blocknumber
        End If
        RedrawValueLabels()
    End Sub
    Public Sub clear() Implements IErrorTrend.clear
        Dim l_ChartSeries As C1.Win.C1Chart.ChartDataSeriesCollection = C1Chart1.ChartGroups.Group0.ChartData.SeriesList
        C1Chart1.ChartArea.AxisY.ValueLabels.Clear()
        m_ValueLabelsBlocks.Clear()
        m_ValueLabelsTime.Clear()
        ' Drops any series beyond the current trend count, so series index l_Idx stays paired with
        ' item l_Idx.
        While l_ChartSeries.Count > m_ErrorTrendItems.Length
            l_ChartSeries.RemoveAt(m_ErrorTrendItems.Length)
        End While
        For l_Idx As Integer = 0 To m_ErrorTrendItems.Length - 1
            l_ChartSeries(l_Idx).X.Clear()
            l_ChartSeries(l_Idx).Y.Clear()
            m_ErrorTrendItems(l_Idx).clear(l_ChartSeries(l_Idx))

            ' Resets each trend's shown error count to zero.
            C1Chart1.ChartArea.AxisX.ValueLabels(l_Idx).Text = m_ErrorTrendItems(l_Idx).Name + " [0]"
        Next l_Idx
        ' The next add writes block 0 again.
        m_Blocknumber = 0
    End Sub
    Public Sub setMode(ByVal a_Mode As MConst.eAxisMode) Implements IErrorTrend.setMode

        m_Mode = a_Mode
        Select Case a_Mode
            Case MConst.eAxisMode.eam_Blocknumber
                If Not m_Translator Is Nothing Then
                    C1Chart1.ChartArea.AxisY.Text = m_Translator.GetEntry("lbl_BlockNo")
                End If
                m_ValueLabels = m_ValueLabelsBlocks

            Case MConst.eAxisMode.eam_Time
                If Not m_Translator Is Nothing Then
                    C1Chart1.ChartArea.AxisY.Text = m_Translator.GetEntry("lbl_TimeStamp")
                End If
                m_ValueLabels = m_ValueLabelsTime

        End Select
        ' Keeps the last applied mode for this instance; its start value is eam_Time, which
        ' MyInitialize also sets, so that first call copies nothing.
        Static l_Mode As MConst.eAxisMode = MConst.eAxisMode.eam_Time
        If l_Mode <> a_Mode Then
            ' update the displayed value labels
            C1Chart1.ChartArea.AxisY.ValueLabels.Clear()
            Dim l_ValueLabelSrc As C1.Win.C1Chart.ValueLabel
            Dim l_ValueLabelDst As C1.Win.C1Chart.ValueLabel
            ' Copies every label into AxisY first; RedrawValueLabels right after then thins them
            ' out to fit the width.
            For Each l_ValueLabelSrc In m_ValueLabels
                l_ValueLabelDst = C1Chart1.ChartArea.AxisY.ValueLabels.AddNewLabel
                l_ValueLabelDst.NumericValue = l_ValueLabelSrc.NumericValue
                l_ValueLabelDst.Text = l_ValueLabelSrc.Text
                l_ValueLabelDst.GridLine = True
            Next

            l_Mode = a_Mode
            RedrawValueLabels()
        End If
    End Sub

    Public Sub setTrends(ByVal a_Names() As String, ByVal a_FlagTypes() As MConst.eFlagType) Implements IErrorTrend.setTrends
        ' An empty a_Names gives ReDim(-1), an empty array; a_FlagTypes must have at least as many
        ' entries as a_Names.
        ReDim m_ErrorTrendItems(a_Names.Length - 1)
        C1Chart1.ChartArea.AxisX.ValueLabels.Clear()
        For l_Idx As Integer = 0 To m_ErrorTrendItems.Length - 1
            ' Each item gets a new series in group 0, and its index l_Idx matches its AxisX label
            ' position.
            m_ErrorTrendItems(l_Idx) = New CErrorTrendItem(a_FlagTypes(l_Idx), C1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries, l_Idx)
            m_ErrorTrendItems(l_Idx).Name = Trim(a_Names(l_Idx))
            Dim l_ValueLabel As C1.Win.C1Chart.ValueLabel = C1Chart1.ChartArea.AxisX.ValueLabels.AddNewLabel
            l_ValueLabel.NumericValue = l_Idx
            l_ValueLabel.Text = m_ErrorTrendItems(l_Idx).Name + " [0] "
        Next l_Idx

        C1Chart1.ChartArea.AxisX.Max = m_ErrorTrendItems.Length
        C1Chart1.ChartArea.AxisX.ScrollBar.Max = m_ErrorTrendItems.Length
        ' With more than 5 trends, the trend axis starts zoomed to half its range; the Resize
        ' handler later sets the final scale from the plot height.
        If m_ErrorTrendItems.Length > 5 Then
            C1Chart1.ChartArea.AxisX.ScrollBar.Visible = True
            C1Chart1.ChartArea.AxisX.ScrollBar.Scale = 0.5
        End If
    End Sub
    Public Sub startNewRecord() Implements IErrorTrend.startNewRecord
        ' The last block number at which a record was started; it is kept between calls for this
        ' instance.
        Static l_BlockNo As Integer = 0
        ' Before any add, the record starts at block 0 without moving the counter.
        If m_Blocknumber = 0 Then
            ' first record will be added
            ' start record with blocknumber 0
            For Each item As CErrorTrendItem In m_ErrorTrendItems
                item.StartNewRecord(m_Blocknumber)
            Next item
        ElseIf m_Blocknumber <> l_BlockNo Then
            ' look for new value
            m_Blocknumber += 1
            l_BlockNo = m_Blocknumber
            For Each item As CErrorTrendItem In m_ErrorTrendItems
                item.StartNewRecord(m_Blocknumber)
            Next item
        End If
    End Sub
#End Region

#Region " Methods to handle x/y values  "

    ''' <summary>
    ''' One handler serves all five menu items; MenuItem5 matches no branch, so the scale stays the
    ''' same and only the labels are redrawn.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click, MenuItem2.Click, MenuItem3.Click, MenuItem4.Click, MenuItem5.Click
        Dim l_Scrollbar As C1.Win.C1Chart.AxisScrollBar = C1Chart1.ChartArea.AxisY.ScrollBar
        Dim l_MenuItem As System.Windows.Forms.MenuItem = CType(sender, System.Windows.Forms.MenuItem)
        If l_MenuItem Is MenuItem1 Then
            l_Scrollbar.Scale = 1
        ElseIf l_MenuItem Is MenuItem2 Then
            l_Scrollbar.Scale = 0.5
        ElseIf l_MenuItem Is MenuItem3 Then
            l_Scrollbar.Scale = 0.2
        ElseIf l_MenuItem Is MenuItem4 Then
            l_Scrollbar.Scale = 0.1
        End If
        RedrawValueLabels()
    End Sub

    ''' <summary>
    ''' Copies the current mode's labels onto AxisY, keeping only every l_Step-th one so that the
    ''' labels fit the plot width.
    ''' </summary>
    Private Sub RedrawValueLabels()
        ' check if any value labels available
        If m_ValueLabels.Count = 0 Then
            Exit Sub
        End If
        debugRedrawErrorTrendsCalled += 1
        ' Returns during DrawErrorTrends; the counter above still counts every call.
        If m_DrawErrorTrendsCalled Then Exit Sub

        Dim l_ValueLabelCount As Integer = 5
        Dim l_ClearRequired As Boolean = False

        ' About one label per 60 pixels after 80 pixels of margin, e.g. a width of 380 gives
        ' CInt(300/60)+1 = 6.
        l_ValueLabelCount = CInt((C1Chart1.ChartArea.PlotArea.Size.Width - 80) / 60) + 1
        If l_ValueLabelCount <= 0 Then l_ValueLabelCount = 5

        Dim l_Step As Integer = 1
        ' Labels visible in the zoomed view = Max*Scale; e.g. Max 20 and Scale 0.5 give 10+1 = 11
        ' > 6, the loop raises l_Step to 2 (10/2 = 5), and labels 0, 2, 4 and so on are kept.
        If CInt(C1Chart1.ChartArea.AxisY.ScrollBar.Max * C1Chart1.ChartArea.AxisY.ScrollBar.Scale) + 1 > l_ValueLabelCount Then
            While (CInt(C1Chart1.ChartArea.AxisY.ScrollBar.Max * C1Chart1.ChartArea.AxisY.ScrollBar.Scale / l_Step) > l_ValueLabelCount)
                l_Step += 1
            End While
        End If

        ' redraw value labels
        C1Chart1.Repaint = False
        ' Repaint is switched off around the rebuild so that the chart redraws once, not once per
        ' added label.
        C1Chart1.ChartArea.AxisY.ValueLabels.Clear()
        Dim l_ValueLabelDst As C1.Win.C1Chart.ValueLabel
        Dim l_Idx As Integer
        For l_Idx = 0 To m_ValueLabels.Count - 1 Step l_Step
            l_ValueLabelDst = C1Chart1.ChartArea.AxisY.ValueLabels.AddNewLabel
            l_ValueLabelDst.NumericValue = m_ValueLabels(l_Idx).NumericValue
            l_ValueLabelDst.Text = m_ValueLabels(l_Idx).Text
            l_ValueLabelDst.GridLine = True
        Next

        C1Chart1.Repaint = True

    End Sub


#End Region

#Region " Special events "

    Private debugRedrawErrorTrendsCalled As Integer
    Private debugDrawTrendsCalled As Integer

    Public Sub DrawErrorTrends(ByVal a_ErrorTrendCollection As IErrorTrend.st_ErrorTrendCollection) Implements IErrorTrend.DrawErrorTrends
        m_DrawErrorTrendsCalled = True
        debugDrawTrendsCalled += 1
        ' ChartChanged is detached while the chart is rebuilt and attached again only at the end.
        RemoveHandler C1Chart1.ChartChanged, AddressOf C1Chart1_ChartChanged
        ' Empties the block labels and sets m_Blocknumber to 0 before the trends are rebuilt.
        Me.clear()

        ' With no trends, Length-1 is -1 and these arrays are empty.
        Dim l_Names(a_ErrorTrendCollection.ErrorTrends.Length - 1) As String
        Dim l_FlagType(a_ErrorTrendCollection.ErrorTrends.Length - 1) As MConst.eFlagType
        For l_TrendNo As Integer = 0 To a_ErrorTrendCollection.ErrorTrends.Length - 1

            l_Names(l_TrendNo) = a_ErrorTrendCollection.ErrorTrends(l_TrendNo).Name
            l_FlagType(l_TrendNo) = a_ErrorTrendCollection.ErrorTrends(l_TrendNo).Type
        Next l_TrendNo

        Me.setTrends(l_Names, l_FlagType)

        ' m_Blocknumber is 0 here, so each item starts its record at block 0.
        Me.startNewRecord()

        Dim l_States(a_ErrorTrendCollection.ErrorTrends.Length - 1) As Boolean
        If Not a_ErrorTrendCollection.TimeStamps Is Nothing Then
            For l_Line As Integer = 0 To a_ErrorTrendCollection.TimeStamps.Length - 1
                For l_TrendNo As Integer = 0 To a_ErrorTrendCollection.ErrorTrends.Length - 1
                    ' Every trend's Values array must have at least as many entries as TimeStamps.
                    l_States(l_TrendNo) = a_ErrorTrendCollection.ErrorTrends(l_TrendNo).Values(l_Line)
                Next l_TrendNo
                Me.add(a_ErrorTrendCollection.TimeStamps(l_Line), l_States)
            Next l_Line
        End If

        ' Sets the scroll range to the real block count, including counts of 5 or fewer, which add
        ' leaves at the old Max.
        C1Chart1.ChartArea.AxisY.ScrollBar.Max = m_Blocknumber

        ' Cleared before the call below so that the one final label redraw really runs.
        m_DrawErrorTrendsCalled = False
        Me.RedrawValueLabels()
        ' Resizes the trend rows for the new trend count, since setTrends only set a fixed scale.
        CErrorTrendArea_Resize(Nothing, Nothing)

        ' Handler is attached again here, so the axis changes made above do not raise
        ' ScaleChanged.
        AddHandler C1Chart1.ChartChanged, AddressOf C1Chart1_ChartChanged
    End Sub
    Private Sub CErrorTrendArea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim l_ErrorTrendsToDisplay As Integer
        If C1Chart1.ChartArea.PlotArea.Size.Height > 0 Then
            ' One trend row per 15 pixels of plot height, e.g. height 90 gives 6 rows; with 10
            ' trends the scale becomes 6/10 = 0.6.
            l_ErrorTrendsToDisplay = CInt(C1Chart1.ChartArea.PlotArea.Size.Height / x_ValueLabelHeight)  ' Height/15
        Else
            ' With no plot height yet, 9 rows are assumed and the trend axis shows its whole
            ' range.
            l_ErrorTrendsToDisplay = 9
            C1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1
        End If

        If l_ErrorTrendsToDisplay < m_ErrorTrendItems.Length Then
            C1Chart1.ChartArea.AxisX.ScrollBar.Min = -1
            C1Chart1.ChartArea.AxisX.ScrollBar.Max = m_ErrorTrendItems.Length
            C1Chart1.ChartArea.AxisX.ScrollBar.Buttons = C1.Win.C1Chart.AxisScrollBarButtonFlags.ScrollButtons
            C1Chart1.ChartArea.AxisX.ScrollBar.Scale = l_ErrorTrendsToDisplay / m_ErrorTrendItems.Length
            C1Chart1.ChartArea.AxisX.ScrollBar.Visible = True
        Else
            C1Chart1.ChartArea.AxisX.ScrollBar.Value = 0
            C1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1
        End If
        ' Saved so that ChartChanged can set this trend scale again after a zoom on the other
        ' axis.
        m_LeftScale = C1Chart1.ChartArea.AxisX.ScrollBar.Scale
    End Sub
    Private Const x_ValueLabelHeight As Integer = 15

    Private Sub C1Chart1_ChartChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' These static locals hold the last scale and scroll position seen, so that only real
        ' changes are handled.
        Static l_Scale As Double = 1
        Static l_Value As Double = 0
        Dim l_ScaleChanged As Boolean = l_Scale <> C1Chart1.ChartArea.AxisY.ScrollBar.Scale
        If l_ScaleChanged Then
            l_Scale = C1Chart1.ChartArea.AxisY.ScrollBar.Scale
            RedrawValueLabels()
            CErrorTrendArea_Resize(Nothing, New System.EventArgs)
            ' Sets the trend axis scale again to the value the Resize call above just worked out.
            C1Chart1.ChartArea.AxisX.ScrollBar.Scale = m_LeftScale
        End If

        ' The event fires when the zoom scale changed or the scroll position
        ' differs from the last one reported.
        If l_ScaleChanged _
        Or l_Value <> C1Chart1.ChartArea.AxisY.ScrollBar.Value Then
            l_Value = C1Chart1.ChartArea.AxisY.ScrollBar.Value
            RaiseEvent ScaleChanged(C1Chart1.ChartArea.AxisY.ScrollBar.Scale, C1Chart1.ChartArea.AxisY.ScrollBar.Value)
        End If
    End Sub
#End Region

#Region " Events "

    Public Event ScaleChanged(ByVal ViewportScale As Double, ByVal ViewportOffset As Double) Implements IErrorTrend.ScaleChanged

#End Region

#Region " Special Methods "
    ''' <summary>
    ''' a_Translator must not be Nothing, since GetEntry is called on it directly; it is also stored
    ''' for later setMode calls.
    ''' </summary>
    Public Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator)
        m_Translator = a_Translator
        ' axis title depends on the current mode
        Select Case m_Mode
            Case MConst.eAxisMode.eam_Blocknumber
                C1Chart1.ChartArea.AxisY.Text = m_Translator.GetEntry("lbl_BlockNo")
            Case MConst.eAxisMode.eam_Time
                C1Chart1.ChartArea.AxisY.Text = m_Translator.GetEntry("lbl_TimeStamp")
        End Select
    End Sub
#End Region

End Class
