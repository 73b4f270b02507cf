Partial Class CTrendLabel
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

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  Friend WithEvents lbl_ColorSelection As System.Windows.Forms.Label
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents lbl_Caption As System.Windows.Forms.Label
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.lbl_ColorSelection = New System.Windows.Forms.Label
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.lbl_Caption = New System.Windows.Forms.Label
    Me.Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'lbl_ColorSelection
    '
    Me.lbl_ColorSelection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lbl_ColorSelection.Location = New System.Drawing.Point(8, 7)
    Me.lbl_ColorSelection.Name = "lbl_ColorSelection"
    Me.lbl_ColorSelection.Size = New System.Drawing.Size(10, 10)
    Me.lbl_ColorSelection.TabIndex = 0
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.lbl_ColorSelection)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
    Me.Panel1.Location = New System.Drawing.Point(0, 0)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(24, 32)
    Me.Panel1.TabIndex = 2
    '
    'lbl_Caption
    '
    Me.lbl_Caption.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lbl_Caption.Location = New System.Drawing.Point(24, 0)
    Me.lbl_Caption.Name = "lbl_Caption"
    Me.lbl_Caption.Size = New System.Drawing.Size(126, 32)
    Me.lbl_Caption.TabIndex = 3
    Me.lbl_Caption.Text = "TrendLabel"
    Me.lbl_Caption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'CTrendLabel
    '
    Me.Controls.Add(Me.lbl_Caption)
    Me.Controls.Add(Me.Panel1)
    Me.Name = "CTrendLabel"
    Me.Size = New System.Drawing.Size(150, 32)
    Me.Panel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
