' Shows one function argument as a fixed-height row made of a name label, a status icon, a text
' box or a drop-down, and a unit label. The constructor copies the argument at the given index,
' loads translated texts through SetLanguage, and then fills the editor through UpdateParameter,
' which callers can run again later with fresh arguments. The argument directly after that index
' supplies the drop-down's value list, or the image file name for text kinds. The drop-down rows
' are kept as a value-list string and parsed again whenever the selection is read. User edits and
' context-menu choices reach the owner through ValueChanged, which m_UpdateInProgress holds back
' while UpdateParameter rewrites the controls.
Partial Public Class CParameter

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ' +++++ +++++ private
    Private m_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator
    ''' <summary>
    ''' Set nowhere in this class; SetLanguage takes the language as a parameter but reads only the
    ''' translator's entries.
    ''' </summary>
    Private m_Language As String

    ''' <summary>
    ''' Translated captions filled by SetLanguage and used for context-menu texts and icon tooltips,
    ''' so SetLanguage must run before UpdateParameter.
    ''' </summary>
    Private txt_DefaultValue As String
    Private txt_LowerValue As String
    Private txt_UpperValue As String
    Private txt_ParameterModified As String
    Private txt_ValueInvalid As String

    ' +++++ +++++ Local attributes
    Private m_ValueList As String
    ''' <summary>
    ''' Captured once in the constructor; UpdateParameter refreshes the lock, invalid and modified
    ''' state from new flags but never these initial values.
    ''' </summary>
    Private m_InitialParameterFlags As IKS.DTM.PrivateFunctions.TParameterFlags
    Private m_InitialValue As String
    Private m_DefaultValue As String
    Private m_MinValue As String
    Private m_MaxValue As String
    Private m_Range As String
    ''' <summary>
    ''' This value is replaced in the constructor. Value parameters use it as a number format, while
    ''' other text parameters parse it as a maximum length.
    ''' </summary>
    Private m_DisplayFormat As String = "%2.3lf"
    ''' <summary>
    ''' The raw stored value from the latest UpdateParameter call, before it is formatted for
    ''' display.
    ''' </summary>
    Private m_ValueFromDB As String
    Private m_CommunicationItem As String
    Private m_ImageFile As String
    Private m_ParameterType As PrFunc_ha45d001.LibTypesPublic.eParameterType
    Private m_ArgsIndex As Integer
    Private m_IconIndex As Integer
    ''' <summary>
    ''' True while UpdateParameter rewrites the controls, so the TextChanged and
    ''' SelectedIndexChanged handlers return without raising ValueChanged.
    ''' </summary>
    Private m_UpdateInProgress As Boolean
    Private m_PrmLocked As Boolean
    Private m_PrmInvalid As Boolean
    Private m_PrmModified As Boolean
    ''' <summary>
    ''' Created once and reused; UpdateParameter clears ContextMenu1 and adds back only the items
    ''' whose values apply.
    ''' </summary>
    Private WithEvents m_MenuItemDefault As MenuItem
    Private WithEvents m_MenuItemLower As MenuItem
    Private WithEvents m_MenuItemUpper As MenuItem

    ' +++++ +++++ Events
    Public Event ValueChanged(ByVal Sender As CParameter, ByVal Val As String)

    ' --- Konstruktor
    Public Sub New(ByVal a_PrmType As PrFunc_ha45d001.LibTypesPublic.eParameterType, ByVal a_argIdx As Integer, _
                   ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                   ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment, _
                   ByVal a_translator As JALDETO.GUI.CJaldetoPrivateGUITranslator, ByVal a_DisplayFormat As String)

        'Constructor der Basisklasse aufrufen
        MyBase.New()

        'Die Windows Form Designer-Methode ist für die Designerunterstützung erforderlich.
        InitializeComponent()

        ' Puts the text box at the top edge of the 22-pixel row that OnResizeEvent enforces.
        TextBox1.Top = 0

        'Instanziierung und Ereignissverkabelung für die Menüeinträge
        m_MenuItemDefault = New MenuItem
        ' The menu items must exist before UpdateParameter runs, because it assigns their texts
        ' and adds them to the menu.
        m_MenuItemLower = New MenuItem
        m_MenuItemUpper = New MenuItem

        ' +++++ +++++ +Initialisierung der privaten Eigenschaften
        m_ArgsIndex = a_argIdx
        m_ParameterType = a_PrmType
        ' Index a_argIdx must be valid for a_args; the constructor has no guard here, so an
        ' out-of-range index throws.
        m_CommunicationItem = a_args(a_argIdx).CommunicationItem
        m_InitialParameterFlags = a_args(a_argIdx).ParameterFlags
        m_InitialValue = a_args(a_argIdx).Value
        m_DefaultValue = a_args(a_argIdx).DefaultValue
        m_DisplayFormat = a_DisplayFormat

        ' +++++ +++++ +Initialisierung der Sprachvariablen
        m_Translator = a_translator
        ' Runs before UpdateParameter so the translated captions exist when the context menu and
        ' tooltips are built.
        SetLanguage(a_args, a_env.Language)

        ' With True, the stored value is formatted into the text box for Value and TextDate kinds.
        UpdateParameter(a_args, a_env, True)

    End Sub

    Public ReadOnly Property ValueAsText() As String
        Get
            'Rückgabe des Parameterwertes 
            If m_ParameterType = LibTypesPublic.eParameterType.ComboBox Then
                ' Column 1 is the display label, the text that SetComboBoxList adds to the
                ' drop-down.
                Return GetSelectedItem(1)
            Else
                Return TextBox1.Text
            End If
        End Get
    End Property

    Public ReadOnly Property Value() As String
        Get
            'Rückgabe des Parameterwertes 
            If m_ParameterType = LibTypesPublic.eParameterType.ComboBox Then
                ' Column 0 is the stored value that SetComboBoxList compares against; an empty
                ' string comes back when nothing is selected.
                Return GetSelectedItem(0) 'Version des ensprechenden Strings ohne Icon!
            Else
                Return TextBox1.Text
            End If
        End Get
    End Property

    ''' <summary>
    ''' The value at construction time; it stays unchanged when UpdateParameter loads new arguments.
    ''' </summary>
    Public ReadOnly Property InitialValue() As String
        Get
            'Rückgabe des Parameterwertes 
            Return m_InitialValue
        End Get
    End Property

    Public Property DisplayFormat() As String
        Get
            Return m_DisplayFormat
        End Get
        Set(ByVal Value As String)
            m_DisplayFormat = Value
        End Set
    End Property

    Public ReadOnly Property InitialParameterFlags() As IKS.DTM.PrivateFunctions.TParameterFlags
        Get
            'Rückgabe des Parameterwertes 
            Return m_InitialParameterFlags
        End Get
    End Property

    Public ReadOnly Property PrmModified() As Boolean
        Get
            Return m_PrmModified
        End Get
    End Property

    Public ReadOnly Property PrmInvalid() As Boolean
        Get
            Return m_PrmInvalid
        End Get
    End Property

    Public ReadOnly Property ImageFile() As String
        Get
            Return m_ImageFile
        End Get
    End Property

    Public ReadOnly Property ArgIndex() As Integer
        Get
            Return m_ArgsIndex
        End Get
    End Property

    Public ReadOnly Property ValueList() As String
        Get
            Return m_ValueList
        End Get
    End Property

    Public ReadOnly Property ParameterType() As PrFunc_ha45d001.LibTypesPublic.eParameterType
        Get
            Return m_ParameterType
        End Get
    End Property

    Public Property NameWidth() As Integer
        Get
            Return lblPrmName.Width
        End Get
        Set(ByVal Value As Integer)
            lblPrmName.Width = Value
            ' Lays the row out left to right with 10-pixel gaps. If the label starts at 0 with
            ' width 100 and PictureBox2 is 16 wide, the icon lands at 110 and the editor at 136.
            PictureBox2.Left = lblPrmName.Left + lblPrmName.Width + 10
            TextBox1.Left = PictureBox2.Left + PictureBox2.Width + 10
            ' The combo box shares the text box's position because only one of the two is visible
            ' at a time.
            ComboBox1.Left = TextBox1.Left
            lblUnitText.Left = TextBox1.Left + TextBox1.Width + 10
            ' The control's width ends at the unit label's right edge, so every width setter
            ' recomputes it last.
            Width = lblUnitText.Left + lblUnitText.Width
        End Set
    End Property

    Public Property ValueWidth() As Integer
        Get
            Return TextBox1.Width
        End Get
        Set(ByVal Value As Integer)
            TextBox1.Width = Value
            ' Both editors are kept the same width, so switching the parameter kind leaves the
            ' unit label in place.
            ComboBox1.Width = Value
            lblUnitText.Left = TextBox1.Left + TextBox1.Width + 10
            Width = lblUnitText.Left + lblUnitText.Width
        End Set
    End Property

    Public Property UnitWidth() As Integer
        Get
            Return lblUnitText.Width
        End Get
        Set(ByVal Value As Integer)
            lblUnitText.Width = Value
            Width = lblUnitText.Left + lblUnitText.Width
        End Set
    End Property

    Public ReadOnly Property PrmName() As String
        Get
            Return lblPrmName.Text
        End Get

    End Property

    Public ReadOnly Property UnitName() As String
        Get
            Return lblUnitText.Text
        End Get

    End Property

    ' ####### Methode: SetLanguage
    '       Tasks:     Setzen der Sprache einzelner Elemente
    Public Sub SetLanguage( _
          ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
          ByVal a_lng As String)

        ' Only the captions depend on the translator; the name, tooltip and unit come from the
        ' argument itself.
        txt_DefaultValue = m_Translator.GetEntry("txt_DefaultValue")
        txt_LowerValue = m_Translator.GetEntry("txt_LowerValue")
        txt_UpperValue = m_Translator.GetEntry("txt_UpperValue")
        txt_ParameterModified = m_Translator.GetEntry("txt_ParameterModified")
        txt_ValueInvalid = m_Translator.GetEntry("txt_ValueInvalid")

        Dim argIn As IKS.DTM.PrivateFunctions.IFunctionArgument = a_args(m_ArgsIndex)
        ToolTip1.SetToolTip(lblPrmName, argIn.Comment)

        lblPrmName.Text = argIn.Name
        lblUnitText.Text = argIn.Unit

    End Sub

    ' ####### Methode: UpdateParameter
    Public Sub UpdateParameter( _
          ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
          ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment, _
          Optional ByVal a_FormatValueDB As Boolean = True)

        ' Any exception ends the update early and is swallowed, which leaves the controls partly
        ' rebuilt; the flag is still cleared either way.
        Try

            m_UpdateInProgress = True

            ' nach den anfänglichen Übergabeargumenten wird 
            ' ausgehend vom m_ArgsIndex:

            Dim argIn As IKS.DTM.PrivateFunctions.IFunctionArgument = a_args(m_ArgsIndex)
            ' Reads the next argument, so m_ArgsIndex + 1 must also be valid. Its Value holds the
            ' value list for ComboBox kinds or the image file name for the others.
            Dim argInDefList As IKS.DTM.PrivateFunctions.IFunctionArgument = a_args(m_ArgsIndex + 1)

            ' .... rücksetzen und neu aufbauen

            ContextMenu1.MenuItems.Clear()

            ' +++++ +++++ lblUnitText
            lblUnitText.Text = argIn.Unit

            m_Range = argIn.Range
            m_DefaultValue = argIn.DefaultValue
            m_ValueFromDB = argIn.Value

            ' The row counts as locked if either the tree item is flagged lockedparam or the
            ' parameter is readonly; the lock disables whichever editor is shown.
            If ((argIn.TreeItemFlags And IKS.DTM.PrivateFunctions.TTreeItemFlags.lockedparam) <> 0) Or _
               ((argIn.ParameterFlags And IKS.DTM.PrivateFunctions.TParameterFlags.[readonly]) <> 0) Then
                m_PrmLocked = True
            Else
                m_PrmLocked = False
            End If
            If ((argIn.ParameterFlags And IKS.DTM.PrivateFunctions.TParameterFlags.invalid) <> 0) Then
                m_PrmInvalid = True
            Else
                m_PrmInvalid = False
            End If
            If ((argIn.ParameterFlags And IKS.DTM.PrivateFunctions.TParameterFlags.modified) <> 0) Then
                m_PrmModified = True
            Else
                m_PrmModified = False
            End If

            ' Invalid takes priority over modified, so a parameter with both flags shows image 5
            ' with the invalid tooltip.
            If m_PrmInvalid = True Then
                PictureBox2.Image = ImageList1.Images(5)
                PictureBox2.Visible = True
                ToolTip1.SetToolTip(PictureBox2, txt_ValueInvalid)
            ElseIf m_PrmModified = True Then
                PictureBox2.Image = ImageList1.Images(0)
                PictureBox2.Visible = True
                ToolTip1.SetToolTip(PictureBox2, txt_ParameterModified)
            Else
                PictureBox2.Visible = False
            End If

            ' ComboBox kinds show the drop-down; every other kind shows the text box.
            If m_ParameterType = LibTypesPublic.eParameterType.ComboBox Then
                TextBox1.Visible = False
                ComboBox1.Visible = True

                ' +++++ +++++ ComboBox1                := argInDefList
                m_ValueList = CExtraction.GetValueList(argInDefList.Value, a_env)

                'alle Werte aus der Wertliste entfernen, deren Value außerhalb des Range liegt
                m_ValueList = CExtraction.ReduceValueListToRange(m_ValueList, m_Range)
                ' The list has already been cut to rows inside m_Range. If the current value was
                ' removed, nothing gets selected, and Value and ImageFile then read as empty.
                SetComboBoxList(m_ValueList, argIn.Value)

                ' und das Icon zur Anzeige 
                m_ImageFile = GetSelectedItem(2)

                'Aufbau der Context-Menu-Dialoge
                m_MenuItemDefault.Text = txt_DefaultValue & " = " & _
                          CExtraction.GetNameTextFromValueList(m_ValueList, argIn.DefaultValue)

                ' A drop-down only offers the default item; lower and upper bounds apply to
                ' numeric text entry.
                ContextMenu1.MenuItems.Add(m_MenuItemDefault)

                ComboBox1.Enabled = (Not m_PrmLocked)
            Else
                ' reine Textdisplays
                Dim int_SelectionStart As Integer
                ' The caret position is saved before the text is rewritten and restored
                ' afterwards, so a refresh during typing does not jump the cursor to the start.
                int_SelectionStart = TextBox1.SelectionStart
                If int_SelectionStart < 0 Then int_SelectionStart = 0
                TextBox1.Visible = True
                ComboBox1.Visible = False
                ' Clearing the list makes GetSelectedItem return an empty string for text kinds.
                m_ValueList = String.Empty

                m_ImageFile = argInDefList.Value
                If m_ParameterType = LibTypesPublic.eParameterType.Value Then
                    ' When False, the text box keeps whatever the user typed, and only the menu
                    ' and state are rebuilt.
                    If a_FormatValueDB Then
                        ' Formatierung der Anzeige am EDV-Datum (Komma-Punkt-Parameter)
                        TextBox1.Text = Functions.CUtils.GetFormattedValue(m_ValueFromDB, m_DisplayFormat)
                    End If
                    TextBox1.SelectionLength = 0
                    TextBox1.SelectionStart = int_SelectionStart

                    'neben Context-Menu bei Werten Letztbestellung abwickeln
                    If IsNumeric(argIn.DefaultValue) And argIn.DefaultValue <> Double.NaN.ToString Then
                        m_MenuItemDefault.Text = txt_DefaultValue & " = " & _
                                      Functions.CUtils.GetFormattedValue(argIn.DefaultValue, m_DisplayFormat)

                        ContextMenu1.MenuItems.Add(m_MenuItemDefault)

                    End If

                    ' The bounds used below and by ContextMenuExecuted are the m_MinValue and
                    ' m_MaxValue that SplitRange produces from the range text.
                    Functions.CRanges.SplitRange(argIn.Range, m_MinValue, m_MaxValue)

                    ' Each bound gets its own menu item only when it is numeric and not the NaN
                    ' text, so a one-sided range shows only one bound.
                    If IsNumeric(m_MinValue) And m_MinValue <> Double.NaN.ToString Then
                        m_MenuItemLower.Text = txt_LowerValue & " = " & _
                                      Functions.CUtils.GetFormattedValue(m_MinValue, m_DisplayFormat)
                        ContextMenu1.MenuItems.Add(m_MenuItemLower)

                    End If
                    If IsNumeric(m_MaxValue) And m_MaxValue <> Double.NaN.ToString Then
                        m_MenuItemUpper.Text = txt_UpperValue & " = " & _
                                      Functions.CUtils.GetFormattedValue(m_MaxValue, m_DisplayFormat)
                        ContextMenu1.MenuItems.Add(m_MenuItemUpper)

                    End If

                Else

                    ' Dates are converted for display only when the stored value is being loaded,
                    ' so user text survives a refresh with False.
                    If m_ParameterType = LibTypesPublic.eParameterType.TextDate Then
                        If a_FormatValueDB Then
                            ' Wandle den Datumswert  in ein Anzeigeformat um
                            TextBox1.Text = Functions.CUtils.GetValueAsDate(m_ValueFromDB)
                        Else
                            ' Datumswert in Default-Format übernehmen
                            TextBox1.Text = argIn.Value
                        End If
                    Else
                        ' Übernehme den Textwert
                        TextBox1.Text = argIn.Value

                        ' Setze den Cursor
                        TextBox1.SelectionLength = 0
                        TextBox1.SelectionStart = int_SelectionStart
                    End If

                    m_MenuItemDefault.Text = txt_DefaultValue & " = " & _
                              argIn.DefaultValue

                    ContextMenu1.MenuItems.Add(m_MenuItemDefault)
                    ' For text kinds the display format is read as a maximum length: a format of
                    ' "40" allows 40 characters. A non-integer format throws here and ends the
                    ' update before the lock is applied.
                    TextBox1.MaxLength = Integer.Parse(m_DisplayFormat)

                End If
                TextBox1.Enabled = (Not m_PrmLocked)
            End If

        Catch ex As Exception
            m_UpdateInProgress = False
        End Try

        m_UpdateInProgress = False

    End Sub

    ' ####### Methode: SetComboBoxList
    '       Tasks:    Aufbau des Komboliste mit (Label, ImageFile) aus der Wertliste
    Private Sub SetComboBoxList(ByVal a_ValueList As String, ByVal a_Value As String)

        ' Each row is a string array: column 0 is the stored value, column 1 the label shown, and
        ' column 2 the image file.
        Dim ValueList As ArrayList = CExtraction.ValueListToArray(a_ValueList)

        ' Clearing the items resets the selection, so a value with no matching row leaves nothing
        ' selected.
        ComboBox1.Items.Clear()

        For i% = 0 To ValueList.Count - 1
            ComboBox1.Items.Add(CType(ValueList(i), String())(1))
            If CType(ValueList(i), String())(0) = a_Value Then
                ' If several rows carry the same value, the last match wins. Outside
                ' UpdateParameter, this assignment raises ValueChanged through
                ' ComboBox1_SelectedIndexChanged.
                ComboBox1.SelectedIndex = i
            End If
        Next

    End Sub

    ' ####### Methode: GetSelectedItem
    '       Tasks:    Ausgabe der String-Tabellenspalte aus der Wertliste des ausgewählten Items
    Private Function GetSelectedItem(ByVal Column As Integer) As String

        ' The list string is parsed again on every call. An index of -1, or a column beyond the
        ' row, throws and yields an empty string.
        Try
            Dim ValueList As ArrayList = CExtraction.ValueListToArray(m_ValueList)
            Dim TextLine(2) As String

            TextLine = CType(ValueList(ComboBox1.SelectedIndex), String())

            Return TextLine(Column)
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ' ####### Methode: SetSelectedValue
    '       Tasks:    Aufsuchen einnes neuen Eintrages
    Private Sub SetSelectedValue(ByVal Value As String)

        'Aufbau des Komboliste mit (Label, ImageFile) aus der Wertliste
        Dim ValueList As ArrayList = CExtraction.ValueListToArray(m_ValueList)

        Dim TextLine(2) As String

        For i% = 0 To ValueList.Count - 1
            TextLine = CType(ValueList(ComboBox1.SelectedIndex), String())

            If TextLine(0) = Value Then
                ComboBox1.SelectedIndex = i
            End If
        Next

    End Sub

    ' ####### Methode: OnResizeEvent
    '       Tasks:     Verhindern der Größenänderung, da sonst das übergeordnete
    '                 Fenster fehlerhaft dargestellt wird.
    Private Sub OnResizeEvent(ByVal sender As Object, ByVal e As System.EventArgs) _
                    Handles MyBase.Resize


        ' The height is fixed, so resizing can only change the width.
        Height = 22

    End Sub

    ' ####### Methode: ComboBox1_SelectedIndexChanged
    '       Tasks:     Auswertung eines Events
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) _
                                               Handles ComboBox1.SelectedIndexChanged

        ' Selection changes made by UpdateParameter are not reported; only user or context-menu
        ' changes are.
        If m_UpdateInProgress Then Return

        Try

            ' Passes the stored value (column 0), not the label the user sees.
            RaiseEvent ValueChanged(Me, GetSelectedItem(0))

        Catch ex As Exception

        End Try

    End Sub

    ' ####### Methode: TextBox1_TextChanged
    '       Tasks:     Auswertung eines Events
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles TextBox1.TextChanged


        If m_UpdateInProgress Then Return

        ' Only Value kinds are checked as numbers; text and date kinds report every change.
        If m_ParameterType = LibTypesPublic.eParameterType.Value Then
            Dim strTmp As String, point As String

            point = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            ' Lets users type a dot whatever the culture: with a comma separator, "1.5" is checked
            ' as "1,5". The event still carries the unreplaced text.
            strTmp = TextBox1.Text.Replace(".", point)

            ' An empty box is accepted, so the user can clear the field before typing a new
            ' number.
            If Not IsNumeric(strTmp) And strTmp <> "" Then
                'letztes Zeichen löschen
                If TextBox1.CanUndo Then
                    Dim i As Integer = TextBox1.SelectionStart - 1
                    If i < 0 Then i = 0
                    ' Undo restores the last accepted text, because ClearUndo runs after every
                    ' accepted change. The caret then moves one place left, and no event is
                    ' raised.
                    TextBox1.Undo()
                    TextBox1.SelectionStart = i
                End If
                Exit Sub
            End If

        End If

        ' Clearing the undo history makes the current text the point the next rejected edit
        ' returns to.
        TextBox1.ClearUndo()
        RaiseEvent ValueChanged(Me, TextBox1.Text)


    End Sub

    ' ####### Methode: ContextMenuExecuted
    '       Tasks:     Auswertung der Auswahl der Context-Menu-Dialoge
    Private Sub ContextMenuExecuted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_MenuItemLower.Click, m_MenuItemDefault.Click, m_MenuItemUpper.Click
        Try
            ' The clicked item is matched by reference, since its position in ContextMenu1
            ' depends on which items UpdateParameter added.
            Select Case True
                ' For text kinds, assigning Text fires TextChanged, which validates the value and
                ' raises ValueChanged. For ComboBox kinds, rebuilding the list selects the default
                ' and raises the event through the selection handler.
                Case ReferenceEquals(sender, m_MenuItemDefault) 'Letztbestellung
                    If m_ParameterType = LibTypesPublic.eParameterType.ComboBox Then
                        SetComboBoxList(m_ValueList, m_DefaultValue)
                    ElseIf m_ParameterType = LibTypesPublic.eParameterType.Value Then
                        TextBox1.Text = m_DefaultValue
                    Else
                        TextBox1.Text = m_DefaultValue
                    End If
                Case ReferenceEquals(sender, m_MenuItemLower)
                    ' kleinster Wert
                    TextBox1.Text = m_MinValue
                Case ReferenceEquals(sender, m_MenuItemUpper)
                    ' größter Wert
                    TextBox1.Text = m_MaxValue

            End Select
        Catch ex As Exception
        End Try

    End Sub

End Class
