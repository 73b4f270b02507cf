Partial Class CTrendControl
  Inherits System.Windows.Forms.UserControl

  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call.

  End Sub

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.C1Chart1 = New C1.Win.C1Chart.C1Chart
    CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'C1Chart1
    '
    Me.C1Chart1.BackColor = System.Drawing.Color.White
    Me.C1Chart1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.C1Chart1.Interaction.Enabled = True
    Me.C1Chart1.Interaction.RotateData = "AxesXY;Control;Right"
    Me.C1Chart1.Interaction.ScaleData = "AxesXY;Control;Left"
    Me.C1Chart1.Interaction.TranslationData = "AxesXY;None;Left"
    Me.C1Chart1.Interaction.ZoomData = "AxesXY;None;Right"
    Me.C1Chart1.Location = New System.Drawing.Point(0, 0)
    Me.C1Chart1.Name = "C1Chart1"
    Me.C1Chart1.PropBag = "<?xml version=""1.0""?><Chart2DPropBag Version=""1.0.20063.16228""><StyleCollection><N" & _
        "amedStyle Name=""PlotArea"" ParentName=""Area"" StyleData=""Border=None,ControlText," & _
        "1;"" /><NamedStyle Name=""Legend"" ParentName=""Legend.default"" /><NamedStyle Name=""" & _
        "Footer"" ParentName=""Control"" StyleData=""Border=None,Transparent,1;"" /><NamedSty" & _
        "le Name=""Area"" ParentName=""Area.default"" StyleData=""ForeColor=ControlText;Borde" & _
        "r=None,ControlDark,1;BackColor=White;Rounding=10 10 10 10;"" /><NamedStyle Name=""C" & _
        "ontrol"" ParentName=""Control.default"" StyleData=""Border=None,ControlDark,1;BackCo" & _
        "lor=White;"" /><NamedStyle Name=""LabelStyleDefault.default"" ParentName=""Control"" S" & _
        "tyleData=""Border=None,Transparent,1;BackColor=Transparent;"" /><NamedStyle Name=""Ax" & _
        "isY"" ParentName=""Area"" StyleData=""ForeColor=ControlDarkDark;AlignHorz=Near;Rotat" & _
        "ion=Rotate270;AlignVert=Center;"" /><NamedStyle Name=""AxisX"" ParentName=""Area"" Sty" & _
        "leData=""ForeColor=ControlDarkDark;AlignHorz=Center;Rotation=Rotate0;AlignVert=Botto" & _
        "m;"" /><NamedStyle Name=""LabelStyleDefault"" ParentName=""LabelStyleDefault.default"" " & _
        "/><NamedStyle Name=""Legend.default"" ParentName=""Control"" StyleData=""Border=None,T" & _
        "ransparent,1;Wrap=False;AlignVert=Top;"" /><NamedStyle Name=""Header"" ParentName=""C" & _
        "ontrol"" StyleData=""Border=None,Transparent,1;"" /><NamedStyle Name=""Control.defaul" & _
        "t"" ParentName="""" StyleData=""ForeColor=ControlText;Border=None,Transparent,1;Back" & _
        "Color=Control;"" /><NamedStyle Name=""AxisY2"" ParentName=""Area"" StyleData=""Rotation" & _
        "=Rotate90;AlignHorz=Far;AlignVert=Center;"" /><NamedStyle Name=""Area.default"" Paren" & _
        "tName=""Control"" StyleData=""Border=None,Transparent,1;AlignVert=Top;"" /></StyleColl" & _
        "ection><ChartGroupsCollection><ChartGroup Name=""Group1"" Use3D=""False""><DataSerial" & _
        "izer DefaultSet=""True""><DataSeriesCollection><DataSeriesSerializer><LineStyle Colo" & _
        "r=""LightPink"" /><SymbolStyle Color=""LightPink"" OutlineColor=""DeepPink"" Shape=""Bo" & _
        "x"" /><SeriesLabel>series 0</SeriesLabel><DataTypes>Single;Single;Double;Double;Dou" & _
        "ble</DataTypes></DataSeriesSerializer></DataSeriesCollection></DataSerializer></Cha" & _
        "rtGroup><ChartGroup Name=""Group2""><DataSerializer /></ChartGroup></ChartGroupsColl" & _
        "ection><Header Compass=""North"" Visible=""False"" /><Footer Compass=""South"" Visible=" & _
        """False"" /><Legend Compass=""East"" Visible=""False"" /><ChartArea><Margin Top=""0"" Left" & _
        "=""0"" Bottom=""0"" Right=""0"" /></ChartArea><Axes><Axis Max=""3"" Min=""0"" UnitMajor=""" & _
        "1"" UnitMinor=""0.5"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""False"" AutoMin=""F" & _
        "alse"" TickMinor=""None"" _onTop=""-1"" Compass=""South""><SB Max=""3"" Visible=""True""" & _
        " /><Text>Axis X</Text><GridMajor Visible=""True"" Spacing=""1"" /></Axis><Axis Max=""5""" & _
        " Min=""0"" UnitMajor=""1"" UnitMinor=""0.5"" AutoMajor=""True"" AutoMinor=""True"" AutoM" & _
        "ax=""False"" AutoMin=""False"" Compass=""West""><SB Max=""5"" Visible=""True"" /><Text>Ax" & _
        "is Y</Text><GridMajor Visible=""True"" Spacing=""1"" /></Axis><Axis Max=""0"" Min=""0"" " & _
        "UnitMajor=""0"" UnitMinor=""0"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""True"" Au" & _
        "toMin=""True"" Compass=""East"" /></Axes></Chart2DPropBag>"
    Me.C1Chart1.Size = New System.Drawing.Size(384, 264)
    Me.C1Chart1.TabIndex = 0
    Me.C1Chart1.ToolTip.Enabled = True
    '
    'CTrendControl
    '
    Me.Controls.Add(Me.C1Chart1)
    Me.Name = "CTrendControl"
    Me.Size = New System.Drawing.Size(384, 264)
    CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

End Class
