' Displays fifteen rows, each pairing a value control on the left with a timestamp control on the
' right that appears only while the value read for that row is above zero, plus one extra
' text-date control, as 31 CParameter controls bound by index to the function arguments. The
' constructor creates and positions the controls, SetLanguage relabels them and Close unhooks
' them. A user edit goes from a control's ValueChanged to ValueChangedByUser, which writes the
' argument and calls UpdateDB. UpdateDB raises the base update event and, for user edits, waits on
' a flag that only UpdateDataFromExternalControl sets before raising the event again. The update
' button requests an asynchronous group read of all 31 items, and each ReadAsyncEvent stores its
' value, shows or hides the paired timestamp, and refreshes the controls through UpdateDB(False).
Option Strict On

Imports JALDETO.GUI
Imports JALDETO.GUI.Controls
Imports IKS.DTM.PrivateFunctions
Imports PrFunc_ha45d001.LibTypesPublic

Public Class CErrorHistory
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

#Region "constants"

    ''' <summary>
    ''' Y position of the first row; rows are spaced by the control height of 22 plus a 4 pixel gap,
    ''' so 26 pixels apart.
    ''' </summary>
    Private Const TOP_FOR_FIRST_PARAMETER As Integer = 53
    ''' <summary>
    ''' X position where the timestamp column starts, and also the width given to each left-hand
    ''' value control, so the two columns meet exactly.
    ''' </summary>
    Private Const RIGHT_ALIGNED_PARAMETER As Integer = 400
    ''' <summary>
    ''' Equals the number of value/timestamp pairs laid out at indices 0 to 29.
    ''' </summary>
    Private Const NUMBER_OF_ERRORS As Integer = 15

#End Region

#Region "variables"

    ''' <summary>
    ''' Built in the constructor from the reflected type name plus the current method name, which
    ''' inside a constructor is ".ctor", giving e.g. "Namespace.CErrorHistory..ctor".
    ''' </summary>
    Private m_Caption As String
    Private m_Message As String
    ''' <summary>
    ''' Indices 0 to 30, 31 controls; slot i is bound to FunctionArguments(i), even slots 0 to 28
    ''' hold values, the odd slot after each holds its timestamp, and slot 30 is a separate
    ''' text-date control.
    ''' </summary>
    Private m_Prms(30) As CParameter
    ''' <summary>
    ''' Being WithEvents, assigning an object here connects m_ICommunication_ReadAsynEvent to it and
    ''' assigning Nothing disconnects it.
    ''' </summary>
    Private WithEvents m_ICommunication As ICommunication
    ''' <summary>
    ''' The control whose user edit most recently started an update.
    ''' </summary>
    Private m_SrcRaiseUpdate As CParameter
    ''' <summary>
    ''' Handshake flag: UpdateDB clears it before raising the update event and
    ''' UpdateDataFromExternalControl sets it when data comes back.
    ''' </summary>
    Private m_DataFromExternalControlUpdated As Boolean

#End Region

#Region "constructor / destructor"
    Sub New(ByVal a_args() As IFunctionArgument, _
            ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        'Ctor für Messagecaption
        m_Caption = Reflection.MethodBase.GetCurrentMethod().ReflectedType.ToString & _
         "." & Reflection.MethodBase.GetCurrentMethod().Name

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Under the style guide checked here the form, header and Label2 use system control
        ' colours and the button is registered with the translator.
        If CStyleGuideInfo.GetCurrentStyleGuide(Me.AppEnvironment.AppPath) = eStyleGuide.JALDETO Then
            Me.BackColor = System.Drawing.SystemColors.Control
            lblHeader.BackColor = System.Drawing.SystemColors.ControlDark
            Label2.BackColor = System.Drawing.SystemColors.ControlDark
            btnUpdate.StyleGuide = eStyleGuide.JALDETO
            Me.Translator.RegisterCtrl(btnUpdate)
        End If

        ' Add any initialization after the InitializeComponent() call.
        ' Dictionary einbinden
        Me.Translator.AddDictionaryFile("PrFunc_ha45d001")
        ' SetLanguage runs before any CParameter exists, so its loop finds only Nothing slots; the
        ' controls get the translator through their constructor instead.
        Me.SetLanguage(a_env.Language)

        'Controls und Labels dynamisch erzeugen und hinzufügen
        AddParameter(0, 0, eParameterType.Value, False)
        ' Slot and argument index are always equal; odd indices are flagged as timestamps so
        ' AddParameter puts them on the right of the preceding even value.
        AddParameter(1, 1, eParameterType.TextDate, True)
        AddParameter(2, 2, eParameterType.Value, False)
        AddParameter(3, 3, eParameterType.TextDate, True)
        AddParameter(4, 4, eParameterType.Value, False)
        AddParameter(5, 5, eParameterType.TextDate, True)
        AddParameter(6, 6, eParameterType.Value, False)
        AddParameter(7, 7, eParameterType.TextDate, True)
        AddParameter(8, 8, eParameterType.Value, False)
        AddParameter(9, 9, eParameterType.TextDate, True)
        AddParameter(10, 10, eParameterType.Value, False)
        AddParameter(11, 11, eParameterType.TextDate, True)
        AddParameter(12, 12, eParameterType.Value, False)
        AddParameter(13, 13, eParameterType.TextDate, True)
        AddParameter(14, 14, eParameterType.Value, False)
        AddParameter(15, 15, eParameterType.TextDate, True)
        AddParameter(16, 16, eParameterType.Value, False)
        AddParameter(17, 17, eParameterType.TextDate, True)
        AddParameter(18, 18, eParameterType.Value, False)
        AddParameter(19, 19, eParameterType.TextDate, True)
        AddParameter(20, 20, eParameterType.Value, False)
        AddParameter(21, 21, eParameterType.TextDate, True)
        AddParameter(22, 22, eParameterType.Value, False)
        AddParameter(23, 23, eParameterType.TextDate, True)
        AddParameter(24, 24, eParameterType.Value, False)
        AddParameter(25, 25, eParameterType.TextDate, True)
        AddParameter(26, 26, eParameterType.Value, False)
        AddParameter(27, 27, eParameterType.TextDate, True)
        AddParameter(28, 28, eParameterType.Value, False)
        AddParameter(29, 29, eParameterType.TextDate, True)
        ' Index 30 is a text date but not flagged as a timestamp, so it takes the left-column
        ' layout on row 15, at Top 53 + 26 * 15 = 443.
        AddParameter(30, 30, eParameterType.TextDate, False)


        'Paramter disablen am Anfang
        m_Prms(0).Enabled = False
        ' Slots 0 to 29 become read-only here; slot 30 is left enabled.
        m_Prms(1).Enabled = False
        m_Prms(2).Enabled = False
        m_Prms(3).Enabled = False
        m_Prms(4).Enabled = False
        m_Prms(5).Enabled = False
        m_Prms(6).Enabled = False
        m_Prms(7).Enabled = False
        m_Prms(8).Enabled = False
        m_Prms(9).Enabled = False
        m_Prms(10).Enabled = False
        m_Prms(11).Enabled = False
        m_Prms(12).Enabled = False
        m_Prms(13).Enabled = False
        m_Prms(14).Enabled = False
        m_Prms(15).Enabled = False
        m_Prms(16).Enabled = False
        m_Prms(17).Enabled = False
        m_Prms(18).Enabled = False
        m_Prms(19).Enabled = False
        m_Prms(20).Enabled = False
        m_Prms(21).Enabled = False
        m_Prms(22).Enabled = False
        m_Prms(23).Enabled = False
        m_Prms(24).Enabled = False
        m_Prms(25).Enabled = False
        m_Prms(26).Enabled = False
        m_Prms(27).Enabled = False
        m_Prms(28).Enabled = False
        m_Prms(29).Enabled = False

        ' ======== Labels invisible par défaut
        m_Prms(1).Visible = False
        ' Timestamps stay hidden until a read reports a value above zero for their row; slot 30 is
        ' also hidden, and nothing in this class shows it again.
        m_Prms(3).Visible = False
        m_Prms(5).Visible = False
        m_Prms(7).Visible = False
        m_Prms(9).Visible = False
        m_Prms(11).Visible = False
        m_Prms(13).Visible = False
        m_Prms(15).Visible = False
        m_Prms(17).Visible = False
        m_Prms(19).Visible = False
        m_Prms(21).Visible = False
        m_Prms(23).Visible = False
        m_Prms(25).Visible = False
        m_Prms(27).Visible = False
        m_Prms(29).Visible = False
        m_Prms(30).Visible = False
        m_Prms(10).Visible = True

    End Sub

#End Region

#Region "dispose"
#End Region


#Region " Windows Form Designer "
#End Region

    ''' <summary>
    ''' Creates the control for one slot, adds it to the form, places it by row, and connects its
    ''' ValueChanged to ValueChangedByUser. Any exception is swallowed, so a failed slot stays
    ''' Nothing.
    ''' </summary>
    Private Sub AddParameter(ByVal a_LocIdx As Integer, ByVal a_argIdx As Integer, ByVal a_PrmType As eParameterType, ByVal IsTimeStamp As Boolean)

        ' instanciation du control "CParameter"
        Try
            ' The control is given the argument index and the shared argument array;
            ' ValueChangedByUser later reads that index back through Sender.ArgIndex.
            m_Prms(a_LocIdx) = New CParameter(a_PrmType, a_argIdx, _
                                              Me.FunctionArguments, Me.AppEnvironment, _
                                              Me.Translator, "")

            ' Se agrafer à la fenêtre
            Me.Controls.Add(m_Prms(a_LocIdx))

            ' =============================================================
            ' se placer en dessous du parametre d'erreur
            ' =============================================================
            If (IsTimeStamp) Then ' ======================== Si c'est une TimeStamp
                m_Prms(a_LocIdx).Height = 22
                m_Prms(a_LocIdx).Left = RIGHT_ALIGNED_PARAMETER
                ' Height is set first because the row pitch uses it. For a timestamp the row is
                ' (index - 1) / 2, an exact integer for odd indices: index 5 gives row 2, Top 53 +
                ' 26 * 2 = 105, the same row as value index 4.
                m_Prms(a_LocIdx).Top = TOP_FOR_FIRST_PARAMETER + (m_Prms(a_LocIdx).Height + 4) * Convert.ToInt32((a_LocIdx - 1) / 2)
                ' Uses the form width at construction time, so the control extends past the right
                ' edge of the form by 400 pixels.
                m_Prms(a_LocIdx).Width = Me.Width


                ' =============================================================
                ' se placer à aligner aux bords (droit et gauche)
                ' =============================================================
            Else  ' ======================== Si c'est une erreur
                m_Prms(a_LocIdx).Height = 22
                m_Prms(a_LocIdx).Left = 0
                ' For a value the row is index / 2, exact for even indices, so Convert.ToInt32
                ' does no rounding: index 4 gives Top 105 and index 0 gives Top 53.
                m_Prms(a_LocIdx).Top = TOP_FOR_FIRST_PARAMETER + (m_Prms(a_LocIdx).Height + 4) * Convert.ToInt32(a_LocIdx / 2)
                m_Prms(a_LocIdx).Width = RIGHT_ALIGNED_PARAMETER

            End If

            ' handler zuweisen
            AddHandler m_Prms(a_LocIdx).ValueChanged, AddressOf ValueChangedByUser

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes the ValueChanged handlers, drops the communication link, disposes the form and then
    ''' lets the base class close, returning its result.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        ' Close-Ereignis an Basisklasse weiterreichen, um das Handle
        ' freizugeben, und Rückgabewert weitergeben
        Dim m_Prm As CParameter

        ' handler entfernen
        For Each m_Prm In m_Prms
            RemoveHandler m_Prm.ValueChanged, AddressOf ValueChangedByUser
        Next
        ' Clearing the WithEvents field detaches the ReadAsyncEvent handler so no further reads
        ' reach this disposed form.
        Me.m_ICommunication = Nothing

        ' dispose
        Me.Dispose(True)
        Return MyBase.Close()
    End Function

#Region "Language Setting"
    ''' <summary>
    ''' Applies the language to the base class, then to each existing control, then to the header
    ''' and the button text from the dictionary loaded in the constructor.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        Dim m_Prm As CParameter
        Try

            MyBase.SetLanguage(a_lng)

            ' Aktualisierung der anzuzeigenden Parameter

            For Each m_Prm In m_Prms
                ' Needed because the constructor calls this before AddParameter has filled the
                ' array.
                If m_Prm Is Nothing = False Then
                    m_Prm.SetLanguage(Me.FunctionArguments, a_lng)
                End If
            Next


            With (Me.Translator)
                ' The two leading spaces indent the header text inside its coloured label.
                lblHeader.Text = "  " & .GetEntry("Ctrl_ErrorHistory")
                btnUpdate.Text = .GetEntry("btn_ErrorHistoryUpdate")


            End With
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "value changed"
    ''' <summary>
    ''' Handler for ValueChanged on every control: writes the new text into the argument the control
    ''' is bound to, then pushes it out with a read-back. Any exception is swallowed and nothing
    ''' else happens.
    ''' </summary>
    Public Sub ValueChangedByUser(ByVal Sender As CParameter, ByVal Val As String)
        Dim args As IFunctionArgument
        Try
            ' record source
            m_SrcRaiseUpdate = Sender
            ' value aktualisieren
            args = Me.FunctionArguments(Sender.ArgIndex)
            ' The argument array is shared with the base class and all controls, so this value is
            ' what RaiseUpdateDataEvent sends out.
            args.Value = Val

            ' update

            'Va dans UpdateDB et déclanche un evenement Update Data
            UpdateDB(True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With True, the method raises the update event, spins until UpdateDataFromExternalControl
    ''' sets the flag, and raises the event again to fetch the stored data. With False, it raises
    ''' the event once and refreshes the controls directly.
    ''' </summary>
    Private Sub UpdateDB(ByVal a_WithUploadFromDB As Boolean)
        '####################################################################
        '## Wert wurde vom Benutzer verändert, update des Datenbestandes mit
        '## sofortigem Rückschreiben von der DB.
        '####################################################################
        m_DataFromExternalControlUpdated = False

        'Joue l'event pour Upload
        RaiseUpdateDataEvent()

        ' The loop only ends when UpdateDataFromExternalControl runs and sets the flag; this class
        ' sets it in no other place.
        If a_WithUploadFromDB = True Then
            ' auf Rückupload von der DB warten
            Do
            Loop Until m_DataFromExternalControlUpdated = True

            ' upload aus der DB
            RaiseUpdateDataEvent()
        Else
            ' Used by the read handler, where the new values are already in the arguments.
            UpdateGUI()
        End If
    End Sub

    ''' <summary>
    ''' Refreshes each of the 31 controls from the shared argument array and environment.
    ''' </summary>
    Private Sub UpdateGUI()
        Dim prm As CParameter
        For Each prm In m_Prms
            prm.UpdateParameter(Me.FunctionArguments, Me.AppEnvironment, True)
        Next
    End Sub

#End Region

#Region "updateDataControl"

    Public Overrides Sub UpdateDataFromExternalControl( _
                 ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                 ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataFromExternalControl(a_args, a_env)
        ' Releases the wait loop in UpdateDB once the base class has taken in the incoming data.
        m_DataFromExternalControlUpdated = True

    End Sub

    ''' <summary>
    ''' After the base class hands data out, this picks up the current communication object and
    ''' redraws all controls from the arguments.
    ''' </summary>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_args, a_env)

        ' Communication zuweisen
        If Me.AppEnvironment.Communication Is Nothing Then
            m_ICommunication = Nothing
        Else
            ' Assigning through the WithEvents field attaches the ReadAsyncEvent handler; when
            ' there is no communication object the field is cleared, and the update button then
            ' does nothing.
            m_ICommunication = Me.AppEnvironment.Communication
        End If

        UpdateGUI()

    End Sub

#End Region

    ''' <summary>
    ''' Collects the communication item names of all 31 arguments and requests one asynchronous
    ''' group read; the results arrive one by one in m_ICommunication_ReadAsynEvent.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim index As Integer
        Dim array(30) As String

        ' Alle args holen
        For index = 0 To 30
            ' The array order matches argument index 0 to 30.
            array(index) = FunctionArguments(index).CommunicationItem
        Next

        ' Update anfordern
        If m_ICommunication Is Nothing Then
        Else
            ' The guard tests the WithEvents field while the call goes through
            ' AppEnvironment.Communication, which UpdateDataToExternalControl copied into that
            ' field.
            Me.AppEnvironment.Communication.readAsyncGroup(array)
        End If

    End Sub


    ''' <summary>
    ''' Matches the reported item name against each argument's communication item in order; the
    ''' first match wins, with value indices 0 to 28 tested before the timestamps and index 30.
    ''' </summary>
    Private Sub m_ICommunication_ReadAsynEvent(ByVal a_args As IKS.DTM.PrivateFunctions.IReadItemEventArgs) Handles m_ICommunication.ReadAsyncEvent
        Dim s As String


        ' Only the matching is inside Try; the UpdateDB(False) refresh after End Try runs for
        ' every event, whether it matched, matched nothing or threw.
        Try
            s = a_args.Item

            ' A value above zero shows the paired timestamp; zero or below hides it. The value
            ' itself is stored in both cases.
            If s = FunctionArguments(0).CommunicationItem Then
                ' ======== Labels visible ou invisible
                If a_args.IntValue > 0 Then
                    ' The timestamp is moved 2 pixels below its value's top: value index 0 sits at
                    ' 53, so timestamp 1 goes to 55.
                    m_Prms(1).Top = m_Prms(0).Top + 2
                    m_Prms(1).Visible = True
                Else
                    m_Prms(1).Visible = False
                End If

                FunctionArguments(0).Value = a_args.Value
            ElseIf s = FunctionArguments(2).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(3).Top = m_Prms(2).Top + 2
                    m_Prms(3).Visible = True
                Else
                    m_Prms(3).Visible = False
                End If

                FunctionArguments(2).Value = a_args.Value
            ElseIf s = FunctionArguments(4).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(5).Top = m_Prms(4).Top + 2
                    m_Prms(5).Visible = True
                Else
                    m_Prms(5).Visible = False
                End If

                FunctionArguments(4).Value = a_args.Value
            ElseIf s = FunctionArguments(6).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(7).Top = m_Prms(6).Top + 2
                    m_Prms(7).Visible = True
                Else
                    m_Prms(7).Visible = False
                End If
                FunctionArguments(6).Value = a_args.Value
            ElseIf s = FunctionArguments(8).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(9).Top = m_Prms(8).Top + 2
                    m_Prms(9).Visible = True
                Else
                    m_Prms(9).Visible = False
                End If
                FunctionArguments(8).Value = a_args.Value
            ElseIf s = FunctionArguments(10).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(11).Top = m_Prms(10).Top + 2
                    m_Prms(11).Visible = True
                Else
                    m_Prms(11).Visible = False
                End If
                FunctionArguments(10).Value = a_args.Value
            ElseIf s = FunctionArguments(12).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(13).Top = m_Prms(12).Top + 2
                    m_Prms(13).Visible = True
                Else
                    m_Prms(13).Visible = False
                End If
                FunctionArguments(12).Value = a_args.Value
            ElseIf s = FunctionArguments(14).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(15).Top = m_Prms(14).Top + 2
                    m_Prms(15).Visible = True
                Else
                    m_Prms(15).Visible = False
                End If
                FunctionArguments(14).Value = a_args.Value
            ElseIf s = FunctionArguments(16).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(17).Top = m_Prms(16).Top + 2
                    m_Prms(17).Visible = True
                Else
                    m_Prms(17).Visible = False
                End If
                FunctionArguments(16).Value = a_args.Value
            ElseIf s = FunctionArguments(18).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(19).Top = m_Prms(18).Top + 2
                    m_Prms(19).Visible = True
                Else
                    m_Prms(19).Visible = False
                End If
                FunctionArguments(18).Value = a_args.Value
            ElseIf s = FunctionArguments(20).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(21).Top = m_Prms(20).Top + 2
                    m_Prms(21).Visible = True
                Else
                    m_Prms(21).Visible = False
                End If
                FunctionArguments(20).Value = a_args.Value
            ElseIf s = FunctionArguments(22).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(23).Top = m_Prms(22).Top + 2
                    m_Prms(23).Visible = True
                Else
                    m_Prms(23).Visible = False
                End If
                FunctionArguments(22).Value = a_args.Value
            ElseIf s = FunctionArguments(24).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(25).Top = m_Prms(24).Top + 2
                    m_Prms(25).Visible = True
                Else
                    m_Prms(25).Visible = False
                End If
                FunctionArguments(24).Value = a_args.Value
            ElseIf s = FunctionArguments(26).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(27).Top = m_Prms(26).Top + 2
                    m_Prms(27).Visible = True
                Else
                    m_Prms(27).Visible = False
                End If
                FunctionArguments(26).Value = a_args.Value
            ElseIf s = FunctionArguments(28).CommunicationItem Then
                If a_args.IntValue > 0 Then
                    m_Prms(29).Top = m_Prms(28).Top + 2
                    m_Prms(29).Visible = True
                Else
                    m_Prms(29).Visible = False
                End If
                FunctionArguments(28).Value = a_args.Value

                '################ le traitement du code pour chaque error est identique dont je n'affiche pas le top et visible
            ElseIf s = FunctionArguments(1).CommunicationItem Then
                ' Timestamps and index 30 only store the value; their visibility is driven by the
                ' matching value branches above.
                FunctionArguments(1).Value = a_args.Value
            ElseIf s = FunctionArguments(3).CommunicationItem Then
                FunctionArguments(3).Value = a_args.Value
            ElseIf s = FunctionArguments(5).CommunicationItem Then
                FunctionArguments(5).Value = a_args.Value
            ElseIf s = FunctionArguments(7).CommunicationItem Then
                FunctionArguments(7).Value = a_args.Value
            ElseIf s = FunctionArguments(9).CommunicationItem Then
                FunctionArguments(9).Value = a_args.Value
            ElseIf s = FunctionArguments(11).CommunicationItem Then
                FunctionArguments(11).Value = a_args.Value
            ElseIf s = FunctionArguments(13).CommunicationItem Then
                FunctionArguments(13).Value = a_args.Value
            ElseIf s = FunctionArguments(15).CommunicationItem Then
                FunctionArguments(15).Value = a_args.Value
            ElseIf s = FunctionArguments(17).CommunicationItem Then
                FunctionArguments(17).Value = a_args.Value
            ElseIf s = FunctionArguments(19).CommunicationItem Then
                FunctionArguments(19).Value = a_args.Value
            ElseIf s = FunctionArguments(21).CommunicationItem Then
                FunctionArguments(21).Value = a_args.Value
            ElseIf s = FunctionArguments(23).CommunicationItem Then
                FunctionArguments(23).Value = a_args.Value
            ElseIf s = FunctionArguments(25).CommunicationItem Then
                FunctionArguments(25).Value = a_args.Value
            ElseIf s = FunctionArguments(27).CommunicationItem Then
                FunctionArguments(27).Value = a_args.Value
            ElseIf s = FunctionArguments(29).CommunicationItem Then
                FunctionArguments(29).Value = a_args.Value
            ElseIf s = FunctionArguments(30).CommunicationItem Then
                FunctionArguments(30).Value = a_args.Value
            End If

        Catch ex As Exception

        End Try
        ' update oberfläche
        UpdateDB(False)
    End Sub


    ''' <summary>
    ''' Turns a number of seconds, given as text, into days, hours, minutes and seconds. Each step
    ''' takes the whole part of the quotient and keeps the remainder for the next smaller unit.
    ''' </summary>
    Private Function ConvertSecondToDate(ByVal ValueToConvert As String) As String
        Dim result As String
        Dim day, hour, minute, second As Integer
        Dim data As Double
        Dim remaining As Double

        Try
            data = Convert.ToDouble(ValueToConvert)

            remaining = data
            ' Worked example for 90061: days = Int(90061 / 86400) = 1, leaving 3661; hours = 1,
            ' leaving 61; minutes = 1, leaving 1; seconds = 1. Int rounds down, so -1 gives -1 day
            ' and 86399 left over.
            data /= 86400
            day = CInt(Int(data))
            data = remaining - (day * 86400)

            remaining = data
            data /= 3600
            hour = CInt(Int(data))
            data = remaining - (hour * 3600)

            remaining = data
            data /= 60
            minute = CInt(Int(data))
            data = remaining - (minute * 60)

            second = CInt(Int(data))

            ' The 90061 example yields "1D  1H  1'  1'' ", with two spaces after each unit mark
            ' and one trailing space.
            result = day.ToString + "D  " + hour.ToString + "H  " + minute.ToString + "'  " + second.ToString + "'' "
            Return (result)
        Catch ex As Exception
            ' On any failure, including a day count too large for CInt, a message box is shown and
            ' a single space is returned.
            result = " "
            System.Windows.Forms.MessageBox.Show("erreur dans fct convert ", "second to date")
            Return (result)
        End Try
    End Function

End Class
