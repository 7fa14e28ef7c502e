Imports System.Reflection
Imports Lanlerix.Controls.Managers

Public Class ListTests
    ''' <summary>
    ''' Alfa appears twice with different amounts. The ilosc values 5, 30, 60 and 120 sort
    ''' differently as text than as numbers.
    ''' </summary>
    Private Shared Function Firmy() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("nazwa", GetType(String))
        dt.Columns.Add("ilosc", GetType(Integer))
        dt.Columns.Add("obrot", GetType(Decimal))
        dt.Rows.Add(1, "Gamma", 30, 300D)
        dt.Rows.Add(2, "Alfa", 5, 5D)
        dt.Rows.Add(3, "Beta", 120, 20D)
        dt.Rows.Add(4, "Alfa", 60, 7.5D)
        Return dt
    End Function

    <Fact>
    Public Sub ListViewShowsFriendlyHeadersSortsByColumnAndHidesFromItsMenu()
        ' The mapping file renames the nazwa column. The other columns show their own names with a
        ' capital first letter.
        XmlTests.Plik("mapowanie_lv.xml",
            "<sections><section name=""fields""><item key=""nazwa"" value=""Nazwa firmy"" /></section></sections>")
        Dim keys As String() = {"hide.akt", "show.all", "mark.akt", "unmark.akt", "mark.different", "autosize"}
        ' Six items whose text and command are the key itself, in the order of keys, so a key's
        ' index in the array selects its command.
        XmlTests.Plik("menu.xml", "<sections><section name=""listview"" count=""6"">" &
            String.Concat(keys.Select(Function(k, i) "<item id=""" & i + 1 & """ t=""" & k & """ C=""" & k & """ i=""0"" p=""0"" />")) & "</section></sections>")
        Dim folder As String = Environment.CurrentDirectory
        ' The XML file names are relative, so the working directory is pointed at the test output
        ' folder and restored in Finally.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Try
            ' A fixed position and TopMost keep the form on screen and uncovered for the screen
            ' capture below.
            Using form As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(700, 600), .TopMost = True}
                Dim view As New ListView With {.View = System.Windows.Forms.View.Details, .Dock = DockStyle.Fill}
                form.Controls.Add(view)
                form.Show()
                Dim list As New ExtendedListView(view, "mapowanie_lv.xml")
                list.FillFromDT(Firmy())
                ' ID is not shown. The column sorted first carries [>], and the rows come in name
                ' order.
                Assert.Equal({"[>] Nazwa firmy", "Ilosc", "Obrot"}, view.Columns.Cast(Of ColumnHeader)().Select(Function(c) c.Text))
                Assert.Equal({"Alfa", "Alfa", "Beta", "Gamma"}, view.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                ' Once the list is painted (its white body), its header strip shows above it, not white.
                Dim strip As Rectangle = view.RectangleToScreen(New Rectangle(view.ClientSize.Width - 4, 8, 1, view.ClientSize.Height - 12))
                Using shot As New Bitmap(1, strip.Height)
                    UiDriver.WaitFor(Function()
                                         Graphics.FromImage(shot).CopyFromScreen(strip.Location, Point.Empty, strip.Size)
                                         Return shot.GetPixel(0, strip.Height - 1).ToArgb() = Color.White.ToArgb() AndAlso shot.GetPixel(0, 0).ToArgb() <> Color.White.ToArgb()
                                     End Function)
                End Using

                ' The right-button release goes through protected OnMouseUp as a real click would.
                ' The popup is then read from the private _ContextMenu field.
                Dim onMouseUp As MethodInfo = GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance)
                onMouseUp.Invoke(view, New Object() {New MouseEventArgs(MouseButtons.Right, 1, 10, 10, 0)})
                Dim popup As Crownwood.Magic.Menus.PopupMenu = CType(GetType(ExtendedListView).GetField("_ContextMenu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(list), Crownwood.Magic.Menus.PopupMenu)
                Dim menu As Action(Of String) = Sub(key) popup.MenuCommands(Array.IndexOf(keys, key)).PerformClick()
                list.CurrentID = 4
                ' With record 4 (Alfa) current, mark.different colours the rows whose name differs
                ' from Alfa: Beta and Gamma, the last two.
                menu("mark.different")
                Assert.Equal({False, False, True, True}, view.Items.Cast(Of ListViewItem)().Select(Function(i) i.BackColor = Color.LightGreen))

                Dim onColumnClick As MethodInfo = GetType(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
                ' Column 1 is ilosc. As numbers, 5, 30, 60, 120 give ids 2, 1, 4, 3, where text
                ' order would put 120 before 30. A second click turns [>] into [<].
                onColumnClick.Invoke(view, New Object() {New ColumnClickEventArgs(1)})
                Assert.Equal({"2", "1", "4", "3"}, view.Items.Cast(Of ListViewItem)().Select(Function(i) CStr(i.Tag)))
                Assert.Equal("[>] Ilosc", view.Columns(1).Text)
                onColumnClick.Invoke(view, New Object() {New ColumnClickEventArgs(1)})
                Assert.Equal("[<] Ilosc", view.Columns(1).Text)
                ' Amounts sort by value, not as text ("20,00" before "5,00").
                onColumnClick.Invoke(view, New Object() {New ColumnClickEventArgs(2)})
                ' Ascending by obrot, 5, 7.5, 20, 300 gives ids 2, 4, 3, 1.
                Assert.Equal({"2", "4", "3", "1"}, view.Items.Cast(Of ListViewItem)().Select(Function(i) CStr(i.Tag)))

                list.CurrentID = 4
                ' CurrentID reads back as a Long.
                Assert.Equal(4L, list.CurrentID)
                menu("mark.akt")
                ' mark.akt colours the selected row LightGreen. unmark.akt gives it LemonChiffon,
                ' not the default back colour.
                Assert.Equal(Color.LightGreen, view.SelectedItems(0).BackColor)
                menu("unmark.akt")
                Assert.Equal(Color.LemonChiffon, view.SelectedItems(0).BackColor)
                ' hide.akt removes the current row from the view, leaving no current id, so
                ' CurrentID is -1. show.all brings all four rows back.
                menu("hide.akt")
                Assert.Equal(3, view.Items.Count)
                Assert.Equal(-1L, list.CurrentID)
                menu("show.all")
                Assert.Equal(4, view.Items.Count)
                view.Columns(0).Width = 5
                ' autosize widens the 5-pixel first column to fit its text, at least 40 pixels
                ' here.
                menu("autosize")
                Assert.True(view.Columns(0).Width >= 40)
            End Using
        Finally
            Environment.CurrentDirectory = folder
        End Try
    End Sub

    <Fact>
    Public Sub ComboListAndFieldsShowTheirRows()
        Using form As New Form
            Dim combo As New ComboBox
            Dim nazwa As New TextBox With {.Tag = "nazwa"}
            Dim ilosc As New TextBox With {.Tag = "ilosc"}
            form.Controls.AddRange(New Control() {combo, nazwa, ilosc})
            form.Show()

            Dim dt As New DataTable
            dt.Columns.Add("id", GetType(Integer))
            dt.Columns.Add("name", GetType(String))
            dt.Rows.Add(4, "Kraków")
            dt.Rows.Add(9, "Gdańsk")
            ' FillFromDT takes id as the key and name as the text. The indexer gives an item's key
            ' as a Long.
            Dim list As New ExtendedList(combo)
            list.FillFromDT(dt)
            list.CurrentID = "9"
            Assert.Equal("Gdańsk", list.CurrentText)
            Assert.Equal(4L, list(0))
            ' An id with no matching item clears the selection rather than keeping Gdańsk.
            list.CurrentID = "5"
            Assert.Equal(-1, combo.SelectedIndex)

            ' Each field binds through the Tag that names a column. Show copies row 2 (Beta, 120)
            ' into the boxes, the integer as text, and leaves the boxes borderless.
            Dim fields As New ExtendedFields(New ExtendedFieldBase() {New ExtendedFieldBase(nazwa), New ExtendedFieldBase(ilosc)})
            fields.Show(Firmy().Rows(2))
            Assert.Equal("Beta", nazwa.Text)
            Assert.Equal("120", ilosc.Text)
            Assert.Equal(BorderStyle.None, nazwa.BorderStyle)
        End Using
    End Sub
End Class
