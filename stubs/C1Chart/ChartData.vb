' Stand-in for the ComponentOne chart (C1.Win.C1Chart): chart groups, data series, their value arrays
' and their line, symbol and fill styles.
Namespace C1.Win.C1Chart

    Public Class ChartGroups
        Private ReadOnly m_Groups() As ChartGroup

        Friend Sub New(ByVal chart As C1Chart)
            m_Groups = New ChartGroup() {New ChartGroup(chart, 0), New ChartGroup(chart, 1)}
        End Sub

        ''' <summary>Charted against AxisX and AxisY.</summary>
        Public ReadOnly Property Group0() As ChartGroup
            Get
                Return m_Groups(0)
            End Get
        End Property
        ''' <summary>Charted against AxisX and AxisY2.</summary>
        Public ReadOnly Property Group1() As ChartGroup
            Get
                Return m_Groups(1)
            End Get
        End Property
        Public ReadOnly Property ChartGroupsCollection() As ChartGroup()
            Get
                Return CType(m_Groups.Clone(), ChartGroup())
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer) As ChartGroup
            Get
                Return m_Groups(index)
            End Get
        End Property
    End Class

    Public Class ChartGroup
        Friend ReadOnly Chart As C1Chart
        Friend ReadOnly Index As Integer
        Private ReadOnly m_Data As ChartData
        Private m_ShowOutline As Boolean = True
        Private m_Visible As Boolean = True
        ''' <summary>PropBag ChartType: XYPlot (lines), Bar or Area.</summary>
        Friend ChartType As String = "XYPlot"
        Friend Stacked As Boolean
        ''' <summary>Share of the space between neighbouring X values that a bar cluster takes, in percent.</summary>
        Friend ClusterWidth As Double = 50

        Friend Sub New(ByVal chart As C1Chart, ByVal index As Integer)
            Me.Chart = chart
            Me.Index = index
            m_Data = New ChartData(Me)
        End Sub

        Public ReadOnly Property ChartData() As ChartData
            Get
                Return m_Data
            End Get
        End Property
        Public Property ShowOutline() As Boolean
            Get
                Return m_ShowOutline
            End Get
            Set(ByVal value As Boolean)
                If Differs(m_ShowOutline, value) Then Chart.Touch()
            End Set
        End Property
        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                If Differs(m_Visible, value) Then Chart.Touch()
            End Set
        End Property

        ''' <summary>Data of this group's axes to client pixels, extrapolated outside the visible window.</summary>
        Public Function DataCoordToCoord(ByVal x As Double, ByVal y As Double, ByRef px As Single, ByRef py As Single) As Boolean
            Dim fx, fy As Double
            If Not Chart.DataToPixel(Index, x, y, fx, fy) Then Return False
            px = CSng(fx)
            py = CSng(fy)
            Return True
        End Function
        Public Function DataCoordToCoord(ByVal x As Double, ByVal y As Double, ByRef px As Integer, ByRef py As Integer) As Boolean
            Dim fx, fy As Double
            If Not Chart.DataToPixel(Index, x, y, fx, fy) Then Return False
            px = CInt(Math.Max(-1000000000.0, Math.Min(1000000000.0, fx)))
            py = CInt(Math.Max(-1000000000.0, Math.Min(1000000000.0, fy)))
            Return True
        End Function
        Public Function CoordToDataCoord(ByVal px As Integer, ByVal py As Integer, ByRef x As Double, ByRef y As Double) As Boolean
            Return Chart.PixelToData(Index, px, py, x, y)
        End Function
        ''' <summary>The point of this group nearest to the pixel; distance is in pixels, measured as focus says.</summary>
        Public Function CoordToDataIndex(ByVal px As Integer, ByVal py As Integer, ByVal focus As CoordinateFocusEnum, ByRef seriesIndex As Integer, ByRef pointIndex As Integer, ByRef distance As Integer) As Boolean
            Return Chart.NearestPoint(Me, px, py, focus, seriesIndex, pointIndex, distance)
        End Function

        Friend ReadOnly Property IsBar() As Boolean
            Get
                Return ChartType = "Bar"
            End Get
        End Property

        ''' <summary>Smallest gap between the group's distinct X values (1 when there are fewer than two).</summary>
        Friend Function Slot() As Double
            Dim xs As New List(Of Double)
            For Each s As ChartDataSeries In m_Data.SeriesList.List
                For p As Integer = 0 To s.Count - 1
                    If Finite(s.X.Values(p)) Then xs.Add(s.X.Values(p))
                Next
            Next
            xs.Sort()
            Dim best As Double = Double.MaxValue
            For i As Integer = 1 To xs.Count - 1
                Dim d As Double = xs(i) - xs(i - 1)
                If d > 0.000000000001 AndAlso d < best Then best = d
            Next
            Return If(best = Double.MaxValue, 1.0, best)
        End Function
    End Class

    Public Class ChartData
        Private ReadOnly m_SeriesList As ChartDataSeriesCollection

        Friend Sub New(ByVal group As ChartGroup)
            m_SeriesList = New ChartDataSeriesCollection(group)
        End Sub

        Public ReadOnly Property SeriesList() As ChartDataSeriesCollection
            Get
                Return m_SeriesList
            End Get
        End Property
    End Class

    Public Class ChartDataSeriesCollection
        Implements IEnumerable
        Private Shared ReadOnly s_Palette() As Color = {Color.Blue, Color.Red, Color.Green, Color.Orange, Color.Purple, Color.Brown}
        Private ReadOnly m_Group As ChartGroup
        Friend ReadOnly List As New List(Of ChartDataSeries)

        Friend Sub New(ByVal group As ChartGroup)
            m_Group = group
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As ChartDataSeries
            Get
                Return List(index)
            End Get
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return List.Count
            End Get
        End Property
        Public Sub Clear()
            If List.Count = 0 Then Return
            For Each s As ChartDataSeries In List
                s.m_Group = Nothing
            Next
            List.Clear()
            m_Group.Chart.Touch()
        End Sub
        ''' <summary>An empty series with the next colour of a small palette; it draws nothing until it gets data.</summary>
        Public Function AddNewSeries() As ChartDataSeries
            Dim s As New ChartDataSeries()
            s.LineStyle.Color = s_Palette(List.Count Mod s_Palette.Length)
            Add(s)
            Return s
        End Function
        Public Sub Add(ByVal series As ChartDataSeries)
            series.m_Group = m_Group
            List.Add(series)
            m_Group.Chart.Touch()
        End Sub
        Public Sub Remove(ByVal series As ChartDataSeries)
            If List.Remove(series) Then
                series.m_Group = Nothing
                m_Group.Chart.Touch()
            End If
        End Sub
        Public Sub RemoveAt(ByVal index As Integer)
            Remove(List(index))
        End Sub
        ''' <summary>Walks a copy, so callers may change the list while they go through it.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class ChartDataSeries
        Friend m_Group As ChartGroup
        Private ReadOnly m_X As ChartDataArray
        Private ReadOnly m_Y As ChartDataArray
        Private ReadOnly m_PointData As ChartPointData
        Private ReadOnly m_LineStyle As LineStyle
        Private ReadOnly m_SymbolStyle As SymbolStyle
        Private ReadOnly m_FillStyle As FillStyle
        Private m_Label As String = ""
        Private m_Display As SeriesDisplayEnum
        ''' <summary>Bar and area colour: whichever of LineStyle.Color and FillStyle.Color1 was set last.</summary>
        Friend BarColor As Color = Color.Black

        Public Sub New()
            m_X = New ChartDataArray(Me)
            m_Y = New ChartDataArray(Me)
            m_PointData = New ChartPointData(Me)
            m_LineStyle = New LineStyle(Me)
            m_SymbolStyle = New SymbolStyle(Me)
            m_FillStyle = New FillStyle(Me)
        End Sub

        Public ReadOnly Property X() As ChartDataArray
            Get
                Return m_X
            End Get
        End Property
        Public ReadOnly Property Y() As ChartDataArray
            Get
                Return m_Y
            End Get
        End Property
        Public ReadOnly Property PointData() As ChartPointData
            Get
                Return m_PointData
            End Get
        End Property
        Public ReadOnly Property LineStyle() As LineStyle
            Get
                Return m_LineStyle
            End Get
        End Property
        Public ReadOnly Property SymbolStyle() As SymbolStyle
            Get
                Return m_SymbolStyle
            End Get
        End Property
        Public ReadOnly Property FillStyle() As FillStyle
            Get
                Return m_FillStyle
            End Get
        End Property
        ''' <summary>The series' name (PropBag SeriesLabel).</summary>
        Public Property Label() As String
            Get
                Return m_Label
            End Get
            Set(ByVal value As String)
                m_Label = value
            End Set
        End Property
        Public Property Tag() As Object
        Public Property Display() As SeriesDisplayEnum
            Get
                Return m_Display
            End Get
            Set(ByVal value As SeriesDisplayEnum)
                If Differs(m_Display, value) Then Touch()
            End Set
        End Property
        ''' <summary>The group whose SeriesList holds the series; Nothing before it is added.</summary>
        Public ReadOnly Property Group() As ChartGroup
            Get
                Return m_Group
            End Get
        End Property

        ''' <summary>Points that have both an X and a Y (X may be replaced before Y).</summary>
        Friend ReadOnly Property Count() As Integer
            Get
                Return Math.Min(m_X.Length, m_Y.Length)
            End Get
        End Property

        Friend Sub Touch()
            If m_Group IsNot Nothing Then m_Group.Chart.Touch()
        End Sub

        Friend Sub SetBarColor(ByVal value As Color)
            If Differs(BarColor, value) Then Touch()
        End Sub
    End Class

    ''' <summary>The X or Y values of a series, held as Double and compared by value.</summary>
    Public Class ChartDataArray
        Implements IEnumerable
        Private ReadOnly m_Series As ChartDataSeries
        ''' <summary>
        ''' Every value is stored as a Double through CDbl, so adding or copying in a Date throws
        ''' InvalidCastException in this stub, and so does any text that does not parse as a number;
        ''' the ComponentOne chart array also holds DateTime data.
        ''' </summary>
        Friend ReadOnly Values As New List(Of Double)

        Friend Sub New(ByVal series As ChartDataSeries)
            m_Series = series
        End Sub

        Public Sub Add(ByVal value As Object)
            Values.Add(CDbl(value))
            m_Series.Touch()
        End Sub
        Public Sub Clear()
            If Values.Count = 0 Then Return
            Values.Clear()
            m_Series.Touch()
        End Sub
        Default Public Property Item(ByVal index As Integer) As Object
            Get
                Return Values(index)
            End Get
            Set(ByVal value As Object)
                Dim v As Double = CDbl(value)
                If Values(index).Equals(v) Then Return
                Values(index) = v
                m_Series.Touch()
            End Set
        End Property
        Public Function IndexOf(ByVal value As Object) As Integer
            Return Values.IndexOf(CDbl(value))
        End Function
        Public Function Contains(ByVal value As Object) As Boolean
            Return Values.Contains(CDbl(value))
        End Function
        Public ReadOnly Property Length() As Integer
            Get
                Return Values.Count
            End Get
        End Property
        ''' <summary>Converts each value to the destination's element type (for example Integer).</summary>
        Public Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            Dim t As Type = array.GetType().GetElementType()
            For i As Integer = 0 To Values.Count - 1
                array.SetValue(Convert.ChangeType(Values(i), t), index + i)
            Next
        End Sub
        ''' <summary>Replaces all values by those of the array, which may be longer or shorter.</summary>
        Public Sub CopyDataIn(ByVal data As Object)
            Values.Clear()
            For Each v As Object In CType(data, IEnumerable)
                Values.Add(CDbl(v))
            Next
            m_Series.Touch()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Values.ToArray().GetEnumerator()
        End Function

        Friend Sub ClearQuietly()
            Values.Clear()
        End Sub
    End Class

    Public Class ChartPointData
        Private ReadOnly m_Series As ChartDataSeries

        Friend Sub New(ByVal series As ChartDataSeries)
            m_Series = series
        End Sub

        ''' <summary>Empties X and Y.</summary>
        Public Sub Clear()
            If m_Series.X.Length = 0 AndAlso m_Series.Y.Length = 0 Then Return
            m_Series.X.ClearQuietly()
            m_Series.Y.ClearQuietly()
            m_Series.Touch()
        End Sub
    End Class

    Public Class LineStyle
        Private ReadOnly m_Series As ChartDataSeries
        Private m_Color As System.Drawing.Color = System.Drawing.Color.Black
        Private m_Pattern As LinePatternEnum
        Private m_Thickness As Integer = 1

        Friend Sub New(ByVal series As ChartDataSeries)
            m_Series = series
        End Sub

        ''' <summary>Line colour; a bar or area takes it too when it is set after FillStyle.Color1.</summary>
        Public Property Color() As System.Drawing.Color
            Get
                Return m_Color
            End Get
            Set(ByVal value As System.Drawing.Color)
                If Differs(m_Color, value) Then m_Series.Touch()
                m_Series.SetBarColor(value)
            End Set
        End Property
        Public Property Pattern() As LinePatternEnum
            Get
                Return m_Pattern
            End Get
            Set(ByVal value As LinePatternEnum)
                If Differs(m_Pattern, value) Then m_Series.Touch()
            End Set
        End Property
        Public Property Thickness() As Integer
            Get
                Return m_Thickness
            End Get
            Set(ByVal value As Integer)
                If Differs(m_Thickness, value) Then m_Series.Touch()
            End Set
        End Property
    End Class

    Public Class SymbolStyle
        Private ReadOnly m_Series As ChartDataSeries
        Private m_Shape As SymbolShapeEnum
        Private m_Color As System.Drawing.Color = System.Drawing.Color.Black
        Private m_Size As Integer = 5

        Friend Sub New(ByVal series As ChartDataSeries)
            m_Series = series
        End Sub

        Public Property Shape() As SymbolShapeEnum
            Get
                Return m_Shape
            End Get
            Set(ByVal value As SymbolShapeEnum)
                If Differs(m_Shape, value) Then m_Series.Touch()
            End Set
        End Property
        Public Property Color() As System.Drawing.Color
            Get
                Return m_Color
            End Get
            Set(ByVal value As System.Drawing.Color)
                If Differs(m_Color, value) Then m_Series.Touch()
            End Set
        End Property
        ''' <summary>Symbol width and height in pixels.</summary>
        Public Property Size() As Integer
            Get
                Return m_Size
            End Get
            Set(ByVal value As Integer)
                If Differs(m_Size, value) Then m_Series.Touch()
            End Set
        End Property
    End Class

    Public Class FillStyle
        Private ReadOnly m_Series As ChartDataSeries
        Private m_Color1 As Color = Color.Black
        Private m_Color2 As Color = Color.White
        Private m_FillType As FillTypeEnum
        Private m_HatchStyle As HatchStyleEnum
        ''' <summary>PropBag GradientStyle=Vertical: a gradient runs from top (Color1) to bottom (Color2).</summary>
        Friend GradientVertical As Boolean

        Friend Sub New(ByVal series As ChartDataSeries)
            m_Series = series
        End Sub

        ''' <summary>Fill colour, or the gradient's first colour; a bar takes it when it is set after LineStyle.Color.</summary>
        Public Property Color1() As Color
            Get
                Return m_Color1
            End Get
            Set(ByVal value As Color)
                If Differs(m_Color1, value) Then m_Series.Touch()
                m_Series.SetBarColor(value)
            End Set
        End Property
        Public Property Color2() As Color
            Get
                Return m_Color2
            End Get
            Set(ByVal value As Color)
                If Differs(m_Color2, value) Then m_Series.Touch()
            End Set
        End Property
        Public Property FillType() As FillTypeEnum
            Get
                Return m_FillType
            End Get
            Set(ByVal value As FillTypeEnum)
                If Differs(m_FillType, value) Then m_Series.Touch()
            End Set
        End Property
        Public Property HatchStyle() As HatchStyleEnum
            Get
                Return m_HatchStyle
            End Get
            Set(ByVal value As HatchStyleEnum)
                If Differs(m_HatchStyle, value) Then m_Series.Touch()
            End Set
        End Property
    End Class

End Namespace
