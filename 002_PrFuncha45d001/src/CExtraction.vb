' Looks up localized texts in XML tables loaded through CTurboDataSet, and builds and parses
' delimited value lists. The argument-based GetTranslatedString builds a path under the
' application's XMLData folder and passes it to the string-based overload. That overload picks a
' language-specific file, falling back to the "_eng.xml" file, and reads the "Name" column of the
' row whose first column matches the id. GetValueList turns one sheet of DTMDataModel.xml into a
' "Value:Name[:BitMap];" string and translates names that start with "$". ValueListToArray,
' GetNameTextFromValueList and ReduceValueListToRange then split, search or filter such strings,
' and most errors become an empty string or False.
Imports System.IO
Imports System.Collections
Imports SAMSON.TurboDataSet
Imports System.Windows.Forms

Public Class CExtraction

#Region " GetTranslatedString "
    ''' <summary>
    ''' Argument 0 is the file base name relative to XMLData. Argument 1 carries the id in and is
    ''' overwritten with the translated text. On any exception the output is cleared and False is
    ''' returned.
    ''' </summary>
    Friend Shared Function GetTranslatedString(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean
        Try
            Dim FileName As String
            FileName = a_env.AppPath & "\XMLData\" & a_args(0).Value

            'get translated string from XML 
            a_args(1).Value = GetTranslatedString(FileName, a_args(1).Value, a_env.Language)

            ' Lookup failures inside the overload come back as "", so an empty result is the only
            ' failure signal here. A translation that is really empty is reported as False too.
            If (a_args(1).Value = "") Then
                Return False
            End If
        Catch ex As Exception
            a_args(1).Value = ""
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' a_FileName has no language suffix. For example, base "...\XMLData\Foo" with language L is
    ''' read from "...\XMLData\Foo_L.xml" if that file exists, and otherwise from
    ''' "...\XMLData\Foo_eng.xml".
    ''' </summary>
    Friend Shared Function GetTranslatedString(ByVal a_FileName As String, _
                                        ByVal a_id As String, _
                                        ByVal a_lng As String) As String
        Dim table As CTurboDataTable
        Dim ID As String
        Dim dataSet As New CTurboDataSet
        Try
            'Is chosen language file available.
            a_lng = a_lng & ".xml"

            If File.Exists((a_FileName & "_" & a_lng).Replace("\", "\\")) Then
                a_FileName = a_FileName & "_" & a_lng
            Else
                ' The fallback file is not checked for existence; any exception while reading it
                ' is caught below and yields "".
                a_FileName = a_FileName & "_eng.xml"
            End If

            dataSet.readXml(a_FileName)
            ' Only the first table in the file is searched.
            table = dataSet.getTable(0)
            Dim idx As Integer
            ' All "$" characters are stripped from the id before matching column 0, so "$msg" and
            ' "msg" find the same row.
            idx = table.findRowIndex(0, a_id.Replace("$", ""))

            If (idx >= 0) Then
                ID = table.getItem("Name", idx)
            Else
                ID = ""
            End If
            Return ID
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Overload taking the environment first: it joins AppPath, the XMLData folder and the file
    ''' base name, then looks the key up in the environment's language.
    ''' </summary>
    Friend Shared Function GetTranslatedString(ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment, _
                                     ByVal a_FileName As String, _
                                     ByVal a_key As String) As String
        Dim path As String
        path = a_env.AppPath & "\XMLData\" & a_FileName

        Dim ret As String
        ret = GetTranslatedString(path, a_key, a_env.Language)

        Return ret
    End Function

#End Region

#Region " GetValueList "
    'Liest eine Blatt aus einer TurboTable und macht einen String draus
    ' im Format: "Value1:Text1:BM;Value2:Text2:BM;"   z.B. (EchoLossSoll)   BM = Bitmap
    ' Es wird die LEXIKALISCHE Sprache genommen -> IAppEnvironment.Language = Lexical_DTM
    'DTM DataModel XML Struktur:
    ' Name=SpaceXX (unterscheidet nach Blatt)
    ' Value=yy
    ' Name = TextID 
    ' ImgName 
    Friend Shared Function GetValueList(ByVal a_TableName As String, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String

        ' Gets one entry per row. For example, rows (1,"Low") and (2,"$High") give "1:Low;2:"
        ' followed by the translation of "High".
        Dim VList As String = String.Empty
        Try
            'Load latest DTMDataModel from XMLData directory
            Dim FileName As String
            FileName = a_env.AppPath & "\XMLData\DTMDataModel.xml"

            Dim DataSet As New CTurboDataSet
            ' A missing model file shows a warning and returns an empty string instead of
            ' throwing.
            If File.Exists(FileName) Then
                Call DataSet.readXml(FileName)
            Else
                a_env.ShowMessage("DataModel.xml not found!", "Error in Function JaldetoLib.CFunctionCalls.GetValueList", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Return String.Empty
            End If

            Dim table As CTurboDataTable
            table = DataSet.getTable(a_TableName)

            Dim TransFileName As String
            ' Base name only; the translation overload appends "_<language>.xml" or "_eng.xml".
            TransFileName = a_env.AppPath & "\XMLData\DTMDataModel"

            Dim Name, Value As String
            Dim i As Integer

            Dim HasBitMap As Boolean
            Dim BitMap As String
            ' The column is checked once, so every entry in the list has the same number of
            ' fields.
            HasBitMap = table.containsColumn("BitMap")
            For i = 0 To table.getRowCount - 1
                Value = table.getItem("Value", i)
                Name = table.getItem("Name", i)
                If Name.StartsWith("$") Then
                    ' A name whose translation fails becomes empty, giving entries such as "3:;".
                    Name = GetTranslatedString(TransFileName, Name.Replace("$", ""), a_env.Language)
                End If
                If HasBitMap = True Then
                    BitMap = table.getItem("BitMap", i)
                    VList = VList & Value & ":" & Name & ":" & BitMap & ";"
                Else
                    VList = VList & Value & ":" & Name & ";"
                End If
            Next
            ' Drops the final ";". With zero rows VList is empty, so Remove throws, and the catch
            ' reports the exception and returns "".
            VList = VList.Remove(VList.Length - 1, 1)

            Return VList

        Catch ex As Exception
            a_env.ShowMessage(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Each element is the String array from splitting one entry on ":". For example,
    ''' "1:Low:b;2:High" gives {"1","Low","b"} and {"2","High"}. An empty input gives one array
    ''' holding a single "".
    ''' </summary>
    Friend Shared Function ValueListToArray(ByVal a_VList As String) As ArrayList

        Dim array As New ArrayList
        Dim words As String()
        Dim pairs As String()
        Dim i As Integer
        Try
            words = Split(a_VList, ";")
            For i = 0 To words.Length - 1
                pairs = Split(words(i), ":")

                array.Add(pairs)
            Next
        Catch ex As Exception
        End Try

        ValueListToArray = array

    End Function

    'To find the Name from a Wert
    Friend Shared Function GetNameTextFromValueList(ByVal a_VList As String, ByVal Value As String) As String
        Dim pairs(2) As String
        Dim array As ArrayList

        Try
            array = ValueListToArray(a_VList)
            Dim i As Integer
            For i = 0 To array.Count - 1
                pairs = array(i)
                ' Matching is an exact string comparison on the value field, and the first match
                ' wins. An entry with no ":" has no pairs(1), so if it matches, the catch returns
                ' "".
                If pairs(0) = Value Then
                    Return pairs(1)
                End If
            Next
            Return ""
        Catch ex As Exception
            Return ""
        End Try

    End Function

    'Reduce the a_VList to the given Range
    Friend Shared Function ReduceValueListToRange(ByVal a_VList As String, ByVal a_Range As String) As String

        Dim words As String()
        Dim pairs As String()
        Dim i As Integer
        Dim array As New ArrayList
        Dim value, Result As String
        Dim j As Integer

        Try

            ' a_Range is a comma list of single values and integer "a..b" spans. For example,
            ' "1..3,7" keeps values "1","2","3","7", so "1:A;4:B;7:C" becomes "1:A;7:C". An empty
            ' range returns the list unchanged.
            If a_Range = "" Then
                Return a_VList
            End If

            words = Split(a_Range, ",")
            For i = 0 To words.Length - 1
                pairs = Split(words(i), "..")
                If pairs.Length = 2 Then
                    ' Non-numeric bounds make CInt throw, and the whole call returns "". If the
                    ' first bound is larger, the span adds nothing.
                    For j = CInt(pairs(0)) To CInt(pairs(1))
                        array.Add(CStr(j))
                    Next
                Else
                    array.Add(pairs(0))
                End If
            Next

            words = Split(a_VList, ";")
            For i = 0 To words.Length - 1
                pairs = Split(words(i), ":")
                ' The comparison is string-based, so an entry value "07" does not match range
                ' value "7".
                If array.Contains(pairs(0)) Then
                    Result = Result & words(i) & ";"
                End If
            Next
            ' When no entry matches, Result is still unset, this line throws, and the catch
            ' returns "".
            Return Result.Remove(Result.Length - 1, 1)
        Catch ex As Exception
            Return ""
        End Try

    End Function

#End Region

End Class
