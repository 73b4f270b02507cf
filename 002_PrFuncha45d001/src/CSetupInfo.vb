Friend Class CSetupInfo

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None

    End Sub

    Private m_TextOnly As Boolean

    ''' <summary>
    ''' True hides ListView1 so that only the text box shows. The value is kept in a field, since the
    ''' list's visibility reads False until the form is shown.
    ''' </summary>
    Public Property TextOnly() As Boolean
        Get
            TextOnly = m_TextOnly
        End Get
        Set(ByVal Value As Boolean)
            m_TextOnly = Value
            Me.ListView1.Visible = Not Value
        End Set
    End Property

    Public Sub SetText(ByVal a_Text As String)
        Me.TextBox1.Text = a_Text
    End Sub

    ''' <summary>
    ''' a_TabName needs at least three captions, or an IndexOutOfRangeException is thrown. Clear
    ''' drops the designer columns and any rows, so each call starts an empty table.
    ''' </summary>
    Public Sub InitListView(ByVal a_TabName() As String)
        Me.ListView1.Clear()
        Me.ListView1.View = View.Details
        Me.ListView1.Columns.Add("No.", 40, HorizontalAlignment.Center)
        Me.ListView1.Columns.Add(a_TabName(0), 200, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add(a_TabName(1), 180, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add(a_TabName(2), 80, HorizontalAlignment.Left)
        Me.ListView1.Width = 500
        Me.ListView1.LabelEdit = False
        Me.ListView1.GridLines = True
    End Sub

    Public Sub AddParameter(ByVal a_Name As String, ByVal a_Value As String, ByVal a_Unit As String)
        Dim ListIndex As Integer = Me.ListView1.Items.Count
        ' Row numbers are 1-based and follow insertion order, so the fourth row added shows "4".
        Me.ListView1.Items.Add(CStr(CInt(ListIndex + 1)))
        Me.ListView1.Items(ListIndex).SubItems.Add(a_Name)
        Me.ListView1.Items(ListIndex).SubItems.Add(a_Value)
        Me.ListView1.Items(ListIndex).SubItems.Add(a_Unit)
    End Sub

End Class
