' Implements a private control for editing a level-to-volume conversion table held in a flat
' function-argument array. The array holds header entries at positions 0 to 10, up to 30 level
' values from position 11 and up to 30 volume values from position 41. At construction the
' arguments are copied into two T_TABLE copies, an initial one and a working one. Grid edits, row
' insert and delete, and CSV import change only the working table until Accept writes it back and
' UpdateDB exchanges data with the host. UpdateGUI is the common refresh path (unit parameters,
' then grid, then chart), and changing a length or volume unit converts the points of both tables
' before syncing.
Imports MIDETRA.DTM.PrivateFunctions
Imports PrFunc_ha45d001.LibTypesPublic
Imports PrFunc_ha45d001.Functions

'''
''' The code for the Conversion Table PrivateControl.
'''
Partial Friend Class CConversionTable_2
  Inherits JALDETO.GUI.CJaldetoAuxPrivateGUI

  'Constants...
  Private Const CURRENT_OUTPUT_FUNCTION_IDX As Integer = 71
  ''' <summary>
  ''' Grid columns: column 0 shows the 1-based row number, and grid row i + 1 shows point i of the
  ''' working table, with its level in column 1 and its volume in column 2.
  ''' </summary>
  Private Const LEVEL_COLUMN_IDX As Integer = 1
  Private Const VOLUME_COLUMN_IDX As Integer = 2
  'Table length unit
  Private Const PRM_LEN_UNIT_IDX As Integer = 0
  'Table volume unit
  Private Const PRM_VOL_UNIT_IDX As Integer = 1
  ''' <summary>
  ''' Slot in m_Prms for the free-text unit parameter, bound to argument ConvUnitOnHMI;
  ''' GetVolumeUnitText uses its value instead of the volume unit text when the volume unit code is
  ''' 242.
  ''' </summary>
  Private Const PRM_FREE_UNIT_IDX As Integer = 2
  Private Const PRM_TABLE_SIZE_IDX As Integer = 2
  'Coordinate Y of the first parameter
  Private Const TOP_FOR_FIRST_PARAMETER As Integer = 53
  'Coordinate Y of the flex grid
  Private Const TOP_FOR_FLEX_GRID As Integer = 152
  'Bottom offset for the flex grid
  Private Const BOTTOM_OFFSET_FOR_FLEX_GRID As Integer = 20
  'Header size of the conversion table
  Private Const TABLE_HEADER_SIZE As Integer = 11
  'Maximal number of points in conversion characteristic
  Private Const MAX_TABLE_SIZE As Integer = 30
  'Members.
  Private m_Caption As String
  Private m_Message As String
  ''' <summary>
  ''' Table as loaded from the arguments at construction; apart from that it is touched only by
  ''' UpdateUnits, which converts its points together with the working table's.
  ''' </summary>
  Private m_InitialTable As T_TABLE
  ''' <summary>
  ''' Working copy edited through the grid, the buttons and CSV import; IsTableModified compares it
  ''' with the arguments, and btnAccept_Click writes it back.
  ''' </summary>
  Private m_ActualTable As T_TABLE
  ''' <summary>
  ''' Tracks a row opened by btnInsert_Click until both its cells are filled; while ActiveState is
  ''' set, fgTable_AfterRowColChange keeps the selection on that row and fgTable_ValidateEdit bounds
  ''' volume rows 1 and 2.
  ''' </summary>
  Private m_InsertedRow As T_INSERTED_ROW
  ''' <summary>
  ''' Display formats read from the arguments in UpdateGUI; each level or volume is rounded through
  ''' them before it is written into a grid cell.
  ''' </summary>
  Private m_DisplayLevelFormat As String
  Private m_DisplayVolumeFormat As String
  ''' <summary>
  ''' Column and axis labels from the translator; SetLanguage may replace the volume text with a
  ''' mass or flow text depending on the volume unit.
  ''' </summary>
  Private m_LevelText As String
  Private m_VolumeText As String
  ''' <summary>
  ''' Three parameter controls indexed by the PRM_*_IDX slots; they are created hidden and disabled
  ''' and hold the unit values and display texts used in captions.
  ''' </summary>
  Private m_Prms(2) As CParameter
  Private m_SrcRaiseUpdate As CParameter
  ''' <summary>
  ''' Handshake flag for UpdateDB: it is cleared before the update event is raised and set by the
  ''' first UpdateDataFromExternalControl call after that.
  ''' </summary>
  Private m_DataFromExternalControlUpdated As Boolean

  ''' <summary>
  ''' Row is the 1-based grid row of the inserted point; ActiveColumn records the column selected
  ''' after insertion.
  ''' </summary>
  Private Structure T_INSERTED_ROW
    Dim ActiveState As Boolean
    Dim Row As Integer
    Dim ActiveColumn As Integer
  End Structure

  ''' <summary>
  ''' X holds levels and Y holds volumes. CreateTable sizes both arrays to MAX_TABLE_SIZE + 1 slots,
  ''' and only the first TableSize slots are points; the extra slot lets DeleteRowFromTable read
  ''' index TableSize while shifting. NaN marks a point whose cells are still empty. IncreasingType
  ''' tells whether the volume rises from the first point to the second, and fgTable_ValidateEdit
  ''' enforces that direction.
  ''' </summary>
  Private Structure T_TABLE
    Dim TableSize As Integer
    Dim IncreasingType As Boolean
    Dim X() As Double
    Dim Y() As Double
  End Structure

  ''' <summary>
  ''' Positions of the header entries in the function-argument array; its 11 members match
  ''' TABLE_HEADER_SIZE, so point data starts right after ConvUnitOnHmiTable. UpdateUnits uses
  ''' positions 0, 1, 2 and 4, 5, 6 of these members directly.
  ''' </summary>
  Private Enum eConversionTableHeader
    LengthUnit
    LengthUnitTable
    PreviousLengthUnit
    DisplayLengthFormat
    VolumeUnit
    VolumeUnitTable
    PreviousVolumeUnit
    DisplayVolumeFormat
    TableSize
    ConvUnitOnHMI
    ConvUnitOnHmiTable
  End Enum

#Region "DTM Constructor"
  '''
  ''' Constructor for instantiation through the DTM.
  '''
  Public Sub New(ByVal a_args() As IFunctionArgument, _
                 ByVal a_env As IAppEnvironment)

    MyBase.New(a_args, a_env)

    'Store the general caption for use, whenever an error occured.
    m_Caption = Me.GetType.ToString + "." + System.Reflection.MethodBase.GetCurrentMethod.Name

    'Initialize the Designs components.
    InitializeComponent()

    ' Under style guide H the control switches to system colours, gives every button the same
    ' style guide and registers each button with the translator under its own key.
    If JALDETO.GUI.CStyleGuideInfo.GetCurrentStyleGuide(AppEnvironment.AppPath) = JALDETO.GUI.eStyleGuide.H Then
      'Check styleguide to add translator
      'Prepare the components for the Translator.
      Me.BackColor = System.Drawing.SystemColors.Control
      lblHeader.BackColor = System.Drawing.SystemColors.ControlDark
      Me.Label2.BackColor = System.Drawing.SystemColors.ControlDark
      Me.btnInsert.StyleGuide = JALDETO.GUI.eStyleGuide.H
      Me.btnDelete.StyleGuide = JALDETO.GUI.eStyleGuide.H
      Me.ButtonImport.StyleGuide = JALDETO.GUI.eStyleGuide.H
      Me.btnAccept.StyleGuide = JALDETO.GUI.eStyleGuide.H
      Me.btn_DeleteTable.StyleGuide = JALDETO.GUI.eStyleGuide.H
      'Declare the components for the Translator.
      Translator.RegisterCtrl(CType(btnInsert, JALDETO.GUI.IJaldetoCtrl), Nothing, btnInsert.TranslatorKey)
      Translator.RegisterCtrl(CType(btnDelete, JALDETO.GUI.IJaldetoCtrl), Nothing, btnDelete.TranslatorKey)
      Translator.RegisterCtrl(CType(ButtonImport, JALDETO.GUI.IJaldetoCtrl), Nothing, ButtonImport.TranslatorKey)
      Translator.RegisterCtrl(CType(btnAccept, JALDETO.GUI.IJaldetoCtrl), Nothing, btnAccept.TranslatorKey)
      Translator.RegisterCtrl(CType(btn_DeleteTable, JALDETO.GUI.IJaldetoCtrl), Nothing, btn_DeleteTable.TranslatorKey)
    End If
    'Some initialization operations...
    Dim idx As Integer

    With fgTable
      ' The grid always has room for all 30 points below its fixed rows, whatever the table size;
      ' rows past the table are shown blank with only their numbers.
      .Rows.Count = MAX_TABLE_SIZE + .Rows.Fixed

      .Cols(0).StyleDisplay.BackColor = System.Drawing.Color.LightGray

      ' Column 0 is pre-numbered 1 to 30, and UpdateFlexGrid rewrites these numbers on each
      ' refresh.
      For idx = 1 To MAX_TABLE_SIZE
        .Item(idx, 0) = idx
      Next
    End With

    'Add a dictionary to this PrivateControl.
    Translator.AddDictionaryFile("PrFunc_ha45d001")
    'Set the current language.
    SetLanguage(a_env.Language)
    'Add parameters to this PrivateControl.
    AddParameter(0, PRM_LEN_UNIT_IDX, eParameterType.ComboBox)
    ' The three hidden parameters bind local slots 0, 1 and 2 to the arguments LengthUnit,
    ' VolumeUnit and ConvUnitOnHMI; ValueChangedByUser matches their ArgIndex against the enum.
    AddParameter(1, eConversionTableHeader.VolumeUnit, eParameterType.ComboBox)
    AddParameter(PRM_FREE_UNIT_IDX, eConversionTableHeader.ConvUnitOnHMI, eParameterType.ComboBox)
    ' Each call ReDims its own arrays, so the initial and working tables do not share storage and
    ' edits to the working table leave the initial one unchanged.
    CreateTable(m_InitialTable, a_args, a_env)
    CreateTable(m_ActualTable, a_args, a_env)
    ' SetLanguage runs again because the earlier call came before the parameters existed: that
    ' call stops inside its Try at the first parameter access, so the column captions, button
    ' texts and tooltip are set only by this call.
    SetLanguage(a_env.Language)
    ' Fills the grid and chart from the working table and sets the button states before the
    ' control is shown.
    UpdateGUI()
  End Sub
#End Region

#Region "IDE Constructor"
  '''
  ''' Constructor for plain instantiation within the IDE.
  '''
  Public Sub New()
    'Store the general caption for use, whenever an error occured.
    m_Caption = Me.GetType.ToString + "." + System.Reflection.MethodBase.GetCurrentMethod.Name

    'Initialize the Designs components.
    InitializeComponent()
  End Sub
#End Region

#Region "UserControl overrides"

#Region "Overriden UserControl methods"
  ''' <summary>
  ''' This procedure closes the dialog.
  ''' </summary>
  Public Overrides Function Close() As Boolean
    Dim prm As CParameter

    ' When the working table differs from the stored arguments the user is asked first; only a No
    ' answer keeps the control open by returning False, and any other answer proceeds to close.
    If IsTableModified() Then
      m_Message = Translator.GetEntry("ConversionTable_TableIsNotStored")

      Select Case AppEnvironment.ShowMessage(m_Message, m_Caption, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
        Case System.Windows.Forms.DialogResult.No
          Return False
      End Select
    End If

    ' The ValueChanged handlers are detached before the control disposes itself, so the parameters
    ' stop calling ValueChangedByUser on it.
    For Each prm In m_Prms
      RemoveHandler prm.ValueChanged, AddressOf ValueChangedByUser
    Next
    Me.Dispose(True)

    Return MyBase.Close
  End Function

#End Region

#Region "Methods for implementing language dependent information"
  ''' <summary>
  ''' This procedure handles switching of the language.
  ''' </summary>
  ''' <param name="a_lng">Desired language in the form "frFr", "enUs", etc.</param>
  Public Overrides Sub SetLanguage(ByVal a_lng As String)
    Try
      MyBase.SetLanguage(a_lng)

      Dim prm As CParameter

      For Each prm In m_Prms
        If Not (prm Is Nothing) Then
          prm.SetLanguage(FunctionArguments, a_lng)
        End If
      Next

      With Translator
        lblHeader.Text = "  " & .GetEntry("Ctrl_ConversionTable")

        m_LevelText = .GetEntry("ConversionTable_Level")
        m_VolumeText = .GetEntry("ConversionTable_Volume")

        ' The selected volume unit code picks the column label: the first group of codes keeps the
        ' volume text, the second uses the mass text, the third the flow text, and any other code
        ' leaves the volume text set just above.
        Select Case m_Prms(PRM_VOL_UNIT_IDX).Value
          Case "44", "45", "47", "48", "49"
            m_VolumeText = .GetEntry("ConversionTable_Volume")

          Case "61", "62", "64", "65"
            m_VolumeText = .GetEntry("ConversionTable_Mass")

          Case "19", "130"
            m_VolumeText = .GetEntry("ConversionTable_Flow")

        End Select

        fgTable.Cols(0).Caption = .GetEntry("ConversionTable_Num")
        ' These captions are set again in UpdateFlexGrid, which also uses the free-text unit for
        ' the volume column.
        fgTable.Cols(LEVEL_COLUMN_IDX).Caption = m_LevelText + "    [" + m_Prms(PRM_LEN_UNIT_IDX).ValueAsText + "]"
        fgTable.Cols(VOLUME_COLUMN_IDX).Caption = m_VolumeText + "    [" + m_Prms(PRM_VOL_UNIT_IDX).ValueAsText + "]"

        'Buttons...
        btnInsert.Text = .GetEntry("btn_Insert")
        btnDelete.Text = .GetEntry("btn_Delete")
        btn_DeleteTable.Text = .GetEntry("btn_DeleteTable")
        btnAccept.Text = .GetEntry("btn_Accept")
        ButtonImport.Text = .GetEntry("btn_ImportCSV_File")
        ' The tooltip shows the format ButtonImport_Click expects: a header line of labels
        ' followed by level;volume pairs, one per line.
        ToolTip1.SetToolTip(ButtonImport, m_LevelText + " ; " + m_VolumeText + vbCr + _
                                          vbLf + " 100    ;    1000" + vbCr + _
                                          vbLf + " 200    ;    4000")
        ToolTip1.Active = True
        ToolTip1.ShowAlways = True
      End With
    Catch ex As Exception
    End Try
  End Sub

#End Region

#End Region

#Region "Conversion table handling functions"
  ''' <summary>
  ''' Loads a table from the arguments: the size comes from the TableSize header entry, and point i
  ''' from position 11 + i (X) and position 41 + i (Y). For example, a size of 3 reads X from 11, 12
  ''' and 13 and Y from 41, 42 and 43. A size below 2 or above 30 yields an empty table with the
  ''' arrays still allocated. An exception is reported to the user and leaves the table as far as it
  ''' was filled.
  ''' </summary>
  Private Sub CreateTable(ByRef a_Table As T_TABLE, _
                          ByVal a_args() As IFunctionArgument, _
                          ByVal a_env As IAppEnvironment)
    Dim free As Integer
    Dim idx As Integer

    Try
      ReDim a_Table.X(MAX_TABLE_SIZE)
      ReDim a_Table.Y(MAX_TABLE_SIZE)

      free = a_args(eConversionTableHeader.TableSize).IntValue

      If free >= 2 And free <= MAX_TABLE_SIZE Then
        a_Table.TableSize = free

        For idx = 0 To a_Table.TableSize - 1
          a_Table.X(idx) = a_args(idx + TABLE_HEADER_SIZE).DoubleValue
          a_Table.Y(idx) = a_args(idx + TABLE_HEADER_SIZE + MAX_TABLE_SIZE).DoubleValue
        Next

        ' Direction is taken from the first two volumes only; equal values count as not
        ' increasing.
        If a_Table.Y(0) < a_Table.Y(1) Then
          a_Table.IncreasingType = True
        End If
      Else
        a_Table.TableSize = 0
      End If
    Catch ex As Exception
      m_Message = Translator.GetEntry("ConversionTable_InitException")

      a_env.ShowMessage(m_Message, m_Caption, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try
  End Sub

  ''' <summary>
  ''' Opens an empty point at a_index by shifting later points one slot down and setting the new
  ''' slot to NaN, which the grid shows as blank cells. Example: with 5 points and a_index 2, the
  ''' size becomes 6, slots 5 to 3 receive old slots 4 to 2, and slot 2 becomes NaN. On a full table
  ''' the size stays 30, so the last point is pushed out. An index outside 0 to TableSize - 1
  ''' changes nothing, but the GUI is still refreshed.
  ''' </summary>
  Private Sub InsertRowToTable(ByRef a_Table As T_TABLE, _
                               ByVal a_index As Integer)
    Dim idx As Integer

    If a_index >= 0 And a_index < a_Table.TableSize Then
      a_Table.TableSize += 1
      If a_Table.TableSize > MAX_TABLE_SIZE Then a_Table.TableSize = MAX_TABLE_SIZE

      For idx = a_Table.TableSize - 1 To a_index + 1 Step -1
        a_Table.X(idx) = a_Table.X(idx - 1)
        a_Table.Y(idx) = a_Table.Y(idx - 1)
      Next
      a_Table.X(a_index) = Double.NaN
      a_Table.Y(a_index) = Double.NaN
    End If

    UpdateGUI()
  End Sub

  ''' <summary>
  ''' Removes point a_index by moving each later point up one slot, then decrements the size. The
  ''' loop reads slot TableSize, which exists because the arrays have one spare slot. Example:
  ''' deleting index 1 of 3 points copies slot 2 into slot 1 and slot 3 into slot 2, leaving 2
  ''' points.
  ''' </summary>
  Private Sub DeleteRowFromTable(ByRef a_Table As T_TABLE, _
                                 ByVal a_index As Integer)
    Dim idx As Integer

    If a_index >= 0 And a_index < a_Table.TableSize Then
      For idx = a_index To a_Table.TableSize - 1
        a_Table.X(idx) = a_Table.X(idx + 1)
        a_Table.Y(idx) = a_Table.Y(idx + 1)
      Next
      a_Table.TableSize -= 1
    End If

    UpdateGUI()
  End Sub

  ''' <summary>
  ''' Compares the working table with the points stored in the arguments. A different size is a
  ''' change and two empty tables are equal; otherwise each level and volume is compared in turn.
  ''' NaN never equals a stored value, so a point left empty counts as a change. When every point
  ''' matches, the function returns its default, False.
  ''' </summary>
  Private Function IsTableModified() As Boolean
    Dim idx As Integer

    If FunctionArguments(eConversionTableHeader.TableSize).IntValue <> m_ActualTable.TableSize Then
      Return True
    Else
      If m_ActualTable.TableSize = 0 And FunctionArguments(eConversionTableHeader.TableSize).IntValue = 0 Then
        Return False
      Else
        For idx = 0 To m_ActualTable.TableSize - 1
          If FunctionArguments(idx + TABLE_HEADER_SIZE).DoubleValue <> m_ActualTable.X(idx) Then
            Return True
          End If

          If FunctionArguments(idx + TABLE_HEADER_SIZE + MAX_TABLE_SIZE).DoubleValue <> m_ActualTable.Y(idx) Then
            Return True
          End If
        Next
      End If
    End If

  End Function
#End Region

#Region "GUI handling..."
  ''' <summary>
  ''' This procedure adds the parameters to this PrivateControl.
  ''' </summary>
  Private Sub AddParameter(ByVal a_LocIdx As Integer, _
                           ByVal a_argIdx As Integer, _
                           ByVal a_PrmType As eParameterType)
    ' Places parameter a_LocIdx one parameter height further down per slot, starting from
    ' TOP_FOR_FIRST_PARAMETER, then disables and hides it; its ValueChanged event still reaches
    ' ValueChangedByUser. Any exception here is discarded.
    Try
      m_Prms(a_LocIdx) = New CParameter(a_PrmType, a_argIdx, FunctionArguments, AppEnvironment, Translator, "")

      Me.Controls.Add(m_Prms(a_LocIdx))

      With m_Prms(a_LocIdx)
        .Left = 0
        .Top = TOP_FOR_FIRST_PARAMETER + .Height * a_LocIdx
        .Width = Me.Width
        .Enabled = False
        .Visible = False

        AddHandler m_Prms(a_LocIdx).ValueChanged, AddressOf ValueChangedByUser
      End With
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' This procedure updates all Parameter fields.
  ''' </summary>
  Private Sub UpdateGUI()
    Dim prm As CParameter

    ' Order matters here: the parameters are refreshed first because the captions read their
    ' texts, and the grid is filled before the chart because UploadTableToChart reads the grid
    ' cells.
    For Each prm In m_Prms
      prm.UpdateParameter(FunctionArguments, AppEnvironment, True)
    Next

    ' LEVEL_COLUMN_IDX + 2 is argument position 3, the same position as DisplayLengthFormat.
    m_DisplayLevelFormat = FunctionArguments(LEVEL_COLUMN_IDX + 2).Value
    m_DisplayVolumeFormat = FunctionArguments(eConversionTableHeader.DisplayVolumeFormat).Value
    UpdateFlexGrid()
    UpdateChart()
  End Sub

  ''' <summary>
  ''' Returns the volume unit's display text, except for unit code 242, where the free-text
  ''' parameter's raw value is returned. A non-numeric unit value makes CInt throw, and the empty
  ''' Catch then keeps the display text.
  ''' </summary>
  Private Function GetVolumeUnitText() As String
    GetVolumeUnitText = m_Prms(PRM_VOL_UNIT_IDX).ValueAsText

    Try
      If CInt(m_Prms(PRM_VOL_UNIT_IDX).Value) = 242 Then
        GetVolumeUnitText = m_Prms(PRM_FREE_UNIT_IDX).Value
      End If
    Catch ex As Exception
    End Try
  End Function

  ''' <summary>
  ''' Writes each point into grid row i + 1 after rounding it through the display format,
  ''' normalising its decimal separator and converting it back to Double. The grid therefore shows
  ''' rounded numbers while the working table keeps the full values.
  ''' </summary>
  Private Sub UpdateFlexGrid()
    Dim sValue As String
    Dim i As Integer
    Dim iFirstIndex As Integer
    Dim iLastIndex As Integer

    fgTable.Cols(LEVEL_COLUMN_IDX).Caption = m_LevelText + "    [" + m_Prms(PRM_LEN_UNIT_IDX).ValueAsText + "]"
    fgTable.Cols(VOLUME_COLUMN_IDX).Caption = m_VolumeText + "    [" + GetVolumeUnitText() + "]"

    iFirstIndex = 0
    iLastIndex = m_ActualTable.TableSize - 1

    With fgTable
      For i = iFirstIndex To iLastIndex
        .Item(i + 1, 0) = (i + 1)

        ' A NaN point, left by InsertRowToTable, is shown as an empty cell so the user can type
        ' into it.
        If Double.IsNaN(m_ActualTable.X(i)) Then
          .Item(i + 1, LEVEL_COLUMN_IDX) = Nothing
        Else
          sValue = CUtils.GetFormattedValue(CStr(m_ActualTable.X(i)), m_DisplayLevelFormat)
          CUtils.SetDecimalSeparator(sValue)
          .Item(i + 1, LEVEL_COLUMN_IDX) = CDbl(sValue)
        End If

        If Double.IsNaN(m_ActualTable.Y(i)) Then
          .Item(i + 1, VOLUME_COLUMN_IDX) = Nothing
        Else
          sValue = CUtils.GetFormattedValue(CStr(m_ActualTable.Y(i)), m_DisplayVolumeFormat)
          CUtils.SetDecimalSeparator(sValue)
          .Item(i + 1, VOLUME_COLUMN_IDX) = CDbl(sValue)
        End If
      Next

      'Clear all other values in FlexGrid.
      For i = m_ActualTable.TableSize + 1 To .Rows.Count - 1
        ' Rows from just past the table to the last grid row are blanked and renumbered, so points
        ' dropped by a delete or a smaller size do not stay visible.
        .Item(i, 0) = i
        .Item(i, LEVEL_COLUMN_IDX) = Nothing
        .Item(i, VOLUME_COLUMN_IDX) = Nothing
      Next
    End With
  End Sub

  Private Sub UpdateChart()
    ' Accept is enabled only when the working table differs from the arguments and has at least 2
    ' points; Delete table is enabled whenever any point exists. With fewer than 2 points the
    ' chart is hidden and not refilled.
    btnAccept.Enabled = Me.IsTableModified And m_ActualTable.TableSize >= 2
    btn_DeleteTable.Enabled = m_ActualTable.TableSize > 0

    With C1Chart1
      Try
        If m_ActualTable.TableSize < 2 Then
          .Visible = False
          Exit Sub
        End If
        .ChartArea.AxisX.Text = m_LevelText + "    [" + m_Prms(PRM_LEN_UNIT_IDX).ValueAsText + "]"
        .ChartArea.AxisY.Text = m_VolumeText + "    [" + GetVolumeUnitText() + "]"

        UploadTableToChart()
        .Visible = True
      Catch ex As Exception
        m_Message = Translator.GetEntry("ConversionTable_UpdateChartException")

        AppEnvironment.ShowMessage(m_Message, m_Caption, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
      End Try
    End With
  End Sub

  ''' <summary>
  ''' Fills the first series of the first chart group from the grid cells rather than from the
  ''' working table, so the chart shows the rounded values, and empty cells become NaN. The same
  ''' buffer is filled for X first and then for Y.
  ''' </summary>
  Private Sub UploadTableToChart()
    Dim chartweries As C1.Win.C1Chart.ChartDataSeries
    Dim idx As Integer
    Dim data() As Double
    Dim nrows As Integer

    nrows = m_ActualTable.TableSize
    ReDim data(nrows - 1)

    chartweries = C1Chart1.ChartGroups(0).ChartData.SeriesList(0)
    For idx = 0 To nrows - 1
      If Not (IsNothing(fgTable.Item(idx + 1, LEVEL_COLUMN_IDX))) Then
        data(idx) = CDbl(fgTable.Item(idx + 1, LEVEL_COLUMN_IDX))
      Else
        data(idx) = Double.NaN
      End If
    Next
    chartweries.X.CopyDataIn(data)
    For idx = 0 To nrows - 1
      If Not (IsNothing(fgTable.Item(idx + 1, VOLUME_COLUMN_IDX))) Then
        data(idx) = CDbl(fgTable.Item(idx + 1, VOLUME_COLUMN_IDX))
      Else
        data(idx) = Double.NaN
      End If
    Next
    chartweries.Y.CopyDataIn(data)
  End Sub

  ''' <summary>
  ''' Converts the points of both tables after a unit change. Length uses arguments 1, 0 and 2
  ''' (LengthUnitTable, LengthUnit, PreviousLengthUnit); volume uses 5, 4 and 6. The converter
  ''' receives those three entries followed by the argument slots for the points, loaded with the
  ''' table's values. The results are read back from the same slots into the table arrays, which
  ''' templval and templval1 refer to directly.
  ''' </summary>
  Private Sub UpdateUnits(ByVal a_unit As eConversionTableHeader)
    Dim idx0 As Integer
    Dim idx1 As Integer
    Dim idx2 As Integer
    Dim argIdx1 As Integer
    Dim argIdx2 As Integer
    Dim argIdx3 As Integer
    Dim args() As IFunctionArgument
    Dim argTmp As IFunctionArgument
    Dim templval() As Double
    Dim templval1() As Double

    Try
      If a_unit = eConversionTableHeader.LengthUnit Then
        argIdx1 = 1
        argIdx2 = 0
        argIdx3 = 2
        idx1 = TABLE_HEADER_SIZE
        templval = m_ActualTable.X
        templval1 = m_InitialTable.X
      Else
        argIdx1 = 5
        argIdx2 = 4
        argIdx3 = 6
        idx1 = TABLE_HEADER_SIZE + MAX_TABLE_SIZE
        templval = m_ActualTable.Y
        templval1 = m_InitialTable.Y
      End If

      ' The previous-unit entry is saved before the first conversion and restored before the
      ' second, so the initial table is converted from the same unit as the working one even if
      ' the first call changed that entry.
      idx2 = FunctionArguments(argIdx3).IntValue

      ' The working table is converted whenever it has points; the initial table below is
      ' converted only when it has at least 2, the minimum CreateTable accepts.
      If m_ActualTable.TableSize > 0 Then
        ReDim args(3 + m_ActualTable.TableSize - 1)
        args(0) = FunctionArguments(argIdx1)
        args(1) = FunctionArguments(argIdx2)
        args(2) = FunctionArguments(argIdx3)
        For idx0 = 0 To m_ActualTable.TableSize - 1
          argTmp = FunctionArguments(idx1 + idx0)
          argTmp.DoubleValue = templval(idx0)
          args(idx0 + 3) = argTmp
        Next
        JALDETO.Conversion.CUnitConversion.DoUnitConversion(args, AppEnvironment)
        For idx0 = 0 To m_ActualTable.TableSize - 1
          argTmp = FunctionArguments(idx1 + idx0)
          templval(idx0) = argTmp.DoubleValue
        Next
      End If
      If m_InitialTable.TableSize >= 2 Then
        ReDim args(3 + m_InitialTable.TableSize - 1)
        args(0) = FunctionArguments(argIdx1)
        args(1) = FunctionArguments(argIdx2)
        args(2) = FunctionArguments(argIdx3)
        args(2).IntValue = idx2
        For idx0 = 0 To m_InitialTable.TableSize - 1
          argTmp = FunctionArguments(idx1 + idx0)
          argTmp.DoubleValue = templval1(idx0)
          args(idx0 + 3) = argTmp
        Next
        ' After this step, the point slots used here hold the converted initial points rather than
        ' the working ones.
        JALDETO.Conversion.CUnitConversion.DoUnitConversion(args, AppEnvironment)
        For idx0 = 0 To m_InitialTable.TableSize - 1
          argTmp = FunctionArguments(idx1 + idx0)
          templval1(idx0) = argTmp.DoubleValue
        Next
      End If

    Catch ex As Exception
      AppEnvironment.ShowMessage("Unit coversion error:" + ex.Message, Translator.GetEntry("Ctrl_ConversionTable"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
    End Try
  End Sub
#End Region

#Region "DTM related functions"
  ''' <summary>
  ''' This procedure drives the DTM event handling.
  ''' </summary>
  Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean)
    ' Synchronises with the host: clears the flag and raises the update event. With
    ' a_WithUploadFromDB it then waits until UpdateDataFromExternalControl sets the flag and
    ' raises the event a second time; otherwise it just refreshes the GUI.
    m_DataFromExternalControlUpdated = False
    RaiseUpdateDataEvent()

    If a_WithUploadFromDB Then
      ' The loop does nothing but poll the flag, so it ends only once
      ' UpdateDataFromExternalControl has run and set it.
      Do
        'Do nothing.
      Loop While Not m_DataFromExternalControlUpdated
      RaiseUpdateDataEvent()
    Else
      UpdateGUI()
    End If
  End Sub

  Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, _
                                                   ByVal a_env As IAppEnvironment)
    MyBase.UpdateDataToExternalControl(a_args, a_env)

    ' After the base class has taken the arguments, the refresh shows them in the parameters, grid
    ' and chart.
    UpdateGUI()
  End Sub

  Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IFunctionArgument, _
                                                     ByVal a_env As IAppEnvironment)
    ' The first call after UpdateDB clears the flag takes the host's data through the base class
    ' and sets the flag, which releases UpdateDB's wait. Later calls, while the flag stays set, go
    ' through the base class's UpdateDataToExternalControl and refresh the GUI.
    If Not m_DataFromExternalControlUpdated Then
      MyBase.UpdateDataFromExternalControl(a_args, a_env)
      m_DataFromExternalControlUpdated = True
    Else
      MyBase.UpdateDataToExternalControl(a_args, a_env)
      UpdateGUI()
    End If
  End Sub

#End Region

#Region "Handling of the events raised by the FG..."

#Region "Handling of the CParameter events..."
  ''' <summary>
  ''' Handler for the hidden parameters: keeps the sender in m_SrcRaiseUpdate and stores the new
  ''' value into the parameter's argument. It converts the existing points when that argument is the
  ''' length or volume unit, then syncs with the host. The free-text unit is only stored and synced.
  ''' Exceptions are discarded.
  ''' </summary>
  Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
    Try
      m_SrcRaiseUpdate = Sender

      With FunctionArguments(Sender.ArgIndex)
        .Value = Val
      End With

      If Sender.ArgIndex = eConversionTableHeader.LengthUnit Then
        UpdateUnits(eConversionTableHeader.LengthUnit)
      End If

      If Sender.ArgIndex = eConversionTableHeader.VolumeUnit Then
        UpdateUnits(eConversionTableHeader.VolumeUnit)
      End If
      UpdateDB(True)
    Catch ex As Exception
    End Try
  End Sub
#End Region


#Region "Handling of the C1Chart control"
  Private Sub Chart_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1Chart1.MouseDown
    Dim index As Integer
    Dim series As Integer
    Dim distance As Integer
    Dim rval As Boolean
    Dim grp As C1.Win.C1Chart.ChartGroup

    ' A right click looks for the data point nearest along Y; if the reported distance is below
    ' 10, the matching grid row (point index plus the fixed rows) is selected at column 0 and the
    ' grid gets focus.
    If e.Button = System.Windows.Forms.MouseButtons.Right Then
      series = -1
      index = -1
      distance = -1
      grp = C1Chart1.ChartGroups(0)
      rval = grp.CoordToDataIndex(e.X, e.Y, C1.Win.C1Chart.CoordinateFocusEnum.YCoord, series, index, distance)
      If rval Then
        If distance < 10 Then
          With fgTable
            .Select(index + .Rows.Fixed, 0)
            .Focus()
          End With
        End If
      End If
    End If
  End Sub
#End Region


#Region "Handling of the button events"
  Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
    Dim iRow As Integer

    ' The current row must hold an existing point (1 to TableSize). The empty point is inserted
    ' before it and takes its row; its level cell is then selected, and the row is recorded in
    ' m_InsertedRow so the user must fill it before leaving.
    iRow = fgTable.Row
    If iRow < 1 Or iRow > m_ActualTable.TableSize Then
      Exit Sub
    End If
    InsertRowToTable(m_ActualTable, iRow - 1)
    UpdateGUI()
    fgTable.Select(iRow, 1)
    m_InsertedRow.ActiveState = True
    m_InsertedRow.Row = iRow
    m_InsertedRow.ActiveColumn = 1
  End Sub

  Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
    Dim iRow As Integer

    ' Deletes the point on the current grid row and ignores rows outside 1 to TableSize; only the
    ' working table changes until Accept.
    iRow = fgTable.Row
    If iRow < 1 Or iRow > m_ActualTable.TableSize Then
      Exit Sub
    End If

    DeleteRowFromTable(m_ActualTable, iRow - 1)
    UpdateGUI()
  End Sub

  Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
    Dim idx As Integer

    ' Copies the working table into the arguments: the size into the TableSize entry and point i
    ' into positions 11 + i and 41 + i. It then syncs with the host and waits for its reply. Slots
    ' past the new size keep their old values but lie outside TableSize.
    If Me.IsTableModified Then
      FunctionArguments(eConversionTableHeader.TableSize).IntValue = m_ActualTable.TableSize
      For idx = 0 To m_ActualTable.TableSize - 1
        FunctionArguments(idx + TABLE_HEADER_SIZE).DoubleValue = m_ActualTable.X(idx)
        FunctionArguments(idx + TABLE_HEADER_SIZE + MAX_TABLE_SIZE).DoubleValue = m_ActualTable.Y(idx)
      Next
      UpdateDB(True)
    End If
  End Sub

  Private Sub btnDeleteTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DeleteTable.Click
    Try
      ' When the argument at position 71 holds 3 or 4, the user is warned and that argument is set
      ' to 1 before the table is emptied.
      If FunctionArguments(CURRENT_OUTPUT_FUNCTION_IDX).IntValue = 3 Or _
                    FunctionArguments(CURRENT_OUTPUT_FUNCTION_IDX).IntValue = 4 Then
        With Translator
          AppEnvironment.ShowMessage(.GetEntry("ConversionTable_CurrOutFunctionBecamesInconsistent"), .GetEntry("Ctrl_ConversionTable"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
          FunctionArguments(CURRENT_OUTPUT_FUNCTION_IDX).IntValue = 1
        End With
      End If
      ' The table is emptied by setting both the stored size and the working size to 0; the point
      ' values stay in their slots, but every loop bounded by TableSize skips them.
      FunctionArguments(eConversionTableHeader.TableSize).IntValue = 0
      m_ActualTable.TableSize = 0
      m_InsertedRow.ActiveState = False
      UpdateDB(True)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub ButtonImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImport.Click
    Dim path As String = ""
    Dim lineText As String
    Dim ordinaryNumber As Integer
    Dim fleLength As Integer
    Dim fs As System.IO.FileStream = Nothing
    Dim idx As Integer = 0

    If AppEnvironment.PrivateDialogEnabled = True Then
      Try
        OpenFileDialog1.InitialDirectory = AppEnvironment.AppPath
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
          path = OpenFileDialog1.FileName
          If Not System.IO.File.Exists(path) Then
            AppEnvironment.ShowMessage("File not found.", Translator.GetEntry("Ctrl_ExportImport"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            path = ""
          Else
            fs = System.IO.File.OpenRead(path)
            fleLength = CInt(fs.Length)
            If fleLength > 0 Then
              Dim fileStreamReader As System.IO.StreamReader = New System.IO.StreamReader(fs)
              lineText = fileStreamReader.ReadLine()

              fileStreamReader.Peek()
              While (Not fileStreamReader.Peek() = -1) And (idx < MAX_TABLE_SIZE)
                lineText = fileStreamReader.ReadLine()
                idx += 1
                Dim data() As String = lineText.Split(New [Char]() {";"c})

                ' Both '.' and ',' are turned into the current culture's currency decimal
                ' separator, so CDbl reads either form.
                data(0) = data(0).Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)
                data(0) = data(0).Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)
                ' A line without ';' has no second element, so data(1) throws here and the Catch
                ' shows the message; points imported before that line stay in the working table.
                data(1) = data(1).Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)
                data(1) = data(1).Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)
                ordinaryNumber = idx
                ' The point's previous values are saved so a rejected line can be put back.
                Dim oldX As Double = m_ActualTable.X(ordinaryNumber - 1)
                Dim oldY As Double = m_ActualTable.Y(ordinaryNumber - 1)
                If Not IsNothing(data(0)) Then
                  m_ActualTable.X(ordinaryNumber - 1) = CDbl(data(0))
                  Dim sValue As String = CUtils.GetFormattedValue(CStr(m_ActualTable.X(ordinaryNumber - 1)), m_DisplayLevelFormat)
                  CUtils.SetDecimalSeparator(sValue)
                  fgTable.Item(ordinaryNumber, 1) = CDbl(sValue)
                End If
                If Not IsNothing(data(1)) Then
                  m_ActualTable.Y(ordinaryNumber - 1) = CDbl(data(1))
                  Dim sValue As String = CUtils.GetFormattedValue(CStr(m_ActualTable.Y(ordinaryNumber - 1)), m_DisplayVolumeFormat)
                  CUtils.SetDecimalSeparator(sValue)
                  fgTable.Item(ordinaryNumber, 2) = CDbl(sValue)
                End If
                ' Imported points must be non-negative and non-decreasing in both columns. The
                ' first line that breaks this is discarded and the import stops, keeping the earlier
                ' lines.
                If idx > 1 Then
                  If m_ActualTable.Y(ordinaryNumber - 1) < m_ActualTable.Y(ordinaryNumber - 2) Or m_ActualTable.Y(ordinaryNumber - 1) < 0 Then
                    fgTable.Item(idx, 2) = Nothing
                    fgTable.Item(idx, 1) = Nothing
                    m_ActualTable.X(ordinaryNumber - 1) = oldX
                    m_ActualTable.Y(ordinaryNumber - 1) = oldY
                    ' UpdateGUI redraws from the working table, so the restored previous point
                    ' reappears in that row.
                    Me.UpdateGUI()
                    Exit Sub
                  End If
                  If m_ActualTable.X(ordinaryNumber - 1) < m_ActualTable.X(ordinaryNumber - 2) Or m_ActualTable.X(ordinaryNumber - 1) < 0 Then
                    fgTable.Item(idx, 1) = Nothing
                    fgTable.Item(idx, 2) = Nothing
                    m_ActualTable.X(ordinaryNumber - 1) = oldX
                    m_ActualTable.Y(ordinaryNumber - 1) = oldY
                    Me.UpdateGUI()
                    Exit Sub
                  End If
                End If

                'correct table size
                If idx = m_ActualTable.TableSize + 1 Then
                  ' The table grows only when the line lands on the row right after the last point
                  ' and both its cells were filled; lines that overwrite existing points leave the
                  ' size alone, so a file shorter than the table keeps the later old points.
                  If Not IsNothing(fgTable.Item(idx, 1)) And Not IsNothing(fgTable.Item(idx, 2)) Then
                    m_ActualTable.TableSize = idx
                  End If
                End If
                'set the increasing flag
                If m_ActualTable.TableSize = 2 Then

                  ' With exactly two points, the direction is taken from the grid volumes of rows
                  ' 1 and 2, as in fgTable_AfterEdit.
                  If CDbl(fgTable.Item(1, 2)) < CDbl(fgTable.Item(2, 2)) Then
                    m_ActualTable.IncreasingType = True
                  Else
                    m_ActualTable.IncreasingType = False
                  End If
                End If
                'draw chart
                UploadTableToChart()
                'update the grid
                Me.UpdateGUI()
              End While
              fileStreamReader.Close()
            End If
          End If
          fs.Close()
        End If
      Catch ex As Exception
        AppEnvironment.ShowMessage(ex.Message, Translator.GetEntry("Ctrl_ExportImport"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
      Finally
        If Not fs Is Nothing Then fs.Close()
      End Try
    Else
      AppEnvironment.ShowMessage(Translator.GetEntry("msg_PrivateDialogDisabled"), Translator.GetEntry("Ctrl_ExportImport"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
    End If
  End Sub

#End Region


#Region "Handling of the flexgrid control"
  Private Sub fgTable_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles fgTable.ValidateEdit
    Dim editingStr As String
    Dim tmpFloat As Single
    Dim tmpMinFloat As Single
    Dim tmpMaxFloat As Single
    Try
      editingStr = fgTable.Editor.Text
      ' Checks a typed value before the grid takes it. Empty text clears the cell. Other text is
      ' parsed with Single.Parse in the current culture, and a parse failure ends in the Catch
      ' with the exception message. A refused value has its editor text reset to the cell's
      ' current content.
      If editingStr = "" Then
        fgTable.Item(e.Row, e.Col) = Nothing
        Exit Sub
      End If
      tmpFloat = Single.Parse(editingStr)
      If tmpFloat < 0 And e.Col = VOLUME_COLUMN_IDX Then
        m_Message = Translator.GetEntry("ConversionTable_ValueLessZero")
        AppEnvironment.ShowMessage(m_Message, "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        fgTable.Editor.Text = CStr(fgTable.Item(e.Row, e.Col))
        Exit Sub
      End If
      tmpMinFloat = System.Single.MinValue
      tmpMaxFloat = System.Single.MaxValue
      ' Bounds are strict: a value equal to a neighbour is refused. For levels, the previous row
      ' is the minimum and, when a next point exists, the next row is the maximum. Example: with
      ' levels 10, 20 and 30, editing row 2 accepts 15 but refuses 10 and 30.
      Select Case e.Col
        Case LEVEL_COLUMN_IDX
          ' level
          If e.Row > 1 Then
            tmpMinFloat = CSng(fgTable.Item(e.Row - 1, e.Col))
          End If
          If e.Row < m_ActualTable.TableSize Then
            tmpMaxFloat = CSng(fgTable.Item(e.Row + 1, e.Col))
          End If
        Case VOLUME_COLUMN_IDX
          ' volume
          If e.Row > 2 Then
            ' From row 3 on, volumes follow the table's direction: in an increasing table the
            ' previous row is the minimum and the next row the maximum, and in a decreasing table
            ' the roles swap. Example: with increasing volumes 100, 200 and 300, editing row 3 to
            ' 150 is refused because 150 <= 200.
            If m_ActualTable.IncreasingType = True Then
              tmpMinFloat = CSng(fgTable.Item(e.Row - 1, e.Col))
              If e.Row < m_ActualTable.TableSize Then
                tmpMaxFloat = CSng(fgTable.Item(e.Row + 1, e.Col))
              End If
            Else
              tmpMaxFloat = CSng(fgTable.Item(e.Row - 1, e.Col))
              If e.Row < m_ActualTable.TableSize Then
                tmpMinFloat = CSng(fgTable.Item(e.Row + 1, e.Col))
              End If
            End If
          Else
            ' Rows 1 and 2 are bounded only while an inserted row is pending or the table has more
            ' than 2 points; with 2 points or fewer these rows still define the direction, which
            ' fgTable_AfterEdit recomputes.
            If m_InsertedRow.ActiveState Or m_ActualTable.TableSize > 2 Then
              If m_ActualTable.IncreasingType = True Then
                If e.Row = 1 Then
                  tmpMaxFloat = CSng(fgTable.Item(e.Row + 1, e.Col))
                ElseIf e.Row = 2 Then
                  tmpMinFloat = CSng(fgTable.Item(e.Row - 1, e.Col))
                  If e.Row < m_ActualTable.TableSize Then
                    tmpMaxFloat = CSng(fgTable.Item(e.Row + 1, e.Col))
                  End If
                End If
              Else
                If e.Row = 1 Then
                  tmpMinFloat = CSng(fgTable.Item(e.Row + 1, e.Col))
                ElseIf e.Row = 2 Then
                  tmpMaxFloat = CSng(fgTable.Item(e.Row - 1, e.Col))
                  If e.Row < m_ActualTable.TableSize Then
                    tmpMinFloat = CSng(fgTable.Item(e.Row + 1, e.Col))
                  End If
                End If
              End If
            End If
          End If
      End Select

      ' Both checks can fire for the same value, and each message shows the bound that was
      ' crossed.
      If tmpFloat <= tmpMinFloat Then
        m_Message = Translator.GetEntry("ConversionTable_ValueIsSmall")
        AppEnvironment.ShowMessage(m_Message + CStr(tmpMinFloat), "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        fgTable.Editor.Text = CStr(fgTable.Item(e.Row, e.Col))
      End If
      If tmpFloat >= tmpMaxFloat Then
        m_Message = Translator.GetEntry("ConversionTable_ValueIsLarge")
        AppEnvironment.ShowMessage(m_Message + CStr(tmpMaxFloat), "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        fgTable.Editor.Text = CStr(fgTable.Item(e.Row, e.Col))
      End If
    Catch ex As Exception
      AppEnvironment.ShowMessage(ex.Message, "Function: fgTable_ValidateEdit", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try

  End Sub

  Private Sub fgTable_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgTable.AfterEdit
    Dim sValue As String
    Dim iRow As Integer
    Dim iCol As Integer

    ' Copies the committed cell into the working table (grid row r is point r - 1), then rewrites
    ' the cell with the value rounded through the display format. If the cell was cleared, the
    ' table keeps the point's previous value.
    iRow = e.Row
    iCol = e.Col
    If IsNothing(fgTable.Item(iRow, iCol)) = False Then
      If iCol = LEVEL_COLUMN_IDX Then
        m_ActualTable.X(iRow - 1) = CDbl(fgTable.Item(iRow, iCol))
        sValue = CUtils.GetFormattedValue(CStr(m_ActualTable.X(iRow - 1)), m_DisplayLevelFormat)
      ElseIf iCol = VOLUME_COLUMN_IDX Then
        m_ActualTable.Y(iRow - 1) = CDbl(fgTable.Item(iRow, iCol))
        sValue = CUtils.GetFormattedValue(CStr(m_ActualTable.Y(iRow - 1)), m_DisplayVolumeFormat)
      End If

      CUtils.SetDecimalSeparator(sValue)
      fgTable.Item(iRow, iCol) = CDbl(sValue)
    End If

    ' Filling both cells of the row just below the last point appends that point to the table.
    If e.Row = m_ActualTable.TableSize + 1 Then
      If Not IsNothing(fgTable.Item(e.Row, LEVEL_COLUMN_IDX)) And Not IsNothing(fgTable.Item(e.Row, VOLUME_COLUMN_IDX)) Then
        m_ActualTable.TableSize = e.Row
      End If
    End If

    ' With exactly two points the direction is recomputed from the grid, so the first two volumes
    ' decide the direction enforced on later rows.
    If m_ActualTable.TableSize = 2 Then
      If CDbl(fgTable.Item(1, VOLUME_COLUMN_IDX)) < CDbl(fgTable.Item(2, VOLUME_COLUMN_IDX)) Then
        m_ActualTable.IncreasingType = True
      Else
        m_ActualTable.IncreasingType = False
      End If
    End If
  End Sub

  ' make selection exactly in cell after empty line
  Private Sub PreventWrongSelection()
    Dim iResult As Integer
    Dim i As Integer
    Dim iEmptyOrdNum As Integer

    ' Finds the first point row with an empty cell, checking the level before the volume, and i
    ' then names that row. If one exists, any selection elsewhere brings a message and a move to
    ' that cell. Otherwise the selection may not go below the first row after the table: it is
    ' moved to that row, keeping its column, or to the level column when column 0 was chosen.
    ' Example: with 4 filled points, a click on row 7, column 2 moves to row 5, column 2.
    iResult = 0
    iEmptyOrdNum = m_ActualTable.TableSize + 1
    For i = 1 To m_ActualTable.TableSize
      If IsNothing(fgTable.Item(i, LEVEL_COLUMN_IDX)) Then
        iResult = LEVEL_COLUMN_IDX
        Exit For
      ElseIf IsNothing(fgTable.Item(i, VOLUME_COLUMN_IDX)) Then
        iResult = VOLUME_COLUMN_IDX
        Exit For
      End If
    Next

    If iResult <> 0 Then
      ' there is empty line and user is trying to move to another cell
      If fgTable.Row <> i Or fgTable.Col <> iResult Then
        AppEnvironment.ShowMessage(Translator.GetEntry("ConversionTable_PleaseFillCells"), "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        fgTable.Select(i, iResult)
      End If
    Else
      ' everything is filled
      If fgTable.Row > iEmptyOrdNum Then
        If fgTable.Col = 0 Then
          fgTable.Select(iEmptyOrdNum, LEVEL_COLUMN_IDX)
        Else
          fgTable.Select(iEmptyOrdNum, fgTable.Col)
        End If
      End If
    End If
  End Sub

  Private Sub fgTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgTable.Click, fgTable.DoubleClick
    ' Click, double-click and mouse-down all apply the same selection rules.
    PreventWrongSelection()
  End Sub

  Private Sub fgTable_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fgTable.MouseDown
    PreventWrongSelection()
  End Sub

  Private Sub fgTable_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgTable.AfterRowColChange
    ' While an inserted row is pending, moving to another row with either of its cells empty shows
    ' a message and returns to its level cell; once both cells are filled, the pending state ends.
    If m_InsertedRow.ActiveState Then
      If m_InsertedRow.Row <> fgTable.Row Then
        If IsNothing(fgTable.Item(m_InsertedRow.Row, LEVEL_COLUMN_IDX)) Or IsNothing(fgTable.Item(m_InsertedRow.Row, VOLUME_COLUMN_IDX)) Then
          AppEnvironment.ShowMessage(Translator.GetEntry("ConversionTable_PleaseFillCells"), "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
          fgTable.Select(m_InsertedRow.Row, LEVEL_COLUMN_IDX)
        Else
          m_InsertedRow.ActiveState = False
        End If
      End If
    End If
    ' The chart and button states are refreshed on every selection change, which picks up values
    ' committed by fgTable_AfterEdit.
    UpdateChart()
  End Sub

#End Region
#End Region
End Class
