Option Explicit On
Option Strict On

Partial Class CTimeSignalConfigControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cbx_TimeSignalMode As System.Windows.Forms.ComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lbl_Settings As System.Windows.Forms.Label
    Friend WithEvents lbl_YAxis As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_Settings = New System.Windows.Forms.Label
        Me.cbx_TimeSignalMode = New System.Windows.Forms.ComboBox
        Me.lbl_YAxis = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lbl_Settings
        '
        Me.lbl_Settings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Settings.Location = New System.Drawing.Point(8, 8)
        Me.lbl_Settings.Name = "lbl_Settings"
        Me.lbl_Settings.Size = New System.Drawing.Size(136, 24)
        Me.lbl_Settings.TabIndex = 0
        Me.lbl_Settings.Text = "Settings"
        '
        'cbx_TimeSignalMode
        '
        Me.cbx_TimeSignalMode.Location = New System.Drawing.Point(8, 56)
        Me.cbx_TimeSignalMode.Name = "cbx_TimeSignalMode"
        Me.cbx_TimeSignalMode.Size = New System.Drawing.Size(136, 21)
        Me.cbx_TimeSignalMode.TabIndex = 1
        '
        'lbl_YAxis
        '
        Me.lbl_YAxis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_YAxis.Location = New System.Drawing.Point(8, 32)
        Me.lbl_YAxis.Name = "lbl_YAxis"
        Me.lbl_YAxis.Size = New System.Drawing.Size(136, 23)
        Me.lbl_YAxis.TabIndex = 2
        Me.lbl_YAxis.Text = "Y-Axis"
        '
        'CTimeSignalConfigControl
        '
        Me.Controls.Add(Me.lbl_YAxis)
        Me.Controls.Add(Me.cbx_TimeSignalMode)
        Me.Controls.Add(Me.lbl_Settings)
        Me.Name = "CTimeSignalConfigControl"
        Me.Size = New System.Drawing.Size(152, 245)
        Me.ResumeLayout(False)

    End Sub

End Class
