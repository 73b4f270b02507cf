' Hosts a set of trend display controls, found by reflection in the running assembly, that the
' user opens from a context menu as child windows inside the trend panel. All of them are driven
' from one records file, which is either loaded from disk, filled by a live recording or played
' back step by step. The shared cursor m_ActualStep is moved by the navigation buttons, the
' playback timer, the block text box and the records file's read-out event; UpdateAllControls then
' pushes it to every open control, which reads data back through the IDeviceTrendContainer
' members. X-axis options live in m_XAxisSettings and reach every child through
' UpdateAllControlSettings. The recording flag in the last element of m_args is switched on start
' and stop and announced through updateDataEvent.
Imports System.Reflection
Imports System.IO
Imports JALDETO.GUI

Imports MIDETRA.DTM.PrivateFunctions

Public Class CTrendContainer
    Inherits System.Windows.Forms.UserControl
    Implements IExternGUIControl, IDeviceTrendContainer

#Region " WINDOWSFORM DESIGNER "

    ''' <summary>
    ''' Designer constructor: it skips MyInitialize, so the translator, the discovered control types
    ''' and m_env stay unset; m_env is only filled later by UpdateDataToExternalControl.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist fr den Windows Form-Designer erforderlich.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runtime constructor: InitializeComponent must run before MyInitialize, because
    ''' initialization writes texts, colours and combo box indices onto the controls the designer
    ''' code creates.
    ''' </summary>
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        MyInitialize(a_args, a_env)
    End Sub

#End Region

#Region " Constant definition "

    Private Const TAG_INDEX As Integer = 4

#End Region

#Region " Member declaration "

    ''' <summary>
    ''' Raised right after the recording flag in the last element of m_args changes, so the host can
    ''' pull the arguments back through UpdateDataFromExternalControl.
    ''' </summary>
    Event updateDataEvent As UpdateDataEventHandler Implements IExternGUIControl.updateDataEvent


    ' Stores the possible trend control types 
    Private m_TrendControlTypes As New Collection

    ''' <summary>
    ''' Maps each menu caption (the key) to the ControlName under which the type sits in
    ''' m_TrendControlTypes; it is emptied and rebuilt on every menu rebuild, so captions must be
    ''' unique across all trend control types.
    ''' </summary>
    Private m_TrendControlTypeKeys As New Collection

    ' Stores the instances through control types 
    Private m_TrendControlInstances As New Collection

    ''' <summary>
    ''' The last element carries the recording flag as "1" or "0"; it is written by the recording
    ''' handlers and copied out to the host.
    ''' </summary>
    Private m_args() As IFunctionArgument
    Private m_env As IAppEnvironment

    ''' <summary>
    ''' Holds the settings panel width from before it was collapsed to zero, so that showing the
    ''' panel again restores it.
    ''' </summary>
    Private m_PreviousSettingsAreaWidth As Integer

    ''' <summary>
    ''' True once a file has been opened or a recording has delivered a block; together with the
    ''' running flags it decides which navigation buttons are enabled.
    ''' </summary>
    Private m_RecordDataAvailable As Boolean = False

    Private m_RecordingRunning As Boolean = False

    Private m_PlaybackRunning As Boolean = False

    ''' <summary>
    ''' Declared WithEvents so that AnalysisBlockReadOut can move the cursor to each newly recorded
    ''' block.
    ''' </summary>
    Private WithEvents m_RecordsFile As New CRecordsFile()

    Private m_Translator As CJaldetoPrivateGUITranslator


    ''' <summary>
    ''' One-based index of the displayed record: 0 means no record is selected and the upper bound
    ''' is m_RecordsFile.Count(). It is exposed to scripts both as Count and as CursorPosition.
    ''' </summary>
    Private m_ActualStep As Integer = 0

    ''' <summary>
    ''' Shared x-axis configuration; the child controls read it through XAxisSettings, and changes
    ''' are passed on by UpdateAllControlSettings.
    ''' </summary>
    Private m_XAxisSettings As CDeviceTrendStructures.SXAxisConfigData

    ' Stores the recording filename
    Private m_RecordingFileName As String = ""

    ' Stores the actual filename like "actual recording filename:" translated
    Private m_AcutalRecordingFilename As String = ""

    ''' <summary>
    ''' Full name of the last file opened, used as the open dialog's starting location on the next
    ''' load.
    ''' </summary>
    Private m_selectedPath As String = ""


#End Region

#Region " Interface implementation IExternGUIControl "

    ''' <summary>
    ''' Asks for confirmation only while data is loaded or a recording runs; if the user declines,
    ''' the control stays as it is and False is returned. On Yes, a running recording is stopped
    ''' first, then the arguments and environment are released, each trend control and the records
    ''' file are closed, and the control disposes itself.
    ''' </summary>
    Public Function Close() As Boolean Implements IExternGUIControl.Close
        Dim result As Boolean = False
        If m_RecordDataAvailable Or m_RecordingRunning Then

            If m_env.ShowMessage(m_Translator.GetEntry("msg_SureToLeaveTrend"), m_Translator.GetEntry("cpt_QuitTrend"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                result = True
            End If
        Else
            result = True
        End If

        If result = True Then
            ' Must come before m_args and m_env are cleared and before the file is closed, because
            ' stopping writes the "0" flag into m_args and ends the recording on m_RecordsFile.
            If m_RecordingRunning Then
                CAuxRecordingPanel1_RecordingPanel_StopRecording()
            End If
            Dim ctrl As IDeviceTrendControl
            m_args = Nothing
            m_env = Nothing
            For Each ctrl In m_TrendControlInstances
                ctrl.Close()
            Next
            m_RecordsFile.Close()
            Me.Dispose()
        End If
        Return result
    End Function

    Public ReadOnly Property ExternControl() As System.Windows.Forms.Control Implements IExternGUIControl.ExternControl
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Always reports unlocked; assigned values are ignored.
    ''' </summary>
    Public Property Locked() As Boolean Implements IExternGUIControl.Locked
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Reloads the dictionary for the language, relabels the container, the open trend controls and
    ''' the hosted trend windows, and then rebuilds the selection menu, because the menu captions
    ''' are translated texts that also serve as lookup keys.
    ''' </summary>
    Public Sub SetLanguage(ByVal a_strLanguage As String) Implements IExternGUIControl.SetLanguage
        Dim Ctrl As IDeviceTrendControl
        Dim ActualControl As Object

        m_Translator.RunTranslation(a_strLanguage)

        Me.lbl_PbInterval.Text = m_Translator.GetEntry("lbl_PlaybackInterval")
        Me.lbl_StartCyclicUpdate.Text = m_Translator.GetEntry("msg_StartCyclicUpdate")

        For Each Ctrl In Me.m_TrendControlInstances
            Ctrl.SetLanguage(m_Translator)
        Next

        For Each ActualControl In Me.pnl_TrendArea.Controls
            If TypeOf ActualControl Is CTrendItemForm Then
                CType(ActualControl, CTrendItemForm).SetLanguage()
            End If
        Next

        Me.lbl_Headline.Text = m_Translator.GetEntry("lbl_AnalysisValues")
        Me.lbl_TrendSettings.Text = m_Translator.GetEntry("lbl_TrendSettings")
        Me.lbl_XAxisSettings.Text = m_Translator.GetEntry("lbl_XAxisSettings")
        Me.lbl_ActualBlock.Text = m_Translator.GetEntry("lbl_ActualBlock")
        Me.lbl_AvailableBlocks.Text = m_Translator.GetEntry("lbl_AvailableBlocks")
        Me.lbl_Spectrum.Text = m_Translator.GetEntry("lbl_Spectrum")

        Me.chb_ShowMeasurementPoints.Text = m_Translator.GetEntry("lbl_ShowPoints")

        Me.m_AcutalRecordingFilename = m_Translator.GetEntry("lbl_ActualRecFileName")

        Me.Label5.Text = m_Translator.GetEntry("lbl_Trends")

        ' this is maybe to long
        Dim parts As String() = Me.m_RecordingFileName.Split("\"c)
        Me.lbl_RecFileName.Text = m_AcutalRecordingFilename & " " & parts(parts.Length - 1)

        ' Passing False keeps the previously selected index while the items are refilled in the
        ' new language.
        Me.InitTrendModeComboBox(False)
        Me.InitSpectrumModeComboBox(False)

        ' The old entries must be removed first, or the rebuild would add a second copy of every
        ' item and group.
        ctm_TrendSelection.MenuItems.Clear()
        CreateTrendSelectionMenu()
    End Sub

    ''' <summary>
    ''' Copies the recording flag object from the last slot of m_args into the last slot of the
    ''' host's array; both arrays must be non-empty.
    ''' </summary>
    Public Sub UpdateDataFromExternalControl(ByVal a_parameters() As IFunctionArgument, ByVal a_env As IAppEnvironment) Implements IExternGUIControl.UpdateDataFromExternalControl

        ' RECORDING : als letztes element gibt es einen recordingflag , das muss übertragen werden 
        a_parameters(a_parameters.Length - 1) = m_args(m_args.Length - 1)

    End Sub

    ''' <summary>
    ''' The host replaces arguments and environment; the control registers itself again as invoke
    ''' target and refreshes the recording bar, whose record button depends on whether a
    ''' communication object exists.
    ''' </summary>
    Public Sub UpdateDataToExternalControl(ByVal a_parameters() As IFunctionArgument, ByVal a_env As IAppEnvironment) Implements IExternGUIControl.UpdateDataToExternalControl
        m_args = a_parameters
        m_env = a_env

        ' SCRIPTACCESS

        If Not (m_env.Communication Is Nothing) Then
            m_env.Communication.invokeControl = Me
        End If

        Me.SetRecordingBarEnabledState()

    End Sub

    ' ================================================================================================== ScriptAccess
    Public ReadOnly Property Configuration() As CDeviceTrendStructures.SConfiguration() Implements IDeviceTrendContainer.Configuration
        Get
            ' The records file fills the array in this call; the property returns it when the call
            ' reports success and Nothing otherwise.
            Dim ConfigurationArray As CDeviceTrendStructures.SConfiguration()

            If (m_RecordsFile.Configuration(ConfigurationArray)) Then
                Return ConfigurationArray
            Else
                Return Nothing
            End If
        End Get
    End Property

    ' Gets the numbers of analysis records.
    Public ReadOnly Property Count() As Integer Implements IDeviceTrendContainer.Count
        Get
            ' Returns the cursor step, the same value as CursorPosition, not the file's record
            ' total; right after a load or a read-out block the two are equal.
            Return m_ActualStep
        End Get
    End Property

    ' Gets the standard spectrum information that can be used in a scripting context.
    Public ReadOnly Property EmptySpectrum() As CDeviceTrendStructures.SEmptySpectrum Implements IDeviceTrendContainer.EmptySpectrum
        Get
            Return m_RecordsFile.EmptySpectrum()
        End Get
    End Property

    ' Gets the conversion change array that can be used in a scripting context.
    Public ReadOnly Property Conversion() As CDeviceTrendStructures.SConversion Implements IDeviceTrendContainer.Conversion
        Get
            Return m_RecordsFile.Conversion()
        End Get
    End Property

    ' Gets the analog signal array that can be used in a scripting context.
    Public Function GetAnalogSignal(ByVal a_Index As Integer) As CDeviceTrendStructures.SAnalogSignal Implements IDeviceTrendContainer.GetAnalogSignal
        ' The index goes straight to the records file, which sets the valid range; the same holds
        ' for the numerical data and time stamp getters below.
        Return m_RecordsFile.AnalogSignal(a_Index)
    End Function

    ' Gets the numerical data (result) array that can be used in a scripting context.
    Public Function GetNumericalData(ByVal a_Index As Integer) As CDeviceTrendStructures.SNumericalData Implements IDeviceTrendContainer.GetNumericalData
        Return m_RecordsFile.NumericalData(a_Index)
    End Function

    ' Gets the time stamp array that can be used in a scripting context.
    Public Function GetTimeStamp(ByVal a_Index As Integer) As Date Implements IDeviceTrendContainer.GetTimeStamp
        Return m_RecordsFile.TimeStamps(a_Index)
    End Function

#End Region

    ' Gets the path of the current application.
    Public Function GetApplicationPath() As String Implements IDeviceTrendContainer.GetApplicationPath
        Return m_env.AppPath
    End Function

    ' Has to be called when a control will be closed
    '  from the developer code.
    Public Sub OnControlClosed(ByVal a_Name As String) Implements IDeviceTrendContainer.OnControlClosed
        ' Enable the corresponding menu entry

        Dim MenuItem As System.Windows.Forms.MenuItem = GetMenuItem(CType(m_TrendControlInstances.Item(a_Name), IDeviceTrendControl).Caption)

        If Not (MenuItem Is Nothing) Then
            MenuItem.Enabled = True
        End If

        ' Remove the event handler
        Dim CurrentControl As System.Windows.Forms.UserControl
        CurrentControl = CType(m_TrendControlInstances.Item(a_Name), System.Windows.Forms.UserControl)
        RemoveHandler CurrentControl.GotFocus, AddressOf TrndCtrlEnter

        ' Remove its config control from the settings area if it exists
        If (Me.pnl_SettingsArea.Controls.Count > 0) Then
            ' Only the closing control's own settings panel is removed; a panel belonging to
            ' another trend control stays.
            If (Me.pnl_SettingsArea.Controls.Item(0) Is CType(CurrentControl, IDeviceTrendControl).ConfigControl) Then
                Me.pnl_SettingsArea.Controls.RemoveAt(0)
            End If
        End If
        ' Remove the instance
        m_TrendControlInstances.Remove(a_Name)
    End Sub

    ' Gets or sets the settings of the x-axis.
    Public Property XAxisSettings() As CDeviceTrendStructures.SXAxisConfigData Implements IDeviceTrendContainer.XAxisSettings
        Get
            Return m_XAxisSettings
        End Get
        Set(ByVal Value As CDeviceTrendStructures.SXAxisConfigData)
            m_XAxisSettings = Value
        End Set
    End Property

    ' Gets the position of the cursor.
    Public ReadOnly Property CursorPosition() As Integer Implements IDeviceTrendContainer.CursorPosition
        Get
            Return m_ActualStep
        End Get
    End Property

#Region " Other methds and functions "

#Region " Handling Devices "

    ''' <summary>
    ''' Order matters: the control types are found first and the translator is built before
    ''' SetLanguage, because SetLanguage rebuilds the menu from those types using translated
    ''' captions.
    ''' </summary>
    Private Sub MyInitialize(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        ' Instance the device
        m_args = a_args
        m_env = a_env

        ' Waehle alle TrendControlls aus

        GetAllTrendControls()

        ' Set translator
        m_Translator = New JALDETO.GUI.CJaldetoPrivateGUITranslator(m_env)

        m_Translator.AddDictionaryFile("PrFunc_ha45d001")


        ' -----------------------------------------------------------------------

        ' Set Sprache
        SetLanguage(m_env.Language)

        ' -----------------------------------------------------------------------
        Me.tim_PlaybackIntervalTimer.Interval = System.Convert.ToInt32(Me.nud_PlaybackInterval.Value * 1000)

        SetJaldetoStyleGuideColors()
        ' The default colours are set first; this style guide then overrides them with system
        ' colours.
        If CStyleGuideInfo.GetCurrentStyleGuide(a_env.AppPath) = eStyleGuide.FDT_StyleGuide Then

            Me.BackColor = System.Drawing.SystemColors.Control
            Me.pnl_HeadArea.BackColor = System.Drawing.SystemColors.ControlDark
            Me.pnl_ControlArea.BackColor = System.Drawing.SystemColors.ControlDark
            Me.spl_VSplitter.BackColor = System.Drawing.SystemColors.ControlDark
        End If
        ' Prüfen ob vorhanden , enable
        Me.SetRecordingBarEnabledState()

        ' no scalechange till communication is implemented
        m_XAxisSettings.XPos = 0
        m_XAxisSettings.XScale = 1
        m_XAxisSettings.ShowLengthValues = False
        m_XAxisSettings.ShowTimeStamps = False
        m_XAxisSettings.ShowShapes = False


        ' True selects index 0; the two lines after it change the selection to 1, which raises the
        ' SelectedIndexChanged handlers and turns on ShowTimeStamps and ShowLengthValues.
        Me.InitTrendModeComboBox(True)
        Me.InitSpectrumModeComboBox(True)

        cbx_TrendMode.SelectedIndex = 1
        cbx_SpectrumMode.SelectedIndex = 1

        ' Saving stays off until a file is loaded or a recording has produced data.
        Me.btn_SaveFile.Enabled = False

        ' SCRIPTACCESS

        If Not (m_env.Communication Is Nothing) Then
            m_env.Communication.invokeControl = Me
        End If


    End Sub

    Private Sub SetJaldetoStyleGuideColors()
        Me.pnl_HeadArea.BackColor = CJaldetoStyleGuideColors.COLOR_JALDETO_BACK_ORIENTATION
        Me.pnl_ControlArea.BackColor = CJaldetoStyleGuideColors.COLOR_JALDETO_BACK_ORIENTATION
        Me.spl_VSplitter.BackColor = CJaldetoStyleGuideColors.COLOR_JALDETO_BACK_ORIENTATION
    End Sub

    ''' <summary>
    ''' Each type in the running assembly that implements IDeviceTrendControl is created through its
    ''' public parameterless constructor only to read ControlName, which becomes the collection key.
    ''' Two types with the same ControlName would make Collection.Add throw.
    ''' </summary>
    Private Sub GetAllTrendControls()
        Dim CurrentAssembly As Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim t As Type
        Dim Obj As IDeviceTrendControl

        For Each t In CurrentAssembly.GetTypes
            If Not (t.GetInterface("IDeviceTrendControl") Is Nothing) Then
                Obj = CType(t.InvokeMember("", BindingFlags.CreateInstance, Nothing, Nothing, Nothing, Nothing, System.Globalization.CultureInfo.CurrentCulture, Nothing), IDeviceTrendControl)
                m_TrendControlTypes.Add(t, Obj.ControlName, Nothing, Nothing)
            End If
        Next
        CurrentAssembly = Nothing
    End Sub

    ''' <summary>
    ''' For each known type, a temporary instance is created and translated to read its caption and
    ''' group name. It becomes a top-level menu item when the group entry is empty, otherwise a
    ''' child of a group item created on first use. Its caption is recorded against the ControlName,
    ''' and the item is disabled if a trend control with that caption is already open.
    ''' </summary>
    Private Sub CreateTrendSelectionMenu()
        ' Collection indices start at 1, so removing item 1 repeatedly empties it.
        While (m_TrendControlTypeKeys.Count > 0)
            m_TrendControlTypeKeys.Remove(1)
        End While

        Dim t As Type
        Dim Obj As IDeviceTrendControl
        For Each t In m_TrendControlTypes
            Obj = CType(t.InvokeMember("", BindingFlags.CreateInstance, Nothing, Nothing, Nothing, Nothing, System.Globalization.CultureInfo.CurrentCulture, Nothing), IDeviceTrendControl)

            Obj.SetLanguage(m_Translator)

            If Obj.MenuEntry Is String.Empty Then
                Dim NewMenuItem As New MenuItem
                NewMenuItem.Text = Obj.Caption
                ' Disable the menu item if already an instance exists
                Dim ins As IDeviceTrendControl
                For Each ins In Me.m_TrendControlInstances
                    If ins.Caption = NewMenuItem.Text Then
                        NewMenuItem.Enabled = False
                    End If
                Next
                ' Signal handler for click events
                AddHandler NewMenuItem.Click, AddressOf ctm_TrendSelection_Click
                ctm_TrendSelection.MenuItems.Add(NewMenuItem)
                ' Add the menu entry to the collection
                m_TrendControlTypeKeys.Add(Obj.ControlName, Obj.Caption, Nothing, Nothing)

            Else
                ' Check if we already created the entry
                If Not MenuEntryExist(Obj.MenuEntry) Then
                    ctm_TrendSelection.MenuItems.Add(Obj.MenuEntry)
                End If

                Dim ParentMenu As MenuItem

                For Each ParentMenu In ctm_TrendSelection.MenuItems
                    If ParentMenu.Text = Obj.MenuEntry Then
                        Dim NewMenuItem As New MenuItem
                        NewMenuItem.Text = Obj.Caption
                        ' Disable the menu item if already an instance exists
                        Dim ins As IDeviceTrendControl
                        For Each ins In Me.m_TrendControlInstances
                            If ins.Caption = NewMenuItem.Text Then
                                NewMenuItem.Enabled = False
                            End If
                        Next
                        ' Signal handler for click events
                        AddHandler NewMenuItem.Click, AddressOf ctm_TrendSelection_Click
                        ParentMenu.MenuItems.Add(NewMenuItem)
                        ' Add the menu entry to the collection
                        m_TrendControlTypeKeys.Add(Obj.ControlName, Obj.Caption, Nothing, Nothing)
                    End If
                Next

            End If

            ' The temporary instance was needed only for its caption and group name, so it is
            ' disposed here.
            CType(Obj, UserControl).Dispose()
            Obj = Nothing
        Next
    End Sub

    Private Function MenuEntryExist(ByVal a_Entry As String) As Boolean
        Dim ParentMenu As MenuItem
        For Each ParentMenu In ctm_TrendSelection.MenuItems
            If ParentMenu.Text = a_Entry Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Searches each group's children and each top-level leaf item by text and returns the first
    ''' match, or Nothing when no item has that caption.
    ''' </summary>
    Private Function GetMenuItem(ByVal a_Name As String) As MenuItem
        Dim ParentMenu As MenuItem

        For Each ParentMenu In ctm_TrendSelection.MenuItems
            If ParentMenu.IsParent Then
                Dim Item As MenuItem
                For Each Item In ParentMenu.MenuItems
                    If Item.Text = a_Name Then
                        Return Item
                    End If
                Next
            Else
                If ParentMenu.Text = a_Name Then
                    Return ParentMenu
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Every open trend control redraws at the current step. Writing the step into the block box
    ''' raises tbx_ActualBlock_TextChanged whenever the text changes, which clamps and applies the
    ''' same step again.
    ''' </summary>
    Private Sub UpdateAllControls()
        Dim ctrl As IDeviceTrendControl
        For Each ctrl In m_TrendControlInstances
            ctrl.UpdateControl()
        Next
        tbx_ActualBlock.Text = m_ActualStep.ToString()
    End Sub

    ''' <summary>
    ''' Passes the current axis and display options to every open trend control without changing the
    ''' step.
    ''' </summary>
    Private Sub UpdateAllControlSettings()
        Dim ctrl As IDeviceTrendControl
        For Each ctrl In m_TrendControlInstances
            ctrl.UpdateControlSettings()
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Keeps at most one settings panel, filling the area: a different control replaces the one
    ''' shown, the same control is left alone, and Nothing clears the area.
    ''' </summary>
    Private Sub AddConfigControl(ByVal a_ConfigControl As UserControl)
        If Not (a_ConfigControl Is Nothing) Then
            If (Me.pnl_SettingsArea.Controls.Count = 1) Then
                If Not (Me.pnl_SettingsArea.Controls.Item(0) Is a_ConfigControl) Then
                    Me.pnl_SettingsArea.Controls.RemoveAt(0)
                    Me.pnl_SettingsArea.Controls.Add(a_ConfigControl)
                    a_ConfigControl.Dock = DockStyle.Fill
                End If
            ElseIf (Me.pnl_SettingsArea.Controls.Count = 0) Then
                Me.pnl_SettingsArea.Controls.Add(a_ConfigControl)
                a_ConfigControl.Dock = DockStyle.Fill
            End If
        Else
            If (Me.pnl_SettingsArea.Controls.Count = 1) Then
                Me.pnl_SettingsArea.Controls.RemoveAt(0)
            End If

        End If
    End Sub

    ''' <summary>
    ''' The record button needs a communication object. Navigation buttons are enabled only when
    ''' data exists, no recording is running and no playback is running. Example with 10 records: at
    ''' step 1, First and Previous are off and Next, Last and Play are on; at step 10, Play, Next
    ''' and Last are off.
    ''' </summary>
    Private Sub SetRecordingBarEnabledState()
        ' buttonenabled for recording 

        If m_env.Communication Is Nothing Then


            ' wenn kein skript vorhanden dann recording button disabled
            Me.CAuxRecordingPanel1.UnpressRecord()
            Me.CAuxRecordingPanel1.RecordingButtonEnabled = False

        Else
            Me.CAuxRecordingPanel1.RecordingButtonEnabled = True

        End If

        If m_RecordDataAvailable And Not m_RecordingRunning Then

            If Not m_PlaybackRunning Then


                ' Grenzen der buttons
                If m_ActualStep <= 1 Then
                    ' erste schritt
                    Me.CAuxRecordingPanel1.GoPreviousButtonEnabled = False
                    Me.CAuxRecordingPanel1.GoFirstButtonEnabled = False
                Else
                    Me.CAuxRecordingPanel1.GoPreviousButtonEnabled = True
                    Me.CAuxRecordingPanel1.GoFirstButtonEnabled = True
                End If


                If m_ActualStep >= m_RecordsFile.Count() Then
                    Me.CAuxRecordingPanel1.PlaybackButtonEnabled = False
                    Me.CAuxRecordingPanel1.GoLastButtonEnabled = False
                    Me.CAuxRecordingPanel1.GoNextButtonEnabled = False

                Else
                    Me.CAuxRecordingPanel1.PlaybackButtonEnabled = True
                    Me.CAuxRecordingPanel1.GoLastButtonEnabled = True
                    Me.CAuxRecordingPanel1.GoNextButtonEnabled = True

                End If

            Else

                ' During playback the record and step buttons are off; PlaybackButtonEnabled is
                ' not touched here, so the play button keeps its state and can stop the run.
                Me.CAuxRecordingPanel1.RecordingButtonEnabled = False

                Me.CAuxRecordingPanel1.GoFirstButtonEnabled = False
                Me.CAuxRecordingPanel1.GoLastButtonEnabled = False

                Me.CAuxRecordingPanel1.GoNextButtonEnabled = False
                Me.CAuxRecordingPanel1.GoPreviousButtonEnabled = False

            End If
        Else

            Me.CAuxRecordingPanel1.PlaybackButtonEnabled = False

            Me.CAuxRecordingPanel1.GoFirstButtonEnabled = False
            Me.CAuxRecordingPanel1.GoLastButtonEnabled = False

            Me.CAuxRecordingPanel1.GoNextButtonEnabled = False
            Me.CAuxRecordingPanel1.GoPreviousButtonEnabled = False
        End If

    End Sub

    ''' <summary>
    ''' The index is read before Clear, because clearing resets the selection; index 0 shows block
    ''' numbers and index 1 shows time stamps.
    ''' </summary>
    Private Sub InitTrendModeComboBox(ByVal a_FirstInit As Boolean)
        Dim TrendMode As Integer = cbx_TrendMode.SelectedIndex
        Me.cbx_TrendMode.Items.Clear()

        Me.cbx_TrendMode.Items.Add(m_Translator.GetEntry("cbx_BlockNo"))
        Me.cbx_TrendMode.Items.Add(m_Translator.GetEntry("cbx_TimeStamps"))

        If (a_FirstInit) Then
            Me.cbx_TrendMode.SelectedIndex = 0
        Else
            Me.cbx_TrendMode.SelectedIndex = TrendMode
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the trend mode box: index 0 means spectrum indices and index 1 means
    ''' distance values.
    ''' </summary>
    Private Sub InitSpectrumModeComboBox(ByVal a_FirstInit As Boolean)
        Dim SpectrumMode As Integer = cbx_SpectrumMode.SelectedIndex

        Me.cbx_SpectrumMode.Items.Clear()

        Me.cbx_SpectrumMode.Items.Add(m_Translator.GetEntry("cbx_Indices"))
        Me.cbx_SpectrumMode.Items.Add(m_Translator.GetEntry("cbx_Distance"))

        If (a_FirstInit) Then
            Me.cbx_SpectrumMode.SelectedIndex = 0
        Else
            Me.cbx_SpectrumMode.SelectedIndex = SpectrumMode
        End If
    End Sub

    ''' <summary>
    ''' Sets the scroll area to the furthest right and bottom edge of any trend window, e.g. a
    ''' window at (200,50) with size 300x200 gives a minimum size of 500x250.
    ''' </summary>
    Public Sub SetAutoScrollMinSize()
        Dim MaxPosX As Integer = 0
        Dim MaxPosY As Integer = 0
        For Each Cntl As Object In Me.pnl_TrendArea.Controls
            If TypeOf Cntl Is CTrendItemForm Then
                With CType(Cntl, CTrendItemForm)
                    If (.Location.X + .Size.Width) > MaxPosX Then
                        MaxPosX = .Location.X + .Size.Width
                    End If
                    If (.Location.Y + .Size.Height) > MaxPosY Then
                        MaxPosY = .Location.Y + .Size.Height
                    End If
                End With
            End If
        Next
        Me.pnl_TrendArea.AutoScrollMinSize = New System.Drawing.Size(MaxPosX, MaxPosY)
    End Sub

#End Region

#Region " Eventhandlers "

    ''' <summary>
    ''' Opens the selection menu just below the button, in the coordinates of the button's parent.
    ''' </summary>
    Private Sub btn_TrendSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_TrendSelection.Click
        Dim btn As System.Windows.Forms.Button = sender
        Me.ctm_TrendSelection.Show(CType(sender, System.Windows.Forms.Button).Parent, New System.Drawing.Point(btn.Location.X, btn.Location.Y + btn.Height))
    End Sub

    ''' <summary>
    ''' Turns the clicked caption into a ControlName and then into a Type, creates the control,
    ''' gives it this container and the translator, and stores it under its ControlName. It is then
    ''' wrapped in a child form in the trend panel. The menu item is disabled so each type can be
    ''' open only once, and the current axis settings are pushed out.
    ''' </summary>
    Private Sub ctm_TrendSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim MnuItem As System.Windows.Forms.MenuItem = CType(sender, System.Windows.Forms.MenuItem)

        ' Get the name of the selected control
        Dim NameOfNewControl As String = MnuItem.Text

        ' Create a new icon
        Dim NewIcon As New Icon(m_env.AppPath & "\Resources\Axis.ico")

        ' Get the control type from the collection
        Dim CurrentControlType As Type

        CurrentControlType = CType(m_TrendControlTypes.Item(CStr(m_TrendControlTypeKeys.Item(NameOfNewControl))), Type)

        ' Creates an object instance from its type
        Dim CurrentControl As System.Windows.Forms.UserControl   ' Interfaces are always virtual therefore cannot instantiate
        CurrentControl = CType(CurrentControlType.InvokeMember(NameOfNewControl, BindingFlags.CreateInstance, Nothing, Nothing, Nothing, Nothing, System.Globalization.CultureInfo.CurrentCulture, Nothing), System.Windows.Forms.UserControl)

        CType(CurrentControl, IDeviceTrendControl).SetTrendContainer(Me)
        CType(CurrentControl, IDeviceTrendControl).SetLanguage(m_Translator)

        ' Collect the control instance
        m_TrendControlInstances.Add(CurrentControl, CStr(m_TrendControlTypeKeys.Item(NameOfNewControl)), Nothing, Nothing)

        ' Create a new trend form control
        Dim newForm As New CTrendItemForm(CurrentControl)

        ' Set the name of the new trend control
        newForm.Text = NameOfNewControl

        ' A form must not be top-level to be added to a panel's Controls collection; WinForms
        ' rejects top-level controls as children.
        newForm.TopLevel = False
        newForm.Icon = NewIcon
        If CStyleGuideInfo.GetCurrentStyleGuide(m_env.AppPath) = eStyleGuide.FDT_StyleGuide Then
            newForm.SetFdtStyleGuideColors()
        End If
        ' A child's axis changes come back through ScaleChanged and are passed on to all controls.
        AddHandler CType(CurrentControl, IDeviceTrendControl).ScaleChanged, AddressOf ScaleChanged
        AddHandler newForm.Enter, AddressOf TrndCtrlEnter

        Me.pnl_TrendArea.Controls.Add(newForm)
        newForm.Show()

        newForm.BringToFront()

        ' Disable the clicked menu entry
        MnuItem.Enabled = False
        ' Sends the current axis settings to every open control, including the new one.
        UpdateAllControlSettings()

    End Sub

    ''' <summary>
    ''' After a confirmed dialog, any loaded file is closed and an existing chosen file is opened.
    ''' If opening fails, everything is cleared through the clear-all handler. If it succeeds, the
    ''' cursor is moved to the last record, and the save button, recording bar and block counters
    ''' are refreshed.
    ''' </summary>
    Private Sub btn_LoadFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_LoadFile.Click
        If m_env.PrivateDialogEnabled Then
            If (Me.m_selectedPath = "") Then
                Me.OpenFileDlg.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Else
                Me.OpenFileDlg.InitialDirectory = Me.m_selectedPath
            End If


            Dim p_result As Windows.Forms.DialogResult
            p_result = Me.OpenFileDlg.ShowDialog()

            If p_result = Windows.Forms.DialogResult.Cancel Then
                Return
            End If

            If (m_RecordDataAvailable) Then
                ' Close the actual file
                m_RecordsFile.Close()
            End If

            ' Only an existing file is taken over; its full name also becomes the next starting
            ' location for the dialog.
            If (File.Exists(Me.OpenFileDlg.FileName)) Then
                m_selectedPath = OpenFileDlg.FileName

                m_RecordingFileName = Me.OpenFileDlg.FileName

                Dim parts As String() = m_RecordingFileName.Split("\"c)

                Me.lbl_RecFileName.Text = m_AcutalRecordingFilename & " " & parts(parts.Length - 1)

                If Not (m_RecordsFile.OpenRecords(Me.OpenFileDlg.FileName, m_env)) Then
                    m_RecordDataAvailable = False
                    Me.btn_ClearAllData_Click(Nothing, Nothing)
                    Return
                Else
                    m_RecordDataAvailable = True
                End If
                ' The cursor is first set to 0 and the controls are refreshed, then it is moved to
                ' the last record and refreshed again, so the view ends on the newest block.
                m_ActualStep = 0
                UpdateAllControls()
                ' First shows the first step
                m_ActualStep = m_RecordsFile.Count()
                ' Then updates the whole screen
                UpdateAllControls()

                Me.btn_SaveFile.Enabled = True

                Me.SetRecordingBarEnabledState()

                tbx_NoOfBlocks.Text = m_RecordsFile.Count().ToString()

                Me.tbx_ActualBlock.Text = m_ActualStep.ToString()


            End If
        Else
            m_env.ShowMessage(m_Translator.GetEntry("msg_PrivateDialogDisabled"), m_Translator.GetEntry("Ctrl_ExportImport"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' Checked means hidden: the current width is saved and the panel collapses to zero together
    ''' with its splitter.
    ''' </summary>
    Private Sub cbx_TrendSettingsVisible_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbx_TrendSettingsVisible.CheckedChanged
        If (Me.cbx_TrendSettingsVisible.Checked) Then
            m_PreviousSettingsAreaWidth = Me.pnl_SettingsArea.Width
            Me.pnl_SettingsArea.Width = 0
            Me.spl_VSplitter.Visible = False
        Else
            Me.pnl_SettingsArea.Width = m_PreviousSettingsAreaWidth
            Me.spl_VSplitter.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the working recording file to the chosen name and from then on uses the copy as the
    ''' current file; choosing the current name does nothing. An existing target is deleted first,
    ''' because File.Copy without the overwrite option throws when the target exists.
    ''' </summary>
    Private Sub btn_SaveFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_SaveFile.Click
        If m_env.PrivateDialogEnabled Then

            Me.SaveFileDlg.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

            If Not (Me.SaveFileDlg.ShowDialog() = Windows.Forms.DialogResult.Cancel) Then


                'wenn der dateiname anders ist als der in der recording datei gespeicherte dann kopiere das zwischen gespeicherte file
                If Not (m_RecordingFileName = Me.SaveFileDlg.FileName) Then

                    If File.Exists(Me.SaveFileDlg.FileName) Then
                        File.Delete(Me.SaveFileDlg.FileName)
                    End If

                    File.Copy(m_RecordingFileName, Me.SaveFileDlg.FileName)
                    ' kopierte datei als tempdatei
                    m_RecordingFileName = Me.SaveFileDlg.FileName
                End If

            End If
        Else
            m_env.ShowMessage(m_Translator.GetEntry("msg_PrivateDialogDisabled"), m_Translator.GetEntry("Ctrl_ExportImport"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' Resets to the no-data state; the load handler also calls it with Nothing arguments when
    ''' opening a file fails.
    ''' </summary>
    Private Sub btn_ClearAllData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ClearAllData.Click

        If (m_RecordDataAvailable) Then
            ' Close the actual file
            m_RecordsFile.Close()
        End If
        m_RecordDataAvailable = False
        Me.btn_SaveFile.Enabled = False
        m_ActualStep = 0
        m_RecordingFileName = ""
        tbx_NoOfBlocks.Text = "0"
        tbx_ActualBlock.Text = ""


        UpdateAllControls()

        SetRecordingBarEnabledState()

    End Sub

    Private Sub btn_Help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Help.Click
        ' Nothing to do, just a placeholder
    End Sub

    ''' <summary>
    ''' Shrinks each trend window to its minimum size and lays them out in two columns, using the
    ''' first window's minimum size as the cell size with a 1-pixel gap. With 300x200 the positions
    ''' are (0,0), (301,0), (0,201), (301,201), (0,402).
    ''' </summary>
    Private Sub btn_ArrangeTrendWindows_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ArrangeTrendWindows.Click
        If m_TrendControlInstances.Count > 0 Then

            Dim MinSize As System.Drawing.Size
            Dim FirstForm As Boolean = False
            Dim RowNo As Integer = 0
            Dim NextPos As New Point(0, 0)
            For Each Obj As Object In Me.pnl_TrendArea.Controls
                If TypeOf Obj Is CTrendItemForm Then
                    Dim ActForm As CTrendItemForm = CType(Obj, CTrendItemForm)
                    ' Make the form minimally large
                    ActForm.Size = ActForm.MinimumSize
                    If Not FirstForm Then
                        MinSize = ActForm.MinimumSize
                        FirstForm = True
                    End If
                    ' Set the new location
                    ActForm.Location = NextPos
                    ' Set next position
                    If NextPos.X = 0 Then
                        NextPos = New Point(MinSize.Width + 1, NextPos.Y)
                    Else
                        NextPos = New Point(0, NextPos.Y)
                        RowNo += 1
                        NextPos = New Point(NextPos.X, MinSize.Height * RowNo + RowNo)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Brings the entered trend window to the front; the sender must be a Form.
    ''' </summary>
    Private Sub TrndCtrlEnter(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Activate the clicked window
        CType(sender, System.Windows.Forms.Form).BringToFront()

    End Sub

    ''' <summary>
    ''' Stores the axis settings a child reports and passes them to all controls, including the
    ''' child that sent them.
    ''' </summary>
    Private Sub ScaleChanged(ByVal a_XAxisSettings As CDeviceTrendStructures.SXAxisConfigData)

        m_XAxisSettings = a_XAxisSettings

        UpdateAllControlSettings()

    End Sub

    ''' <summary>
    ''' Locks the file buttons, then picks the target file. With no current file the user is asked
    ''' for one. With a current file the user chooses between appending and a new file; choosing a
    ''' new file resets the cursor and the data flag. The flag "1" is then published and recording
    ''' starts. With private dialogs disabled, every change is undone.
    ''' </summary>
    Private Sub CAuxRecordingPanel1_RecordingPanel_StartRecording() Handles CAuxRecordingPanel1.RecordingPanel_StartRecording

        Dim AppendToFile As Boolean = False

        Me.lbl_StartCyclicUpdate.Visible = False
        Me.lbl_PbInterval.Enabled = False
        Me.nud_PlaybackInterval.Enabled = False

        Me.btn_LoadFile.Enabled = False
        Me.btn_SaveFile.Enabled = False
        Me.btn_ClearAllData.Enabled = False

        m_RecordingRunning = True
        ' Choose a filename to save


        If m_env.PrivateDialogEnabled Then
            ' Ask for a filename
            If m_RecordingFileName = "" Then

                Me.SaveFileDlg.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

                If (Me.SaveFileDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then

                    m_RecordingFileName = SaveFileDlg.FileName

                Else
                    ' If the dialog is cancelled, the fallback name is "Temp" plus a 14-digit
                    ' year-to-second time stamp and ".dat", placed in the documents folder.
                    m_RecordingFileName = SaveFileDlg.InitialDirectory & "\" & "Temp" & DateTime.Now.ToString("yyyyMMddHHmmss") & ".dat"

                End If
            Else
                'anhängen an bestehende datei wurde gewählt
                If (m_env.ShowMessage(m_Translator.GetEntry("msg_AppendToFile"), m_Translator.GetEntry("cap_AppendToFile"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes) Then
                    AppendToFile = True
                Else
                    AppendToFile = False
                    m_ActualStep = 0
                    m_RecordDataAvailable = False

                    Me.SaveFileDlg.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)


                    If (Me.SaveFileDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                        m_RecordingFileName = SaveFileDlg.FileName
                    Else
                        m_RecordingFileName = SaveFileDlg.InitialDirectory & "\" & "Temp" & DateTime.Now.ToString("yyyyMMddHHmmss") & ".dat"
                    End If

                End If
            End If

            ' als letzter paramter recording flag 1 aktiveren
            m_args(m_args.Length - 1).Value = "1"
            ' The host is notified after the flag changes, so UpdateDataFromExternalControl hands
            ' out the new value.
            RaiseEvent updateDataEvent(Me, New System.EventArgs())

            ' The string array is passed unchanged to the records file as the file header.
            m_RecordsFile.StartRecording(AppendToFile, True, m_RecordingFileName, New String() {"RADAR  DATA 1.00", "", "LR01"}, m_args, m_env)

            ' Refresh the controls
            UpdateAllControls()
            Me.SetRecordingBarEnabledState()
            Dim parts As String() = m_RecordingFileName.Split("\"c)
            Me.lbl_RecFileName.Text = m_AcutalRecordingFilename & " " & parts(parts.Length - 1)
        Else
            ' Display a responsive message if the private dialogs are disabled
            m_env.ShowMessage(m_Translator.GetEntry("msg_PrivateDialogDisabled"), m_Translator.GetEntry("Ctrl_ExportImport"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            m_RecordingRunning = False
            Me.CAuxRecordingPanel1.UnpressRecord()
            Me.lbl_StartCyclicUpdate.Visible = True
            Me.lbl_PbInterval.Enabled = True
            Me.nud_PlaybackInterval.Enabled = True
            Me.btn_LoadFile.Enabled = True
            Me.btn_ClearAllData.Enabled = True
            Me.btn_SaveFile.Enabled = m_RecordDataAvailable
            Me.SetRecordingBarEnabledState()
        End If
    End Sub

    Private Sub CAuxRecordingPanel1_RecordingPanel_StopRecording() Handles CAuxRecordingPanel1.RecordingPanel_StopRecording

        ' The "0" flag is published before the file stops, the reverse of the start order.
        m_args(m_args.Length - 1).Value = "0"

        RaiseEvent updateDataEvent(Me, New System.EventArgs())

        m_RecordsFile.StopRecording()

        Me.lbl_StartCyclicUpdate.Visible = True
        Me.lbl_PbInterval.Enabled = True
        Me.nud_PlaybackInterval.Enabled = True

        Me.btn_LoadFile.Enabled = True
        Me.btn_ClearAllData.Enabled = True

        ' A recording with no records is closed and its file deleted, and the name is cleared, so
        ' the next recording asks for a file name again.
        If m_RecordsFile.Count() > 0 Then
            Me.btn_SaveFile.Enabled = True
        Else

            Me.btn_SaveFile.Enabled = False
            ' close the recordsfile so that it is possible to delete
            m_RecordsFile.Close()
            ' recording file has nothing recorded, delete it and set it to zero
            System.IO.File.Delete(m_RecordingFileName)
            m_RecordingFileName = ""


        End If
        m_RecordingRunning = False
        Me.SetRecordingBarEnabledState()

    End Sub

    Private Sub CAuxRecordingPanel1_RecordingPanel_StartPlayback() Handles CAuxRecordingPanel1.RecordingPanel_StartPlayback

        ' The flag must be set before refreshing the bar, so the navigation buttons turn off while
        ' the timer moves the cursor.
        m_PlaybackRunning = True
        Me.tim_PlaybackIntervalTimer.Start()
        ' Refresh the recording panel
        SetRecordingBarEnabledState()
    End Sub

    Private Sub CAuxRecordingPanel1_RecordingPanel_StopPlayback() Handles CAuxRecordingPanel1.RecordingPanel_StopPlayback


        m_PlaybackRunning = False
        Me.tim_PlaybackIntervalTimer.Stop()
        ' Refresh the recording panel
        SetRecordingBarEnabledState()
    End Sub

    Private Sub CAuxRecordingPanel1_RecordingPanel_GoToFirst() Handles CAuxRecordingPanel1.RecordingPanel_GoToFirst

        ' The first record is step 1; step 0 means no record is selected.
        m_ActualStep = 1
        UpdateAllControls()
        Me.SetRecordingBarEnabledState()


    End Sub

    Private Sub CAuxRecordingPanel1_RecordingPanel_GoToPrevious() Handles CAuxRecordingPanel1.RecordingPanel_GoToPrevious

        ' The lower bound comes only from the bar, which disables Previous at step 1 or below.
        m_ActualStep -= 1
        UpdateAllControls()
        Me.SetRecordingBarEnabledState()


    End Sub

    Private Sub CAuxRecordingPanel1_RecordingPanel_GoToNext() Handles CAuxRecordingPanel1.RecordingPanel_GoToNext

        ' The upper bound comes only from the bar, which disables Next at the last record.
        m_ActualStep += 1
        UpdateAllControls()
        Me.SetRecordingBarEnabledState()

    End Sub

    Private Sub CAuxRecordingPanel1_RecordingPanel_GoToLast() Handles CAuxRecordingPanel1.RecordingPanel_GoToLast

        m_ActualStep = m_RecordsFile.Count()
        UpdateAllControls()
        Me.SetRecordingBarEnabledState()


    End Sub

    Private Sub nud_PlaybackInterval_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nud_PlaybackInterval.ValueChanged
        ' Same seconds-to-milliseconds conversion as at startup, applied at once to the running
        ' timer.
        Me.tim_PlaybackIntervalTimer.Interval = System.Convert.ToInt32(Me.nud_PlaybackInterval.Value * 1000)
    End Sub

    ''' <summary>
    ''' Each tick moves forward one record until the last; the next tick then releases the play
    ''' button and stops. With 3 records starting at step 1, the ticks give 2, then 3, then stop.
    ''' </summary>
    Private Sub tim_PlaybackIntervalTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tim_PlaybackIntervalTimer.Tick
        If m_ActualStep < m_RecordsFile.Count() Then
            m_ActualStep += 1
            UpdateAllControls()
        Else

            CAuxRecordingPanel1.UnpressPlay()

            Me.CAuxRecordingPanel1_RecordingPanel_StopPlayback()
        End If

    End Sub

    ''' <summary>
    ''' During recording each new block moves the view to the newest record and marks data as
    ''' available, which later enables saving.
    ''' </summary>
    Private Sub m_RecordsFile_AnalysisBlockReadOut() Handles m_RecordsFile.AnalysisBlockReadOut
        m_ActualStep = m_RecordsFile.Count()
        m_RecordDataAvailable = True

        UpdateAllControls()
        tbx_NoOfBlocks.Text = m_RecordsFile.Count().ToString()
        tbx_ActualBlock.Text = m_ActualStep.ToString()
    End Sub


    Private Sub chb_ShowMeasurementPoints_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chb_ShowMeasurementPoints.CheckedChanged

        Me.m_XAxisSettings.ShowShapes = chb_ShowMeasurementPoints.Checked
        UpdateAllControlSettings()
    End Sub

    Private Sub cbx_TrendMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbx_TrendMode.SelectedIndexChanged

        ' Index 0 means block numbers on the x-axis and index 1 means time stamps.
        If Me.cbx_TrendMode.SelectedIndex = 0 Then

            Me.m_XAxisSettings.ShowTimeStamps = False
        Else
            Me.m_XAxisSettings.ShowTimeStamps = True
        End If
        UpdateAllControlSettings()

    End Sub

    Private Sub cbx_SpectrumMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbx_SpectrumMode.SelectedIndexChanged
        If Me.cbx_SpectrumMode.SelectedIndex = 0 Then
            'Indices
            Me.m_XAxisSettings.ShowLengthValues = False
        Else
            Me.m_XAxisSettings.ShowLengthValues = True
        End If
        UpdateAllControlSettings()

    End Sub

    ''' <summary>
    ''' "-1" becomes empty text. Text that does not parse as Int16 becomes "0", which raises this
    ''' handler again. A positive number is capped at the record count, e.g. 25 with 10 records
    ''' selects step 10, and UpdateAllControls rewrites the box to "10". Zero or a negative value
    ''' sets the cursor to 0 without refreshing.
    ''' </summary>
    Private Sub tbx_ActualBlock_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbx_ActualBlock.TextChanged

        Dim BlockNo As Int16

        If tbx_ActualBlock.Text = "-1" Then
            tbx_ActualBlock.Text = ""
        End If
        If Not (Int16.TryParse(Me.tbx_ActualBlock.Text, BlockNo)) Then
            tbx_ActualBlock.Text = "0"
        End If


        BlockNo = Convert.ToInt16(Me.tbx_ActualBlock.Text)
        If BlockNo > 0 Then
            If BlockNo <= m_RecordsFile.Count Then
                m_ActualStep = CInt(BlockNo)
            Else
                m_ActualStep = m_RecordsFile.Count
            End If
            UpdateAllControls()
            SetRecordingBarEnabledState()
        Else
            tbx_ActualBlock.Text = "0"
            m_ActualStep = 0
        End If


    End Sub

#End Region

End Class
