Imports JALDETO.GUI

Partial Class CSummaryInfo
    Inherits CJaldetoAuxPrivateGUI

    Friend WithEvents ctlSetupInfo As PrFunc_ha45d001.CSetupInfo
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ctlSetupInfo = New PrFunc_ha45d001.CSetupInfo
        Me.lblHeader = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ctlSetupInfo
        '
        Me.ctlSetupInfo.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.ctlSetupInfo.AutoScroll = True
        Me.ctlSetupInfo.AutoScrollMinSize = New System.Drawing.Size(528, 352)
        Me.ctlSetupInfo.Location = New System.Drawing.Point(0, -8)
        Me.ctlSetupInfo.Name = "ctlSetupInfo"
        Me.ctlSetupInfo.Size = New System.Drawing.Size(528, 352)
        Me.ctlSetupInfo.TabIndex = 0
        Me.ctlSetupInfo.TextOnly = False
        '
        'lblHeader
        '
        Me.lblHeader.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.lblHeader.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(528, 32)
        Me.lblHeader.TabIndex = 14
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CSummaryInfo
        '
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.ctlSetupInfo)
        Me.Name = "CSummaryInfo"
        Me.Size = New System.Drawing.Size(528, 344)
        Me.ResumeLayout(False)

    End Sub

End Class
