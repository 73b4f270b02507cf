<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CErrorTrend
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
        If m_TrendContainer IsNot Nothing Then
            m_TrendContainer.OnControlClosed(MY_NAME)
            m_TrendContainer = Nothing
        End If
    End Sub
    Friend WithEvents CErrorTrendArea1 As PrFunc_ha45d001.CErrorTrendArea

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CErrorTrendArea1 = New PrFunc_ha45d001.CErrorTrendArea
        Me.SuspendLayout()
        '
        'CErrorTrendArea1
        '
        Me.CErrorTrendArea1.BackColor = System.Drawing.Color.White
        Me.CErrorTrendArea1.BlockAlign = MConst.eBlockAlign.eba_AlignNumbersMiddle
        Me.CErrorTrendArea1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CErrorTrendArea1.Location = New System.Drawing.Point(0, 0)
        Me.CErrorTrendArea1.Name = "CErrorTrendArea1"
        Me.CErrorTrendArea1.Size = New System.Drawing.Size(293, 245)
        Me.CErrorTrendArea1.TabIndex = 0
        '
        'CErrorTrend
        '
        Me.Controls.Add(Me.CErrorTrendArea1)
        Me.Name = "CErrorTrend"
        Me.Size = New System.Drawing.Size(293, 245)
        Me.ResumeLayout(False)

    End Sub

End Class
