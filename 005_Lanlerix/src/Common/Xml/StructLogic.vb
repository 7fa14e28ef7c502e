' Reads form descriptions from an XML file in the application directory and reloads the file into
' a new DataSet on every call. Rows of the "section" table are matched on the text in column 1
' against a form name. GetHeaderItem returns one column of the matching row, and GetItems returns
' that row's children through the "section_item" relation that ReadXml infers from nested item
' elements. Only the file path is kept, so changes to the file show on the next call.
Imports System.Xml
Namespace Common.Xml
Public Class StructLogic
    Private _XMLFileName As String
    Private _SectionName As String = "section"

    Public Sub New(ByVal XMLFileName As String)
        _XMLFileName = My.MyApplication.CurrentDirectory() & XMLFileName
    End Sub

    Public Function GetCaption(ByVal FormName As String) As String
        Return GetHeaderItem(FormName, 2)
    End Function
    Public Function GetDatabaseName(ByVal FormName As String) As String
        Return GetHeaderItem(FormName, 3)
    End Function
    Public Function GetTyp(ByVal FormName As String) As Integer
        ' The text in column 4 is converted to Integer, and non-numeric text makes the conversion
        ' fail.
        Return GetHeaderItem(FormName, 4)
    End Function
    Public Function GetKryteria(ByVal FormName As String) As Integer
        Return GetHeaderItem(FormName, 5)
    End Function
    Public Function GetItems(ByVal FormName As String) As DataRow()
        Dim ds As New DataSet

        ds.ReadXml(_XMLFileName)


        For i As Integer = 0 To ds.Tables.Item(_SectionName).Rows.Count - 1
            If ds.Tables.Item(_SectionName).Rows(i).Item(1).ToString = FormName Then
                Return ds.Tables.Item(_SectionName).Rows(i).GetChildRows(_SectionName & "_item")
            End If
        Next
        ' Nothing means no row matched; GetItem indexes this result directly with a zero-based
        ' Indeks.
        Return Nothing
    End Function
    Public Function GetItem(ByVal FormName As String, ByVal Indeks As Integer) As DataRow
        Return GetItems(FormName)(Indeks)
    End Function
    Private Function GetHeaderItem(ByVal FormName As String, ByVal Index As Integer) As String
        Dim ds As New DataSet

        ds.ReadXml(_XMLFileName)


        For i As Integer = 0 To ds.Tables.Item(_SectionName).Rows.Count - 1
            If ds.Tables.Item(_SectionName).Rows(i).Item(1).ToString = FormName Then
                Return ds.Tables.Item(_SectionName).Rows(i).Item(Index).ToString()
            End If

        Next
        ' If no row matches, the form name itself is returned, so GetCaption falls back to it.
        Return FormName
    End Function
End Class
End Namespace
