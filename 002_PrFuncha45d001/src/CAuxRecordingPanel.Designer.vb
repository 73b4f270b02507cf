Partial Class CAuxRecordingPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btn_GoFirst As System.Windows.Forms.Label
    Friend WithEvents btn_GoPrevious As System.Windows.Forms.Label
    Friend WithEvents btn_Playback As System.Windows.Forms.Label
    Friend WithEvents btn_GoNext As System.Windows.Forms.Label
    Friend WithEvents btn_GoLast As System.Windows.Forms.Label
    Friend WithEvents btn_Record As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CAuxRecordingPanel))
        Me.btn_GoFirst = New System.Windows.Forms.Label
        Me.btn_GoPrevious = New System.Windows.Forms.Label
        Me.btn_Playback = New System.Windows.Forms.Label
        Me.btn_GoNext = New System.Windows.Forms.Label
        Me.btn_GoLast = New System.Windows.Forms.Label
        Me.btn_Record = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'btn_GoFirst
        '
        Me.btn_GoFirst.BackColor = System.Drawing.SystemColors.Window
        Me.btn_GoFirst.Location = New System.Drawing.Point(2, 2)
        Me.btn_GoFirst.Name = "btn_GoFirst"
        Me.btn_GoFirst.Size = New System.Drawing.Size(27, 20)
        Me.btn_GoFirst.TabIndex = 1
        '
        'btn_GoPrevious
        '
        Me.btn_GoPrevious.BackColor = System.Drawing.SystemColors.Window
        Me.btn_GoPrevious.Location = New System.Drawing.Point(30, 2)
        Me.btn_GoPrevious.Name = "btn_GoPrevious"
        Me.btn_GoPrevious.Size = New System.Drawing.Size(27, 20)
        Me.btn_GoPrevious.TabIndex = 2
        '
        'btn_Playback
        '
        Me.btn_Playback.BackColor = System.Drawing.SystemColors.Window
        Me.btn_Playback.Location = New System.Drawing.Point(58, 2)
        Me.btn_Playback.Name = "btn_Playback"
        Me.btn_Playback.Size = New System.Drawing.Size(27, 20)
        Me.btn_Playback.TabIndex = 3
        '
        'btn_GoNext
        '
        Me.btn_GoNext.BackColor = System.Drawing.SystemColors.Window
        Me.btn_GoNext.Location = New System.Drawing.Point(86, 2)
        Me.btn_GoNext.Name = "btn_GoNext"
        Me.btn_GoNext.Size = New System.Drawing.Size(27, 20)
        Me.btn_GoNext.TabIndex = 4
        '
        'btn_GoLast
        '
        Me.btn_GoLast.BackColor = System.Drawing.SystemColors.Window
        Me.btn_GoLast.Location = New System.Drawing.Point(114, 2)
        Me.btn_GoLast.Name = "btn_GoLast"
        Me.btn_GoLast.Size = New System.Drawing.Size(27, 20)
        Me.btn_GoLast.TabIndex = 5
        Me.btn_GoLast.Tag = ""
        '
        'btn_Record
        '
        Me.btn_Record.BackColor = System.Drawing.SystemColors.Window
        Me.btn_Record.Location = New System.Drawing.Point(142, 2)
        Me.btn_Record.Name = "btn_Record"
        Me.btn_Record.Size = New System.Drawing.Size(27, 20)
        Me.btn_Record.TabIndex = 6
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(27, 20)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Timer1
        '
        Me.Timer1.Interval = 180
        '
        'CAuxRecordingPanel
        '
        Me.BackColor = System.Drawing.SystemColors.WindowFrame
        Me.Controls.Add(Me.btn_Record)
        Me.Controls.Add(Me.btn_GoLast)
        Me.Controls.Add(Me.btn_GoNext)
        Me.Controls.Add(Me.btn_Playback)
        Me.Controls.Add(Me.btn_GoPrevious)
        Me.Controls.Add(Me.btn_GoFirst)
        Me.DockPadding.Top = 50
        Me.Name = "CAuxRecordingPanel"
        Me.Size = New System.Drawing.Size(171, 24)
        Me.ResumeLayout(False)

    End Sub

End Class
