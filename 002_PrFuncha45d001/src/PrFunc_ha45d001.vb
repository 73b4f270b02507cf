Option Strict Off
Option Explicit On
Imports JALDETO.GUI
Imports System.Math

Public Class CReflectionTrend

    Inherits CLvlDistTrend

    Public Sub New()
        MyBase.New()
        MyInitialize()
    End Sub

    Private Sub MyInitialize()
        MY_NAME = "ReflectionTrend"
    End Sub

    'use this procedure to set the language the english language as a constants
    Public Overrides Sub SetLanguage(ByVal a_Translator As CJaldetoPrivateGUITranslator)
        m_Translator = a_Translator

        m_MenuEntry = a_Translator.GetEntry("me_TrendGraphs")
        m_Caption = a_Translator.GetEntry("cpt_ReflectionTrend")
        CTrendControl1.YAxisCaption = a_Translator.GetEntry("lbl_Reflection")
        Select Case CTrendControl1.TrendMode
            Case CTrendControl.e_TrendMode.etm_ShowBlockNumbers
                CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_BlockNo")

            Case CTrendControl.e_TrendMode.etm_ShowTimeStamps
                CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_TimeStamp")
        End Select

        ' Trends stays Nothing until CreateTrendStructure runs. After that, SetLanguage
        ' renames the existing trend.
        If Not (m_Trends.Trends Is Nothing) Then
            m_Trends.Trends(0).Name = m_Translator.GetEntry("lbl_Reflection")
        End If

        If (Not (Parent Is Nothing)) Then
            Parent.Text = m_Caption
        End If

        ' The config control receives the trends too, so the captions for each trend follow
        ' the language.
        If Not (m_ConfigControl Is Nothing) Then
            m_ConfigControl.SetLanguage(m_Translator, m_Trends)
        End If
    End Sub

    Public Overrides Sub UpdateControl()
        Dim i As Integer
        Dim tmpNumericalData As CDeviceTrendStructures.SNumericalData

        ' Needs CreateTrendStructure to have run first, or Trends(0) does not exist.
        If ((m_Trends.Trends(0).Values).Length < m_TrendContainer.Count) Then
            'old data in container, new data arrived
            i = (m_Trends.Trends(0).Values).Length
            'resize
            ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)
            'copy new data in existing array
            For i = i To m_TrendContainer.Count - 1
                tmpNumericalData = m_TrendContainer.GetNumericalData(i)
                m_Trends.Trends(0).Values(i) = tmpNumericalData.valReflection
                m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
            Next i
        Else
            'Set number of data in each trend
            ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)
        End If
        'Draw Trends
        CTrendControl1.DrawTrend(m_Trends)
    End Sub

    Protected Overrides Sub CreateTrendStructure()
        Dim i As Integer
        Dim tmpNumericalData As CDeviceTrendStructures.SNumericalData

        ' Allocate memory for the number of Trends
        ReDim m_Trends.Trends(0)
        'Allocate Memory for saving the timestamps
        ReDim m_Trends.TimeStamps(m_TrendContainer.Count - 1)

        ' This default name stays until SetLanguage is called after the structure is built.
        m_Trends.Trends(0).Name = "Reflection"
        m_Trends.Trends(0).Color = Drawing.Color.Blue

        ' Allocate memory for the values of the new trend
        ReDim m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)

        ' Set data
        For i = 0 To m_TrendContainer.Count - 1
            ' Get the Numerical Data out of the container
            tmpNumericalData = m_TrendContainer.GetNumericalData(i)
            m_Trends.Trends(0).Values(i) = tmpNumericalData.valReflection
            m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
        Next i
        ' Reflection is shown on a fixed 0 to 100 scale, whatever the values are.
        m_Trends.YMin = 0
        m_Trends.YMax = 100
    End Sub

End Class

Public Class CRecordingIntervalTrend
    'Display the recording interval in the trend control

    Inherits CLvlDistTrend

    Public Sub New()
        MyBase.New()
        MyInitialize()
    End Sub

    Private Sub MyInitialize()
        MY_NAME = "RecordingIntervalTrend"
    End Sub

    'use this procedure to set the language the english language as a defaults
    'only those which are necessary
    Public Overrides Sub SetLanguage(ByVal a_Translator As CJaldetoPrivateGUITranslator)
        m_Translator = a_Translator

        m_MenuEntry = a_Translator.GetEntry("me_TrendGraphs")
        m_Caption = a_Translator.GetEntry("cpt_RecordingIntervalTrend")
        ' The unit is appended to the caption because the values are converted to seconds.
        CTrendControl1.YAxisCaption = a_Translator.GetEntry("lbl_RecordingInterval") & "[ S ]"
        Select Case CTrendControl1.TrendMode
            Case CTrendControl.e_TrendMode.etm_ShowBlockNumbers
                CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_BlockNo")

            Case CTrendControl.e_TrendMode.etm_ShowTimeStamps
                CTrendControl1.XAxisCaption = a_Translator.GetEntry("lbl_TimeStamp")
        End Select

        ' Trends stays Nothing until CreateTrendStructure runs. After that, SetLanguage
        ' renames the existing trend.
        If Not (m_Trends.Trends Is Nothing) Then
            m_Trends.Trends(0).Name = m_Translator.GetEntry("lbl_RecordingInterval")
        End If

        If (Not (Parent Is Nothing)) Then
            Parent.Text = m_Caption
        End If

        If Not (m_ConfigControl Is Nothing) Then
            m_ConfigControl.SetLanguage(m_Translator, m_Trends)
        End If
    End Sub

    Public Overrides Sub UpdateControl()
        'calculate the recording interval
        Dim i As Integer
        Dim Interval As Double
        ' Starting at 0 keeps YMax at 0 or above; if all intervals are 0, YMax stays 0.
        Dim Interval_Max As Double = 0

        ' Needs CreateTrendStructure to have run first, or Trends(0) does not exist.
        If ((m_Trends.Trends(0).Values).Length < m_TrendContainer.Count) Then
            'old data in container, new data arrived
            i = (m_Trends.Trends(0).Values).Length
            'resize
            ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)
            'recalculate all intervals
            For i = 0 To m_TrendContainer.Count - 1
                'calculate the number of seconds between 2 records
                If i > 0 Then
                    'get the time between the current rocord i and the preceding record (i-1)
                    Dim t As Double = GetTimeStamp_ms(m_TrendContainer.GetTimeStamp(i))
                    Dim t_1 As Double = GetTimeStamp_ms(m_TrendContainer.GetTimeStamp(i - 1))
                    If t >= t_1 Then
                        Interval = (t - t_1)
                    Else
                        ' Any t less than t_1 is counted as passing midnight. Example: t_1 =
                        ' 86,390,000 (23:59:50) and t = 10,000 (00:00:10) give 86,400,000 -
                        ' 86,390,000 + 10,000 = 20,000 ms, which is 20 s. Only the time of day
                        ' is compared, so whole days between records do not show.
                        Interval = (86400000 - t_1 + t) 'Case when the time passes midnight
                    End If

                    'convert from ms to sec
                    Interval = Interval / 1000
                Else
                    ' The first record has no predecessor, so its interval is 0.
                    Interval = 0
                End If

                If Interval_Max < Interval Then
                    Interval_Max = Interval
                End If

                m_Trends.Trends(0).Values(i) = Interval
                m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
            Next
            'add the new maximum value
            m_Trends.YMax = Interval_Max
        Else
            'Set number of data in each trend
            ReDim Preserve m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)
            ReDim Preserve m_Trends.TimeStamps(m_TrendContainer.Count - 1)
        End If

        'Draw Trends
        CTrendControl1.DrawTrend(m_Trends)
    End Sub

    ''' <summary>
    ''' TotalMilliseconds is a Double and is narrowed to Integer here under Option Strict Off,
    ''' so fractions of a millisecond are rounded away. A full day is 86,400,000 ms, which fits
    ''' in an Integer.
    ''' </summary>
    Private Function GetTimeStamp_ms(ByVal dt As DateTime) As Integer
        GetTimeStamp_ms = dt.TimeOfDay.TotalMilliseconds
    End Function

    Protected Overrides Sub CreateTrendStructure()
        Dim i As Integer
        Dim Interval As Double
        Dim Interval_Max As Double = 0

        ' Allocate memory for the number of Trends
        ReDim m_Trends.Trends(0)
        'Allocate Memory for saving the timestamps
        ReDim m_Trends.TimeStamps(m_TrendContainer.Count - 1)

        ' This default name stays until SetLanguage is called after the structure is built.
        m_Trends.Trends(0).Name = "RecordingInterval"
        m_Trends.Trends(0).Color = Drawing.Color.Blue

        ' Allocate memory for the values of the new trend
        ReDim m_Trends.Trends(0).Values(m_TrendContainer.Count - 1)

        ' Set data
        For i = 0 To m_TrendContainer.Count - 1

            'calculate the number of seconds between 2 records
            If i > 0 Then
                'get the time between the current rocord i and the preceding record (i-1)
                Dim t As Double = GetTimeStamp_ms(m_TrendContainer.GetTimeStamp(i))
                Dim t_1 As Double = GetTimeStamp_ms(m_TrendContainer.GetTimeStamp(i - 1))
                If t >= t_1 Then
                    Interval = (t - t_1)
                Else
                    ' Same midnight rule as in UpdateControl; keep both copies in step.
                    Interval = (86400000 - t_1 + t) 'Case when the time passes midnight
                End If
                'convert from ms to sec
                Interval = Interval / 1000
            Else
                ' The first record has no predecessor, so its interval is 0.
                Interval = 0
            End If

            If Interval_Max < Interval Then
                Interval_Max = Interval
            End If

            m_Trends.Trends(0).Values(i) = Interval
            m_Trends.TimeStamps(i) = m_TrendContainer.GetTimeStamp(i)
        Next

        m_Trends.YMin = 0
        m_Trends.YMax = Interval_Max
    End Sub

End Class
