' Reads named dictionary sections from a file in the application directory through IniFileReader,
' treating each item as "key=value" text. It returns them as a two-column DataTable, a Hashtable,
' an SQL CASE expression, or single lookups by key or by value. The constructor sets the reader's
' output file to the same path, so ChangeName and AddName save back to the file that was read.
' After Close the reader is gone and no other method has one to use.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Collections.Specialized
Imports System.Windows.Forms
Namespace Common.Xml
''' <summary>
''' Klasa dostępu do słowników z plików XML
''' </summary>
Public Class Dictionary


    ''' <summary>
    ''' Obiekt obsługi plików INI i XML
    ''' </summary>
    Private _xml As IniFileReader
    Public Sub New(ByVal XMLFileName As String)
        ' The file name is appended to CurrentDirectory() with no separator added, so any
        ' separator must already be on one side.
        XMLFileName = My.MyApplication.CurrentDirectory() & XMLFileName
        _xml = New IniFileReader(XMLFileName, True)
        ' Save writes to this path, and the missing-section message shows it.
        _xml.OutputFilename = XMLFileName
    End Sub


    ''' <summary>
    ''' Zamknięcie słownika i zwolnienie pamięci obiektu
    ''' </summary>
    Public Sub Close()
        _xml = Nothing
    End Sub
    ''' <param name="DictionaryName">Nazwa słownika</param>
    ''' <param name="IDTypeName">Typ ID dla pola</param>
    Public Function GetDictionaryTable(ByVal DictionaryName As String, Optional ByVal IDTypeName As String = "string") As DataTable
        Dim Sections As StringCollection = _xml.AllItemsInSection(DictionaryName)


        ' A missing section shows a message box and returns Nothing, so callers must check for
        ' Nothing.
        If Sections Is Nothing Then
            MsgBox("Brak słownika: " & DictionaryName & " w: " & _xml.OutputFilename, MsgBoxStyle.Critical, "Błędy instalacji")
            Return Nothing
        End If


        Dim dt As New DataTable(DictionaryName)


        'określenie typu ID
        Dim tp As System.Type = GetType(String)
        ' Any unlisted type name keeps the String default; for example, "int32" gives a String ID
        ' column.
        Select Case IDTypeName
            Case "string"
                tp = GetType(String)
            Case "int16"
                tp = GetType(Short)
            Case "int64", "long"
                tp = GetType(Long)
        End Select


        ' ID is column 0 and name is column 1, and the row loop fills them by these positions.
        dt.Columns.Add(New DataColumn("ID", tp))
        Dim c As New DataColumn("name", GetType(String))
        c.MaxLength = 500
        dt.Columns.Add(c)


        For Each s As String In Sections


            ' For "3=Kraków", tmp(0) is "3" and tmp(1) is "Kraków"; any text after a second '=' is
            ' dropped.
            Dim tmp() As String = s.Split("=")
            Dim dr As DataRow = dt.NewRow

            ' The string key is converted to the ID column type here; a non-numeric key in a Short
            ' or Long column makes the assignment fail.
            dr(0) = tmp(0)
            dr(1) = tmp(1)

            dt.Rows.Add(dr)

        Next


        Return dt

    End Function

    Public Function GetHashTable(ByVal DictionaryName As String) As Hashtable
        Dim Sections As StringCollection = _xml.AllItemsInSection(DictionaryName)

        ' A missing section is reported as in GetDictionaryTable.
        If Sections Is Nothing Then
            MsgBox("Brak słownika: " & DictionaryName & " w: " & _xml.OutputFilename, MsgBoxStyle.Critical, "Błędy instalacji")
            Return Nothing
        End If

        Dim ht As New Hashtable(Sections.Count)

        For Each s As String In Sections
            Dim tmp() As String = s.Split("=")
            ' Keys and values stay strings, and a duplicate key makes Hashtable.Add throw.
            ht.Add(tmp(0), tmp(1))
        Next

        Return ht

    End Function

    ''' <summary>
    ''' Zwraca string z instrukcją Case WHen Else dla konkretnego słownika
    ''' </summary>
    Public Function GetCaseString(ByVal DictionaryName As String, ByVal ForFieldName As String) As String
        Dim Sections As StringCollection = _xml.AllItemsInSection(DictionaryName)
        Dim s, Res As String
        Dim tmp() As String

        ' For items "1=Tak" and "2=Nie" with field x, the result is "CASE x WHEN 1 THEN 'Tak' WHEN
        ' 2 THEN 'Nie'  END". Keys go in unquoted, and single quotes in names are doubled.
        Res = "CASE " & ForFieldName & " "

        For Each s In Sections
            tmp = s.Split("=")
            Res = Res & "WHEN " & tmp(0) & " THEN '" & tmp(1).Replace("'", "''") & "' "
        Next

        Res = Res & " END"

        Return Res

    End Function

    ''' <summary>
    ''' Zwraca słownie dla słownika DictionaryName
    ''' dla podanego ID
    ''' </summary>
    ''' <param name="DictionaryName">Nazwa słownika</param>
    ''' <param name="ID">Numer identyfikacyjny</param>
    Public Function GetName(ByVal DictionaryName As String, ByVal ID As String) As String
        Return _xml.GetIniValue(DictionaryName, ID)
    End Function

    ''' <summary>
    ''' Zwraca ID dla słownika DictionaryName
    ''' dla podanej nazwy
    ''' </summary>
    Public Function GetId(ByVal DictionaryName As String, ByVal Name As String) As Integer
        Dim Sections As StringCollection = _xml.AllItemsInSection(DictionaryName)

        For Each s As String In Sections
            ' A match is Name found at position 1 or later in the item text, and the first such
            ' item wins. For "12=Warszawa" and "Warszawa", IndexOf is 3, so the key "12" is
            ' returned and converted to the Integer 12.
            If s.IndexOf(Name) > 0 Then
                Return s.Substring(0, s.IndexOf("="))
            End If
        Next
        ' No item matches.
        Return -1
    End Function
    Public Function ChangeName(ByVal DictionaryName As String, ByVal ID As String, ByVal NewValue As String) As Boolean
        Dim ret As Boolean = _xml.SetIniValue(DictionaryName, ID, NewValue)
        ' Each change is saved at once to OutputFilename.
        _xml.Save()
        Return ret
    End Function
    Public Function AddName(ByVal DictionaryName As String, ByVal NewValue As String) As Boolean
        ' The new key is one more than the key of the last item; if the last item is "7=Inne", the
        ' new key is 8.
        Dim ret As Boolean = _xml.SetIniValue(DictionaryName, MaxID(DictionaryName) + 1, NewValue)
        _xml.Save()
        Return ret
    End Function

    Private Function MaxID(ByVal DictionaryName As String) As Integer
        Dim Sections As StringCollection = _xml.AllItemsInSection(DictionaryName)
        ' The key is taken from the last item in section order, not from a search over all keys.
        Dim LastItem As String = Sections.Item(Sections.Count - 1)
        Return LastItem.Substring(0, LastItem.IndexOf("="))
    End Function
End Class
End Namespace
