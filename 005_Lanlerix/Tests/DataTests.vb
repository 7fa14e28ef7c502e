Imports System.Data.SqlClient
Imports Lanlerix.Common
Imports Lanlerix.Controls
Imports Lanlerix.Controls.Managers

''' <summary>
''' The sql collection keeps these tests from running in parallel with each other and gives them the
''' shared SqlStandIn fixture.
''' </summary>
<Collection("sql")>
Public Class DataTests
    ''' <summary>
    ''' Connection string of the database made for the current test.
    ''' </summary>
    Private ReadOnly _cn As String

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets a fresh database with two firms
    ''' and two cities. Several tests rely on this and expect the next identity to be 3.
    ''' </summary>
    Public Sub New(ByVal sql As SqlStandIn)
        _cn = sql.NewDatabase()
        ' firmy.miasto holds a miasta id: Alfa is in city 1 and Beta in city 2. Later tests look
        ' these ids up as names and use them to block a deletion.
        ADONET.ExecuteQuery(_cn, "CREATE TABLE firmy (id int IDENTITY(1,1) PRIMARY KEY, nazwa nvarchar(50) NOT NULL, miasto int, obrot decimal(12,2), aktywna bit)")
        ADONET.ExecuteQuery(_cn, "CREATE TABLE miasta (id int IDENTITY(1,1) PRIMARY KEY, name nvarchar(30))")
        ADONET.ExecuteQuery(_cn, "INSERT INTO miasta (name) VALUES ('Kraków'); INSERT INTO miasta (name) VALUES ('Gdańsk')")
        ADONET.ExecuteQuery(_cn, "INSERT INTO firmy (nazwa, miasto, obrot, aktywna) VALUES ('Alfa', 1, 100.5, 1); INSERT INTO firmy (nazwa, miasto, obrot, aktywna) VALUES ('Beta', 2, 20, 0)")
    End Sub

    <Fact>
    Public Sub QueriesReadWriteAndGiveTheNewId()
        ' ExecuteQuery returns the number of rows changed, which is one for Beta.
        Assert.Equal(1, ADONET.ExecuteQuery(_cn, "UPDATE firmy SET obrot=30 WHERE nazwa='Beta'"))
        Dim table As DataTable = ADONET.GetQuery(_cn, "SELECT nazwa, obrot, aktywna FROM firmy ORDER BY nazwa")
        ' Ordered by name, row 0 is Alfa and row 1 is Beta. The bit column comes back as Boolean.
        Assert.Equal("Beta", table.Rows(1)("nazwa"))
        Assert.Equal(30D, CDec(table.Rows(1)("obrot")))
        Assert.Equal(True, table.Rows(0)("aktywna"))
        Assert.True(ADONET.IsRecord(_cn, "SELECT * FROM firmy WHERE miasto=2"))
        Assert.False(ADONET.IsRecord(_cn, "SELECT * FROM firmy WHERE miasto=9"))
        ' Closing a reader gives its connection back, so one connection serves both.
        For i As Integer = 1 To 2
            ' With Max Pool Size=1 and Connect Timeout=3, the second pass could not open a
            ' connection within three seconds if disposing the first reader left its connection in
            ' use.
            Using reader As SqlDataReader = ADONET.GetQueryDR(_cn & ";Max Pool Size=1;Connect Timeout=3", "SELECT COUNT(*) AS ile FROM firmy")
                Assert.True(reader.Read())
                ' COUNT(*) comes back as int, hence the CLng before comparing with 2L.
                Assert.Equal(2L, CLng(reader(0)))
            End Using
        Next
        ' ExecuteInsertQuery returns the identity of the new row: 3, after the seeded 1 and 2.
        Assert.Equal(3L, ADONET.ExecuteInsertQuery(_cn, "INSERT INTO firmy (nazwa) VALUES ('Gamma')", "firmy"))
        ' With True, the query on the missing table returns 0 with no UiDriver in place. Without
        ' the flag, as below, the failure is shown as a message.
        Assert.Equal(0, ADONET.ExecuteQuery(_cn, "INSERT INTO brak VALUES (1)", True))
        ' The error message names the connection, but not its password.
        Using driver As New UiDriver(Sub(f) f.Close())
            ADONET.ExecuteQuery(_cn, "INSERT INTO brak VALUES (1)")
            Assert.Contains("CN:", driver.Messages.Single())
            Assert.DoesNotContain("haslo", driver.Messages.Single())
        End Using
        ' With True, a query on a missing table yields an empty table rather than Nothing, so Rows
        ' can be read.
        Assert.Empty(ADONET.GetQuery(_cn, "SELECT * FROM brak", True).Rows)
    End Sub

    <Fact>
    Public Sub RowsAreAddedChangedAndDeletedThroughGeneratedSql()
        ' The row read for id 1 is the template. Add inserts its values as a new record and writes
        ' the new id back through the last, ByRef argument.
        Dim row As DataRow = ADONET.GetQuery(_cn, "SELECT * FROM firmy WHERE id=1").Rows(0)
        row("nazwa") = "Delta"
        Dim id As Long
        Assert.True(ADONET.UpdateRow(_cn, "firmy", row, ADONET.UpdateRowType.Add, id))
        Assert.Equal(3L, id)
        row("nazwa") = "Delta 2"
        Assert.True(ADONET.UpdateRow(_cn, "firmy", row, ADONET.UpdateRowType.Change, id))
        Assert.Equal("Delta 2", ADONET.GetQuery(_cn, "SELECT nazwa FROM firmy WHERE id=3").Rows(0)(0))
        ' Delete removes record id and then sets id to -1.
        Assert.True(ADONET.UpdateRow(_cn, "firmy", row, ADONET.UpdateRowType.Delete, id))
        Assert.Equal(-1L, id)
        Assert.False(ADONET.IsRecord(_cn, "SELECT * FROM firmy WHERE id=3"))

        ' A copy of a row gets its own new id, not the id of the row it copies.
        Dim alfa As DataRow = ADONET.GetQuery(_cn, "SELECT * FROM firmy WHERE id=1").Rows(0)
        Assert.True(ADONET.UpdateRow(_cn, "firmy", alfa, ADONET.UpdateRowType.Add, id))
        Assert.Equal(CLng(ADONET.GetQuery(_cn, "SELECT MAX(id) FROM firmy").Rows(0)(0)), id)
        Assert.NotEqual(1L, id)
        ' An insert that fails is reported and gives False.
        Using driver As New UiDriver(Sub(f) f.Close())
            ' The missing table makes the insert fail. UpdateRow returns False and shows exactly
            ' one message.
            Assert.False(ADONET.UpdateRow(_cn, "brak", alfa, ADONET.UpdateRowType.Add, id))
            Assert.Single(driver.Messages)
        End Using

        ' A fraction is written with a dot whatever the culture.
        ADONET.ExecuteQuery(_cn, "CREATE TABLE pomiary (id int IDENTITY(1,1) PRIMARY KEY, wartosc float)")
        Dim pomiar As DataRow = ADONET.GetQuery(_cn, "SELECT * FROM pomiary").NewRow()
        pomiar("wartosc") = 1.5
        ' The culture is saved here and restored in Finally, so pl-PL, with its comma decimal
        ' separator, does not leak into later code.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pl-PL")
        Try
            ' The driver closes any message the save raises, so a failure surfaces as the
            ' assertion rather than a blocked test.
            Using New UiDriver(Sub(f) f.Close())
                Assert.True(ADONET.UpdateRow(_cn, "pomiary", pomiar, ADONET.UpdateRowType.Add, id))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        ' Reading back 1.5 shows the value survived being written under a comma culture.
        Assert.Equal(1.5, CDbl(ADONET.GetQuery(_cn, "SELECT wartosc FROM pomiary").Rows(0)(0)))

        Dim builder As New ADONET.SqlBuilder
        ' The builder's SQL can be checked as text, with no database. The delete uses the id
        ' column.
        Assert.Equal("DELETE FROM firmy WHERE id=7", builder.GetDeleteSql("firmy", 7))
        ' The insert leaves out id, writes the decimal with two places (100.50), the bit as 1 and
        ' the text quoted.
        Assert.Equal("INSERT INTO firmy (nazwa,miasto,obrot,aktywna) VALUES ('Delta 2',1,100.50,1)", builder.GetInsertSql("firmy", row))
        ' The find query compares columns with the row's values, joined with "and".
        Assert.StartsWith("SELECT id FROM firmy WHERE nazwa='Delta 2' and miasto=1", builder.GetFindSql("firmy", row))
        ' Parameters are numbered by column after id: nazwa is @param1, miasto @param2 and obrot
        ' @param3, so aktywna is @param4 with type bit. GO separates the statements.
        Dim script As String = ADONET.GetCreateStoredProcedure(_cn, "firmy")
        Assert.Contains("INSERT INTO firmy", script)
        Assert.Contains("GO", script)
        Assert.Contains("@param4 bit", script)
    End Sub

    <Fact>
    Public Sub DeletionAsksTheTablesAllowDeleteFunction()
        ' Delete consults the function named after the table with _allowdelete. This one returns 0
        ' while any firm points at the city, and 1 otherwise.
        ADONET.ExecuteQuery(_cn, "CREATE FUNCTION dbo.miasta_allowdelete(@id int) RETURNS int AS BEGIN RETURN (SELECT CASE WHEN EXISTS (SELECT 1 FROM firmy WHERE miasto=@id) THEN 0 ELSE 1 END) END")
        ADONET.ExecuteQuery(_cn, "INSERT INTO miasta (name) VALUES ('Opole')")
        Dim row As DataRow = ADONET.GetQuery(_cn, "SELECT * FROM miasta WHERE id=1").Rows(0)
        ' Kraków (id 1) is used by Alfa, so the delete is refused and the record stays.
        Assert.False(ADONET.UpdateRow(_cn, "miasta", row, ADONET.UpdateRowType.Delete, 1))
        Assert.True(ADONET.IsRecord(_cn, "SELECT * FROM miasta WHERE id=1"))
        ' The id argument, not the row, picks the record. The row still holds city 1, yet id 3
        ' (Opole, unused) is removed.
        Assert.True(ADONET.UpdateRow(_cn, "miasta", row, ADONET.UpdateRowType.Delete, 3))
        Assert.False(ADONET.IsRecord(_cn, "SELECT * FROM miasta WHERE id=3"))
    End Sub

    <Fact>
    Public Sub StoredProcedureIsCalledWithItsParameters()
        ' The generated procedures declare the amount money and the date smalldatetime.
        ADONET.ExecuteQuery(_cn, "CREATE TABLE wplaty (id int IDENTITY(1,1) PRIMARY KEY, kwota decimal(12,2), data datetime)")
        ' GO is a batch separator, not T-SQL. The script is split on the GO lines and each
        ' procedure is created by its own ExecuteQuery.
        For Each procedure As String In ADONET.GetCreateStoredProcedure(_cn, "wplaty").Split({vbNewLine & "GO" & vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
            ADONET.ExecuteQuery(_cn, procedure)
        Next
        ' @param1 fills kwota and @param2 fills data, in column order. The amount has two decimals
        ' and the time has whole minutes, so both read back unchanged.
        ADONET.GetTableFromStoredProcedure(_cn, "wplaty_insert", New SqlParameter("@param1", 1234.55D), New SqlParameter("@param2", New Date(2009, 3, 15, 10, 30, 0)))
        Dim row As DataRow = ADONET.GetQuery(_cn, "SELECT kwota, data FROM wplaty").Rows(0)
        Assert.Equal(1234.55D, CDec(row("kwota")))
        Assert.Equal(New Date(2009, 3, 15, 10, 30, 0), CDate(row("data")))
    End Sub

    <Fact>
    Public Sub TablesAreSavedToXmlAndLoadedBack()
        ' A GUID name under the temp folder keeps runs from sharing a file. The file is deleted at
        ' the end.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        Dim xml As New DBXML
        ' The table is saved, emptied and loaded again, and the names come back in id order.
        xml.TableSave(_cn, "miasta", file)
        ADONET.ExecuteQuery(_cn, "DELETE FROM miasta")
        xml.TableLoad(_cn, file)
        Assert.Equal({"Kraków", "Gdańsk"}, ADONET.GetQuery(_cn, "SELECT name FROM miasta ORDER BY id").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))))

        ' The two-dimensional array pairs a table name with a query: (0,0) names the table and
        ' (1,0) is the SQL that fills it. The file therefore holds firmy with just the active
        ' firm.
        xml.TablesSqlSave(_cn, New String(,) {{"firmy"}, {"SELECT id, nazwa FROM firmy WHERE aktywna=1"}}, file)
        Dim saved As New DataSet
        saved.ReadXml(file)
        Assert.Equal("Alfa", saved.Tables("firmy").Rows.Cast(Of DataRow)().Single()("nazwa"))
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub FieldInformationGivesLengthAndNullability()
        ' FieldMaxLength reports 100 for nvarchar(50), which is two bytes per character. nazwa is
        ' NOT NULL, while obrot allows null.
        Dim info As New FieldInformation(_cn, "firmy")
        Assert.Equal(100, info.FieldMaxLength("nazwa"))
        Assert.False(info.IsNullAble("nazwa"))
        Assert.True(info.IsNullAble("obrot"))
    End Sub

    <Fact>
    Public Sub TextBoxManagerAddsEditsAndDeletesARecord()
        ' Fields in a container within a container are found too: the empty required one fails.
        Dim nested As New dsTextBox With {.Required = True}
        Dim group As New GroupBox
        group.Controls.Add(nested)
        Dim outer As New Panel
        outer.Controls.Add(group)
        Using form As New Form
            form.Controls.Add(outer)
            Dim found As New dsTextBoxManager
            found.AddControls(form)
            Assert.True(found.Validate())
        End Using

        Dim nazwa As New dsTextBox With {.DbFieldName = "nazwa", .Required = True}
        Dim obrot As New dsTextBox With {.DbFieldName = "obrot", .Type = GetType(Decimal)}
        ' Each @NAME in the SQL matches a field's DbFieldName in upper case. @ID comes from
        ' ParameterCollection.
        Dim manager As New dsTextBoxManager With {
            .ConnectionString = _cn, .TableName = "firmy",
            .SqlSelect = "SELECT * FROM firmy WHERE id=@ID ",
            .SqlInsert = "INSERT INTO firmy (nazwa, obrot) VALUES (@NAZWA , @OBROT )",
            .SqlUpdate = "UPDATE firmy SET nazwa=@NAZWA , obrot=@OBROT WHERE id=@ID ",
            .SqlDelete = "DELETE FROM firmy WHERE id=@ID "}
        ' @ID starts at 0. A successful Save of a new record writes the new identity into it,
        ' which is 3 here.
        manager.ParameterCollection.Add("@ID", SqlDbType.Int).Value = 0
        manager.AddControls(New idsControl() {nazwa, obrot})
        Dim cancel As Boolean

        ' The texts typed after Add are what Save inserts. cancel staying False shows the save
        ' went through.
        manager.CommandClick(Stale.CommandType.Add, "", cancel)
        nazwa.Text = "Omega"
        obrot.Text = "7"
        manager.CommandClick(Stale.CommandType.Save, "", cancel)
        Assert.False(cancel)
        Assert.Equal(3, CInt(manager.ParameterCollection("@ID").Value))

        ' Edit then Save runs SqlUpdate with @ID still 3. Refresh reloads through SqlSelect, and
        ' the name stays Omega.
        manager.CommandClick(Stale.CommandType.Edit, "", cancel)
        obrot.Text = "8"
        manager.CommandClick(Stale.CommandType.Save, "", cancel)
        manager.CommandClick(Stale.CommandType.Refresh, "", cancel)
        Assert.Equal("Omega", nazwa.Text)
        Assert.Equal(8D, CDec(ADONET.GetQuery(_cn, "SELECT obrot FROM firmy WHERE id=3").Rows(0)(0)))

        ' Text from a parameter keeps its letter case.
        manager.ParameterCollection.Add("@NOWA", SqlDbType.NVarChar).Value = "Omega bis"
        ' A parameter bound to no field still feeds SqlUpdate.
        manager.SqlUpdate = "UPDATE firmy SET nazwa=@NOWA WHERE id=@ID "
        manager.CommandClick(Stale.CommandType.Edit, "", cancel)
        manager.CommandClick(Stale.CommandType.Save, "", cancel)
        Assert.Equal("Omega bis", ADONET.GetQuery(_cn, "SELECT nazwa FROM firmy WHERE id=3").Rows(0)(0))

        ' The driver answers Yes to the question shown on delete. cancel stays False and record 3
        ' is gone.
        Using New UiDriver(Sub(f) f.Close()) With {.Answer = DialogResult.Yes}
            manager.CommandClick(Stale.CommandType.Delete, "", cancel)
        End Using
        Assert.False(cancel)
        Assert.False(ADONET.IsRecord(_cn, "SELECT * FROM firmy WHERE id=3"))
    End Sub

    <Fact>
    Public Sub ListsShowNamesFromTheDatabase()
        Using form As New Form
            Dim view As New ListView With {.View = System.Windows.Forms.View.Details}
            Dim combo As New dsComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
            Dim box As New ComboBox
            form.Controls.AddRange(New Control() {view, combo, box})
            form.Show()

            ' Each DictionaryNames entry lines up with a shown column after id. nazwa has none,
            ' and miasto is looked up in miasta, so city ids 1 and 2 show as Kraków and Gdańsk.
            Dim list As New ExtendedListView(view, "mapowanie_brak.xml") With {.ConnectionString = _cn, .DictionaryNames = New String() {"", "DB:miasta"}}
            list.FillFromDT(ADONET.GetQuery(_cn, "SELECT id, nazwa, miasto FROM firmy"))
            Assert.Equal({"Kraków", "Gdańsk"}, view.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text))

            ' SetData with a table takes the first column as the value and the second as the text,
            ' so index 1 gives "2".
            combo.SetData(ADONET.GetQuery(_cn, "SELECT id, name FROM miasta ORDER BY id"))
            combo.SelectedIndex = 1
            Assert.Equal("2", combo.Value)

            ' ExtendedList works on a plain ComboBox. Setting CurrentID by key selects the
            ' matching name.
            Dim names As New ExtendedList(box)
            names.FillFromDT(ADONET.GetQuery(_cn, "SELECT id, name FROM miasta ORDER BY id"))
            names.CurrentID = "2"
            Assert.Equal("Gdańsk", names.CurrentText)
        End Using
    End Sub
End Class
