Imports System.Reflection
Imports Lanlerix.Controls
Imports Lanlerix.Controls.Common
Imports Lanlerix.Controls.Managers

Public Class PanelMenuTests
    Private Shared Function Plik(ByVal name As String, ByVal xml As String) As String
        ' XmlTests.Plik writes the file into the application folder and returns only its name, so
        ' this wrapper joins it to the base directory to give the full path that PanelShowSection
        ' and XMLMagicMenu are handed below.
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, XmlTests.Plik(name, xml))
    End Function

    <Fact>
    Public Sub PanelsCollapseAndTheListMovesThoseBelow()
        Using form As New Form With {.Size = New Size(300, 500)}
            Dim list As New XPanelList With {.Dock = DockStyle.Fill}
            ' Both panels start unanimated, so CollapseAll and ExpandAll change heights at once
            ' and the assertions can follow directly; the animated path is tested separately at
            ' the end.
            Dim first As New XPanel With {.Animated = False, .Height = 120}
            Dim second As New XPanel With {.Animated = False, .Height = 80}
            form.Controls.Add(list)
            list.Controls.Add(first)
            list.Controls.Add(second)
            ' The form is shown before any position is read, so the list has laid its panels out
            ' and Top and Bottom hold real values.
            form.Show()
            Dim top As Integer = second.Top
            Assert.True(top >= first.Bottom)

            list.CollapseAll()
            Assert.False(first.IsExpanded)
            Assert.Equal(first.CaptionHeight, first.Height)
            ' The second panel must rise by exactly the height the first one lost. For example,
            ' with a 25-pixel caption the first panel shrinks from 120 to 25, so the second one
            ' moves up 95 pixels.
            Assert.Equal(top - (120 - first.CaptionHeight), second.Top)

            list.ExpandAll()
            Assert.True(first.IsExpanded)
            Assert.Equal(120, first.Height)
            Assert.Equal(top, second.Top)

            ' An animated collapse tells when it is done, as the instant one does.
            Dim collapsed As Boolean
            ' The handler is attached before Collapse is called, so the flag cannot miss the
            ' event.
            AddHandler first.XpanelCollapsed, Sub(x) collapsed = True
            first.Animated = True
            first.Collapse()
            ' WaitFor pumps messages until the flag is set, for at most 20 seconds, and then
            ' asserts it. An animation that never finishes fails the test here rather than hanging
            ' it.
            UiDriver.WaitFor(Function() collapsed)
            Assert.Equal(first.CaptionHeight, first.Height)
        End Using
    End Sub

    <Fact>
    Public Sub CommandPanelIsFilledFromXmlAndRaisesCommandClick()
        Dim path As String = Plik("panel.xml",
            "<sections><section name=""Kadry""><comment>Kadry i płace</comment><item key=""Pracownicy"" value=""pracownicy"" /><item key=""Listy płac"" value=""listy"" /><item key=""Pomoc"" value=""help"" /></section></sections>")
        Dim panel As New XPanelCommand
        Dim manager As New XPanelCommandManager
        manager.PanelShowSection(panel, path, "Kadry")
        Assert.Equal(3, panel.Commands.Count)
        ' A value starting with H takes image 2.
        Assert.Equal({0, 0, 2}, Enumerable.Range(0, 3).Select(Function(i) panel.Commands(i).ImageIndex))
        Assert.Equal("Pracownicy", panel.Commands(5).Text)
        Assert.Equal("Kadry i płace", panel.CaptionText)
        Assert.Equal(4, panel.ImageList.Images.Count)

        Dim clicked As String = Nothing
        AddHandler panel.CommandClick, Sub(name As String, ByRef cancel As Boolean) clicked = name
        ' ProcessClick is private and is reached by reflection. Index 1 is the second item, so
        ' CommandClick must carry its value "listy" while CurrentName takes its key text.
        panel.GetType().GetMethod("ProcessClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(panel, New Object() {1})
        Assert.Equal("listy", clicked)
        Assert.Equal("Listy płac", panel.CurrentName)

        ' A click below the last row runs no command.
        clicked = Nothing
        ' The offset is the caption height plus 75 pixels. For example, with a 25-pixel caption
        ' the point lies at y = 100, which the test treats as past the third row.
        Dim below As Integer = panel.CaptionHeight + 4 + 3 * 22 + 5
        ' A mouse move at the same point is sent before the mouse-up, as a real click would do,
        ' and both protected handlers are reached by reflection.
        GetType(XPanelCommand).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(panel, New Object() {New MouseEventArgs(MouseButtons.None, 0, 30, below, 0)})
        GetType(XPanelCommand).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(panel, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 30, below, 0)})
        Assert.Null(clicked)

        ' Asking for a section the file lacks must leave the panel with no commands, not with the
        ' previous ones.
        manager.PanelShowSection(panel, path, "Brak")
        Assert.Equal(0, panel.Commands.Count)
    End Sub

    <Fact>
    Public Sub MagicMenusAreBuiltFromMenuXml()
        Dim path As String = Plik("menu.xml",
            "<sections><section name=""glowne"" count=""3"">" &
            "<item id=""1"" t=""Plik"" C="""" i=""0"" p=""0"" /><item id=""2"" t=""Otwórz"" C=""open"" i=""0"" p=""1"" /><item id=""3"" t=""Pomoc"" C=""help"" i=""0"" p=""0"" />" &
            "</section></sections>")
        Dim menu As New XMLMagicMenu(path, "glowne")
        Dim clicked As String = Nothing
        AddHandler menu.MenuItemClick, Sub(sender As Object, command As String) clicked = command

        Dim bar As Crownwood.Magic.Menus.MenuControl = menu.CreateMenu()
        ' Only items with p="0" become bar entries. "Otwórz" has p="1" and so sits under "Plik",
        ' the item with id 1, which gives two top-level entries.
        Assert.Equal({"Plik", "Pomoc"}, bar.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
        Dim plikMenu As ToolStripMenuItem = CType(bar.Items(0), ToolStripMenuItem)
        ' Clicking the drop-down entry must raise MenuItemClick with that item's C attribute as
        ' the command.
        plikMenu.DropDownItems(0).PerformClick()
        Assert.Equal("open", clicked)

        Dim popup As Crownwood.Magic.Menus.PopupMenu = menu.CreatePopupMenu()
        Assert.Equal("Otwórz", popup.MenuCommands(0).MenuCommands(0).Text)
        ' In the popup, index 1 is the top-level "Pomoc", so its click reports "help".
        popup.MenuCommands(1).PerformClick()
        Assert.Equal("help", clicked)
    End Sub

    <Fact>
    Public Sub XmlMenuKeepsTheChosenViewFromXmlOrATable()
        ' The returned name is ignored. The menu is given only the bare name "widoki.xml" and
        ' finds the file, which was written to the application folder.
        Plik("widoki.xml", "<sections><section name=""widoki""><item t=""Wszystkie"" v=""*"" /><item t=""Aktywne"" v=""A"" /></section></sections>")
        Dim menu As New XmlMenu
        Dim shown As String = Nothing
        AddHandler menu.SelectedMenuChanged, Sub(index As Integer, text As String) shown = text
        Assert.True(menu.LoadMenuItemsFromXML("widoki.xml", "widoki", 5))
        ' Loading alone raises SelectedMenuChanged with the first item's text; no selection call
        ' is made before this check.
        Assert.Equal("Wszystkie", shown)
        menu.SetView(1)
        ' CurrentValue gives the v attribute of the chosen view, not its t text.
        Assert.Equal("A", menu.CurrentValue)

        Dim dt As New DataTable
        dt.Columns.Add("id")
        dt.Columns.Add("name")
        dt.Rows.Add("7", "Siódmy")
        Assert.True(menu.LoadMenuItemsFromDataTable(dt, 0))
        ' With a table, CurrentValue comes from the first column, which holds "7".
        Assert.Equal("7", menu.CurrentValue)
        ' A section missing from the file makes loading report False.
        Assert.False(menu.LoadMenuItemsFromXML("widoki.xml", "brak", 0))
    End Sub
End Class
