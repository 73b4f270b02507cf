Namespace ExternalControls
Partial Class TankDiagram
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
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container

    Private _TankPix As TankDgmPixBox

    'NOTE: The Windows Form Designer requires the following procedure
    'It may be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._TankPix = New TankDgmPixBox()
        Me._TankPix.BackColor = System.Drawing.Color.Transparent
        Me._TankPix.Dock = System.Windows.Forms.DockStyle.Fill
        Me._TankPix.Size = New System.Drawing.Size(368, 448)
        Me._TankPix.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._TankPix.Location = New System.Drawing.Point(0, 0)
        Me._TankPix.Name = "_TankPix"
        Me._TankPix.TabIndex = 0
        Me._TankPix.TabStop = False
        Me._TankPix.Text = "TankDgmPixBox"
        '
        'TankDiagram
        '
        Me.Name = "TankDiagram"
        Me.Size = New System.Drawing.Size(392, 368)
        Me.Controls.Add(_TankPix)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
