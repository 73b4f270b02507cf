Imports System.Linq
Imports System.Reflection
Imports Frame
Imports Transmitter

''' <summary>
''' The program as its start joins it: the frame with the DTM and its GUI control, online with the
''' simulated transmitter unless asked otherwise. Functions open through the DTM's function menu.
''' Every message the functions show, through the environment or as a message box, is recorded and
''' answered with the next of Answers (OK when none is left). A file dialog gets the next of FileNames,
''' or is cancelled when none is left. An exception that the program leaves to the message loop is
''' recorded in Errors.
''' </summary>
Friend Class DtmSession
    Implements IDisposable

    Public ReadOnly Frame As CFrame
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)
    Public ReadOnly FileNames As New Queue(Of String)
    Public ReadOnly Errors As New List(Of Exception)
    Private ReadOnly m_Timer As New Timer With {.Interval = 50}

    Public Sub New(Optional ByVal a_Online As Boolean = True)
        Frame = CFrame.Open(AppDomain.CurrentDomain.BaseDirectory)
        Frame.Show()
        Frame.Dtm.Environment.MessageAnswer = Function(text, caption, buttons, icon, defaultButton) Answer(text)
        AddHandler m_Timer.Tick, AddressOf AnswerMessageBoxes
        AddHandler Application.ThreadException, AddressOf RecordError
        m_Timer.Start()
        ' As a DTM that has read its device before: connecting asks no read-once question.
        Frame.Dtm.Store("Device data read").Value = "DATA_READ"
        If a_Online Then Connect()
    End Sub

    Public ReadOnly Property Device As CTransmitter
        Get
            Return Frame.Device
        End Get
    End Property

    ''' <summary>Clicks the function's entry in the DTM's menu and gives the function that opened.</summary>
    Public Function Open(ByVal a_Name As String) As IExternGUIControl
        ClickEntry(Frame.GuiControl.FunctionMenu, a_Name)
        Assert.NotNull(Frame.GuiControl.OpenedFunction)
        Return Frame.GuiControl.OpenedFunction
    End Function

    ''' <summary>Clicks Connect in the frame's DTM menu and lets the connect run to its end.</summary>
    Public Sub Connect()
        ClickEntry(CType(Frame.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems, "Connect")
        WaitUntil(Function() Frame.Dtm.Environment.CurrentAction = TCurrentAction.ca_None)
    End Sub

    ''' <summary>Clicks the menu's entry of that text.</summary>
    Private Shared Sub ClickEntry(ByVal a_Menu As ToolStripItemCollection, ByVal a_Text As String)
        a_Menu.Cast(Of ToolStripItem)().First(Function(i) i.Text = a_Text).PerformClick()
    End Sub

    ''' <summary>Lets the frame run until the condition holds; fails after the timeout.</summary>
    Public Sub WaitUntil(ByVal a_Condition As Func(Of Boolean), Optional ByVal a_TimeoutMs As Integer = 20000)
        Dim l_Clock As Stopwatch = Stopwatch.StartNew()
        Do Until a_Condition()
            Assert.True(l_Clock.ElapsedMilliseconds < a_TimeoutMs, "timed out waiting; messages: " & String.Join(" | ", Messages))
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    ''' <summary>The value the DTM's store holds for a parameter.</summary>
    Public Function Stored(ByVal a_Parameter As String) As String
        Return Frame.Dtm.Store(a_Parameter).Value
    End Function

    ''' <summary>The transmitter's own value of an item, read now; the read must succeed.</summary>
    Public Function DeviceValue(ByVal a_Item As String) As String
        Dim l_Value As String = Nothing
        Assert.Equal(CTransmitter.RC_SUCCESS, Device.Read(a_Item, l_Value))
        Return l_Value
    End Function

    ''' <summary>The first control of type T under a_Root (depth first) that the condition accepts.</summary>
    Public Shared Function Find(Of T As Control)(ByVal a_Root As Control, Optional ByVal a_Condition As Func(Of T, Boolean) = Nothing) As T
        For Each l_Child As Control In a_Root.Controls
            Dim l_Found As T = TryCast(l_Child, T)
            If l_Found IsNot Nothing AndAlso (a_Condition Is Nothing OrElse a_Condition(l_Found)) Then Return l_Found
            l_Found = Find(l_Child, a_Condition)
            If l_Found IsNot Nothing Then Return l_Found
        Next
        Return Nothing
    End Function

    ''' <summary>The function's navigation button tagged Back, Next or Cancel (a wizard's or the export and import's).</summary>
    Public Shared Function Button(ByVal a_Function As IExternGUIControl, ByVal a_Tag As String) As JALDETO.GUI.Controls.CJaldetoButton
        Return Find(Of JALDETO.GUI.Controls.CJaldetoButton)(a_Function.ExternControl, Function(b) CStr(b.Tag) = a_Tag)
    End Function

    ''' <summary>The function's parameter row of an argument; with a_Shown, only one that is shown now (a wizard's page).</summary>
    Public Shared Function Row(ByVal a_Function As IExternGUIControl, ByVal a_ArgIndex As Integer, Optional ByVal a_Shown As Boolean = False) As CParameter
        Return Find(Of CParameter)(a_Function.ExternControl, Function(p) p.ArgIndex = a_ArgIndex AndAlso (Not a_Shown OrElse p.Visible))
    End Function

    ''' <summary>Types a value into a grid cell as a user does: the cell becomes current, its editor opens, the text goes in and the edit is committed.</summary>
    Public Shared Sub EditCell(ByVal a_Grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal a_Row As Integer, ByVal a_Col As Integer, ByVal a_Text As String)
        a_Grid.Select(a_Row, a_Col)
        Assert.True(a_Grid.BeginEdit(True))
        a_Grid.Editor.Text = a_Text
        a_Grid.EndEdit()
    End Sub

    ''' <summary>Clicks a control as the mouse does, also one without PerformClick (a label).</summary>
    Public Shared Sub Click(ByVal a_Control As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(a_Control, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>Sends a key to a control as the keyboard does: key down, its character (if it has one), key up.</summary>
    Public Shared Sub Key(ByVal a_Control As Control, ByVal a_Key As Keys, Optional ByVal a_Char As Char = ChrW(0))
        Dim l_WndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim l_Messages As New List(Of Message) From {Message.Create(a_Control.Handle, &H100, New IntPtr(a_Key), IntPtr.Zero)}
        If a_Char <> ChrW(0) Then l_Messages.Add(Message.Create(a_Control.Handle, &H102, New IntPtr(AscW(a_Char)), IntPtr.Zero))
        l_Messages.Add(Message.Create(a_Control.Handle, &H101, New IntPtr(a_Key), IntPtr.Zero))
        For Each l_Message As Message In l_Messages
            l_WndProc.Invoke(a_Control, New Object() {l_Message})
        Next
    End Sub

    Private Sub RecordError(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Errors.Add(e.Exception)
    End Sub

    Private Function Answer(ByVal a_Text As String) As DialogResult
        Messages.Add(a_Text)
        If Answers.Count > 0 Then Return Answers.Dequeue()
        Return DialogResult.OK
    End Function

    Private Sub AnswerMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each l_Form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Dim l_Text As FieldInfo = l_Form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If l_Text IsNot Nothing AndAlso l_Form.Visible Then l_Form.DialogResult = Answer(CStr(l_Text.GetValue(l_Form)))
            Dim l_Owner As FieldInfo = l_Form.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim l_Dialog As FileDialog = If(l_Owner Is Nothing, Nothing, TryCast(l_Owner.GetValue(l_Form), FileDialog))
            If l_Dialog IsNot Nothing AndAlso l_Form.Visible Then AnswerFileDialog(l_Form, l_Dialog)
        Next
    End Sub

    ''' <summary>Types the next file name into the dialog (Mono's own fields) and confirms it; cancels when there is none.</summary>
    Private Sub AnswerFileDialog(ByVal a_Form As Form, ByVal a_Dialog As FileDialog)
        If FileNames.Count = 0 Then
            a_Form.DialogResult = DialogResult.Cancel
            Return
        End If
        Dim l_Field = Function(a_Name As String) GetType(FileDialog).GetField(a_Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(a_Dialog)
        CType(l_Field("fileNameComboBox"), ComboBox).Text = FileNames.Dequeue()
        CType(l_Field("openSaveButton"), Button).PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
        RemoveHandler Application.ThreadException, AddressOf RecordError
        Frame.GuiControl.CloseFunction()
        Frame.Dispose()
    End Sub

End Class

''' <summary>A new folder under the temporary path for a test's files; Dispose deletes it with all it holds.</summary>
Friend Class TempFolder
    Implements IDisposable

    Private ReadOnly m_Path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub New()
        IO.Directory.CreateDirectory(m_Path)
    End Sub

    ''' <summary>The full path of a file in the folder.</summary>
    Public Function File(ByVal a_Name As String) As String
        Return IO.Path.Combine(m_Path, a_Name)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(m_Path, True)
    End Sub

End Class
