''' <summary>
''' Plots a set of numeric trends against a shared point index on a chart, with X-axis labels
''' showing either block numbers or time stamps. DrawTrend stores the collection, rebuilds one
''' series per trend, thins the axis labels to fit the chart width, then reapplies the symbol
''' setting and the vertical cursor series. Resizing and scroll or zoom changes call DrawTrend again
''' with the stored collection. ShapesVisible and CursorPosition keep their state in fields so each
''' redraw can restore it, and XScale and XValue cache the scroll bar values that ChartChanged
''' compares against before raising ScaleChanged.
''' </summary>
Public Class CTrendControl
  Inherits System.Windows.Forms.UserControl

  ''' <summary>
  ''' One plotted line; its Name becomes the series tag, which is how the tooltip finds the trend
  ''' again, and Values are plotted at X positions 0, 1, 2 and so on.
  ''' </summary>
  Public Structure STrend
    Public Name As String
    Public Color As System.Drawing.Color
    Public Values() As Double
  End Structure
  ''' <summary>
  ''' TimeStamps is indexed in step with each trend's Values, and YMin and YMax set the Y scroll bar
  ''' range and the ends of the cursor line.
  ''' </summary>
  Public Structure STrendCollection
    Public TimeStamps() As System.DateTime
    Public YMin As Double
    Public YMax As Double
    Public Trends() As STrend
  End Structure
  Private TREND_INIT_COLORS() As System.Drawing.Color = {System.Drawing.Color.Blue, System.Drawing.Color.Red, System.Drawing.Color.Orange, System.Drawing.Color.Black, System.Drawing.Color.Brown}
  Private Const NO_MAX_TREND As Integer = 5
  ''' <summary>
  ''' Pixel width reserved for each X-axis label, used by DrawTrend to decide how many labels fit.
  ''' </summary>
  Private Const MAXIMUM_VALUE_LABEL_WIDTH_TIME_STAMPS As Integer = 60
  Private Const MAXIMUM_VALUE_LABEL_WIDTH_BLOCK_NO As Integer = 30
  ''' <summary>
  ''' Marks the cursor series so SetCursor can find it among the trend series.
  ''' </summary>
  Private Const TAG_CURSOR As String = "CURSOR"
  Private Const CURSOR_THICKNESS As Integer = 2

  Public Enum e_TrendMode
    etm_ShowTimeStamps
    etm_ShowBlockNumbers
  End Enum
  ''' <summary>
  ''' Changing the mode takes effect on the next DrawTrend.
  ''' </summary>
  Private m_TrendMode As e_TrendMode = e_TrendMode.etm_ShowBlockNumbers
  Private m_TrendCollection As STrendCollection

  ''' <summary>
  ''' Last scroll values set through XValue and XScale; ChartChanged compares the chart's scroll bar
  ''' against them.
  ''' </summary>
  Private m_XValue As Double = 0
  Private m_XScale As Double = 1
  Private m_ShapesVisible As Boolean = False
  ''' <summary>
  ''' A value of -1 means no cursor is shown.
  ''' </summary>
  Private m_CursorPosition As Integer = -1
  ''' <summary>
  ''' Trends(0) supplies the point count, so the collection needs at least one trend with a Values
  ''' array, and TimeStamps must be non-null because both label loops run over it.
  ''' </summary>
  Public Overloads Sub DrawTrend(ByVal a_TrendCollection As STrendCollection)

    Dim i As Integer
    Dim j As Integer
    Dim k As Integer
    Dim LabelWidth As Integer
    Dim NoPoints As Double
    Dim XStep As Integer
    m_TrendCollection = a_TrendCollection

    ' Clearing also drops the cursor series, which SetCursor recreates at the end.
    C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Clear()

    ' One point's share of the range, e.g. 9 values give a step of 1/10 = 0.1.
    C1Chart1.ChartArea.AxisX.ScrollBar.Step = 1 / (a_TrendCollection.Trends(0).Values.Length + 1)

    If a_TrendCollection.Trends(0).Values.Length > 3 Then
      C1Chart1.ChartArea.AxisX.ScrollBar.Max = a_TrendCollection.Trends(0).Values.Length
    Else
      C1Chart1.ChartArea.AxisX.ScrollBar.Max = 3
    End If

    C1Chart1.ChartArea.AxisY.ScrollBar.Min = a_TrendCollection.YMin
    C1Chart1.ChartArea.AxisY.ScrollBar.Max = a_TrendCollection.YMax

    ' Series index i matches trend index i because the list was just cleared.
    For i = 0 To a_TrendCollection.Trends.Length - 1
      C1Chart1.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries()
      C1Chart1.ChartGroups.Group0.ChartData.SeriesList(i).Tag = a_TrendCollection.Trends(i).Name
      C1Chart1.ChartGroups.Group0.ChartData.SeriesList(i).LineStyle.Color = a_TrendCollection.Trends(i).Color
      For j = 0 To a_TrendCollection.Trends(i).Values.Length - 1
        C1Chart1.ChartGroups.Group0.ChartData.SeriesList(i).X.Add(j)
        C1Chart1.ChartGroups.Group0.ChartData.SeriesList(i).Y.Add(a_TrendCollection.Trends(i).Values(j))
      Next
    Next

    C1Chart1.ChartArea.AxisX.ValueLabels.Clear()

    k = 0
    If m_TrendMode = e_TrendMode.etm_ShowTimeStamps Then
      LabelWidth = MAXIMUM_VALUE_LABEL_WIDTH_TIME_STAMPS
    Else
      LabelWidth = MAXIMUM_VALUE_LABEL_WIDTH_BLOCK_NO
    End If

    ' Example: 100 points in block-number mode need 3000 pixels; with a 600-pixel chart area at
    ' scale 1, NoPoints = 520 / 30 = 17.33, j = 17 and XStep = CInt(100 / 17) = 6, so every sixth
    ' point is labelled.
    k = CInt(a_TrendCollection.Trends(0).Values.Length * LabelWidth)
    If k > C1Chart1.ChartArea.Size.Width Then
      ' Dividing by the scroll bar scale makes the label count grow as the scale shrinks.
      NoPoints = (C1Chart1.ChartArea.Size.Width - 80) * (1 / C1Chart1.ChartArea.AxisX.ScrollBar.Scale) / LabelWidth
      j = CInt(NoPoints)
      ' Between one and two labels fit, so every second point gets one; fewer than half a label
      ' rounds j to 0 and falls back to every point.
      If NoPoints > 1 And NoPoints < 2 Then
        XStep = 2
      ElseIf j = 0 Then
        XStep = 1
      Else
        XStep = CInt(a_TrendCollection.Trends(0).Values.Length / j)
        If XStep <= 0 Then
          XStep = 1
        End If
      End If
    Else
      XStep = 1
    End If

    C1Chart1.ChartArea.AxisX.AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels

    If m_TrendMode = e_TrendMode.etm_ShowTimeStamps Then
      For i = 0 To a_TrendCollection.TimeStamps.Length - 1 Step XStep
        C1Chart1.ChartArea.AxisX.ValueLabels.Add(i, a_TrendCollection.TimeStamps(i).ToString("HH:mm:ss"))
      Next
    Else
      For i = 0 To a_TrendCollection.TimeStamps.Length - 1 Step XStep
        C1Chart1.ChartArea.AxisX.ValueLabels.Add(i, i.ToString)
      Next
    End If

    ' Both are reapplied because the series were rebuilt from scratch.
    SetShapesVisibility(m_ShapesVisible)
    SetCursor(m_CursorPosition)


  End Sub
  ''' <summary>
  ''' Starts at 0, so the result is never below 0: values 3 and 7 give 7, but -4 and -2 give 0.
  ''' </summary>
  Private Function GetMaxValue(ByVal a_TrendCollection As STrendCollection) As Double
    Dim maximum As Double = 0
    Dim trend As STrend
    Dim value As Double
    For Each trend In a_TrendCollection.Trends
      For Each value In trend.Values
        If value > maximum Then
          maximum = value
        End If
      Next
    Next
    GetMaxValue = maximum
  End Function
  ''' <summary>
  ''' Starts at 0, so the result is never above 0: values 5 and 8 give 0.
  ''' </summary>
  Private Function GetMinValue(ByVal a_trendcollection As STrendCollection) As Double
    Dim minimum As Double = 0
    Dim trend As STrend
    Dim value As Double
    For Each trend In a_trendcollection.Trends
      For Each value In trend.Values
        If value < minimum Then
          minimum = value
        End If
      Next
    Next
    GetMinValue = minimum
  End Function
  ''' <summary>
  ''' Symbols take each line's colour; the cursor series is included when it is present.
  ''' </summary>
  Private Sub SetShapesVisibility(ByVal a_Visible As Boolean)
    Dim l_dataSeries As C1.Win.C1Chart.ChartDataSeries
    For Each l_dataSeries In C1Chart1.ChartGroups.Group0.ChartData.SeriesList
      l_dataSeries.SymbolStyle.Color = l_dataSeries.LineStyle.Color
      l_dataSeries.SymbolStyle.Size = 3
      If a_Visible Then
        l_dataSeries.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Box
      Else
        l_dataSeries.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
      End If
    Next
  End Sub
  ''' <summary>
  ''' Draws the cursor as a two-point vertical series at X = a_Value, or removes it when a_Value is
  ''' -1.
  ''' </summary>
  Private Sub SetCursor(ByVal a_Value As Integer)

    Dim lSeries As C1.Win.C1Chart.ChartDataSeries = Nothing
    Dim l_dataSeries As C1.Win.C1Chart.ChartDataSeries
    For Each l_dataSeries In C1Chart1.ChartGroups.Group0.ChartData.SeriesList
      If CType(l_dataSeries.Tag, String) = TAG_CURSOR Then
        lSeries = l_dataSeries
      End If
    Next
    ' Created on first use or after DrawTrend cleared the list, spanning the current Y scroll bar
    ' range.
    If (lSeries Is Nothing) Then

      lSeries = New C1.Win.C1Chart.ChartDataSeries
      lSeries.Tag = TAG_CURSOR
      lSeries.LineStyle.Color = Color.Black
      lSeries.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.DashDot
      lSeries.LineStyle.Thickness = CURSOR_THICKNESS
      lSeries.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
      lSeries.X.Add(0)
      lSeries.Y.Add(C1Chart1.ChartArea.AxisY.ScrollBar.Min)
      lSeries.X.Add(0)
      lSeries.Y.Add(C1Chart1.ChartArea.AxisY.ScrollBar.Max)
      C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Add(lSeries)
    End If
    ' With -1 a freshly created series is added and removed at once, so no cursor remains.
    If a_Value = -1 Then
      C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Remove(lSeries)
    Else
      lSeries.X(0) = a_Value
      lSeries.X(1) = a_Value
    End If

    C1Chart1.Update()

  End Sub
  Public Property TrendMode() As e_TrendMode
    Get
      TrendMode = m_TrendMode
    End Get
    Set(ByVal Value As e_TrendMode)
      m_TrendMode = Value
    End Set
  End Property
  Public Property XAxisCaption() As String
    Get
      XAxisCaption = C1Chart1.ChartArea.AxisX.Text
    End Get
    Set(ByVal Value As String)
      C1Chart1.ChartArea.AxisX.Text = Value
    End Set
  End Property
  Public Property YAxisCaption() As String
    Get
      YAxisCaption = C1Chart1.ChartArea.AxisY.Text
    End Get
    Set(ByVal Value As String)
      C1Chart1.ChartArea.AxisY.Text = Value
    End Set
  End Property
  Public Property XScale() As Double
    Get
      XScale = C1Chart1.ChartArea.AxisX.ScrollBar.Scale
    End Get
    Set(ByVal Value As Double)
      C1Chart1.ChartArea.AxisX.ScrollBar.Scale = Value
      m_XScale = Value
    End Set
  End Property
  Public Property XValue() As Double
    Get
      XValue = C1Chart1.ChartArea.AxisX.ScrollBar.Value
    End Get
    Set(ByVal Value As Double)
      C1Chart1.ChartArea.AxisX.ScrollBar.Value = Value
      m_XValue = Value
    End Set
  End Property
  Public Event ScaleChanged(ByVal a_scale As Double, ByVal a_value As Double)
  Public Property ShapesVisible() As Boolean
    Get
      ShapesVisible = m_ShapesVisible
    End Get
    Set(ByVal Value As Boolean)
      m_ShapesVisible = Value
      SetShapesVisibility(Value)
    End Set
  End Property
  Public Property CursorPosition() As Integer
    Get
      CursorPosition = m_CursorPosition
    End Get
    Set(ByVal Value As Integer)
      m_CursorPosition = Value
      SetCursor(Value)
    End Set
  End Property
  ''' <summary>
  ''' Converts the mouse position to chart client and then data coordinates, and shows the name, X
  ''' label and value of the trend whose name equals the hovered series' tag.
  ''' </summary>
  Private Sub C1Chart1_ShowTooltip(ByVal sender As Object, ByVal e As C1.Win.C1Chart.ShowTooltipEventArgs) Handles C1Chart1.ShowTooltip

    Dim DataSeries As C1.Win.C1Chart.ChartDataSeries
    Dim MousePosition As System.Drawing.Point

    If TypeOf sender Is C1.Win.C1Chart.ChartDataSeries Then
      DataSeries = CType(sender, C1.Win.C1Chart.ChartDataSeries)

      MousePosition = System.Windows.Forms.Control.MousePosition
      MousePosition = Me.C1Chart1.PointToClient(MousePosition)
      Dim X As Double
      Dim Y As Double
      Try
        If DataSeries.Group.CoordToDataCoord(MousePosition.X, MousePosition.Y, X, Y) Then
          ' CInt rounds to the nearest point, e.g. X = 4.6 reads point 5.
          Dim iX As Integer = CInt(X)
          For i_trend As Integer = 0 To m_TrendCollection.Trends.Length - 1
            If (m_TrendCollection.Trends(i_trend).Name = (CType(DataSeries.Tag, String))) Then
              ' TimeStamps(iX) is read only in time-stamp mode.
              ' A missing index throws, and the tooltip is left unchanged.
              Dim XText As String
              If m_TrendMode = e_TrendMode.etm_ShowBlockNumbers Then
                XText = iX.ToString
              Else
                XText = m_TrendCollection.TimeStamps(iX).ToString("HH:mm:ss")
              End If
              e.TooltipText = (CType(DataSeries.Tag, String)) & vbNewLine & _
                                      "X: " & XText & vbNewLine & _
                                      "Y: " & m_TrendCollection.Trends(i_trend).Values(iX).ToString("0.###")
            End If
          Next
        Else
          e.TooltipText = ""
        End If
      Catch ex As Exception
      End Try
    End If

  End Sub
  ''' <summary>
  ''' Redrawing recomputes how many X labels fit the new width.
  ''' </summary>
  Private Sub CTrendControl_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    If m_TrendCollection.Trends IsNot Nothing Then
      DrawTrend(m_TrendCollection)
    End If
  End Sub
  Private Sub C1Chart1_ChartChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1Chart1.ChartChanged
    ' The cached values change only through the XScale and XValue setters, so a scroll or zoom
    ' made in the chart keeps differing from them until a setter is called.
    If ((m_XScale <> C1Chart1.ChartArea.AxisX.ScrollBar.Scale) Or (m_XValue <> C1Chart1.ChartArea.AxisX.ScrollBar.Value)) Then
      With C1Chart1.ChartArea.AxisX.ScrollBar
        RaiseEvent ScaleChanged(.Scale, .Value)
      End With
      If m_TrendCollection.TimeStamps IsNot Nothing Then
        DrawTrend(m_TrendCollection)
      End If
    End If
  End Sub
End Class
