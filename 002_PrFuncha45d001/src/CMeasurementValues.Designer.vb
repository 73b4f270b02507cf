Partial Public Class CMeasurementValues
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
        If Not (m_TrendContainer Is Nothing) Then
            m_TrendContainer.OnControlClosed(MY_NAME)
            m_TrendContainer = Nothing
        End If
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.C1Chart1 = New C1.Win.C1Chart.C1Chart
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Chart1
        '
        Me.C1Chart1.BackColor = System.Drawing.Color.White
        Me.C1Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Chart1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.C1Chart1.ForeColor = System.Drawing.Color.Black
        Me.C1Chart1.Location = New System.Drawing.Point(0, 0)
        Me.C1Chart1.Name = "C1Chart1"
        Me.C1Chart1.PropBag = "<?xml version=""1.0""?><Chart2DPropBag Version=""1.0.20063.16228""><StyleCollectio" & _
        "n><NamedStyle Name=""Style5"" ParentName=""LabelStyleDefault"" StyleData=""Font=Micros" & _
        "oft Sans Serif, 8.25pt, style=Bold;"" /><NamedStyle Name=""Style4"" ParentName=""Labe" & _
        "lStyleDefault"" StyleData=""Font=Microsoft Sans Serif, 8.25pt, style=Bold;"" /><Named" & _
        "Style Name=""Style7"" ParentName=""LabelStyleDefault"" StyleData=""Font=Microsoft Sans" & _
        " Serif, 8.25pt, style=Bold;"" /><NamedStyle Name=""Area.default"" ParentName=""Control" & _
        """ StyleData=""Border=None,Transparent,1;AlignVert=Top;"" /><NamedStyle Name=""Style3" & _
        """ ParentName=""LabelStyleDefault"" StyleData=""Font=Microsoft Sans Serif, 8.25pt, sty" & _
        "le=Bold;"" /><NamedStyle Name=""Style2"" ParentName=""LabelStyleDefault"" StyleData=""Fo" & _
        "nt=Microsoft Sans Serif, 8.25pt, style=Bold;"" /><NamedStyle Name=""Control"" ParentNam" & _
        "e=""Control.default"" StyleData=""Font=Microsoft Sans Serif, 8.25pt;AlignVert=Center;Op" & _
        "aque=True;Rotation=Rotate0;ForeColor=Black;Border=None,White,1;HatchStyle=None;Wrap=T" & _
        "rue;BackColor=White;"" /><NamedStyle Name=""AxisY2"" ParentName=""Area"" StyleData=""Rota" & _
        "tion=Rotate0;AlignHorz=Center;AlignVert=Top;"" /><NamedStyle Name=""Footer"" ParentName=" & _
        """Control"" StyleData=""Border=None,Transparent,1;"" /><NamedStyle Name=""Header"" Paren" & _
        "tName=""Control"" StyleData=""Border=None,Transparent,1;"" /><NamedStyle Name=""Legend"" " & _
        "ParentName=""Legend.default"" /><NamedStyle Name=""Area"" ParentName=""Area.default"" Sty" & _
        "leData=""Border=None,ControlDark,1;BackColor=White;Rounding=10 10 10 10;"" /><NamedSt" & _
        "yle Name=""LabelStyleDefault"" ParentName=""LabelStyleDefault.default"" StyleData=""Opa" & _
        "que=True;"" /><NamedStyle Name=""LabelStyleDefault.default"" ParentName=""Control"" Styl" & _
        "eData=""Border=None,Transparent,1;BackColor=Transparent;"" /><NamedStyle Name=""PlotAr" & _
        "ea"" ParentName=""Area"" StyleData=""GradientStyle=None;Border=None,ControlText,1;BackC" & _
        "olor2=;BackColor=White;Opaque=True;HatchStyle=None;"" /><NamedStyle Name=""Control.de" & _
        "fault"" ParentName="""" StyleData=""ForeColor=ControlText;Border=None,Transparent,1;Ba" & _
        "ckColor=Control;"" /><NamedStyle Name=""Legend.default"" ParentName=""Control"" StyleData" & _
        "=""Border=None,Transparent,1;Wrap=False;AlignVert=Top;"" /><NamedStyle Name=""AxisY"" P" & _
        "arentName=""Area"" StyleData=""ForeColor=ControlDarkDark;AlignHorz=Center;Rotation=Rot" & _
        "ate0;Font=Microsoft Sans Serif, 8.25pt;AlignVert=Bottom;"" /><NamedStyle Name=""Style" & _
        "6"" ParentName=""LabelStyleDefault"" StyleData=""Font=Microsoft Sans Serif, 8.25pt, sty" & _
        "le=Bold;"" /><NamedStyle Name=""AxisX"" ParentName=""Area"" StyleData=""Rotation=Rotate27" & _
        "0;ForeColor=ControlDarkDark;AlignHorz=Near;Font=Microsoft Sans Serif, 8.25pt, style=B" & _
        "old;AlignVert=Center;"" /></StyleCollection><ChartGroupsCollection><ChartGroup Name=""" & _
        "Group1"" Stacked=""True"" ChartType=""Bar"" Use3D=""False""><DataSerializer DefaultSet=""Tr" & _
        "ue""><DataSeriesCollection><DataSeriesSerializer><LineStyle Color=""LightSkyBlue"" /><S" & _
        "ymbolStyle Color=""LightPink"" OutlineColor=""DeepPink"" Shape=""Box"" /><SeriesLabel>serie" & _
        "s 0</SeriesLabel><X>1;2;3;4;5;6</X><Y>100;100;100;100;100;100</Y><DataTypes>Single;Si" & _
        "ngle;Double;Double;Double</DataTypes></DataSeriesSerializer></DataSeriesCollection></" & _
        "DataSerializer></ChartGroup><ChartGroup Name=""Group2""><DataSerializer /></ChartGroup" & _
        "></ChartGroupsCollection><Header Compass=""North"" Visible=""False"" /><Footer Compass=""S" & _
        "outh"" Visible=""False"" /><Legend Compass=""East"" Visible=""False"" /><ChartArea Inverted=" & _
        """True"" Depth=""20"" Rotation=""45"" Elevation=""45""><Margin Top=""0"" Left=""0"" Bottom=""0" & _
        """ Right=""0"" /></ChartArea><Axes><Axis Max=""6.5"" Min=""0.5"" Reversed=""True"" UnitMajo" & _
        "r=""1"" UnitMinor=""0.5"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""True"" AutoMin=""T" & _
        "rue"" AnnoMethod=""ValueLabels"" _onTop=""-1"" Compass=""West"" Visible=""False""><GridMajor" & _
        " Visible=""True"" Spacing=""1"" /><ValueLabels><ValueLabel Appearance=""TriangleMarker""" & _
        " /></ValueLabels></Axis><Axis Max=""100"" Min=""0"" UnitMajor=""20"" UnitMinor=""10"" AutoMa" & _
        "jor=""True"" AutoMinor=""True"" AutoMax=""False"" AutoMin=""False"" _onTop=""-1"" Compass=""Sou" & _
        "th""><GridMajor Visible=""True"" Spacing=""20"" /></Axis><Axis Max=""0"" Min=""0"" UnitMajor" & _
        "=""0"" UnitMinor=""0"" AutoMajor=""True"" AutoMinor=""True"" AutoMax=""True"" AutoMin=""True" & _
        """ Compass=""North"" /></Axes><LabelsCollection><Label AttachMethod=""DataIndexY"" Connec" & _
        "ted=""False"" Offset=""0"" Compass=""East"" StyleName=""Style2"" Name=""Label0"" Visible=""T" & _
        "rue""><AttachMethodData>GroupIndex=0,PointIndex=0,SeriesIndex=0,X=-1,Y=1</AttachMetho" & _
        "dData><Text>Level</Text><TooltipText /></Label><Label AttachMethod=""DataIndexY"" Conne" & _
        "cted=""False"" Offset=""0"" Compass=""East"" StyleName=""Style3"" Name=""Label1"" Visible=""T" & _
        "rue""><AttachMethodData>GroupIndex=0,PointIndex=1,SeriesIndex=0,X=-1,Y=1</AttachMetho" & _
        "dData><Text>Distance</Text><TooltipText /></Label><Label AttachMethod=""DataIndexY"" Con" & _
        "nected=""False"" Offset=""0"" Compass=""East"" StyleName=""Style4"" Name=""Label2"" Visible=" & _
        """True""><AttachMethodData>GroupIndex=0,PointIndex=2,SeriesIndex=0,X=-1,Y=1</AttachMet" & _
        "hodData><Text>Level volume</Text><TooltipText /></Label><Label AttachMethod=""DataIndex" & _
        "Y"" Connected=""False"" Offset=""0"" Compass=""East"" StyleName=""Style5"" Name=""Label3"" Vis" & _
        "ible=""True""><AttachMethodData>GroupIndex=0,PointIndex=3,SeriesIndex=0,X=-1,Y=1</Attac" & _
        "hMethodData><Text>Ullage Volume</Text><TooltipText /></Label><Label AttachMethod=""Dat" & _
        "aIndexY"" Connected=""False"" Offset=""0"" Compass=""East"" StyleName=""Style6"" Name=""Label" & _
        "4"" Visible=""True""><AttachMethodData>GroupIndex=0,PointIndex=4,SeriesIndex=0,X=-1,Y=1" & _
        "</AttachMethodData><Text>Reflection</Text><TooltipText /></Label><Label AttachMethod=" & _
        """DataIndexY"" Connected=""False"" Offset=""0"" Compass=""East"" StyleName=""Style7"" Name=""L" & _
        "abel5"" Visible=""True""><AttachMethodData>GroupIndex=0,PointIndex=5,SeriesIndex=0,X=-1" & _
        ",Y=1</AttachMethodData><Text>Current Output 1</Text><TooltipText /></Label></LabelsCo" & _
        "llection></Chart2DPropBag>"
        Me.C1Chart1.Size = New System.Drawing.Size(293, 245)
        Me.C1Chart1.TabIndex = 0
        '
        'CMeasurementValues
        '
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(293, 245)
        Me.Controls.Add(Me.C1Chart1)
        Me.Name = "CMeasurementValues"
        Me.Size = New System.Drawing.Size(293, 245)
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
