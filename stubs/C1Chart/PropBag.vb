' Stand-in for the ComponentOne chart (C1.Win.C1Chart): reads the designer's PropBag string (the
' chart's saved state as XML) into the chart's groups, series, axes, labels and styles.
Imports System.Globalization
Imports System.Xml

Namespace C1.Win.C1Chart

    Friend Module PropBagReader
        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        ''' <summary>
        ''' Only the attributes and elements read below are applied, and any other setting in the
        ''' PropBag is ignored in this stub; the ComponentOne chart restores its whole saved state
        ''' from the PropBag.
        ''' </summary>
        Friend Sub Apply(ByVal chart As C1Chart, ByVal xml As String)
            Dim doc As New XmlDocument()
            doc.LoadXml(xml)
            Dim root As XmlElement = doc.DocumentElement
            chart.Styles.Clear()
            For Each ns As XmlElement In root.SelectNodes("StyleCollection/NamedStyle")
                chart.Styles(ns.GetAttribute("Name")) = New String() {ns.GetAttribute("ParentName"), ns.GetAttribute("StyleData")}
            Next

            Dim gi As Integer = 0
            For Each ge As XmlElement In root.SelectNodes("ChartGroupsCollection/ChartGroup")
                If gi > 1 Then Exit For
                ReadGroup(chart.ChartGroups(gi), ge)
                gi += 1
            Next

            Dim he As XmlElement = CType(root.SelectSingleNode("Header"), XmlElement)
            If he IsNot Nothing Then
                chart.Header.Visible = Bool(he, "Visible", True)
                chart.Header.Text = Text(he, "Text")
            End If
            ReadStyle(chart, "Header", chart.Header.Style)

            Dim area As Area = chart.ChartArea
            Dim ae As XmlElement = CType(root.SelectSingleNode("ChartArea"), XmlElement)
            If ae IsNot Nothing Then
                area.Inverted = Bool(ae, "Inverted", False)
                Dim me2 As XmlElement = CType(ae.SelectSingleNode("Margin"), XmlElement)
                If me2 IsNot Nothing Then
                    Dim names() As String = {"Left", "Top", "Right", "Bottom"}
                    For i As Integer = 0 To 3
                        area.Margins.Values(i) = CInt(Num(me2, names(i), area.Margins.Values(i)))
                    Next
                End If
            End If
            ReadStyle(chart, "Area", area.Style)
            ReadStyle(chart, "PlotArea", chart.PlotStyle)
            Dim control As New Style(Nothing)
            ReadStyle(chart, "Control", control)
            chart.ControlBorder = If(control.Border.BorderStyle = BorderStyleEnum.Solid, control.Border.Color, Color.Empty)

            Dim ai As Integer = 0
            For Each xe As XmlElement In root.SelectNodes("Axes/Axis")
                If ai > 2 Then Exit For
                ReadAxis(chart, area.Axes(ai), xe)
                ai += 1
            Next

            ReadStyle(chart, "LabelStyleDefault", chart.LabelDefault)
            Dim labels As LabelsCollection = chart.ChartLabels.LabelsCollection
            labels.List.Clear()
            For Each le As XmlElement In root.SelectNodes("LabelsCollection/Label")
                Dim l As Label = labels.AddNewLabel()
                l.Name = le.GetAttribute("Name")
                l.AttachMethod = CType([Enum].Parse(GetType(AttachMethodEnum), Attr(le, "AttachMethod", "Coordinate")), AttachMethodEnum)
                l.Compass = CType([Enum].Parse(GetType(LabelCompassEnum), Attr(le, "Compass", "East")), LabelCompassEnum)
                l.Connected = Bool(le, "Connected", False)
                l.Offset = CInt(Num(le, "Offset", 0))
                l.Visible = Bool(le, "Visible", True)
                l.Text = Text(le, "Text")
                l.TooltipText = Text(le, "TooltipText")
                For Each pair As String In Text(le, "AttachMethodData").Split(","c)
                    Dim kv() As String = pair.Split("="c)
                    If kv.Length <> 2 Then Continue For
                    Dim v As Double = Double.Parse(kv(1), Inv)
                    Select Case kv(0).Trim()
                        Case "GroupIndex" : l.AttachMethodData.GroupIndex = CInt(v)
                        Case "SeriesIndex" : l.AttachMethodData.SeriesIndex = CInt(v)
                        Case "PointIndex" : l.AttachMethodData.PointIndex = CInt(v)
                        Case "X" : l.AttachMethodData.X = v
                        Case "Y" : l.AttachMethodData.Y = v
                    End Select
                Next
                Dim styleName As String = le.GetAttribute("StyleName")
                ReadStyle(chart, If(chart.Styles.ContainsKey(styleName), styleName, "LabelStyleDefault"), l.Style)
            Next
        End Sub

        Private Sub ReadGroup(ByVal g As ChartGroup, ByVal ge As XmlElement)
            g.ChartType = Attr(ge, "ChartType", "XYPlot")
            g.Stacked = Bool(ge, "Stacked", False)
            g.ShowOutline = Bool(ge, "ShowOutline", True)
            g.Visible = Bool(ge, "Visible", True)
            Dim bar As String = ge.GetAttribute("Bar")
            If bar.StartsWith("ClusterWidth=") Then g.ClusterWidth = Double.Parse(bar.Substring(13), Inv)
            g.ChartData.SeriesList.Clear()
            For Each se As XmlElement In ge.SelectNodes("DataSerializer/DataSeriesCollection/DataSeriesSerializer")
                Dim s As New ChartDataSeries()
                Dim e As XmlElement = CType(se.SelectSingleNode("LineStyle"), XmlElement)
                If e IsNot Nothing Then
                    s.LineStyle.Color = ColorOf(e.GetAttribute("Color"), s.LineStyle.Color)
                    s.LineStyle.Thickness = CInt(Num(e, "Thickness", 1))
                    s.LineStyle.Pattern = CType([Enum].Parse(GetType(LinePatternEnum), Attr(e, "Pattern", "Solid")), LinePatternEnum)
                End If
                e = CType(se.SelectSingleNode("SymbolStyle"), XmlElement)
                If e IsNot Nothing Then
                    s.SymbolStyle.Color = ColorOf(e.GetAttribute("Color"), s.SymbolStyle.Color)
                    s.SymbolStyle.Shape = CType([Enum].Parse(GetType(SymbolShapeEnum), Attr(e, "Shape", "None")), SymbolShapeEnum)
                    s.SymbolStyle.Size = CInt(Num(e, "Size", s.SymbolStyle.Size))
                End If
                e = CType(se.SelectSingleNode("FillStyle"), XmlElement)
                If e IsNot Nothing Then s.FillStyle.GradientVertical = (e.GetAttribute("GradientStyle") = "Vertical")
                s.Label = Text(se, "SeriesLabel")
                For Each v As String In Text(se, "X").Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                    s.X.Values.Add(Double.Parse(v, Inv))
                Next
                For Each v As String In Text(se, "Y").Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                    s.Y.Values.Add(Double.Parse(v, Inv))
                Next
                g.ChartData.SeriesList.Add(s)
            Next
        End Sub

        Private Sub ReadAxis(ByVal chart As C1Chart, ByVal ax As Axis, ByVal xe As XmlElement)
            ax.m_Min = Num(xe, "Min", ax.m_Min)
            ax.m_Max = Num(xe, "Max", ax.m_Max)
            ax.m_AutoMin = Bool(xe, "AutoMin", False)
            ax.m_AutoMax = Bool(xe, "AutoMax", False)
            ax.m_AutoMajor = Bool(xe, "AutoMajor", False)
            ax.AutoMinor = Bool(xe, "AutoMinor", False)
            ax.m_UnitMajor = Num(xe, "UnitMajor", ax.m_UnitMajor)
            ax.UnitMinor = Num(xe, "UnitMinor", 0)
            ax.Reversed = Bool(xe, "Reversed", False)
            ax.Compass = xe.GetAttribute("Compass")
            ' AxisY2 shows only where the PropBag or the code asks for it.
            ax.m_Visible = Bool(xe, "Visible", ax.Id < 2)
            ax.m_AnnoMethod = If(xe.GetAttribute("AnnoMethod") = "ValueLabels", AnnotationMethodEnum.ValueLabels, AnnotationMethodEnum.Values)
            ax.Text = Text(xe, "Text")
            Dim e As XmlElement = CType(xe.SelectSingleNode("GridMajor"), XmlElement)
            ax.GridMajor = e IsNot Nothing AndAlso Bool(e, "Visible", False)
            e = CType(xe.SelectSingleNode("GridMinor"), XmlElement)
            ax.GridMinor = e IsNot Nothing AndAlso Bool(e, "Visible", False)
            ax.ValueLabels.Clear()
            For Each ve As XmlElement In xe.SelectNodes("ValueLabels/ValueLabel")
                Dim vl As ValueLabel = ax.ValueLabels.AddNewLabel()
                vl.NumericValue = Num(ve, "Value", 0)
                vl.Text = ve.GetAttribute("Text")
                vl.GridLine = Bool(ve, "GridLine", False)
            Next
            Dim sb As XmlElement = CType(xe.SelectSingleNode("SB"), XmlElement)
            If sb IsNot Nothing Then
                ax.ScrollBar.Min = Num(sb, "Min", 0)
                ax.ScrollBar.Max = Num(sb, "Max", 0)
                ax.ScrollBar.Scale = Num(sb, "Scale", 1)
                ax.ScrollBar.Step = Num(sb, "Step", ax.ScrollBar.Step)
                ax.ScrollBar.Visible = Bool(sb, "Visible", False)
                If sb.GetAttribute("Buttons") = "ScrollButtons" Then ax.ScrollBar.Buttons = AxisScrollBarButtonFlags.ScrollButtons
            End If
            Dim st As New Style(Nothing)
            ReadStyle(chart, New String() {"AxisX", "AxisY", "AxisY2"}(ax.Id), st)
            ax.Font = st.Font
            ax.ForeColor = st.ForeColor
        End Sub

        ''' <summary>Font, colours and border of a named style, each looked up through its parents.</summary>
        Private Sub ReadStyle(ByVal chart As C1Chart, ByVal name As String, ByVal st As Style)
            Dim v As String = StyleValue(chart, name, "Font")
            If v <> "" Then st.Font = FontOf(v)
            st.ForeColor = ColorOf(StyleValue(chart, name, "ForeColor"), st.ForeColor)
            st.BackColor = ColorOf(StyleValue(chart, name, "BackColor"), st.BackColor)
            Dim b() As String = StyleValue(chart, name, "Border").Split(","c)
            If b.Length >= 2 Then
                st.Border.BorderStyle = If(b(0).Trim() = "Solid", BorderStyleEnum.Solid, BorderStyleEnum.None)
                st.Border.Color = ColorOf(b(1), st.Border.Color)
            End If
        End Sub

        Private Function StyleValue(ByVal chart As C1Chart, ByVal name As String, ByVal key As String) As String
            Dim n As Integer = 0
            While name <> "" AndAlso chart.Styles.ContainsKey(name) AndAlso n < 20
                Dim entry() As String = chart.Styles(name)
                For Each pair As String In entry(1).Split(";"c)
                    Dim i As Integer = pair.IndexOf("="c)
                    If i > 0 AndAlso pair.Substring(0, i) = key AndAlso pair.Length > i + 1 Then Return pair.Substring(i + 1)
                Next
                name = entry(0)
                n += 1
            End While
            Return ""
        End Function

        ''' <summary>"Arial, 9pt" or "Microsoft Sans Serif, 8.25pt, style=Bold".</summary>
        Private Function FontOf(ByVal s As String) As Font
            Dim parts() As String = s.Split(","c)
            Dim size As Single = 8.25F
            Dim fs As FontStyle = FontStyle.Regular
            For i As Integer = 1 To parts.Length - 1
                Dim p As String = parts(i).Trim()
                If p.StartsWith("style=") Then
                    fs = CType([Enum].Parse(GetType(FontStyle), p.Substring(6)), FontStyle)
                ElseIf p.EndsWith("pt") Then
                    size = Single.Parse(p.Substring(0, p.Length - 2), Inv)
                End If
            Next
            Return New Font(parts(0).Trim(), size, fs)
        End Function

        Private Function ColorOf(ByVal name As String, ByVal fallback As Color) As Color
            Dim c As Color = Color.FromName(name.Trim())
            Return If(c.IsKnownColor, c, fallback)
        End Function

        Private Function Attr(ByVal e As XmlElement, ByVal name As String, ByVal fallback As String) As String
            Return If(e.HasAttribute(name), e.GetAttribute(name), fallback)
        End Function

        Private Function Bool(ByVal e As XmlElement, ByVal name As String, ByVal fallback As Boolean) As Boolean
            Return If(e.HasAttribute(name), e.GetAttribute(name) = "True", fallback)
        End Function

        Private Function Num(ByVal e As XmlElement, ByVal name As String, ByVal fallback As Double) As Double
            Return If(e.HasAttribute(name), Double.Parse(e.GetAttribute(name), Inv), fallback)
        End Function

        Private Function Text(ByVal e As XmlElement, ByVal child As String) As String
            Dim c As XmlNode = e.SelectSingleNode(child)
            Return If(c Is Nothing, "", c.InnerText)
        End Function
    End Module

End Namespace
