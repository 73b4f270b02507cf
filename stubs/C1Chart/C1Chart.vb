' Stand-in for the ComponentOne chart control (C1.Win.C1Chart.C1Chart): a control drawn with GDI+
' that holds the chart's model, takes its saved state from PropBag, converts between data and pixels
' on the layout it draws, lets the user pan and zoom, and raises the chart's events.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace C1.Win.C1Chart

    Public Class C1Chart
        Inherits Control
        Implements ISupportInitialize

        Private Const SB_SIZE As Integer = 14
        Private Const TICK As Integer = 5
        Private Const PAD As Integer = 14
        Private Const BAR_STEPS As Integer = 10000
        Private Shared ReadOnly s_Measure As New Bitmap(1, 1)

        Private ReadOnly m_Area As Area
        Private ReadOnly m_Groups As ChartGroups
        Private ReadOnly m_Labels As ChartLabels
        Private ReadOnly m_Header As Title
        Private ReadOnly m_ToolTip As New ChartToolTip()
        Private ReadOnly m_Interaction As New ChartInteraction()
        Private m_PropBag As String = ""
        Private m_Repaint As Boolean = True
        ''' <summary>PropBag named styles: name to {parent name, style data}.</summary>
        Friend ReadOnly Styles As New Dictionary(Of String, String())
        Friend ReadOnly PlotStyle As New Style(Nothing)
        Friend ReadOnly LabelDefault As New Style(Nothing)
        Friend ControlBorder As Color = Color.Empty
        Private m_Layout As ChartLayout
        Private m_ChangePending, m_InChartChanged As Boolean
        Private ReadOnly m_Bars(2) As ScrollBar
        Private ReadOnly m_Tip As New System.Windows.Forms.ToolTip()
        Private ReadOnly m_TipTimer As New Timer()
        Private m_TipKey As String = ""
        Private m_TipText As String = ""
        Private m_TipPoint As Point
        Private m_TipShown As Boolean
        ''' <summary>0 none, 1 pan, 2 zoom (rubber band), 3 scale.</summary>
        Private m_Drag As Integer
        Private m_DragAxes As Integer
        Private m_DragStart, m_DragLast As Point

        ''' <summary>The pointer rests on a series point, a label or the header; sender is that element.</summary>
        Public Event ShowTooltip(ByVal sender As Object, ByVal e As ShowTooltipEventArgs)
        ''' <summary>A pan, zoom or scale is about to set the axes to e's limits; e.Cancel stops it.</summary>
        Public Event Transform(ByVal sender As Object, ByVal e As TransformEventArgs)
        ''' <summary>Raised while painting, after the plot's background and before its content.</summary>
        Public Event PaintPlotArea(ByVal sender As Object, ByVal e As PaintEventArgs)
        ''' <summary>Raised while painting, once per series (the sender) just before it is drawn.</summary>
        Public Event DrawDataSeries(ByVal sender As Object, ByVal e As DrawDataSeriesEventArgs)
        ''' <summary>Raised once after one or more changes, never from inside itself.</summary>
        Public Event ChartChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            m_Area = New Area(Me)
            m_Groups = New ChartGroups(Me)
            m_Labels = New ChartLabels(Me)
            m_Header = New Title(Me)
            m_Area.Axes(2).m_Visible = False
            PlotStyle.BackColor = Color.White
            AddHandler m_TipTimer.Tick, AddressOf TipTimer_Tick
        End Sub

#Region "Properties"
        Public ReadOnly Property ChartArea() As Area
            Get
                Return m_Area
            End Get
        End Property
        Public ReadOnly Property ChartGroups() As ChartGroups
            Get
                Return m_Groups
            End Get
        End Property
        Public ReadOnly Property ChartLabels() As ChartLabels
            Get
                Return m_Labels
            End Get
        End Property
        Public ReadOnly Property Header() As Title
            Get
                Return m_Header
            End Get
        End Property
        Public ReadOnly Property ToolTip() As ChartToolTip
            Get
                Return m_ToolTip
            End Get
        End Property
        Public ReadOnly Property Interaction() As ChartInteraction
            Get
                Return m_Interaction
            End Get
        End Property
        ''' <summary>The chart's saved state (XML); setting it rebuilds groups, series, axes, labels and styles.</summary>
        Public Property PropBag() As String
            Get
                Return m_PropBag
            End Get
            Set(ByVal value As String)
                m_PropBag = value
                PropBagReader.Apply(Me, value)
                Touch()
            End Set
        End Property
        ''' <summary>False holds back repainting until it is set True again.</summary>
        Public Property Repaint() As Boolean
            Get
                Return m_Repaint
            End Get
            Set(ByVal value As Boolean)
                If Differs(m_Repaint, value) AndAlso value Then Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' In this stub, a point over an axis, the legend or anywhere else outside the plot and
        ''' header gives ChartArea, unlike the ComponentOne control, which reports further regions
        ''' such as the axes and the legend.
        ''' </summary>
        Public Function ChartRegionFromCoord(ByVal x As Integer, ByVal y As Integer) As ChartRegionEnum
            Dim L As ChartLayout = GetLayout()
            If L.Plot.Contains(x, y) Then Return ChartRegionEnum.PlotArea
            If L.HeaderRect.Contains(x, y) Then Return ChartRegionEnum.Header
            Return ChartRegionEnum.ChartArea
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
#End Region

#Region "Changes"
        ''' <summary>Called by every change of the model: new layout, repaint, and one ChartChanged later.</summary>
        Friend Sub Touch()
            m_Layout = Nothing
            If m_Repaint Then Invalidate()
            If m_InChartChanged OrElse m_ChangePending Then Return
            m_ChangePending = True
            PostChartChanged()
        End Sub

        Private Sub PostChartChanged()
            If IsHandleCreated AndAlso Not IsDisposed Then BeginInvoke(New MethodInvoker(AddressOf RaiseChartChanged))
        End Sub

        Private Sub RaiseChartChanged()
            If Not m_ChangePending Then Return
            m_ChangePending = False
            m_InChartChanged = True
            Try
                RaiseEvent ChartChanged(Me, EventArgs.Empty)
            Finally
                m_InChartChanged = False
            End Try
            ' Handlers may have reset state (for example a cache) that the next paint must see.
            Invalidate()
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            If m_ChangePending Then PostChartChanged()
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            Touch()
            MyBase.OnResize(e)
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            Touch()
            MyBase.OnFontChanged(e)
        End Sub
#End Region

#Region "Layout and coordinates"
        Friend Function GetLayout() As ChartLayout
            If m_Layout Is Nothing Then m_Layout = BuildLayout()
            Return m_Layout
        End Function

        Friend Function DataToPixel(ByVal group As Integer, ByVal x As Double, ByVal y As Double, ByRef px As Double, ByRef py As Double) As Boolean
            Dim L As ChartLayout = GetLayout()
            If L.Plot.Width <= 1 OrElse L.Plot.Height <= 1 Then Return False
            Dim xm As AxisMap = L.Maps(0)
            Dim ym As AxisMap = L.Maps(If(group = 0, 1, 2))
            If xm.Horizontal Then
                px = xm.ToPx(x)
                py = ym.ToPx(y)
            Else
                py = xm.ToPx(x)
                px = ym.ToPx(y)
            End If
            Return True
        End Function

        Friend Function PixelToData(ByVal group As Integer, ByVal px As Double, ByVal py As Double, ByRef x As Double, ByRef y As Double) As Boolean
            Dim L As ChartLayout = GetLayout()
            If L.Plot.Width <= 1 OrElse L.Plot.Height <= 1 Then Return False
            Dim xm As AxisMap = L.Maps(0)
            Dim ym As AxisMap = L.Maps(If(group = 0, 1, 2))
            x = xm.FromPx(If(xm.Horizontal, px, py))
            y = ym.FromPx(If(xm.Horizontal, py, px))
            Return True
        End Function

        Private Function Horizontal(ByVal axis As Integer) As Boolean
            Return (axis = 0) Xor m_Area.Inverted
        End Function

        ''' <summary>0 left, 1 top, 2 right, 3 bottom.</summary>
        Private Function AxisSide(ByVal axis As Integer) As Integer
            Dim c As String = m_Area.Axes(axis).Compass
            If Horizontal(axis) Then
                If c = "North" OrElse (c = "" AndAlso axis = 2) Then Return 1
                Return 3
            End If
            If c = "East" OrElse (c = "" AndAlso axis = 2) Then Return 2
            Return 0
        End Function

        Private Function AxisFont(ByVal axis As Integer) As Font
            Return If(m_Area.Axes(axis).Font, Font)
        End Function

        Private Function BuildLayout() As ChartLayout
            Dim L As New ChartLayout()
            L.Segs(0) = BarSegments(m_Groups(0))
            L.Segs(1) = BarSegments(m_Groups(1))
            Dim rc As Rectangle = ClientRectangle
            If Not ControlBorder.IsEmpty Then rc.Inflate(-1, -1)
            Using g As Graphics = Graphics.FromImage(s_Measure)
                If m_Header.Visible AndAlso m_Header.Text <> "" Then
                    Dim sz As Size = Size.Ceiling(g.MeasureString(m_Header.Text, If(m_Header.Style.Font, Font)))
                    L.HeaderRect = New Rectangle(rc.X + (rc.Width - sz.Width) \ 2, rc.Y + 2, sz.Width, sz.Height)
                    rc = Rectangle.FromLTRB(rc.Left, L.HeaderRect.Bottom + 2, rc.Right, rc.Bottom)
                Else
                    L.HeaderRect = New Rectangle(rc.X + rc.Width \ 2, rc.Y, 0, 0)
                End If
                L.AreaRect = rc
                Dim m() As Integer = m_Area.Margins.Values
                Dim inner As Rectangle = Rectangle.FromLTRB(rc.Left + m(0), rc.Top + m(1), rc.Right - m(2), rc.Bottom - m(3))
                L.Plot = inner
                For pass As Integer = 0 To 2
                    Dim th(3) As Integer
                    For i As Integer = 0 To 2
                        L.Maps(i) = MakeMap(L, i)
                        L.Ticks(i) = MakeTicks(i, L.Maps(i), L.Unit(i))
                        L.Side(i) = AxisSide(i)
                        L.Thick(i) = 0
                        If m_Area.Axes(i).m_Visible Then
                            L.Thick(i) = BandThickness(g, i, L.Ticks(i))
                            L.Offset(i) = th(L.Side(i))
                            th(L.Side(i)) += L.Thick(i)
                        End If
                    Next
                    If pass = 2 Then Exit For
                    L.Plot = Rectangle.FromLTRB(inner.Left + If(th(0) > 0, th(0), PAD), inner.Top + If(th(1) > 0, th(1), PAD), _
                                                inner.Right - If(th(2) > 0, th(2), PAD), inner.Bottom - If(th(3) > 0, th(3), PAD))
                    If L.Plot.Width < 2 Then L.Plot.Width = 2
                    If L.Plot.Height < 2 Then L.Plot.Height = 2
                Next
            End Using
            Return L
        End Function

        Private Function MakeMap(ByVal L As ChartLayout, ByVal i As Integer) As AxisMap
            Dim ax As Axis = m_Area.Axes(i)
            Dim m As New AxisMap()
            ax.RawWindow(L, m.Lo, m.Hi)
            If Not Finite(m.Lo) Then m.Lo = 0
            If Not Finite(m.Hi) OrElse m.Hi <= m.Lo Then m.Hi = m.Lo + 1
            m.Horizontal = Horizontal(i)
            If m.Horizontal Then
                m.P0 = L.Plot.Left
                m.P1 = L.Plot.Right
            Else
                m.P0 = L.Plot.Bottom
                m.P1 = L.Plot.Top
            End If
            If ax.Reversed Then
                Dim t As Double = m.P0
                m.P0 = m.P1
                m.P1 = t
            End If
            Return m
        End Function

        ''' <summary>The axis' annotations: its value labels in the window, or numbers at each major unit.</summary>
        Private Function MakeTicks(ByVal i As Integer, ByVal map As AxisMap, ByRef unit As Double) As List(Of Tick)
            Dim ax As Axis = m_Area.Axes(i)
            Dim res As New List(Of Tick)
            Dim span As Double = map.Hi - map.Lo
            Dim target As Double = Math.Max(1, Math.Abs(map.P1 - map.P0) / If(map.Horizontal, 70, 35))
            unit = ax.m_UnitMajor
            If ax.m_AutoMajor OrElse Not (unit > 0) OrElse span / unit > 500 Then unit = NiceUnit(span / target)
            Dim eps As Double = span * 0.000000001
            If ax.m_AnnoMethod = AnnotationMethodEnum.ValueLabels Then
                For Each vl As ValueLabel In ax.ValueLabels
                    If vl.NumericValue >= map.Lo - eps AndAlso vl.NumericValue <= map.Hi + eps Then
                        res.Add(New Tick(vl.NumericValue, vl.Text, vl.GridLine))
                    End If
                Next
                Return res
            End If
            Dim decimals As Integer = Math.Max(0, Math.Min(10, CInt(Math.Ceiling(-Math.Log10(unit) - 0.000000001))))
            Dim first As Double = Math.Ceiling(map.Lo / unit - 0.000000001)
            For k As Integer = 0 To 500
                Dim v As Double = (first + k) * unit
                If v > map.Hi + eps Then Exit For
                If Math.Abs(v) < unit * 0.000000001 Then v = 0
                res.Add(New Tick(v, v.ToString("F" & decimals), False))
            Next
            Return res
        End Function

        Private Shared Function NiceUnit(ByVal raw As Double) As Double
            If Not (raw > 0) OrElse Not Finite(raw) Then Return 1
            Dim e As Double = Math.Pow(10, Math.Floor(Math.Log10(raw)))
            Dim f As Double = raw / e
            Return If(f <= 1, 1, If(f <= 2, 2, If(f <= 5, 5, 10))) * e
        End Function

        Private Function BandThickness(ByVal g As Graphics, ByVal i As Integer, ByVal ticks As List(Of Tick)) As Integer
            Dim ax As Axis = m_Area.Axes(i)
            Dim f As Font = AxisFont(i)
            Dim t As Integer = TICK + 2
            If ax.ScrollBar.Visible Then t += SB_SIZE
            If ticks.Count > 0 Then
                If Horizontal(i) Then
                    t += f.Height
                Else
                    Dim w As Single = 0
                    For Each tk As Tick In ticks
                        w = Math.Max(w, g.MeasureString(tk.Text, f).Width)
                    Next
                    t += CInt(Math.Ceiling(w))
                End If
            End If
            If ax.Text <> "" Then t += f.Height + 4
            Return t
        End Function

        ''' <summary>Extent of the data charted against an axis (stacks summed, bars padded by half a slot).</summary>
        Friend Function DataRange(ByVal L As ChartLayout, ByVal axis As Integer, ByRef lo As Double, ByRef hi As Double) As Boolean
            lo = Double.MaxValue
            hi = Double.MinValue
            For Each grp As ChartGroup In m_Groups.ChartGroupsCollection
                If Not grp.Visible Then Continue For
                If axis = 0 Then
                    Dim l0 As Double = lo, h0 As Double = hi
                    For Each s As ChartDataSeries In grp.ChartData.SeriesList.List
                        For p As Integer = 0 To s.Count - 1
                            Extend(s.X.Values(p), l0, h0)
                        Next
                    Next
                    If grp.IsBar AndAlso h0 >= l0 Then
                        Dim half As Double = grp.Slot() / 2
                        l0 -= half
                        h0 += half
                    End If
                    lo = Math.Min(lo, l0)
                    hi = Math.Max(hi, h0)
                ElseIf axis - 1 = grp.Index Then
                    If grp.IsBar Then
                        For Each seg As BarSeg In L.Segs(grp.Index)
                            Extend(seg.Y0, lo, hi)
                            Extend(seg.Y1, lo, hi)
                        Next
                        Continue For
                    End If
                    Dim any As Boolean = False
                    For Each s As ChartDataSeries In grp.ChartData.SeriesList.List
                        For p As Integer = 0 To s.Count - 1
                            If Finite(s.X.Values(p)) AndAlso Extend(s.Y.Values(p), lo, hi) Then any = True
                        Next
                    Next
                    If any AndAlso grp.ChartType = "Area" Then Extend(0, lo, hi)
                End If
            Next
            Return hi >= lo
        End Function

        Private Shared Function Extend(ByVal v As Double, ByRef lo As Double, ByRef hi As Double) As Boolean
            If Not Finite(v) Then Return False
            lo = Math.Min(lo, v)
            hi = Math.Max(hi, v)
            Return True
        End Function

        ''' <summary>The bars of a Bar group, in drawing order; stacks run over all series at one X, hidden ones too.</summary>
        Private Function BarSegments(ByVal grp As ChartGroup) As List(Of BarSeg)
            Dim res As New List(Of BarSeg)
            If Not grp.IsBar Then Return res
            Dim list As List(Of ChartDataSeries) = grp.ChartData.SeriesList.List
            Dim slot As Double = grp.Slot()
            Dim cw As Double = slot * grp.ClusterWidth / 100
            Dim shown As Integer = 0
            For Each s As ChartDataSeries In list
                If s.Count > 0 AndAlso s.Display = SeriesDisplayEnum.Show Then shown += 1
            Next
            Dim stack As New Dictionary(Of Double, Double)
            Dim k As Integer = 0
            For Each s As ChartDataSeries In list
                If s.Count = 0 Then Continue For
                Dim w As Double = If(grp.Stacked, cw, cw / Math.Max(1, shown))
                Dim off As Double = If(grp.Stacked, 0, -cw / 2 + (k + 0.5) * w)
                For p As Integer = 0 To s.Count - 1
                    Dim x As Double = s.X.Values(p)
                    Dim y As Double = s.Y.Values(p)
                    If Not Finite(x) OrElse Not Finite(y) Then Continue For
                    Dim b As Double = 0
                    If grp.Stacked Then
                        stack.TryGetValue(x, b)
                        stack(x) = b + y
                    End If
                    Dim seg As New BarSeg()
                    seg.Series = s
                    seg.Point = p
                    seg.X0 = x + off - w / 2
                    seg.X1 = x + off + w / 2
                    seg.Y0 = b
                    seg.Y1 = b + y
                    ' Pointing anywhere in the bar's share of its slot counts as pointing at the bar.
                    seg.HitX0 = x + off - w / 2 * slot / cw
                    seg.HitX1 = x + off + w / 2 * slot / cw
                    res.Add(seg)
                Next
                If Not grp.Stacked AndAlso s.Display = SeriesDisplayEnum.Show Then k += 1
            Next
            Return res
        End Function

        Private Function SegRect(ByVal grp As Integer, ByVal x0 As Double, ByVal x1 As Double, ByVal y0 As Double, ByVal y1 As Double) As RectangleF
            Dim ax, ay, bx, by As Double
            DataToPixel(grp, x0, y0, ax, ay)
            DataToPixel(grp, x1, y1, bx, by)
            Dim l As Double = Clip(Math.Min(ax, bx)), t As Double = Clip(Math.Min(ay, by))
            Return New RectangleF(CSng(l), CSng(t), CSng(Math.Max(1, Clip(Math.Max(ax, bx)) - l)), CSng(Math.Max(1, Clip(Math.Max(ay, by)) - t)))
        End Function

        ''' <summary>Keeps far extrapolated pixels within what GDI+ draws.</summary>
        Private Shared Function Clip(ByVal v As Double) As Double
            Return Math.Max(-100000, Math.Min(100000, v))
        End Function

        Private Function PixelPoints(ByVal grp As Integer, ByVal s As ChartDataSeries) As PointF()
            Dim pts(s.Count - 1) As PointF
            For p As Integer = 0 To s.Count - 1
                Dim x As Double = s.X.Values(p), y As Double = s.Y.Values(p)
                If Finite(x) AndAlso Finite(y) Then
                    Dim px, py As Double
                    DataToPixel(grp, x, y, px, py)
                    pts(p) = New PointF(CSng(Clip(px)), CSng(Clip(py)))
                Else
                    pts(p) = New PointF(Single.NaN, Single.NaN)
                End If
            Next
            Return pts
        End Function

        Private Function AreaPolygon(ByVal grp As Integer, ByVal s As ChartDataSeries) As PointF()
            Dim pts As New List(Of PointF)
            For Each pt As PointF In PixelPoints(grp, s)
                If Not Single.IsNaN(pt.X) Then pts.Add(pt)
            Next
            If pts.Count < 2 Then Return Nothing
            Dim first, last As Integer
            For p As Integer = 0 To s.Count - 1
                If Finite(s.X.Values(p)) AndAlso Finite(s.Y.Values(p)) Then last = p
            Next
            For p As Integer = s.Count - 1 To 0 Step -1
                If Finite(s.X.Values(p)) AndAlso Finite(s.Y.Values(p)) Then first = p
            Next
            Dim bx, by As Double
            DataToPixel(grp, s.X.Values(last), 0, bx, by)
            pts.Add(New PointF(CSng(Clip(bx)), CSng(Clip(by))))
            DataToPixel(grp, s.X.Values(first), 0, bx, by)
            pts.Add(New PointF(CSng(Clip(bx)), CSng(Clip(by))))
            Return pts.ToArray()
        End Function
#End Region

#Region "Painting"
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim L As ChartLayout = GetLayout()
            Using b As New SolidBrush(PlotStyle.BackColor)
                g.FillRectangle(b, L.Plot)
            End Using
            RaiseEvent PaintPlotArea(Me, New PaintEventArgs(g, L.Plot))
            L = GetLayout()
            SyncScrollBars(L)
            If Not ControlBorder.IsEmpty Then DrawFrame(g, ControlBorder, New Rectangle(0, 0, Width - 1, Height - 1))
            If m_Area.Style.Border.BorderStyle = BorderStyleEnum.Solid Then
                DrawFrame(g, m_Area.Style.Border.Color, New Rectangle(L.AreaRect.X, L.AreaRect.Y, L.AreaRect.Width - 1, L.AreaRect.Height - 1))
            End If

            g.SetClip(L.Plot)
            For i As Integer = 0 To 2
                If m_Area.Axes(i).m_Visible Then DrawGrid(g, L, i)
            Next
            DrawZones(g, L)
            DrawGroup(g, L, m_Groups(1))
            DrawGroup(g, L, m_Groups(0))
            g.ResetClip()

            If PlotStyle.Border.BorderStyle = BorderStyleEnum.Solid Then
                DrawFrame(g, PlotStyle.Border.Color, New Rectangle(L.Plot.X, L.Plot.Y, L.Plot.Width - 1, L.Plot.Height - 1))
            End If
            For i As Integer = 0 To 2
                If m_Area.Axes(i).m_Visible Then DrawAxis(g, L, i)
            Next
            DrawLabels(g, L)
            If m_Header.Visible AndAlso m_Header.Text <> "" Then
                Using b As New SolidBrush(m_Header.Style.ForeColor)
                    g.DrawString(m_Header.Text, If(m_Header.Style.Font, Font), b, L.HeaderRect.Location)
                End Using
            End If
            MyBase.OnPaint(e)
            If m_Drag = 2 Then
                Using p As New Pen(Color.Black)
                    p.DashStyle = DashStyle.Dash
                    g.DrawRectangle(p, ZoomRect(L))
                End Using
            End If
        End Sub

        Private Shared Sub DrawFrame(ByVal g As Graphics, ByVal c As Color, ByVal r As Rectangle)
            Using p As New Pen(c)
                g.DrawRectangle(p, r)
            End Using
        End Sub

        ''' <summary>Grid lines across the plot: at major and minor units, or at value labels.</summary>
        Private Sub DrawGrid(ByVal g As Graphics, ByVal L As ChartLayout, ByVal i As Integer)
            Dim ax As Axis = m_Area.Axes(i)
            Dim map As AxisMap = L.Maps(i)
            Using major As New Pen(Color.LightGray), minor As New Pen(Color.Gainsboro)
                minor.DashStyle = DashStyle.Dot
                If ax.m_AnnoMethod = AnnotationMethodEnum.Values AndAlso ax.GridMinor Then
                    Dim u As Double = L.Unit(i)
                    Dim mu As Double = If(ax.UnitMinor > 0 AndAlso ax.UnitMinor < u AndAlso u / ax.UnitMinor <= 20 AndAlso Not ax.AutoMinor, ax.UnitMinor, u / 5)
                    Dim first As Double = Math.Ceiling(map.Lo / mu)
                    For k As Integer = 0 To 1000
                        Dim v As Double = (first + k) * mu
                        If v > map.Hi Then Exit For
                        GridLine(g, L, map, v, minor)
                    Next
                End If
                For Each tk As Tick In L.Ticks(i)
                    If ax.GridMajor OrElse tk.Grid Then GridLine(g, L, map, tk.Value, major)
                Next
            End Using
        End Sub

        Private Shared Sub GridLine(ByVal g As Graphics, ByVal L As ChartLayout, ByVal map As AxisMap, ByVal v As Double, ByVal p As Pen)
            Dim c As Single = CSng(map.ToPx(v))
            If map.Horizontal Then
                g.DrawLine(p, c, L.Plot.Top, c, L.Plot.Bottom)
            Else
                g.DrawLine(p, L.Plot.Left, c, L.Plot.Right, c)
            End If
        End Sub

        Private Sub DrawZones(ByVal g As Graphics, ByVal L As ChartLayout)
            For Each z As AlarmZone In m_Area.PlotArea.AlarmZones.List
                If Not z.Visible Then Continue For
                Dim r As RectangleF = SegRect(0, z.NearExtent, z.FarExtent, z.LowerExtent, z.UpperExtent)
                If z.BackColor.A > 0 Then
                    Using b As New SolidBrush(z.BackColor)
                        g.FillRectangle(b, r)
                    End Using
                End If
                If z.PatternVisible Then
                    Using b As New HatchBrush(z.PatternStyle, z.ForeColor, Color.Transparent)
                        g.FillRectangle(b, r)
                    End Using
                End If
            Next
        End Sub

        Private Sub DrawGroup(ByVal g As Graphics, ByVal L As ChartLayout, ByVal grp As ChartGroup)
            If Not grp.Visible Then Return
            If grp.IsBar Then
                Dim last As ChartDataSeries = Nothing
                Using outline As New Pen(Color.Black)
                    For Each seg As BarSeg In L.Segs(grp.Index)
                        If seg.Series IsNot last Then
                            last = seg.Series
                            RaiseEvent DrawDataSeries(last, New DrawDataSeriesEventArgs())
                        End If
                        If seg.Series.Display = SeriesDisplayEnum.Hide Then Continue For
                        Dim r As RectangleF = SegRect(grp.Index, seg.X0, seg.X1, seg.Y0, seg.Y1)
                        Using b As New SolidBrush(seg.Series.BarColor)
                            g.FillRectangle(b, r)
                        End Using
                        If grp.ShowOutline Then g.DrawRectangle(outline, r.X, r.Y, r.Width, r.Height)
                    Next
                End Using
                Return
            End If
            For Each s As ChartDataSeries In grp.ChartData.SeriesList.List.ToArray()
                If s.Count = 0 Then Continue For
                RaiseEvent DrawDataSeries(s, New DrawDataSeriesEventArgs())
                If s.Display = SeriesDisplayEnum.Hide Then Continue For
                If grp.ChartType = "Area" Then
                    DrawArea(g, grp.Index, s)
                Else
                    DrawLine(g, grp.Index, s)
                End If
            Next
        End Sub

        Private Sub DrawArea(ByVal g As Graphics, ByVal grp As Integer, ByVal s As ChartDataSeries)
            Dim poly() As PointF = AreaPolygon(grp, s)
            If poly Is Nothing Then Return
            Dim f As FillStyle = s.FillStyle
            Dim brush As Brush
            If f.FillType = FillTypeEnum.Gradient Then
                Dim minX As Single = Single.MaxValue, minY As Single = Single.MaxValue, maxX As Single = Single.MinValue, maxY As Single = Single.MinValue
                For Each p As PointF In poly
                    minX = Math.Min(minX, p.X) : maxX = Math.Max(maxX, p.X)
                    minY = Math.Min(minY, p.Y) : maxY = Math.Max(maxY, p.Y)
                Next
                Dim r As New RectangleF(minX, minY, Math.Max(1, maxX - minX), Math.Max(1, maxY - minY))
                brush = New LinearGradientBrush(r, f.Color1, f.Color2, If(f.GradientVertical, LinearGradientMode.Vertical, LinearGradientMode.Horizontal))
            Else
                brush = New SolidBrush(s.BarColor)
            End If
            Using brush
                g.FillPolygon(brush, poly)
            End Using
        End Sub

        Private Sub DrawLine(ByVal g As Graphics, ByVal grp As Integer, ByVal s As ChartDataSeries)
            Dim pts() As PointF = PixelPoints(grp, s)
            Using pen As New Pen(s.LineStyle.Color, Math.Max(1, s.LineStyle.Thickness))
                Select Case s.LineStyle.Pattern
                    Case LinePatternEnum.DashDot : pen.DashStyle = DashStyle.DashDot
                    Case LinePatternEnum.DashDotDot : pen.DashStyle = DashStyle.DashDotDot
                End Select
                Dim run As New List(Of PointF)
                For p As Integer = 0 To pts.Length
                    If p < pts.Length AndAlso Not Single.IsNaN(pts(p).X) Then
                        run.Add(pts(p))
                    Else
                        If run.Count > 1 Then g.DrawLines(pen, run.ToArray())
                        run.Clear()
                    End If
                Next
            End Using
            Dim sym As SymbolStyle = s.SymbolStyle
            If sym.Shape = SymbolShapeEnum.None Then Return
            Dim h As Single = Math.Max(1, sym.Size) / 2.0F
            Using b As New SolidBrush(sym.Color), p As New Pen(sym.Color)
                For Each pt As PointF In pts
                    If Single.IsNaN(pt.X) Then Continue For
                    Select Case sym.Shape
                        Case SymbolShapeEnum.Box
                            g.FillRectangle(b, pt.X - h, pt.Y - h, 2 * h, 2 * h)
                        Case SymbolShapeEnum.Circle
                            g.DrawEllipse(p, pt.X - h, pt.Y - h, 2 * h, 2 * h)
                        Case SymbolShapeEnum.Tri
                            g.FillPolygon(b, New PointF() {New PointF(pt.X, pt.Y - h), New PointF(pt.X + h, pt.Y + h), New PointF(pt.X - h, pt.Y + h)})
                        Case Else
                            g.FillEllipse(b, pt.X - h, pt.Y - h, 2 * h, 2 * h)
                    End Select
                Next
            End Using
        End Sub

        ''' <summary>Position outward from the plot's edge on a side (0 left, 1 top, 2 right, 3 bottom).</summary>
        Private Shared Function Outward(ByVal L As ChartLayout, ByVal side As Integer, ByVal d As Integer) As Integer
            Select Case side
                Case 0 : Return L.Plot.Left - d
                Case 1 : Return L.Plot.Top - d
                Case 2 : Return L.Plot.Right + d
                Case Else : Return L.Plot.Bottom + d
            End Select
        End Function

        ''' <summary>Axis line, ticks, annotations and title; the scroll bar lies between the plot and the ticks.</summary>
        Private Sub DrawAxis(ByVal g As Graphics, ByVal L As ChartLayout, ByVal i As Integer)
            Dim ax As Axis = m_Area.Axes(i)
            Dim map As AxisMap = L.Maps(i)
            Dim side As Integer = L.Side(i)
            Dim f As Font = AxisFont(i)
            Dim d As Integer = L.Offset(i) + If(ax.ScrollBar.Visible, SB_SIZE, 0)
            Dim horiz As Boolean = map.Horizontal
            Using p As New Pen(ax.ForeColor), b As New SolidBrush(ax.ForeColor)
                Dim e0 As Integer = Outward(L, side, L.Offset(i))
                If horiz Then
                    g.DrawLine(p, L.Plot.Left, e0, L.Plot.Right, e0)
                Else
                    g.DrawLine(p, e0, L.Plot.Top, e0, L.Plot.Bottom)
                End If
                Dim t0 As Integer = Outward(L, side, d), t1 As Integer = Outward(L, side, d + TICK)
                Dim a As Integer = Outward(L, side, d + TICK + 2)
                Dim labelExtent As Single = 0
                For Each tk As Tick In L.Ticks(i)
                    Dim c As Single = CSng(map.ToPx(tk.Value))
                    Dim sz As SizeF = g.MeasureString(tk.Text, f)
                    If horiz Then
                        g.DrawLine(p, c, t0, c, t1)
                        g.DrawString(tk.Text, f, b, c - sz.Width / 2, If(side = 1, a - sz.Height, a))
                        labelExtent = Math.Max(labelExtent, sz.Height)
                    Else
                        g.DrawLine(p, t0, c, t1, c)
                        g.DrawString(tk.Text, f, b, If(side = 0, a - sz.Width, a), c - sz.Height / 2)
                        labelExtent = Math.Max(labelExtent, sz.Width)
                    End If
                Next
                If ax.Text = "" Then Return
                Dim tp As Integer = Outward(L, side, d + TICK + 2 + CInt(Math.Ceiling(labelExtent)) + 2)
                Dim ts As SizeF = g.MeasureString(ax.Text, f)
                Dim state As GraphicsState = g.Save()
                If horiz Then
                    g.TranslateTransform((L.Plot.Left + L.Plot.Right) / 2.0F, If(side = 1, tp - ts.Height, tp))
                Else
                    g.TranslateTransform(If(side = 0, tp - ts.Height, tp + ts.Height), (L.Plot.Top + L.Plot.Bottom) / 2.0F)
                    g.RotateTransform(If(side = 0, -90, 90))
                End If
                g.DrawString(ax.Text, f, b, -ts.Width / 2, 0)
                g.Restore(state)
            End Using
        End Sub

        Private Sub DrawLabels(ByVal g As Graphics, ByVal L As ChartLayout)
            For Each lb As Label In m_Labels.LabelsCollection.List.ToArray()
                lb.Bounds = Rectangle.Empty
                If Not lb.Visible Then Continue For
                Dim r As Rectangle = LabelRect(g, lb)
                If r.IsEmpty Then Continue For
                lb.Bounds = r
                If lb.Style.BackColor.A > 0 Then
                    Using b As New SolidBrush(lb.Style.BackColor)
                        g.FillRectangle(b, r)
                    End Using
                End If
                Using b As New SolidBrush(lb.Style.ForeColor)
                    g.DrawString(lb.Text, If(lb.Style.Font, Font), b, r.Location)
                End Using
            Next
        End Sub

        ''' <summary>Where a label goes: its anchor moved by Offset towards Compass; empty when the anchor is missing.</summary>
        Private Function LabelRect(ByVal g As Graphics, ByVal lb As Label) As Rectangle
            Dim d As AttachMethodData = lb.AttachMethodData
            Dim ax, ay As Double
            If lb.AttachMethod = AttachMethodEnum.Coordinate Then
                ax = d.X
                ay = d.Y
            Else
                If d.GroupIndex < 0 OrElse d.GroupIndex > 1 Then Return Rectangle.Empty
                Dim list As List(Of ChartDataSeries) = m_Groups(d.GroupIndex).ChartData.SeriesList.List
                If d.SeriesIndex < 0 OrElse d.SeriesIndex >= list.Count Then Return Rectangle.Empty
                Dim s As ChartDataSeries = list(d.SeriesIndex)
                If d.PointIndex < 0 OrElse d.PointIndex >= s.Count Then Return Rectangle.Empty
                Dim y As Double = If(lb.AttachMethod = AttachMethodEnum.DataIndexY, d.Y, s.Y.Values(d.PointIndex))
                Dim x As Double = s.X.Values(d.PointIndex)
                If Not Finite(x) OrElse Not Finite(y) OrElse Not DataToPixel(d.GroupIndex, x, y, ax, ay) Then Return Rectangle.Empty
            End If
            Dim sz As Size = Size.Ceiling(g.MeasureString(lb.Text, If(lb.Style.Font, Font)))
            Dim o As Integer = lb.Offset
            Dim lx, ly As Double
            Select Case lb.Compass
                Case LabelCompassEnum.North
                    lx = ax - sz.Width / 2
                    ly = ay - o - sz.Height
                Case LabelCompassEnum.NorthWest
                    lx = ax - o - sz.Width
                    ly = ay - o - sz.Height
                Case LabelCompassEnum.SouthEast
                    lx = ax + o
                    ly = ay + o
                Case Else
                    lx = ax + o
                    ly = ay - sz.Height / 2
            End Select
            Return New Rectangle(CInt(Clip(lx)), CInt(Clip(ly)), Math.Max(4, sz.Width), Math.Max(4, sz.Height))
        End Function
#End Region

#Region "Scroll bars"
        ''' <summary>Places a bar beside each visible axis whose scroll bar is visible and sets its thumb from Scale and Value.</summary>
        Private Sub SyncScrollBars(ByVal L As ChartLayout)
            For i As Integer = 0 To 2
                Dim ax As Axis = m_Area.Axes(i)
                Dim bar As ScrollBar = m_Bars(i)
                If Not (ax.m_Visible AndAlso ax.ScrollBar.Visible) Then
                    If bar IsNot Nothing Then bar.Visible = False
                    Continue For
                End If
                Dim horiz As Boolean = L.Maps(i).Horizontal
                If bar Is Nothing OrElse (TypeOf bar Is HScrollBar) <> horiz Then
                    If bar IsNot Nothing Then bar.Dispose()
                    bar = If(horiz, CType(New HScrollBar(), ScrollBar), New VScrollBar())
                    bar.Tag = i
                    bar.Minimum = 0
                    bar.Maximum = BAR_STEPS - 1
                    AddHandler bar.Scroll, AddressOf Bar_Scroll
                    Controls.Add(bar)
                    m_Bars(i) = bar
                End If
                Dim o As Integer = L.Offset(i)
                Dim r As Rectangle
                Select Case L.Side(i)
                    Case 0 : r = New Rectangle(L.Plot.Left - o - SB_SIZE, L.Plot.Top, SB_SIZE, L.Plot.Height)
                    Case 1 : r = New Rectangle(L.Plot.Left, L.Plot.Top - o - SB_SIZE, L.Plot.Width, SB_SIZE)
                    Case 2 : r = New Rectangle(L.Plot.Right + o, L.Plot.Top, SB_SIZE, L.Plot.Height)
                    Case Else : r = New Rectangle(L.Plot.Left, L.Plot.Bottom + o, L.Plot.Width, SB_SIZE)
                End Select
                If bar.Bounds <> r Then bar.Bounds = r
                Dim sb As AxisScrollBar = ax.ScrollBar
                Dim thumb As Integer = Math.Max(1, CInt(sb.EffScale * BAR_STEPS))
                If bar.LargeChange <> thumb Then bar.LargeChange = thumb
                Dim small As Integer = Math.Max(1, CInt(sb.Step * BAR_STEPS))
                If bar.SmallChange <> small Then bar.SmallChange = small
                Dim v As Double = If(Forward(L, i), sb.EffValue, 1 - sb.EffValue)
                Dim pos As Integer = CInt(v * (BAR_STEPS - thumb))
                If bar.Value <> pos Then bar.Value = pos
                Dim enabled As Boolean = sb.Active AndAlso thumb < BAR_STEPS
                If bar.Enabled <> enabled Then bar.Enabled = enabled
                If bar.ContextMenu IsNot sb.ScaleMenu Then bar.ContextMenu = sb.ScaleMenu
                If Not bar.Visible Then bar.Visible = True
            Next
        End Sub

        ''' <summary>True when the axis minimum lies at the bar's left or top end.</summary>
        Private Shared Function Forward(ByVal L As ChartLayout, ByVal i As Integer) As Boolean
            Return L.Maps(i).P0 < L.Maps(i).P1
        End Function

        Private Sub Bar_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
            Dim bar As ScrollBar = CType(sender, ScrollBar)
            Dim i As Integer = CInt(bar.Tag)
            Dim room As Integer = BAR_STEPS - bar.LargeChange
            If room <= 0 Then Return
            Dim v As Double = Math.Max(0, Math.Min(1, e.NewValue / CDbl(room)))
            m_Area.Axes(i).ScrollBar.Value = If(Forward(GetLayout(), i), v, 1 - v)
        End Sub
#End Region

#Region "Mouse: tooltips, pan and zoom"
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If Not m_Interaction.Enabled OrElse Not GetLayout().Plot.Contains(e.Location) Then Return
            Dim axes As Integer
            If Matches(m_Interaction.ScaleData, e.Button, axes) Then
                m_Drag = 3
            ElseIf Matches(m_Interaction.ZoomData, e.Button, axes) Then
                m_Drag = 2
            ElseIf Matches(m_Interaction.TranslationData, e.Button, axes) Then
                m_Drag = 1
            Else
                Return
            End If
            m_DragAxes = axes
            m_DragStart = e.Location
            m_DragLast = e.Location
            Capture = True
            HideTip()
        End Sub

        ''' <summary>Whether "axes;modifier;button" fits the button and the keys held; axes gets 1 X, 2 Y, 4 Y2.</summary>
        Private Shared Function Matches(ByVal spec As String, ByVal button As MouseButtons, ByRef axes As Integer) As Boolean
            Dim p() As String = If(spec, "").Split(";"c)
            If p.Length < 3 Then Return False
            Dim want As MouseButtons
            If Not [Enum].TryParse(p(2).Trim(), want) OrElse want = MouseButtons.None OrElse want <> button Then Return False
            Dim keys As Keys = Keys.None
            If p(1).Trim() <> "None" AndAlso Not [Enum].TryParse(p(1).Trim(), keys) Then Return False
            If Control.ModifierKeys <> keys Then Return False
            Dim a As String = p(0).Trim()
            If a = "AxesAll" Then
                axes = 7
                Return True
            End If
            a = a.Replace("Axes", "").Replace("Axis", "")
            axes = If(a.Contains("X"), 1, 0) Or If(a.Contains("Y2"), 4, 0) Or If(a.Replace("Y2", "").Contains("Y"), 2, 0)
            Return True
        End Function

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Select Case m_Drag
                Case 1, 3
                    Dim dx As Integer = e.X - m_DragLast.X, dy As Integer = e.Y - m_DragLast.Y
                    m_DragLast = e.Location
                    If dx <> 0 OrElse dy <> 0 Then ApplyGesture(m_Drag, dx, dy)
                Case 2
                    m_DragLast = e.Location
                    Invalidate()
                Case Else
                    If m_ToolTip.Enabled Then UpdateTip(e.Location)
            End Select
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If m_Drag = 2 Then
                m_DragLast = e.Location
                Dim r As Rectangle = ZoomRect(GetLayout())
                If r.Width > 3 AndAlso r.Height > 3 Then ApplyGesture(2, 0, 0)
                Invalidate()
            End If
            If m_Drag <> 0 Then Capture = False
            m_Drag = 0
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            HideTip()
            m_TipKey = ""
        End Sub

        ''' <summary>The rubber band, spanning the whole plot along an axis the zoom leaves alone.</summary>
        Private Function ZoomRect(ByVal L As ChartLayout) As Rectangle
            Dim r As Rectangle = Rectangle.FromLTRB(Math.Min(m_DragStart.X, m_DragLast.X), Math.Min(m_DragStart.Y, m_DragLast.Y), _
                                                    Math.Max(m_DragStart.X, m_DragLast.X), Math.Max(m_DragStart.Y, m_DragLast.Y))
            r.Intersect(L.Plot)
            Dim hz As Boolean = False, vt As Boolean = False
            For i As Integer = 0 To 2
                If (m_DragAxes And (1 << i)) <> 0 Then
                    If L.Maps(i).Horizontal Then hz = True Else vt = True
                End If
            Next
            If Not hz Then r = New Rectangle(L.Plot.Left, r.Top, L.Plot.Width, r.Height)
            If Not vt Then r = New Rectangle(r.Left, L.Plot.Top, r.Width, L.Plot.Height)
            Return r
        End Function

        ''' <summary>Works out the new windows of the gesture's axes, raises Transform and applies them unless cancelled.</summary>
        Private Sub ApplyGesture(ByVal kind As Integer, ByVal dx As Integer, ByVal dy As Integer)
            Dim L As ChartLayout = GetLayout()
            Dim lo(2), hi(2) As Double
            Dim zr As Rectangle = ZoomRect(L)
            For i As Integer = 0 To 2
                Dim m As AxisMap = L.Maps(i)
                lo(i) = m.Lo
                hi(i) = m.Hi
                If (m_DragAxes And (1 << i)) = 0 Then Continue For
                Dim d As Integer = If(m.Horizontal, dx, dy)
                Select Case kind
                    Case 1
                        Dim shift As Double = d * (m.Hi - m.Lo) / (m.P1 - m.P0)
                        lo(i) = m.Lo - shift
                        hi(i) = m.Hi - shift
                    Case 2
                        Dim a As Double = m.FromPx(If(m.Horizontal, zr.Left, zr.Top))
                        Dim b As Double = m.FromPx(If(m.Horizontal, zr.Right, zr.Bottom))
                        lo(i) = Math.Min(a, b)
                        hi(i) = Math.Max(a, b)
                    Case 3
                        ' Dragging right or up zooms in around the pressed point.
                        Dim f As Double = Math.Exp(If(m.Horizontal, -d, d) / 100.0)
                        Dim c As Double = m.FromPx(If(m.Horizontal, m_DragStart.X, m_DragStart.Y))
                        lo(i) = c + (m.Lo - c) * f
                        hi(i) = c + (m.Hi - c) * f
                End Select
            Next
            Dim args As New TransformEventArgs(lo(0), hi(0), lo(1), hi(1))
            RaiseEvent Transform(Me, args)
            If args.Cancel Then Return
            For i As Integer = 0 To 2
                If (m_DragAxes And (1 << i)) <> 0 Then m_Area.Axes(i).SetWindow(lo(i), hi(i))
            Next
        End Sub

        Private Sub UpdateTip(ByVal pt As Point)
            Dim target As Object = Nothing
            Dim index As Integer = -1
            Dim text As String = ""
            HitTest(pt, target, index, text)
            Dim key As String = If(target Is Nothing, "", Runtime.CompilerServices.RuntimeHelpers.GetHashCode(target).ToString() & ":" & index)
            If key = m_TipKey Then Return
            m_TipKey = key
            If target Is Nothing Then
                HideTip()
                Return
            End If
            Dim args As New ShowTooltipEventArgs(index, text)
            RaiseEvent ShowTooltip(target, args)
            If String.IsNullOrEmpty(args.TooltipText) Then
                HideTip()
                Return
            End If
            m_TipText = args.TooltipText
            m_TipPoint = pt
            Dim delay As Integer = If(m_TipShown, m_ToolTip.ReshowDelay, m_ToolTip.InitialDelay)
            m_TipTimer.Stop()
            If delay <= 0 Then
                TipTimer_Tick(Nothing, EventArgs.Empty)
            Else
                m_TipTimer.Interval = delay
                m_TipTimer.Start()
            End If
        End Sub

        Private Sub TipTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
            m_TipTimer.Stop()
            m_Tip.Show(m_TipText, Me, m_TipPoint.X + 12, m_TipPoint.Y + 18)
            m_TipShown = True
        End Sub

        Private Sub HideTip()
            m_TipTimer.Stop()
            If m_TipShown Then m_Tip.Hide(Me)
            m_TipShown = False
        End Sub

        ''' <summary>The element under the pointer: a label, the header, or a point of Group0, then of Group1.</summary>
        Private Sub HitTest(ByVal pt As Point, ByRef target As Object, ByRef index As Integer, ByRef text As String)
            For Each lb As Label In m_Labels.LabelsCollection.List
                If lb.Visible AndAlso lb.Bounds.Contains(pt) Then
                    target = lb
                    text = lb.TooltipText
                    Return
                End If
            Next
            Dim L As ChartLayout = GetLayout()
            If L.HeaderRect.Contains(pt) Then
                target = m_Header
                Return
            End If
            If Not L.Plot.Contains(pt) Then Return
            For gi As Integer = 0 To 1
                Dim grp As ChartGroup = m_Groups(gi)
                If Not grp.Visible Then Continue For
                If grp.IsBar Then
                    For k As Integer = L.Segs(gi).Count - 1 To 0 Step -1
                        Dim seg As BarSeg = L.Segs(gi)(k)
                        If seg.Series.Display = SeriesDisplayEnum.Show AndAlso SegRect(gi, seg.HitX0, seg.HitX1, seg.Y0, seg.Y1).Contains(pt) Then
                            target = seg.Series
                            index = seg.Point
                            Return
                        End If
                    Next
                    Continue For
                End If
                For Each s As ChartDataSeries In grp.ChartData.SeriesList.List
                    If s.Count = 0 OrElse s.Display = SeriesDisplayEnum.Hide Then Continue For
                    If grp.ChartType = "Area" Then
                        Dim poly() As PointF = AreaPolygon(gi, s)
                        If poly IsNot Nothing Then
                            Using path As New GraphicsPath()
                                path.AddPolygon(poly)
                                If path.IsVisible(pt) Then
                                    target = s
                                    Return
                                End If
                            End Using
                        End If
                    Else
                        Dim p As Integer = NearLine(PixelPoints(gi, s), pt, Math.Max(4, s.LineStyle.Thickness + 2))
                        If p >= 0 Then
                            target = s
                            index = p
                            Return
                        End If
                    End If
                Next
            Next
        End Sub

        ''' <summary>Index of the point nearest to pt on a line passing within tol pixels of it, else -1.</summary>
        Private Shared Function NearLine(ByVal pts() As PointF, ByVal pt As Point, ByVal tol As Single) As Integer
            Dim best As Integer = -1
            Dim bestD As Double = tol
            For p As Integer = 0 To pts.Length - 1
                If Single.IsNaN(pts(p).X) Then Continue For
                Dim d As Double = Dist(pt, pts(p), pts(p))
                If p > 0 AndAlso Not Single.IsNaN(pts(p - 1).X) Then d = Math.Min(d, Dist(pt, pts(p - 1), pts(p)))
                If d <= bestD Then
                    bestD = d
                    best = p
                    If p > 0 AndAlso Not Single.IsNaN(pts(p - 1).X) AndAlso Dist(pt, pts(p - 1), pts(p - 1)) < Dist(pt, pts(p), pts(p)) Then best = p - 1
                End If
            Next
            Return best
        End Function

        Private Shared Function Dist(ByVal pt As Point, ByVal a As PointF, ByVal b As PointF) As Double
            Dim vx As Double = b.X - a.X, vy As Double = b.Y - a.Y
            Dim t As Double = 0
            If vx <> 0 OrElse vy <> 0 Then t = Math.Max(0, Math.Min(1, ((pt.X - a.X) * vx + (pt.Y - a.Y) * vy) / (vx * vx + vy * vy)))
            Dim dx As Double = pt.X - (a.X + t * vx), dy As Double = pt.Y - (a.Y + t * vy)
            Return Math.Sqrt(dx * dx + dy * dy)
        End Function

        Friend Function NearestPoint(ByVal grp As ChartGroup, ByVal px As Integer, ByVal py As Integer, ByVal focus As CoordinateFocusEnum, _
                                     ByRef seriesIndex As Integer, ByRef pointIndex As Integer, ByRef distance As Integer) As Boolean
            Dim best As Double = Double.MaxValue
            Dim list As List(Of ChartDataSeries) = grp.ChartData.SeriesList.List
            For si As Integer = 0 To list.Count - 1
                Dim pts() As PointF = PixelPoints(grp.Index, list(si))
                For p As Integer = 0 To pts.Length - 1
                    If Single.IsNaN(pts(p).X) Then Continue For
                    Dim dx As Double = Math.Abs(pts(p).X - px), dy As Double = Math.Abs(pts(p).Y - py)
                    Dim d As Double = If(focus = CoordinateFocusEnum.XCoord, dx, If(focus = CoordinateFocusEnum.YCoord, dy, Math.Sqrt(dx * dx + dy * dy)))
                    If d < best Then
                        best = d
                        seriesIndex = si
                        pointIndex = p
                    End If
                Next
            Next
            If best = Double.MaxValue Then Return False
            distance = CInt(Math.Min(Integer.MaxValue, best))
            Return True
        End Function
#End Region

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                m_TipTimer.Dispose()
                m_Tip.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>One axis' window and the pixels its ends fall on.</summary>
    Friend Class AxisMap
        Public Lo, Hi, P0, P1 As Double
        Public Horizontal As Boolean

        Public Function ToPx(ByVal v As Double) As Double
            Return P0 + (v - Lo) / (Hi - Lo) * (P1 - P0)
        End Function
        Public Function FromPx(ByVal p As Double) As Double
            Return Lo + (p - P0) / (P1 - P0) * (Hi - Lo)
        End Function
    End Class

    Friend Structure Tick
        Public Value As Double
        Public Text As String
        Public Grid As Boolean

        Public Sub New(ByVal value As Double, ByVal text As String, ByVal grid As Boolean)
            Me.Value = value
            Me.Text = text
            Me.Grid = grid
        End Sub
    End Structure

    ''' <summary>One bar: X0..X1 along AxisX, Y0..Y1 along its Y axis; HitX0..HitX1 is its share of the slot.</summary>
    Friend Class BarSeg
        Public Series As ChartDataSeries
        Public Point As Integer
        Public X0, X1, Y0, Y1, HitX0, HitX1 As Double
    End Class

    ''' <summary>Where everything goes for the current size and settings; rebuilt after every change.</summary>
    Friend Class ChartLayout
        Public Plot, AreaRect, HeaderRect As Rectangle
        Public ReadOnly Maps(2) As AxisMap
        Public ReadOnly Ticks(2) As List(Of Tick)
        Public ReadOnly Unit(2) As Double
        Public ReadOnly Side(2), Thick(2), Offset(2) As Integer
        Public ReadOnly Segs(1) As List(Of BarSeg)
    End Class

End Namespace
