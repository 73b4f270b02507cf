' Drives a fixed-size strip of six clickable labels that act as first, previous, playback, next,
' last and record buttons. Each button's enabled and pressed flags live in m_Buttons, and
' SetButtonState repaints every label from ImageList1 whenever a flag changes. A click on an
' enabled button raises the matching event. The four navigation buttons show as pressed only until
' Timer1 ticks, while playback and record toggle between start and stop. The host turns buttons on
' or off through the Enabled properties and can release the two toggles with UnpressPlay and
' UnpressRecord.
Imports MIDETRA.Prodat
Imports MIDETRA.TurboDataSet
Imports MIDETRA.CAnsiCFormatter
Imports System.DateTime
Imports System.String
Imports System.Drawing

Friend Class CAuxRecordingPanel

#Region " Module fields and structures definition "
    ''' <summary>
    ''' Holds the state of one button: the label it draws on, whether clicks are accepted, and
    ''' whether it currently shows the pressed image.
    ''' </summary>
    Private Structure SButtonState
        Dim BtnObj As Label
        Dim Enabled As Boolean
        Dim Pressed As Boolean
    End Structure
#End Region

#Region " Constants "

    ''' <summary>
    ''' Each constant is a button's slot in m_Buttons and also the offset of its images inside each
    ''' block of six in ImageList1.
    ''' </summary>
    Private Const GO_FIRST_BTN As Integer = 0
    Private Const GO_PREVIOUS_BTN As Integer = 1
    Private Const PLAYBACK_BTN As Integer = 2
    Private Const GO_NEXT_BTN As Integer = 3
    Private Const GO_LAST_BTN As Integer = 4
    Private Const RECORD_BTN As Integer = 5

#End Region

#Region " Member variables "

    ''' <summary>
    ''' The upper bound is RECORD_BTN, so the array has six slots, numbered 0 to 5.
    ''' </summary>
    Private m_Buttons(RECORD_BTN) As SButtonState


#End Region

#Region "EVENTS"

    Event RecordingPanel_GoToPrevious()
    Event RecordingPanel_GoToNext()
    Event RecordingPanel_GoToLast()
    Event RecordingPanel_GoToFirst()
    Event RecordingPanel_StopPlayback()
    Event RecordingPanel_StartPlayback()
    Event RecordingPanel_StopRecording()
    Event RecordingPanel_StartRecording()

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MyInitialize()
    End Sub

    '**********************************SUB myinitialize******************************************
    Private Sub MyInitialize()
        ' Binds each slot to its label and starts every button enabled and unpressed, so the first
        ' repaint shows all six in the normal image.
        m_Buttons(GO_FIRST_BTN).BtnObj = btn_GoFirst
        m_Buttons(GO_FIRST_BTN).Pressed = False
        m_Buttons(GO_FIRST_BTN).Enabled = True

        m_Buttons(GO_PREVIOUS_BTN).BtnObj = btn_GoPrevious
        m_Buttons(GO_PREVIOUS_BTN).Pressed = False
        m_Buttons(GO_PREVIOUS_BTN).Enabled = True

        m_Buttons(PLAYBACK_BTN).BtnObj = btn_Playback
        m_Buttons(PLAYBACK_BTN).Pressed = False
        m_Buttons(PLAYBACK_BTN).Enabled = True

        m_Buttons(GO_NEXT_BTN).BtnObj = btn_GoNext
        m_Buttons(GO_NEXT_BTN).Pressed = False
        m_Buttons(GO_NEXT_BTN).Enabled = True

        m_Buttons(GO_LAST_BTN).BtnObj = btn_GoLast
        m_Buttons(GO_LAST_BTN).Pressed = False
        m_Buttons(GO_LAST_BTN).Enabled = True

        m_Buttons(RECORD_BTN).BtnObj = btn_Record
        m_Buttons(RECORD_BTN).Pressed = False
        m_Buttons(RECORD_BTN).Enabled = True

        SetButtonState()

    End Sub

    '********************************************SUB setbuttonstate*******************************************
    Private Sub SetButtonState()

        Dim i As Integer
        Dim index As Integer

        ' ImageList1 must hold 18 images in three blocks of six, in button order: normal from 0,
        ' pressed from 6 and disabled from 12. For example, a pressed record button (5) shows
        ' image 11 and a disabled one shows image 17.
        For i = 0 To m_Buttons.Length - 1

            ' Pressed is tested first, so a button that is still pressed keeps the pressed image
            ' even after it is disabled.
            If m_Buttons(i).Pressed Then
                index = 6
            Else
                If m_Buttons(i).Enabled = False Then
                    m_Buttons(i).Pressed = False
                    index = 12
                Else
                    index = 0
                End If
            End If
            m_Buttons(i).BtnObj.Image = ImageList1.Images(i + index)
        Next i

    End Sub

    ' *************************************Public Sub UnpressPlay******************************************
    Public Sub UnpressPlay()
        ' Only clears the flag and repaints; no StopPlayback event is raised, so the host can
        ' reset the toggle after stopping playback itself.
        m_Buttons(PLAYBACK_BTN).Pressed = False
        SetButtonState()
    End Sub

    ' *************************************Public Sub UnpressRecord******************************************
    Public Sub UnpressRecord()
        ' Only clears the flag and repaints; no StopRecording event is raised.
        m_Buttons(RECORD_BTN).Pressed = False
        SetButtonState()
    End Sub

    '***********************************Property RecordingButtonEnabled******************************************
    Public Property RecordingButtonEnabled() As Boolean
        Get
            Return m_Buttons(RECORD_BTN).Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' Setting the flag repaints all buttons at once, so the image matches the new state
            ' straight away.
            m_Buttons(RECORD_BTN).Enabled = Value
            SetButtonState()
        End Set
    End Property

    '***********************************Property PlaybackButtonEnabled******************************************
    Public Property PlaybackButtonEnabled() As Boolean
        Get
            Return m_Buttons(PLAYBACK_BTN).Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_Buttons(PLAYBACK_BTN).Enabled = Value
            SetButtonState()
        End Set
    End Property

    '***********************************Property GoFirstButtonEnabled*****************************************
    Public Property GoFirstButtonEnabled() As Boolean
        Get
            Return m_Buttons(GO_FIRST_BTN).Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_Buttons(GO_FIRST_BTN).Enabled = Value
            SetButtonState()
        End Set
    End Property

    '***********************************Property GoPreviousButtonEnabled******************************************
    Public Property GoPreviousButtonEnabled() As Boolean
        Get
            Return m_Buttons(GO_PREVIOUS_BTN).Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_Buttons(GO_PREVIOUS_BTN).Enabled = Value
            SetButtonState()
        End Set
    End Property

    '***********************************Property GoNextButtonEnabled******************************************
    Public Property GoNextButtonEnabled() As Boolean
        Get
            Return m_Buttons(GO_NEXT_BTN).Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_Buttons(GO_NEXT_BTN).Enabled = Value
            SetButtonState()
        End Set
    End Property

    '***********************************Property GoLastButtonEnabled******************************************
    Public Property GoLastButtonEnabled() As Boolean
        Get
            Return m_Buttons(GO_LAST_BTN).Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_Buttons(GO_LAST_BTN).Enabled = Value
            SetButtonState()
        End Set
    End Property

    ' '***********************************Sub OnResizeEvent******************************************
    Private Sub OnResizeEvent(ByVal sender As Object, ByVal a_args As System.EventArgs) Handles MyBase.Resize
        ' Pins the panel to 171 by 24 after any resize, so a layout cannot stretch the button
        ' strip.
        Me.Width = 171

        Me.Height = 24
    End Sub

    ' Sub btn_Click event
    '***********************************Sub btn_Click******************************************
    Private Sub btn_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btn_GoFirst.Click, btn_GoNext.Click, btn_GoPrevious.Click, btn_Playback.Click, btn_Record.Click, _
                    btn_GoLast.Click

        ' All six handled labels funnel through here, and the sender is matched to its slot by
        ' reference.
        Dim Btn As Label = DirectCast(sender, Label)
        Dim i As Integer = -1
        Dim j As Integer

        ' The loop does not stop at the first match, and i stays -1 if the sender is not one of
        ' the bound labels, in which case nothing happens.
        For j = 0 To m_Buttons.Length - 1
            If (Btn Is m_Buttons(j).BtnObj) Then
                i = j
            End If
        Next j

        If i > -1 Then
            Select Case i
                Case GO_FIRST_BTN
                    ' A disabled button ignores the click: it raises no event and its flags do not
                    ' change.
                    If m_Buttons(i).Enabled Then
                        m_Buttons(i).Pressed = True
                        ' The timer is started before the event is raised. The pressed image
                        ' appears at the repaint after the Select, once the handlers have
                        ' returned, and it lasts until the next tick.
                        Timer1.Start()
                        RaiseEvent RecordingPanel_GoToFirst()
                    End If
                Case GO_PREVIOUS_BTN
                    If m_Buttons(i).Enabled Then
                        m_Buttons(i).Pressed = True
                        Timer1.Start()
                        RaiseEvent RecordingPanel_GoToPrevious()
                    End If
                Case PLAYBACK_BTN
                    If m_Buttons(i).Enabled Then
                        ' Playback is a toggle: a first click sets Pressed and raises
                        ' StartPlayback, and the next click clears it and raises StopPlayback.
                        If m_Buttons(i).Pressed Then
                            m_Buttons(i).Pressed = False
                            RaiseEvent RecordingPanel_StopPlayback()


                        Else
                            m_Buttons(i).Pressed = True
                            RaiseEvent RecordingPanel_StartPlayback()

                        End If
                    End If
                Case GO_NEXT_BTN
                    If m_Buttons(i).Enabled Then
                        m_Buttons(i).Pressed = True
                        Timer1.Start()
                        RaiseEvent RecordingPanel_GoToNext()
                    End If
                Case GO_LAST_BTN
                    If m_Buttons(i).Enabled Then
                        m_Buttons(i).Pressed = True
                        Timer1.Start()
                        RaiseEvent RecordingPanel_GoToLast()
                    End If
                Case RECORD_BTN
                    If m_Buttons(i).Enabled Then
                        ' Record toggles the same way, between StartRecording and StopRecording.
                        If m_Buttons(i).Pressed Then
                            m_Buttons(i).Pressed = False
                            RaiseEvent RecordingPanel_StopRecording()
                        Else
                            m_Buttons(i).Pressed = True
                            RaiseEvent RecordingPanel_StartRecording()
                        End If
                    End If
            End Select
            ' Repaints after any click on a bound button, even a disabled one, so the images
            ' follow the updated flags.
            SetButtonState()
        End If

    End Sub

    '***********************************Sub Timer1_Tick******************************************
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Stopping first makes each Start a single delayed release and not a repeating one.
        Timer1.Stop()
        Dim i As Integer
        'if i <> play or record just reset button to not pressed
        For i = 0 To m_Buttons.Length - 1
            ' Slots 2 and 5 are playback and record, which keep their pressed state until they are
            ' clicked again or released through UnpressPlay or UnpressRecord.
            If Not (i = 2 Or i = 5) Then
                m_Buttons(i).Pressed = False
            End If
        Next i
        SetButtonState()
    End Sub

End Class
