<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CTrendConfig
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CTrendLabel1 As PrFunc_ha45d001.CTrendLabel
    Friend WithEvents CTrendLabel2 As PrFunc_ha45d001.CTrendLabel
    Friend WithEvents CTrendLabel3 As PrFunc_ha45d001.CTrendLabel
    Friend WithEvents CTrendLabel4 As PrFunc_ha45d001.CTrendLabel
    Friend WithEvents CTrendLabel5 As PrFunc_ha45d001.CTrendLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cbx_ShowPoints As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cbx_TrendMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CTrendLabel1 = New PrFunc_ha45d001.CTrendLabel()
        Me.CTrendLabel2 = New PrFunc_ha45d001.CTrendLabel()
        Me.CTrendLabel3 = New PrFunc_ha45d001.CTrendLabel()
        Me.CTrendLabel4 = New PrFunc_ha45d001.CTrendLabel()
        Me.CTrendLabel5 = New PrFunc_ha45d001.CTrendLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbx_ShowPoints = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbx_TrendMode = New System.Windows.Forms.ComboBox()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "TrendSettings"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CTrendLabel1
        '
        Me.CTrendLabel1.Caption = "CTrendLabel"
        Me.CTrendLabel1.Color = System.Drawing.SystemColors.Control
        Me.CTrendLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CTrendLabel1.Location = New System.Drawing.Point(0, 32)
        Me.CTrendLabel1.Name = "CTrendLabel1"
        Me.CTrendLabel1.Size = New System.Drawing.Size(152, 24)
        Me.CTrendLabel1.TabIndex = 1
        Me.CTrendLabel1.Visible = False
        '
        'CTrendLabel2
        '
        Me.CTrendLabel2.Caption = "CTrendLabel"
        Me.CTrendLabel2.Color = System.Drawing.SystemColors.Control
        Me.CTrendLabel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.CTrendLabel2.Location = New System.Drawing.Point(0, 56)
        Me.CTrendLabel2.Name = "CTrendLabel2"
        Me.CTrendLabel2.Size = New System.Drawing.Size(152, 24)
        Me.CTrendLabel2.TabIndex = 2
        Me.CTrendLabel2.Visible = False
        '
        'CTrendLabel3
        '
        Me.CTrendLabel3.Caption = "CTrendLabel"
        Me.CTrendLabel3.Color = System.Drawing.SystemColors.Control
        Me.CTrendLabel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.CTrendLabel3.Location = New System.Drawing.Point(0, 80)
        Me.CTrendLabel3.Name = "CTrendLabel3"
        Me.CTrendLabel3.Size = New System.Drawing.Size(152, 24)
        Me.CTrendLabel3.TabIndex = 3
        Me.CTrendLabel3.Visible = False
        '
        'CTrendLabel4
        '
        Me.CTrendLabel4.Caption = "CTrendLabel"
        Me.CTrendLabel4.Color = System.Drawing.SystemColors.Control
        Me.CTrendLabel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.CTrendLabel4.Location = New System.Drawing.Point(0, 104)
        Me.CTrendLabel4.Name = "CTrendLabel4"
        Me.CTrendLabel4.Size = New System.Drawing.Size(152, 24)
        Me.CTrendLabel4.TabIndex = 4
        Me.CTrendLabel4.Visible = False
        '
        'CTrendLabel5
        '
        Me.CTrendLabel5.Caption = "CTrendLabel"
        Me.CTrendLabel5.Color = System.Drawing.SystemColors.Control
        Me.CTrendLabel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.CTrendLabel5.Location = New System.Drawing.Point(0, 128)
        Me.CTrendLabel5.Name = "CTrendLabel5"
        Me.CTrendLabel5.Size = New System.Drawing.Size(152, 24)
        Me.CTrendLabel5.TabIndex = 5
        Me.CTrendLabel5.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.cbx_ShowPoints)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 152)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(152, 32)
        Me.Panel1.TabIndex = 6
        Me.Panel1.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(30, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 32)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "ShowPoints"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbx_ShowPoints
        '
        Me.cbx_ShowPoints.Location = New System.Drawing.Point(7, 4)
        Me.cbx_ShowPoints.Name = "cbx_ShowPoints"
        Me.cbx_ShowPoints.Size = New System.Drawing.Size(18, 24)
        Me.cbx_ShowPoints.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 184)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 24)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "XAxisSettings"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label2.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.cbx_TrendMode)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 208)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(152, 32)
        Me.Panel2.TabIndex = 8
        Me.Panel2.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(7, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 16)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Mode"
        '
        'cbx_TrendMode
        '
        Me.cbx_TrendMode.Location = New System.Drawing.Point(48, 5)
        Me.cbx_TrendMode.Name = "cbx_TrendMode"
        Me.cbx_TrendMode.Size = New System.Drawing.Size(96, 21)
        Me.cbx_TrendMode.TabIndex = 0
        '
        'CTrendConfig
        '
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.CTrendLabel5)
        Me.Controls.Add(Me.CTrendLabel4)
        Me.Controls.Add(Me.CTrendLabel3)
        Me.Controls.Add(Me.CTrendLabel2)
        Me.Controls.Add(Me.CTrendLabel1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "CTrendConfig"
        Me.Size = New System.Drawing.Size(152, 245)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
