' Stand-in for the ComponentOne chart (C1.Win.C1Chart): the chart area with its axes, scroll bars,
' value labels, plot area and alarm zones, and the header, chart labels, styles, tooltip and
' interaction settings.
Namespace C1.Win.C1Chart

    Public Class Area
        Friend ReadOnly Chart As C1Chart
        Friend ReadOnly Axes() As Axis
        Private ReadOnly m_PlotArea As PlotArea
        Private ReadOnly m_Margins As ChartMargins
        Private ReadOnly m_Style As Style
        ''' <summary>PropBag Inverted: AxisX runs vertically and AxisY horizontally.</summary>
        Friend Inverted As Boolean

        Friend Sub New(ByVal chart As C1Chart)
            Me.Chart = chart
            Axes = New Axis() {New Axis(chart, 0), New Axis(chart, 1), New Axis(chart, 2)}
            m_PlotArea = New PlotArea(chart)
            m_Margins = New ChartMargins(chart)
            m_Style = New Style(chart)
        End Sub

        Public ReadOnly Property AxisX() As Axis
            Get
                Return Axes(0)
            End Get
        End Property
        Public ReadOnly Property AxisY() As Axis
            Get
                Return Axes(1)
            End Get
        End Property
        Public ReadOnly Property AxisY2() As Axis
            Get
                Return Axes(2)
            End Get
        End Property
        Public ReadOnly Property PlotArea() As PlotArea
            Get
                Return m_PlotArea
            End Get
        End Property
        ''' <summary>Pixel size of the chart area (the control below the header).</summary>
        Public ReadOnly Property Size() As Size
            Get
                Return Chart.GetLayout().AreaRect.Size
            End Get
        End Property
        Public ReadOnly Property Margins() As ChartMargins
            Get
                Return m_Margins
            End Get
        End Property
        Public ReadOnly Property Style() As Style
            Get
                Return m_Style
            End Get
        End Property
    End Class

    ''' <summary>Pixels between the chart area's edge and its axes.</summary>
    Public Class ChartMargins
        ''' <summary>
        ''' This stub has only Left and Top; the ComponentOne ChartMargins also has Right and
        ''' Bottom, so code that sets those sides will not compile against it.
        ''' </summary>
        Private ReadOnly m_Chart As C1Chart
        Friend ReadOnly Values() As Integer = {5, 5, 5, 5}

        Friend Sub New(ByVal chart As C1Chart)
            m_Chart = chart
        End Sub

        Public Property Left() As Integer
            Get
                Return Values(0)
            End Get
            Set(ByVal value As Integer)
                If Differs(Values(0), value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property Top() As Integer
            Get
                Return Values(1)
            End Get
            Set(ByVal value As Integer)
                If Differs(Values(1), value) Then m_Chart.Touch()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' An axis. Min and Max are the visible window. While the scroll bar has a range (its Min or Max
    ''' was set), the window is that range seen through ScrollBar.Scale and ScrollBar.Value, and setting
    ''' Min or Max moves the window without changing its width. Otherwise Min and Max are fixed values,
    ''' or follow the data where AutoMin or AutoMax is set. Infinite and NaN limits are ignored.
    ''' </summary>
    Public Class Axis
        Friend ReadOnly Chart As C1Chart
        Friend ReadOnly Id As Integer
        Friend m_Min As Double
        Friend m_Max As Double = 1
        Friend m_AutoMin, m_AutoMax, m_AutoMajor As Boolean
        Friend m_UnitMajor As Double = 1
        Friend UnitMinor As Double
        Friend AutoMinor As Boolean = True
        Private m_Origin As Double
        Friend m_Visible As Boolean = True
        Private m_Text As String = ""
        Friend m_AnnoMethod As AnnotationMethodEnum
        Private ReadOnly m_ValueLabels As ValueLabelsCollection
        Private ReadOnly m_ScrollBar As AxisScrollBar
        ''' <summary>PropBag Compass: the side the axis is drawn on (South, North, West or East).</summary>
        Friend Compass As String = ""
        Friend Reversed As Boolean
        Friend GridMajor, GridMinor As Boolean
        Friend Font As Font
        Friend ForeColor As Color = SystemColors.ControlText

        Friend Sub New(ByVal chart As C1Chart, ByVal id As Integer)
            Me.Chart = chart
            Me.Id = id
            m_ValueLabels = New ValueLabelsCollection()
            m_ValueLabels.Owner = Me
            m_ScrollBar = New AxisScrollBar(Me)
        End Sub

        Public Property Min() As Double
            Get
                Return Chart.GetLayout().Maps(Id).Lo
            End Get
            Set(ByVal value As Double)
                If Not Finite(value) Then Return
                If m_ScrollBar.Active Then
                    m_ScrollBar.MoveTo(value, True)
                ElseIf Differs(m_Min, value) Or Differs(m_AutoMin, False) Then
                    Touch()
                End If
            End Set
        End Property
        Public Property Max() As Double
            Get
                Return Chart.GetLayout().Maps(Id).Hi
            End Get
            Set(ByVal value As Double)
                If Not Finite(value) Then Return
                If m_ScrollBar.Active Then
                    m_ScrollBar.MoveTo(value, False)
                ElseIf Differs(m_Max, value) Or Differs(m_AutoMax, False) Then
                    Touch()
                End If
            End Set
        End Property
        Public Property AutoMin() As Boolean
            Get
                Return m_AutoMin
            End Get
            Set(ByVal value As Boolean)
                If Differs(m_AutoMin, value) Then Touch()
            End Set
        End Property
        Public Property AutoMax() As Boolean
            Get
                Return m_AutoMax
            End Get
            Set(ByVal value As Boolean)
                If Differs(m_AutoMax, value) Then Touch()
            End Set
        End Property
        Public Property AutoMajor() As Boolean
            Get
                Return m_AutoMajor
            End Get
            Set(ByVal value As Boolean)
                If Differs(m_AutoMajor, value) Then Touch()
            End Set
        End Property
        ''' <summary>The major tick unit in use, also when it is chosen automatically.</summary>
        Public ReadOnly Property UnitMajor() As Double
            Get
                Return Chart.GetLayout().Unit(Id)
            End Get
        End Property
        ''' <summary>Where the opposite axis crosses; the axes here are drawn at the plot's edges.</summary>
        Public Property Origin() As Double
            Get
                Return m_Origin
            End Get
            Set(ByVal value As Double)
                m_Origin = value
            End Set
        End Property
        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                If Differs(m_Visible, value) Then Touch()
            End Set
        End Property
        ''' <summary>The axis title.</summary>
        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                If Differs(m_Text, If(value, "")) Then Touch()
            End Set
        End Property
        Public Property AnnoMethod() As AnnotationMethodEnum
            Get
                Return m_AnnoMethod
            End Get
            Set(ByVal value As AnnotationMethodEnum)
                If Differs(m_AnnoMethod, value) Then Touch()
            End Set
        End Property
        Public ReadOnly Property ValueLabels() As ValueLabelsCollection
            Get
                Return m_ValueLabels
            End Get
        End Property
        Public ReadOnly Property ScrollBar() As AxisScrollBar
            Get
                Return m_ScrollBar
            End Get
        End Property

        Friend Sub Touch()
            Chart.Touch()
        End Sub

        ''' <summary>The visible window as the settings give it; the layout mends an empty or inverted one.</summary>
        Friend Sub RawWindow(ByVal layout As ChartLayout, ByRef lo As Double, ByRef hi As Double)
            If m_ScrollBar.Active Then
                m_ScrollBar.Window(lo, hi)
                Return
            End If
            lo = m_Min
            hi = m_Max
            If m_AutoMin OrElse m_AutoMax Then
                Dim dlo, dhi As Double
                If Chart.DataRange(layout, Id, dlo, dhi) Then
                    If m_AutoMin Then lo = dlo
                    If m_AutoMax Then hi = dhi
                End If
            End If
        End Sub

        ''' <summary>Sets the visible window after a pan, zoom or scale.</summary>
        Friend Sub SetWindow(ByVal lo As Double, ByVal hi As Double)
            If Not (Finite(lo) AndAlso Finite(hi) AndAlso hi > lo) Then Return
            If m_ScrollBar.Active Then
                m_ScrollBar.SetWindow(lo, hi)
            ElseIf Differs(m_Min, lo) Or Differs(m_Max, hi) Or Differs(m_AutoMin, False) Or Differs(m_AutoMax, False) Then
                Touch()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Min and Max are the full scroll range in data units, Scale the visible share of it (1 = all)
    ''' and Value the position of the window in it, from 0 to 1. Scale and Value read back exactly what
    ''' was written.
    ''' </summary>
    Public Class AxisScrollBar
        Private ReadOnly m_Axis As Axis
        ''' <summary>Set once Min or Max was given: from then on the range defines the axis window.</summary>
        Friend Coupled As Boolean
        Private m_Min, m_Max As Double
        Private m_Scale As Double = 1
        Private m_Value As Double
        Private m_Step As Double = 0.01
        Private m_Visible As Boolean
        Private m_Buttons As AxisScrollBarButtonFlags
        Private m_ScaleMenu As ContextMenu

        Friend Sub New(ByVal axis As Axis)
            m_Axis = axis
        End Sub

        Public Property Min() As Double
            Get
                Return m_Min
            End Get
            Set(ByVal value As Double)
                If Not Finite(value) Then Return
                If Differs(m_Min, value) Or Differs(Coupled, True) Then m_Axis.Touch()
            End Set
        End Property
        Public Property Max() As Double
            Get
                Return m_Max
            End Get
            Set(ByVal value As Double)
                If Not Finite(value) Then Return
                If Differs(m_Max, value) Or Differs(Coupled, True) Then m_Axis.Touch()
            End Set
        End Property
        Public Property Scale() As Double
            Get
                Return m_Scale
            End Get
            Set(ByVal value As Double)
                If Differs(m_Scale, value) Then m_Axis.Touch()
            End Set
        End Property
        Public Property Value() As Double
            Get
                Return m_Value
            End Get
            Set(ByVal value As Double)
                If Differs(m_Value, value) Then m_Axis.Touch()
            End Set
        End Property
        ''' <summary>One arrow click moves the window by this share of the range.</summary>
        Public Property [Step]() As Double
            Get
                Return m_Step
            End Get
            Set(ByVal value As Double)
                If Differs(m_Step, value) Then m_Axis.Touch()
            End Set
        End Property
        ''' <summary>Shows the bar beside its axis (when the axis itself is visible).</summary>
        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                If Differs(m_Visible, value) Then m_Axis.Touch()
            End Set
        End Property
        ''' <summary>The bars here always have arrow buttons.</summary>
        Public Property Buttons() As AxisScrollBarButtonFlags
            Get
                Return m_Buttons
            End Get
            Set(ByVal value As AxisScrollBarButtonFlags)
                m_Buttons = value
            End Set
        End Property
        ''' <summary>The menu the bar shows on a right click.</summary>
        Public Property ScaleMenu() As ContextMenu
            Get
                Return m_ScaleMenu
            End Get
            Set(ByVal value As ContextMenu)
                If Differs(m_ScaleMenu, value) Then m_Axis.Touch()
            End Set
        End Property

        Friend ReadOnly Property Active() As Boolean
            Get
                Return Coupled AndAlso m_Max > m_Min
            End Get
        End Property
        Friend ReadOnly Property EffScale() As Double
            Get
                If Not Finite(m_Scale) OrElse m_Scale <= 0 OrElse m_Scale > 1 Then Return 1
                Return m_Scale
            End Get
        End Property
        Friend ReadOnly Property EffValue() As Double
            Get
                If Not Finite(m_Value) Then Return 0
                Return Math.Max(0, Math.Min(1, m_Value))
            End Get
        End Property

        Friend Sub Window(ByRef lo As Double, ByRef hi As Double)
            Dim r As Double = m_Max - m_Min
            lo = m_Min + EffValue * (1 - EffScale) * r
            hi = lo + EffScale * r
        End Sub

        ''' <summary>Puts the window's minimum (or maximum) at v, keeping its width.</summary>
        Friend Sub MoveTo(ByVal v As Double, ByVal isMin As Boolean)
            Dim r As Double = m_Max - m_Min
            Dim s As Double = EffScale
            If s >= 1 Then Return
            Dim lo As Double = If(isMin, v, v - s * r)
            Value = Math.Max(0, Math.Min(1, (lo - m_Min) / ((1 - s) * r)))
        End Sub

        Friend Sub SetWindow(ByVal lo As Double, ByVal hi As Double)
            Dim r As Double = m_Max - m_Min
            Dim s As Double = Math.Min(1, (hi - lo) / r)
            Dim v As Double = m_Value
            If s < 1 Then v = Math.Max(0, Math.Min(1, (lo - m_Min) / ((1 - s) * r)))
            If Differs(m_Scale, s) Or Differs(m_Value, v) Then m_Axis.Touch()
        End Sub
    End Class

    Public Class ValueLabelsCollection
        Implements IEnumerable
        ''' <summary>The axis whose labels these are; Nothing for a collection made with New.</summary>
        Friend Owner As Axis
        Private ReadOnly m_List As New List(Of ValueLabel)

        Public Sub New()
        End Sub

        Public Function AddNewLabel() As ValueLabel
            Dim l As New ValueLabel(Me)
            m_List.Add(l)
            Touch()
            Return l
        End Function
        Public Sub Add(ByVal value As Double, ByVal text As String)
            Dim l As ValueLabel = AddNewLabel()
            l.NumericValue = value
            l.Text = text
        End Sub
        Public Sub Clear()
            If m_List.Count = 0 Then Return
            m_List.Clear()
            Touch()
        End Sub
        Public ReadOnly Property Count() As Integer
            Get
                Return m_List.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer) As ValueLabel
            Get
                Return m_List(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.ToArray().GetEnumerator()
        End Function

        Friend Sub Touch()
            If Owner IsNot Nothing Then Owner.Touch()
        End Sub
    End Class

    ''' <summary>A text put on an axis at NumericValue in place of the numbers, with a grid line when GridLine.</summary>
    Public Class ValueLabel
        Private ReadOnly m_Owner As ValueLabelsCollection
        Private m_Value As Double
        Private m_Text As String = ""
        Private m_GridLine As Boolean

        Friend Sub New(ByVal owner As ValueLabelsCollection)
            m_Owner = owner
        End Sub

        Public Property NumericValue() As Double
            Get
                Return m_Value
            End Get
            Set(ByVal value As Double)
                If Differs(m_Value, value) Then m_Owner.Touch()
            End Set
        End Property
        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                If Differs(m_Text, If(value, "")) Then m_Owner.Touch()
            End Set
        End Property
        Public Property GridLine() As Boolean
            Get
                Return m_GridLine
            End Get
            Set(ByVal value As Boolean)
                If Differs(m_GridLine, value) Then m_Owner.Touch()
            End Set
        End Property
    End Class

    Public Class PlotArea
        Private ReadOnly m_Chart As C1Chart
        Private ReadOnly m_AlarmZones As AlarmZonesCollection

        Friend Sub New(ByVal chart As C1Chart)
            m_Chart = chart
            m_AlarmZones = New AlarmZonesCollection(chart)
        End Sub

        Public ReadOnly Property AlarmZones() As AlarmZonesCollection
            Get
                Return m_AlarmZones
            End Get
        End Property
        ''' <summary>Top left corner of the plot in client pixels.</summary>
        Public ReadOnly Property Location() As Point
            Get
                Return m_Chart.GetLayout().Plot.Location
            End Get
        End Property
        Public ReadOnly Property Size() As Size
            Get
                Return m_Chart.GetLayout().Plot.Size
            End Get
        End Property
    End Class

    Public Class AlarmZonesCollection
        Private ReadOnly m_Chart As C1Chart
        Friend ReadOnly List As New List(Of AlarmZone)

        Friend Sub New(ByVal chart As C1Chart)
            m_Chart = chart
        End Sub

        ''' <summary>A hidden, empty zone.</summary>
        Public Function AddNewZone() As AlarmZone
            Dim z As New AlarmZone(m_Chart)
            List.Add(z)
            Return z
        End Function
        Public Sub Clear()
            If List.Count = 0 Then Return
            List.Clear()
            m_Chart.Touch()
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As AlarmZone
            Get
                Return List(index)
            End Get
        End Property
    End Class

    ''' <summary>A rectangle in Group0's data coordinates: Near..Far along X, Lower..Upper along Y.</summary>
    Public Class AlarmZone
        Private ReadOnly m_Chart As C1Chart
        Private m_BackColor As Color = Color.Transparent
        Private m_ForeColor As Color = Color.Black
        Private ReadOnly m_Extents(3) As Double
        Private m_Shape As AlarmZoneShapeEnum
        Private m_PatternVisible As Boolean
        Private m_PatternStyle As Drawing2D.HatchStyle
        Private m_Visible As Boolean
        Private m_Name As String = ""

        Friend Sub New(ByVal chart As C1Chart)
            m_Chart = chart
        End Sub

        Public Property BackColor() As Color
            Get
                Return m_BackColor
            End Get
            Set(ByVal value As Color)
                If Differs(m_BackColor, value) Then m_Chart.Touch()
            End Set
        End Property
        ''' <summary>The colour of the hatch pattern.</summary>
        Public Property ForeColor() As Color
            Get
                Return m_ForeColor
            End Get
            Set(ByVal value As Color)
                If Differs(m_ForeColor, value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property NearExtent() As Double
            Get
                Return m_Extents(0)
            End Get
            Set(ByVal value As Double)
                If Differs(m_Extents(0), value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property FarExtent() As Double
            Get
                Return m_Extents(1)
            End Get
            Set(ByVal value As Double)
                If Differs(m_Extents(1), value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property LowerExtent() As Double
            Get
                Return m_Extents(2)
            End Get
            Set(ByVal value As Double)
                If Differs(m_Extents(2), value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property UpperExtent() As Double
            Get
                Return m_Extents(3)
            End Get
            Set(ByVal value As Double)
                If Differs(m_Extents(3), value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property Shape() As AlarmZoneShapeEnum
            Get
                Return m_Shape
            End Get
            Set(ByVal value As AlarmZoneShapeEnum)
                If Differs(m_Shape, value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property PatternVisible() As Boolean
            Get
                Return m_PatternVisible
            End Get
            Set(ByVal value As Boolean)
                If Differs(m_PatternVisible, value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property PatternStyle() As Drawing2D.HatchStyle
            Get
                Return m_PatternStyle
            End Get
            Set(ByVal value As Drawing2D.HatchStyle)
                If Differs(m_PatternStyle, value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                If Differs(m_Visible, value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property
    End Class

    Public Class Style
        Private ReadOnly m_Chart As C1Chart
        Private m_BackColor As Color = Color.Transparent
        Private ReadOnly m_Border As Border
        ''' <summary>From the PropBag's named style; Nothing means the control's font.</summary>
        Friend Font As Font
        Friend ForeColor As Color = SystemColors.ControlText

        Friend Sub New(ByVal chart As C1Chart)
            m_Chart = chart
            m_Border = New Border(chart)
        End Sub

        Public Property BackColor() As Color
            Get
                Return m_BackColor
            End Get
            Set(ByVal value As Color)
                If Differs(m_BackColor, value) AndAlso m_Chart IsNot Nothing Then m_Chart.Touch()
            End Set
        End Property
        Public ReadOnly Property Border() As Border
            Get
                Return m_Border
            End Get
        End Property
    End Class

    Public Class Border
        Private ReadOnly m_Chart As C1Chart
        Private m_BorderStyle As BorderStyleEnum
        Friend Color As Color = SystemColors.ControlDark

        Friend Sub New(ByVal chart As C1Chart)
            m_Chart = chart
        End Sub

        Public Property BorderStyle() As BorderStyleEnum
            Get
                Return m_BorderStyle
            End Get
            Set(ByVal value As BorderStyleEnum)
                If Differs(m_BorderStyle, value) AndAlso m_Chart IsNot Nothing Then m_Chart.Touch()
            End Set
        End Property
    End Class

    ''' <summary>The header: a line of text centred above the chart area.</summary>
    Public Class Title
        Private ReadOnly m_Chart As C1Chart
        Private m_Text As String = ""
        Private m_Visible As Boolean
        Friend ReadOnly Style As Style

        Friend Sub New(ByVal chart As C1Chart)
            m_Chart = chart
            Style = New Style(chart)
        End Sub

        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                If Differs(m_Text, If(value, "")) Then m_Chart.Touch()
            End Set
        End Property
        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                If Differs(m_Visible, value) Then m_Chart.Touch()
            End Set
        End Property
        Public ReadOnly Property Location() As Point
            Get
                Return m_Chart.GetLayout().HeaderRect.Location
            End Get
        End Property
        Public ReadOnly Property Size() As Size
            Get
                Return m_Chart.GetLayout().HeaderRect.Size
            End Get
        End Property
    End Class

    Public Class ChartLabels
        Private ReadOnly m_Labels As LabelsCollection

        Friend Sub New(ByVal chart As C1Chart)
            m_Labels = New LabelsCollection(chart)
        End Sub

        ''' <summary>The label of that name (PropBag Name); Nothing when there is none.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Label
            Get
                For Each l As Label In m_Labels.List
                    If l.Name = name Then Return l
                Next
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property LabelsCollection() As LabelsCollection
            Get
                Return m_Labels
            End Get
        End Property
    End Class

    Public Class LabelsCollection
        Private ReadOnly m_Chart As C1Chart
        Friend ReadOnly List As New List(Of Label)

        Friend Sub New(ByVal chart As C1Chart)
            m_Chart = chart
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Label
            Get
                Return List(index)
            End Get
        End Property
        Public Sub Clear()
            If List.Count = 0 Then Return
            List.Clear()
            m_Chart.Touch()
        End Sub
        Public Function AddNewLabel() As Label
            Dim l As New Label(m_Chart)
            l.Style.Font = m_Chart.LabelDefault.Font
            l.Style.ForeColor = m_Chart.LabelDefault.ForeColor
            l.Style.BackColor = m_Chart.LabelDefault.BackColor
            List.Add(l)
            m_Chart.Touch()
            Return l
        End Function
    End Class

    ''' <summary>A text placed at an anchor (see AttachMethod) on the side Compass names, Offset pixels away.</summary>
    Public Class Label
        Private ReadOnly m_Chart As C1Chart
        Private m_Text As String = ""
        Private m_TooltipText As String = ""
        Private m_Visible As Boolean = True
        Private ReadOnly m_Style As Style
        Private m_AttachMethod As AttachMethodEnum
        Private ReadOnly m_Data As AttachMethodData
        Private m_Connected As Boolean
        Private m_Offset As Integer
        Private m_Compass As LabelCompassEnum
        Friend Name As String = ""
        ''' <summary>Where the label was last drawn, for its tooltip.</summary>
        Friend Bounds As Rectangle

        Friend Sub New(ByVal chart As C1Chart)
            m_Chart = chart
            m_Style = New Style(chart)
            m_Data = New AttachMethodData(chart)
        End Sub

        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                If Differs(m_Text, If(value, "")) Then m_Chart.Touch()
            End Set
        End Property
        Public Property TooltipText() As String
            Get
                Return m_TooltipText
            End Get
            Set(ByVal value As String)
                m_TooltipText = If(value, "")
            End Set
        End Property
        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                If Differs(m_Visible, value) Then m_Chart.Touch()
            End Set
        End Property
        Public ReadOnly Property Style() As Style
            Get
                Return m_Style
            End Get
        End Property
        Public Property AttachMethod() As AttachMethodEnum
            Get
                Return m_AttachMethod
            End Get
            Set(ByVal value As AttachMethodEnum)
                If Differs(m_AttachMethod, value) Then m_Chart.Touch()
            End Set
        End Property
        Public ReadOnly Property AttachMethodData() As AttachMethodData
            Get
                Return m_Data
            End Get
        End Property
        ''' <summary>No caller connects a label to its anchor by a line.</summary>
        Public Property Connected() As Boolean
            Get
                Return m_Connected
            End Get
            Set(ByVal value As Boolean)
                ' The flag is only stored and no line is drawn, unlike ComponentOne, where a
                ' connected label is joined to its attachment point by a line.
                m_Connected = value
            End Set
        End Property
        Public Property Offset() As Integer
            Get
                Return m_Offset
            End Get
            Set(ByVal value As Integer)
                If Differs(m_Offset, value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property Compass() As LabelCompassEnum
            Get
                Return m_Compass
            End Get
            Set(ByVal value As LabelCompassEnum)
                If Differs(m_Compass, value) Then m_Chart.Touch()
            End Set
        End Property
    End Class

    Public Class AttachMethodData
        Private ReadOnly m_Chart As C1Chart
        Private m_X, m_Y As Double
        Private m_GroupIndex, m_SeriesIndex, m_PointIndex As Integer

        Friend Sub New(ByVal chart As C1Chart)
            m_Chart = chart
        End Sub

        ''' <summary>Pixel X for Coordinate.</summary>
        Public Property X() As Double
            Get
                Return m_X
            End Get
            Set(ByVal value As Double)
                If Differs(m_X, value) Then m_Chart.Touch()
            End Set
        End Property
        ''' <summary>Pixel Y for Coordinate, data Y for DataIndexY.</summary>
        Public Property Y() As Double
            Get
                Return m_Y
            End Get
            Set(ByVal value As Double)
                If Differs(m_Y, value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property GroupIndex() As Integer
            Get
                Return m_GroupIndex
            End Get
            Set(ByVal value As Integer)
                If Differs(m_GroupIndex, value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property SeriesIndex() As Integer
            Get
                Return m_SeriesIndex
            End Get
            Set(ByVal value As Integer)
                If Differs(m_SeriesIndex, value) Then m_Chart.Touch()
            End Set
        End Property
        Public Property PointIndex() As Integer
            Get
                Return m_PointIndex
            End Get
            Set(ByVal value As Integer)
                If Differs(m_PointIndex, value) Then m_Chart.Touch()
            End Set
        End Property
    End Class

    ''' <summary>While Enabled, resting the pointer on a series point, a label or the header raises ShowTooltip.</summary>
    Public Class ChartToolTip
        Public Property Enabled() As Boolean
        ''' <summary>Milliseconds before the first tip shows.</summary>
        Public Property InitialDelay() As Integer = 500
        ''' <summary>Milliseconds before the tip of the next element shows.</summary>
        Public Property ReshowDelay() As Integer = 100
    End Class

    ''' <summary>
    ''' Mouse actions on the plot, each "axes;modifier key;button": axes AxesAll, AxesXY, AxisX, AxisY or
    ''' AxisY2; modifier None, Control, Shift or Alt; button Left, Right, Middle or None (off).
    ''' Translation pans, Zoom zooms to a dragged rectangle, Scale zooms around the pressed point as
    ''' the pointer moves. Rotation belongs to 3D charts, which no caller has.
    ''' </summary>
    Public Class ChartInteraction
        Public Property Enabled() As Boolean
        Public Property RotateData() As String = "AxesAll;None;None"
        Public Property ScaleData() As String = "AxesAll;Control;Right"
        Public Property TranslationData() As String = "AxesAll;None;Left"
        Public Property ZoomData() As String = "AxesAll;None;Right"
    End Class

End Namespace
