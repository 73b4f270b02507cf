' Stand-in for the XML table set SAMSON.TurboDataSet (CTurboDataSet, CTurboDataTable); hands on to
' System.Data's DataSet.ReadXml.
Imports System.Data

Namespace SAMSON.TurboDataSet

    Public Class CTurboDataSet

        Private ReadOnly m_DataSet As New DataSet

        Public Sub readXml(ByVal a_FileName As String)
            m_DataSet.ReadXml(a_FileName)
        End Sub

        Public Function getTable(ByVal a_Index As Integer) As CTurboDataTable
            Return New CTurboDataTable(m_DataSet.Tables(a_Index))
        End Function

        Public Function getTable(ByVal a_Name As String) As CTurboDataTable
            If Not m_DataSet.Tables.Contains(a_Name) Then Throw New ArgumentException("No table " & a_Name)
            Return New CTurboDataTable(m_DataSet.Tables(a_Name))
        End Function

    End Class

    Public Class CTurboDataTable

        Private ReadOnly m_Table As DataTable

        Friend Sub New(ByVal a_Table As DataTable)
            m_Table = a_Table
        End Sub

        ''' <summary>The first row whose column holds the value, or -1.</summary>
        Public Function findRowIndex(ByVal a_Column As Integer, ByVal a_Value As String) As Integer
            For l_Row As Integer = 0 To m_Table.Rows.Count - 1
                If m_Table.Rows(l_Row)(a_Column).ToString() = a_Value Then Return l_Row
            Next
            Return -1
        End Function

        Public Function getItem(ByVal a_Column As String, ByVal a_Row As Integer) As String
            Return m_Table.Rows(a_Row)(a_Column).ToString()
        End Function

        Public Function containsColumn(ByVal a_Name As String) As Boolean
            Return m_Table.Columns.Contains(a_Name)
        End Function

        Public Function getRowCount() As Integer
            Return m_Table.Rows.Count
        End Function

    End Class

End Namespace
