Partial Class CHartBlockTransfer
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ProgBar As CProgressBar
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ProgBar = New CProgressBar()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ProgBar
        '
        Me.ProgBar.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right
        Me.ProgBar.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ProgBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProgBar.EndValue = 100.0R
        Me.ProgBar.Location = New System.Drawing.Point(8, 20)
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.PB_BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ProgBar.PB_ForeColor = System.Drawing.Color.Magenta
        Me.ProgBar.PercentAutoCalc = True
        Me.ProgBar.PercentText = "0%"
        Me.ProgBar.ShowPercents = True
        Me.ProgBar.Size = New System.Drawing.Size(384, 24)
        Me.ProgBar.StartValue = 0.0R
        Me.ProgBar.TabIndex = 0
        Me.ProgBar.Value = 0.0R
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right
        Me.lblInfo.Location = New System.Drawing.Point(24, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(384, 20)
        Me.lblInfo.TabIndex = 1
        Me.lblInfo.Text = "Something in progress"
        '
        'CHartBlockTransfer
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.ProgBar)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "CHartBlockTransfer"
        Me.Size = New System.Drawing.Size(400, 52)
        Me.ResumeLayout(False)

    End Sub

End Class
