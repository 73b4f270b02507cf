Partial Public Class CUpdateStatus
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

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

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnUpdate As JALDETO.GUI.Controls.CJaldetoButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnUpdate = New JALDETO.GUI.Controls.CJaldetoButton
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Anchor = (System.Windows.Forms.AnchorStyles.Bottom _
                    Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(203, Byte), CType(225, Byte), CType(241, Byte))
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(672, 72)
        Me.Label2.TabIndex = 19
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.BackColor = System.Drawing.Color.FromArgb(CType(230, Byte), CType(241, Byte), CType(250, Byte))
        Me.btnUpdate.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnUpdate.Location = New System.Drawing.Point(216, 24)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.ParentBackColorWhite = False
        Me.btnUpdate.Size = New System.Drawing.Size(208, 21)
        Me.btnUpdate.StyleGuide = JALDETO.GUI.eStyleGuide.JALDETO_Common
        Me.btnUpdate.TabIndex = 20
        Me.btnUpdate.Text = "Update Device Status"
        Me.btnUpdate.TranslatorKey = ""
        '
        'CUpdateStatus
        '
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(672, 80)
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.Label2)
        Me.Name = "CUpdateStatus"
        Me.Size = New System.Drawing.Size(672, 72)
        Me.ResumeLayout(False)

    End Sub

End Class
