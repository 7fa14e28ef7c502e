Imports System.Reflection
Imports Lanlerix.Controls.Managers

Public Class ListTests
    Private Shared Function Firmy() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("nazwa", GetType(String))
        dt.Columns.Add("ilosc", GetType(Integer))
        dt.Rows.Add(1, "Gamma", 30)
        dt.Rows.Add(2, "Alfa", 5)
        dt.Rows.Add(3, "Beta", 120)
        Return dt
    End Function

    <Fact>
    Public Sub ListViewShowsFriendlyHeadersSortsByColumnAndHidesFromItsMenu()
        XmlTests.Plik("mapowanie_lv.xml",
            "<sections><section name=""fields""><item key=""nazwa"" value=""Nazwa firmy"" /></section></sections>")
        XmlTests.Plik("menu.xml",
            "<sections><section name=""listview"" count=""1""><item id=""1"" t=""Ukryj"" C=""hide.akt"" i=""0"" p=""0"" /></section></sections>")
        Dim folder As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Try
            Using form As New Form
                Dim view As New ListView With {.View = System.Windows.Forms.View.Details, .Dock = DockStyle.Fill}
                form.Controls.Add(view)
                form.Show()
                Dim list As New ExtendedListView(view, "mapowanie_lv.xml")
                list.FillFromDT(Firmy())
                Assert.Equal({"[>] Nazwa firmy", "Ilosc"}, view.Columns.Cast(Of ColumnHeader)().Select(Function(c) c.Text))
                Assert.Equal({"Alfa", "Beta", "Gamma"}, view.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))

                Dim onColumnClick As MethodInfo = GetType(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
                onColumnClick.Invoke(view, New Object() {New ColumnClickEventArgs(1)})
                Assert.Equal({"2", "1", "3"}, view.Items.Cast(Of ListViewItem)().Select(Function(i) CStr(i.Tag)))
                Assert.Equal("[>] Ilosc", view.Columns(1).Text)
                onColumnClick.Invoke(view, New Object() {New ColumnClickEventArgs(1)})
                Assert.Equal("[<] Ilosc", view.Columns(1).Text)

                list.CurrentID = 2
                Assert.Equal(2L, list.CurrentID)
                Dim onMouseUp As MethodInfo = GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance)
                onMouseUp.Invoke(view, New Object() {New MouseEventArgs(MouseButtons.Right, 1, 10, 10, 0)})
                Dim popup As Crownwood.Magic.Menus.PopupMenu = CType(GetType(ExtendedListView).GetField("_ContextMenu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(list), Crownwood.Magic.Menus.PopupMenu)
                popup.MenuCommands(0).PerformClick()
                Assert.Equal(2, view.Items.Count)
                Assert.Equal(-1L, list.CurrentID)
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
            Dim list As New ExtendedList(combo)
            list.FillFromDT(dt)
            list.CurrentID = "9"
            Assert.Equal("Gdańsk", list.CurrentText)
            Assert.Equal(4L, list(0))

            Dim fields As New ExtendedFields(New ExtendedFieldBase() {New ExtendedFieldBase(nazwa), New ExtendedFieldBase(ilosc)})
            fields.Show(Firmy().Rows(2))
            Assert.Equal("Beta", nazwa.Text)
            Assert.Equal("120", ilosc.Text)
            Assert.Equal(BorderStyle.None, nazwa.BorderStyle)
        End Using
    End Sub
End Class
