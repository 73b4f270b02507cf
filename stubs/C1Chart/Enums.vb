' Stand-in for the ComponentOne chart (C1.Win.C1Chart): the enumerations and event arguments that
' its callers name.
Namespace C1.Win.C1Chart

    Public Enum ChartRegionEnum
        ChartArea
        PlotArea
        Header
    End Enum

    ''' <summary>The PropBags name every shape listed here; Box, Dot, Circle and Tri are drawn as such, the rest as dots.</summary>
    Public Enum SymbolShapeEnum
        None
        Box
        Dot
        Tri
        Star
        HorizontalLine
        Cross
        DiagCross
        Circle
    End Enum

    Public Enum LinePatternEnum
        Solid
        DashDot
        DashDotDot
    End Enum

    Public Enum AlarmZoneShapeEnum
        Rectangle
    End Enum

    Public Enum BorderStyleEnum
        None
        Solid
    End Enum

    Public Enum AttachMethodEnum
        ''' <summary>AttachMethodData.X/Y are client pixels.</summary>
        Coordinate
        ''' <summary>At point PointIndex of series SeriesIndex in group GroupIndex.</summary>
        DataIndex
        ''' <summary>At that point's X and at the data value AttachMethodData.Y.</summary>
        DataIndexY
    End Enum

    Public Enum LabelCompassEnum
        East
        North
        NorthWest
        SouthEast
    End Enum

    Public Enum AnnotationMethodEnum
        Values
        ValueLabels
    End Enum

    Public Enum SeriesDisplayEnum
        Show
        ''' <summary>Not drawn, but still part of its group's stacks.</summary>
        Hide
    End Enum

    Public Enum FillTypeEnum
        Solid
        Gradient
    End Enum

    ''' <summary>Kept for a hatched fill type, which no caller selects.</summary>
    Public Enum HatchStyleEnum
        None
        Percent20
        BackwardDiagonal
    End Enum

    <Flags()> Public Enum AxisScrollBarButtonFlags
        NoButtons = 0
        ScrollButtons = 1
    End Enum

    ''' <summary>How CoordToDataIndex measures the distance to a point: in X and Y, only in X, or only in Y.</summary>
    Public Enum CoordinateFocusEnum
        XandYCoord
        XCoord
        YCoord
    End Enum

    Public Class ShowTooltipEventArgs
        Inherits EventArgs
        Private ReadOnly m_PointIndex As Integer

        Friend Sub New(ByVal pointIndex As Integer, ByVal text As String)
            m_PointIndex = pointIndex
            TooltipText = text
        End Sub

        ''' <summary>The point under the pointer, -1 for the header and labels.</summary>
        Public ReadOnly Property PointIndex() As Integer
            Get
                Return m_PointIndex
            End Get
        End Property

        ''' <summary>Comes filled with the element's own tooltip text; an empty text shows nothing.</summary>
        Public Property TooltipText() As String
    End Class

    ''' <summary>The visible limits of AxisX and AxisY that a pan, zoom or scale is about to set.</summary>
    Public Class TransformEventArgs
        Inherits EventArgs
        Private ReadOnly m_Limits() As Double

        Friend Sub New(ByVal minX As Double, ByVal maxX As Double, ByVal minY As Double, ByVal maxY As Double)
            m_Limits = New Double() {minX, maxX, minY, maxY}
        End Sub

        Public ReadOnly Property MinX() As Double
            Get
                Return m_Limits(0)
            End Get
        End Property
        Public ReadOnly Property MaxX() As Double
            Get
                Return m_Limits(1)
            End Get
        End Property
        Public ReadOnly Property MinY() As Double
            Get
                Return m_Limits(2)
            End Get
        End Property
        Public ReadOnly Property MaxY() As Double
            Get
                Return m_Limits(3)
            End Get
        End Property
        ''' <summary>True leaves the axes as they are.</summary>
        Public Property Cancel() As Boolean
    End Class

    Public Class DrawDataSeriesEventArgs
        Inherits EventArgs
    End Class

End Namespace
