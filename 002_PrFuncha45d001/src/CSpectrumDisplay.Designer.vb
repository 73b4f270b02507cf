Partial Class CSpectrumDisplay
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        PrivateDone()
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart
    Private components As System.ComponentModel.IContainer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CSpectrumDisplay))
        Me.C1Chart1 = New C1.Win.C1Chart.C1Chart
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Panel1 = New System.Windows.Forms.Panel
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Chart1
        '
        Me.C1Chart1.Anchor = CType(15, System.Windows.Forms.AnchorStyles)
        Me.C1Chart1.BackColor = System.Drawing.Color.White
        Me.C1Chart1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1Chart1.Interaction.Enabled = True
        Me.C1Chart1.Interaction.RotateData = "AxesAll;None;None"
        Me.C1Chart1.Interaction.ScaleData = "AxesAll;Control;Right"
        Me.C1Chart1.Interaction.TranslationData = "AxesAll;None;Left"
        Me.C1Chart1.Interaction.ZoomData = "AxesAll;None;Right"
        Me.C1Chart1.Location = New System.Drawing.Point(0, 0)
        Me.C1Chart1.Name = "C1Chart1"
        Me.C1Chart1.PropBag = "<?xml version=""1.0""?><Chart2DPropBag Version=""1.0.20063.16228""><StyleCollection><NamedStyle Name=""Area.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;AlignVert=Top;"" /><NamedStyle Name=""Control"" ParentName=""Control.default"" StyleData=""Border=None,ControlDark,1;BackColor=White;Font=Arial, 9pt;"" /><NamedStyle Name=""AxisY2"" ParentName=""Area"" StyleData=""ForeColor=ControlText;AlignHorz=Far;Rotation=Rotate90;Font=Microsoft Sans Serif, 8.25pt;AlignVert=Center;"" /><NamedStyle Name=""Footer"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" /><NamedStyle Name=""Header"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" /><NamedStyle Name=""Legend"" ParentName=""Legend.default"" /><NamedStyle Name=""Area"" ParentName=""Area.default"" StyleData=""Border=None,ControlDark,1;BackColor=White;Rounding=10 10 10 10;"" /><NamedStyle Name=""LabelStyleDefault"" ParentName=""LabelStyleDefault.default"" StyleData=""AlignHorz=Near;"" /><NamedStyle Name=""LabelStyleDefault.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;BackColor=Transparent;"" /><NamedStyle Name=""PlotArea"" ParentName=""Area"" StyleData=""Border=Solid,ControlText,1;"" /><NamedStyle Name=""Control.default"" ParentName="""" StyleData=""ForeColor=ControlText;Border=None,Transparent,1;BackColor=Control;"" /><NamedStyle Name=""Legend.default"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;Wrap=False;AlignVert=Top;"" /><NamedStyle Name=""AxisY"" ParentName=""Area"" StyleData=""Font=Arial, 9pt;AlignVert=Center;AlignHorz=Near;ForeColor=ControlDarkDark;Rotation=Rotate270;"" /><NamedStyle Name=""AxisX"" ParentName=""Area"" StyleData=""Font=Arial, 9pt;AlignVert=Bottom;Rotation=Rotate0;ForeColor=ControlDarkDark;AlignHorz=Center;"" /></StyleCollection><ChartGroupsCollection><ChartGroup Name=""Lines"" Use3D=""False""><DataSerializer DefaultSet=""True""><DataSeriesCollection><DataSeriesSerializer><LineStyle Thickness=""2"" Color=""Black"" Pattern=""DashDot"" /><SymbolStyle Color=""Cyan"" Shape=""None"" /><SeriesLabel>maximum peak</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes></DataSeriesSerializer><DataSeriesSerializer><LineStyle Thickness=""2"" Color=""Black"" Pattern=""DashDotDot"" /><SymbolStyle Color=""Cornsilk"" Shape=""None"" /><SeriesLabel>minimum peak</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes></DataSeriesSerializer><DataSeriesSerializer><LineStyle Thickness=""2"" Color=""Tomato"" /><SymbolStyle Color=""Crimson"" Shape=""None"" /><SeriesLabel>control threshold</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes></DataSeriesSerializer><DataSeriesSerializer><LineStyle Thickness=""2"" Color=""MediumSlateBlue"" Pattern=""DashDot"" /><SymbolStyle Color=""Cyan"" Shape=""None"" /><SeriesLabel>block distance</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes></DataSeriesSerializer><DataSeriesSerializer><LineStyle Thickness=""2"" Color=""MediumSlateBlue"" /><SymbolStyle Color=""DarkBlue"" Shape=""None"" /><SeriesLabel>tank bottom</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes></DataSeriesSerializer><DataSeriesSerializer><LineStyle Thickness=""2"" Color=""MediumSlateBlue"" Pattern=""DashDotDot"" /><SymbolStyle Color=""DarkCyan"" Shape=""None"" /><SeriesLabel>tbf index</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes></DataSeriesSerializer></DataSeriesCollection></DataSerializer></ChartGroup><ChartGroup Name=""Bars"" ChartType=""Bar"" ShowOutline=""False""><DataSerializer><DataSeriesCollection><DataSeriesSerializer><LineStyle Color=""LightSteelBlue"" /><SymbolStyle Color=""DarkBlue"" Shape=""Star"" /><SeriesLabel>uncorrected spectrum</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes><AutoEnumerate>True</AutoEnumerate></DataSeriesSerializer><DataSeriesSerializer><LineStyle Color=""Blue"" /><SymbolStyle Color=""DarkGoldenrod"" Shape=""HorizontalLine"" /><SeriesLabel>spectrum</SeriesLabel><DataTypes>Single;Single;Double;Double;Double</DataTypes><AutoEnumerate>True</AutoEnumerate></DataSeriesSerializer><DataSeriesSerializer><LineStyle Color=""Blue"" /><SymbolStyle Color=""DarkGray"" Shape=""Cross"" /><SeriesLabel>spectrum max</SeriesLabel><DataTypes>Double;Double;Double;Double;Double</DataTypes></DataSeriesSerializer></DataSeriesCollection></DataSerializer></ChartGroup></ChartGroupsCollection><Header Compass=""North"" Visible=""False"" /><Footer Compass=""South"" Visible=""False"" /><Legend Compass=""East"" Visible=""False"" /><ChartArea /><Axes><Axis Max=""128"" Min=""0"" UnitMajor=""10"" UnitMinor=""5"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""False"" AutoMin=""False"" _onTop=""-1"" Compass=""South""><SB Max=""128"" Alignment=""Near"" Visible=""True"" /><GridMajor Visible=""True"" Spacing=""10"" /></Axis><Axis Max=""35000"" Min=""0"" UnitMajor=""2000"" UnitMinor=""1000"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""False"" AutoMin=""False"" _onTop=""-1"" Compass=""West""><SB Max=""35000"" Alignment=""Near"" Visible=""True"" /><GridMajor Visible=""True"" Spacing=""2000"" /></Axis><Axis Max=""35000"" Min=""0"" UnitMajor=""2000"" UnitMinor=""1000"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""False"" AutoMin=""False"" _onTop=""-1"" Compass=""East"" Visible=""False""><SB Max=""35000"" Visible=""True"" /></Axis></Axes><LabelsCollection><Label AttachMethod=""DataIndex"" Connected=""False"" Offset=""0"" Compass=""NorthWest"" StyleName=""Style7"" Name=""LblMax"" Visible=""True""><AttachMethodData>GroupIndex=0,PointIndex=1,SeriesIndex=0,X=-1,Y=-1</AttachMethodData><Text /><TooltipText /></Label><Label AttachMethod=""DataIndex"" Connected=""False"" Offset=""0"" Compass=""NorthWest"" StyleName=""Style8"" Name=""LblMin"" Visible=""True""><AttachMethodData>GroupIndex=0,PointIndex=1,SeriesIndex=1,X=-1,Y=-1</AttachMethodData><Text /><TooltipText /></Label><Label AttachMethod=""DataIndex"" Connected=""False"" Offset=""0"" Compass=""SouthEast"" StyleName=""Style9"" Name=""LblBlk"" Visible=""True""><AttachMethodData>GroupIndex=0,PointIndex=1,SeriesIndex=3,X=-1,Y=-1</AttachMethodData><Text /><TooltipText /></Label><Label AttachMethod=""DataIndex"" Connected=""False"" Offset=""0"" Compass=""North"" StyleName=""Style13"" Name=""LblMre0"" Visible=""False""><AttachMethodData>GroupIndex=1,PointIndex=-1,SeriesIndex=-1,X=-1,Y=-1</AttachMethodData><Text /><TooltipText /></Label><Label AttachMethod=""DataIndex"" Connected=""False"" Offset=""0"" Compass=""North"" StyleName=""Style10"" Name=""LblMre1"" Visible=""False""><AttachMethodData>GroupIndex=1,PointIndex=-1,SeriesIndex=-1,X=-1,Y=-1</AttachMethodData><Text /><TooltipText /></Label><Label AttachMethod=""DataIndex"" Connected=""False"" Offset=""0"" Compass=""North"" StyleName=""Style11"" Name=""LblMre2"" Visible=""False""><AttachMethodData>GroupIndex=1,PointIndex=-1,SeriesIndex=-1,X=-1,Y=-1</AttachMethodData><Text /><TooltipText /></Label><Label AttachMethod=""DataIndex"" Connected=""False"" Offset=""0"" Compass=""North"" StyleName=""Style12"" Name=""LblMre3"" Visible=""False""><AttachMethodData>GroupIndex=1,PointIndex=-1,SeriesIndex=-1,X=-1,Y=-1</AttachMethodData><Text /><TooltipText /></Label><Label AttachMethod=""DataIndex"" Connected=""False"" Offset=""0"" Compass=""North"" StyleName=""Style14"" Name=""LblMre4"" Visible=""False""><AttachMethodData>GroupIndex=1,PointIndex=-1,SeriesIndex=-1,X=-1,Y=-1</AttachMethodData><Text /><TooltipText /></Label><Label AttachMethod=""DataIndex"" Connected=""False"" Offset=""0"" Compass=""North"" StyleName=""Style15"" Name=""LblMre5"" Visible=""False""><AttachMethodData>GroupIndex=1,PointIndex=-1,SeriesIndex=-1,X=-1,Y=-1</AttachMethodData><Text /><TooltipText /></Label></LabelsCollection></Chart2DPropBag>"
        Me.C1Chart1.Size = New System.Drawing.Size(624, 400)
        Me.C1Chart1.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(152, 88)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(288, 128)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(15, System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(608, 384)
        Me.Panel1.TabIndex = 8
        '
        'CSpectrumDisplay
        '
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.C1Chart1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "CSpectrumDisplay"
        Me.Size = New System.Drawing.Size(624, 400)
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
