Partial Class CMethodConversionSetup
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    ' ---------------------------------------------------------------------
    ' Do not modify the following procedure. It is created by visual 
    'studio during design. 
    ' ---------------------------------------------------------------------
    Friend WithEvents SepPanel As System.Windows.Forms.Panel
    Friend WithEvents ctlInfoPage As CSetupInfo
    Friend WithEvents TankShape As System.Windows.Forms.ComboBox
    Friend WithEvents fgTable As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents FlumeType As System.Windows.Forms.ComboBox
    Friend WithEvents TankShapeSelectorNext As System.Windows.Forms.Button
    Friend WithEvents TankShapeSelectorBack As System.Windows.Forms.Button
    Friend WithEvents Export As System.Windows.Forms.Button
    Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.SepPanel = New System.Windows.Forms.Panel()
        Me.ctlInfoPage = New CSetupInfo()
        Me.fgTable = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1Chart1 = New C1.Win.C1Chart.C1Chart()
        Me.TankShape = New System.Windows.Forms.ComboBox()
        Me.FlumeType = New System.Windows.Forms.ComboBox()
        Me.TankShapeSelectorNext = New System.Windows.Forms.Button()
        Me.TankShapeSelectorBack = New System.Windows.Forms.Button()
        Me.Export = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        CType(Me.fgTable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CJaldetoProgressBar1
        '
        Me.CJaldetoProgressBar1.Location = New System.Drawing.Point(0, 312)
        Me.CJaldetoProgressBar1.Name = "CJaldetoProgressBar1"
        Me.CJaldetoProgressBar1.Size = New System.Drawing.Size(656, 72)
        Me.CJaldetoProgressBar1.Steps = 5
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Location = New System.Drawing.Point(495, 32)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(350, 280)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 16
        Me.PictureBox1.TabStop = False
        '
        'SepPanel
        '
        Me.SepPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SepPanel.BackColor = System.Drawing.Color.SkyBlue
        Me.SepPanel.Location = New System.Drawing.Point(464, 32)
        Me.SepPanel.Name = "SepPanel"
        Me.SepPanel.Size = New System.Drawing.Size(5, 280)
        Me.SepPanel.TabIndex = 17
        '
        'ctlInfoPage
        '
        Me.ctlInfoPage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ctlInfoPage.Location = New System.Drawing.Point(0, 32)
        Me.ctlInfoPage.Name = "ctlInfoPage"
        Me.ctlInfoPage.Size = New System.Drawing.Size(520, 272)
        Me.ctlInfoPage.TabIndex = 18
        Me.ctlInfoPage.TextOnly = False
        '
        'fgTable
        '
        Me.fgTable.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgTable.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.fgTable.ColumnInfo = "3,0,0,0,0,85,Columns:0{Width:60;AllowSorting:False;AllowResizing:False;AllowEditi" & _
            "ng:False;Style:""DataType:System.String;TextAlign:CenterCenter;"";StyleFixed:""Text" & _
            "Align:CenterCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:110;AllowSorting:False;AllowResizing:False;Style:""DataType" & _
            ":System.Double;TextAlign:LeftCenter;"";StyleFixed:""TextAlign:CenterCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Widt" & _
            "h:110;AllowSorting:False;AllowResizing:False;Style:""DataType:System.Double;TextA" & _
            "lign:LeftCenter;"";StyleFixed:""TextAlign:CenterCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me.fgTable.ExtendLastCol = True
        Me.fgTable.Location = New System.Drawing.Point(8, 40)
        Me.fgTable.Name = "fgTable"
        Me.fgTable.Rows.Count = 51
        Me.fgTable.Rows.DefaultSize = 17
        Me.fgTable.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.fgTable.Size = New System.Drawing.Size(288, 240)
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
        Me.fgTable.TabIndex = 19
        '
        'C1Chart1
        '
        Me.C1Chart1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1Chart1.BackColor = System.Drawing.Color.White
        Me.C1Chart1.Location = New System.Drawing.Point(376, 40)
        Me.C1Chart1.Name = "C1Chart1"
        Me.C1Chart1.PropBag = "<?xml version=""1.0""?><Chart2DPropBag Version=""1.0.20063.16228""><StyleCollection>" & _
            "<NamedStyle Name=""PlotArea"" ParentName=""Area"" StyleData=""GradientStyle=None;Border=None,ControlText,1;BackColor2=;BackColor=White;Opaque=True;HatchStyle=None;"" />" & _
            "<NamedStyle Name=""Legend"" ParentName=""Legend.default"" />" & _
            "<NamedStyle Name=""Footer"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" />" & _
            "<NamedStyle Name=""Area"" ParentName=""Area.default"" StyleData=""Border=None,ControlDark,1;BackColor=White;Rounding=10 10 10 10;"" />" & _
            "<NamedStyle Name=""Control"" ParentName=""Control.default"" StyleData=""Border=Solid,ControlDark,1;BackColor=White;"" />" & _
            "<NamedStyle Name=""LabelStyleDefault.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;BackColor=Transparent;"" />" & _
            "<NamedStyle Name=""AxisY"" ParentName=""Area"" StyleData=""Font=Arial, 9pt;AlignVert=Center;Rotation=Rotate270;ForeColor=ControlDarkDark;AlignHorz=Near;"" />" & _
            "<NamedStyle Name=""AxisX"" ParentName=""Area"" StyleData=""Font=Arial, 9pt;AlignVert=Bottom;Rotation=Rotate0;ForeColor=ControlDarkDark;AlignHorz=Center;"" />" & _
            "<NamedStyle Name=""LabelStyleDefault"" ParentName=""LabelStyleDefault.default"" />" & _
            "<NamedStyle Name=""Legend.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;Wrap=False;AlignVert=Top;"" />" & _
            "<NamedStyle Name=""Header"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" />" & _
            "<NamedStyle Name=""Control.default"" ParentName="""" StyleData=""ForeColor=ControlText;Border=None,Transparent,1;BackColor=Control;"" />" & _
            "<NamedStyle Name=""AxisY2"" ParentName=""Area"" StyleData=""Rotation=Rotate90;AlignHorz=Far;AlignVert=Center;"" />" & _
            "<NamedStyle Name=""Area.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;AlignVert=Top;"" />" & _
            "</StyleCollection><ChartGroupsCollection><ChartGroup Name=""Group1"" Use3D=""False""><DataSerializer DefaultSet=""True""><DataSeriesCollection><DataSeriesSerializer>" & _
            "<LineStyle Thickness=""2"" Color=""WindowText"" /><SymbolStyle Color=""LightPink"" OutlineColor=""DeepPink"" Shape=""Dot"" />" & _
            "<DataTypes>Single;Single;Double;Double;Double</DataTypes></DataSeriesSerializer></DataSeriesCollection></DataSerializer></ChartGroup>" & _
            "<ChartGroup Name=""Group2""><DataSerializer /></ChartGroup></ChartGroupsCollection>" & _
            "<Header Compass=""North"" Visible=""False"" /><Footer Compass=""South"" Visible=""False"" /><Legend Compass=""East"" Visible=""False"" /><ChartArea />" & _
            "<Axes><Axis Max=""1"" Min=""0"" UnitMajor=""0.1"" UnitMinor=""0.05"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""True"" AutoMin=""True"" _onTop=""-1"" Compass=""South""><GridMajor Visible=""True"" Spacing=""0.1"" /></Axis>" & _
            "<Axis Max=""1"" Min=""0"" UnitMajor=""0.2"" UnitMinor=""0.1"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""True"" AutoMin=""True"" _onTop=""-1"" Compass=""West""><GridMajor Visible=""True"" Spacing=""0.2"" /></Axis>" & _
            "<Axis Max=""0"" Min=""0"" UnitMajor=""0"" UnitMinor=""0"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""True"" AutoMin=""True"" Compass=""East"" /></Axes></Chart2DPropBag>"
        Me.C1Chart1.Size = New System.Drawing.Size(272, 248)
        Me.C1Chart1.TabIndex = 20
        '
        'TankShape
        '
        Me.TankShape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TankShape.Location = New System.Drawing.Point(288, 40)
        Me.TankShape.Name = "TankShape"
        Me.TankShape.Size = New System.Drawing.Size(312, 21)
        Me.TankShape.TabIndex = 21
        '
        'FlumeType
        '
        Me.FlumeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FlumeType.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.FlumeType.Location = New System.Drawing.Point(296, 64)
        Me.FlumeType.Name = "FlumeType"
        Me.FlumeType.Size = New System.Drawing.Size(192, 21)
        Me.FlumeType.TabIndex = 22
        '
        'TankShapeSelectorNext
        '
        Me.TankShapeSelectorNext.BackColor = System.Drawing.SystemColors.ControlLight
        Me.TankShapeSelectorNext.Location = New System.Drawing.Point(304, 144)
        Me.TankShapeSelectorNext.Name = "TankShapeSelectorNext"
        Me.TankShapeSelectorNext.TabIndex = 23
        Me.TankShapeSelectorNext.Text = ">>"
        '
        'TankShapeSelectorBack
        '
        Me.TankShapeSelectorBack.BackColor = System.Drawing.SystemColors.ControlLight
        Me.TankShapeSelectorBack.Location = New System.Drawing.Point(304, 176)
        Me.TankShapeSelectorBack.Name = "TankShapeSelectorBack"
        Me.TankShapeSelectorBack.TabIndex = 24
        Me.TankShapeSelectorBack.Text = "<<"
        '
        'Export
        '
        Me.Export.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Export.Location = New System.Drawing.Point(304, 208)
        Me.Export.Name = "Export"
        Me.Export.Size = New System.Drawing.Size(64, 23)
        Me.Export.TabIndex = 25
        Me.Export.Text = "Export"
        '
        'CMethodConversionSetup
        '
        Me.Caption = "Ctrl_ConversionSetup"
        Me.Controls.Add(Me.Export)
        Me.Controls.Add(Me.TankShapeSelectorBack)
        Me.Controls.Add(Me.TankShapeSelectorNext)
        Me.Controls.Add(Me.FlumeType)
        Me.Controls.Add(Me.TankShape)
        Me.Controls.Add(Me.C1Chart1)
        Me.Controls.Add(Me.fgTable)
        Me.Controls.Add(Me.SepPanel)
        Me.Controls.Add(Me.ctlInfoPage)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "CMethodConversionSetup"
        Me.ShowErrorDlg = False
        Me.Size = New System.Drawing.Size(656, 384)
        Me.Steps = 5
        Me.TranslatorKey = "Ctrl_ConversionSetup"
        Me.Controls.SetChildIndex(Me.CJaldetoProgressBar1, 0)
        Me.Controls.SetChildIndex(Me.PictureBox1, 0)
        Me.Controls.SetChildIndex(Me.ctlInfoPage, 0)
        Me.Controls.SetChildIndex(Me.SepPanel, 0)
        Me.Controls.SetChildIndex(Me.fgTable, 0)
        Me.Controls.SetChildIndex(Me.C1Chart1, 0)
        Me.Controls.SetChildIndex(Me.TankShape, 0)
        Me.Controls.SetChildIndex(Me.FlumeType, 0)
        Me.Controls.SetChildIndex(Me.TankShapeSelectorNext, 0)
        Me.Controls.SetChildIndex(Me.TankShapeSelectorBack, 0)
        Me.Controls.SetChildIndex(Me.Export, 0)
        CType(Me.fgTable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog

End Class
