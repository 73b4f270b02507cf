''' <summary>
''' Shows a caption next to a colour swatch; clicking the swatch opens a colour dialog seeded with
''' the current colour, and a different choice updates the swatch and raises SelectedColorChanged.
''' Setting Color from code changes the swatch without raising the event.
''' </summary>
Public Class CTrendLabel
  Inherits System.Windows.Forms.UserControl

  Public Event SelectedColorChanged(ByVal sender As CTrendLabel, ByVal a_Color As System.Drawing.Color)
  Public Property Color() As System.Drawing.Color
    Get
      Color = lbl_ColorSelection.BackColor
    End Get
    Set(ByVal Value As System.Drawing.Color)
      lbl_ColorSelection.BackColor = Value
    End Set
  End Property
  Public Property Caption() As String
    Get
      Caption = lbl_Caption.Text
    End Get
    Set(ByVal Value As String)
      lbl_Caption.Text = Value
    End Set
  End Property
  Private Sub lbl_ColorSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_ColorSelection.Click
    Dim cdialog As New System.Windows.Forms.ColorDialog
    cdialog.Color = lbl_ColorSelection.BackColor
    cdialog.ShowDialog()
    ' A colour equal to the current one raises no event.
    If cdialog.Color.Equals(lbl_ColorSelection.BackColor) Then
    Else
      lbl_ColorSelection.BackColor = cdialog.Color
      RaiseEvent SelectedColorChanged(Me, lbl_ColorSelection.BackColor)
    End If
  End Sub
End Class
