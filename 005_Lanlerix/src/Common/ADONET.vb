Imports System.Data.SqlClient
Namespace Common
Public Class ADONET

    ''' <summary>
    ''' Picks the statement UpdateRow builds: Add gives an INSERT followed by an ID lookup, Change
    ''' gives an UPDATE by ID, and Delete gives a DELETE by ID, but only after AllowDelete agrees.
    ''' </summary>
    Public Enum UpdateRowType
        Add
        Change
        Delete
    End Enum

#Region "Tworzenie Connection"

    ''' <summary>
    ''' Builds a Windows-authentication connection string. Both Nothing and "" compare equal to ""
    ''' in VB, so either one falls back to localhost. Example: Server "" and DatabaseName "Sales"
    ''' give "Data Source=localhost;Integrated Security=SSPI;Initial Catalog=Sales".
    ''' </summary>
    Public Shared Function BuildConnection(ByVal Server As String, ByVal DatabaseName As String) As String
        If Server = "" Then Server = "localhost"
        Return "Data Source=" & Server & ";Integrated Security=SSPI;Initial Catalog=" & DatabaseName
    End Function

    ''' <summary>
    ''' Auth chooses a SQL login (True) or integrated security (False). When Auth is False, User and
    ''' Pwd are ignored. When Auth is True, the login and password go into the string as given.
    ''' </summary>
    Public Shared Function BuildConnection(ByVal Server As String, ByVal DatabaseName As String, ByVal Auth As Boolean, ByVal User As String, ByVal Pwd As String) As String
        Dim Result As String = ""

        If Server = "" Then Server = "localhost"

        If Auth = False Then
            Result = "data source=" & Server & ";integrated security=SSPI;initial catalog=" & DatabaseName & ";persist security info=False;"
        Else
            Result = "data source=" & Server & _
                     ";password=" & Pwd & _
                     ";initial catalog=" & DatabaseName & _
                     ";persist security info=True;user id=" & User
        End If

        Return Result
    End Function

#End Region

#Region "Zapytania INSERT UPDATE DELETE"

    ''' <summary>
    ''' Opens a new connection for each call and returns the row count from ExecuteNonQuery.
    ''' ExecuteNonQuery reports -1 for statements that count no rows. Every failure path returns 0,
    ''' so callers such as UpdateRow see a failure the same way as a statement that touched no rows.
    ''' </summary>
    Public Shared Function ExecuteQuery(ByVal ConnectionString As String, ByVal SqlQuery As String, Optional ByVal SilentMode As Boolean = False) As Integer
        Dim CN As New SqlConnection(ConnectionString)
        Dim CMD As SqlCommand
        Dim S As String

        Try
            CN.Open()
        Catch
            MsgBox("Nie udalo się otworzyć połączenia", MsgBoxStyle.Critical, "AdoNET.ExecuteQuery")
            ' Returning Nothing from an Integer function yields 0.
            Return Nothing
        End Try

        CMD = New SqlCommand(SqlQuery, CN)

        Try
            Return CMD.ExecuteNonQuery()
        Catch ex As SqlException
            If SilentMode = False Then
                S = "Błąd: (" & ex.Number & ") " & ex.Message & vbNewLine & vbNewLine
                S &= "Sql source:" & vbNewLine & SqlQuery & vbNewLine
                S &= vbNewLine & "w: ExecuteQuery" & vbNewLine & vbNewLine
                ' BezHasla strips the password before the connection string is shown on screen.
                S &= "CN:" & BezHasla(ConnectionString) & vbNewLine

                MsgBox(S, MsgBoxStyle.Exclamation, "ADO.NET")
            End If
            Return 0
        Catch ex As Exception
            If SilentMode = False Then
                S = "Błąd: " & ex.Message & vbNewLine & vbNewLine
                S &= "Sql source:" & vbNewLine & SqlQuery & vbNewLine
                S &= vbNewLine & "w: ExecuteQuery" & vbNewLine & vbNewLine
                S &= "CN:" & BezHasla(ConnectionString) & vbNewLine

                MsgBox(S, MsgBoxStyle.Exclamation, "ADO.NET")
            End If
            Return 0
        Finally
            CMD.Dispose()
            CN.Close()
            CN.Dispose()
        End Try
    End Function

#End Region

#Region "Zapytania SELECT"

    ''' <summary>
    ''' Fills a DataTable from the query and always returns it. After an error, the table holds
    ''' whatever was read before the failure, which is often nothing. Callers therefore cannot tell
    ''' a failed query from an empty result, and IsRecord depends on exactly this. TitleMsg only
    ''' sets the caption of the message box.
    ''' </summary>
    Public Shared Function GetQuery(ByVal ConnectionString As String, ByVal Query As String, Optional ByVal SilentMode As Boolean = False, Optional ByVal TitleMsg As String = "ADO.NET") As DataTable
        Dim S As String
        Dim DA As New SqlDataAdapter(Query, ConnectionString)
        Dim DT As New DataTable

        Try
            ' The connection is opened here explicitly. Fill leaves an already-open connection
            ' open, so it is closed in Finally instead of by Fill.
            DA.SelectCommand.Connection.Open()

            DA.Fill(DT)

        Catch ex As SqlException
            If SilentMode = False Then
                S = "Błąd: (" & ex.Number & ") " & ex.Message & vbNewLine & vbNewLine
                S &= "Sql source:" & vbNewLine & Query & vbNewLine
                S &= vbNewLine & "w: GetQuery" & vbNewLine & vbNewLine
                S &= "CN:" & BezHasla(ConnectionString) & vbNewLine

                MsgBox(S, MsgBoxStyle.Exclamation, TitleMsg)
            End If
        Catch ex As Exception
            If SilentMode = False Then
                S = "Błąd: " & ex.Message & vbNewLine & vbNewLine
                S &= "Sql source:" & vbNewLine & Query & vbNewLine
                S &= vbNewLine & "w: GetQuery"
                S &= "CN:" & BezHasla(ConnectionString) & vbNewLine

                MsgBox(S, MsgBoxStyle.Exclamation, TitleMsg)
            End If
        Finally
            ' Close may be called on a connection that never opened, so this line is reached
            ' without error even when Open failed.
            DA.SelectCommand.Connection.Close()
            DA.Dispose()
        End Try

        Return DT
    End Function

#End Region

    ''' <summary>
    ''' Appends SELECT SCOPE_IDENTITY() to the caller's batch and reads column 0 of the first row as
    ''' the new identity. SqlQuery must therefore be a statement that produces no result set of its
    ''' own. This method has no Try, so any error reaches the caller, while Using still disposes the
    ''' connection.
    ''' </summary>
    Public Shared Function ExecuteInsertQuery(ByVal ConnectionString As String, ByVal SqlQuery As String, ByVal TableName As String) As Long
        SqlQuery &= vbCrLf & "SELECT SCOPE_IDENTITY() AS ID"

        Using CN As New SqlConnection(ConnectionString)
            CN.Open()

            Dim CMD As New SqlCommand(SqlQuery, CN)
            Dim DR As SqlDataReader = CMD.ExecuteReader()
            DR.Read()

            ' If the batch inserted no identity value, SCOPE_IDENTITY returns NULL, and converting
            ' that DBNull to Long raises an exception here.
            Dim ID As Long = DR.GetValue(0)

            DR.Close()
            CMD.Dispose()
            CN.Close()
            CN.Dispose()

            Return ID
        End Using
    End Function

    ''' <summary>
    ''' Tworzenie słowników
    ''' </summary>
    ''' <param name="DictionaryDT">DataTabela ze słownikiem</param>
    ''' <param name="ForFieldName">Nazwa pola dla którego ma powstać CASE</param>
    Public Shared Function GetCaseString(ByVal DictionaryDT As DataTable, ByVal ForFieldName As String) As String
        ' Turns a two-column dictionary table into a T-SQL select item with an alias, using column
        ' 0 as the key and column 1 as the label. Keys are inserted without quotes, so they must
        ' be valid SQL literals. Example: rows (1,"Yes") and (2,"No") with ForFieldName "Status"
        ' give "Status=CASE Status WHEN 1 THEN 'Yes' WHEN 2 THEN 'No'  END". An empty table gives
        ' a CASE with no WHEN.
        Dim Result As String = ForFieldName & "=CASE " & ForFieldName & " "
        For Each row As DataRow In DictionaryDT.Rows
            Result &= "WHEN " & row(0) & " THEN '" & row(1) & "' "
        Next
        Result &= " END"
        Return Result
    End Function

    ''' <summary>
    ''' Runs a stored procedure and returns its first result set. The caller's parameters supply
    ''' only a name and a value; their types are not used. Each name must match one that the server
    ''' reports for the procedure, including the @ prefix.
    ''' </summary>
    Public Shared Function GetTableFromStoredProcedure(ByVal ConnectionString As String, ByVal spName As String, ByVal ParamArray Parameters As SqlParameter()) As DataTable
        Using cn As New SqlConnection(ConnectionString)
            Dim cmd As New SqlCommand(spName, cn)
            Dim da As New SqlDataAdapter(cmd)
            Dim dt As New DataTable

            With cmd
                .CommandType = CommandType.StoredProcedure
                ' DeriveParameters asks the server for the procedure's parameter list. It needs
                ' both the open connection and the StoredProcedure command type that are set just
                ' above.
                .Connection.Open()

                SqlCommandBuilder.DeriveParameters(cmd)

                For i As Integer = 0 To Parameters.Length - 1
                    ' The value is matched by name into the derived collection, so the order of
                    ' the caller's parameters does not matter. A name the procedure does not have
                    ' throws from the indexer.
                    .Parameters(Parameters(i).ParameterName).Value = Parameters(i).Value
                Next

            End With
            ' Fill leaves the connection open because it was opened above. The connection is
            ' closed explicitly afterwards, and again by Using.
            da.Fill(dt)
            da.Dispose()
            cmd.Dispose()
            cmd = Nothing
            cn.Close()
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' ID is passed in both directions. It carries the target row for Change and Delete, receives
    ''' the new row's id for Add, and is set to -1 for Delete. The result is True only when exactly
    ''' one row was affected. ViewName is used both as the table in the statement and as the prefix
    ''' of the allow-delete function.
    ''' </summary>
    Public Shared Function UpdateRow(ByVal ConnectionString As String, ByVal ViewName As String, ByVal dr As DataRow, ByVal Command As UpdateRowType, ByRef ID As Long) As Boolean
        Dim ile As Integer
        Dim SQLCommand As String
        Dim TableName As String
        TableName = ViewName
        SQLCommand = ""

        Dim SqlBuilder As New SqlBuilder

        Select Case Command
            Case UpdateRowType.Add
                SQLCommand = SqlBuilder.GetInsertSql(TableName, dr)
            Case UpdateRowType.Change
                SQLCommand = SqlBuilder.GetUpdateSql(TableName, dr, ID)
            Case UpdateRowType.Delete
                ' A refused delete returns False without running anything and leaves ID unchanged.
                If AllowDelete(ConnectionString, ViewName, ID) = False Then Return False
                SQLCommand = SqlBuilder.GetDeleteSql(TableName, ID)
                ' ID becomes -1 before the DELETE runs, so the caller sees -1 even if the
                ' statement then fails.
                ID = -1
        End Select
        ile = ExecuteQuery(ConnectionString, SQLCommand)

        ' Only an inserted row has an ID to look up; of the rows with its values, the newest is the one
        ' just inserted.
        If Command = UpdateRowType.Add AndAlso ile = 1 Then
            ' GetFindSql matches every column except the key against the row's values. The insert
            ' and this lookup run on separate connections. If nothing matches, or GetQuery fails
            ' and returns an empty table, Rows(0) throws.
            Dim sql_find As String = SqlBuilder.GetFindSql(TableName, dr) & " ORDER BY id DESC"
            Dim dt_find As DataTable = GetQuery(ConnectionString, sql_find)
            ID = dt_find.Rows(0)(0)
            dt_find.Dispose()
        End If

        ' IIf returns Object, which is converted back to Boolean here. An update that hits no id,
        ' or any ExecuteQuery failure, gives 0 and therefore False.
        Return IIf(ile = 1, True, False)
    End Function

#Region "Zapytania Czy można usunąć"

    'Jeżeli jest 0 to usunięcie nie jest możliwe
    '1 lub wiecej usunięcie jest możliwe
    Private Shared Function AllowDelete(ByVal ConnectionString As String, ByVal TableName As String, ByVal ID As String) As Boolean

        ' Calls the scalar function dbo.<TableName>_allowdelete with the ID spliced in as text.
        ' The Long from UpdateRow reaches this String parameter through implicit conversion.
        Dim sql As String = "SELECT dbo." & TableName & "_allowdelete(" & ID & ") AS ile"
        Dim result As Boolean = True
        Dim da As SqlDataAdapter = New SqlDataAdapter(sql, ConnectionString)
        Dim dt As DataTable = New DataTable

        Try
            da = New SqlDataAdapter(sql, ConnectionString)
            da.SelectCommand.Connection.Open()
            da.Fill(dt)
            ' The first cell is converted to Boolean, so 0 gives False and any other number gives
            ' True. Finally still closes the adapter after this Return.
            Return dt.Rows(0)(0)
        Catch ex As Exception
            ' Any error, including a table that has no _allowdelete function, lets the delete go
            ' ahead.
            Return True
        Finally
            da.SelectCommand.Connection.Close()
            da.Dispose()
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Hands the caller an open reader, and the caller owns it. Until the reader is closed, the
    ''' connection created here stays open. Nothing is caught, so a failed Open or query throws to
    ''' the caller.
    ''' </summary>
    Public Shared Function GetQueryDR(ByVal ConnectionString As String, ByVal Query As String) As SqlDataReader
        Dim CN As New SqlConnection(ConnectionString)
        Dim CMD As New SqlCommand(Query, CN)

        CMD.Connection.Open()

        ' Closing the reader closes the connection too.
        Dim DR As SqlDataReader = CMD.ExecuteReader(CommandBehavior.CloseConnection)

        Return DR
    End Function

#Region "Pomocnicze Taki DBNull2Empty"

    ''' <summary>
    ''' Replaces only DBNull with CorrectValue, which defaults to 0. IsDBNull is False for Nothing,
    ''' so Nothing comes back unchanged. GetFieldValues passes "" here so that CorrectValue can then
    ''' decide how an empty value is written.
    ''' </summary>
    Public Shared Function CorrectNull(ByVal Value As Object, Optional ByVal CorrectValue As Object = 0) As Object
        If IsDBNull(Value) Then
            Return CorrectValue
        Else
            Return Value
        End If
    End Function

    ''' <summary>
    ''' A DBNull source leaves ToValue as it was, so the target's earlier contents act as its
    ''' default.
    ''' </summary>
    Public Shared Sub CorrectNullFill(ByRef ToValue As Object, ByVal FromValue As Object)
        If IsDBNull(FromValue) = False Then
            ToValue = FromValue
        End If
    End Sub

    ''' <summary>
    ''' Goes through GetQuery without silent mode. A failing query shows its message and, because
    ''' the returned table is empty, is reported as False.
    ''' </summary>
    Public Shared Function IsRecord(ByVal ConnectionString As String, ByVal SQL As String) As Boolean
        Return IIf(GetQuery(ConnectionString, SQL).Rows.Count > 0, True, False)
    End Function

    Public Shared Function IsRecord(ByVal Table As DataTable) As Boolean
        Return IIf(Table.Rows.Count > 0, True, False)
    End Function
#End Region

#Region "Komunikaty"

    ''' <summary>
    ''' The connection string as error messages show it: without its password.
    ''' </summary>
    Private Shared Function BezHasla(ByVal ConnectionString As String) As String
        ' The connection string is parsed by the builder, so the Password key is dropped wherever
        ' it appears in the string.
        Dim Builder As New SqlConnectionStringBuilder(ConnectionString)
        Builder.Remove("Password")
        Return Builder.ConnectionString
    End Function

    Private Shared Sub DbError(ByVal Msg As String, ByVal Source As String)
        Utility.ShowError(Msg, Source, "Lanlerix")
    End Sub

#End Region

#Region "Generator Procedur Składowanych"

    ''' <summary>
    ''' Runs SELECT * only to learn the table's column order and types. NewRow then gives an empty
    ''' row with that schema for the three generators. The output joins three CREATE PROCEDURE
    ''' scripts, each ending in GO. GO is a batch separator understood by SQL client tools, not by
    ''' T-SQL itself, so this text is for such a tool rather than for ExecuteQuery.
    ''' </summary>
    Public Shared Function GetCreateStoredProcedure(ByVal ConnectionString As String, ByVal Tablename As String) As String
        Dim SqlBuilder As New SqlBuilder
        Dim sql_table As String = "SELECT * FROM " & Tablename
        Dim dr As DataRow = GetQuery(ConnectionString, sql_table).NewRow()
        Dim Text As String = SqlBuilder.GetInsertSP(Tablename, dr)

        Text &= SqlBuilder.GetUpdateSP(Tablename, dr)
        Text &= SqlBuilder.GetDeleteSP(Tablename)

        Return Text
    End Function
    ''' <summary>
    ''' Replaces every comma with a dot. For example, "1234,5" becomes "1234.5". The input must
    ''' therefore contain no group separators.
    ''' </summary>
    Public Shared Function DBFormatNumber(ByVal Value As String) As String
        Return Value.Replace(",", ".")
    End Function

#End Region

    ''' <summary>
    ''' Reads the VB Err object, so it reports whatever error was most recently recorded there.
    ''' </summary>
    Public Shared Sub ShowError()
        Dim S As String
        S = "Błąd: " & Err.Number & " w " & Err.Source & vbNewLine
        S &= Err.Description
        MsgBox(S, MsgBoxStyle.Critical, "Błąd ADO")
    End Sub

#Region "Klasa do generacji Sql"


    ''' <summary>
    ''' Picks the name suffix and the parameter list that GetHeaderSP writes.
    ''' </summary>
    Public Enum enStoredProcedureType
        Insert = 0
        Update = 1
        Delete = 2
    End Enum

    ''' <summary>
    ''' Builds SQL as plain text, with values written in as literals by CorrectValue. Most builders
    ''' start at column 1, so column 0 of the row's table must be the key column, and the statements
    ''' that address a row by key expect it to be named id.
    ''' </summary>
    Public Class SqlBuilder

        ''' <summary>
        ''' Nieznane lets GetSqlFromValues choose between Update and Insert by checking whether the
        ''' row exists. InsertOrNone inserts only when no row matches.
        ''' </summary>
        Public Enum enSqlBuilderType
            Nieznane = 0
            Insert
            Update
            InsertOrNone
        End Enum

        ''' <summary>
        ''' Pairs names and values by index, so both arrays must be the same length and the values
        ''' must already be SQL literals. Cutting 4 characters removes the final "and " and leaves
        ''' one trailing space. Example: names {"a","b"} with values {"1","2"} give "SELECT ID FROM
        ''' T WHERE a=1 and b=2 ". At least one name is needed.
        ''' </summary>
        Public Function GetSqlFindIDFromValues(ByVal ConnectionString As String, ByVal TableName As String, ByVal WhereNames() As String, ByVal WhereValues() As String) As String
            Dim Sql As String = ""
            Sql = "SELECT ID FROM " & TableName & " WHERE "

            For i As Integer = 0 To WhereNames.Length - 1
                Sql &= WhereNames(i) & "=" & WhereValues(i) & " and "
            Next

            Sql = Sql.Substring(0, Sql.Length - 4)
            Return Sql
        End Function

        ''' <summary>
        ''' The Where pairs identify the row and the Fields pairs carry the data. Explicit Insert or
        ''' Update skip the database check. Nieznane runs the SELECT and picks Update if a row
        ''' exists and Insert if not. InsertOrNone stores an existing row's ID in FindID and returns
        ''' "", which tells the caller there is nothing to run. The Where and Fields arrays must
        ''' each be the same length as their partner.
        ''' </summary>
        Public Function GetSqlFromValues(ByVal ConnectionString As String, ByVal TableName As String, ByVal WhereNames() As String, ByVal WhereValues() As String, ByVal FieldsNames() As String, ByVal FieldsValues() As String, Optional ByVal Typ As enSqlBuilderType = enSqlBuilderType.Nieznane, Optional ByRef FindID As Long = 0) As String
            Dim Result As String = ""

            Result = "SELECT ID FROM " & TableName & " "
            Dim WhereCommande As String = "WHERE "

            For i As Integer = 0 To WhereNames.Length - 1
                WhereCommande &= WhereNames(i) & "=" & WhereValues(i) & " and "
            Next

            WhereCommande = WhereCommande.Substring(0, WhereCommande.Length - 4)
            Result &= WhereCommande

            Select Case Typ
                Case enSqlBuilderType.InsertOrNone
                    If IsRecord(ConnectionString, Result) Then
                        FindID = GetQuery(ConnectionString, Result).Rows(0)(0)
                        Return ""
                    Else
                        Typ = enSqlBuilderType.Insert
                    End If
                Case enSqlBuilderType.Nieznane
                    If IsRecord(ConnectionString, Result) Then
                        Typ = enSqlBuilderType.Update
                    Else
                        Typ = enSqlBuilderType.Insert
                    End If
            End Select


            ' The UPDATE sets only the Fields columns and reuses the WHERE clause that was built
            ' above.
            If Typ = enSqlBuilderType.Update Then
                Result = "UPDATE " & TableName & " SET "
                For i As Integer = 0 To FieldsNames.Length - 1
                    Result &= FieldsNames(i) & "=" & FieldsValues(i) & ","
                Next
                Result = Result.Substring(0, Result.Length - 1)
                Result &= " " & WhereCommande
            Else
                ' For an INSERT, the Where columns become ordinary inserted columns ahead of the
                ' Fields columns. WhereCommande is reused here as the buffer for the VALUES list.
                Result = "INSERT INTO " & TableName & " ("
                WhereCommande = " VALUES ("
                For i As Integer = 0 To WhereNames.Length - 1
                    Result &= WhereNames(i) & ","
                    WhereCommande &= WhereValues(i) & ","
                Next

                For i As Integer = 0 To FieldsValues.Length - 1
                    Result &= FieldsNames(i) & ","
                    WhereCommande &= FieldsValues(i) & ","
                Next
                Result = Result.Substring(0, Result.Length - 1)
                WhereCommande = WhereCommande.Substring(0, WhereCommande.Length - 1)

                Result &= ")" & WhereCommande & ")"
            End If
            ' This runs on the whole statement text and shortens four zero decimals to two. For
            ' example, "12.0000" becomes "12.00" and "12,0000" becomes "12,00", while "12.5000" is
            ' left as it is.
            Result = Result.Replace(",0000", ",00")
            Result = Result.Replace(".0000", ".00")
            Return Result
        End Function

        ''' <summary>
        ''' withID False leaves out column 0, so the server supplies the key. Passing True writes
        ''' column 0 as well.
        ''' </summary>
        Public Function GetInsertSql(ByVal TableName As String, ByVal Row As DataRow, Optional ByVal withID As Boolean = False) As String
            Dim Result As String = "INSERT INTO " & TableName

            Result &= " (" & GetFieldNames(Row, ",", withID) & ")"
            Result &= " VALUES (" & GetFieldValues(Row, ",", withID) & ")"
            Return Result
        End Function

        ''' <summary>
        ''' The SET list covers columns 1 onward, and ID goes into the WHERE clause. Example: for
        ''' T(id, qty Int32) with qty 5 and ID 7, the result is "UPDATE T SET qty=5 WHERE id=7",
        ''' because CorrectValue leaves a non-empty Int32 unchanged.
        ''' </summary>
        Public Function GetUpdateSql(ByVal TableName As String, ByVal Row As DataRow, ByVal ID As Long) As String
            Dim Result As String = ""

            Result = "UPDATE " & TableName
            Result &= " SET " & GetFieldNamesValues(Row, ",")
            Result &= " WHERE id=" & ID

            Return Result
        End Function

        Public Function GetDeleteSql(ByVal TableName As String, ByVal ID As Long) As String
            Dim Result As String

            Result = "DELETE FROM " & TableName & " WHERE id=" & ID

            Return Result
        End Function

        ''' <summary>
        ''' The lookup that UpdateRow uses after an insert. It joins the non-key columns with " and
        ''' ".
        ''' </summary>
        Public Function GetFindSql(ByVal TableName As String, ByVal Row As DataRow) As String
            Dim Result As String = "SELECT id FROM " & TableName

            Result &= " WHERE " & GetFieldNamesValuesFind(Row, " and ")
            Return Result
        End Function

        ''' <summary>
        ''' Needs at least one column after the key, unless withID is set. Otherwise the string is
        ''' empty, the Substring length is -1, and Substring throws.
        ''' </summary>
        Private Function GetFieldNames(ByVal Row As DataRow, ByVal Separator As String, Optional ByVal withID As Boolean = False) As String
            GetFieldNames = ""
            Dim i As Integer = 1
            If withID Then i = 0
            While i <= Row.Table.Columns.Count - 1
                GetFieldNames &= Row.Table.Columns(i).ColumnName & Separator
                i += 1
            End While
            GetFieldNames = GetFieldNames.Substring(0, GetFieldNames.Length - Separator.Length)
        End Function

        ''' <summary>
        ''' DBNull becomes "" first, and CorrectValue then writes it by type. Dates, booleans,
        ''' doubles and other non-string types become null, while Decimal becomes 0.
        ''' </summary>
        Private Function GetFieldValues(ByVal Row As DataRow, ByVal Separator As String, Optional ByVal withID As Boolean = False) As String
            GetFieldValues = ""
            Dim i As Integer = 1
            If withID Then i = 0
            Dim Value As String
            While i <= Row.Table.Columns.Count - 1
                Value = CorrectNull(Row(i), "")
                Value = CorrectValue(Row.Table.Columns(i).DataType, Value)
                GetFieldValues &= Value & Separator
                i += 1
            End While
            GetFieldValues = GetFieldValues.Substring(0, GetFieldValues.Length - Separator.Length)
        End Function

        Private Function GetFieldNamesValues(ByVal Row As DataRow, ByVal Separator As String) As String
            GetFieldNamesValues = ""
            Dim Name As String
            Dim Value As String
            With Row
                Dim i As Integer = 1
                While i <= Row.Table.Columns.Count - 1
                    Name = .Table.Columns(i).ColumnName
                    ' DBNull.ToString is "", so nulls reach CorrectValue in the same form that
                    ' GetFieldValues gives them. ToString uses the current culture for numbers and
                    ' dates.
                    Value = Row(i).ToString
                    Value = CorrectValue(Row.Table.Columns(i).DataType, Value)
                    GetFieldNamesValues &= Name & "=" & Value & Separator
                    i += 1
                End While
            End With
            GetFieldNamesValues = GetFieldNamesValues.Substring(0, GetFieldNamesValues.Length - Separator.Length)
        End Function

        Private Function GetFieldNamesValuesFind(ByVal Row As DataRow, ByVal Separator As String) As String
            GetFieldNamesValuesFind = ""
            Dim Name As String
            Dim Value As String
            With Row
                Dim i As Integer = 1
                While i <= Row.Table.Columns.Count - 1
                    Name = .Table.Columns(i).ColumnName
                    Value = Row(i).ToString
                    Value = CorrectValue(Row.Table.Columns(i).DataType, Value)
                    ' CorrectValue writes a missing value as null, and "=null" matches nothing in
                    ' a comparison, so "is null" is written instead.
                    If Value = "null" Then
                        GetFieldNamesValuesFind &= Name & " is " & Value & Separator
                    Else
                        GetFieldNamesValuesFind &= Name & "=" & Value & Separator
                    End If
                    i += 1
                End While
            End With
            GetFieldNamesValuesFind = GetFieldNamesValuesFind.Substring(0, GetFieldNamesValuesFind.Length - Separator.Length)
        End Function

        ''' <summary>
        ''' The order of the branches matters. The Double/Single branch requires a non-empty value,
        ''' so an empty double falls through to the last branch and becomes null, while an empty
        ''' Decimal becomes 0. A non-empty value of any type not listed, such as Int32, is returned
        ''' as it came. CBool reads the "True"/"False" text that ToString produced.
        ''' </summary>
        Private Function CorrectValue(ByVal Type As Type, ByVal Value As String) As String
            If Type Is GetType(String) Then
                Value = Formating.AddOgraniczniki(Value, "'")
            ElseIf Type Is GetType(Date) Then
                If Value = "" Then
                    Value = "null"
                Else
                    Value = Formating.ToDBDateFromDBString(Value)
                End If
            ElseIf Type Is GetType(Boolean) Then
                If Value = "" Then
                    Value = "null"
                Else
                    Value = Formating.ToDbBoolean(CBool(Value))
                End If
            ElseIf Type Is GetType(Decimal) Then
                If Value = "" Then
                    Value = "0"
                Else
                    Value = Formating.ToDBNumeric(CDec(Value))
                End If
            ElseIf (Type Is GetType(Double) OrElse Type Is GetType(Single)) AndAlso Value <> "" Then
                ' The text comes in the current culture, perhaps with a decimal comma.
                Value = DBFormatNumber(Value)
            ElseIf Value = "" Then
                Value = "null"
            End If
            Return Value

        End Function

        Public Function GetInsertSP(ByVal TableName As String, ByVal Row As DataRow) As String
            Dim Result As String
            Result = GetHeaderSP(enStoredProcedureType.Insert, TableName, Row)
            Result &= "INSERT INTO " & TableName
            Result &= " (" & GetFieldNamesSP(Row, ",") & ")"
            Result &= " VALUES (" & GetFieldValuesSP(Row, ",") & ")"
            Result &= vbNewLine & "GO" & vbNewLine
            Return Result

        End Function

        Public Function GetUpdateSP(ByVal TableName As String, ByVal Row As DataRow) As String
            Dim Result As String
            Result = GetHeaderSP(enStoredProcedureType.Update, TableName, Row)
            Result &= "UPDATE " & TableName
            Result &= " SET " & GetFieldNamesValuesSP(Row, ",", 1)
            Result &= " WHERE id=@param1"
            Result &= vbNewLine & "GO" & vbNewLine
            Return Result

        End Function

        Public Function GetDeleteSP(ByVal TableName As String) As String
            Dim Result As String
            Result = GetHeaderSP(enStoredProcedureType.Delete, TableName)
            Result &= "DELETE FROM " & TableName & " WHERE id=@param1"
            Result &= vbNewLine & "GO" & vbNewLine
            Return Result
        End Function

        ''' <summary>
        ''' Row is read for Insert and Update, so it may be Nothing only for Delete. Remove drops
        ''' the comma after the last parameter.
        ''' </summary>
        Private Function GetHeaderSP(ByVal type As enStoredProcedureType, ByVal TableName As String, Optional ByVal Row As DataRow = Nothing) As String
            Dim result As String = "CREATE PROCEDURE " & TableName

            Select Case type
                Case enStoredProcedureType.Insert : result &= "_insert"
                Case enStoredProcedureType.Update : result &= "_update"
                Case enStoredProcedureType.Delete : result &= "_delete"
            End Select

            result &= vbNewLine

            Select Case type
                Case enStoredProcedureType.Insert
                    Dim i As Integer = 1
                    While i <= Row.Table.Columns.Count - 1
                        result &= "@param" & i & " " & ConvertType(Row.Table.Columns(i).DataType.Name.ToString) & ","
                        i += 1
                    End While
                    result = result.Remove(result.Length - 1, 1)

                Case enStoredProcedureType.Update
                    Dim i As Integer = 0
                    While i <= Row.Table.Columns.Count - 1
                        result &= "@param" & i + 1 & " " & ConvertType(Row.Table.Columns(i).DataType.Name.ToString) & ","
                        i += 1
                    End While
                    result = result.Remove(result.Length - 1, 1)

                Case enStoredProcedureType.Delete
                    result &= "@param1 int"
            End Select

            result &= vbNewLine & "AS" & vbNewLine

            Return result
        End Function

        ''' <summary>
        ''' Maps a DataColumn type name such as "Int32" to a SQL Server type, matching without
        ''' regard to case. Every string becomes nvarchar(100) whatever its real length, Decimal
        ''' becomes money and DateTime becomes smalldatetime. An unmapped name is returned
        ''' unchanged; for example, "Guid" stays "Guid".
        ''' </summary>
        Private Function ConvertType(ByVal SystemType As String) As String
            Dim typ As String = SystemType.ToUpper
            If typ = "STRING" Then
                Return "nvarchar(100)"
            ElseIf typ = "INT32" Then
                Return "int"
            ElseIf typ = "DECIMAL" Then
                Return "money"
            ElseIf typ = "DATETIME" Then
                Return "smalldatetime"
            ElseIf typ = "BOOLEAN" Then
                Return "bit"
            ElseIf typ = "INT64" Then
                Return "bigint"
            ElseIf typ = "INT16" Then
                Return "smallint"
            ElseIf typ = "BYTE" Then
                Return "tinyint"
            ElseIf typ = "DOUBLE" Then
                Return "float"
            ElseIf typ = "SINGLE" Then
                Return "real"
            Else
                Return SystemType
            End If
        End Function

        Private Function GetFieldNamesSP(ByVal Row As DataRow, ByVal Separator As String) As String
            GetFieldNamesSP = ""
            Dim i As Integer = 1
            While i <= Row.Table.Columns.Count - 1
                GetFieldNamesSP &= Row.Table.Columns(i).ColumnName & Separator
                i += 1
            End While
            GetFieldNamesSP = GetFieldNamesSP.Substring(0, GetFieldNamesSP.Length - Separator.Length)
        End Function

        Private Function GetFieldValuesSP(ByVal Row As DataRow, ByVal Separator As String) As String
            GetFieldValuesSP = ""
            Dim Value As String
            Dim i As Integer = 1
            While i <= Row.Table.Columns.Count - 1
                If Row.Table.Columns(i).ColumnName.ToUpper <> "ID" Then
                    Value = "@param" & i
                    GetFieldValuesSP &= Value & Separator
                End If
                i += 1
            End While
            GetFieldValuesSP = GetFieldValuesSP.Substring(0, GetFieldValuesSP.Length - Separator.Length)
        End Function

        Private Function GetFieldNamesValuesSP(ByVal Row As DataRow, ByVal Separator As String, Optional ByVal Add As Integer = 0) As String
            GetFieldNamesValuesSP = ""
            Dim Name As String
            Dim Value As String
            With Row
                Dim i As Integer = 1
                While i <= Row.Table.Columns.Count - 1
                    Name = .Table.Columns(i).ColumnName
                    Value = "@param" & i + Add
                    GetFieldNamesValuesSP &= Name & "=" & Value & Separator
                    i += 1
                End While
            End With
            GetFieldNamesValuesSP = GetFieldNamesValuesSP.Substring(0, GetFieldNamesValuesSP.Length - Separator.Length)
        End Function

    End Class
#End Region
End Class
End Namespace
