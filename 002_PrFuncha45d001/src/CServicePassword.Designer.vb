Imports JALDETO.GUI

Partial Class CServicePassword
    Inherits CJaldetoAuxPrivateGUI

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

    Friend WithEvents btn_ApplyPasswd As System.Windows.Forms.Button
    Friend WithEvents tbx_ServicePassword As System.Windows.Forms.TextBox
    Friend WithEvents lbl_ServicePassword2 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbl_ServicePassword As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btn_ApplyPasswd = New System.Windows.Forms.Button
        Me.tbx_ServicePassword = New System.Windows.Forms.TextBox
        Me.lbl_ServicePassword2 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lbl_ServicePassword = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_ApplyPasswd
        '
        Me.btn_ApplyPasswd.BackColor = System.Drawing.SystemColors.Control
        Me.btn_ApplyPasswd.Location = New System.Drawing.Point(144, 96)
        Me.btn_ApplyPasswd.Name = "btn_ApplyPasswd"
        Me.btn_ApplyPasswd.Size = New System.Drawing.Size(96, 23)
        Me.btn_ApplyPasswd.TabIndex = 9
        Me.btn_ApplyPasswd.Text = "btn_ApplyPasswd"
        '
        'tbx_ServicePassword
        '
        Me.tbx_ServicePassword.Location = New System.Drawing.Point(144, 64)
        Me.tbx_ServicePassword.MaxLength = 6
        Me.tbx_ServicePassword.Name = "tbx_ServicePassword"
        Me.tbx_ServicePassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbx_ServicePassword.TabIndex = 8
        Me.tbx_ServicePassword.Text = ""
        '
        'lbl_ServicePassword2
        '
        Me.lbl_ServicePassword2.Location = New System.Drawing.Point(24, 64)
        Me.lbl_ServicePassword2.Name = "lbl_ServicePassword2"
        Me.lbl_ServicePassword2.Size = New System.Drawing.Size(112, 23)
        Me.lbl_ServicePassword2.TabIndex = 7
        Me.lbl_ServicePassword2.Text = "Service Password"
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 160)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(552, 56)
        Me.Panel2.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lbl_ServicePassword)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(552, 32)
        Me.Panel1.TabIndex = 5
        '
        'lbl_ServicePassword
        '
        Me.lbl_ServicePassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ServicePassword.Location = New System.Drawing.Point(8, 8)
        Me.lbl_ServicePassword.Name = "lbl_ServicePassword"
        Me.lbl_ServicePassword.Size = New System.Drawing.Size(536, 23)
        Me.lbl_ServicePassword.TabIndex = 0
        Me.lbl_ServicePassword.Text = "Service Password"
        '
        'CServicePassword
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.btn_ApplyPasswd)
        Me.Controls.Add(Me.tbx_ServicePassword)
        Me.Controls.Add(Me.lbl_ServicePassword2)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "CServicePassword"
        Me.Size = New System.Drawing.Size(552, 216)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
