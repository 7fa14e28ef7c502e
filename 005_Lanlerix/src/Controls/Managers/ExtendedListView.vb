' Drives a ListView from a DataTable. FillFromDT rebuilds the columns with friendly names taken
' from a mapping file. It turns each row into an item whose Tag holds the first column, translates
' columns that have a dictionary entry through database queries or XML dictionaries, then sorts,
' sizes and stripes the list. Column clicks change the sort column or direction through the nested
' comparer, which reads the column types recorded during the fill. A right-click popup, built from
' an XML menu definition, offers marking, hiding, grid lines, autosize and clipboard export.
' Connection strings, dictionary files and DictionaryNames must be set before FillFromDT, because
' the fill reads them.
Imports Lanlerix.Common

Imports Crownwood.Magic.Menus
Imports Lanlerix.Controls.Common

Imports Lanlerix.Common.Xml

Namespace Controls.Managers
Public Class ExtendedListView

    ''' <summary>
    ''' Holds one entry per displayed column, so entry i belongs to table column i+1. An empty entry
    ''' means plain formatting. Otherwise the entry is "DB:table", "DB:table:c", "DB:table:b",
    ''' "XML:key" or "XMLZ:key".
    ''' </summary>
    Private _DictionaryNames As String()
    Private _ConnectionString, _CommonConnectionString, _CommonConnectionString2 As String
    Private _XmlDIctionaryFileName As String
    Private _XmlDIctionaryFileName2 As String

    Private WithEvents _Control As ListView
    Private _ContextMenu As PopupMenu
    ''' <summary>
    ''' Declared WithEvents so that MenuItemClick receives its clicks. The popup is built from it on
    ''' the first right-click.
    ''' </summary>
    Private WithEvents _XMLmenu As New XMLMagicMenu("menu.xml", "listview")
    Private _XmlFileMapping As String
    ''' <summary>
    ''' Matched against upper-cased friendly header texts, so the entries must be upper case to hide
    ''' anything.
    ''' </summary>
    Private _InvisibleColumns As String()
    ''' <summary>
    ''' Indexed by list column, which is the table column minus one. The comparer reads it to choose
    ''' how to compare texts.
    ''' </summary>
    Private _ColumnsType As Type()
    Private _Comparer As New ListViewComparer
    Private _SortedColumn As Integer = 1
    ''' <summary>
    ''' Kept so that "show.all" can refill the list and bring back removed items.
    ''' </summary>
    Private _FilledFrom As DataTable

    Public Sub New(ByVal ConnectedControl As ListView, ByVal XMLFileMapowanie As String)
        _Control = ConnectedControl
        _XmlFileMapping = XMLFileMapowanie
        Init()
    End Sub

    ''' <summary>
    ''' Setting the WithEvents field to Nothing also unhooks the ColumnClick and MouseUp handlers.
    ''' The ListView itself is left alone.
    ''' </summary>
    Public Sub Dispose()
        _Control = Nothing
    End Sub

    Public Property CurrentID() As Long
        Get
            ' Returns -1 when nothing is selected. Otherwise it converts back the first column's
            ' text stored in the Tag, so a non-numeric id throws.
            If _Control.SelectedItems.Count = 0 Then Return -1
            Return CLng(_Control.SelectedItems(0).Tag)
        End Get
        Set(ByVal value As Long)
            ' Every item whose Tag equals the value is scrolled into view and selected. When
            ' nothing matches, the current selection is unchanged.
            For Each item As ListViewItem In _Control.Items
                If Convert.ToInt64(item.Tag) = value Then
                    item.EnsureVisible()
                    item.Selected = True
                End If
            Next
        End Set
    End Property
    Public WriteOnly Property DictionaryNames() As String()
        Set(ByVal value As String())
            _DictionaryNames = value
        End Set
    End Property
    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal Value As String)
            _ConnectionString = Value
        End Set
    End Property

    Public Property CommonConnectionString() As String
        Get
            Return _CommonConnectionString
        End Get
        Set(ByVal value As String)
            _CommonConnectionString = value
        End Set
    End Property

    Public Property CommonConnectionString2() As String
        Get
            Return _CommonConnectionString2
        End Get
        Set(ByVal value As String)
            _CommonConnectionString2 = value
        End Set
    End Property

    Public Property XmlDIctionaryFileName() As String
        Get
            Return _XmlDIctionaryFileName
        End Get
        Set(ByVal value As String)
            _XmlDIctionaryFileName = value
        End Set
    End Property

    Public Property XmlDIctionaryFileName2() As String
        Get
            Return _XmlDIctionaryFileName2
        End Get
        Set(ByVal value As String)
            _XmlDIctionaryFileName2 = value
        End Set
    End Property


    ''' <summary>
    ''' The invisible-column list is kept in the field, so later fills, including "show.all", keep
    ''' hiding the same columns.
    ''' </summary>
    Public Sub FillFromDT(ByVal dt As DataTable, ByVal InvisibleColumns As String())
        _InvisibleColumns = InvisibleColumns
        FillFromDT(dt)
    End Sub

    Public Sub FillFromDT(ByVal dt As DataTable)
        ' BeginUpdate and suspending layout avoid a redraw for every added item. The list is not
        ' hidden: under Mono a list given its columns while hidden shows no headers.
        _Control.SuspendLayout()
        _Control.BeginUpdate()
        _FilledFrom = dt

        ' The name mapping is reloaded from the file on every fill.
        Dim xmlmapowanie As New Lanlerix.Common.Xml.MapowanieNazw(_XmlFileMapping)

        _Control.Items.Clear()
        _Control.Columns.Clear()

        ' A column named ID, in any case, gets no header. The item texts below always start from
        ' table column 1, so the key is expected to be column 0.
        For Each COL As DataColumn In dt.Columns
            If COL.ColumnName.ToUpper <> "ID" Then
                Dim c As New ColumnHeader
                c.Text = xmlmapowanie.GetFriendlyName(COL.ColumnName)
                If Not _InvisibleColumns Is Nothing Then
                    If Array.IndexOf(_InvisibleColumns, c.Text.ToUpper) <> -1 Then
                        ' A width of 0 hides the column. Autosize leaves such columns at 0.
                        c.Width = 0
                    End If
                End If
                _Control.Columns.Add(c)
            End If
        Next

        ' Reused for every row: each cell of a row overwrites its slot before the item is built.
        Dim arr(dt.Columns.Count - 1) As String
        _ColumnsType = New Type(dt.Columns.Count - 1) {}
        For COL As Integer = 0 To dt.Columns.Count - 2
            ' The negated condition reads as "an entry exists and is not empty". Translated
            ' columns are typed String, so they sort as text.
            If (_DictionaryNames Is Nothing OrElse _DictionaryNames(COL) = "") = False Then
                _ColumnsType(COL) = GetType(String)
            Else
                ' Example: for a table (ID, Name, Date), slot 0 gets Name's type and slot 1 gets
                ' Date's type.
                _ColumnsType(COL) = dt.Columns(COL + 1).DataType
            End If
        Next


        Dim str As String = ""
        For Each row As DataRow In dt.Rows
            For COL As Integer = 1 To dt.Columns.Count - 1
                If (_DictionaryNames Is Nothing OrElse _DictionaryNames(COL - 1) = "") = False Then
                    ' Example: "DB:cities:c" splits into {"DB", "cities", "c"}: a source, a table
                    ' or key, and an optional connection selector.
                    Dim arr2() As String = (_DictionaryNames(COL - 1)).Split(CChar(":"))

                    Dim DictionaryType As String = arr2(0).ToUpper
                    If DictionaryType = "DB" Then
                        ' In a three-part DB entry, "c" queries CommonConnectionString and "b"
                        ' queries CommonConnectionString2.
                        If arr2.Length = 3 Then
                            Dim untype As String = arr2(2)
                            If untype = "c" Then
                                ' Reads the first field of the first returned row. An id with no
                                ' matching row makes Rows(0) throw.
                                str = CStr(Lanlerix.Common.ADONET.GetQuery(CommonConnectionString, "SELECT name FROM " & arr2(1) & " WHERE id=" & row(COL).ToString, False, "ADO.NET").Rows(0).Item(0))
                            ElseIf untype = "b" Then
                                str = CStr(Lanlerix.Common.ADONET.GetQuery(CommonConnectionString2, "SELECT name FROM " & arr2(1) & " WHERE id=" & row(COL).ToString, False, "ADO.NET").Rows(0).Item(0))
                            End If
                        Else
                            ' A two-part DB entry queries the main ConnectionString.
                            str = CStr(Lanlerix.Common.ADONET.GetQuery(ConnectionString, "SELECT name FROM " & arr2(1) & " WHERE id=" & row(COL).ToString, False, "ADO.NET").Rows(0).Item(0))
                        End If
                    ElseIf DictionaryType = "XML" Then
                        ' The dictionary file is opened again for every cell. The name is looked
                        ' up by the key from the entry and the cell's text.
                        Dim form As New Lanlerix.Common.Xml.Dictionary(_XmlDIctionaryFileName)
                        str = form.GetName(arr2(1), row(COL).ToString)
                    ElseIf DictionaryType = "XMLZ" Then
                        Dim form As New Lanlerix.Common.Xml.Dictionary(_XmlDIctionaryFileName2)
                        ' XMLZ uses the second dictionary file. A blank cell stays blank and is
                        ' not looked up.
                        str = row(COL).ToString.Trim
                        If str <> "" Then
                            str = form.GetName(arr2(1), str)
                        End If
                    End If
                Else
                    ' Columns without a dictionary entry are formatted according to their data
                    ' type.
                    str = Lanlerix.Common.Formating.GetFormatToShow(_ColumnsType(COL - 1), row(COL).ToString)
                End If
                arr(COL - 1) = str
            Next
            Dim item As New ListViewItem(arr)
            ' The Tag holds the key as text. CurrentID converts it back with CLng or
            ' Convert.ToInt64.
            item.Tag = row(0).ToString
            _Control.Items.Add(item)
        Next

        ' Sorts by the first list column unless it is hidden (width 0), in which case it sorts by
        ' the second. Columns(0) throws when the table has no columns besides ID.
        _SortedColumn = CInt(IIf(_Control.Columns(0).Width = 0, 1, 0))

        _Comparer.Column = _SortedColumn
        _Comparer.ColumnType = _ColumnsType(_SortedColumn)
        _Comparer.Sorting = SortOrder.Ascending
        ' The comparer must carry its column, type and order before Sort is called.
        _Control.ListViewItemSorter = _Comparer
        _Control.Sort()

        DelSortInAllHeader()
        ShowSortInHeader(_SortedColumn)

        ' Autosize runs after sorting, so it measures the first ten rows in sorted order. The
        ' stripes also follow the sorted order.
        Me.Autosize()
        Me.Set2Background()

        _Control.EndUpdate()
        _Control.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Single selection means CurrentID and the menu actions only ever act on SelectedItems(0).
    ''' </summary>
    Private Sub Init()
        With _Control
            .AllowColumnReorder = True
            .FullRowSelect = True
            .HideSelection = False
            .MultiSelect = False
        End With
    End Sub

    ''' <summary>
    ''' For each column, finds the text with the most characters among the first ten items, measures
    ''' it in the list font and adds 10 pixels, with a floor of 40. Example: a measured width of
    ''' 23.6 gives CInt(33.6) = 34, which is raised to 40.
    ''' </summary>
    Private Sub Autosize()
        If _Control.Items.Count = 0 Then Exit Sub

        For COL As Integer = 0 To _Control.Columns.Count - 1
            Dim maxvalue As String = _Control.Items(0).SubItems(COL).Text
            Dim actlen As String = maxvalue
            Dim ROW As Integer = 1
            While ROW < _Control.Items.Count And ROW < 10
                actlen = _Control.Items(ROW).SubItems(COL).Text
                If maxvalue.Length < actlen.Length Then maxvalue = actlen
                ROW = ROW + 1
            End While
            Dim gr As SizeF
            Using g As Graphics = _Control.CreateGraphics
                gr = g.MeasureString(maxvalue, _Control.Font)
            End Using


            Dim suma As Integer = CInt(gr.Width + 10)
            If suma < 40 Then suma = 40

            ' Hidden columns keep their width of 0.
            If _Control.Columns.Item(COL).Width > 0 Then _Control.Columns.Item(COL).Width = suma
        Next
    End Sub

    ''' <summary>
    ''' Stripes by display position: the first item is white, then LemonChiffon, alternating. This
    ''' also clears any green marks.
    ''' </summary>
    Private Sub Set2Background()
        Dim IsYellow As Boolean
        For Each item As ListViewItem In _Control.Items
            If IsYellow Then
                item.BackColor = Color.LemonChiffon
            Else
                item.BackColor = Color.White
            End If
            IsYellow = Not IsYellow
        Next
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles _Control.ColumnClick
        ' The old marker is removed first, so the header text is clean before the new marker is
        ' added.
        DelSortInHeader(_SortedColumn)
        ' Clicking the sorted column again flips the direction. Clicking another column sorts it
        ' ascending and switches to that column's recorded type.
        If _Comparer.Column = e.Column Then
            _Comparer.Sorting = SortReverse(_Comparer.Sorting)
        Else
            _SortedColumn = e.Column
            _Comparer.Column = _SortedColumn
            _Comparer.ColumnType = _ColumnsType(_SortedColumn)
            _Comparer.Sorting = SortOrder.Ascending
        End If
        _Control.Sort()
        ' Restripes because sorting moves items, which carry their colours with them.
        Set2Background()
        ShowSortInHeader(_SortedColumn)
    End Sub

    Private Sub DelSortInAllHeader()
        For COLL As Integer = 0 To _Control.Columns.Count - 1
            DelSortInHeader(COLL)
        Next
    End Sub

    Private Sub DelSortInHeader(ByVal index As Integer)
        Dim str As String = _Control.Columns(index).Text
        ' Removes the markers added by ShowSortInHeader, wherever they appear in the text.
        str = str.Replace("[>] ", "")
        str = str.Replace("[<] ", "")
        _Control.Columns(index).Text = str
    End Sub
    Private Sub ShowSortInHeader(ByVal index As Integer)
        If _Comparer.Sorting = SortOrder.Ascending Then
            _Control.Columns(index).Text = "[>] " & _Control.Columns(index).Text
        Else
            _Control.Columns(index).Text = "[<] " & _Control.Columns(index).Text
        End If
    End Sub

    ''' <summary>
    ''' Any other value, such as SortOrder.None, matches neither case and returns the default,
    ''' SortOrder.None.
    ''' </summary>
    Private Function SortReverse(ByVal Sorting As SortOrder) As SortOrder
        Select Case Sorting
            Case SortOrder.Ascending
                Return SortOrder.Descending
            Case SortOrder.Descending
                Return SortOrder.Ascending
        End Select
    End Function

#Region "StandardPopupMenu"
    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _Control.MouseUp
        If e.Button = MouseButtons.Right Then
            ' The popup is built once and reused. The click point is converted to screen
            ' coordinates through the late-bound sender.
            If _ContextMenu Is Nothing Then _ContextMenu = _XMLmenu.CreatePopupMenu
            _ContextMenu.TrackPopup(sender.PointToScreen(New Point(e.X, e.Y)))
        End If
    End Sub

    Private Sub MenuItemClick(ByVal sender As Object, ByVal Key As String) Handles _XMLmenu.MenuItemClick
        Select Case Key
            Case "mark.akt"
                If _Control.SelectedItems.Count > 0 Then _Control.SelectedItems(0).BackColor = Color.LightGreen
            Case "unmark.akt"
                ' Back to the row's colour from Set2Background: white, then LemonChiffon.
                If _Control.SelectedItems.Count > 0 Then _Control.SelectedItems(0).BackColor = CType(IIf(_Control.SelectedItems(0).Index Mod 2 = 0, Color.White, Color.LemonChiffon), Color)
            Case "mark.different"
                ' Marks green every item whose text in the sorted column differs from the selected one's.
                If _Control.SelectedItems.Count > 0 Then
                    Dim tekst As String = _Control.SelectedItems(0).SubItems(_SortedColumn).Text
                    For Each item As ListViewItem In _Control.Items
                        If item.SubItems(_SortedColumn).Text <> tekst Then item.BackColor = Color.LightGreen
                    Next
                End If
            Case "unmark.all"
                Me.Set2Background()
            Case "hide.akt"
                ' Removes only the list item. The table is untouched, and "show.all" refills from
                ' it.
                If _Control.SelectedItems.Count > 0 Then _Control.Items.Remove(_Control.SelectedItems(0))
            Case "show.all"
                ' Fills the list again from its last table, which brings back the hidden items.
                If _FilledFrom IsNot Nothing Then FillFromDT(_FilledFrom)
            Case "autosize"
                Me.Autosize()
            Case "grid"
                _Control.GridLines = Not _Control.GridLines
                ' Flips the menu item's check mark through late binding on the sender.
                sender.checked = Not sender.checked
            Case "export.clipboard"
                Dim clp As New MyClipboard
                clp.ToClipboard(_Control)
        End Select
    End Sub
#End Region

#Region "Definicja"
    ''' <summary>
    ''' Compares two items by the text of one subitem, converting both texts according to
    ''' ColumnType's name. The sign of the result follows Sorting.
    ''' </summary>
    Private Class ListViewComparer
        Implements System.Collections.IComparer

        Public Column As Integer
        Public Sorting As System.Windows.Forms.SortOrder
        Public ColumnType As Type

        ''' <summary>
        ''' Starts at column 1. FillFromDT and ColumnClick overwrite it before any sort.
        ''' </summary>
        Public Sub New()
            Column = 1
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim itemx As ListViewItem = x
            Dim itemy As ListViewItem = y

            Dim itext1 As Object = itemx.SubItems(Column).Text
            Dim itext2 As Object = itemy.SubItems(Column).Text

            ' Date and numeric columns are parsed from their displayed text, so a text that does
            ' not parse, such as an empty cell, makes CDate or CDbl throw.
            Select Case ColumnType.Name.ToUpper
                Case "DATETIME", "DATE"
                    itext1 = CDate(itext1)
                    itext2 = CDate(itext2)
                Case "INTEGER", "DOUBLE", "DECIMAL", "INT16", "INT32", "INT64"
                    itext1 = CDbl(itext1)
                    itext2 = CDbl(itext2)
                Case Else
                    itext1 = CStr(itext1)
                    itext2 = CStr(itext2)
            End Select

            ' Example: "10" and "9" compared as strings give -1 when ascending, but compared as
            ' Double (10 > 9) they give 1.
            Select Case itext1
                Case Is < itext2
                    Return CInt(IIf(Sorting = SortOrder.Ascending, -1, 1))
                Case Is = itext2
                    Return 0
                Case Is > itext2
                    Return CInt(IIf(Sorting = SortOrder.Ascending, 1, -1))
            End Select
        End Function
    End Class
#End Region
End Class
End Namespace
