Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Namespace Common
'klasa lekka umozliwiajca zapisywanie i odczytywanie z bazy danter do/z xml
Public Class DBXML
    'metoda zapisuje do pliku xml podana tabele
    Public Sub TableSave(ByVal ConnectionString As String, ByVal TableName As String, ByVal XmlFileName As String)
        ' Loads the table into a new DataSet and writes it, with its schema, to the file; the file
        ' is created or overwritten.
        Dim ds As New DataSet
        DsFromDatabase(ConnectionString, ds, TableName)
        WriteDsToXmlFile(ds, XmlFileName)
        ds.Dispose()
    End Sub
    'metoda zapisuje do pliku xml dane otrzymaneprzy pomocys okowenia klienta lub poprzez pole memo (odpowieni paramer)
    Public Sub TableSqlSave(ByVal ConnectionString As String, ByVal TableName As String, ByVal SelectSql As String, ByVal XmlFileName As String)
        Dim ds As New DataSet
        DsFromDatabase(ConnectionString, ds, TableName, SelectSql)
        WriteDsToXmlFile(ds, XmlFileName)
        ds.Dispose()
    End Sub
    Public Sub TablesSqlSave(ByVal ConnectionString As String, ByVal TablesSql As String(,), ByVal XmlFileName As String)
        Dim ds As New DataSet
        ' TablesSql has two rows: row 0 holds table names and row 1 their SELECT statements, one
        ' column per table. For example, {{"a","b"},{"SELECT ...","SELECT ..."}} loads two tables.
        For i As Integer = 0 To TablesSql.GetLength(1) - 1
            DsFromDatabase(ConnectionString, ds, TablesSql(0, i), TablesSql(1, i))
        Next
        WriteDsToXmlFile(ds, XmlFileName)
        ds.Dispose()
    End Sub

    Public Sub TableSave(ByVal ConnectionString As String, ByVal TableNames As String(), ByVal XmlFileName As String)
        Dim ds As New DataSet
        Dim tn As String
        For Each tn In TableNames
            DsFromDatabase(ConnectionString, ds, tn)
        Next
        WriteDsToXmlFile(ds, XmlFileName)
        ds.Dispose()
    End Sub
    'metoda parsujeXML do odpowiednich tabel
    Public Sub TableLoad(ByVal ConnectionString As String, ByVal XmlFileName As String)
        Dim ds As New DataSet
        ReadDsFromXmlFile(ds, XmlFileName)
        DsToDatabase(ConnectionString, ds)
        ds.Dispose()
    End Sub

    Private Sub WriteDsToXmlFile(ByVal DS As DataSet, ByVal OutputFileName As String)
        If DS Is Nothing Then
            Exit Sub
        End If
        Using fs As New System.IO.FileStream(OutputFileName, IO.FileMode.Create)
            ' The file is written as UTF-16.
            Dim xw As New XmlTextWriter(fs, Text.Encoding.Unicode)
            ' WriteSchema stores column types in the file, so ReadXml rebuilds typed columns instead
            ' of treating every value as a string.
            DS.WriteXml(xw, XmlWriteMode.WriteSchema)
            xw.Close()
        End Using
    End Sub
    Private Sub ReadDsFromXmlFile(ByRef DS As DataSet, ByVal InputFileName As String)
        If DS Is Nothing Then
            Exit Sub
        End If
        Using fs As New System.IO.FileStream(InputFileName, IO.FileMode.Open)
            Dim xr As New XmlTextReader(fs)
            ' With no resolver, the reader does not fetch external resources referenced by the file.
            xr.XmlResolver = Nothing
            DS.ReadXml(xr)
            xr.Close()
        End Using
    End Sub
    Private Sub DsToDatabase(ByVal ConnectionString As String, ByVal Ds As DataSet)
        ' Holds "old:new" employee id pairs for rows renumbered during this load. Only the
        ' pracownicy branch fills it, so pracownicy must come before any table with prac_id in the
        ' file, or those rows keep their old ids.
        Dim col As New Collection
        Dim dt As DataTable
        For Each dt In Ds.Tables
            ' Tables in the file with no matching user table in the database are skipped.
            If Not IsDatabaseTable(ConnectionString, dt.TableName) Then
                Continue For
            End If
            'insert do Tabeli Pracownicy Z kolumna ID trzeba oddzielnie
            If dt.TableName.ToLower = "pracownicy" Then
                ' Every insert is sent in one batch together with IDENTITY_INSERT ON, so the id
                ' from the file is written explicitly.
                Dim sqlt As String = "SET IDENTITY_INSERT " + dt.TableName + " ON" + vbCrLf
                Dim sb As New ADONET.SqlBuilder
                Dim dr As DataRow
                For Each dr In dt.Rows
                    Dim sql As String = sb.GetInsertSql("pracownicy", dr, True)
                    ' A return of 0 means the insert with the file's id failed. The row is then
                    ' retried with MAX(ID)+1, and the pair is recorded for later tables. For
                    ' example, old id 5 with MAX(ID) = 40 gives new id 41 and stores "5:41".
                    If ADONET.ExecuteQuery(ConnectionString, sqlt + sql, True) = 0 Then
                        Dim OldId As Long = dr("id")
                        Dim NewId As Long = ADONET.GetQuery(ConnectionString, "SELECT MAX(ID) as maxid FROM pracownicy", False, "ADO.NET").Rows(0)(0) + 1
                        col.Add(OldId & ":" & NewId)
                        dr("id") = NewId
                        sql = sb.GetInsertSql("pracownicy", dr, True)
                        If ADONET.ExecuteQuery(ConnectionString, sqlt + sql, True) = 0 Then
                            MsgBox("Nie mozna przenieść pracownika " & dr("nazwisko") & " " & dr("imie1"), MsgBoxStyle.Critical, "Błąd")
                        End If
                    End If
                Next
                ' SQL Server allows IDENTITY_INSERT ON for only one table per session, so it is
                ' switched off once the table is done.
                sqlt = "SET IDENTITY_INSERT " + dt.TableName + " OFF" + vbCrLf
                ADONET.ExecuteQuery(ConnectionString, sqlt, False)
                'insert do tablei pracownicy umowy - bez id
            ElseIf dt.TableName.ToLower = "pracownicyumowy" Then
                Dim sqlt As String = "SET IDENTITY_INSERT " + dt.TableName + " ON" + vbCrLf
                Dim sb As New ADONET.SqlBuilder
                Dim dr As DataRow
                For Each dr In dt.Rows
                    'Do każdego rekordu przed wsawieniem zmiana prac_id
                    ChangeID(dr, col)
                    Dim sql As String = sb.GetInsertSql("pracownicyumowy", dr, True)
                    ADONET.ExecuteQuery(ConnectionString, sqlt + sql, False)
                Next
                sqlt = "SET IDENTITY_INSERT " + dt.TableName + " OFF" + vbCrLf
                ADONET.ExecuteQuery(ConnectionString, sqlt, False)
                'insert do Tabeli szkolenia i badania - nie obslugujemy ich w xml
            ElseIf dt.TableName.ToLower = "badania" Or dt.TableName.ToLower = "szkolenia" Then

            ElseIf dt.TableName.ToLower = "pracownicybadania" Or dt.TableName.ToLower = "szkoleniapracownicy" Then

            Else
                Dim sb As New ADONET.SqlBuilder
                Dim dr As DataRow
                For Each dr In dt.Rows
                    'Do każdego rekordu przed wsawieniem zmiana prac_id
                    ChangeID(dr, col)
                    Dim sql As String = sb.GetInsertSql(dt.TableName, dr, False)
                    ADONET.ExecuteQuery(ConnectionString, sql, False)
                Next
            End If
        Next
    End Sub

    Private Function IsDatabaseTable(ByVal ConnectionString As String, ByVal TableName As String) As Boolean
        Using cn As New SqlConnection(ConnectionString)
            Using cmd As New SqlCommand("SELECT CASE WHEN OBJECT_ID(@name, 'U') IS NULL THEN 0 ELSE 1 END", cn)
                cmd.Parameters.Add("@name", SqlDbType.NVarChar, 776).Value = TableName
                cn.Open()
                Return CInt(cmd.ExecuteScalar()) = 1
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Leaves the row unchanged if it has no prac_id column or its prac_id is not in the list. Only
    ''' the first matching pair is applied; for example, with "5:41", prac_id 5 becomes 41.
    ''' </summary>
    Private Sub ChangeID(ByRef Row As DataRow, ByVal colid As Collection)
        If Not Row.Table.Columns.Contains("prac_id") Then
            Exit Sub
        End If
        Dim line As String
        For Each line In colid
            Const c As Char = ":"c
            Dim myt As String() = line.Split(c)
            Dim OldItem As Long = myt(0)
            Dim NewItem As Long = myt(1)
            If Row("prac_id") = OldItem Then
                Row("prac_id") = NewItem
                Exit For
            End If
        Next
    End Sub

    Private Sub DsFromDatabase(ByVal ConnectionString As String, ByRef Ds As DataSet, ByVal TableName As String, Optional ByVal Sql As String = "")
        ' An empty SQL string means the whole table is read.
        If Sql = "" Then
            Sql = "SELECT * FROM " & TableName
        End If
        Dim da As New SqlDataAdapter(Sql, ConnectionString)
        ' The DataTable is named after TableName, and DsToDatabase matches that name against
        ' database tables on load. Filling the same name twice appends rows to one DataTable.
        da.Fill(Ds, TableName)
        da.SelectCommand.Connection.Close()
        da.Dispose()
    End Sub
End Class
End Namespace
