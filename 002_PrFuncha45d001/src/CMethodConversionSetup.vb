' Builds a conversion table of up to 30 rows that maps a level to a volume, mass, flow or level
' value. The table is either computed from tank or flume geometry or edited by hand in a grid, and
' is then written back into the method's argument array. The constructor creates step parameter
' controls bound to fixed argument indices and loads the stored table into a baseline and a
' working copy. StateChanged moves m_ActualState through the unit, geometry and table steps and
' runs a calculator on entering the table step. UpdateGUI redraws whatever step is current, and
' UpdateUnits rescales geometry and tables when a unit changes.
Option Explicit On 

Imports IKS.DTM.PrivateFunctions
Imports JALDETO
Imports PrFunc_ha45d001.LibTypesPublic

Partial Friend Class CMethodConversionSetup
    Inherits GUI.CJaldetoAuxGUIMethod

    '============================================================================================================
    ' CJaldetoGUIMethod Class
    '============================================================================================================
    Private Structure T_INSERTED_ROW
        ''' <summary>
        ''' Marks a row the user is filling in. While it is set, fgTable_AfterRowColChange sends the
        ''' selection back to grid row Row until both its level and second-column cells hold values.
        ''' fgTable_ValidateEdit also checks the neighbours of rows 1 and 2 while it is set, even
        ''' when the table has only two rows. Row is a grid row number, so it matches table index
        ''' Row - 1.
        ''' </summary>
        Dim ActiveState As Boolean
        Dim Row As Integer
        Dim ActiveColumn As Integer
    End Structure
    ''' <summary>
    ''' Chosen in StateChanged from the unit picked on the unit-selection step. Back from the table
    ''' step uses it to return to the step the table came from.
    ''' </summary>
    Private Enum eConversionType
        VolumeType
        FlowType
        LinearType
    End Enum
    ''' <summary>
    ''' Builds the wizard page from the argument array. The order matters: the dictionary is
    ''' registered before any GetEntry call, and both tables are read from a_args before UpdateGUI
    ''' draws the start page. Both tables come from the same arguments, so m_InitialTable starts
    ''' identical to m_ActualTable.
    ''' </summary>
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        ' Caption for error message boxes: the form's ToString followed by the name of the running
        ' method, here New.
        m_Caption = ToString() + "." + System.Reflection.MethodInfo.GetCurrentMethod().Name
        ' Indices 0 to NUMBER_OF_STEP give one T_StateInfo slot per state constant. Each slot
        ' starts with Prm = Nothing until AddParameterToStateInfo fills it.
        ReDim m_ActualStateInfo(NUMBER_OF_STEP)
        ' Slice counts for the midpoint-rule integrals: endCapIntegral cuts each end cap into 400
        ' slices, and cylinderIntegral uses 100 for a tilted tank. More slices cost proportionally
        ' more work for every table row.
        endCapIntegrationSteps = 400
        cylinderIntegrationSteps = 100

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SepPanel.BackColor = GUI.CJaldetoStyleGuideColors.COLOR_JALDETO_NAVIGATION
        ' Under the HMI style guide the separator panel uses the system ControlDark colour instead
        ' of the navigation colour.
        If GUI.CStyleGuideInfo.GetCurrentStyleGuide(Me.AppEnvironment.AppPath) = GUI.eStyleGuide.Hmi Then
            Me.SepPanel.BackColor = SystemColors.ControlDark
        End If

        Me.ctlInfoPage.TextOnly = True

        With Me.fgTable
            ' One grid row per possible table entry below the fixed rows. Grid row r shows table
            ' index r - 1, so row 1 holds X(0) and Y(0).
            .Rows.Count = MAX_TABLE_SIZE + .Rows.Fixed
            .Cols.Item(0).StyleDisplay.BackColor = Color.LightGray
            Dim i As Integer
            ' Column 0 is a grey row-number column numbered 1 to 30; UpdateFlexGrid renumbers it
            ' on every redraw.
            For i = 1 To MAX_TABLE_SIZE
                Me.fgTable.Item(i, 0) = i
            Next i
        End With
        ' Export, grid and chart stay hidden until UpdateGUI reaches the conversion-table step.
        Me.Export.Visible = False
        Me.fgTable.Visible = False
        Me.C1Chart1.Visible = False

        ' Registers the private dictionary before SetLanguage and the GetEntry calls below, so
        ' their keys resolve to translated text.
        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")

        ' Both choice lists share the same spot at the top left; each state in UpdateGUI shows at
        ' most one of them.
        Me.FlumeType.Visible = False
        Me.FlumeType.Items.Clear()
        Me.FlumeType.Left = 0
        Me.FlumeType.Top = TOP_FOR_CHOICE_PARAMETER

        Me.TankShape.Visible = False
        Me.TankShape.Items.Clear()
        Me.TankShape.Left = 0
        Me.TankShape.Top = TOP_FOR_CHOICE_PARAMETER

        ' The tank-shape arrows sit either side of the separator panel's current left edge.
        ' AddParameterToStateInfo later moves that panel to the right of the parameter controls,
        ' but the arrows keep the position taken here.
        Me.TankShapeSelectorNext.Left = Me.SepPanel.Left
        Me.TankShapeSelectorNext.Top = TOP_FOR_CHOICE_PARAMETER
        Me.TankShapeSelectorBack.Left = Me.SepPanel.Left - (Me.TankShapeSelectorBack.Width + 10)
        Me.TankShapeSelectorBack.Top = TOP_FOR_CHOICE_PARAMETER


        ' Runs before InitStatesInfo, while every step slot still has Prm = Nothing. The parameter
        ' loop skips all slots and the level and volume texts are loaded. The column-caption lines
        ' then throw on the missing parameter and SetLanguage's Try swallows the exception, so its
        ' closing UpdateGUI is not reached here. UpdateFlexGrid sets those captions later.
        SetLanguage(a_env.Language)

        Dim Trns As GUI.CJaldetoPrivateGUITranslator = Me.Translator

        ' Item order is the flume index used elsewhere: UpdateGUI and CalculateFlowConversionTable
        ' branch on SelectedIndex 0, the rectangular Venturi, through 5, the Parshall flume.
        ' Inserting or reordering entries shifts every flume's parameters and formula.
        FlumeType.Items.Add(Trns.GetEntry("Flume_VenturiRectangular"))
        FlumeType.Items.Add(Trns.GetEntry("Flume_VenturiTrapeze"))
        FlumeType.Items.Add(Trns.GetEntry("Flume_VenturiU"))
        FlumeType.Items.Add(Trns.GetEntry("Flume_Vnotch"))
        FlumeType.Items.Add(Trns.GetEntry("Flume_RectangularNotch"))
        FlumeType.Items.Add(Trns.GetEntry("Flume_Parshall"))

        ' The tank-shape order, 0 to 9, is likewise the index that UpdateGUI,
        ' TankShape_SelectedIndexChanged and CalculateVolumeConversionTable switch on. The
        ' selector arrows wrap over Items.Count.
        TankShape.Items.Add(Trns.GetEntry("V1_Cylindrical_Horizontal"))
        TankShape.Items.Add(Trns.GetEntry("V2_Cylindrical_Horizontal_Ellipsoidal_Ellipsoidal"))
        TankShape.Items.Add(Trns.GetEntry("V3_Cylindrical_Horizontal_Hemispherical_Hemispherical"))
        TankShape.Items.Add(Trns.GetEntry("V4_Cylindrical_Vertical"))
        TankShape.Items.Add(Trns.GetEntry("V5_Cylindrical_Vertical_Ellipsoidal_Ellipsoidal"))
        TankShape.Items.Add(Trns.GetEntry("V6_Cylindrical_Vertical_Spherical_Spherical"))
        TankShape.Items.Add(Trns.GetEntry("V7_Spherical"))
        TankShape.Items.Add(Trns.GetEntry("V8_Rectangular_Vertical_Flat_Flat"))
        TankShape.Items.Add(Trns.GetEntry("V9_Rectangular_Vertical_Flat_Conical"))
        TankShape.Items.Add(Trns.GetEntry("V10_Rectangular_Vertical_Flat_Slant"))

        Trns = Nothing


        ' Both calls read the same stored table. m_InitialTable stays the loaded baseline, which
        ' only UpdateUnits rescales, while m_ActualTable is the working copy that grid edits and
        ' the calculators overwrite.
        CreateTable(m_InitialTable, a_args, a_env)
        CreateTable(m_ActualTable, a_args, a_env)

        ' Creates the parameter controls of each step. The argument indices chosen there fix the
        ' Prm positions that UpdateGUI, UpdateUnits and the calculators address by number.
        InitStatesInfo(a_args, a_env)

        ' m_ActualState is still 0 here, so UpdateGUI draws the start page with Next enabled and
        ' no table shown.
        m_DoNotExecuteSetupAnyMore = False
        m_ConversionType = eConversionType.VolumeType

        UpdateGUI(True)


    End Sub
    ''' <summary>
    ''' Parameterless constructor. It creates no parameters and loads no table, so every step slot
    ''' keeps Prm = Nothing and both tables stay empty.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Caption is the declaring type's name followed by the name of this method.
        m_Caption = System.Reflection.MethodInfo.GetCurrentMethod().ReflectedType.ToString + "." + System.Reflection.MethodInfo.GetCurrentMethod().Name
        ReDim m_ActualStateInfo(NUMBER_OF_STEP)
        endCapIntegrationSteps = 400
        cylinderIntegrationSteps = 100

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    '============================================================================================================
    '  Member variables, constants, ... 
    '============================================================================================================

    'IKS GUI  Member variables
    '---------------------------------
    Private m_Caption As String
    ''' <summary>
    ''' Text of the message most recently shown by the chart, table-creation or grid-validation
    ''' code.
    ''' </summary>
    Private m_Message As String

    ' >>> Specific member for this method
    '------------------------------------
    Private Structure T_StateInfo
        ''' <summary>
        ''' Parameter controls of one step, in the order AddParameterToStateInfo added them.
        ''' UpdateGUI, UpdateUnits and the calculators refer to them by that position, so Prm(0) is
        ''' the first argument index registered for the step.
        ''' </summary>
        Dim Prm() As CParameter
    End Structure
    ''' <summary>
    ''' One conversion table. X holds levels and Y the second column. CreateTable sizes both arrays
    ''' to indices 0 to MAX_TABLE_SIZE, one more than the largest TableSize, and TableSize counts
    ''' the rows in use from index 0. IncreasingType records whether Y rises from the first row to
    ''' the second; fgTable_ValidateEdit uses it to decide the order the second column must keep.
    ''' </summary>
    Private Structure T_TABLE
        Dim TableSize As Integer
        Dim IncreasingType As Boolean
        Dim X() As Double
        Dim Y() As Double
    End Structure
    ''' <summary>
    ''' Positions of the header entries at the front of FunctionArguments. Table values follow the
    ''' header: X(i) is stored at TABLE_HEADER_SIZE + i and Y(i) at TABLE_HEADER_SIZE +
    ''' MAX_TABLE_SIZE + i. With 11 header entries and 30 rows, levels occupy arguments 11 to 40 and
    ''' the second column 41 to 70.
    ''' </summary>
    Private Enum eConversionTableHeader
        LengthUnit = 0                      ' I2
        LengthUnitTable = 1
        PreviousLengthUnit = 2 ' I2
        DisplayLengthFormat = 3 ' string
        VolumeUnit = 4 ' I2
        VolumeUnitTable = 5
        PreviousVolumeUnit = 6 ' I2
        DisplayVolumeFormat = 7 ' string
        TableSize = 8 'I2
        ConvUnitOnHMI = 9
        ConvUnitHmiCode = 10
    End Enum

    ''' <summary>
    ''' Baseline loaded at construction and the working copy shown in the grid. IsTableModified
    ''' compares the stored arguments with the working copy over the baseline's row count.
    ''' </summary>
    Private m_InitialTable As T_TABLE
    Private m_ActualTable As T_TABLE
    Private m_InsertedRow As T_INSERTED_ROW

    'States (Unit selection --> Volume / Flow / Linear function details --> Table)

    '    step    | State
    '	_________________________________________________________________________________
    '	  INITIAL   |  0 |   STATE_INITIAL
    '	  Btn1      |  1 |   STATE_UNIT_SELECTION
    '	  Btn2     	|  2 |   STATE_VOLUME_FUNCTION
    '    Btn3      |  3 |   STATE_FLOW_FUNCTION
    '    Btn3      |  4 |   STATE_LINEAR_FUNCTION
    '	  Result   	|  5 |   STATE_CONVERSION_TABLE


    Private Const STATE_INITIAL As Integer = 0
    ''' <summary>
    ''' State numbers double as indices into m_ActualStateInfo. InitStatesInfo gives no parameters
    ''' to STATE_INITIAL or STATE_LINEAR_FUNCTION. StateChanged sends a length-unit choice on unit
    ''' selection straight to STATE_CONVERSION_TABLE.
    ''' </summary>
    Private Const STATE_UNIT_SELECTION As Integer = 1
    Private Const STATE_VOLUME_FUNCTION As Integer = 2
    Private Const STATE_FLOW_FUNCTION As Integer = 3
    Private Const STATE_LINEAR_FUNCTION As Integer = 4
    Private Const STATE_CONVERSION_TABLE As Integer = 5
    ''' <summary>
    ''' Equal to the last state, so ReDim m_ActualStateInfo(NUMBER_OF_STEP) yields six slots, 0 to
    ''' 5. A state added after STATE_CONVERSION_TABLE needs this changed as well.
    ''' </summary>
    Private Const NUMBER_OF_STEP As Integer = STATE_CONVERSION_TABLE

    
    ''' <summary>
    ''' Grid columns: 0 holds row numbers, 1 the level and 2 the second table column.
    ''' fgTable_ValidateEdit and UploadTableToChart also use the literals 1 and 2 for these columns.
    ''' </summary>
    Private Const LEVEL_COLUMN_IDX As Integer = 1
    Private Const VOLUME_COLUMN_IDX As Integer = 2

    ''' <summary>
    ''' Positions in the unit-selection and table-step Prm arrays, both built from arguments 0, 4
    ''' and 9 in that order: the length unit, the second-column unit, and the free unit text read by
    ''' GetVolumeUnitText.
    ''' </summary>
    Private Const PRM_LEN_UNIT_IDX As Integer = 0
    Private Const PRM_VOL_UNIT_IDX As Integer = 1
    Private Const PRM_FREE_UNIT_IDX As Integer = 2

    Private Const PRM_TABLE_SIZE_IDX As Integer = 2

    ''' <summary>
    ''' Pixel layout: the choice lists and selector arrows sit 50 pixels from the top, while
    ''' AddParameterToStateInfo starts stacking parameter controls at 103.
    ''' </summary>
    Private Const TOP_FOR_CHOICE_PARAMETER As Integer = 50
    Private Const TOP_FOR_FLEX_GRID As Integer = 152
    Private Const BOTTOM_OFFSET_FOR_FLEX_GRID As Integer = 20
    ''' <summary>
    ''' Eleven header arguments precede the table values. Thirty rows is both the grid size and the
    ''' row count every calculator produces.
    ''' </summary>
    Private Const TABLE_HEADER_SIZE As Integer = 11
    Private Const MAX_TABLE_SIZE As Integer = 30

    ''' <summary>
    ''' Multiplying degrees by radian gives radians, and radians by degree gives degrees; setValues
    ''' uses the first to convert the tilt angle.
    ''' </summary>
    Private Const radian As Double = Math.PI / 180
    Private Const degree As Double = 180 / Math.PI

    ''' <summary>
    ''' Bit flags that performIntegral tests with And. performFullIntegral passes 1 + 2 + 4 = 7 to
    ''' integrate the left cap, the cylinder and the right cap together.
    ''' </summary>
    Private Const LEFTELLIPSE As Integer = &H1
    Private Const CYLINDER As Integer = &H2
    Private Const RIGHTELLIPSE As Integer = &H4

    ''' <summary>
    ''' End-cap shapes understood by endCapVolume, endCapArea2, endCapIntegral and
    ''' computeHalfHeight. endCapVolume and endCapArea2 return NaN for any other value.
    ''' </summary>
    Private Const ELLIPSEMODE As Integer = 0
    Private Const CONICMODE As Integer = 1
    Private Const SPHEREMODE As Integer = 2


    ''' <summary>
    ''' One entry per state, indexed by the STATE_ constants. m_ActualState is the index of the step
    ''' currently shown.
    ''' </summary>
    Private m_ActualStateInfo() As T_StateInfo
    Private m_ActualState As Integer

    ''' <summary>
    ''' Parameter that last raised ValueChanged. UpdateGUI refreshes it with a_UseValueDB = False,
    ''' unlike the other parameters, and gives it the focus again. StateChanged clears it so that a
    ''' step change refreshes every parameter alike.
    ''' </summary>
    Private m_SrcRaiseUpdate As CParameter

    ''' <summary>
    ''' Set when Next is pressed on the table step. While it is True the start page disables Cancel,
    ''' Back and Next. WriteOperationFinishedWithError clears it so the wizard can run again.
    ''' </summary>
    Private m_DoNotExecuteSetupAnyMore As Boolean

    ''' <summary>
    ''' Set by AddToSummaryInfo when a listed parameter reports PrmModified, and cleared by
    ''' InitSummaryInfo.
    ''' </summary>
    Private m_ParameterFromSummaryChanged As Boolean


    ''' <summary>
    ''' Format strings taken from arguments 3 and 7 whenever UpdateGUI shows a geometry or table
    ''' step. Every level and second-column value is rounded through them before it reaches the
    ''' grid.
    ''' </summary>
    Private m_DisplayLevelFormat As String
    Private m_DisplayVolumeFormat As String

    ''' <summary>
    ''' Column captions. StateChanged switches the second one to the flow, level, mass or volume
    ''' entry according to the chosen unit.
    ''' </summary>
    Private m_LevelText As String
    Private m_VolumeText As String


    ''' <summary>
    ''' Records which calculation path the wizard took from unit selection; Back on the table step
    ''' returns to the matching step.
    ''' </summary>
    Private m_ConversionType As eConversionType

    ' Tank geometry used by the volume integration
    Private g_rL As Double
    ''' <summary>
    ''' Geometry shared by setValues and the integration functions, in metres along the tank axis.
    ''' g_R is the cylinder radius, g_L the cylinder length and halfCylinder half of it, and g_rL
    ''' and g_rR are the cap depths. The MajorSphereRadius fields are the sphere radii of spherical
    ''' caps. setValues must run before performFullIntegral, because the integrals read only these
    ''' fields.
    ''' </summary>
    Private g_rR As Double
    Private g_R As Double
    Private g_L As Double
    Private halfCylinder As Double
    ''' <summary>
    ''' Tilt of the axis from horizontal. CalculateVolumeConversionTable passes 0 for horizontal
    ''' shapes and 90 for vertical ones. g_sa, g_ca and g_ta hold its sine, cosine and tangent.
    ''' </summary>
    Private angleDegrees As Double
    Private g_sa As Double
    Private g_ca As Double
    Private g_ta As Double
    ''' <summary>
    ''' Heights on the left and right of the axis centre, computed by computeHalfHeight; their sum
    ''' is maxHeight. performFullIntegral subtracts leftTankHeight from the level so that level 0 is
    ''' the tank bottom.
    ''' </summary>
    Private leftTankHeight As Double
    Private rightTankHeight As Double
    Private leftMajorSphereRadius As Double
    Private rightMajorSphereRadius As Double
    Private maxHeight As Double
    Private maxExtent As Double
    Private angleRadians As Double
    Private leftEndCapMode As Integer
    Private rightEndCapMode As Integer
    ''' <summary>
    ''' Slice counts for the numeric integrals, set by both constructors.
    ''' </summary>
    Private endCapIntegrationSteps As Integer
    Private cylinderIntegrationSteps As Integer

    '============================================================================================================
    '  Methods 
    '============================================================================================================

    '------------------------------------------------------------------------------------------------------------
    '  Close
    '------------------------------------------------------------------------------------------------------------
    '
    '   Parameter : None
    '
    '   Returnvalue : None
    '
    '------------------------------------------------------------------------------------------------------------

    Public Overrides Function Close() As Boolean
        ' Closing is refused while the wizard is past the start page: the user is told the method
        ' is in progress and False is returned.
        If m_ActualState <> STATE_INITIAL Then
            Dim Trns As GUI.CJaldetoPrivateGUITranslator = Me.Translator
            AppEnvironment.ShowMessage(Trns.GetEntry("msg_MethodInProgress"), Trns.GetEntry(ToString()), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Trns = Nothing
            Return False
        Else
            Try
                Dim RmInfo As T_StateInfo
                Dim Prm As CParameter
                ' Detaches ValueChangedByUser from every parameter before disposal, so no
                ' parameter calls back into a disposed form. A failure here is ignored and the
                ' close continues.
                For Each RmInfo In m_ActualStateInfo
                    If (Not RmInfo.Prm Is Nothing) Then
                        For Each Prm In RmInfo.Prm
                            RemoveHandler Prm.ValueChanged, AddressOf ValueChangedByUser
                        Next
                    End If

                Next
            Catch ex As Exception

            End Try
            ' Disposes the form's resources before the base class finishes the close.
            Me.Dispose(True)
            Return MyBase.Close()
        End If
    End Function

    ''' <summary>
    ''' Re-translates each step's parameters, the column texts and the row-number caption, then
    ''' redraws the current step. Any exception ends the method silently, leaving the remaining
    ''' steps unrun.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Try
            MyBase.SetLanguage(a_lng)

            Dim RmInfo As T_StateInfo

            If Not (Me.m_ActualStateInfo Is Nothing) Then
                Dim Prm As CParameter
                For Each RmInfo In Me.m_ActualStateInfo
                    If (Not RmInfo.Prm Is Nothing) Then
                        For Each Prm In RmInfo.Prm
                            Prm.SetLanguage(FunctionArguments, a_lng)
                        Next
                    End If
                Next
            End If

            If Not (Me.m_ActualStateInfo Is Nothing) Then
                Dim Trns As GUI.CJaldetoPrivateGUITranslator = Me.Translator
                m_LevelText = Trns.GetEntry("ConversionTable_Level")
                m_VolumeText = Trns.GetEntry("ConversionTable_Volume")
                Me.fgTable.Cols.Item(0).Caption = Trns.GetEntry("ConversionTable_Num")
                Trns = Nothing
            End If

            ' Caption is the level text, four spaces, and the length parameter's display text in
            ' square brackets.
            Me.fgTable.Cols.Item(LEVEL_COLUMN_IDX).Caption = m_LevelText + "    [" + m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_LEN_UNIT_IDX).ValueAsText + "]"
            Me.fgTable.Cols.Item(VOLUME_COLUMN_IDX).Caption = m_VolumeText + "    [" + m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_VOL_UNIT_IDX).ValueAsText + "]"

            UpdateGUI(True)
        Catch e As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies the working table into the grid. Each value is formatted with its display format, its
    ''' decimal separator normalised, and parsed back with CDbl, so the grid holds the rounded
    ''' number rather than the full-precision one. NaN entries, such as a row opened by
    ''' InsertRowToTable, become empty cells.
    ''' </summary>
    Private Sub UpdateFlexGrid()
        Me.fgTable.Cols.Item(LEVEL_COLUMN_IDX).Caption = m_LevelText + "    [" + m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_LEN_UNIT_IDX).ValueAsText + "]"
        ' The second-column caption goes through GetVolumeUnitText, so a free unit text can
        ' replace the unit's display text.
        Me.fgTable.Cols.Item(VOLUME_COLUMN_IDX).Caption = m_VolumeText + "    [" + GetVolumeUnitText() + "]"

        Dim NewText As String
        Dim RowIdx As Integer
        With fgTable
            For RowIdx = 0 To m_ActualTable.TableSize - 1
                .Item(RowIdx + 1, 0) = RowIdx + 1
                If (Double.IsNaN(Me.m_ActualTable.X(RowIdx))) Then
                    .Item(RowIdx + 1, LEVEL_COLUMN_IDX) = Nothing
                Else
                    NewText = Functions.CUtils.GetFormattedValue(Me.m_ActualTable.X(RowIdx), Me.m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(NewText)
                    .Item(RowIdx + 1, LEVEL_COLUMN_IDX) = CDbl(NewText)
                End If
                If (Double.IsNaN(Me.m_ActualTable.Y(RowIdx))) Then
                    .Item(RowIdx + 1, VOLUME_COLUMN_IDX) = Nothing
                Else
                    NewText = Functions.CUtils.GetFormattedValue(Me.m_ActualTable.Y(RowIdx), Me.m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(NewText)
                    .Item(RowIdx + 1, VOLUME_COLUMN_IDX) = CDbl(NewText)
                End If
            Next
            ' Grid rows from TableSize + 1 onward lie past the table. They are renumbered and
            ' blanked so that rows left over from a longer table disappear.
            For RowIdx = Me.m_ActualTable.TableSize + 1 To .Rows.Count - 1
                .Item(RowIdx, 0) = RowIdx
                .Item(RowIdx, LEVEL_COLUMN_IDX) = Nothing
                .Item(RowIdx, VOLUME_COLUMN_IDX) = Nothing
            Next
        End With

    End Sub

    ''' <summary>
    ''' Shows the chart only when the table has two or more rows; the axis titles repeat the grid
    ''' captions. A chart error shows a translated message instead of propagating.
    ''' </summary>
    Private Sub UpdateChart()
        With Me.C1Chart1
            Try
                If Me.m_ActualTable.TableSize < 2 Then
                    .Visible = False
                Else
                    .ChartArea.AxisX.Text = Me.m_LevelText + "    [" + Me.m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_LEN_UNIT_IDX).ValueAsText + "]"
                    .ChartArea.AxisY.Text = Me.m_VolumeText + "    [" + GetVolumeUnitText() + "]"
                    UploadTableToChart()
                    .Visible = True
                End If

            Catch ex As Exception
                m_Message = Translator.GetEntry("ConversionTable_UpdateChartException")
                AppEnvironment.ShowMessage(m_Message, m_Caption, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

            End Try

        End With
    End Sub

    ''' <summary>
    ''' Feeds the first chart series from the grid cells, not from m_ActualTable, so the chart plots
    ''' the rounded values the grid shows; empty cells become NaN. One buffer of TableSize elements
    ''' is filled for X and then again for Y, and a TableSize of 0 gives an empty buffer.
    ''' </summary>
    Private Sub UploadTableToChart()

        Dim ChartData(m_ActualTable.TableSize - 1) As Double
        Dim Ser As C1.Win.C1Chart.ChartDataSeries
        Ser = Me.C1Chart1.ChartGroups(0).ChartData.SeriesList(0)

        Dim i As Integer

        For i = 0 To Me.m_ActualTable.TableSize - 1
            If Not IsNothing(Me.fgTable.Item(i + 1, 1)) Then
                ChartData(i) = CDbl(Me.fgTable.Item(i + 1, 1))
            Else
                ChartData(i) = Double.NaN
            End If
        Next

        Ser.X.CopyDataIn(ChartData)

        For i = 0 To Me.m_ActualTable.TableSize - 1
            If Not IsNothing(Me.fgTable.Item(i + 1, 2)) Then
                ChartData(i) = CDbl(Me.fgTable.Item(i + 1, 2))
            Else
                ChartData(i) = Double.NaN
            End If
        Next

        Ser.Y.CopyDataIn(ChartData)
    End Sub

    ''' <summary>
    ''' Rescales stored values after the user picks a new length or second-column unit. For a length
    ''' unit, one conversion call first handles the geometry parameters and arguments 104 to 118.
    ''' Then, for either unit, the matching column of the working table is converted, and also the
    ''' baseline's column when the baseline has at least two rows. Each call gets slots 0 to 2 for
    ''' the unit table, current unit and previous unit, followed by the values.
    ''' </summary>
    Private Sub UpdateUnits(ByVal a_unit As eConversionTableHeader)

        Dim ActualDoubles() As Double
        Dim StartIndex As Integer
        Dim args() As IFunctionArgument
        Dim idx As Integer
        Dim InitialDoubles() As Double
        Dim Len_Unit_Hart As Integer, TableSize As Integer, Len_Unit_Hmi As Integer
        Dim Arg As IFunctionArgument
        Dim Len_Unit_Table As Integer

        Try
            If a_unit = eConversionTableHeader.LengthUnit Then

                Len_Unit_Table = eConversionTableHeader.LengthUnitTable
                Len_Unit_Hart = eConversionTableHeader.LengthUnit
                Len_Unit_Hmi = eConversionTableHeader.PreviousLengthUnit

                ' TableSize here holds the previous-unit code, not a row count. It is read before
                ' any conversion so the table calls below can reset slot 2 to it.
                TableSize = FunctionArguments(Len_Unit_Hmi).IntValue

                ReDim args(30)
                args(0) = FunctionArguments(Len_Unit_Table)
                args(1) = FunctionArguments(Len_Unit_Hart)           ' CurrentUnit
                args(2) = FunctionArguments(Len_Unit_Hmi)

                ' Each geometry argument is first loaded with its control's current Value, so the
                ' value the user sees is the one converted. The flow parameters at 72, 74, 78, 80
                ' and 82 and all eight volume parameters fill slots 3 to 15.
                Arg = FunctionArguments(72)
                Arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value)
                args(3) = Arg
                Arg = FunctionArguments(74)
                Arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Value)
                args(4) = Arg
                Arg = FunctionArguments(78)
                Arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Value)
                args(5) = Arg
                Arg = FunctionArguments(80)
                Arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Value)
                args(6) = Arg
                Arg = FunctionArguments(82)
                Arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Value)
                args(7) = Arg


                Arg = FunctionArguments(88)
                Arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Value)
                args(8) = Arg
                Arg = FunctionArguments(90)
                Arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(1).Value)
                args(9) = Arg
                Arg = FunctionArguments(92)
                Arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(2).Value)
                args(10) = Arg
                Arg = FunctionArguments(94)
                Arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Value)
                args(11) = Arg
                Arg = FunctionArguments(96)
                Arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(4).Value)
                args(12) = Arg
                Arg = FunctionArguments(98)
                Arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(5).Value)
                args(13) = Arg
                Arg = FunctionArguments(100)
                Arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(6).Value)
                args(14) = Arg
                Arg = FunctionArguments(102)
                Arg.DoubleValue = Convert.ToDouble(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(7).Value)
                args(15) = Arg

                ' Arguments 104 to 118 are passed with their stored values in slots 16 to 30,
                ' filling the 31 slots made by ReDim args(30).
                args(16) = FunctionArguments(104)
                args(17) = FunctionArguments(105)
                args(18) = FunctionArguments(106)
                args(19) = FunctionArguments(107)
                args(20) = FunctionArguments(108)
                args(21) = FunctionArguments(109)
                args(22) = FunctionArguments(110)
                args(23) = FunctionArguments(111)
                args(24) = FunctionArguments(112)
                args(25) = FunctionArguments(113)
                args(26) = FunctionArguments(114)
                args(27) = FunctionArguments(115)
                args(28) = FunctionArguments(116)
                args(29) = FunctionArguments(117)
                args(30) = FunctionArguments(118)

                JALDETO.Conversion.CUnitConversion.DoUnitConversion(args, AppEnvironment)

            End If


            If a_unit = eConversionTableHeader.LengthUnit Then
                Len_Unit_Table = eConversionTableHeader.LengthUnitTable
                Len_Unit_Hart = eConversionTableHeader.LengthUnit
                Len_Unit_Hmi = eConversionTableHeader.PreviousLengthUnit

                ' The level column starts right after the 11 header arguments.
                StartIndex = TABLE_HEADER_SIZE
                ActualDoubles = m_ActualTable.X
                InitialDoubles = m_InitialTable.X
            Else
                Len_Unit_Table = eConversionTableHeader.VolumeUnitTable
                Len_Unit_Hart = eConversionTableHeader.VolumeUnit
                Len_Unit_Hmi = eConversionTableHeader.PreviousVolumeUnit

                ' The second column starts MAX_TABLE_SIZE later, at argument 41.
                StartIndex = TABLE_HEADER_SIZE + MAX_TABLE_SIZE
                ActualDoubles = m_ActualTable.Y
                InitialDoubles = m_InitialTable.Y

                ' Records the new second-column unit as an HMI index in the ConvUnitOnHMI header
                ' entry, mapped from the code in argument 4 by ConvertInHmiUnit. A code it does
                ' not map yields Nothing.
                FunctionArguments(eConversionTableHeader.ConvUnitOnHMI).Value = ConvertInHmiUnit(FunctionArguments(4).Value)

            End If


            ' Read before the first conversion so both tables start from the same previous unit.
            ' The length unit read it before converting the geometry above.
            If a_unit <> eConversionTableHeader.LengthUnit Then TableSize = FunctionArguments(Len_Unit_Hmi).IntValue

            ' An empty working table is skipped. Otherwise the array holds the three unit slots
            ' plus one slot per row, for example 3 + 30 = 33 entries for a full table.
            If m_ActualTable.TableSize > 0 Then
                ReDim args(3 + m_ActualTable.TableSize - 1)
                args(0) = FunctionArguments(Len_Unit_Table)
                args(1) = FunctionArguments(Len_Unit_Hart)           ' CurrentUnit
                args(2) = FunctionArguments(Len_Unit_Hmi)
                ' Resets the previous unit to the value read before any conversion, so this call
                ' and the baseline call below both convert from the same unit.
                args(2).IntValue = TableSize

                For idx = 0 To m_ActualTable.TableSize - 1
                    ' Rows are written into the table's own argument slots so the conversion
                    ' routine sees them as ordinary arguments; the results are read back from
                    ' those slots below.
                    Arg = FunctionArguments(StartIndex + idx)
                    Arg.DoubleValue = ActualDoubles(idx)
                    args(idx + 3) = Arg
                Next


                JALDETO.Conversion.CUnitConversion.DoUnitConversion(args, AppEnvironment)

                For idx = 0 To m_ActualTable.TableSize - 1
                    Arg = FunctionArguments(StartIndex + idx)
                    ActualDoubles(idx) = Arg.DoubleValue
                Next
            End If


            ' CreateTable leaves the baseline at 0 or at 2 to 30 rows, so this test skips only an
            ' empty baseline.
            If m_InitialTable.TableSize >= 2 Then
                ReDim args(3 + m_InitialTable.TableSize - 1)
                args(0) = FunctionArguments(Len_Unit_Table)
                args(1) = FunctionArguments(Len_Unit_Hart)           ' CurrentUnit
                args(2) = FunctionArguments(Len_Unit_Hmi)
                args(2).IntValue = TableSize

                For idx = 0 To m_InitialTable.TableSize - 1
                    Arg = FunctionArguments(StartIndex + idx)
                    Arg.DoubleValue = InitialDoubles(idx)
                    args(idx + 3) = Arg
                Next


                JALDETO.Conversion.CUnitConversion.DoUnitConversion(args, AppEnvironment)

                For idx = 0 To m_InitialTable.TableSize - 1
                    Arg = FunctionArguments(StartIndex + idx)
                    InitialDoubles(idx) = Arg.DoubleValue
                Next
            End If

        Catch ex As Exception

            ' Any conversion failure is reported as a warning with the exception text. Columns
            ' already read back before the failure keep their converted values.
            AppEnvironment.ShowMessage("Unit coversion error:" + ex.Message, Translator.GetEntry("Ctrl_ConversionTable"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the second-column unit's display text. When the unit code is 242, the free text held
    ''' in the third parameter is returned instead. If the code cannot be read as an integer, the
    ''' display text is kept.
    ''' </summary>
    Private Function GetVolumeUnitText() As String
        Dim VolUnit As String = m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_VOL_UNIT_IDX).ValueAsText
        Try
            If CInt(m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_VOL_UNIT_IDX).Value) = 242 Then
                VolUnit = m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(PRM_FREE_UNIT_IDX).Value
            End If
        Catch ex As Exception
        End Try
        Return VolUnit
    End Function

    ''' <summary>
    ''' Loads a table from the arguments, X(i) from index 11 + i and Y(i) from 41 + i. A stored size
    ''' outside 2 to 30, such as 1 or 31, gives TableSize 0, though the arrays are still allocated.
    ''' IncreasingType becomes True only when Y(0) &lt; Y(1); equal first values leave it as it was,
    ''' which is False for a fresh structure.
    ''' </summary>
    Private Sub CreateTable(ByRef a_Table As T_TABLE, ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)

        Try
            ' Indices 0 to 30 are one beyond the largest table, so DeleteRowFromTable can read
            ' X(TableSize) when it shifts the last row up.
            ReDim a_Table.X(MAX_TABLE_SIZE)
            ReDim a_Table.Y(MAX_TABLE_SIZE)

            Dim tbsize As Integer = a_args(eConversionTableHeader.TableSize).IntValue


            If (tbsize >= 2) And (tbsize <= MAX_TABLE_SIZE) Then
                a_Table.TableSize = tbsize

                Dim i As Integer
                For i = 0 To a_Table.TableSize - 1
                    a_Table.X(i) = a_args(i + TABLE_HEADER_SIZE).DoubleValue
                    a_Table.Y(i) = a_args(i + TABLE_HEADER_SIZE + MAX_TABLE_SIZE).DoubleValue
                Next

                If (a_Table.Y(0) < a_Table.Y(1)) Then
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
    ''' Opens an empty NaN row at a_index and shifts later rows down one. Example: with TableSize 3
    ''' and a_index 1, TableSize becomes 4, X(3) takes X(2), X(2) takes X(1), and X(1) becomes NaN.
    ''' At 30 rows the size stays 30 and the last row is dropped. An index outside the table changes
    ''' nothing, but the GUI is redrawn either way.
    ''' </summary>
    Private Sub InsertRowToTable(ByRef a_Table As T_TABLE, ByVal a_index As Integer)
        Dim i As Integer
        If (a_index >= 0) And (a_index < a_Table.TableSize) Then
            a_Table.TableSize += 1
            If a_Table.TableSize > MAX_TABLE_SIZE Then
                a_Table.TableSize = MAX_TABLE_SIZE
            End If

            For i = a_Table.TableSize - 1 To a_index + 1 Step -1
                a_Table.X(i) = a_Table.X(i - 1)
                a_Table.Y(i) = a_Table.Y(i - 1)

            Next
            a_Table.X(a_index) = Double.NaN
            a_Table.Y(a_index) = Double.NaN
        End If

        UpdateGUI(False)
    End Sub
    ''' <summary>
    ''' Removes the row at a_index by moving each later row up one, reading one slot past the last
    ''' row, then shrinks TableSize. Example: with TableSize 4 and a_index 1, X(2) moves to X(1),
    ''' X(3) to X(2) and the spare X(4) to X(3), leaving size 3. The GUI is redrawn even for an
    ''' index outside the table.
    ''' </summary>
    Private Sub DeleteRowFromTable(ByRef a_Table As T_TABLE, ByVal a_index As Integer)
        Dim i As Integer
        If (a_index >= 0) And (a_index < a_Table.TableSize) Then

            For i = a_index To a_Table.TableSize - 1
                a_Table.X(i) = a_Table.X(i + 1)
                a_Table.Y(i) = a_Table.Y(i + 1)

            Next
            a_Table.TableSize -= 1
        End If

        UpdateGUI(False)

    End Sub
    ''' <summary>
    ''' Compares the working table with the table stored in the arguments. A different row count
    ''' counts as a change, and two empty tables count as equal. Otherwise each of the baseline's
    ''' rows is compared with the stored X and Y. A NaN cell compares unequal to anything, so it
    ''' counts as modified.
    ''' </summary>
    Private Function IsTableModified() As Boolean

        If FunctionArguments(eConversionTableHeader.TableSize).IntValue <> m_ActualTable.TableSize Then
            Return True
        Else
            If ((m_ActualTable.TableSize = 0) And (FunctionArguments(eConversionTableHeader.TableSize).IntValue = 0)) Then
                Return False
            Else
                Dim i As Integer
                For i = 0 To m_InitialTable.TableSize - 1
                    If FunctionArguments(i + TABLE_HEADER_SIZE).DoubleValue <> m_ActualTable.X(i) Then
                        Return True
                    End If
                    If FunctionArguments(i + TABLE_HEADER_SIZE + MAX_TABLE_SIZE).DoubleValue <> m_ActualTable.Y(i) Then
                        Return True
                    End If

                Next

                Return False
            End If
        End If

    End Function


    ''' <summary>
    ''' Appends one parameter control to a step. Its Prm array grows by one with ReDim Preserve, and
    ''' the control is built for argument a_argIdx, added to the form and hooked to
    ''' ValueChangedByUser. Controls stack down from 103 pixels, so with a control height of 25 the
    ''' third parameter, index 2, lands at 153. Each call moves the separator panel to the new
    ''' control's right edge and the picture 30 pixels past it. Failures are swallowed.
    ''' </summary>
    Private Sub AddParameterToStateInfo(ByVal a_StateIndex As Integer, ByVal a_PrmType As eParameterType, ByVal a_argIdx As Integer, ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment, ByVal a_DisplayFormat As String)
        Try
            Dim PrmIdx As Integer
            If (m_ActualStateInfo(a_StateIndex).Prm Is Nothing) Then
                PrmIdx = 0
            Else
                PrmIdx = m_ActualStateInfo(a_StateIndex).Prm.Length
            End If

            ReDim Preserve m_ActualStateInfo(a_StateIndex).Prm(PrmIdx)

            With m_ActualStateInfo(a_StateIndex)
                .Prm(PrmIdx) = New CParameter(a_PrmType, a_argIdx, a_args, a_env, Me.Translator, a_DisplayFormat)
                Me.Controls.Add(.Prm(PrmIdx))
                .Prm(PrmIdx).Left = 0
                .Prm(PrmIdx).Top = 103 + .Prm(PrmIdx).Height * PrmIdx
                .Prm(PrmIdx).NameWidth = .Prm(PrmIdx).NameWidth
                Me.SepPanel.Left = .Prm(PrmIdx).Width
                Me.PictureBox1.Left = Me.SepPanel.Left + 30
                AddHandler .Prm(PrmIdx).ValueChanged, AddressOf ValueChangedByUser
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Registers the argument behind each step's controls. Unit selection and the table step get
    ''' arguments 0, 4 and 9, matching the PRM_ constants. Flow parameters use even arguments 72 to
    ''' 86 and volume parameters 88 to 102, so flow Prm(k) is argument 72 + 2k and volume Prm(k) is
    ''' 88 + 2k. UpdateUnits relies on that mapping when it converts geometry.
    ''' </summary>
    Private Sub InitStatesInfo(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)

        AddParameterToStateInfo(STATE_UNIT_SELECTION, eParameterType.ComboBox, 0, a_args, a_env, "")
        AddParameterToStateInfo(STATE_UNIT_SELECTION, eParameterType.ComboBox, 4, a_args, a_env, "")
        AddParameterToStateInfo(STATE_UNIT_SELECTION, eParameterType.ComboBox, 9, a_args, a_env, "")


        ' The table step reuses the same three arguments, so a unit change there runs the same
        ' UpdateUnits path as on the unit page.
        AddParameterToStateInfo(STATE_CONVERSION_TABLE, eParameterType.ComboBox, 0, a_args, a_env, "")
        AddParameterToStateInfo(STATE_CONVERSION_TABLE, eParameterType.ComboBox, 4, a_args, a_env, "")
        AddParameterToStateInfo(STATE_CONVERSION_TABLE, eParameterType.ComboBox, 9, a_args, a_env, "")


        ' Positions as read by CalculateFlowConversionTable: Prm(0) maximum level, Prm(1) throat
        ' width and Prm(2) notch angle. Prm(3) and Prm(4) are read as BT and HT, or as entrance
        ' and throat height for the rectangular notch. Prm(5) is alpha_g, and Prm(6) and Prm(7)
        ' are the two canal factors of the trapezoidal flume.
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, eParameterType.Value, 72, a_args, a_env, "")
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, eParameterType.Value, 74, a_args, a_env, "")
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, eParameterType.Value, 76, a_args, a_env, "")
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, eParameterType.Value, 78, a_args, a_env, "")
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, eParameterType.Value, 80, a_args, a_env, "")
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, eParameterType.Value, 82, a_args, a_env, "")
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, eParameterType.Value, 84, a_args, a_env, "")
        AddParameterToStateInfo(STATE_FLOW_FUNCTION, eParameterType.Value, 86, a_args, a_env, "")


        ' Positions as read by CalculateVolumeConversionTable into the locals tankLength,
        ' tankWidth, tankHeight, cylinderLength, cylinderDiameter, cylinderHeight, cOneRadius and
        ' cTwoRadius. Each shape gives these its own meaning; Prm(3), for instance, serves as the
        ' diameter of the round tanks.
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, eParameterType.Value, 88, a_args, a_env, "")
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, eParameterType.Value, 90, a_args, a_env, "")
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, eParameterType.Value, 92, a_args, a_env, "")
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, eParameterType.Value, 94, a_args, a_env, "")
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, eParameterType.Value, 96, a_args, a_env, "")
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, eParameterType.Value, 98, a_args, a_env, "")
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, eParameterType.Value, 100, a_args, a_env, "")
        AddParameterToStateInfo(STATE_VOLUME_FUNCTION, eParameterType.Value, 102, a_args, a_env, "")


    End Sub

    ''' <summary>
    ''' Loads a picture from Resources\PrivateImages under the application path, with backslashes
    ''' turned into forward slashes. The old image is disposed only after the new one is assigned,
    ''' so a failed load keeps the previous image but hides the picture box.
    ''' </summary>
    Private Sub LoadImage(ByVal a_FileName As String)
        Try

            Dim curAppPath As String = Me.AppEnvironment.AppPath + "\Resources\PrivateImages\"
            Dim OldImage As System.Drawing.Image = PictureBox1.Image
            PictureBox1.Image = System.Drawing.Image.FromFile((curAppPath + a_FileName).Replace("\", "/"))
            If (OldImage IsNot Nothing) Then OldImage.Dispose()
            PictureBox1.Visible = True
        Catch ex As Exception
            PictureBox1.Visible = False
        End Try
    End Sub
    ''' <summary>
    ''' Adds one parameter to the info-page list and appends a name:value:unit; entry to
    ''' a_SetupSummary. Combo-box values appear as their list text with no unit, so such an entry
    ''' reads name:text: ; with a space in the unit field. Numeric values use the parameter's own
    ''' display format.
    ''' </summary>
    Private Sub AddToSummaryInfo(ByVal a_Prm As CParameter, ByVal a_SetupSummary As IFunctionArgument)
        If a_Prm.PrmModified = True Then
            Me.m_ParameterFromSummaryChanged = True
        End If

        If (a_Prm.ParameterType = eParameterType.ComboBox) Then
            Dim ValNameString As String = CExtraction.GetNameTextFromValueList(a_Prm.ValueList, a_Prm.Value)
            Me.ctlInfoPage.AddParameter(a_Prm.PrmName, ValNameString, "")
            a_SetupSummary.Value = a_SetupSummary.Value + a_Prm.PrmName + ":" + ValNameString + ": " + ";"
        Else
            Dim Value As String
            Value = Functions.CUtils.GetFormattedValue(a_Prm.Value, a_Prm.DisplayFormat)

            Me.ctlInfoPage.AddParameter(a_Prm.PrmName, Value, a_Prm.UnitName)
            a_SetupSummary.Value = a_SetupSummary.Value + a_Prm.PrmName + ":" + Value + ":" + a_Prm.UnitName + ";"
        End If

    End Sub
    ''' <summary>
    ''' Prepares the info page for a summary. It sets a heading, a block of blank lines and a prompt
    ''' to press Finish, adds a three-column list for parameter, value and unit, and resets
    ''' m_ParameterFromSummaryChanged. Errors leave the page as it was.
    ''' </summary>
    Private Sub InitSummaryInfo()
        Dim strFlexGridHeader() As String
        Try
            Dim Trns As GUI.CJaldetoPrivateGUITranslator = Me.Translator

            ctlInfoPage.SetText(vbCrLf + vbCrLf + "    " + Trns.GetEntry("MethodConversionSetup_SummaryInfo") + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf + "    " + Trns.GetEntry("MethodsSetup_PressFinish"))

            ReDim strFlexGridHeader(2)
            strFlexGridHeader(0) = Trns.GetEntry("txt_Parameter")
            strFlexGridHeader(1) = Trns.GetEntry("txt_Value")
            strFlexGridHeader(2) = Trns.GetEntry("txt_Unit")


            ctlInfoPage.InitListView(strFlexGridHeader)


            Trns = Nothing

            Me.m_ParameterFromSummaryChanged = False

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Redraws the page for m_ActualState. It hides the parameters of the four steps that own any,
    ''' plus the picture, info page, separator and Export. It then refreshes the current step's
    ''' parameters from the arguments and shows only the controls the current tank or flume choice
    ''' uses. a_UseValueDB goes to UpdateParameter for every parameter except the one that raised
    ''' the last change. On the table step it also reloads the display formats and redraws the grid
    ''' and chart.
    ''' </summary>
    Private Sub UpdateGUI(ByVal a_UseValueDB As Boolean)
        ' Get Actual Parameter

        Dim RmInfo As T_StateInfo
        Dim i As Integer

        Try

            ' Hiding is wrapped in a Try, so a step slot without parameters, as on an instance
            ' from the parameterless constructor, does not stop the redraw.
            For i = 0 To Me.m_ActualStateInfo(STATE_UNIT_SELECTION).Prm.Length - 1
                Me.m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(i).Visible = False
            Next
            For i = 0 To Me.m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm.Length - 1
                Me.m_ActualStateInfo(STATE_CONVERSION_TABLE).Prm(i).Visible = False
            Next
            For i = 0 To Me.m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm.Length - 1
                Me.m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(i).Visible = False
            Next
            For i = 0 To Me.m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm.Length - 1
                Me.m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(i).Visible = False
            Next
        Catch ex As Exception

        End Try

        Me.PictureBox1.Visible = False
        Me.ctlInfoPage.Visible = False
        Me.SepPanel.Visible = False
        Me.Export.Visible = False

        ' Copying the structure copies the reference to the step's Prm array, so the Visible
        ' changes below act on the real controls.
        RmInfo = m_ActualStateInfo(Me.m_ActualState)

        If (RmInfo.Prm IsNot Nothing) Then
            For i = 0 To RmInfo.Prm.Length - 1
                If Not m_SrcRaiseUpdate Is Nothing Then
                    If m_SrcRaiseUpdate.ArgIndex = RmInfo.Prm(i).ArgIndex Then
                        RmInfo.Prm(i).UpdateParameter(FunctionArguments, AppEnvironment, False)
                    Else
                        RmInfo.Prm(i).UpdateParameter(FunctionArguments, AppEnvironment, a_UseValueDB)
                    End If
                Else
                    RmInfo.Prm(i).UpdateParameter(FunctionArguments, AppEnvironment, a_UseValueDB)
                End If
            Next

        End If

        Select Case Me.m_ActualState
            ' On the start page, m_DoNotExecuteSetupAnyMore disables all three progress buttons so
            ' a finished setup cannot be run again from here.
            Case STATE_INITIAL
                ctlInfoPage.SetText(vbCrLf + Me.Translator.GetEntry("MethodConversionSetup_StartText"))
                Me.ctlInfoPage.Visible = True
                ctlInfoPage.TextOnly = True
                Me.CJaldetoProgressBar1.NextButtonEnabled = True
                If Me.m_DoNotExecuteSetupAnyMore Then
                    Me.CJaldetoProgressBar1.CancelButtonEnabled = False
                    Me.CJaldetoProgressBar1.BackButtonEnabled = False
                    Me.CJaldetoProgressBar1.NextButtonEnabled = False
                End If
                Me.TankShape.Visible = False
                Me.FlumeType.Visible = False
                Me.TankShapeSelectorNext.Visible = False
                Me.TankShapeSelectorBack.Visible = False
                Me.fgTable.Visible = False
                Me.C1Chart1.Visible = False


            ' Unit selection shows the length and second-column unit lists and keeps the free unit
            ' text hidden.
            Case STATE_UNIT_SELECTION
                RmInfo.Prm(0).Visible = True
                RmInfo.Prm(1).Visible = True
                RmInfo.Prm(2).Visible = False

                Me.TankShape.Visible = False
                Me.TankShapeSelectorNext.Visible = False
                Me.TankShapeSelectorBack.Visible = False
                Me.FlumeType.Visible = False

                Me.fgTable.Visible = False
                Me.C1Chart1.Visible = False

            ' Each tank shape shows only the parameters its formula reads. Shape 7 shows Prm(0) to
            ' Prm(2), which CalculateVolumeConversionTable uses as the level range and the two
            ' base sides. Shape 6 shows only Prm(3), used as the sphere diameter.
            Case STATE_VOLUME_FUNCTION
                ' Display formats are reloaded on every redraw of a computing step, because the
                ' calculators format with them.
                m_DisplayLevelFormat = FunctionArguments(3).Value
                m_DisplayVolumeFormat = FunctionArguments(7).Value

                Me.TankShape.Visible = True
                Me.TankShapeSelectorNext.Visible = True
                Me.TankShapeSelectorBack.Visible = True

                Me.FlumeType.Visible = False

                Me.fgTable.Visible = False
                Me.C1Chart1.Visible = False
                If (Me.TankShape.SelectedIndex = 0) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(3).Visible = True
                    LoadImage("Conversion\V1_Cylindrical_Horizontal.bmp")
                End If
                If (Me.TankShape.SelectedIndex = 1) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(3).Visible = True
                    RmInfo.Prm(6).Visible = True
                    RmInfo.Prm(7).Visible = True
                    LoadImage("Conversion\V2_Cylindrical_Horizontal_Ellipsoidal_Ellipsoidal.bmp")
                End If
                If (Me.TankShape.SelectedIndex = 2) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(3).Visible = True
                    RmInfo.Prm(6).Visible = True
                    RmInfo.Prm(7).Visible = True
                    LoadImage("Conversion\V3_Cylindrical_Horizontal_Hemispherical_Hemispherical.bmp")
                End If
                If (Me.TankShape.SelectedIndex = 3) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(3).Visible = True
                    LoadImage("Conversion\V4_Cylindrical_Vertical.bmp")
                End If
                If (Me.TankShape.SelectedIndex = 4) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(3).Visible = True
                    RmInfo.Prm(6).Visible = True
                    RmInfo.Prm(7).Visible = True
                    LoadImage("Conversion\V5_Cylindrical_Vertical_Ellipsoidal_Ellipsoidal.bmp")
                End If
                If (Me.TankShape.SelectedIndex = 5) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(3).Visible = True
                    RmInfo.Prm(6).Visible = True
                    RmInfo.Prm(7).Visible = True
                    LoadImage("Conversion\V6_Cylindrical_Vertical_Spherical_Spherical.bmp")
                End If
                If (Me.TankShape.SelectedIndex = 6) Then
                    RmInfo.Prm(3).Visible = True
                    LoadImage("Conversion\V7_Spherical.bmp")
                End If
                If (Me.TankShape.SelectedIndex = 7) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(1).Visible = True
                    RmInfo.Prm(2).Visible = True
                    LoadImage("Conversion\V8_Rectangular_Vertical_Flat_Flat.bmp")
                End If
                If (Me.TankShape.SelectedIndex = 8) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(1).Visible = True
                    RmInfo.Prm(2).Visible = True
                    RmInfo.Prm(3).Visible = True
                    RmInfo.Prm(4).Visible = True
                    RmInfo.Prm(5).Visible = True
                    LoadImage("Conversion\V9_Rectangular_Vertical_Flat_Conical.bmp")
                End If
                If (Me.TankShape.SelectedIndex = 9) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(1).Visible = True
                    RmInfo.Prm(2).Visible = True
                    RmInfo.Prm(3).Visible = True
                    LoadImage("Conversion\V10_Rectangular_Vertical_Flat_Slant.bmp")
                End If
            ' Each flume type shows only the parameters its formula in
            ' CalculateFlowConversionTable reads; the V-notch, for example, shows the maximum
            ' level and the angle.
            Case STATE_FLOW_FUNCTION
                m_DisplayLevelFormat = FunctionArguments(3).Value
                m_DisplayVolumeFormat = FunctionArguments(7).Value

                Me.SepPanel.Visible = True

                Me.FlumeType.Visible = True

                Me.TankShape.Visible = False

                Me.TankShapeSelectorNext.Visible = False
                Me.TankShapeSelectorBack.Visible = False

                Me.fgTable.Visible = False
                Me.C1Chart1.Visible = False

                If (Me.FlumeType.SelectedIndex = 5) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(1).Visible = True
                    LoadImage("Conversion\Parshall.bmp")
                End If
                If (Me.FlumeType.SelectedIndex = 3) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(2).Visible = True
                    LoadImage("Conversion\V_Notch.bmp")
                End If
                If (Me.FlumeType.SelectedIndex = 0) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(1).Visible = True
                    RmInfo.Prm(3).Visible = True
                    RmInfo.Prm(4).Visible = True
                    RmInfo.Prm(5).Visible = True
                    LoadImage("Conversion\Venturi-Rectangular.bmp")
                End If
                If (Me.FlumeType.SelectedIndex = 1) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(1).Visible = True
                    RmInfo.Prm(3).Visible = True
                    RmInfo.Prm(4).Visible = True
                    RmInfo.Prm(5).Visible = True
                    RmInfo.Prm(6).Visible = True
                    RmInfo.Prm(7).Visible = True
                    LoadImage("Conversion\Venturi-Trapezoidal.bmp")
                End If
                If (Me.FlumeType.SelectedIndex = 2) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(1).Visible = True
                    RmInfo.Prm(3).Visible = True
                    RmInfo.Prm(4).Visible = True
                    RmInfo.Prm(5).Visible = True
                    LoadImage("Conversion\Venturi-U.bmp")
                End If
                If (Me.FlumeType.SelectedIndex = 4) Then
                    RmInfo.Prm(0).Visible = True
                    RmInfo.Prm(1).Visible = True
                    RmInfo.Prm(3).Visible = True
                    RmInfo.Prm(4).Visible = True
                    LoadImage("Conversion\Rectangular_Notch.bmp")
                End If
            Case STATE_LINEAR_FUNCTION

                Me.TankShape.Visible = False

                Me.TankShapeSelectorNext.Visible = False
                Me.TankShapeSelectorBack.Visible = False
                Me.FlumeType.Visible = False
                Me.fgTable.Visible = False
                Me.C1Chart1.Visible = False

            ' The formats are loaded before UpdateFlexGrid, which rounds every cell through them.
            Case STATE_CONVERSION_TABLE
                Me.TankShape.Visible = False
                Me.FlumeType.Visible = False
                Me.TankShapeSelectorNext.Visible = False
                Me.TankShapeSelectorBack.Visible = False
                Me.fgTable.Visible = True
                Me.C1Chart1.Visible = True
                Me.Export.Visible = True

                m_DisplayLevelFormat = FunctionArguments(3).Value
                m_DisplayVolumeFormat = FunctionArguments(7).Value
                UpdateFlexGrid()
                UpdateChart()

        End Select

        'Normal 
        If Not (m_SrcRaiseUpdate Is Nothing) Then
            ' Returns keyboard focus to the parameter the user just changed, so typing continues
            ' there after the redraw.
            m_SrcRaiseUpdate.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Both arguments are ignored. Every call raises the update-data event, whether it follows a
    ''' value change, a finish or a cancel.
    ''' </summary>
    Private Sub UpdateDB( _
                     ByVal a_WithUploadFromDB As Boolean, _
                     ByVal a_UpdateInfo As CLibTypes.eMethodUpdateInfo _
                   )
        Me.RaiseUpdateDataEvent()
    End Sub

    '-----------------------------------------------------------------------------
    ' Implement Write to device
    '-----------------------------------------------------------------------------

    Private Sub WriteOperationFinished() Handles MyBase.CommTransactionsFinished
        ' When the device write completes, the form is enabled again and the update event is
        ' raised.
        Me.Enabled = True
        UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
    End Sub

    Private Sub WriteOperationFinishedWithError(ByVal a_args As ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        ' On a write error the form is enabled, the setup may run again, and the current step is
        ' redrawn so the start page no longer blocks its buttons.
        Me.Enabled = True
        Me.m_DoNotExecuteSetupAnyMore = False
        UpdateGUI(True)
    End Sub


    ''' <summary>
    ''' Handler for every parameter's ValueChanged. It stores the new text in the parameter's
    ''' argument, rescales values when the length unit (argument 0) or the second-column unit
    ''' (argument 4) changed, and raises the update event. Sender is kept in m_SrcRaiseUpdate so the
    ''' following redraw treats it specially. Exceptions are swallowed.
    ''' </summary>
    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)

        Try
            Me.m_SrcRaiseUpdate = Sender

            FunctionArguments(Sender.ArgIndex).Value = Val
            If Sender.ArgIndex = 0 Then
                UpdateUnits(eConversionTableHeader.LengthUnit)
            End If
            If Sender.ArgIndex = 4 Then
                UpdateUnits(eConversionTableHeader.VolumeUnit)
            End If
            UpdateDB(True, CLibTypes.eMethodUpdateInfo.StandardUpdate)

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Sends argument 5 to the device through the base class's WriteToDevice.
    ''' </summary>
    Private Sub WriteToDeviceBasicPrms()
        Dim args(1) As IFunctionArgument
        args(0) = FunctionArguments(5)

        WriteToDevice(args)

    End Sub

    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.UpdateDataFromExternalControl(a_args, a_env)
    End Sub
    ''' <summary>
    ''' After the base handling, the current step is redrawn with values taken from the arguments.
    ''' </summary>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)

        UpdateGUI(True)
    End Sub

    ''' <summary>
    ''' Wizard navigation driven by the button's Tag: Cancel, Next or Back. Cancel restores initial
    ''' values and returns to the start. Next first refuses to leave a step that has an invalid
    ''' parameter. Then the current step picks the next one, overriding a_NewState where it has a
    ''' rule, and m_ActualState takes the final a_NewState before the redraw. The start step and the
    ''' table step's Next make no override, so the state passed in is used. Exceptions are
    ''' swallowed.
    ''' </summary>
    Protected Overrides Sub StateChanged(ByVal Sender As GUI.Controls.CJaldetoButton, ByVal a_NewState As Integer)
        Try
            Dim StepTask As T_StateInfo
            Dim Prm As CParameter
            Dim Cmd As String
            Dim Row As Integer
            Dim Col As Integer
            Dim SubRow As Integer


            If Sender Is Nothing Then
                Exit Sub
            End If
            ' Clearing the change source makes the redraw refresh every parameter with the same
            ' a_UseValueDB.
            Me.m_SrcRaiseUpdate = Nothing


            Cmd = CStr(Sender.Tag)

            If (Cmd = "Cancel") Then
                ' m_ActualStateInfo has six slots, so Length - 5 is 1 and only the unit-selection
                ' parameters get their initial values written back into their arguments.
                For Row = 1 To m_ActualStateInfo.Length - 5
                    For Col = 0 To m_ActualStateInfo(Row).Prm.Length - 1
                        With FunctionArguments(m_ActualStateInfo(Row).Prm(Col).ArgIndex)
                            .Value = m_ActualStateInfo(Row).Prm(Col).InitialValue
                        End With
                    Next
                Next

                m_ActualState = STATE_INITIAL
                UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateCancel)
                UpdateGUI(False)
                Exit Sub
            End If

            StepTask = m_ActualStateInfo(m_ActualState)

            ' Chk Parameter of actual state for invalid --> Back 
            If (Cmd = "Next") Then
                If Not (StepTask.Prm Is Nothing) Then
                    For Each Prm In StepTask.Prm
                        If Prm.PrmInvalid Then
                            AppEnvironment.ShowMessage(Translator.GetEntry("msg_InvalidParameter"), Translator.GetEntry("Ctrl_ConversionSetup"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            ' Resetting State keeps the progress bar on the current step while the
                            ' invalid value blocks the move.
                            Me.State = Me.m_ActualState
                            Exit Sub
                        End If
                    Next
                End If
            End If

            ' Actual Step
            Select Case Me.m_ActualState

                Case STATE_UNIT_SELECTION
                    Select Case Cmd
                        ' Next from unit selection picks the path by the second-column unit code.
                        ' Codes 19 and 130 go to the flow step with the Parshall flume
                        ' preselected. The codes GetNewUnitValue treats as lengths go straight to
                        ' the table as a linear conversion. Other codes stay on the volume step;
                        ' the two listed groups also preselect tank shape 1 and set the column
                        ' caption.
                        Case "Next"

                            a_NewState = STATE_VOLUME_FUNCTION
                            Me.State = a_NewState
                            m_ConversionType = eConversionType.VolumeType

                            Select Case m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value

                                Case "19", "130"  ' cubic metres per hour, cubic feet per hour
                                    a_NewState = STATE_FLOW_FUNCTION
                                    Me.State = a_NewState
                                    m_ConversionType = eConversionType.FlowType
                                    ' Index 5 is the Parshall flume in the FlumeType list filled
                                    ' by the constructor.
                                    Me.FlumeType.SelectedIndex = 5
                                    Dim Trns As GUI.CJaldetoPrivateGUITranslator = Me.Translator
                                    m_VolumeText = Trns.GetEntry("ConversionTable_Flow")
                                    Trns = Nothing

                                Case "44", "45", "47", "48", "49"
                                    a_NewState = STATE_CONVERSION_TABLE
                                    Me.State = a_NewState
                                    m_ConversionType = eConversionType.LinearType
                                    Dim Trns As GUI.CJaldetoPrivateGUITranslator = Me.Translator
                                    m_VolumeText = Trns.GetEntry("ConversionTable_Level")
                                    Trns = Nothing

                                Case "61", "62", "64", "65"
                                    Me.TankShape.SelectedIndex = 1
                                    Dim Trns As GUI.CJaldetoPrivateGUITranslator = Me.Translator
                                    m_VolumeText = Trns.GetEntry("ConversionTable_Mass")
                                    Trns = Nothing

                                Case "40", "41", "42", "43", "46", "112"
                                    Me.TankShape.SelectedIndex = 1
                                    Dim Trns As GUI.CJaldetoPrivateGUITranslator = Me.Translator
                                    m_VolumeText = Trns.GetEntry("ConversionTable_Volume")
                                    Trns = Nothing

                            End Select

                    End Select

                ' Next from the volume step computes the table from the geometry, replacing the
                ' working table with 30 computed rows.
                Case STATE_VOLUME_FUNCTION
                    Select Case Cmd
                        Case "Next"
                            a_NewState = STATE_CONVERSION_TABLE
                            Me.State = a_NewState
                            CalculateVolumeConversionTable()
                        Case "Back"
                            a_NewState = STATE_UNIT_SELECTION
                            Me.State = a_NewState
                    End Select

                Case STATE_FLOW_FUNCTION
                    Select Case Cmd
                        Case "Next"
                            a_NewState = STATE_CONVERSION_TABLE
                            Me.State = a_NewState
                            ' The flow table likewise replaces every row of the working table.
                            CalculateFlowConversionTable()
                        Case "Back"
                            a_NewState = STATE_UNIT_SELECTION
                            Me.State = a_NewState
                    End Select

                Case STATE_LINEAR_FUNCTION
                    Select Case Cmd
                        Case "Next"
                            a_NewState = STATE_CONVERSION_TABLE
                            Me.State = a_NewState
                        Case "Back"
                            a_NewState = STATE_UNIT_SELECTION
                            Me.State = a_NewState
                    End Select


                Case STATE_INITIAL
                    ' nop

                Case STATE_CONVERSION_TABLE
                    Select Case Cmd
                        Case "Back"
                            ' Back returns to the step the table came from: the flume step, unit
                            ' selection for a linear table, or the tank step.
                            If m_ConversionType = eConversionType.FlowType Then
                                a_NewState = STATE_FLOW_FUNCTION
                                Me.State = a_NewState
                            End If
                            If m_ConversionType = eConversionType.LinearType Then
                                a_NewState = STATE_UNIT_SELECTION
                                Me.State = a_NewState
                            End If
                            If m_ConversionType = eConversionType.VolumeType Then
                                a_NewState = STATE_VOLUME_FUNCTION
                                Me.State = a_NewState
                            End If

                        Case "Next"
                            ' From here on the start page keeps its buttons disabled. The table is
                            ' written into the arguments only when IsTableModified finds a
                            ' difference: the row count goes into the header and each X and Y into
                            ' its slot, then the update event is raised.
                            m_DoNotExecuteSetupAnyMore = True
                            If IsTableModified() Then
                                FunctionArguments(eConversionTableHeader.TableSize).IntValue = m_ActualTable.TableSize
                                For SubRow = 0 To m_ActualTable.TableSize - 1
                                    FunctionArguments(SubRow + TABLE_HEADER_SIZE).DoubleValue = m_ActualTable.X(SubRow)
                                    FunctionArguments(SubRow + TABLE_HEADER_SIZE + MAX_TABLE_SIZE).DoubleValue = m_ActualTable.Y(SubRow)


                                Next
                                UpdateDB(False, CLibTypes.eMethodUpdateInfo.TerminateFinish)
                            End If
                    End Select

            End Select

            Me.m_ActualState = a_NewState
            UpdateGUI(True)


        Catch ex As Exception

        End Try
    End Sub
    
   
    ''' <summary>
    ''' Fills the working table and grid with 30 rows of level against flow for the flume chosen in
    ''' FlumeType. Each branch reads its parameters, rounds them through the level display format
    ''' and writes the rounded text back into the controls. It converts lengths to metres with the
    ''' chosen length unit and steps the level from 0 to the maximum in 29 equal increments. Flow is
    ''' computed per second, multiplied by 3600, and scaled again for unit code 130, while levels
    ''' are converted back to the user's unit.
    ''' </summary>
    Private Sub CalculateFlowConversionTable()

        Dim incrementLevel As Double
        Dim ActualLevel As Double
        Dim LevelValue As Double

        Dim StrBuffer As String
        Dim m_DatValue As String
        Dim FlowValue As Double
        Dim RowIdx As Integer


        Select Case FlumeType.SelectedIndex
            ' ===== Parshall flume
            Case 5
                'Throat Width
                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Value, m_DisplayLevelFormat)
                ' Writing the formatted text back shows the user the rounded value the calculation
                ' actually uses.
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Text = StrBuffer
                Dim W As Double = Convert.ToDouble(StrBuffer)

                'Maximum level
                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Text = StrBuffer
                Dim D As Double = Convert.ToDouble(StrBuffer)

                ' lengths in meter
                W = GetNewUnitValue(W, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                D = GetNewUnitValue(D, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))


                'K and M of the Parshall flume by throat width
                Dim K As Double
                Dim M As Double
                ' Coefficient bands by throat width in metres. Each band includes its lower bound
                ' and excludes its upper one, so for any finite W exactly one applies. Example: W
                ' = 0.3 falls in 0.275 to 0.4, giving K = 0.679 and M = 1.521. A level of 0.5 m
                ' then gives 0.679 × 0.5^1.521 ≈ 0.2366 per second, about 851.7 per hour.
                If (W < 0.2) Then
                    K = 0.381
                    M = 1.58
                End If

                If (W >= 0.2 And W < 0.275) Then
                    K = 0.561
                    M = 1.513
                End If

                If (W >= 0.275 And W < 0.4) Then
                    K = 0.679
                    M = 1.521
                End If

                If (W >= 0.4 And W < 0.525) Then
                    K = 1.038
                    M = 1.537
                End If

                If (W >= 0.525 And W < 0.675) Then
                    K = 1.403
                    M = 1.548
                End If

                If (W >= 0.675 And W < 0.825) Then
                    K = 1.772
                    M = 1.557
                End If

                If (W >= 0.825 And W < 0.95) Then
                    K = 2.147
                    M = 1.565
                End If

                If (W >= 0.95 And W < 1.1) Then
                    K = 2.397
                    M = 1.569
                End If

                If (W >= 1.1 And W < 1.35) Then
                    K = 2.904
                    M = 1.577
                End If

                If (W >= 1.35 And W < 1.65) Then
                    K = 3.668
                    M = 1.586
                End If

                If (W >= 1.65 And W < 1.95) Then
                    K = 4.44
                    M = 1.593
                End If

                If (W >= 1.95 And W < 2.25) Then
                    K = 5.222
                    M = 1.599
                End If

                If (W >= 2.25 And W < 2.7) Then
                    K = 6.004
                    M = 1.605
                End If

                If (W >= 2.7 And W < 3.3) Then
                    K = 7.463
                    M = 1.6
                End If

                If (W >= 3.3 And W < 4.0) Then
                    K = 8.859
                    M = 1.6
                End If

                If (W >= 4.0 And W < 5.25) Then
                    K = 10.96
                    M = 1.6
                End If

                If (W >= 5.25 And W < 6.85) Then
                    K = 14.45
                    M = 1.6
                End If

                If (W >= 6.85 And W < 8.35) Then
                    K = 17.94
                    M = 1.6
                End If

                If (W >= 8.35 And W < 10.7) Then
                    K = 21.44
                    M = 1.6
                End If

                If (W >= 10.7 And W < 13.7) Then
                    K = 28.43
                    M = 1.6
                End If

                If (W >= 13.7) Then
                    K = 35.41
                    M = 1.6
                End If

                ' Dividing by 29 gives 30 levels from 0 to D inclusive; for D = 2.9 the step is
                ' 0.1. The level is summed rather than multiplied, so the last row can differ from
                ' D by rounding.
                incrementLevel = D / (MAX_TABLE_SIZE - 1)
                'Tables Values
                RowIdx = 0
                ActualLevel = 0

                Do While (RowIdx < MAX_TABLE_SIZE)
                    '  HMI Units
                    LevelValue = ConvertInUserUnitValue(ActualLevel, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                    m_ActualTable.X(RowIdx) = LevelValue
                    m_DatValue = Functions.CUtils.GetFormattedValue(m_ActualTable.X(RowIdx), m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(m_DatValue)
                    fgTable.Item(RowIdx + 1, LEVEL_COLUMN_IDX) = CDbl(m_DatValue)

                    FlowValue = K * (ActualLevel ^ M)
                    FlowValue *= 3600 ' cubic meter per hour
                    ' cubic feet per hour
                    If m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value = "130" Then
                        FlowValue *= 35.31466672
                    End If
                    m_ActualTable.Y(RowIdx) = FlowValue
                    m_DatValue = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(RowIdx), m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(m_DatValue)
                    fgTable.Item(RowIdx + 1, VOLUME_COLUMN_IDX) = CDbl(m_DatValue)
                    RowIdx += 1
                    ActualLevel += incrementLevel
                    ' TableSize follows RowIdx and ends at 30.
                    m_ActualTable.TableSize = RowIdx
                Loop
                UploadTableToChart()


                ' ================================================================
                ' ===== V-notch
            Case 3
                ' The angle uses a fixed two-decimal format instead of the length format and is
                ' not converted to metres, because the formulas below read it in degrees.
                Dim StrAngle As String = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(2).Value, "%3.2lf")
                Functions.CUtils.SetDecimalSeparator(StrAngle)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(2).Text = StrAngle
                Dim Angle As Double = Convert.ToDouble(StrAngle)

                'DATABASE DATA
                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Text = StrBuffer
                Dim MaxLev As Double = Convert.ToDouble(StrBuffer)
                MaxLev = GetNewUnitValue(MaxLev, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))

                Dim beta As Double
                ' beta, a level correction, and K, a coefficient, are cubic fits in the angle. For
                ' 90 degrees beta is about 0.82 before the division, so 0.00082 m, and K is about
                ' 0.578.
                beta = -0.00000322916667 * Angle ^ 3 + 0.0010151784 * Angle ^ 2 - 0.1074047 * Angle + 4.618


                beta /= 1000
                Dim K As Double
                K = -0.0000000244 * Angle ^ 3 + 1.0800000000000002E-05 * Angle ^ 2 - 0.00115 * Angle + 0.6120000000000001


                incrementLevel = MaxLev / (MAX_TABLE_SIZE - 1)
                'Tables Values
                RowIdx = 0
                ActualLevel = 0
                While RowIdx < MAX_TABLE_SIZE
                    '  HMI Units
                    LevelValue = ConvertInUserUnitValue(ActualLevel, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                    m_ActualTable.X(RowIdx) = LevelValue
                    m_DatValue = Functions.CUtils.GetFormattedValue(m_ActualTable.X(RowIdx), m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(m_DatValue)
                    fgTable.Item(RowIdx + 1, LEVEL_COLUMN_IDX) = CDbl(m_DatValue)

                    ' Tan(Angle · π / 360) is the tangent of half the notch angle, which is 1 for
                    ' a 90-degree notch. beta is added to every level, so even row 0 gets a small
                    ' positive flow.
                    FlowValue = K * (8 / 15) * Math.Tan(Angle * Math.PI / 360) * 4.4294469180700204 * (ActualLevel + beta) ^ 2.5
                    FlowValue *= 3600 ' cubic meter per hour
                    ' cubic feet per hour
                    If m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value = "130" Then
                        FlowValue *= 35.31466672
                    End If
                    m_ActualTable.Y(RowIdx) = FlowValue
                    m_DatValue = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(RowIdx), m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(m_DatValue)
                    fgTable.Item(RowIdx + 1, VOLUME_COLUMN_IDX) = CDbl(m_DatValue)

                    RowIdx += 1
                    ActualLevel += incrementLevel
                    m_ActualTable.TableSize = RowIdx
                End While

                UploadTableToChart()

                ' ================================================================
                ' ===== Rectangular notch
            Case 4
                'Throat width
                Dim StrThroatWidth As String = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrThroatWidth)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Text = StrThroatWidth
                Dim ThroatWidth As Double = Convert.ToDouble(StrThroatWidth)

                'Throat heigth
                StrThroatWidth = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrThroatWidth)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Text = StrThroatWidth
                Dim ThroatHeigth As Double = Convert.ToDouble(StrThroatWidth)

                'Entrance height
                StrThroatWidth = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrThroatWidth)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Text = StrThroatWidth
                Dim EntranceHeight As Double = Convert.ToDouble(StrThroatWidth)


                'Maximum level
                Dim StrWidth As String = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrWidth)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Text = StrWidth
                Dim Bh As Double = Convert.ToDouble(StrWidth)

                'All in [m]
                Bh = GetNewUnitValue(Bh, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                ThroatWidth = GetNewUnitValue(ThroatWidth, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                ThroatHeigth = GetNewUnitValue(ThroatHeigth, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                EntranceHeight = GetNewUnitValue(EntranceHeight, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))


                ' alphaH value
                Dim AlphaH As Double
                ' AlphaH is the width-to-height ratio that selects both AlphaV and the K band.
                ' Example: width 0.3 and height 0.6 give 0.5, so AlphaV ≈ 3.065 / 1000 ≈ 0.00306 m
                ' and K = 0.592 + 0.01 · level / entrance height.
                AlphaH = ThroatWidth / ThroatHeigth


                'alphaV value
                Dim AlphaV As Double
                AlphaV = -85.938 * AlphaH ^ 5 + 140.63 * AlphaH ^ 4 - 76.563 * AlphaH ^ 3 + 20.625 * AlphaH ^ 2 - 2.05 * AlphaH + 2.4
                AlphaV /= 1000

                'Increment Level
                incrementLevel = Bh / (MAX_TABLE_SIZE - 1)


                'Tables Values
                RowIdx = 0
                ActualLevel = 0

                While RowIdx < MAX_TABLE_SIZE
                    'HMI Units
                    LevelValue = ConvertInUserUnitValue(ActualLevel, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                    m_ActualTable.X(RowIdx) = LevelValue
                    m_DatValue = Functions.CUtils.GetFormattedValue(m_ActualTable.X(RowIdx), m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(m_DatValue)
                    fgTable.Item(RowIdx + 1, LEVEL_COLUMN_IDX) = CDbl(m_DatValue)

                    Dim K As Double

                    'Kh value
                    If (EntranceHeight = 0.0) Then
                        ' A zero entrance height is replaced by 1e-8 so the level ratio below
                        ' stays finite; the replacement then holds for the remaining rows.
                        EntranceHeight = 0.00000001
                    End If

                    If (AlphaH >= 0.95) Then
                        K = 0.602 + 0.075 * ActualLevel / EntranceHeight
                    End If

                    If (AlphaH >= 0.85 And AlphaH < 0.95) Then
                        K = 0.598 + 0.064 * ActualLevel / EntranceHeight
                    End If

                    If (AlphaH >= 0.75 And AlphaH < 0.85) Then
                        K = 0.596 + 0.045 * ActualLevel / EntranceHeight
                    End If

                    If (AlphaH >= 0.65 And AlphaH < 0.75) Then
                        K = 0.594 + 0.03 * ActualLevel / EntranceHeight
                    End If

                    If (AlphaH >= 0.55 And AlphaH < 0.65) Then
                        K = 0.593 + 0.018 * ActualLevel / EntranceHeight
                    End If

                    If (AlphaH >= 0.45 And AlphaH < 0.55) Then
                        K = 0.592 + 0.01 * ActualLevel / EntranceHeight
                    End If

                    If (AlphaH >= 0.3 And AlphaH < 0.45) Then
                        K = 0.591 + 0.0058 * ActualLevel / EntranceHeight
                    End If

                    If (AlphaH >= 0.1 And AlphaH < 0.3) Then
                        K = 0.589 + 0.0018 * ActualLevel / EntranceHeight
                    End If

                    If (AlphaH < 0.1) Then
                        K = 0.587 + 0.0023 * ActualLevel / EntranceHeight
                    End If


                    ' 0.001 is added to the level, so row 0 also gets a small positive flow;
                    ' AlphaV widens the effective throat width.
                    FlowValue = K * (2 / 3) * 4.4294469180700204 * (ThroatWidth + AlphaV) * (ActualLevel + 0.001) ^ 1.5
                    FlowValue *= 3600 ' cubic meter per hour
                    ' cubic feet per hour
                    If m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value = "130" Then
                        FlowValue *= 35.31466672
                    End If
                    m_ActualTable.Y(RowIdx) = FlowValue
                    m_DatValue = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(RowIdx), m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(m_DatValue)
                    fgTable.Item(RowIdx + 1, VOLUME_COLUMN_IDX) = CDbl(m_DatValue)

                    RowIdx += 1
                    ActualLevel += incrementLevel
                    m_ActualTable.TableSize = RowIdx
                End While

                UploadTableToChart()

                ' ================================================================
                ' ===== Venturi flume, rectangular
            Case 0
                'Throat Width
                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Text = StrBuffer
                Dim W As Double = Convert.ToDouble(StrBuffer)

                'Throat Height
                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Text = StrBuffer
                Dim HT As Double = Convert.ToDouble(StrBuffer)

                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Text = StrBuffer
                Dim BT As Double = Convert.ToDouble(StrBuffer)

                'Maximum level
                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Text = StrBuffer
                Dim B1 As Double = Convert.ToDouble(StrBuffer)

                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Text = StrBuffer
                Dim alpha_g As Double = Convert.ToDouble(StrBuffer)

                ' lengths in meter
                B1 = GetNewUnitValue(B1, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                W = GetNewUnitValue(W, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                HT = GetNewUnitValue(HT, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                BT = GetNewUnitValue(BT, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                alpha_g = GetNewUnitValue(alpha_g, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))

                Dim lamda, Area, e0, Kd As Double

                incrementLevel = B1 / (MAX_TABLE_SIZE - 1)

                'Tables Values
                RowIdx = 0
                ActualLevel = 0

                While RowIdx < MAX_TABLE_SIZE
                    '  HMI Units
                    LevelValue = ConvertInUserUnitValue(ActualLevel, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                    m_ActualTable.X(RowIdx) = LevelValue
                    m_DatValue = Functions.CUtils.GetFormattedValue(m_ActualTable.X(RowIdx), m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(m_DatValue)
                    fgTable.Item(RowIdx + 1, LEVEL_COLUMN_IDX) = CDbl(m_DatValue)

                    ' Levels up to 1 mm give zero flow, which also keeps the 0.003 · alpha_g /
                    ' level term from dividing by zero at row 0.
                    If (ActualLevel > 0.001) Then
                        lamda = (1 - 0.006 * alpha_g / W) * (1 - 0.003 * alpha_g / ActualLevel) ^ 1.5
                        Area = HT * (BT + ActualLevel)

                        'iterating to find e0
                        Try
                            ' e0 starts at 1 and is searched only when level times width times
                            ' lamda over the area is below 0.93; otherwise it stays 1.
                            e0 = 1
                            If (ActualLevel * W * lamda / Area < 0.93) Then
                                Dim cond As Boolean
                                cond = True
                                Dim count As Double = 0
                                ' Linear search: e0 rises by 1e-6 until the two sides differ by
                                ' less than 1e-4, stopping after 100000 tries, so e0 stays at most
                                ' about 1.1. The Try keeps whatever value was reached if an
                                ' evaluation fails.
                                While (cond = True)

                                    Dim d_0 As Double = (e0 ^ (2 / 3) - 1) ^ 0.5
                                    Dim d_1 As Double = 2 * W * ActualLevel * e0 * lamda / (5.196152422706632 * Area)
                                    Dim d_error As Double
                                    If d_0 > d_1 Then
                                        d_error = d_0 - d_1
                                    Else
                                        d_error = d_1 - d_0
                                    End If
                                    If (d_error < 0.0001) Then
                                        cond = False
                                    Else
                                        cond = True
                                        e0 = e0 + 0.000001
                                    End If

                                    count += 1
                                    If (count > 100000) Then
                                        cond = False
                                    End If
                                End While
                            End If
                        Catch ex As Exception
                        End Try
                        ' Flow per second from the throat width, the correction lamda, the
                        ' searched e0 and the level term (2h/3)^1.5.
                        Kd = W * lamda * e0 * 3.132091952673165 * (2 * ActualLevel / 3) ^ 1.5
                    Else
                        Kd = 0
                    End If

                    Kd *= 3600 ' cubic meter per hour
                    ' cubic feet per hour
                    If m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value = "130" Then
                        Kd *= 35.31466672
                    End If
                    m_ActualTable.Y(RowIdx) = Kd
                    m_DatValue = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(RowIdx), m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(m_DatValue)
                    fgTable.Item(RowIdx + 1, VOLUME_COLUMN_IDX) = CDbl(m_DatValue)

                    RowIdx += 1
                    ActualLevel += incrementLevel
                    m_ActualTable.TableSize = RowIdx
                End While
                UploadTableToChart()

                ' ================================================================
                ' ===== Venturi flume, trapezoidal
            Case 1

                'Throat Width
                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Text = StrBuffer
                Dim W As Double = Convert.ToDouble(StrBuffer)

                'Throat Height
                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Text = StrBuffer
                Dim HT As Double = Convert.ToDouble(StrBuffer)

                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Text = StrBuffer
                Dim BT As Double = Convert.ToDouble(StrBuffer)

                'Maximum level
                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Text = StrBuffer
                Dim B1 As Double = Convert.ToDouble(StrBuffer)

                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Text = StrBuffer
                Dim alpha_g As Double = Convert.ToDouble(StrBuffer)


                'Canal factor 1
                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(6).Value, "%3.3lf")
                ' The two canal factors are treated as plain ratios: formatted with three decimals
                ' and not converted to metres.
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(6).Text = StrBuffer
                Dim Cs0 As Double = Convert.ToDouble(StrBuffer)
                'Canal factor 2
                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(7).Value, "%3.3lf")
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(7).Text = StrBuffer
                Dim F_Shape As Double = Convert.ToDouble(StrBuffer)


                ' lengths in meter
                B1 = GetNewUnitValue(B1, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                W = GetNewUnitValue(W, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                HT = GetNewUnitValue(HT, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                BT = GetNewUnitValue(BT, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                alpha_g = GetNewUnitValue(alpha_g, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))


                Dim Kd, Cs0ehg As Double

                ' Example: Cs0 = 0 gives 1 and Cs0 = 0.5 gives √1.5 − 0.5 ≈ 0.725; the result
                ' scales the alpha_g term in lamda.
                Cs0ehg = Math.Pow((1 + Cs0), 0.5) - Cs0

                incrementLevel = B1 / (MAX_TABLE_SIZE - 1)

                'Tables Values
                RowIdx = 0
                ActualLevel = 0

                While RowIdx < MAX_TABLE_SIZE

                    '  HMI Units
                    LevelValue = ConvertInUserUnitValue(ActualLevel, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                    m_ActualTable.X(RowIdx) = LevelValue
                    m_DatValue = Functions.CUtils.GetFormattedValue(m_ActualTable.X(RowIdx), m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(m_DatValue)
                    fgTable.Item(RowIdx + 1, LEVEL_COLUMN_IDX) = CDbl(m_DatValue)

                    If (ActualLevel > 0.001) Then
                        Dim lamda, Area, Ke, Nrex, epsilon As Double

                        lamda = (1 - 0.006 * Cs0ehg * alpha_g / W) * (1 - 0.003 * alpha_g / ActualLevel) ^ 1.5
                        ' Flow area of the trapezoid at depth BT + level, with F_Shape widening
                        ' the section as the depth grows.
                        Area = (BT + ActualLevel) * (HT + F_Shape * (BT + ActualLevel))

                        'iterating to find epsilon
                        epsilon = 1

                        Dim count As Integer = 0

                        ' Four passes alternate between Ke from the current epsilon and a new
                        ' epsilon from Ke. epsilon is not reset between passes and the search only
                        ' raises it, so each pass starts from the previous result.
                        While (count < 4)
                            count += 1
                            Nrex = Cs0 * ActualLevel / W * epsilon ^ (2 / 3)


                            ' Ke follows one cubic fit below Nrex 2 and another from 2 up.
                            If (Nrex < 2) Then
                                Ke = -0.0477 * Nrex ^ 3 + 0.1546 * Nrex ^ 2 + 0.5959 * Nrex + 1.0095
                            Else
                                Ke = 0.0192 * Nrex ^ 3 - 0.0666 * Nrex ^ 2 + 0.5749 * Nrex + 1.3937
                            End If

                            Try
                                If (ActualLevel * W * Ke / Area < 0.93) Then
                                    Dim cond As Boolean
                                    cond = True
                                    Dim count1 As Double = 0
                                    While (cond = True)

                                        Dim d_0 As Double = (epsilon ^ (2 / 3) - 1) ^ 0.5
                                        Dim d_1 As Double = 2 * W * ActualLevel * epsilon * Ke / (5.196152422706632 * Area)

                                        Dim d_error As Double


                                        If d_0 > d_1 Then
                                            d_error = d_0 - d_1
                                        Else
                                            d_error = d_1 - d_0
                                        End If
                                        If (d_error < 0.0001) Then
                                            cond = False
                                        Else
                                            cond = True
                                            epsilon = epsilon + 0.000001
                                        End If

                                        count1 += 1
                                        If (count1 > 100000) Then
                                            cond = False
                                        End If
                                    End While
                                End If
                            Catch ex As Exception
                            End Try
                        End While

                        Kd = W * lamda * Ke * epsilon * 3.132091952673165 * (2 * ActualLevel / 3) ^ 1.5
                    Else
                        Kd = 0
                    End If

                    Kd *= 3600 ' cubic meter per hour
                    ' cubic feet per hour
                    If m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value = "130" Then
                        Kd *= 35.31466672
                    End If
                    m_ActualTable.Y(RowIdx) = Kd
                    m_DatValue = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(RowIdx), m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(m_DatValue)
                    fgTable.Item(RowIdx + 1, VOLUME_COLUMN_IDX) = CDbl(m_DatValue)

                    RowIdx += 1
                    ActualLevel += incrementLevel
                    m_ActualTable.TableSize = RowIdx
                End While
                UploadTableToChart()

                ' ================================================================
                ' ===== Venturi flume, U-shaped
            Case 2

                'Throat Width
                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(1).Text = StrBuffer
                Dim W As Double = Convert.ToDouble(StrBuffer)

                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(4).Text = StrBuffer
                Dim HT As Double = Convert.ToDouble(StrBuffer)

                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(3).Text = StrBuffer
                Dim BT As Double = Convert.ToDouble(StrBuffer)

                'Maximum level
                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(0).Text = StrBuffer
                Dim B1 As Double = Convert.ToDouble(StrBuffer)

                StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Value, m_DisplayLevelFormat)
                Functions.CUtils.SetDecimalSeparator(StrBuffer)
                m_ActualStateInfo(STATE_FLOW_FUNCTION).Prm(5).Text = StrBuffer
                Dim alpha_g As Double = Convert.ToDouble(StrBuffer)


                ' lengths in meter
                B1 = GetNewUnitValue(B1, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                W = GetNewUnitValue(W, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                HT = GetNewUnitValue(HT, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                BT = GetNewUnitValue(BT, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                alpha_g = GetNewUnitValue(alpha_g, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))

                Dim Kd As Double

                incrementLevel = B1 / (MAX_TABLE_SIZE - 1)

                'Tables Values
                RowIdx = 0
                ActualLevel = 0

                While RowIdx < MAX_TABLE_SIZE

                    '  HMI Units
                    LevelValue = ConvertInUserUnitValue(ActualLevel, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
                    m_ActualTable.X(RowIdx) = LevelValue
                    m_DatValue = Functions.CUtils.GetFormattedValue(m_ActualTable.X(RowIdx), m_DisplayLevelFormat)
                    Functions.CUtils.SetDecimalSeparator(m_DatValue)
                    fgTable.Item(RowIdx + 1, LEVEL_COLUMN_IDX) = CDbl(m_DatValue)


                    If (ActualLevel > 0.001) Then
                        Dim lamda As Double

                        lamda = (1 - 0.006 * alpha_g / W) * (1 - 0.003 * alpha_g / ActualLevel) ^ 1.5

                        Dim Ft, Theta, Area, er, nrex As Double
                        ' Area of a round-bottomed channel of diameter HT at depth BT + level: a
                        ' circular segment while the depth is below the centre, otherwise a half
                        ' circle plus a rectangle. Example HT = 0.4: at depth 0.1, Theta =
                        ' acos(0.5) ≈ 1.047 and the area is 0.04 × (1.047 − 0.433) ≈ 0.0246; at
                        ' depth 0.3 it is π · 0.16 / 8 + 0.4 · 0.1 ≈ 0.1028.
                        If (BT + ActualLevel < HT / 2) Then
                            Theta = Math.Acos((HT - 2 * (BT + ActualLevel)) / HT)
                            Area = HT ^ 2 / 4 * (Theta - Math.Sin(Theta) * Math.Cos(Theta))
                        Else
                            Area = Math.PI * HT ^ 2 / 8 + HT * (BT + ActualLevel - HT / 2)
                        End If

                        'iterating to find Ft
                        Ft = 1
                        Dim count As Integer = 0
                        ' Same four-pass scheme as the trapezoidal flume, with er switching fits
                        ' at nrex 0.8 and Ft searched upward from 1.
                        While (count < 4)
                            count += 1
                            nrex = ActualLevel / W * Ft ^ (2 / 3)


                            If (nrex < 0.8) Then
                                er = 1.4318 * nrex ^ 3 - 2.6324 * nrex ^ 2 + 1.9944 * nrex + 0.1767
                            Else
                                er = 0.0101 * nrex ^ 3 - 0.0857 * nrex ^ 2 + 0.2604 * nrex + 0.6605
                            End If


                            Try
                                If (ActualLevel * W * er / Area < 0.93) Then
                                    Dim cond As Boolean
                                    cond = True
                                    Dim count1 As Double = 0

                                    While (cond = True)

                                        Dim d_0 As Double = (Ft ^ (2 / 3) - 1) ^ 0.5
                                        Dim d_1 As Double = 2 * W * ActualLevel * Ft * er / (5.196152422706632 * Area)

                                        Dim d_error As Double


                                        If d_0 > d_1 Then
                                            d_error = d_0 - d_1
                                        Else
                                            d_error = d_1 - d_0
                                        End If
                                        If (d_error < 0.0001) Then
                                            cond = False
                                        Else
                                            cond = True
                                            Ft = Ft + 0.000001
                                        End If

                                        count1 += 1
                                        If (count1 > 100000) Then
                                            cond = False
                                        End If
                                    End While
                                End If
                            Catch ex As Exception
                            End Try
                        End While


                        Kd = W * lamda * er * Ft * 3.132091952673165 * (2 * ActualLevel / 3) ^ 1.5
                    Else
                        Kd = 0
                    End If

                    Kd *= 3600 ' cubic meter per hour
                    ' cubic feet per hour
                    If m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value = "130" Then
                        Kd *= 35.31466672
                    End If
                    m_ActualTable.Y(RowIdx) = Kd
                    m_DatValue = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(RowIdx), m_DisplayVolumeFormat)
                    Functions.CUtils.SetDecimalSeparator(m_DatValue)
                    fgTable.Item(RowIdx + 1, VOLUME_COLUMN_IDX) = CDbl(m_DatValue)

                    RowIdx += 1
                    ActualLevel += incrementLevel
                    m_ActualTable.TableSize = RowIdx
                End While
                UploadTableToChart()
        End Select
    End Sub


    ''' <summary>
    ''' Fills the working table and grid with 30 rows of level against content for the shape chosen
    ''' in TankShape. All eight volume parameters are rounded, written back and converted to metres.
    ''' Round tanks, shapes 0 to 5, load the shared geometry with setValues and use the numeric
    ''' integral; the sphere and rectangular tanks, 6 to 9, use closed formulas. Each result in
    ''' cubic metres is then scaled by a factor chosen by the second-column unit code.
    ''' </summary>
    Private Sub CalculateVolumeConversionTable()

        Dim LevelValue As Double                 'Length in HMI units
        Dim RowIdx As Integer
        Dim incrementLevel As Double

        'Getting data from HMI and converting them into meter 
        Dim StrBuffer As String

        StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(StrBuffer)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(0).Text = StrBuffer
        Dim m_buff_2D As Double       'Volume
        Dim tankLength As Double = Convert.ToDouble(StrBuffer)

        StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(1).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(StrBuffer)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(1).Text = StrBuffer
        Dim tankWidth As Double = Convert.ToDouble(StrBuffer)

        StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(2).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(StrBuffer)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(2).Text = StrBuffer
        Dim tankHeight As Double = Convert.ToDouble(StrBuffer)

        StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(StrBuffer)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(3).Text = StrBuffer
        Dim cylinderLength As Double = Convert.ToDouble(StrBuffer)

        StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(4).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(StrBuffer)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(4).Text = StrBuffer
        Dim cylinderDiameter As Double = Convert.ToDouble(StrBuffer)

        StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(5).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(StrBuffer)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(5).Text = StrBuffer
        Dim cylinderHeight As Double = Convert.ToDouble(StrBuffer)

        StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(6).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(StrBuffer)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(6).Text = StrBuffer
        Dim maxLevel As Double
        Dim cOneRadius As Double = Convert.ToDouble(StrBuffer)

        StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(7).Value, m_DisplayLevelFormat)
        Functions.CUtils.SetDecimalSeparator(StrBuffer)
        m_ActualStateInfo(STATE_VOLUME_FUNCTION).Prm(7).Text = StrBuffer
        Dim cTwoRadius As Double = Convert.ToDouble(StrBuffer)

        '  HMI Units
        tankLength = GetNewUnitValue(tankLength, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
        tankWidth = GetNewUnitValue(tankWidth, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
        tankHeight = GetNewUnitValue(tankHeight, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
        cylinderLength = GetNewUnitValue(cylinderLength, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
        cylinderDiameter = GetNewUnitValue(cylinderDiameter, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
        cylinderHeight = GetNewUnitValue(cylinderHeight, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
        cOneRadius = GetNewUnitValue(cOneRadius, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
        cTwoRadius = GetNewUnitValue(cTwoRadius, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))


        ' maxLevel is the total height the rows span. Horizontal tanks are as tall as their
        ' diameter; vertical ones are as tall as the cylinder length, plus the two cap values
        ' Prm(6) and Prm(7) for shapes 4 and 5.
        Select Case TankShape.SelectedIndex

            ' --------------------------------------------------------------
            ' Horizontal Tank 
            ' --------------------------------------------------------------

            Case 0
                ' Cylindrical, flat ends
                maxLevel = cylinderLength
                ' Horizontal round tanks pass tilt 0, radius half of Prm(3) and cylinder length
                ' Prm(0). Flat ends pass cap depth 0, so the caps add no volume.
                setValues(ELLIPSEMODE, ELLIPSEMODE, 0.0, 0.0, cylinderLength / 2, tankLength, 0)
            Case 1
                ' Cylindrical, ellipsoidal ends
                maxLevel = cylinderLength
                setValues(ELLIPSEMODE, ELLIPSEMODE, cOneRadius, cTwoRadius, cylinderLength / 2, tankLength, 0)
            Case 2
                ' Cylindrical, hemispherical ends
                maxLevel = cylinderLength
                ' In sphere mode setValues reads a cap value of at least the radius as the sphere
                ' radius and a smaller one as the cap depth.
                setValues(SPHEREMODE, SPHEREMODE, cOneRadius, cTwoRadius, cylinderLength / 2, tankLength, 0)

                ' ----------------------------------------------------------------------------------
                ' Vertical Tank 
                ' ----------------------------------------------------------------------------------

            Case 3
                ' Cylindrical, flat ends
                maxLevel = tankLength
                ' Vertical tanks pass tilt 90, so cylinderIntegral takes its exact π · R² times
                ' filled length path.
                setValues(ELLIPSEMODE, ELLIPSEMODE, 0.0, 0.0, cylinderLength / 2, tankLength, 90)
            Case 4
                ' Cylindrical, ellipsoidal ends
                maxLevel = tankLength + cOneRadius + cTwoRadius
                setValues(ELLIPSEMODE, ELLIPSEMODE, cOneRadius, cTwoRadius, cylinderLength / 2, tankLength, 90)
            Case 5
                ' Cylindrical, spherical ends
                maxLevel = tankLength + cOneRadius + cTwoRadius
                setValues(SPHEREMODE, SPHEREMODE, cOneRadius, cTwoRadius, cylinderLength / 2, tankLength, 90)

            Case 6
                ' Spherical Tank
                maxLevel = cylinderLength

            Case 7
                '  Rectangular Vertical Tank, flat bottom
                maxLevel = tankLength

            Case 8
                '  Rectangular Vertical Tank, conical bottom
                maxLevel = tankLength + tankWidth

            Case 9
                '  Rectangular Vertical Tank, slant bottom
                maxLevel = tankLength

        End Select

        ' 29 increments give 30 rows from 0 to maxLevel. A shape index of -1 leaves maxLevel at 0,
        ' so every row's level is 0.
        incrementLevel = maxLevel / (MAX_TABLE_SIZE - 1)

        'Tables Values
        RowIdx = 0
        Dim ActualLevel As Double = 0

        While RowIdx < MAX_TABLE_SIZE

            '  HMI Units
            LevelValue = ConvertInUserUnitValue(ActualLevel, Convert.ToInt16(m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(0).Value))
            m_ActualTable.X(RowIdx) = LevelValue
            StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualTable.X(RowIdx), m_DisplayLevelFormat)
            Functions.CUtils.SetDecimalSeparator(StrBuffer)
            fgTable.Item(RowIdx + 1, LEVEL_COLUMN_IDX) = CDbl(StrBuffer)

            Select Case TankShape.SelectedIndex
                Case 0
                    ' performFullIntegral shifts the level by leftTankHeight, so ActualLevel 0 is
                    ' the tank bottom.
                    m_buff_2D = performFullIntegral(ActualLevel, ELLIPSEMODE, ELLIPSEMODE)
                Case 1
                    m_buff_2D = performFullIntegral(ActualLevel, ELLIPSEMODE, ELLIPSEMODE)
                Case 2
                    m_buff_2D = performFullIntegral(ActualLevel, SPHEREMODE, SPHEREMODE)
                Case 3
                    m_buff_2D = performFullIntegral(ActualLevel, ELLIPSEMODE, ELLIPSEMODE)
                Case 4
                    m_buff_2D = performFullIntegral(ActualLevel, ELLIPSEMODE, ELLIPSEMODE)
                Case 5
                    m_buff_2D = performFullIntegral(ActualLevel, SPHEREMODE, SPHEREMODE)
                Case 6
                    ' Sphere-cap volume π/3 · h² · (3r − h) with r = d/2, written as 1.5d.
                    ' Example: d = 2 and h = 1 give π/3 · 1 · 2 ≈ 2.094, half of the full sphere.
                    m_buff_2D = Math.PI / 3 * ActualLevel ^ 2 * (1.5 * cylinderLength - ActualLevel)
                Case 7
                    ' Flat rectangular tank: base area times level.
                    m_buff_2D = tankWidth * tankHeight * ActualLevel
                Case 8
                    Dim x1, y1, x2, y2 As Double

                    ' Tapered bottom of height tankWidth, from a cylinderDiameter × cylinderHeight
                    ' rectangle at the floor to a cylinderLength × tankHeight rectangle at its
                    ' top, integrated with the prismoid formula. Above it comes the full taper
                    ' plus a straight section. Example: floor 0.2 × 0.2, top 1 × 1, taper 0.5: at
                    ' level 0.5 both branches give 0.5 / 6 × 2.48 ≈ 0.207, so the curve is
                    ' continuous.
                    If (ActualLevel < tankWidth) Then

                        x1 = cylinderDiameter
                        y1 = cylinderHeight

                        x2 = cylinderDiameter + (cylinderLength - cylinderDiameter) * ActualLevel / tankWidth
                        y2 = cylinderHeight + (tankHeight - cylinderHeight) * ActualLevel / tankWidth
                        m_buff_2D = ActualLevel / 6 * ((2 * x1 + x2) * y1 + (2 * x2 + x1) * y2)
                    Else
                        m_buff_2D = tankWidth / 6 * ((2 * tankHeight + cylinderHeight) * cylinderLength + (2 * cylinderHeight + tankHeight) * cylinderDiameter) + (ActualLevel - tankWidth) * tankHeight * cylinderLength
                    End If
                Case 9
                    ' Slanted bottom: the sloping part rises tankLength − tankWidth, with
                    ' tankWidth clipped so this never goes negative. Below that height the section
                    ' is a triangle growing with level², and above it a rectangle. Example with
                    ' tankLength 3, tankWidth 2, tankHeight 1.5 and cylinderLength 2: level 0.5
                    ' gives 0.375, and level 2 gives 1.5 + 3 = 4.5.
                    If tankWidth > tankLength Then
                        tankWidth = tankLength
                    End If
                    If (ActualLevel < tankLength - tankWidth) Then
                        m_buff_2D = ActualLevel ^ 2 * tankHeight / (2 * (tankLength - tankWidth)) * cylinderLength
                    Else
                        m_buff_2D = (tankLength - tankWidth) * tankHeight / 2 * cylinderLength + (ActualLevel - (tankLength - tankWidth)) * tankHeight * cylinderLength
                    End If
            End Select

            ' The result is in cubic metres. Each listed unit code multiplies it by a fixed
            ' factor, codes 43 and 62 leave it unchanged, and any unlisted code keeps cubic
            ' metres.
            Select Case m_ActualStateInfo(STATE_UNIT_SELECTION).Prm(1).Value
                Case "43"
                    m_buff_2D *= 1
                Case "112"
                    m_buff_2D *= 35.31466672
                Case "46"
                    m_buff_2D *= 6.29214162
                Case "42"
                    m_buff_2D *= 219.9692483299
                Case "41"
                    m_buff_2D *= 1000
                Case "40"
                    m_buff_2D *= 264.172051242
                Case "65"
                    m_buff_2D *= 0.984206536
                Case "64"
                    m_buff_2D *= 1.10231707
                Case "62"
                    m_buff_2D *= 1
                Case "61"
                    m_buff_2D *= 1000
            End Select

            m_ActualTable.Y(RowIdx) = m_buff_2D



            StrBuffer = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(RowIdx), m_DisplayVolumeFormat)
            Functions.CUtils.SetDecimalSeparator(StrBuffer)
            fgTable.Item(RowIdx + 1, VOLUME_COLUMN_IDX) = CDbl(StrBuffer)

            RowIdx += 1
            ActualLevel += incrementLevel
            m_ActualTable.TableSize = RowIdx
        End While
        UploadTableToChart()


    End Sub

    ''' <summary>
    ''' Converts a length from the user's unit to metres by unit code; for example, 12 with code 47
    ''' gives 0.3048. Any other code leaves the function's default result, 0.
    ''' </summary>
    Private Function GetNewUnitValue(ByVal a_Value As Double, ByVal a_HartUnitCode As Integer) As Double

        Select Case a_HartUnitCode

            Case 45 ' m
                GetNewUnitValue = a_Value

            Case 48 ' cm
                GetNewUnitValue = a_Value * 0.01

            Case 49 ' mm
                GetNewUnitValue = a_Value * 0.001

            Case 47 ' inch
                GetNewUnitValue = a_Value * 0.0254

            Case 44 ' feet
                GetNewUnitValue = a_Value * 0.3048

        End Select

    End Function

    ''' <summary>
    ''' Inverse of GetNewUnitValue, converting metres to the user's length unit: 0.3048 m with code
    ''' 44 gives about 1.0. An unknown code also returns 0.
    ''' </summary>
    Private Function ConvertInUserUnitValue(ByVal a_Value As Double, ByVal a_HartUnitCode As Integer) As Double

        Select Case a_HartUnitCode

            Case 45 ' m
                ConvertInUserUnitValue = a_Value

            Case 48 ' cm
                ConvertInUserUnitValue = a_Value * 100

            Case 49 ' mm
                ConvertInUserUnitValue = a_Value * 1000

            Case 47 ' inch
                ConvertInUserUnitValue = a_Value * 39.37007874  '1m = 39,37007874inch

            Case 44 ' feet
                ConvertInUserUnitValue = a_Value * 3.2808399    '1m = 3,2808399Feet.

        End Select

    End Function

    ''' <summary>
    ''' Maps a unit code text to an HMI index: the ten second-column codes to 0 to 9, the five
    ''' length codes to 10 to 14, and the two flow codes to 15 and 16. Any other text returns
    ''' Nothing.
    ''' </summary>
    Private Function ConvertInHmiUnit(ByVal a_IdCode As String) As String

        Select Case a_IdCode

            Case "43"
                ConvertInHmiUnit = "0"

            Case "41"
                ConvertInHmiUnit = "1"

            Case "40"
                ConvertInHmiUnit = "2"

            Case "42"
                ConvertInHmiUnit = "3"

            Case "112"
                ConvertInHmiUnit = "4"

            Case "46"
                ConvertInHmiUnit = "5"
            Case "61"
                ConvertInHmiUnit = "6"
            Case "62"
                ConvertInHmiUnit = "7"
            Case "64"
                ConvertInHmiUnit = "8"
            Case "65"
                ConvertInHmiUnit = "9"


            Case "45"
                ConvertInHmiUnit = "10"
            Case "48"
                ConvertInHmiUnit = "11"
            Case "49"
                ConvertInHmiUnit = "12"
            Case "47"
                ConvertInHmiUnit = "13"
            Case "44"
                ConvertInHmiUnit = "14"

            Case "19"
                ConvertInHmiUnit = "15"
            Case "130" 'CUBIC_FEET_PER_HOUR
                ConvertInHmiUnit = "16"

        End Select

    End Function

#Region "Table and Chart manipulation"

    ''' <summary>
    ''' Checks a typed value before it is stored. Empty text clears the cell, and a negative
    ''' second-column value is refused. Otherwise the value must lie strictly between its
    ''' neighbours: levels rise down the table, and the second column rises or falls according to
    ''' IncreasingType. A refused value gets a message and the editor text is set back to the cell's
    ''' current value. Text that does not parse as a Single ends in the catch, which shows the
    ''' exception message.
    ''' </summary>
    Private Sub fgTable_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles fgTable.ValidateEdit

        Try
            If fgTable.Editor.Text = "" Then
                fgTable.Item(e.Row, e.Col) = Nothing
            Else
                Dim ValuSetByUser As Single = Single.Parse(fgTable.Editor.Text)
                If ValuSetByUser < 0 And e.Col = 2 Then
                    m_Message = Translator.GetEntry("ConversionTable_ValueLessZero")
                    AppEnvironment.ShowMessage(m_Message, "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Me.fgTable.Editor.Text = CStr(Me.fgTable.Item(e.Row, e.Col))
                    Exit Sub
                End If

                ' The bounds start out accepting anything and are narrowed to the neighbouring
                ' cells; an empty neighbour converts to 0 when assigned to a Single.
                Dim largerValue As Single = Single.MinValue
                Dim smallerValue As Single = Single.MaxValue

                Select Case e.Col

                    Case LEVEL_COLUMN_IDX
                        ' For levels, the row above is the lower bound and the row below, when
                        ' inside the table, the upper one. Example: with rows 0, 1 and 2, changing
                        ' the middle row to 2.5 is refused because 2.5 ≥ 2.
                        If e.Row > 1 Then
                            largerValue = fgTable.Item(e.Row - 1, e.Col)
                        End If
                        If e.Row < Me.m_ActualTable.TableSize Then
                            smallerValue = fgTable.Item(e.Row + 1, e.Col)
                        End If

                    Case 2

                        ' For the second column the direction comes from IncreasingType; in a
                        ' falling table the row above becomes the upper bound.
                        If e.Row > 2 Then
                            If m_ActualTable.IncreasingType = True Then
                                largerValue = fgTable.Item(e.Row - 1, e.Col)
                                If e.Row < Me.m_ActualTable.TableSize Then
                                    smallerValue = fgTable.Item(e.Row + 1, e.Col)
                                End If
                            Else
                                smallerValue = fgTable.Item(e.Row - 1, e.Col)
                                If e.Row < Me.m_ActualTable.TableSize Then
                                    largerValue = fgTable.Item(e.Row + 1, e.Col)
                                End If
                            End If
                        Else
                            ' Rows 1 and 2 define IncreasingType, so with only two rows and no
                            ' inserted row they are not checked. fgTable_AfterEdit then re-derives
                            ' the direction from whatever order they end up in.
                            If m_InsertedRow.ActiveState = True Or m_ActualTable.TableSize > 2 Then
                                If m_ActualTable.IncreasingType = True Then
                                    If e.Row = 1 Then

                                        smallerValue = fgTable.Item(e.Row + 1, e.Col)

                                    ElseIf e.Row = 2 Then
                                        largerValue = fgTable.Item(e.Row - 1, e.Col)
                                        If e.Row < Me.m_ActualTable.TableSize Then
                                            smallerValue = fgTable.Item(e.Row + 1, e.Col)
                                        End If
                                    End If

                                Else

                                    If e.Row = 1 Then
                                        largerValue = fgTable.Item(e.Row + 1, e.Col)

                                    ElseIf e.Row = 2 Then
                                        smallerValue = fgTable.Item(e.Row - 1, e.Col)
                                        If e.Row < Me.m_ActualTable.TableSize Then
                                            largerValue = fgTable.Item(e.Row + 1, e.Col)
                                        End If
                                    End If

                                End If
                            End If
                        End If
                End Select

                If ValuSetByUser <= largerValue Then
                    m_Message = Translator.GetEntry("ConversionTable_ValueIsSmall")
                    AppEnvironment.ShowMessage(m_Message & CStr(largerValue), "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Me.fgTable.Editor.Text = CStr(Me.fgTable.Item(e.Row, e.Col))
                End If

                If ValuSetByUser >= smallerValue Then
                    m_Message = Translator.GetEntry("ConversionTable_ValueIsLarge")
                    AppEnvironment.ShowMessage(m_Message & CStr(smallerValue), "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Me.fgTable.Editor.Text = CStr(Me.fgTable.Item(e.Row, e.Col))
                End If
            End If
        Catch ex As Exception
            AppEnvironment.ShowMessage(ex.Message, "Function: fgTable_ValidateEdit", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Stores an accepted value in the working table at index Row − 1 and writes it back rounded
    ''' through the display format. Filling both cells of the first row past the table extends
    ''' TableSize by one. A two-row table recomputes IncreasingType from its two second-column
    ''' values, which gives False when they are equal.
    ''' </summary>
    Private Sub fgTable_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgTable.AfterEdit

        Dim Row As Integer = e.Row
        Dim Col As Integer = e.Col

        Dim valueString As String

        If Not IsNothing(fgTable.Item(Row, Col)) Then

            If Col = LEVEL_COLUMN_IDX Then

                m_ActualTable.X(Row - 1) = CDbl(fgTable.Item(Row, Col))

                valueString = Functions.CUtils.GetFormattedValue(m_ActualTable.X(Row - 1), m_DisplayLevelFormat)

            ElseIf Col = VOLUME_COLUMN_IDX Then

                m_ActualTable.Y(Row - 1) = CDbl(fgTable.Item(Row, Col))

                valueString = Functions.CUtils.GetFormattedValue(m_ActualTable.Y(Row - 1), m_DisplayVolumeFormat)

            End If
            Functions.CUtils.SetDecimalSeparator(valueString)
            fgTable.Item(Row, Col) = CDbl(valueString)
        End If
        ' Grid row TableSize + 1 is the first empty row; once both of its cells hold values it
        ' joins the table.
        If e.Row = m_ActualTable.TableSize + 1 Then
            'User entered new row
            If Not IsNothing(fgTable.Item(e.Row, 1)) And Not IsNothing(fgTable.Item(e.Row, VOLUME_COLUMN_IDX)) Then
                m_ActualTable.TableSize = e.Row
            End If
        End If

        If m_ActualTable.TableSize = 2 Then
            If CDbl(fgTable.Item(1, VOLUME_COLUMN_IDX)) < CDbl(fgTable.Item(2, VOLUME_COLUMN_IDX)) Then
                m_ActualTable.IncreasingType = True
            Else
                m_ActualTable.IncreasingType = False
            End If
        End If


    End Sub


    ''' <summary>
    ''' Keeps editing inside a gap-free table. It looks for the first row from 1 to TableSize with
    ''' an empty level or second-column cell; if the selection is elsewhere, it warns and selects
    ''' that cell. With no gaps, a selection below the first empty row moves up to that row, keeping
    ''' the column, or using column 1 if the row-number column was chosen. Example: with 5 rows,
    ''' clicking row 9 column 2 selects row 6 column 2.
    ''' </summary>
    Private Sub PreventWrongSelection()
        Dim WrngCol As Integer = 0
        Dim WrngRow As Integer
        Dim row2jump As Integer = m_ActualTable.TableSize + 1

        For WrngRow = 1 To m_ActualTable.TableSize
            If IsNothing(fgTable.Item(WrngRow, LEVEL_COLUMN_IDX)) Then
                WrngCol = LEVEL_COLUMN_IDX
                Exit For
            End If

            If IsNothing(fgTable.Item(WrngRow, VOLUME_COLUMN_IDX)) Then
                WrngCol = VOLUME_COLUMN_IDX
                Exit For
            End If
        Next

        If WrngCol <> 0 Then 'found an holes in the table
            If Not (fgTable.Row = WrngRow) Or Not (fgTable.Col = WrngCol) Then
                AppEnvironment.ShowMessage(Translator.GetEntry("ConversionTable_PleaseFillCells"), "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Me.fgTable.Select(WrngRow, WrngCol)
            End If
        Else
            If fgTable.Row > row2jump Then
                If fgTable.Col = 0 Then
                    fgTable.Select(row2jump, 1)
                Else
                    fgTable.Select(row2jump, fgTable.Col)
                End If
            End If
        End If

    End Sub

    Private Sub fgTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgTable.Click, fgTable.DoubleClick
        PreventWrongSelection()
    End Sub
    Private Sub fgTable_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fgTable.MouseDown
        PreventWrongSelection()
    End Sub


    ''' <summary>
    ''' While an inserted row is open, moving off it with either cell empty brings a warning and a
    ''' return to its level cell; once both cells are filled the insert ends. The chart is refreshed
    ''' after every selection change.
    ''' </summary>
    Private Sub fgTable_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgTable.AfterRowColChange

        If m_InsertedRow.ActiveState = True Then
            If Me.m_InsertedRow.Row <> fgTable.Row Then
                If IsNothing(fgTable.Item(m_InsertedRow.Row, LEVEL_COLUMN_IDX)) Or IsNothing(fgTable.Item(m_InsertedRow.Row, VOLUME_COLUMN_IDX)) Then
                    AppEnvironment.ShowMessage(Translator.GetEntry("ConversionTable_PleaseFillCells"), "Conversion Table", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Me.fgTable.Select(m_InsertedRow.Row, 1)
                Else
                    m_InsertedRow.ActiveState = False
                End If
            End If
        End If
        UpdateChart()
    End Sub

#End Region



    ''' <summary>
    ''' Shows the picture for the chosen tank shape and redraws; UpdateGUI loads the same picture
    ''' again while the volume step is shown.
    ''' </summary>
    Private Sub TankShape_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TankShape.SelectedIndexChanged

        If TankShape.SelectedIndex = 0 Then
            LoadImage("Conversion\V1_Cylindrical_Horizontal.bmp")
        End If
        If TankShape.SelectedIndex = 1 Then
            LoadImage("Conversion\V2_Cylindrical_Horizontal_Ellipsoidal_Ellipsoidal.bmp")
        End If
        If TankShape.SelectedIndex = 2 Then
            LoadImage("Conversion\V3_Cylindrical_Horizontal_Hemispherical_Hemispherical.bmp")
        End If
        If TankShape.SelectedIndex = 3 Then
            LoadImage("Conversion\V4_Cylindrical_Vertical.bmp")
        End If
        If TankShape.SelectedIndex = 4 Then
            LoadImage("Conversion\V5_Cylindrical_Vertical_Ellipsoidal_Ellipsoidal.bmp")
        End If
        If TankShape.SelectedIndex = 5 Then
            LoadImage("Conversion\V6_Cylindrical_Vertical_Spherical_Spherical.bmp")
        End If
        If TankShape.SelectedIndex = 6 Then
            LoadImage("Conversion\V7_Spherical.bmp")
        End If
        If TankShape.SelectedIndex = 7 Then
            LoadImage("Conversion\V8_Rectangular_Vertical_Flat_Flat.bmp")
        End If
        If TankShape.SelectedIndex = 8 Then
            LoadImage("Conversion\V9_Rectangular_Vertical_Flat_Conical.bmp")
        End If
        If TankShape.SelectedIndex = 9 Then
            LoadImage("Conversion\V10_Rectangular_Vertical_Flat_Slant.bmp")
        End If

        UpdateGUI(False)
    End Sub
    Private Sub FlumeType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlumeType.SelectedIndexChanged
        UpdateGUI(False)
    End Sub
    ''' <summary>
    ''' Steps to the next shape, wrapping from the last shape to the first; with no selection (−1)
    ''' it goes to index 0.
    ''' </summary>
    Private Sub TankShapeSelector_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TankShapeSelectorNext.Click
        If TankShape.SelectedIndex < TankShape.Items.Count - 1 Then
            TankShape.SelectedIndex += 1
        Else
            TankShape.SelectedIndex = 0
        End If
        UpdateGUI(False)
    End Sub
    ''' <summary>
    ''' Steps back, wrapping from the first shape, or from no selection, to the last.
    ''' </summary>
    Private Sub TankShapeSelectorBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TankShapeSelectorBack.Click
        If TankShape.SelectedIndex > 0 Then
            TankShape.SelectedIndex -= 1
        Else
            TankShape.SelectedIndex = TankShape.Items.Count - 1
        End If
        UpdateGUI(False)
    End Sub


    ''' <summary>
    ''' Loads the shared tank geometry used by the integrals: R is the cylinder radius, L the
    ''' cylinder length and angleDeg the tilt. For a spherical cap, a value of at least R is read as
    ''' the sphere radius and the cap depth is derived from it. Otherwise the value is the depth and
    ''' the sphere radius is derived. Example: R = 1 and rL = 2 give a depth of 2 − √3 ≈ 0.268.
    ''' </summary>
    Private Sub setValues(ByVal leftCapMode As Integer, ByVal rightCapMode As Integer, ByVal rL As Double, ByVal rR As Double, ByVal R As Double, ByVal L As Double, ByVal angleDeg As Double)

        angleDegrees = angleDeg
        angleRadians = angleDeg * radian


        g_R = R
        g_L = L
        halfCylinder = g_L * 0.5

        If leftCapMode = SPHEREMODE And rL >= g_R Then
            leftMajorSphereRadius = rL
            g_rL = minorRadiusFromMajor(g_R, rL)
        Else
            g_rL = rL
            leftMajorSphereRadius = majorRadiusFromMinor(g_R, g_rL)
        End If

        If rightCapMode = SPHEREMODE And rR >= g_R Then
            rightMajorSphereRadius = rR
            g_rR = minorRadiusFromMajor(g_R, rR)
        Else
            g_rR = rR
            rightMajorSphereRadius = majorRadiusFromMinor(g_R, g_rR)
        End If

        g_sa = Math.Sin(angleRadians)
        g_ca = Math.Cos(angleRadians)
        g_ta = Math.Tan(angleRadians)

        ' Computed last because computeHalfHeight reads the angle, radius, half length and
        ' trigonometric values set above.
        leftTankHeight = computeHalfHeight(True, leftEndCapMode, g_rL, leftMajorSphereRadius)
        rightTankHeight = computeHalfHeight(False, rightEndCapMode, g_rR, rightMajorSphereRadius)

        maxHeight = leftTankHeight + rightTankHeight
        maxExtent = g_L + g_rL + g_rR

    End Sub

    ''' <summary>
    ''' Full volume of one cap of depth r on the cylinder radius g_R: a half ellipsoid gives 2/3 · π
    ''' · R² · r, a cone 1/3 · π · R² · r, and a spherical cap π/6 · (3R² + r²) · r. With R = r = 1
    ''' both the ellipse and the sphere give ≈ 2.094, a hemisphere.
    ''' </summary>
    Private Function endCapVolume(ByVal endCapMode As Integer, ByVal r As Double) As Double
        Dim v As Double

        Select Case endCapMode
            Case ELLIPSEMODE
                v = Math.PI * g_R * g_R * r * 2 / 3
            Case CONICMODE
                v = Math.PI * g_R * g_R * r * 1 / 3
            Case SPHEREMODE
                v = Math.PI / 6.0 * (3.0 * g_R * g_R + r * r) * r
            Case Else
                v = Double.NaN
        End Select

        Return v
    End Function


    ''' <summary>
    ''' Outer surface of one cap: (1 + r/R) · π · R² for the ellipse, which is 2πR² for a
    ''' hemisphere. The cone gives the lateral area π · R · √(R² + r²), and the sphere cap 2π · r ·
    ''' mr, with mr the sphere radius.
    ''' </summary>
    Private Function endCapArea2(ByVal endCapMode As Integer, ByVal R As Double, ByVal val_r As Double, ByVal mr As Double) As Double
        Dim a As Double

        Select Case endCapMode
            Case ELLIPSEMODE
                a = (1.0 + val_r / R) * Math.PI * R * R
            Case CONICMODE
                a = Math.Sqrt(R * R + val_r * val_r) * R * Math.PI
            Case SPHEREMODE
                a = 2 * Math.PI * val_r * mr
            Case Else
                a = Double.NaN
        End Select

        Return a
    End Function

    Private Function endCapArea(ByVal leftCap As Boolean) As Double
        Dim a As Double

        If leftCap Then
            a = endCapArea2(leftEndCapMode, g_R, g_rL, leftMajorSphereRadius)
        Else
            a = endCapArea2(rightEndCapMode, g_R, g_rR, rightMajorSphereRadius)
        End If

        Return a
    End Function

    Private Function fullCylinderVolume() As Double
        Dim v As Double
        v = Math.PI * g_R * g_R * g_L
        Return v
    End Function

    Private Function fullCylinderSurfaceArea() As Double
        Dim a As Double
        a = 2 * Math.PI * g_R * g_L
        Return a
    End Function

    Private Function fullTankVolume() As Double
        Return fullCylinderVolume() + endCapVolume(leftEndCapMode, g_rL) + endCapVolume(rightEndCapMode, g_rR)
    End Function

    ''' <summary>
    ''' Area of a circle of radius r that lies below a line at height y from its centre. It is zero
    ''' when the line is under the circle or r is not positive, and the full πr² when the line is
    ''' above it. Otherwise it is r² · acos(−y/r) + y · √(r² − y²). Example: y = 0 gives r² · π/2,
    ''' half the circle.
    ''' </summary>
    Private Function circleAreaMinusSegment(ByVal r As Double, ByVal y As Double) As Double
        Dim a As Double

        If y < -r Or r <= 0 Then
            a = 0
        Else
            If y > r Then
                a = Math.PI * r * r
            Else
                a = r * r * Math.Acos(-y / r) + y * Math.Sqrt(r * r - y * y)
            End If
        End If

        Return a
    End Function

    ''' <summary>
    ''' Liquid volume in one cap between axis positions ax and bx, by the midpoint rule over
    ''' endCapIntegrationSteps slices. Each slice is a circle whose radius follows the cap profile,
    ''' and circleAreaMinusSegment gives its wetted area for the level projected onto that slice. A
    ''' zero depth or zero width gives 0. A level above the whole cap gives the full cap volume and
    ''' one below it gives 0, without slicing. A negative depth flips the sign.
    ''' </summary>
    Private Function endCapIntegral(ByVal ax As Double, ByVal bx As Double, ByVal rev As Boolean, ByVal y As Double, ByVal endCapMode As Integer, ByVal vg_r As Double, ByVal sphereRadius As Double) As Double
        Dim area As Double

        If vg_r = 0 Or bx - ax = 0 Then
            area = 0
        Else

            Dim j As Integer
            Dim yr As Double
            Dim sign As Double = 1.0

            area = 0.0

            If vg_r < 0 Then
                sign = -sign
                vg_r = -vg_r
            End If

            ' Level relative to the axis at each end of the cap, after the tilt raises the axis by
            ' g_sa per unit of length.
            Dim y0 As Double = y - g_sa * ax
            Dim y1 As Double = y - g_sa * bx

            If y0 >= g_R And y1 >= g_R Then
                area = endCapVolume(endCapMode, vg_r) * sign
            Else
                If y0 <= -g_R And y1 <= -g_R Then
                    area = 0
                Else

                    Dim r As Double
                    Dim steps As Integer = endCapIntegrationSteps

                    Dim t As Double
                    Dim ratio As Double
                    Dim yt0 As Double
                    Dim tmp As Double
                    Dim pradius As Double
                    Dim width As Double
                    Dim hsteps As Double
                    Dim step1 As Double
                    Dim yo As Double

                    If ax > bx Then
                        tmp = ax
                        ax = bx
                        bx = tmp
                    End If

                    ' ratio scales the profile so the slice radius reaches g_R at the cylinder
                    ' joint, where the profile reaches the cap depth.
                    ratio = g_R / vg_r
                    pradius = 2 * vg_r
                    width = bx - ax
                    step1 = width / steps
                    hsteps = step1 * 0.5

                    Select Case endCapMode
                        Case ELLIPSEMODE
                            ' Ellipse profile r = ratio · √((2 · depth − s) · s) over a span of
                            ' twice the depth. The left cap uses the first half, growing from 0 to
                            ' R, and rev shifts the right cap to the second half, shrinking from R
                            ' to 0.
                            If Not rev Then
                                yo = 0
                            Else
                                yo = vg_r
                            End If
                            For j = 0 To steps - 1
                                t = hsteps + j * step1
                                yt0 = t + yo
                                r = (pradius - yt0) * yt0
                                r = Math.Sqrt(r) * ratio
                                yr = y - g_sa * (t + ax)
                                ' At 90 degrees g_ca is a tiny non-zero number in floating point,
                                ' so yr / g_ca becomes huge and each slice counts as full or
                                ' empty. At 0 degrees it is 1 and every slice sees the same level.
                                area += circleAreaMinusSegment(r, yr / g_ca)
                            Next
                        Case CONICMODE

                            If Not rev Then
                                yo = 0
                            Else
                                yo = vg_r
                            End If

                            For j = 0 To steps - 1
                                t = hsteps + j * step1
                                yt0 = t + yo
                                yr = pradius - yt0
                                ' Cone profile: the radius grows linearly from the tip, taking the
                                ' smaller of the distances to either end of the doubled span.
                                If yr < yt0 Then
                                    r = yr * ratio
                                Else
                                    r = yt0 * ratio
                                End If
                                yr = y - g_sa * (t + ax)
                                area += circleAreaMinusSegment(r, yr / g_ca)

                            Next

                        Case SPHEREMODE

                            ' Sphere profile: slices are placed on the sphere of radius
                            ' sphereRadius, starting at −sphereRadius for the left cap and ending
                            ' at +sphereRadius for the right. Each cap therefore runs between its
                            ' tip and the rim, where the radius is R.
                            If rev Then
                                yo = sphereRadius - width
                            Else
                                yo = -sphereRadius
                            End If
                            Dim sr2 As Double = sphereRadius * sphereRadius

                            For j = 0 To steps - 1
                                t = hsteps + j * step1
                                tmp = t + yo

                                r = Math.Sqrt(sr2 - tmp * tmp)
                                yr = y - g_sa * (t + ax)
                                area += circleAreaMinusSegment(r, yr / g_ca)
                            Next

                    End Select

                    ' The sum of slice areas times the slice width is the volume.
                    area *= step1 * sign

                End If
            End If
        End If

        Return area
    End Function


    ''' <summary>
    ''' Liquid volume in the cylinder between ax and bx. A level above or below the whole cylinder
    ''' short-cuts to the full volume or 0. Vertical tanks use the exact π · R² times the filled
    ''' length. Horizontal tanks need one slice because every slice has the same wetted area, and
    ''' other tilts use cylinderIntegrationSteps midpoint slices.
    ''' </summary>
    Private Function cylinderIntegral(ByVal ax As Double, ByVal bx As Double, ByVal y As Double) As Double
        Dim area As Double = 0
        Dim sign As Double = 1.0

        If g_L = 0 Or bx - ax = 0 Then
            area = 0
        Else
            Dim yr0 As Double
            Dim yr1 As Double

            If g_L < 0 Then
                sign = -sign
            End If

            If ax > bx Then
                Dim tmp As Double = ax
                ax = bx
                bx = tmp
            End If

            yr0 = y - g_sa * ax
            yr1 = y - g_sa * bx

            If yr0 >= g_R And yr1 >= g_R Then
                area = fullCylinderVolume()
            Else
                If yr0 <= -g_R And yr1 <= -g_R Then
                    area = 0
                Else

                    If angleDegrees = 90 Then
                        ' Clamping makes a level below the cylinder give 0 and one above it the
                        ' full length. Example: R = 1, ax = −1 and y = 0 give π ≈ 3.14, half of a
                        ' cylinder of length 2.
                        y = Math.Min(y, bx)
                        y = Math.Max(y, ax)
                        area = Math.PI * g_R * g_R * (y - ax)
                    Else
                        Dim i As Integer
                        Dim steps As Integer

                        If angleDegrees = 0 Then
                            steps = 1
                        Else
                            steps = cylinderIntegrationSteps
                        End If

                        Dim step1 As Double = (bx - ax) / steps
                        Dim hstep As Double = step1 * 0.5
                        Dim t As Double
                        Dim yr As Double

                        For i = 0 To steps - 1
                            t = hstep + i * step1
                            yr = y - g_sa * (t + ax)
                            area += circleAreaMinusSegment(g_R, yr / g_ca)
                        Next

                        area *= step1 * sign
                    End If
                End If
            End If
        End If

        cylinderIntegral = area
    End Function


    ''' <summary>
    ''' Adds the parts selected by mode: the left cap from −halfCylinder − g_rL to −halfCylinder,
    ''' the cylinder, and the right cap mirrored with rev set. A NaN level is returned as NaN
    ''' without integrating. The cap-mode parameters shadow the fields of the same names.
    ''' </summary>
    Private Function performIntegral(ByVal mode As Integer, ByVal y As Double, ByVal leftEndCapMode As Integer, ByVal rightEndCapMode As Integer) As Double
        If Double.IsNaN(y) Then
            performIntegral = y
        Else
            Dim a As Double = 0
            Dim b As Double = 0
            Dim c As Double = 0
            ' Check for left ellipse
            If (mode And LEFTELLIPSE) <> 0 Then
                a = endCapIntegral(-halfCylinder - g_rL, -halfCylinder, False, y, leftEndCapMode, g_rL, leftMajorSphereRadius)
            End If

            ' Check for cylinder 
            If (mode And CYLINDER) <> 0 Then
                b = cylinderIntegral(-halfCylinder, halfCylinder, y)
            End If

            ' Check for right ellipse
            If (mode And RIGHTELLIPSE) <> 0 Then
                c = endCapIntegral(halfCylinder, halfCylinder + g_rR, True, y, rightEndCapMode, g_rR, rightMajorSphereRadius)
            End If

            performIntegral = a + b + c
        End If
    End Function

    ''' <summary>
    ''' Levels arrive measured from the tank bottom; subtracting leftTankHeight makes them relative
    ''' to the axis centre the integrals work from. Example: for a horizontal tank with R = 1, level
    ''' 1 becomes 0, the half-full point.
    ''' </summary>
    Private Function performFullIntegral(ByVal y As Double, ByVal leftEndCapMode As Integer, ByVal rightEndCapMode As Integer) As Double
        Return performIntegral(LEFTELLIPSE + CYLINDER + RIGHTELLIPSE, y - leftTankHeight, leftEndCapMode, rightEndCapMode)
    End Function

    ''' <summary>
    ''' Vertical distance from the axis centre to the end of the tank on one side. For a vertical
    ''' tank it is halfCylinder plus the cap depth, and for a horizontal one the radius. For other
    ''' tilts it is the projected half length plus a term that depends on the cap shape; without a
    ''' cap this is halfCylinder · sin + R · cos.
    ''' </summary>
    Private Function computeHalfHeight(ByVal leftEnd As Boolean, ByVal endCapMode As Integer, ByVal vg_r As Double, ByVal majorSphereRadius As Double) As Double
        Dim height As Double

        If angleDegrees = 90 Then
            height = halfCylinder + vg_r
        ElseIf angleDegrees = 0 Then
            height = g_R
        Else
            Dim tmp3 As Double
            Dim temp1 As Double

            tmp3 = g_R * g_ca
            temp1 = halfCylinder * g_sa

            If vg_r = 0 Then
                height = temp1 + tmp3
            Else
                Dim temp2 As Double = vg_r * g_sa

                Select Case endCapMode

                    Case ELLIPSEMODE
                        height = temp1 + tmp3 + Math.Sqrt(tmp3 * tmp3 + temp2 * temp2) - g_R * g_ca
                    Case CONICMODE
                        height = (temp2 - tmp3)
                        If height > 0 Then
                            height = temp1 + tmp3 + height
                        Else
                            height = temp1 + tmp3
                        End If

                    Case SPHEREMODE
                        ' For a spherical cap, whether the sphere radius is below half the
                        ' cylinder length, and the tilt compared with atan(halfCylinder / R),
                        ' select which of three height formulas applies.
                        Dim heightInc As Boolean = majorSphereRadius < halfCylinder
                        Dim endAngle As Double = Math.Atan(halfCylinder / g_R)

                        If Not heightInc Then
                            If angleRadians < endAngle Then
                                height = temp1 + tmp3
                            Else
                                Dim temp4 As Double = vg_r * g_sa
                                Dim temp5 As Double = g_R * g_ca
                                height = Math.Sqrt(temp4 * temp4 + temp5 * temp5)
                                height = temp1 + height
                            End If
                        Else
                            Dim d5 As Double

                            If tmp3 > vg_r Then
                                d5 = tmp3
                            Else
                                d5 = vg_r
                            End If

                            height = temp1 + d5
                        End If

                    Case Else
                        height = Double.NaN
                End Select
            End If
        End If


        Return height
    End Function


    Private Function tankVolumeForHeight(ByVal y As Double) As Double
        Dim v As Double

        v = performFullIntegral(y, leftEndCapMode, rightEndCapMode)

        tankVolumeForHeight = v
    End Function


    Private Function volumeForHeightCore(ByVal y As Double) As Double
        Return tankVolumeForHeight(y)
    End Function

    ''' <summary>
    ''' Radius of the sphere through a rim circle of radius R with a cap of depth vr: (R² + vr²) /
    ''' (2 · vr). Example: R = 1 and vr = 1 give 1. A depth of 0 or less gives NaN.
    ''' </summary>
    Private Function majorRadiusFromMinor(ByVal R As Double, ByVal vr As Double) As Double
        Dim mr As Double
        If vr > 0 Then
            mr = (R * R + vr * vr) / (2 * vr)
        Else
            mr = Double.NaN
        End If

        majorRadiusFromMinor = mr
    End Function

    ''' <summary>
    ''' Cap depth for a sphere of radius sr over a rim of radius R: sr − √(sr² − R²). Example: sr =
    ''' 2 and R = 1 give ≈ 0.268. setValues calls it only when sr ≥ R, so the root stays real.
    ''' </summary>
    Private Function minorRadiusFromMajor(ByVal R As Double, ByVal sr As Double) As Double
        minorRadiusFromMajor = sr - Math.Sqrt(sr * sr - R * R)
    End Function

   

    ''' <summary>
    ''' Writes the table as semicolon-separated lines under a Level;Conversion header, one line per
    ''' row. Values come from the grid cells, so the file holds the rounded numbers.
    ''' Convert.ToString writes them with the current culture's decimal separator. Export runs only
    ''' when the environment enables private dialogs; an existing file is deleted first, and errors
    ''' are swallowed.
    ''' </summary>
    Private Sub Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Export.Click
        Dim file_path As String = ""

        If AppEnvironment.PrivateDialogEnabled = True Then

            Try
                ' Fill SaveFileDialog1 properties. 
                Me.SaveFileDialog1.InitialDirectory = AppEnvironment.AppPath
                Me.SaveFileDialog1.DefaultExt = "csv"
                Me.SaveFileDialog1.Title = "Export Conversion Table"
                Me.SaveFileDialog1.AddExtension = True
                Me.SaveFileDialog1.Filter = "CSV files (*.csv)|*.csv"

                ' Call ShowDialog. If the return value is OK, then store the file path. 
                If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    file_path = SaveFileDialog1.FileName

                    ' delete file if exists
                    If System.IO.File.Exists(file_path) Then
                        Try
                            System.IO.File.Delete(file_path)
                        Catch ex As Exception
                        End Try
                    End If

                    ' Create text writer
                    Dim tw As System.IO.StreamWriter = System.IO.File.CreateText(file_path)


                    tw.WriteLine("Level;" & "Conversion")
                    Dim i As Integer = 0
                    For i = 0 To m_ActualTable.TableSize - 1
                        tw.WriteLine(Convert.ToString(fgTable.Item(i + 1, LEVEL_COLUMN_IDX)) + ";" + Convert.ToString(fgTable.Item(i + 1, VOLUME_COLUMN_IDX)))
                    Next
                    tw.Close()

                End If

            Catch ex As Exception
            End Try

        Else
            AppEnvironment.ShowMessage(Translator.GetEntry("msg_PrivateDialogDisabled"), Translator.GetEntry("Ctrl_ExportImport"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
    End Sub

End Class
