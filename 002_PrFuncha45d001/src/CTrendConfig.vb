' A user control that shows up to five trends as colored labels and lets the user recolor them,
' toggle point display and pick the x-axis mode. The constructor that takes a trend collection
' binds the labels to the trends. SetLanguage re-captions the control while keeping the selected
' mode. Every color, checkbox or mode change raises ConfigDataChanged with the stored collection,
' after the label colors have been copied into it.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports MidetraDtmPrivateFunctions
Public Class CTrendConfig
    Inherits UserControl

#Region "Construction End Destruction"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal a_Trends As CTrendControl.STrendCollection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Must follow InitializeComponent, because it reads the designer-created labels and combo
        ' box.
        MyInitialize(a_Trends)
    End Sub
#End Region

#Region "Special Events"

    Public Event ConfigDataChanged(ByVal a_Trends As CTrendControl.STrendCollection)

#End Region

#Region "Methods"

    ''' <summary>
    ''' Position i in this array pairs with position i in m_Trends.Trends, and both loops rely on
    ''' that pairing.
    ''' </summary>
    Private m_Trendlabels() As CTrendLabel
    Private m_Trends As CTrendControl.STrendCollection

    Private Sub MyInitialize(ByVal a_Trends As CTrendControl.STrendCollection)
        Dim i As Integer
     
        m_Trends = a_Trends

        'Build Lables array
        m_Trendlabels = New CTrendLabel() {CTrendLabel1, CTrendLabel2, CTrendLabel3, CTrendLabel4, CTrendLabel5}

        'Initialize trend labels
        For i = 0 To a_Trends.Trends.Length - 1
            ' Labels past the trend count keep their designer visibility.
            m_Trendlabels(i).Visible = True
            m_Trendlabels(i).Color = a_Trends.Trends(i).Color
            m_Trendlabels(i).Caption = a_Trends.Trends(i).Name
          
        Next

        cbx_TrendMode.Items.Add("Block Numbers")
        cbx_TrendMode.Items.Add("Time Stamps")
        ' Setting the index fires SelectedIndexChanged, but no outside handler can be attached yet
        ' while the constructor runs.
        cbx_TrendMode.SelectedIndex = 0

    End Sub
    Public Sub SetLanguage(ByVal a_Translator As JALDETO.GUI.CJaldetoPrivateGUITranslator, ByVal a_Trends As CTrendControl.STrendCollection)
        Label1.Text = a_Translator.GetEntry("lbl_TrendSettings")

        Label2.Text = a_Translator.GetEntry("lbl_XAxisSettings")
        Label3.Text = a_Translator.GetEntry("lbl_ShowPoints")

        Dim i As Integer
        'Set trend label captions
        For i = 0 To a_Trends.Trends.Length - 1
            m_Trendlabels(i).Caption = a_Trends.Trends(i).Name
        Next


        'fill Mode Trend-Combo
        Dim a_TrendModeCursor As Integer = cbx_TrendMode.SelectedIndex
        ' Clearing resets SelectedIndex to -1, so the saved index is restored afterwards. The
        ' translated items must keep the same order as the ones they replace.
        cbx_TrendMode.Items.Clear()
        cbx_TrendMode.Items.Add(a_Translator.GetEntry("cbx_BlockNo"))
        cbx_TrendMode.Items.Add(a_Translator.GetEntry("cbx_TimeStamps"))

        cbx_TrendMode.SelectedIndex = a_TrendModeCursor
    End Sub
    ''' <summary>
    ''' Only colors are written back. Names and other trend fields stay as they were given.
    ''' </summary>
    Private Function CreateNewConfigInfo() As CTrendControl.STrendCollection

        Dim i As Integer
        'Copy label colors back to the trends
        For i = 0 To m_Trends.Trends.Length - 1
            m_Trends.Trends(i).Color = m_Trendlabels(i).Color
        Next

        Return m_Trends
    End Function
#End Region

#Region "Events"

    ''' <summary>
    ''' One handler serves all five labels, so the sender is not needed.
    ''' </summary>
    Private Sub CTrendLabel1_SelectedColorChanged(ByVal sender As PrFunc_ha45d001.CTrendLabel, ByVal a_Color As System.Drawing.Color) Handles CTrendLabel1.SelectedColorChanged, CTrendLabel2.SelectedColorChanged, CTrendLabel3.SelectedColorChanged, CTrendLabel4.SelectedColorChanged, CTrendLabel5.SelectedColorChanged
        RaiseEvent ConfigDataChanged(CreateNewConfigInfo())
    End Sub

    Private Sub cbx_ShowPoints_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbx_ShowPoints.CheckedChanged
        RaiseEvent ConfigDataChanged(CreateNewConfigInfo())
    End Sub

    Private Sub cbx_TrendMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbx_TrendMode.SelectedIndexChanged
        RaiseEvent ConfigDataChanged(CreateNewConfigInfo())
    End Sub

#End Region

End Class
