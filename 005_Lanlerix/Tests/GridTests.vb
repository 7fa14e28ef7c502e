Imports System.Reflection
Imports Crownwood.Magic.Menus
Imports Lanlerix.Controls

Public Class GridTests
    ''' <summary>
    ''' Invokes the first non-public instance method with this name and argument count, so event
    ''' handlers and overloads can be reached from the test.
    ''' </summary>
    Private Shared Function Call_(ByVal owner As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim method As MethodInfo = owner.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length)
        Return method.Invoke(owner, args)
    End Function

    ''' <summary>
    ''' Searches the menu tree depth-first by Tag, walking into each command's submenu. Returns
    ''' Nothing when no command carries the tag.
    ''' </summary>
    Private Shared Function Command(ByVal commands As MenuCommandCollection, ByVal tag As String) As MenuCommand
        For Each c As MenuCommand In commands
            If CStr(c.Tag) = tag Then Return c
            Dim found As MenuCommand = Command(c.MenuCommands, tag)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Two rows share the name Beta, which mark.same relies on. The amounts 30, 5 and 12 give a
    ''' clear sort order.
    ''' </summary>
    Private Shared Function Firmy() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("id", GetType(Integer))
        dt.Columns.Add("nazwa", GetType(String))
        dt.Columns.Add("kwota", GetType(Decimal))
        dt.Rows.Add(1, "Beta", 30D)
        dt.Rows.Add(2, "Alfa", 5D)
        dt.Rows.Add(3, "Beta", 12D)
        Return dt
    End Function

    <Fact>
    Public Sub GridIsFilledSortedByHeaderSearchedMarkedAndCopied()
        Using form As New Form With {.Size = New Size(500, 300)}
            Dim grid As New dsGrid With {.Dock = DockStyle.Fill, .SortOrder = SortOrder.Ascending}
            form.Controls.Add(grid)
            form.Show()
            ' ColumnsFromDT leaves id out: Columns(0) is nazwa and Columns(1) is kwota, typed
            ' Decimal. The id becomes each item's Key.
            grid.ColumnsFromDT(Firmy())
            grid.Fill(Firmy())
            Assert.Equal(3, grid.Items.Count)
            Assert.Equal(GetType(Decimal), grid.Columns(1).DataType)

            Dim header As PictureBox = UiDriver.Find(Of PictureBox)(grid, "picHeader")
            ' x falls in the middle of the second header cell, kwota.
            Dim x As Integer = grid.Columns(0).Width + grid.Columns(1).Width \ 2
            ' The move comes first, so the pointer is over kwota when the release arrives. Sorting
            ' ascending gives 5, 12, 30, hence keys 2, 3, 1.
            Call_(grid, "picHeader_MouseMove", header, New MouseEventArgs(MouseButtons.None, 0, x, 5, 0))
            Call_(grid, "picHeader_MouseUp", header, New MouseEventArgs(MouseButtons.Left, 1, x, 5, 0))
            Assert.Equal({"2", "3", "1"}, Enumerable.Range(0, 3).Select(Function(i) grid.Items(i).Key))
            ' The insert row selected has no key to keep across the sort.
            grid.SelectedItemIndex = -2
            ' A second click on the same header reverses the order, putting 30 (key 1) first.
            Call_(grid, "picHeader_MouseUp", header, New MouseEventArgs(MouseButtons.Left, 1, x, 5, 0))
            Assert.Equal("1", grid.Items(0).Key)

            grid.SelectedItemColumnIndex = 0
            ' Find searches column 0 and matches ALF to Alfa despite the case, selecting key 2.
            Assert.True(CBool(Call_(grid, "Find", "ALF")))
            Assert.Equal("2", grid.SelectedItem.Key)

            Dim menu As PopupMenu = CType(Call_(grid, "GetDetailMenu"), PopupMenu)
            ' With no row selected, marking the current row does nothing.
            grid.SelectedItemIndex = -1
            Command(menu.MenuCommands, "mark.current").PerformClick()
            ' Row 0 is now key 1 (Beta). mark.same marks the rows with the same nazwa, the two
            ' Beta rows, and reports the count.
            grid.SelectedItemIndex = 0
            Using driver As New UiDriver(Sub(f) f.Close())
                Command(menu.MenuCommands, "mark.same").PerformClick()
                Assert.Equal({"Zaznaczono wierszy: 2"}, driver.Messages)
            End Using
            Assert.Equal(2, Enumerable.Range(0, 3).Count(Function(i) grid.Items(i).Marked))

            Command(menu.MenuCommands, "toclipboard").PerformClick()
            Dim lines() As String = Clipboard.GetText().Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal("nazwa" & vbTab & "kwota" & vbTab, lines(1))
            Assert.Equal("Beta" & vbTab & "30" & vbTab, lines(2))
        End Using
    End Sub

    ''' <summary>
    ''' The ids of the processes whose parent is this one.
    ''' </summary>
    Private Shared Function Children() As List(Of Integer)
        Dim found As New List(Of Integer)
        Dim self As Integer = Process.GetCurrentProcess().Id
        ' Reads /proc, so the helper depends on a Linux process table.
        For Each folder As String In Directory.GetDirectories("/proc")
            Try
                Dim stat As String = File.ReadAllText(Path.Combine(folder, "stat"))
                ' The command name in stat sits in parentheses and may hold spaces or parentheses,
                ' so parsing starts two characters after the last ')'. Field 0 is then the state
                ' and field 1 the parent id.
                If CInt(stat.Substring(stat.LastIndexOf(")"c) + 2).Split(" "c)(1)) = self Then found.Add(CInt(Path.GetFileName(folder)))
            Catch ex As Exception
                ' Not a process, or one that has just ended.
            End Try
        Next
        Return found
    End Function

    <Fact>
    Public Sub ExportToExcelCopiesTheTableAndStartsTheSpreadsheetProgram()
        Dim searchPath As String = Environment.GetEnvironmentVariable("PATH")
        ' The stub folder goes first on PATH, so the spreadsheet program the grid starts is found
        ' there. The old PATH is put back in Finally.
        Environment.SetEnvironmentVariable("PATH", Path.Combine(SqlStandIn.Stubs(), "Excel") & Path.PathSeparator & searchPath)
        Try
            Using form As New Form
                Dim grid As New dsGrid With {.Dock = DockStyle.Fill}
                form.Controls.Add(grid)
                form.Show()
                grid.ColumnsFromDT(Firmy())
                grid.Fill(Firmy())
                ' Children are listed before the click, so the single process that is new
                ' afterwards is the started program and can be killed.
                Dim before As List(Of Integer) = Children()
                Using driver As New UiDriver(Sub(f) f.Close())
                    Command(CType(Call_(grid, "GetDetailMenu"), PopupMenu).MenuCommands, "toexcel").PerformClick()
                    Assert.Equal({"Po uruchomieniu programu, wybierz [Wklej] w wybranym miejscu"}, driver.Messages)
                End Using
                ' The clipboard holds headers and rows in table order, tab-separated, ready to
                ' paste.
                Assert.Contains("nazwa" & vbTab & "kwota" & vbTab & vbNewLine & "Beta" & vbTab & "30" & vbTab, Clipboard.GetText())
                Process.GetProcessById(Children().Except(before).Single()).Kill()
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", searchPath)
        End Try
    End Sub
End Class
