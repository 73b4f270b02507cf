Partial Class CConversionTable_2
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUI

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonImport As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents btnDelete As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btn_DeleteTable As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart
    Friend WithEvents fgTable As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnInsert As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents btnAccept As JALDETO.GUI.Controls.CJaldetoButton

    'Required by the Designer.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.C1Chart1 = New C1.Win.C1Chart.C1Chart
        Me.fgTable = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnAccept = New JALDETO.GUI.Controls.CJaldetoButton
        Me.btnInsert = New JALDETO.GUI.Controls.CJaldetoButton
        Me.btnDelete = New JALDETO.GUI.Controls.CJaldetoButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btn_DeleteTable = New JALDETO.GUI.Controls.CJaldetoButton
        Me.ButtonImport = New JALDETO.GUI.Controls.CJaldetoButton
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Chart1
        '
        Me.C1Chart1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1Chart1.BackColor = System.Drawing.Color.White
        Me.C1Chart1.Location = New System.Drawing.Point(340, 48)
        Me.C1Chart1.Name = "C1Chart1"
        Me.C1Chart1.PropBag = "<?xml version=""1.0""?><Chart2DPropBag Version=""1.0.20063.16228""><StyleCollection>" & _
            "<NamedStyle Name=""PlotArea"" ParentName=""Area"" StyleData=""GradientStyle=None;Border=None,ControlText,1;BackColor2=;BackColor=White;Opaque=True;HatchStyle=None;"" />" & _
            "<NamedStyle Name=""Legend"" ParentName=""Legend.default"" />" & _
            "<NamedStyle Name=""Footer"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" />" & _
            "<NamedStyle Name=""Area"" ParentName=""Area.default"" StyleData=""Border=None,ControlDark,1;BackColor=White;Rounding=10 10 10 10;"" />" & _
            "<NamedStyle Name=""Control"" ParentName=""Control.default"" StyleData=""Border=Solid,ControlDark,1;BackColor=White;"" />" & _
            "<NamedStyle Name=""LabelStyleDefault.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;BackColor=Transparent;"" />" & _
            "<NamedStyle Name=""AxisY"" ParentName=""Area"" StyleData=""Font=Arial, 9pt;AlignVert=Center;AlignHorz=Near;ForeColor=ControlDarkDark;Rotation=Rotate270;"" />" & _
            "<NamedStyle Name=""AxisX"" ParentName=""Area"" StyleData=""Font=Arial, 9pt;AlignVert=Bottom;AlignHorz=Center;ForeColor=ControlDarkDark;Rotation=Rotate0;"" />" & _
            "<NamedStyle Name=""LabelStyleDefault"" ParentName=""LabelStyleDefault.default"" />" & _
            "<NamedStyle Name=""Legend.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;Wrap=False;AlignVert=Top;"" />" & _
            "<NamedStyle Name=""Header"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" />" & _
            "<NamedStyle Name=""Control.default"" ParentName="""" StyleData=""ForeColor=ControlText;Border=None,Transparent,1;BackColor=Control;"" />" & _
            "<NamedStyle Name=""AxisY2"" ParentName=""Area"" StyleData=""Rotation=Rotate90;AlignHorz=Far;AlignVert=Center;"" />" & _
            "<NamedStyle Name=""Area.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;AlignVert=Top;"" />" & _
            "</StyleCollection><ChartGroupsCollection><ChartGroup Name=""Group1"" Use3D=""False""><DataSerializer DefaultSet=""True""><DataSeriesCollection><DataSeriesSerializer>" & _
            "<LineStyle Thickness=""2"" Color=""WindowText"" /><SymbolStyle Color=""LightPink"" OutlineColor=""DeepPink"" Shape=""Dot"" /><DataTypes>Single;Single;Double;Double;Double</DataTypes>" & _
            "</DataSeriesSerializer></DataSeriesCollection></DataSerializer></ChartGroup><ChartGroup Name=""Group2""><DataSerializer /></ChartGroup></ChartGroupsCollection>" & _
            "<Header Compass=""North"" Visible=""False"" /><Footer Compass=""South"" Visible=""False"" /><Legend Compass=""East"" Visible=""False"" /><ChartArea /><Axes>" & _
            "<Axis Max=""1"" Min=""0"" UnitMajor=""0.1"" UnitMinor=""0.05"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""True"" AutoMin=""True"" _onTop=""-1"" Compass=""South""><GridMajor Visible=""True"" Spacing=""0.1"" /></Axis>" & _
            "<Axis Max=""1"" Min=""0"" UnitMajor=""0.1"" UnitMinor=""0.05"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""True"" AutoMin=""True"" _onTop=""-1"" Compass=""West""><GridMajor Visible=""True"" Spacing=""0.1"" /></Axis>" & _
            "<Axis Max=""0"" Min=""0"" UnitMajor=""0"" UnitMinor=""0"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""True"" AutoMin=""True"" Compass=""East"" /></Axes></Chart2DPropBag>"
        Me.C1Chart1.Size = New System.Drawing.Size(320, 360)
        Me.C1Chart1.TabIndex = 12
        '
        'fgTable
        '
        Me.fgTable.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgTable.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.fgTable.ColumnInfo = "3,0,0,0,0,85,Columns:0{Width:60;AllowSorting:False;AllowResizing:False;AllowEdit" & _
            "ing:False;Style:""DataType:System.String;TextAlign:CenterCenter;"";StyleFixed:""TextA" & _
            "lign:CenterCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:110;AllowSorting:False;AllowResizing:False;Style:""DataTy" & _
            "pe:System.Double;TextAlign:LeftCenter;"";StyleFixed:""TextAlign:CenterCenter;"";}" & _
            Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:110;AllowSorting:False;AllowResizing:False;Style:""DataType:System.Dou" & _
            "ble;TextAlign:LeftCenter;"";StyleFixed:""TextAlign:CenterCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.fgTable.ExtendLastCol = True
        Me.fgTable.Location = New System.Drawing.Point(21, 48)
        Me.fgTable.Name = "fgTable"
        Me.fgTable.Rows.Count = 51
        Me.fgTable.Rows.DefaultSize = 17
        Me.fgTable.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.fgTable.Size = New System.Drawing.Size(300, 360)
        Me.fgTable.StyleInfo = "Normal{Font:Arial, 9pt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Alternate{}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Focus{}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Editor{}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "NewRow{}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "SelectedColumnHeader{}" & Global.Microsoft.VisualBasic.ChrW(9) & "SelectedRowHeader{}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.fgTable.TabIndex = 13
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnAccept.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAccept.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnAccept.Location = New System.Drawing.Point(416, 440)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.ParentBackColorWhite = False
        Me.btnAccept.Size = New System.Drawing.Size(120, 21)
        Me.btnAccept.StyleGuide = JALDETO.GUI.eStyleGuide.A
        Me.btnAccept.TabIndex = 14
        Me.btnAccept.Text = "Accept table"
        Me.btnAccept.TranslatorKey = ""
        '
        'btnInsert
        '
        Me.btnInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnInsert.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnInsert.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInsert.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnInsert.Location = New System.Drawing.Point(8, 440)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.ParentBackColorWhite = False
        Me.btnInsert.Size = New System.Drawing.Size(120, 21)
        Me.btnInsert.StyleGuide = JALDETO.GUI.eStyleGuide.A
        Me.btnInsert.TabIndex = 15
        Me.btnInsert.Text = "Insert point"
        Me.btnInsert.TranslatorKey = ""
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnDelete.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnDelete.Location = New System.Drawing.Point(136, 440)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.ParentBackColorWhite = False
        Me.btnDelete.Size = New System.Drawing.Size(120, 21)
        Me.btnDelete.StyleGuide = JALDETO.GUI.eStyleGuide.A
        Me.btnDelete.TabIndex = 16
        Me.btnDelete.Text = "Delete point"
        Me.btnDelete.TranslatorKey = ""
        '
        'lblHeader
        '
        Me.lblHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.lblHeader.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(672, 32)
        Me.lblHeader.TabIndex = 17
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 416)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(672, 72)
        Me.Label2.TabIndex = 18
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_DeleteTable
        '
        Me.btn_DeleteTable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_DeleteTable.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btn_DeleteTable.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_DeleteTable.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btn_DeleteTable.Location = New System.Drawing.Point(544, 440)
        Me.btn_DeleteTable.Name = "btn_DeleteTable"
        Me.btn_DeleteTable.ParentBackColorWhite = False
        Me.btn_DeleteTable.Size = New System.Drawing.Size(120, 21)
        Me.btn_DeleteTable.StyleGuide = JALDETO.GUI.eStyleGuide.A
        Me.btn_DeleteTable.TabIndex = 19
        Me.btn_DeleteTable.Text = "Delete table"
        Me.btn_DeleteTable.TranslatorKey = ""
        '
        'ButtonImport
        '
        Me.ButtonImport.AccessibleDescription = ""
        Me.ButtonImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonImport.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ButtonImport.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonImport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ButtonImport.Location = New System.Drawing.Point(272, 440)
        Me.ButtonImport.Name = "ButtonImport"
        Me.ButtonImport.ParentBackColorWhite = False
        Me.ButtonImport.Size = New System.Drawing.Size(128, 21)
        Me.ButtonImport.StyleGuide = JALDETO.GUI.eStyleGuide.A
        Me.ButtonImport.TabIndex = 21
        Me.ButtonImport.Text = "Import CSV File"
        Me.ToolTip1.SetToolTip(Me.ButtonImport, "_")
        Me.ButtonImport.TranslatorKey = ""
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "CSV Files (*.csv)|*.csv|All Files(*.*)|*.*"
        '
        'CConversionTable_2
        '
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(672, 488)
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.ButtonImport)
        Me.Controls.Add(Me.btn_DeleteTable)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnInsert)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.fgTable)
        Me.Controls.Add(Me.C1Chart1)
        Me.Controls.Add(Me.Label2)
        Me.Name = "CConversionTable_2"
        Me.Size = New System.Drawing.Size(672, 488)
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
