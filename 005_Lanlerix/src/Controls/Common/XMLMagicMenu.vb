Imports System.Windows.Forms
Imports Lanlerix.Common.Xml

Namespace Controls.Common
''' <summary>
''' Builds a main or context menu from the section of the XML file whose name matches MenuName.
''' Items that have a command raise MenuItemClick with that command when clicked.
''' </summary>
Public Class XMLMagicMenu

#Region "Definicje"
    Public Event MenuItemClick(ByVal sender As Object, ByVal Command As String)
    Private _xml As IniFileReader
    Private _XMLFileName As String
    Private _MenuName As String
    Private _MenuImageList As ImageList
#End Region

#Region "Klasy prywatne"
    Private Structure XMLMenuItem
        'zmienna przechuwujaca przeczytane elementy menu
        Public ID As Long
        Public Text As String
        Public Command As String
        Public Parent As Integer
        Public ImageIndex As Integer
    End Structure
#End Region

#Region "Konstruktory"
    Public Sub New(ByVal MenuName As String)
        ' The default file name is relative, so it is resolved against the current working
        ' directory.
        Me.New("menu.xml", MenuName)
    End Sub
    Public Sub New(ByVal XMLFileName As String, ByVal MenuName As String)
        _MenuName = MenuName
        _XMLFileName = XMLFileName
        _xml = New IniFileReader(XMLFileName, True)
    End Sub
    Public Sub New(ByVal XMLFileName As String, ByVal MenuName As String, ByVal MenuImageList As ImageList)
        Me.New(XMLFileName, MenuName)
        _MenuImageList = MenuImageList
    End Sub
#End Region

#Region "Metody publiczne"
    Public Sub Close()
        _xml = Nothing
    End Sub
    Public Function CreateMenu() As Crownwood.Magic.Menus.MenuControl
        Return pCreateMenu()
    End Function
    Public Function CreatePopupMenu() As Crownwood.Magic.Menus.PopupMenu
        Return pCreatePopupMenu()
    End Function
#End Region

#Region "Metody prywatne"
    Private Function pCreateMenu() As Crownwood.Magic.Menus.MenuControl
        Dim nMenu As New Crownwood.Magic.Menus.MenuControl
        With nMenu
            .Style = Crownwood.Magic.Common.VisualStyle.IDE
            .AnimateStyle = Crownwood.Magic.Menus.Animation.System
            .ResetColors()
            .Font = Windows.Forms.SystemInformation.MenuFont
        End With

        Dim l As Integer 'liczba rekordow rekord o id - 0 to nazwa menu
        Dim tmp_i As Integer 'zmienna po ktorej przebiega sie tabele
        Dim tmp_object_mi As Crownwood.Magic.Menus.MenuCommand
        Dim MenuItem As XMLMenuItem 'przechowuje odczytane dane dla elementu menu

        Dim tmp_collection As New Collection

        ' The item count comes from the section header, not from counting the item rows. A count
        ' larger than the number of items makes GetItem index past the end.
        l = GetMenuCount()

        'iteracja na elemetach
        For tmp_i = 1 To l

            'stworzenie elementu menu
            tmp_object_mi = New Crownwood.Magic.Menus.MenuCommand

            ' odczytaj element menu
            MenuItem = GetMenuItem(tmp_i - 1)

            'dodaj do kolekcji - trzyma wszystkie elementy menu czyli również i te
            'ktore sa innymi menu
            tmp_collection.Add(tmp_object_mi, "K" & MenuItem.ID)

            'ustaw parametry elementu menu
            With tmp_object_mi
                .Text = MenuItem.Text
                .ImageList = _MenuImageList
                .ImageIndex = MenuItem.ImageIndex
            End With

            ' Items with an empty command, such as submenu headers, get no Tag and no click
            ' handler, so they never raise MenuItemClick.
            If MenuItem.Command <> "" Then
                tmp_object_mi.Tag = MenuItem.Command
                AddHandler tmp_object_mi.Click, AddressOf Me.OnMenuItemClick
            End If
            'jeżeli rodzic jest menu głównym to podepnij element bezposrednio do menu
            'jesli nie podepnij do rodzica

            If MenuItem.Parent = 0 Then
                nMenu.MenuCommands.Add(tmp_object_mi)
            Else
                ' The parent is looked up among items already built, so a parent must come before
                ' its children in the file. A missing key makes the Collection lookup throw.
                tmp_collection("K" & MenuItem.Parent).MenuCommands.Add(tmp_object_mi)
            End If
        Next

        ' Docking at the top lets the menu sit above the form content like a standard menu bar.
        nMenu.Dock = DockStyle.Top

        Return nMenu
    End Function
    'Tworzenie menu podrecznego
    Private Function pCreatePopupMenu() As Crownwood.Magic.Menus.PopupMenu
        Dim nMenu As New Crownwood.Magic.Menus.PopupMenu
        With nMenu
            .Style = Crownwood.Magic.Common.VisualStyle.IDE

            .AnimateStyle = Crownwood.Magic.Menus.Animation.System
            .Font = Windows.Forms.SystemInformation.MenuFont
        End With

        Dim l As Integer 'liczba rekordow rekord o id - 0 to nazwa menu
        Dim tmp_i As Integer 'zmienna po ktorej przebiega sie tabele
        Dim tmp_object_mi As Crownwood.Magic.Menus.MenuCommand
        Dim MenuItem As XMLMenuItem 'przechowuje odczytane dane dla elementu menu

        Dim tmp_collection As New Collection

        l = GetMenuCount()

        'iteracja na elemetach
        For tmp_i = 1 To l

            'stworzenie elementu menu
            tmp_object_mi = New Crownwood.Magic.Menus.MenuCommand

            ' odczytaj element menu
            MenuItem = GetMenuItem(tmp_i - 1)

            'dodaj do kolekcji - trzyma wszystkie elementy menu czyli również i te
            'ktore sa innymi menu
            tmp_collection.Add(tmp_object_mi, "K" & MenuItem.ID)

            'ustaw parametry elementu menu
            With tmp_object_mi
                .Text = MenuItem.Text
                .ImageList = _MenuImageList
                .ImageIndex = MenuItem.ImageIndex
            End With

            If MenuItem.Command <> "" Then
                tmp_object_mi.Tag = MenuItem.Command
                AddHandler tmp_object_mi.Click, AddressOf Me.OnMenuItemClick
            End If
            'jeżeli rodzic jest menu głównym to podepnij element bezposrednio do menu
            'jesli nie podepnij do rodzica

            If MenuItem.Parent = 0 Then
                nMenu.MenuCommands.Add(tmp_object_mi)
            Else
                ' As in pCreateMenu, the parent must come earlier in the file than its children.
                tmp_collection("K" & MenuItem.Parent).MenuCommands.Add(tmp_object_mi)
            End If
        Next

        Return nMenu
    End Function

    Private Sub OnMenuItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Tag holds the command string that was set when the item was built. It is read late-bound
        ' from sender.
        RaiseEvent MenuItemClick(sender, sender.tag)
    End Sub
    'funkcja odczytuje ile jest elementów w menu
    Private Function GetMenuCount() As Integer
        ' Column 1 of a section row holds its name and column 2 holds its item count.
        Return CInt(GetHeaderItem(_MenuName, 2))
    End Function
    'funkcja odczytuje pojedynczy element z XML'a
    Private Function GetMenuItem(ByVal Index As Integer) As XMLMenuItem
        Dim tmp As DataRow
        tmp = GetItem(_MenuName, Index)
        ' ID is read from column "id", while the parent link is read from "p". The value p = 0
        ' attaches the item at the top level.
        GetMenuItem.ID = CLng(tmp.Item("id"))
        GetMenuItem.Text = CStr(tmp.Item("t"))
        GetMenuItem.Command = CStr(tmp.Item("C"))
        GetMenuItem.ImageIndex = CInt(tmp.Item("i"))
        GetMenuItem.Parent = CInt(tmp.Item("p"))
    End Function
    'funkcja zwraca jeden z naglowkow
    Private Function GetHeaderItem(ByVal FormName As String, ByVal Index As Integer) As String
        Dim DS As New DataSet
        Dim tmp_i As Integer
        ' The whole file is parsed again on every call. Building an n-item menu reads it n+1
        ' times, once for the count and once for each item.
        DS.ReadXml(_XMLFileName)
        For tmp_i = 0 To DS.Tables("section").Rows.Count - 1
            If DS.Tables("section").Rows(tmp_i).Item(1).ToString = FormName Then
                Return DS.Tables("section").Rows(tmp_i).Item(Index).ToString
            End If
        Next
        ' When no section name matches, the name itself is returned instead of a header value.
        Return FormName
    End Function
    'funkcja zwraca wyszystkie wpisy do menu jakie sa aktualnie przechowywane XML file
    Private Function GetItems(ByVal FormName As String) As DataRow()
        Dim DS As New DataSet
        Dim tmp_i As Integer
        DS.ReadXml(_XMLFileName)
        For tmp_i = 0 To DS.Tables("section").Rows.Count - 1
            If DS.Tables("section").Rows(tmp_i).Item(1).ToString = FormName Then
                ' DataSet.ReadXml builds the "section_item" relation from item elements nested
                ' under a section. The child rows keep their file order.
                Return DS.Tables("section").Rows.Item(tmp_i).GetChildRows("section_item")
            End If
        Next
        ' Nothing is returned when no section name matches.
        Return Nothing
    End Function
    'funkcja zwraca pojedynczy element 
    Private Function GetItem(ByVal FormName As String, ByVal Indeks As Integer) As DataRow
        Return GetItems(FormName)(Indeks)
    End Function
#End Region

End Class
End Namespace
