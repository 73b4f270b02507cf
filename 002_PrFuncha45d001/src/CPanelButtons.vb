''' <summary>
''' The four keys of the password pad. A click presses the key and raises ButtonClick with its index
''' 0 to 3. The keys take no focus, so the password box being typed into keeps it.
''' </summary>
Public Class CPanelButtons
    Inherits System.Windows.Forms.UserControl

    Public Event ButtonClick(ByVal a_Index As Integer)

    Private m_Keys(3) As Label

    Public Sub New()
        MyBase.New()
        For i As Integer = 0 To 3
            m_Keys(i) = New Label
            m_Keys(i).SetBounds(i * 35, 0, 33, 21)
            m_Keys(i).Text = CStr(i + 1)
            m_Keys(i).Tag = i
            m_Keys(i).TextAlign = ContentAlignment.MiddleCenter
            AddHandler m_Keys(i).Click, AddressOf KeyClicked
            Controls.Add(m_Keys(i))
        Next
        UnPressAllButtons()
    End Sub

    Public Sub UnPressAllButtons()
        For Each Key As Label In m_Keys
            Key.BorderStyle = BorderStyle.FixedSingle
        Next
    End Sub

    Private Sub KeyClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        CType(sender, Label).BorderStyle = BorderStyle.Fixed3D
        RaiseEvent ButtonClick(CInt(CType(sender, Label).Tag))
    End Sub

End Class
