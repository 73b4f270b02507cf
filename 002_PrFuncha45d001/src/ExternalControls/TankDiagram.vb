' Draws a tank diagram. A container forwards its ImagePath to a PictureBox subclass, which
' combines a tank picture, liquid and interface fills, dimension arrows and a tick scale into an
' off-screen bitmap. Set ImagePath first, because loading the tank bitmap is what ReDraw depends
' on. Then call UpdateTank with vertical pixel positions in control coordinates; it stores them
' and calls ReDraw, which rebuilds the bitmaps and calls Refresh so that OnPaint copies the
' finished frame. The same box also shows a delayed, self-hiding tooltip label: mouse enter starts
' one timer, whose tick shows the label and starts a second timer, whose tick hides it.
Imports System.Math

Namespace ExternalControls
Public Class TankDiagram

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private _ImagePath As String = String.Empty
    Public Property ImagePath() As String
        Get
            Return _ImagePath
        End Get
        Set(ByVal value As String)
            _ImagePath = value
            ' Forwards the path to the child box, which loads the bitmap at once, so _TankPix must
            ' not be Nothing when this runs.
            _TankPix.ImagePath = value
        End Set
    End Property

    Public Property TankPix() As TankDgmPixBox
        Get
            Return _TankPix
        End Get
        Set(ByVal value As TankDgmPixBox)
            ' Replacing the box does not pass the stored ImagePath on to the new one.
            _TankPix = value
        End Set
    End Property
End Class

Public Class TankDgmPixBox
    Inherits System.Windows.Forms.PictureBox

    ''' <summary>
    ''' _Top and _Bottom are pixel rows of the tank interior inside the source image, and _Height is
    ''' the distance between them; ReDraw uses them to convert control positions into image rows.
    ''' </summary>
    Private _Height As Integer
    Dim _Bottom As Integer
    Dim _Top As Integer

    ''' <summary>
    ''' Graphics for m_bmp2 and m_bmp4; ReDraw disposes and recreates both on every call.
    ''' </summary>
    Dim myGraphics1 As System.Drawing.Graphics = Nothing
    Dim myGraphics2 As System.Drawing.Graphics = Nothing
    ''' <summary>
    ''' m_bmp is the loaded tank picture, m_bmp3 a fresh clone of it on each redraw, m_bmp2 the tank
    ''' with its fills, and m_bmp4 the finished frame that OnPaint draws.
    ''' </summary>
    Dim m_bmp As System.Drawing.Bitmap = Nothing
    Dim m_bmp2 As System.Drawing.Bitmap = Nothing
    Dim m_bmp3 As System.Drawing.Bitmap = Nothing
    Dim m_bmp4 As System.Drawing.Bitmap = Nothing

    ''' <summary>
    ''' Vertical positions in control pixels as passed to UpdateTank; -1 in the level or interface
    ''' field suppresses everything drawn for that line.
    ''' </summary>
    Dim _LevelDistance As Integer = 0
    Dim _InterfaceDistance As Integer = 0
    Dim _BlockDistance As Integer = 0
    Dim _TankBottom As Integer = 0
    Dim _TankTop As Integer = 0
    ''' <summary>
    ''' Image rows above _Top, converted to control pixels so the head of the picture can be drawn
    ''' above TankTop.
    ''' </summary>
    Dim top_margin As Integer = 0

    ''' <summary>
    ''' Key colour: m_bmp2 is flooded with it and later made transparent, so only areas left
    ''' uncovered by the fills and the tank picture disappear.
    ''' </summary>
    Dim red2 As Color = System.Drawing.Color.FromArgb(255, 18, 0)

    ' Constants
    Private Const SCALE_WIDTH As Integer = 50
    ''' <summary>
    ''' X positions of the level and interface dimension bars; the interface bar sits 4 px to the
    ''' left of the level bar.
    ''' </summary>
    Private Const LEVEL_LEFT_MARGIN As Integer = 24
    Private Const INTERFACE_LEFT_MARGIN As Integer = 20
    ''' <summary>
    ''' Bar length in pixels at which a bar is split around its letter instead of having the letter
    ''' beside it.
    ''' </summary>
    Private Const MIN_LENGTH As Integer = 75

    ' Array containing the tick positions in number of pixels from the top of the scale
    Private _PixelTickPositions() As Integer
    ' Array containing the formatted tick numbers to be displayed on the scale
    Private _TickLabels() As String

    ''' <summary>
    ''' Child label used as the tooltip; it is hidden until TimerAffiche fires.
    ''' </summary>
    Private Label As New System.Windows.Forms.Label()
    Private WithEvents TimerAffiche As New System.Windows.Forms.Timer()
    Private WithEvents TimerAffichePlus As New System.Windows.Forms.Timer()

    ' Chemin de l'image
    Private _ImagePath As String = String.Empty

    Public Property ImagePath() As String
        Get
            Return _ImagePath
        End Get
        Set(ByVal Value As String)

            _ImagePath = Value
            ' A string that is Nothing compares equal to "", so empty or Nothing paths skip
            ' loading and keep the previous bitmap.
            If Value <> String.Empty And Value <> "" And Value <> Nothing Then
                m_bmp = New Bitmap(Value)
                ' The colour of the top-left pixel is treated as background and made transparent,
                ' so the fills painted behind the picture show through it.
                m_bmp.MakeTransparent(m_bmp.GetPixel(0, 0))
            End If

        End Set

    End Property

    Public Property ToolTipText() As String
        Get
            Return Label.Text
        End Get
        Set(ByVal Value As String)
            Label.Text = Value
            ' Width is fixed, so the height grows in steps with the text length; for example, 45
            ' characters fall in the under-60 band and give height 40.
            Label.Width = 170
            If Label.Text.Length < 20 Then
                Label.Height = 16
            ElseIf Label.Text.Length < 40 Then
                Label.Height = 28
            ElseIf Label.Text.Length < 60 Then
                Label.Height = 40
            Else
                Label.Height = 52
            End If
        End Set
    End Property

    Public Property DelaiAffichageToolTipText() As Integer
        Get
            Return TimerAffiche.Interval
        End Get
        Set(ByVal Value As Integer)
            Me.TimerAffiche.Interval = Value
        End Set
    End Property

    Public Property DelaiSuppressionToolTipText() As Integer
        Get
            Return TimerAffichePlus.Interval
        End Get
        Set(ByVal Value As Integer)
            TimerAffichePlus.Interval = Value
        End Set
    End Property

    Public Property CouleurFondToolTipText() As Color
        Get
            Return Label.BackColor
        End Get
        Set(ByVal Value As Color)
            Label.BackColor = Value
        End Set
    End Property

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        ' With no text there is no tooltip, so no timer is started.
        If Label.Text <> "" Then
            TimerAffiche.Start()
        End If

        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        TimerAffiche.Stop()
        ' Leaving also cancels the pending hide, so a later hover starts again from the show
        ' delay.
        If Label.Visible = True Then
            Label.Visible = False
            TimerAffichePlus.Stop()
        End If
        MyBase.OnMouseLeave(e)
    End Sub

    Public Sub affiche_label(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAffiche.Tick
        ' The timer stops itself so the label appears once per hover; centring example: Width 200
        ' and label width 170 give Left 15.
        Me.TimerAffiche.Stop()
        Label.Left = (Width - Label.Width) \ 2
        Label.Top = (Height - Label.Height) \ 2
        Label.Visible = True
        TimerAffichePlus.Start()
    End Sub

    Public Sub desaffiche_label(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAffichePlus.Tick
        TimerAffichePlus.Stop()
        Label.Visible = False
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ' The timers are disposed whatever the disposing flag says.
        If TimerAffiche IsNot Nothing Then
            TimerAffiche.Dispose()
        End If

        If TimerAffichePlus IsNot Nothing Then
            TimerAffichePlus.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    Public Sub New()
        ' Fixed image rows of the tank interior, giving _Height 197.
        _Bottom = 242
        _Top = 45
        _Height = _Bottom - _Top
        ' Sized to the control at construction, so OnPaint has a bitmap before the first update;
        ' ReDraw replaces it at the current size.
        Me.m_bmp4 = New Bitmap(Me.Width, Me.Height)
        Me.BackColor = Color.Transparent
        TimerAffiche.Interval = 500
        TimerAffichePlus.Interval = 5000

        ' Params du label
        Label.AutoSize = False
        Label.Text = ""
        Label.BackColor = System.Drawing.SystemColors.Info
        Label.ForeColor = System.Drawing.SystemColors.InfoText
        Label.Visible = False

        Controls.Add(Label)

    End Sub

    Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        ' Only the prepared frame is drawn, and base painting is not invoked, so everything
        ' visible comes from m_bmp4.
        If m_bmp4 IsNot Nothing Then
            pevent.Graphics.DrawImage(m_bmp4, 0, 0)
        End If
    End Sub

    Public Sub UpdateTank(ByVal LevelDistance As Integer, ByVal InterfaceDistance As Integer, ByVal BlockDistance As Integer, _
    ByVal TankBottom As Integer, ByVal TankTop As Integer, ByVal PixelTickPositions() As Integer, ByVal TickLabels() As String)

        ' Equal top and bottom would make the range zero and divide by zero in ReDraw, so the call
        ' is ignored and the previous state is kept.
        If TankBottom = TankTop Then
            Exit Sub
        End If

        _TankBottom = TankBottom
        _TankTop = TankTop
        _BlockDistance = BlockDistance
        _LevelDistance = LevelDistance
        _InterfaceDistance = InterfaceDistance
        ' The arrays are stored by reference; ReDraw indexes both by the tick count, so neither
        ' may be Nothing and TickLabels must be at least as long.
        _PixelTickPositions = PixelTickPositions
        _TickLabels = TickLabels
        ReDraw()
    End Sub

    Public Sub ReDraw()
        ' Check that the image has a width and height
        If Me.Width = 0 Or Me.Height = 0 Then
            Exit Sub
        End If

        ' Nothing for an Integer is 0, so this exits only when _Height is 0.
        If _Height = Nothing Then
            'on a jamais fait le ReDraw qui le feras pour nous
            Exit Sub
        End If

        ' Get the ration of the levels (to recalculate the pixel positions
        Dim _TankRange As Integer = _TankBottom - _TankTop
        ' Example: TankTop 100 and TankBottom 300 give a range of 200, and Ceiling(44*200/197) =
        ' 45.
        top_margin = CInt(Ceiling((_Top - 1) * _TankRange / _Height))

        If myGraphics1 IsNot Nothing Then myGraphics1.Dispose()
        If myGraphics2 IsNot Nothing Then myGraphics2.Dispose()
        If m_bmp2 IsNot Nothing Then m_bmp2.Dispose()
        ' m_bmp is Nothing until ImagePath has been set, so ReDraw needs a loaded image.
        m_bmp2 = New Bitmap(Me.m_bmp.Width, Me.m_bmp.Height)
        If m_bmp4 IsNot Nothing Then m_bmp4.Dispose()
        m_bmp4 = New Bitmap(Me.Width, Me.Height)
        ' Make a clone of the bitmap to prevent changing it.
        If m_bmp3 IsNot Nothing Then m_bmp3.Dispose()
        ' The tank is drawn from this clone, so m_bmp itself is never modified.
        m_bmp3 = m_bmp.Clone()
        myGraphics1 = Graphics.FromImage(Me.m_bmp2)
        myGraphics2 = Graphics.FromImage(Me.m_bmp4)

        ' Flood with the key colour first; whatever the later fills and the tank picture leave
        ' uncovered becomes transparent.
        myGraphics1.FillRectangle(New System.Drawing.SolidBrush(Me.red2), 0, 0, Me.m_bmp2.Width, m_bmp2.Height)

        ' Repaint the image bitmap so that the bottom blocks are gray, the parts of the tank which are filled up to the liquid level colored "Liquid" and the parts above the Liquid level "Null"
        If (Me._LevelDistance <> -1) Then
            ' Maps the control-space level to image rows. With TankTop 100, range 200 and level
            ' 200, y = Ceiling(45 + 100*197/200) = 144 and height = Ceiling(98.5) = 99, ending at
            ' _Bottom.
            myGraphics1.FillRectangle(New System.Drawing.SolidBrush(Color.FromArgb(102, 102, 102)), 0, CInt(Ceiling(Me._Top + (Me._LevelDistance - Me._TankTop) * _Height / _TankRange)), Me.m_bmp2.Width, CInt(Ceiling((_TankBottom - Me._LevelDistance) * _Height / _TankRange)))
        End If
        If (Me._InterfaceDistance <> -1) Then
            ' Painted after the level fill, so it overwrites the part of that fill below the
            ' interface; the height is rounded with CInt instead of Ceiling.
            myGraphics1.FillRectangle(New System.Drawing.SolidBrush(Color.FromArgb(179, 179, 179)), 0, CInt(Ceiling(Me._Top + (Me._InterfaceDistance - Me._TankTop) * _Height / _TankRange)), Me.m_bmp2.Width, CInt((_TankBottom - Me._InterfaceDistance) * _Height / _TankRange))
        End If

        ' Draw the tank on the imagebox 

        myGraphics1.DrawImage(m_bmp3, 0, 0)


        ' complète la graphic 2 avec du gris sur le fond
        ' Fill the imagebox background in gray (eventually the next step will fill the bottom part with "Null")
        ' Creation of the levels. 1 y extends to the bottom of the first tank
        myGraphics2.FillRectangle(New System.Drawing.SolidBrush(Color.LightGray), 0, 0, Me.m_bmp4.Width - SCALE_WIDTH, _BlockDistance)
        ' Above BlockDistance stays light gray and from BlockDistance to TankBottom the area is
        ' white; the scale column at the right is whitened afterwards.
        myGraphics2.FillRectangle(New System.Drawing.SolidBrush(Color.White), 0, _BlockDistance, Me.m_bmp4.Width - SCALE_WIDTH, (_TankBottom - _BlockDistance))
        ' The liquid level on the scale is set in liquid color until the top of the second block
        myGraphics2.FillRectangle(New System.Drawing.SolidBrush(Color.LightGray), 0, Me._TankBottom, Me.m_bmp4.Width - SCALE_WIDTH, Me.m_bmp4.Height - Me._TankBottom)
        ' Case rempli en blanc
        myGraphics2.FillRectangle(New System.Drawing.SolidBrush(Color.White), Me.m_bmp4.Width - SCALE_WIDTH, 0, SCALE_WIDTH, Me.m_bmp4.Height)

        ' Applique le maillage noir
        ' gère l'apparition du maillage
        Me.m_bmp2.MakeTransparent(Me.red2)
        ' Drawn right-aligned against the scale and stretched so that the image's top rows land
        ' above TankTop; with the example figures it starts at y 55 with height 245.
        myGraphics2.DrawImage(Me.m_bmp2, Me.m_bmp4.Width - Me.m_bmp2.Width - SCALE_WIDTH, Me._TankTop - top_margin, Me.m_bmp2.Width, _TankRange + top_margin)

        ' Draw the black line between the tank and the scale
        myGraphics2.DrawLine(New Pen(Color.Black, 2), Me.m_bmp4.Width - SCALE_WIDTH, 0, Me.m_bmp4.Width - SCALE_WIDTH, Me.m_bmp4.Height)

        ' Draw the scale
        Dim i As Integer
        Dim lgnExtement As Integer
        ' One tick per entry, each 5 px long, with its label 6 px right of the divider and 8 px
        ' higher so the text sits roughly centred on the tick.
        For i = 0 To Me._PixelTickPositions.Length - 1
            ' Using disposes the pen, font and brush at the end of each pass.
            Using tickPen As New Pen(Color.Black, 1), tickFont As New Font("Arial", 6), tickBrush As New SolidBrush(Color.Black)
                ' Draw the tick line next to the scale
                myGraphics2.DrawLine(tickPen, Me.m_bmp4.Width - SCALE_WIDTH, Me._PixelTickPositions(i), Me.m_bmp4.Width - SCALE_WIDTH + 5, Me._PixelTickPositions(i))
                ' Draw the tick value next to the scale
                myGraphics2.DrawString(Me._TickLabels(i), tickFont, tickBrush, Width - SCALE_WIDTH + 6, Me._PixelTickPositions(i) - 8)
            End Using
        Next


        If (Me._LevelDistance <> -1) Then
            'Trace la ligne du level
            myGraphics2.DrawLine(New Pen(Color.FromArgb(146, 179, 252), 1), 0, Me._LevelDistance, Me.m_bmp4.Width - SCALE_WIDTH, Me._LevelDistance)

            'Place l' indication de niveau
            Dim indic As New Pen(Color.FromArgb(153, 153, 153), 7)
            ' Height of the liquid bar. Example: level 200 and bottom 300 give 100, which exceeds
            ' 75, so the segments run 205–240 and 260–296 and "L" sits at y 245.
            lgnExtement = _TankBottom - _LevelDistance

            ' A strict greater-than here, while the other three bars test with greater-or-equal.
            If lgnExtement > MIN_LENGTH Then
                myGraphics2.DrawLine(indic, LEVEL_LEFT_MARGIN, CType(Me._LevelDistance + 5, Single), LEVEL_LEFT_MARGIN, CType(Me._LevelDistance + (lgnExtement / 2) - 10, Single))
                myGraphics2.DrawLine(indic, LEVEL_LEFT_MARGIN, CType(Me._LevelDistance + (lgnExtement / 2) + 10, Single), LEVEL_LEFT_MARGIN, _TankBottom - 4)
                myGraphics2.DrawString("L", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.FromArgb(102, 102, 102)), 21, Me._LevelDistance + (lgnExtement / 2) - 5)
            Else
                ' Short bar: one unbroken segment, with the letter moved to x 9, left of the bar.
                myGraphics2.DrawLine(indic, LEVEL_LEFT_MARGIN, Me._LevelDistance + 5, LEVEL_LEFT_MARGIN, Me._TankBottom - 4)
                myGraphics2.DrawString("L", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.FromArgb(102, 102, 102)), 9, Me._LevelDistance + (lgnExtement / 2) - 5)
            End If


            ' Distance from the top of the tank down to the level, drawn as the "D" bar.
            lgnExtement = Me._LevelDistance - _TankTop

            'On met un D
            If lgnExtement >= MIN_LENGTH Then
                myGraphics2.DrawLine(indic, LEVEL_LEFT_MARGIN, CType(Me._TankTop + 5, Single), LEVEL_LEFT_MARGIN, CType(Me._TankTop + (lgnExtement / 2) - 10, Single))
                myGraphics2.DrawLine(indic, LEVEL_LEFT_MARGIN, CType(Me._TankTop + (lgnExtement / 2) + 10, Single), LEVEL_LEFT_MARGIN, CType(Me._LevelDistance - 4, Single))
                myGraphics2.DrawString("D", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.FromArgb(102, 102, 102)), 21, Me._TankTop + (lgnExtement / 2) - 5)
            Else
                myGraphics2.DrawLine(indic, LEVEL_LEFT_MARGIN, Me._TankTop + 5, LEVEL_LEFT_MARGIN, Me._LevelDistance - 4)
                myGraphics2.DrawString("D", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.FromArgb(102, 102, 102)), 9, Me._TankTop + (lgnExtement / 2) - 5)
            End If

            'On ajoute les triangles
            myGraphics2.FillPolygon(New SolidBrush(Color.FromArgb(102, 102, 102)), New Point() {New Point(LEVEL_LEFT_MARGIN, _TankBottom), New Point(LEVEL_LEFT_MARGIN - 3, _TankBottom - 4), New Point(LEVEL_LEFT_MARGIN + 4, _TankBottom - 4)})
            ' Arrowheads close the bars: pointing down at the bottom, up just below the level,
            ' down just above it, and up at the top.
            myGraphics2.FillPolygon(New SolidBrush(Color.FromArgb(102, 102, 102)), New Point() {New Point(LEVEL_LEFT_MARGIN, Me._LevelDistance), New Point(LEVEL_LEFT_MARGIN - 3, Me._LevelDistance + 5), New Point(LEVEL_LEFT_MARGIN + 4, Me._LevelDistance + 5)})
            myGraphics2.FillPolygon(New SolidBrush(Color.FromArgb(102, 102, 102)), New Point() {New Point(LEVEL_LEFT_MARGIN, Me._LevelDistance), New Point(LEVEL_LEFT_MARGIN - 3, Me._LevelDistance - 4), New Point(LEVEL_LEFT_MARGIN + 4, Me._LevelDistance - 4)})
            myGraphics2.FillPolygon(New SolidBrush(Color.FromArgb(102, 102, 102)), New Point() {New Point(LEVEL_LEFT_MARGIN, Me._TankTop), New Point(LEVEL_LEFT_MARGIN - 3, Me._TankTop + 5), New Point(LEVEL_LEFT_MARGIN + 4, Me._TankTop + 5)})
        End If


        If (Me._InterfaceDistance <> -1) Then
            'Trace la ligne 
            myGraphics2.DrawLine(New Pen(Color.FromArgb(246, 195, 35), 1), 0, Me._InterfaceDistance, Me.m_bmp4.Width - SCALE_WIDTH, Me._InterfaceDistance)

            'Place l' indication de niveau
            Dim indic As New Pen(Color.FromArgb(153, 153, 153), 7)
            ' Same layout as the level bars, at INTERFACE_LEFT_MARGIN and labelled "IL" below the
            ' interface and "ID" above it.
            lgnExtement = _TankBottom - _InterfaceDistance

            If lgnExtement >= MIN_LENGTH Then
                myGraphics2.DrawLine(indic, INTERFACE_LEFT_MARGIN, CType(Me._InterfaceDistance + 5, Single), INTERFACE_LEFT_MARGIN, CType(Me._InterfaceDistance + (lgnExtement / 2) - 10, Single))
                myGraphics2.DrawLine(indic, INTERFACE_LEFT_MARGIN, CType(Me._InterfaceDistance + (lgnExtement / 2) + 10, Single), INTERFACE_LEFT_MARGIN, _TankBottom - 4)
                myGraphics2.DrawString("IL", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.FromArgb(102, 102, 102)), 17, Me._InterfaceDistance + (lgnExtement / 2) - 5)
            Else
                myGraphics2.DrawLine(indic, INTERFACE_LEFT_MARGIN, Me._InterfaceDistance + 5, INTERFACE_LEFT_MARGIN, Me._TankBottom - 4)
                myGraphics2.DrawString("IL", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.FromArgb(102, 102, 102)), 5, Me._InterfaceDistance + (lgnExtement / 2) - 5)
            End If

            lgnExtement = _InterfaceDistance - _TankTop

            If lgnExtement >= MIN_LENGTH Then
                myGraphics2.DrawLine(indic, INTERFACE_LEFT_MARGIN, CType(Me._TankTop + 5, Single), INTERFACE_LEFT_MARGIN, CType(Me._TankTop + (lgnExtement / 2) - 10, Single))
                myGraphics2.DrawLine(indic, INTERFACE_LEFT_MARGIN, CType(Me._TankTop + (lgnExtement / 2) + 10, Single), INTERFACE_LEFT_MARGIN, Me._InterfaceDistance - 4)
                myGraphics2.DrawString("ID", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.FromArgb(102, 102, 102)), 17, Me._TankTop + (lgnExtement / 2) - 5)
            Else
                myGraphics2.DrawLine(indic, INTERFACE_LEFT_MARGIN, Me._TankTop + 5, INTERFACE_LEFT_MARGIN, Me._InterfaceDistance - 4)
                myGraphics2.DrawString("ID", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.FromArgb(102, 102, 102)), 5, Me._TankTop + (lgnExtement / 2) - 5)
            End If

            'On ajoute les triangles
            myGraphics2.FillPolygon(New SolidBrush(Color.FromArgb(102, 102, 102)), New Point() {New Point(INTERFACE_LEFT_MARGIN, _TankBottom), New Point(INTERFACE_LEFT_MARGIN - 3, _TankBottom - 4), New Point(LEVEL_LEFT_MARGIN, _TankBottom - 4)})
            ' The base of these arrowheads runs from 3 px left of INTERFACE_LEFT_MARGIN to
            ' LEVEL_LEFT_MARGIN.
            myGraphics2.FillPolygon(New SolidBrush(Color.FromArgb(102, 102, 102)), New Point() {New Point(INTERFACE_LEFT_MARGIN, Me._InterfaceDistance), New Point(INTERFACE_LEFT_MARGIN - 3, Me._InterfaceDistance + 5), New Point(LEVEL_LEFT_MARGIN, Me._InterfaceDistance + 5)})
            myGraphics2.FillPolygon(New SolidBrush(Color.FromArgb(102, 102, 102)), New Point() {New Point(INTERFACE_LEFT_MARGIN, Me._InterfaceDistance), New Point(INTERFACE_LEFT_MARGIN - 3, Me._InterfaceDistance - 4), New Point(LEVEL_LEFT_MARGIN, Me._InterfaceDistance - 4)})
            myGraphics2.FillPolygon(New SolidBrush(Color.FromArgb(102, 102, 102)), New Point() {New Point(INTERFACE_LEFT_MARGIN, Me._TankTop), New Point(INTERFACE_LEFT_MARGIN - 3, Me._TankTop + 5), New Point(LEVEL_LEFT_MARGIN, Me._TankTop + 5)})
        End If


        ' Gray lines at the tank bottom and the block boundary are drawn last, so they lie on top
        ' of the fills and the tank picture.
        myGraphics2.DrawLine(New Pen(Color.FromArgb(102, 102, 102), 1), 0, _TankBottom, Me.m_bmp4.Width - SCALE_WIDTH, _TankBottom)
        myGraphics2.DrawLine(New Pen(Color.FromArgb(102, 102, 102), 1), 0, Me._BlockDistance, Me.m_bmp4.Width - SCALE_WIDTH, Me._BlockDistance)

        ' Forces an immediate repaint, so OnPaint copies the new m_bmp4 to the screen.
        Me.Refresh()

    End Sub

End Class
End Namespace
