Imports System.Data

Namespace Common
Public Class FieldInformation

    Private _Dt As DataTable

    Public Sub New(ByVal ConnectionString As String, ByVal TableName As String)
        Dim sql As String = "SELECT * FROM "
        sql += "syscolumns INNER JOIN sysobjects ON syscolumns.id=sysobjects.id "
        sql += "WHERE sysobjects.name='" + Replace(TableName, "'", "''") + "'"
        _Dt = ADONET.GetQuery(ConnectionString, sql, False, "ADO.NET")
    End Sub

    Public Function FieldMaxLength(ByVal FieldName As String) As Integer
        Dim r As DataRow = GetFieldInformation(FieldName)
        ' syscolumns.length is the size in bytes, so an nvarchar column reports twice its
        ' character count.
        Return r("length")
    End Function
    Public Function IsNullAble(ByVal FieldName As String) As Boolean
        Dim r As DataRow = GetFieldInformation(FieldName)
        Return r("isnullable")
    End Function

    Private Function GetFieldInformation(ByVal FieldName As String) As DataRow

        Dim dr As DataRow

        For Each dr In _Dt.Rows
            ' Matches the first column, the column name, ignoring case. When no column matches,
            ' Nothing is returned and the callers' field lookup throws.
            If dr(0).ToString.ToUpper = FieldName.ToUpper Then
                Return dr
            End If
        Next
        Return Nothing
    End Function

End Class
End Namespace
