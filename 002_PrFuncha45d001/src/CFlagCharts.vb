' Defines the shared flag enums, a colour table and CErrorTrendItem, which draws one flag as a row
' of chart segments at a fixed X index. A caller opens a record with StartNewRecord and then calls
' AddValue once per block. Each change between active and inactive opens a new series in the same
' chart group, and a repeated state lengthens the last series by one. clear resets the state and
' rebinds the series, so the next AddValue starts a fresh segment. The colour table is indexed by
' eFlagType values, and index 0 is used for inactive segments.
#Region "Error Series Datastructures"
Public Module MConst
    Public Enum eFlagType
        eft_Error = 1
        eft_Warning_Maintenance = 2
        eft_Warning_OOR = 3
        eft_Status_Info = 4
    End Enum

    ''' <summary>
    ''' Indexed directly by eFlagType: 1 is error (red), 2 is maintenance (blue), 3 is out of range
    ''' (yellow) and 4 is status info (dark gray). Index 0, light gray, colours inactive segments. A
    ''' flag type outside 0..4 would index past the array.
    ''' </summary>
    Friend FLAG_TYPE_COLORS() As System.Drawing.Color = {Drawing.Color.LightGray, _
        Drawing.Color.Red, Drawing.Color.Blue, Drawing.Color.Yellow, Drawing.Color.DarkGray}

    Public Enum eFlagState
        efs_Active = 0
        efs_Inactive
        efs_NewRecord
    End Enum

    Public Enum eAxisMode
        eam_Time = 1
        eam_Blocknumber
    End Enum

    Public Enum eRecordingMode
        erm_StartRecording = 1
        erm_StopRecording
        erm_StartPlayback
        erm_StopPlayback
        erm_GoToFirst
        erm_GoToLast
        erm_GoToNext
        erm_GoToPrevious
    End Enum

    Public Enum eBlockAlign
        eba_AlignNumbersMiddle = 1
        eba_AlignNumbersLeft = 2
    End Enum
End Module

Public Class CErrorTrendItem

    Private m_FlagType As MConst.eFlagType = MConst.eFlagType.eft_Status_Info
    Public Property FlagType() As MConst.eFlagType
        Get
            Return m_FlagType
        End Get
        Set(ByVal Value As MConst.eFlagType)
            m_FlagType = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts as efs_NewRecord, so the first visible AddValue always differs from it and opens a
    ''' new series.
    ''' </summary>
    Private m_PreviousState As MConst.eFlagState = MConst.eFlagState.efs_NewRecord
    Public ReadOnly Property PreviousState() As MConst.eFlagState
        Get
            Return m_PreviousState
        End Get
    End Property

    Private m_Series As C1.Win.C1Chart.ChartDataSeries
    Public Property Series() As C1.Win.C1Chart.ChartDataSeries
        Get
            Return m_Series
        End Get
        Set(ByVal Value As C1.Win.C1Chart.ChartDataSeries)
            m_Series = Value
        End Set
    End Property

    Private m_Index As Integer
    Public Property Index() As Integer
        Get
            Return m_Index
        End Get
        Set(ByVal Value As Integer)
            m_Index = Value
        End Set
    End Property

    Private m_SeriesBlocknumber As Integer = 0
    ''' <summary>
    ''' Holds the negated Y value of the hidden first point that StartNewRecord writes for an empty
    ''' row; setBlockAlign sets it to 0.5 or 0.
    ''' </summary>
    Private m_BlockAlignOffset As Double = 0.5

    Private m_ErrorCount As Integer = 0
    Public Property ErrorCount() As Integer
        Get
            Return m_ErrorCount
        End Get
        Set(ByVal Value As Integer)
            m_ErrorCount = Value
        End Set
    End Property

    Private m_Name As String
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property BlockAlign() As Boolean
        Get
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Sub New(ByVal a_FlagType As MConst.eFlagType, ByVal a_Series As C1.Win.C1Chart.ChartDataSeries, ByVal a_index As Integer)
        m_FlagType = a_FlagType
        m_Series = a_Series
        m_Index = a_index
        MyInitialize()
    End Sub

    ''' <summary>
    ''' Colours the given series by flag type. It is called from the constructor, so a_Series must
    ''' not be Nothing there.
    ''' </summary>
    Private Sub MyInitialize()
        m_Series.LineStyle.Color = MConst.FLAG_TYPE_COLORS(m_FlagType)
    End Sub

    ''' <summary>
    ''' Starts a new series for the current item
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StartNewRecord(ByVal a_Blocknumber As Integer)
        Dim sercol As C1.Win.C1Chart.ChartDataSeriesCollection = m_Series.Group.ChartData.SeriesList
        Dim item As C1.Win.C1Chart.ChartDataSeries
        Dim i As Integer = 0
        Dim b_isEmptySeries As Boolean = True

        If sercol Is Nothing Then
            Exit Sub
        End If
        ' A row counts as empty only when no series in the whole collection has its X index yet.
        For Each item In sercol
            If item.X.Contains(m_Index) Then
                b_isEmptySeries = False
                Exit For
            End If
        Next

        If b_isEmptySeries Then
            ' A new series is added only when the collection holds none; otherwise the current
            ' m_Series receives the hidden start point.
            If sercol.Count = 0 Then
                m_Series = sercol.AddNewSeries()
            End If
            m_Series.X.Add(m_Index)
            ' With middle alignment the hidden point gets Y -0.5, and with left alignment it gets
            ' 0.
            m_Series.Y.Add(-m_BlockAlignOffset)
            m_SeriesBlocknumber = 1
            m_Series.Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
        Else
            ' The row already exists, so a hidden one-block spacer series is added, unless the
            ' previous state was already a new record.
            Me.AddValue(False, a_Blocknumber, True)
        End If

        ' Forces the next visible AddValue to open a new series, whatever state came before.
        m_PreviousState = MConst.eFlagState.efs_NewRecord
    End Sub

    Public Sub AddValue(ByVal a_State As Boolean, ByVal a_Blocknumber As Integer, Optional ByVal a_AddInvisible As Boolean = False)
        Dim serList As C1.Win.C1Chart.ChartDataSeriesCollection = m_Series.Group.ChartData.SeriesList
        Dim CState As MConst.eFlagState
        m_Series.Group.Visible = True

        If a_AddInvisible Then
            CState = MConst.eFlagState.efs_NewRecord
        ElseIf a_State Then
            CState = MConst.eFlagState.efs_Active
        Else
            CState = MConst.eFlagState.efs_Inactive
        End If

        ' Worked example after StartNewRecord: AddValue(True) opens a series coloured by flag type
        ' with Y 1. A second AddValue(True) raises that Y to 2. AddValue(False) then opens a light
        ' gray series with Y 1.
        If Not a_AddInvisible Then
            If m_PreviousState <> CState Then
                m_Series = serList.AddNewSeries
                If a_State Then
                    m_Series.LineStyle.Color = MConst.FLAG_TYPE_COLORS(m_FlagType)
                Else
                    m_Series.LineStyle.Color = MConst.FLAG_TYPE_COLORS(0)
                End If
                m_Series.X.Add(m_Index)
                m_Series.Y.Add(1)
                m_SeriesBlocknumber = 2
            Else
                If m_PreviousState <> MConst.eFlagState.efs_NewRecord Then
                    m_Series.Y(m_Series.Y.Length - 1) = CDbl(m_Series.Y(m_Series.Y.Length - 1)) + 1
                    m_SeriesBlocknumber += 1
                End If
            End If
        End If
        ' Adds a hidden spacer of length 1. It is skipped when the previous state is already
        ' efs_NewRecord, so repeated invisible calls add nothing more.
        If a_AddInvisible Then
            If m_PreviousState <> MConst.eFlagState.efs_NewRecord Then
                m_Series = serList.AddNewSeries
                m_Series.X.Add(m_Index)
                m_Series.Y.Add(1)
                m_SeriesBlocknumber = 2
                m_Series.Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
            End If
        End If
        m_PreviousState = CState
    End Sub

    Public Sub setBlockAlign(ByVal a_AlignMode As MConst.eBlockAlign)
        ' Any other mode leaves the offset unchanged. The new offset affects only later
        ' StartNewRecord calls on empty rows.
        Select Case a_AlignMode
            Case MConst.eBlockAlign.eba_AlignNumbersMiddle
                m_BlockAlignOffset = 0.5
            Case MConst.eBlockAlign.eba_AlignNumbersLeft
                m_BlockAlignOffset = 0
        End Select
    End Sub

    ''' <summary>
    ''' Leaves the chart data untouched. The next AddValue opens a new series because the state is
    ''' efs_NewRecord again.
    ''' </summary>
    Public Sub clear(ByVal a_Series As C1.Win.C1Chart.ChartDataSeries)
        m_PreviousState = MConst.eFlagState.efs_NewRecord
        m_Series = a_Series
        m_SeriesBlocknumber = 0
        m_ErrorCount = 0
    End Sub
End Class

#End Region
