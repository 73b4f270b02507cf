' Stand-in for the ComponentOne grid (C1.Win.C1FlexGrid): the members that the conversion table
' editors (fgTable) and the error records (FG) call, carried by WinForms' own DataGridView.
' Grid rows count the fixed header row: row 0 is the header, grid row r >= 1 is DataGridView row r - 1.
Imports System.Text.RegularExpressions

Namespace C1.Win.C1FlexGrid

    Public Enum AllowDraggingEnum
        None
    End Enum

    Public Class C1FlexGrid
        Inherits DataGridView

        Private ReadOnly m_Rows As RowCollection
        Private ReadOnly m_Cols As ColumnCollection
        Private m_FixedCols As Integer

        ''' <summary>Raised when an open edit is being finished, before the editor's text is stored.</summary>
        Public Event ValidateEdit(ByVal sender As Object, ByVal e As ValidateEditEventArgs)
        ''' <summary>Raised after an edit has ended and its value was stored.</summary>
        Public Event AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs)
        ''' <summary>Raised after the current cell has changed, whether by the user or by Select.</summary>
        Public Event AfterRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs)

        Public Sub New()
            m_Rows = New RowCollection(Me)
            m_Cols = New ColumnCollection(Me)
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            AllowUserToResizeRows = False
            RowHeadersVisible = False
            MultiSelect = False
            SelectionMode = DataGridViewSelectionMode.CellSelect
            EnableHeadersVisualStyles = False
            ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        End Sub

        ''' <summary>Only None is used, which is the DataGridView's own behaviour.</summary>
        Public Property AllowDragging As AllowDraggingEnum

        ''' <summary>"count,fixed,0,0,0,width,Columns:" followed by "index{Key:value;...}" per column, tab-separated.</summary>
        Public WriteOnly Property ColumnInfo As String
            Set(ByVal value As String)
                Dim head() As String = value.Substring(0, value.IndexOf("Columns:")).Split(","c)
                m_FixedCols = CInt(head(1))
                Columns.Clear()
                For c As Integer = 0 To CInt(head(0)) - 1
                    Dim col As New DataGridViewTextBoxColumn()
                    col.CellTemplate = New Cell()
                    col.HeaderCell = New HeaderCell()
                    col.Width = CInt(head(5))
                    col.SortMode = DataGridViewColumnSortMode.NotSortable
                    col.Frozen = c < m_FixedCols
                    col.ReadOnly = c < m_FixedCols
                    Columns.Add(col)
                Next
                For Each info As Match In Regex.Matches(value, "(\d+)\{([^}]*)\}")
                    Dim col As DataGridViewColumn = Columns(CInt(info.Groups(1).Value))
                    For Each p As Match In Pairs(info.Groups(2).Value)
                        Dim v As String = p.Groups(2).Value.Trim(""""c)
                        Select Case p.Groups(1).Value
                            Case "Width" : col.Width = CInt(v)
                            Case "Caption" : col.HeaderText = v
                            Case "AllowEditing" : col.ReadOnly = Not CBool(v)
                            Case "AllowResizing" : col.Resizable = If(CBool(v), DataGridViewTriState.True, DataGridViewTriState.False)
                            Case "Style", "StyleFixed"
                                Dim style As DataGridViewCellStyle = If(p.Groups(1).Value = "Style", col.DefaultCellStyle, col.HeaderCell.Style)
                                For Each s As Match In Pairs(v)
                                    If s.Groups(1).Value = "DataType" Then col.ValueType = Type.GetType(s.Groups(2).Value)
                                    If s.Groups(1).Value = "TextAlign" Then style.Alignment = Alignment(s.Groups(2).Value)
                                Next
                        End Select
                    Next
                Next
            End Set
        End Property

        ''' <summary>"Name{Key:value;...}" per style, tab-separated: the Normal font (headers included) and the Fixed, Highlight and EmptyArea colours are used.</summary>
        Public WriteOnly Property StyleInfo As String
            Set(ByVal value As String)
                For Each info As Match In Regex.Matches(value, "(\w+)\{([^}]*)\}")
                    Dim style As New DataGridViewCellStyle()
                    For Each p As Match In Pairs(info.Groups(2).Value)
                        Dim v As String = p.Groups(2).Value
                        Select Case p.Groups(1).Value
                            Case "Font" : style.Font = New Font(v.Split(","c)(0), CSng(Val(v.Split(","c)(1))))
                            Case "BackColor" : style.BackColor = Color.FromName(v)
                            Case "ForeColor" : style.ForeColor = Color.FromName(v)
                        End Select
                    Next
                    Select Case info.Groups(1).Value
                        Case "Normal"
                            DefaultCellStyle.ApplyStyle(style)
                            ColumnHeadersDefaultCellStyle.ApplyStyle(style)
                        Case "Fixed"
                            ColumnHeadersDefaultCellStyle.ApplyStyle(style)
                            For c As Integer = 0 To m_FixedCols - 1
                                Columns(c).DefaultCellStyle.ApplyStyle(style)
                            Next
                        Case "Highlight"
                            DefaultCellStyle.SelectionBackColor = style.BackColor
                            DefaultCellStyle.SelectionForeColor = style.ForeColor
                        Case "EmptyArea"
                            BackgroundColor = style.BackColor
                    End Select
                Next
            End Set
        End Property

        ''' <summary>The last column fills the width left by the others.</summary>
        Public WriteOnly Property ExtendLastCol As Boolean
            Set(ByVal value As Boolean)
                Columns(Columns.Count - 1).AutoSizeMode = If(value, DataGridViewAutoSizeColumnMode.Fill, DataGridViewAutoSizeColumnMode.NotSet)
            End Set
        End Property

        ''' <summary>The cell at grid row and column; row 0 is the header text. Empty cells are Nothing.</summary>
        Default Public Shadows Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                If row = 0 Then Return Columns(col).HeaderText
                Return MyBase.Rows(row - m_Rows.Fixed).Cells(col).Value
            End Get
            Set(ByVal value As Object)
                If row = 0 Then
                    Columns(col).HeaderText = CStr(value)
                Else
                    MyBase.Rows(row - m_Rows.Fixed).Cells(col).Value = value
                End If
            End Set
        End Property

        Public Shadows ReadOnly Property Rows As RowCollection
            Get
                Return m_Rows
            End Get
        End Property

        Public ReadOnly Property Cols As ColumnCollection
            Get
                Return m_Cols
            End Get
        End Property

        ''' <summary>The open in-cell editor; Nothing when no cell is being edited.</summary>
        Public ReadOnly Property Editor As Control
            Get
                Return EditingControl
            End Get
        End Property

        ''' <summary>The current cell's grid row; -1 when there is none.</summary>
        Public ReadOnly Property Row As Integer
            Get
                Return If(CurrentCell Is Nothing, -1, CurrentCellAddress.Y + m_Rows.Fixed)
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return CurrentCellAddress.X
            End Get
        End Property

        ''' <summary>Makes the cell current and scrolls it into view; an open edit is finished first.</summary>
        Public Overloads Sub [Select](ByVal row As Integer, ByVal col As Integer)
            CurrentCell = MyBase.Rows(row - m_Rows.Fixed).Cells(col)
        End Sub

        ' Finishing an edit parses the edited cell's value (Cell below): ValidateEdit is raised first, with
        ' Item still giving the old value; then the editor's text as the handlers left it is converted to
        ' the column's data type. "" empties the cell, and text that does not convert keeps the old value.
        Private Function FinishEdit(ByVal cell As DataGridViewCell) As Object
            RaiseEvent ValidateEdit(Me, New ValidateEditEventArgs(cell.RowIndex + m_Rows.Fixed, cell.ColumnIndex))
            Dim text As String = EditingControl.Text
            Try
                Return If(text = "", Nothing, Convert.ChangeType(text, Columns(cell.ColumnIndex).ValueType))
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                Return cell.Value
            End Try
        End Function

        Protected Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellEndEdit(e)
            RaiseEvent AfterEdit(Me, New RowColEventArgs(e.RowIndex + m_Rows.Fixed, e.ColumnIndex))
        End Sub

        Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
            MyBase.OnCurrentCellChanged(e)
            RaiseEvent AfterRowColChange(Me, New RangeEventArgs())
        End Sub

        ' Only the current cell is shown selected. The DataGridView selects the cell it moved to after
        ' AfterRowColChange has run, also where a handler has moved on with Select.
        Protected Overrides Sub SetSelectedCellCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal selected As Boolean)
            MyBase.SetSelectedCellCore(columnIndex, rowIndex, New Point(columnIndex, rowIndex) = CurrentCellAddress)
            If CurrentCell IsNot Nothing Then MyBase.SetSelectedCellCore(CurrentCellAddress.X, CurrentCellAddress.Y, True)
        End Sub

        ' The cell of every column; the grid parses what is being edited.
        Private Class Cell
            Inherits DataGridViewTextBoxCell

            Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As ComponentModel.TypeConverter, ByVal valueTypeConverter As ComponentModel.TypeConverter) As Object
                If Not IsInEditMode Then Return MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter)
                Return DirectCast(DataGridView, C1FlexGrid).FinishEdit(Me)
            End Function

            Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts And Not DataGridViewPaintParts.ContentForeground)
                If Not IsInEditMode Then PaintText(graphics, cellBounds, formattedValue, cellStyle, cellState)
            End Sub
        End Class

        Private Class HeaderCell
            Inherits DataGridViewColumnHeaderCell

            Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts And Not DataGridViewPaintParts.ContentForeground)
                PaintText(graphics, cellBounds, formattedValue, cellStyle, cellState)
            End Sub
        End Class

        ' Mono's DataGridView leaves out text that does not fit a 17-pixel row (Rows.DefaultSize) and
        ' aligns all headers left; the text is drawn here over the whole cell, aligned as its style says.
        Private Shared Sub PaintText(ByVal graphics As Graphics, ByVal bounds As Rectangle, ByVal text As Object, ByVal style As DataGridViewCellStyle, ByVal state As DataGridViewElementStates)
            Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or If(style.Alignment = DataGridViewContentAlignment.MiddleCenter, TextFormatFlags.HorizontalCenter, TextFormatFlags.Left)
            Dim color As Color = If((state And DataGridViewElementStates.Selected) <> 0, style.SelectionForeColor, style.ForeColor)
            TextRenderer.DrawText(graphics, CStr(text), style.Font, bounds, color, flags)
        End Sub

        ' Key:value; pairs, where a value may be a quoted list of pairs itself.
        Private Shared Function Pairs(ByVal text As String) As MatchCollection
            Return Regex.Matches(text, "(\w+):(""[^""]*""|[^;]*);")
        End Function

        ' C1 names the horizontal part first (LeftCenter), DataGridView the vertical one (MiddleLeft).
        Private Shared Function Alignment(ByVal name As String) As DataGridViewContentAlignment
            Dim m As Match = Regex.Match(name, "^(Left|Center|Right)(Top|Center|Bottom)$")
            Return CType([Enum].Parse(GetType(DataGridViewContentAlignment), m.Groups(2).Value.Replace("Center", "Middle") & m.Groups(1).Value), DataGridViewContentAlignment)
        End Function
    End Class

    ''' <summary>The grid's rows, counting the fixed header row.</summary>
    Public Class RowCollection
        Private ReadOnly m_Grid As C1FlexGrid

        Friend Sub New(ByVal grid As C1FlexGrid)
            m_Grid = grid
        End Sub

        ''' <summary>Rows kept keep their cells; added rows are empty.</summary>
        Public Property Count As Integer
            Get
                Return m_Grid.RowCount + Fixed
            End Get
            Set(ByVal value As Integer)
                m_Grid.RowCount = value - Fixed
            End Set
        End Property

        Public ReadOnly Property Fixed As Integer
            Get
                Return 1
            End Get
        End Property

        ''' <summary>The height of every row, the header row included.</summary>
        Public WriteOnly Property DefaultSize As Integer
            Set(ByVal value As Integer)
                m_Grid.RowTemplate.Height = value
                m_Grid.ColumnHeadersHeight = value
                For Each r As DataGridViewRow In CType(m_Grid, DataGridView).Rows
                    r.Height = value
                Next
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                Return New Row(m_Grid, index)
            End Get
        End Property
    End Class

    Public Class Row
        Private ReadOnly m_Grid As C1FlexGrid
        Private ReadOnly m_Index As Integer

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal index As Integer)
            m_Grid = grid
            m_Index = index
        End Sub

        Default Public Property Item(ByVal col As Integer) As Object
            Get
                Return m_Grid.Item(m_Index, col)
            End Get
            Set(ByVal value As Object)
                m_Grid.Item(m_Index, col) = value
            End Set
        End Property
    End Class

    Public Class ColumnCollection
        Private ReadOnly m_Grid As DataGridView

        Friend Sub New(ByVal grid As DataGridView)
            m_Grid = grid
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return New Column(m_Grid.Columns(index))
            End Get
        End Property
    End Class

    Public Class Column
        Private ReadOnly m_Column As DataGridViewColumn

        Friend Sub New(ByVal column As DataGridViewColumn)
            m_Column = column
        End Sub

        ''' <summary>The text of the column's header cell (grid row 0).</summary>
        Public Property Caption As String
            Get
                Return m_Column.HeaderText
            End Get
            Set(ByVal value As String)
                m_Column.HeaderText = value
            End Set
        End Property

        ''' <summary>The style the column's cells are shown with.</summary>
        Public ReadOnly Property StyleDisplay As DataGridViewCellStyle
            Get
                Return m_Column.DefaultCellStyle
            End Get
        End Property
    End Class

    Public Class RowColEventArgs
        Inherits EventArgs

        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Col As Integer

        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            Me.Row = row
            Me.Col = col
        End Sub
    End Class

    Public Class ValidateEditEventArgs
        Inherits RowColEventArgs

        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            MyBase.New(row, col)
        End Sub
    End Class

    Public Class RangeEventArgs
        Inherits EventArgs
    End Class

End Namespace
