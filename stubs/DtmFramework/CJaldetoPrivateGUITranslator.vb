' Stand-in for the DTM vendor framework's JALDETO.GUI.CJaldetoPrivateGUITranslator: the texts of a
' device function in the user's language.
Imports System.Data
Imports System.IO
Imports IKS.DTM.PrivateFunctions

Namespace JALDETO.GUI

    ''' <summary>
    ''' Reads each dictionary from AppPath\XMLData\&lt;name&gt;_&lt;language&gt;.xml, or from the _eng file when
    ''' that one is missing: its first table, the key in column 0 and the text in column "Name" (the
    ''' table CExtraction reads). A key without an entry is its own text.
    ''' </summary>
    Public Class CJaldetoPrivateGUITranslator

        Private ReadOnly m_Env As IAppEnvironment
        Private m_Language As String
        Private ReadOnly m_Files As New List(Of String)
        Private ReadOnly m_Entries As New Dictionary(Of String, String)
        Private ReadOnly m_Ctrls As New List(Of IJaldetoCtrl)

        Public Sub New(ByVal a_env As IAppEnvironment)
            m_Env = a_env
            If a_env IsNot Nothing Then m_Language = a_env.Language
        End Sub

        Public Sub AddDictionaryFile(ByVal a_Name As String)
            If m_Files.Contains(a_Name) Then Return
            m_Files.Add(a_Name)
            Load(a_Name)
        End Sub

        ''' <summary>Switches to the language and gives every registered control the text of its key.</summary>
        Public Sub RunTranslation(ByVal a_Language As String)
            If a_Language <> m_Language Then
                m_Language = a_Language
                m_Entries.Clear()
                For Each l_Name As String In m_Files
                    Load(l_Name)
                Next
            End If
            For Each l_Ctrl As IJaldetoCtrl In m_Ctrls
                If Not String.IsNullOrEmpty(l_Ctrl.TranslatorKey) Then l_Ctrl.Caption = GetEntry(l_Ctrl.TranslatorKey)
            Next
        End Sub

        Public Function GetEntry(ByVal a_Key As String) As String
            Dim l_Text As String = Nothing
            If a_Key Is Nothing Then Return ""
            If m_Entries.TryGetValue(a_Key, l_Text) Then Return l_Text
            Return a_Key
        End Function

        Public Sub RegisterCtrl(ByVal a_Ctrl As IJaldetoCtrl)
            If Not m_Ctrls.Contains(a_Ctrl) Then m_Ctrls.Add(a_Ctrl)
        End Sub

        Public Sub RegisterCtrl(ByVal a_Ctrl As IJaldetoCtrl, ByVal a_Owner As Object, ByVal a_Key As String)
            a_Ctrl.TranslatorKey = a_Key
            RegisterCtrl(a_Ctrl)
        End Sub

        Private Sub Load(ByVal a_Name As String)
            If m_Env Is Nothing Then Return
            Dim l_Base As String = (m_Env.AppPath & "\XMLData\" & a_Name & "_").Replace("\"c, Path.DirectorySeparatorChar)
            Dim l_File As String = l_Base & m_Language & ".xml"
            If Not File.Exists(l_File) Then l_File = l_Base & "eng.xml"
            If Not File.Exists(l_File) Then Return
            Dim l_Data As New DataSet
            l_Data.ReadXml(l_File)
            For Each l_Row As DataRow In l_Data.Tables(0).Rows
                m_Entries(l_Row(0).ToString()) = l_Row("Name").ToString()
            Next
        End Sub

    End Class

End Namespace
