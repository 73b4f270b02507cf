Partial Class CLvlDistTrend
    Inherits System.Windows.Forms.UserControl

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
        If m_TrendContainer IsNot Nothing Then
            m_TrendContainer.OnControlClosed(MY_NAME)
            m_TrendContainer = Nothing
        End If
        If m_ConfigControl IsNot Nothing Then
            m_ConfigControl.Dispose()
        End If
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CTrendControl1 = New PrFunc_ha45d001.CTrendControl()
        Me.SuspendLayout()
        '
        'CTrendControl1
        '
        Me.CTrendControl1.CursorPosition = -1
        Me.CTrendControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CTrendControl1.Location = New System.Drawing.Point(0, 0)
        Me.CTrendControl1.Name = "CTrendControl1"
        Me.CTrendControl1.ShapesVisible = False
        Me.CTrendControl1.Size = New System.Drawing.Size(293, 245)
        Me.CTrendControl1.TabIndex = 0
        Me.CTrendControl1.TrendMode = PrFunc_ha45d001.CTrendControl.e_TrendMode.etm_ShowBlockNumbers
        Me.CTrendControl1.XAxisCaption = "Axis X"
        Me.CTrendControl1.XScale = 1
        Me.CTrendControl1.XValue = 0
        Me.CTrendControl1.YAxisCaption = "Axis Y"
        '
        'CLvlDistTrend
        '
        Me.AutoScroll = True
        Me.Controls.Add(Me.CTrendControl1)
        Me.Name = "CLvlDistTrend"
        Me.Size = New System.Drawing.Size(293, 245)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CTrendControl1 As PrFunc_ha45d001.CTrendControl
End Class
