' Owner-drawn grid control that paints column headers and rows onto two picture boxes inside
' Panel1, with two scroll bars choosing which rows and which horizontal strip are shown. Columns
' and items live in two nested collections whose Change events run Column_change and
' PrzeliczScrolle, which rebuild the pixel spans in ColumnsPos, the grid width, both scroll ranges
' and WindowStartItemIndex, then repaint through MeRefresh. The paint handlers read ColumnsPos,
' WindowStartItemIndex and the selection fields, while mouse and key handlers turn pixels into row
' and column indexes, move the selection and raise the public events. ColumnsPos stays Nothing
' until the first column is added, and most layout, paint and hit-test code returns early until
' then; _NoRefresh lets a batch of changes skip repaints until one final MeRefresh. A right-click
' popup menu offers column autosize, row marking, search and clipboard export, all acting on the
' current selection.
Imports System.ComponentModel

Namespace Controls
Public Class dsGrid
    Inherits System.Windows.Forms.UserControl

    ''*** Events
    Public Event ColumnClick(ByVal Index As Integer)
    ''' <summary>
    ''' ItemClick comes from a non-right mouse-up on the detail area while a row is selected, -2
    ''' included. ItemDblClick comes from a double click or the Enter key and carries whatever
    ''' selection is current, which can be -1 when the click landed below the rows.
    ''' </summary>
    Public Event ItemClick(ByVal ItemIndex As Integer, ByVal ColumnIndex As Integer)
    Public Event ItemDblClick(ByVal ItemIndex As Integer, ByVal ColumnIndex As Integer)

    ''' <summary>
    ''' SelectedItemChanged is raised by the SelectedItemIndex setter on every assignment, even when
    ''' the value is unchanged. SelectedXYItemChanged follows a left mouse-down on the detail area
    ''' and each navigation key that KeyDown handles.
    ''' </summary>
    Public Event SelectedItemChanged(ByVal ItemIndex As Integer)
    Public Event SelectedXYItemChanged(ByVal ItemIndex As Integer, ByVal ColumnIndex As Integer)
    ''' <summary>
    ''' ValidateXYItem is raised with the old selection before a mouse-down on the header or detail
    ''' and before Tab, Enter, LineFeed and the PageUp-to-Down keys, so a handler can check the cell
    ''' being left before the selection moves.
    ''' </summary>
    Public Event ValidateXYItem(ByVal ItemIndex As Integer, ByVal ColumnIndex As Integer)

    ''' <summary>
    ''' Row images come from this list by each item's ImageIndex; while it is Nothing no image is
    ''' drawn and left-aligned text keeps its 4 px inset.
    ''' </summary>
    Private _ItemImageList As System.Windows.Forms.ImageList
    ''' <summary>
    ''' -1 means no sorted column. Header paint draws the arrow only where this matches the column
    ''' index and _SortOrder is not None; a header click sets it from the hovered column.
    ''' </summary>
    Private _SortedColumnIndex As Integer = -1
    ''' <summary>
    ''' Starting at None means header clicks don't sort: picHeader_MouseUp sorts and toggles only
    ''' once this is Ascending or Descending, which only the SortOrder property can set first.
    ''' </summary>
    Private _SortOrder As System.Windows.Forms.SortOrder = Windows.Forms.SortOrder.None
    Private _HeaderStyle As System.Windows.Forms.ColumnHeaderStyle = Windows.Forms.ColumnHeaderStyle.Clickable
    Private _FullRowSelect As Boolean = False
    Private _Background2Color As Boolean = False
    Private _GridLines As Boolean = False
    ''' <summary>
    ''' Selected row: -1 for none, -2 for the insert row just past the last item. Selected column:
    ''' -1 for none. DrawSelectedItem draws nothing while either one is -1.
    ''' </summary>
    Private _SelectedItemIndex As Integer = -1
    Private _SelectedItemColumnIndex As Integer = -1
    ''' <summary>
    ''' While True, MeRefresh does nothing. Callers set it around a batch of property changes and
    ''' clear it before the last setter call, so a whole move repaints once instead of once per
    ''' setter.
    ''' </summary>
    Private _NoRefresh As Boolean = False
    ''' <summary>
    ''' Adds one row past the items: it counts in both scroll ranges, clicks on it map to -2, and
    ''' InsertLine is painted there when set.
    ''' </summary>
    Private _InsertMode As Boolean = False
    ''' <summary>
    ''' Extra rows below the items, drawn by PaintInfoLines and counted in the vertical scroll
    ''' range; as a Byte it takes 0 to 255.
    ''' </summary>
    Private _InfoLines As Byte = 0

    Public Sub New()
        InitializeComponent()
        ' MyNew must run after InitializeComponent; until it does, Items and Columns return
        ' Nothing. Assigning the WithEvents fields hooks Column_change and Items_change to the new
        ' collections' Change events. Calling it again swaps in empty collections without raising
        ' Change, so ColumnsPos and the scroll bars keep their old layout until the next column
        ' change.
        MyNew()
    End Sub

#Region "Propoerties"
    ''System Properties HEADER
    <CategoryAttribute("Extended")> _
    Public Property ItemImageList As System.Windows.Forms.ImageList
        Get
            Return _ItemImageList
        End Get
        Set(ByVal value As System.Windows.Forms.ImageList)
            _ItemImageList = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this only stores the index; nothing sorts or repaints until the next header paint or
    ''' header click.
    ''' </summary>
    <CategoryAttribute("Extended")> _
    Public Property SortedColumnIndex As Integer
        Get
            Return _SortedColumnIndex
        End Get
        Set(ByVal value As Integer)
            _SortedColumnIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Stored without repaint. Once it is not None, header clicks start sorting; the value also
    ''' picks the arrow direction drawn by DrawSort.
    ''' </summary>
    <CategoryAttribute("Extended")> _
    Public Property SortOrder As System.Windows.Forms.SortOrder
        Get
            Return _SortOrder
        End Get
        Set(ByVal value As System.Windows.Forms.SortOrder)
            _SortOrder = value
        End Set
    End Property
    ''' <summary>
    ''' Only Clickable enables the hover highlight, the pressed look, sorting and ColumnClick. With
    ''' None, PrzeliczScrolle no longer places or sizes picHeader, but the detail box still starts
    ''' at HeaderHeight.
    ''' </summary>
    <CategoryAttribute("Extended")> _
    Public Property HeaderStyle As System.Windows.Forms.ColumnHeaderStyle
        Get
            Return _HeaderStyle
        End Get
        Set(ByVal value As System.Windows.Forms.ColumnHeaderStyle)
            _HeaderStyle = value
            If value = Windows.Forms.ColumnHeaderStyle.None Then Exit Property
            If Not picHeader.Visible Then

            End If


        End Set
    End Property
    ''FullRowSelect
    <CategoryAttribute("Extended")> _
    Public Property FullRowSelect As Boolean
        Get
            ' Read by DrawSelectedItem: when True the light fill spans from x 1 to the last
            ' column's right edge while the dark outline still frames only the selected cell. The
            ' setter doesn't repaint.
            Return _FullRowSelect
        End Get
        Set(ByVal value As Boolean)
            _FullRowSelect = value
        End Set
    End Property
    ''Background2Color
    <CategoryAttribute("Extended")> _
    Public Property Background2Color As Boolean
        Get
            ' When True, picDetail_Paint calls Draw2Color before anything else; the setter doesn't
            ' repaint, so the change shows at the next invalidation.
            Return _Background2Color
        End Get
        Set(ByVal value As Boolean)
            _Background2Color = value
        End Set
    End Property
    ''GridLines
    <CategoryAttribute("Extended")> _
    Public Property GridLines As Boolean
        Get
            ' Enables the horizontal lines every ItemHeight px and the vertical lines at each
            ' column's right edge in picDetail_Paint.
            Return _GridLines
        End Get
        Set(ByVal value As Boolean)
            _GridLines = value
        End Set
    End Property
    ''BorderStyle
    <CategoryAttribute("Extended")> _
    Public Property BorderStyle As System.Windows.Forms.BorderStyle
        Get
            ' The border belongs to Panel1, not to the user control; Panel1's size is also what
            ' MeWidth and MeHeight report to the layout.
            Return Me.Panel1.BorderStyle
        End Get
        Set(ByVal value As Windows.Forms.BorderStyle)
            Me.Panel1.BorderStyle = value
        End Set
    End Property
    ''' <summary>
    ''' The value is stored as given with no range check; SelectedItem and DrawSelectedItem deal
    ''' with -1, -2 and values past the end. The setter repaints only the detail box and always
    ''' raises SelectedItemChanged.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property SelectedItemIndex As Integer
        Get
            Return _SelectedItemIndex
        End Get
        Set(ByVal value As Integer)
            _SelectedItemIndex = value
            MeRefresh(False)
            RaiseEvent SelectedItemChanged(value)
        End Set
    End Property

    ''' <summary>
    ''' Repaints header and detail but raises no event; callers raise SelectedXYItemChanged
    ''' themselves after moving the cell.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property SelectedItemColumnIndex As Integer
        Get
            Return _SelectedItemColumnIndex
        End Get
        Set(ByVal value As Integer)
            _SelectedItemColumnIndex = value
            MeRefresh()
        End Set
    End Property

    ''' <summary>
    ''' Nothing for -1, for the insert row -2, and for any index at or past Count, so menu commands
    ''' and sorting can test this instead of the raw index.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property SelectedItem As dsGridItem
        Get
            If SelectedItemIndex < 0 Or _
                SelectedItemIndex > Items.Count - 1 Or _
                Items.Count = 0 Then Return Nothing
            Return Items(SelectedItemIndex)
        End Get
    End Property
    ''' <summary>
    ''' Public face of _NoRefresh; while True every MeRefresh call is skipped, including those from
    ''' the selection setters.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property NoRefresh As Boolean
        Get
            Return _NoRefresh
        End Get
        Set(ByVal value As Boolean)
            _NoRefresh = value
        End Set
    End Property
    ''' <summary>
    ''' Setting this doesn't recompute the scroll ranges; PrzeliczScrolle counts the insert row at
    ''' the next column, item or size change.
    ''' </summary>
    <CategoryAttribute("Extended")> _
    Public Property InsertMode As Boolean
        Get
            Return _InsertMode
        End Get
        Set(ByVal value As Boolean)
            _InsertMode = value
        End Set
    End Property
    <CategoryAttribute("Extended")> _
    Public Property InfoLines As Byte
        Get
            Return _InfoLines
        End Get
        Set(ByVal value As Byte)
            _InfoLines = value
            ' Unlike InsertMode, this setter recomputes the layout at once, so the vertical range
            ' grows or shrinks by the new count straight away.
            PrzeliczScrolle()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' True when the row is inside the window [WindowStartItemIndex, WindowStartItemIndex +
    ''' ItemsInScreen). Example: start 10 with 12 rows on screen accepts 10 through 21.
    ''' </summary>
    Public Function ItemVisible(ByVal Index As Integer) As Boolean

        If Index >= WindowStartItemIndex AndAlso Index < (WindowStartItemIndex + ItemsInScreen) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' A cell is visible only when its row is in the window and the column's whole span lies inside
    ''' the horizontally scrolled strip: left edge at or after HScrollBar1.Value and right edge
    ''' before Value + MeWidth. With Value 100 and panel 400, a column from 150 to 300 passes, one
    ''' from 450 to 550 fails since 550 is not below 500.
    ''' </summary>
    Public Function ItemVisible(ByVal ItemIndex As Integer, ByVal ColumnIndex As Integer) As Boolean
        Dim ValX As Int32
        Dim ValY As Int32
        If ColumnIndex < 0 Or ColumnIndex > Columns.Count - 1 Then Exit Function
        If ItemVisible(ItemIndex) Then
            ValY = ColumnsPos(ColumnIndex).Right
            ValX = ColumnsPos(ColumnIndex).Left

            If ValX >= HScrollBar1.Value AndAlso _
                ValY < (MeWidth + HScrollBar1.Value) Then

                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Makes the row the top of the window, pulling the start back so the window isn't half empty
    ''' near the end. Example: 50 items, 20 on screen, index 40 gives start 30. WindowStartItemIndex
    ''' changes without moving VScrollBar1, so the thumb position can differ from the rows shown.
    ''' </summary>
    Public Function GoToItem(ByVal Index As Integer) As Boolean
        If Index < 0 Or Index > Items.Count - 1 Then Return False
        If Index + ItemsInScreen > Items.Count Then
            Index = Items.Count - ItemsInScreen
        End If
        WindowStartItemIndex = Index
        Me.Invalidate()
        Return True
    End Function

    ''' <summary>
    ''' Brings the row into view if needed, then scrolls so the column's left edge sits at the
    ''' panel's left, clamped to the grid's right end. Example: grid 1000 px, panel 400, column at
    ''' 800 gives scroll value 600. Setting HScrollBar1.Value fires HScrollBar1_ValueChanged, which
    ''' shifts both picture boxes.
    ''' </summary>
    Public Function GoToItem(ByVal ItemIndex As Integer, ByVal ColumnIndex As Integer) As Boolean

        Dim ValX As Int32
        Dim ValY As Int32
        If ColumnIndex < 0 Or ColumnIndex > Columns.Count - 1 Then Return False

        If Not ItemVisible(ItemIndex) Then
            If Not GoToItem(ItemIndex) Then Return False
        End If
        ValX = ColumnsPos(ColumnIndex).Left
        If (ValX + Me.MeWidth) > Me.GridWidth Then
            ValY = Me.GridWidth - Me.MeWidth
        Else
            ValY = ValX
        End If
        HScrollBar1.Value = ValY

    End Function
#Region "Columns/Items"
    Public Sub MyNew()
        _ColumnHeaderCollection = New ColumnHeaderCollection
        _dsGridItemCollection = New dsGridItemCollection

    End Sub

    ''' <summary>
    ''' Starts at table column 1 because column 0 becomes each item's Key in the DataRow constructor
    ''' of dsGridItem, so grid column n shows table column n+1. Single, Double and Decimal columns
    ''' become 100-px columns typed Decimal, which picks the decimal comparer and number formatting;
    ''' all others are String. Each Add raises Change, so Column_change runs once per column.
    ''' </summary>
    Public Sub ColumnsFromDT(ByVal Dt As DataTable)
        Dim ix As Int32
        Columns.Clear()
        For ix = 1 To Dt.Columns.Count - 1
            Select Case Type.GetTypeCode(Dt.Columns(ix).DataType)
                Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Columns.Add(Dt.Columns(ix).ColumnName.ToString, 100, GetType(Decimal), HorizontalAlignment.Left, "")
                Case Else
                    Columns.Add(Dt.Columns(ix).ColumnName.ToString)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Reloads all items from the table's rows. Each Add raises Change and runs PrzeliczScrolle,
    ''' which itself resets NoRefresh to False and refreshes, so once columns exist the _NoRefresh
    ''' set here only lasts until the first change event.
    ''' </summary>
    Public Sub Fill(ByVal Dt As DataTable)
        _NoRefresh = True
        Items.Clear()
        If Dt Is Nothing Then Exit Sub
        For Each row As DataRow In Dt.Rows
            ' -1 means the row has no image.
            Items.Add(New dsGridItem(row, -1))
        Next
        _NoRefresh = False
        MeRefresh()
    End Sub

#Region "InsertLine"
    ''' <summary>
    ''' Wiersz     wstawiania
    ''' </summary>
    ''' <remarks></remarks>
    Private _dsInsertLine As dsGridItem
    ''Wiersz dla trybu dodawania wiersza
    Public Property InsertLine As dsGridItem
        Get
            ' Row painted after the last item when InsertMode is on. While Nothing that row stays
            ' blank, though clicks can still select it as -2 and the selection highlight is drawn
            ' there.
            Return Me._dsInsertLine
        End Get
        Set(ByVal value As dsGridItem)
            Me._dsInsertLine = value
        End Set
    End Property
#End Region


#Region "Items"

    ''Items
    Private WithEvents _dsGridItemCollection As dsGridItemCollection
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Items As dsGridItemCollection
        Get
            ' A read-only reference to the one collection; adding and clearing through it raises
            ' Change, which reaches Items_change.
            Return _dsGridItemCollection
        End Get
    End Property

#End Region

#Region "Columns"
    ''Columns
    Private WithEvents _ColumnHeaderCollection As ColumnHeaderCollection
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Columns As ColumnHeaderCollection
        Get
            ' A read-only reference to the one collection; Add and Clear raise Change and so
            ' rebuild ColumnsPos through Column_change.
            Return _ColumnHeaderCollection
        End Get
    End Property

    ''' <summary>
    ''' One or two header rows of ItemHeight each: 18 px, or 36 when Column_change set HeaderRows to
    ''' 2 for group captions.
    ''' </summary>
    Private ReadOnly Property HeaderHeight As Int32
        Get
            Return HeaderRows * ItemHeight
        End Get
    End Property
#End Region

#End Region

#Region "Controls events"
    ''' <summary>
    ''' Rebuilds ColumnsPos as running pixel offsets from 0, then recomputes the layout. Example:
    ''' widths 100, 50, 80 give spans 0–100, 100–150, 150–230 with Centers 50, 125, 190; halves of
    ''' odd widths are rounded to even. An empty collection keeps the previous ColumnsPos.
    ''' </summary>
    Private Sub Column_change() Handles _ColumnHeaderCollection.Change
        Dim ix As Int32
        Dim newkey As Int32

        If Columns.Count = 0 Then Exit Sub
        ''Przeliczamy układ kolumn
        '' in PIXELS
        HeaderRows = 1
        ' ReDim without Preserve, so every entry is filled again below.
        ReDim ColumnsPos(Columns.Count - 1)
        ''pierwsza kolumna
        newkey = 0
        ColumnsPos(newkey).Left = 0
        ColumnsPos(newkey).Right = Columns(0).Width
        ColumnsPos(newkey).Width = ColumnsPos(newkey).Right
        ColumnsPos(newkey).Center = ColumnsPos(newkey).Width / 2
        For ix = 1 To Columns.Count - 1
            ''Nowa pozycja
            newkey = ix
            ColumnsPos(newkey).Left = ColumnsPos(ix - 1).Right
            ColumnsPos(newkey).Width = Columns(ix).Width
            ColumnsPos(newkey).Right = ColumnsPos(newkey).Left + ColumnsPos(newkey).Width
            ColumnsPos(newkey).Center = ColumnsPos(newkey).Left + (ColumnsPos(newkey).Width / 2)
            ' Checks the previous column's GroupText, so the last column's GroupText alone never
            ' switches on the second header row.
            If Columns(ix - 1).GroupText <> "" Then HeaderRows = 2
        Next
        PrzeliczScrolle()
    End Sub

    ''' <summary>
    ''' Any Add or Clear recomputes the scroll ranges; Sort raises no Change and doesn't come
    ''' through here.
    ''' </summary>
    Private Sub Items_change() Handles _dsGridItemCollection.Change
        PrzeliczScrolle()
    End Sub


    ''' <summary>
    ''' Lays out both picture boxes and both scroll bars from ColumnsPos, the panel size and the row
    ''' count, then repaints. Nothing happens until the first column exists. The grid is at least as
    ''' wide as the panel, and a horizontal bar appears only when the columns overflow it.
    ''' </summary>
    Private Sub PrzeliczScrolle()
        Dim Vr As Int32
        If ColumnsPos Is Nothing Then
            Exit Sub
        End If

        With Me
            ''Przerabiamy wszystko
            Me.NoRefresh = True
            ' SuspendLayout and ResumeLayout batch the size and location changes below into one
            ' layout pass.
            Me.SuspendLayout()
            ''Szerokosc siatki
            Me.GridWidth = ColumnsPos(ColumnsPos.Length - 1).Right
            If Me.GridWidth < Me.MeWidth Then Me.GridWidth = Me.MeWidth
            ''Czy scrolle poziome widoczne ?
            If Me.GridWidth > MeWidth Then
                ''Pokazujemy i ustawiamy
                With Me.HScrollBar1
                    .Minimum = 0
                    .Maximum = Me.GridWidth
                    .SmallChange = 100
                    .LargeChange = Me.MeWidth
                    ' Value returns to 0 on every recompute, so any column, item or size change
                    ' scrolls back to the left edge.
                    .Value = 0
                    .Visible = True
                End With
            Else
                Me.HScrollBar1.Visible = False
            End If

            ''Ustawiamy wysokości
            ''Pozycja HEADER
            If _HeaderStyle <> Windows.Forms.ColumnHeaderStyle.None Then
                Me.picHeader.Location = New Point(1, 0)
                Me.picHeader.Size = New Size(Me.GridWidth, Me.HeaderHeight)
            End If
            ''Pozycja DETAIL
            Me.picDetail.Location = New Point(1, Me.HeaderHeight)
            ' Detail height is the panel height less the header and, when shown, the horizontal
            ' bar. Example: panel 300, header 18, a 17-px bar gives 265. IIf returns Object,
            ' converted for the Size.
            Me.picDetail.Size = New Size(Me.GridWidth, Me.MeHeight - Me.HeaderHeight - IIf(Me.HScrollBar1.Visible, Me.HScrollBar1.Height, 0))

            Vr = Me.Items.Count
            If _InsertMode Then Vr += 1
            Vr += Me._InfoLines
            ' Rows needed are items, plus one in insert mode, plus InfoLines. Example: 30 rows of
            ' 18 px need 540 px; in a 265-px box the bar shows with Maximum (30+1)*18 = 558 and
            ' LargeChange 265.
            If (Vr * ItemHeight) > picDetail.Height Then
                ''Ustawiamy vertikalne scrolle
                With Me.VScrollBar1
                    .Minimum = 0
                    .Maximum = (Vr + 1) * ItemHeight
                    .SmallChange = ItemHeight
                    .LargeChange = picDetail.Height
                    ' When the bar was scrolled, resetting it fires VScrollBar1_ValueChanged, and
                    ' the window returns to the first row.
                    .Value = 0
                    .Visible = True
                End With
            Else
                Me.VScrollBar1.Visible = False
            End If
            ' Without a vertical bar the window starts at row 0; near the end the start is pulled
            ' back so the last screen is full, unless every item fits. Example: 25 items, 20 on
            ' screen, start 10 becomes 5.
            If Me.WindowStartItemIndex > 0 And Not Me.VScrollBar1.Visible Then Me.WindowStartItemIndex = 0
            If Me.WindowStartItemIndex + Me.ItemsInScreen > Me.Items.Count Then
                If (Me.Items.Count - Me.ItemsInScreen) > 0 Then
                    Me.WindowStartItemIndex = Me.Items.Count - Me.ItemsInScreen
                End If
            End If
            Me.ResumeLayout()

            ' NoRefresh is cleared here whatever it was before, so a caller that set it before
            ' triggering a change loses the suppression from this point.
            Me.NoRefresh = False
            Me.MeRefresh()

        End With

    End Sub
#End Region


#Region "Scrolls, drawing, clicks, etc."
    ''' <summary>
    ''' Detail height over 18; the Double result is rounded to Int32 to even, so 265 px gives 14.72,
    ''' that is 15 rows, counting the partly visible last one.
    ''' </summary>
    Private ReadOnly Property ItemsInScreen As Int32
        Get
            Return picDetail.Height / ItemHeight
        End Get
    End Property


    ''' <summary>
    ''' Draws the header strip: background and two shadow lines along the bottom, the hover or
    ''' pressed highlight for _CurrentHeaderMouseMove, then for each column a divider, sort arrow,
    ''' caption and group caption, and last the group separator and the resize line. With two rows,
    ''' captions sit in the lower row at ColY = ItemHeight and group captions at y 2.
    ''' </summary>
    Private Sub picHeader_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picHeader.Paint

        ''Rysujemy nagłówki kolumn
        Dim ix As Int32
        Dim ColW As Int32 ''Szerokość kolumny
        Dim ColH As Int32 ''Wysokość kolumny
        Dim ColY As Int32 ''pionowa pozycja headera
        Dim ColX As Int32 ''pozycja kolumny
        Dim LineY As Int32
        Dim LineBottom As Int32
        Dim PreparedForPaint As Boolean ''czy kolumna grupowa

        Dim LeftSpace As Int32
        If Me.ColumnsPos Is Nothing Then
            Exit Sub
        End If
        If Me.Columns.Count = 0 Then
            Exit Sub
        End If
        With e.Graphics
            .Clear(HeaderColor)
            ' sender is the header picture box, read late bound; its width is GridWidth, so the
            ' shadow lines span the whole grid, not only the visible strip.
            ColW = sender.width
            ColH = sender.height
            .DrawLine(New Pen(Me.HeaderShadow1Color), 0, ColH - 2, ColW, ColH - 2)
            .DrawLine(New Pen(Me.HeaderShadow2color), 0, ColH - 1, ColW, ColH - 1)
            Select Case Me.HeaderRows
                Case 1
                    ColY = 0
                Case 2
                    ColY = Me.ItemHeight
                    ColH = Me.ItemHeight
            End Select

            ' Pressed: a gray box with inset shadow lines on its top and left. Hover only: a white
            ' box with two blue lines along the bottom of the column.
            If _CurrentHeaderMouseMove <> -1 Then
                ColX = ColumnsPos(_CurrentHeaderMouseMove).Left
                ColW = Columns(_CurrentHeaderMouseMove).Width

                If Me._ColumnMouseDown Then
                    e.Graphics.FillRectangle(New SolidBrush(Color.LightGray), New Rectangle(ColX, ColY, ColW - 2, ColH - 2))
                    e.Graphics.DrawRectangle(Pens.DarkGray, New Rectangle(ColX, ColY, ColW - 2, ColH - 2))
                    e.Graphics.DrawLine(New Pen(Me.HeaderShadow2color), ColX, ColY + 1, ColX + ColW - 1, ColY + 1)
                    e.Graphics.DrawLine(New Pen(Me.HeaderShadow1Color), ColX, ColY + 2, ColX + ColW - 1, ColY + 2)
                    e.Graphics.DrawLine(New Pen(Me.HeaderShadow2color), ColX + 1, ColY + 1, ColX + 1, Me.HeaderHeight - 1)
                    e.Graphics.DrawLine(New Pen(Me.HeaderShadow1Color), ColX + 2, ColY + 1, ColX + 2, Me.HeaderHeight - 1)

                Else
                    e.Graphics.FillRectangle(New SolidBrush(Color.White), New Rectangle(ColX, ColY, ColW - 2, ColH - 2))
                    e.Graphics.DrawLine(Pens.DarkBlue, ColX, Me.HeaderHeight - 2, ColX + ColW, Me.HeaderHeight - 2)
                    e.Graphics.DrawLine(Pens.LightBlue, ColX, Me.HeaderHeight - 1, ColX + ColW, Me.HeaderHeight - 1)
                End If
            End If
            ''Rysowanie nagłówków
            For ix = 0 To ColumnsPos.Length - 1
                PreparedForPaint = False ''Czy kolumna grupowa
                ' When the next column has GroupText, the divider starts at y 3 and so crosses the
                ' group row too; otherwise it starts in the caption row. The test ix + 1 < Count -
                ' 1 never looks at the last column.
                If ix + 1 < Columns.Count - 1 Then
                    If Columns(ix + 1).GroupText <> "" Then PreparedForPaint = True
                End If
                ColX = Me.ColumnsPos(ix).Right + 1
                LineY = IIf(PreparedForPaint, 3, ColY + 3)
                LineBottom = sender.height - 5
                With e.Graphics
                    .DrawLine(Pens.White, ColX, LineY, ColX, LineBottom)
                    ColX -= 1
                    .DrawLine(New Pen(Me.HeaderShadow2color), ColX, LineY, ColX, LineBottom)
                    ''Rysujemy sortowanie
                    ColX = Me.ColumnsPos(ix).Left + 4
                    LeftSpace = 0
                    ' The arrow sits 10 px inside the right edge and LeftSpace narrows the caption
                    ' box by 8 px to leave room for it.
                    If ix = Me._SortedColumnIndex And Me._SortOrder <> Windows.Forms.SortOrder.None Then
                        Me.DrawSort(IIf(Me._SortOrder = Windows.Forms.SortOrder.Ascending, True, False), e.Graphics, ColumnsPos(ix).Right - 10, ColY + 5)
                        LeftSpace = 8
                    End If
                    ''Rysujemy nagłówek
                    Dim TextBrush As New SolidBrush(IIf(Me.Enabled, Me.ForeColor, Color.DarkGray))
                    ' Captions are clipped to the column width less 4 px (and less the arrow's
                    ' room); a disabled control draws them in dark gray.
                    e.Graphics.DrawString(Columns(ix).Text, Me.Font, TextBrush, New RectangleF(ColX, ColY + 2, Columns(ix).Width - 4 - LeftSpace, ColH - 4))
                    ''DODATEK: DRUGI WIERSZ HEADERA, GROUP-BY
                    If (Me.Columns(ix).GroupText <> "") Then
                        ' The group caption starts at the column's left at y 2 with no width
                        ' limit, so it can run on over the following columns of the same group.
                        e.Graphics.DrawString(Columns(ix).GroupText, Me.Font, TextBrush, ColX, 2)
                    End If
                End With
            Next
            ''DODATEK: DRUGI WIERSZ HEADERA, GROUP-BY
            If Me.HeaderRows = 2 Then
                ' With two rows, a white line over a shadow line separates the group row from the
                ' caption row across the whole grid width.
                ColY = Me.ItemHeight
                .DrawLine(Pens.White, 0, ColY, sender.width, ColY)
                ColY -= 1
                .DrawLine(New Pen(Me.HeaderShadow2color), 0, ColY, sender.width, ColY)
            End If
            ' _SplitPosition is the x of the resize line while a column border is dragged, -1
            ' otherwise; the detail box draws the same line.
            If Me._SplitPosition <> -1 Then
                .DrawLine(System.Drawing.Pens.Black, Me._SplitPosition, 0, Me._SplitPosition, sender.height)
            End If


        End With
    End Sub


    ''' <summary>
    ''' Paints in layers: alternate-row fill, marked rows, grid lines, selection highlight, then per
    ''' row the image and cell text, then info lines and the resize line. Screen row ix shows item
    ''' WindowStartItemIndex + ix; one extra pass past the last item draws the insert row. The whole
    ''' body sits in a Try with an empty Catch, so an exception ends the paint part way with no
    ''' error shown.
    ''' </summary>
    Private Sub picDetail_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picDetail.Paint
        Dim ix As Int32
        Dim jx As Int32
        Dim TextWidth As Int32
        Dim TextLeft As Int32
        Dim tmpstr As String

        If ColumnsPos Is Nothing Then Exit Sub
        Try


            ''2 Color
            If Me.Background2Color Then
                Me.Draw2Color(e.Graphics)
            End If
            ''Kolorowanie oznaczonego
            Me.DrawMarked(e.Graphics)

            ''Przygotowanie pędzli i kolorów
            Dim GridLineColorPen As New Pen(Me.GridLineColor)
            Dim GridWidth As Int32
            Dim GridHeight As Int32

            GridWidth = sender.width
            GridHeight = sender.height
            ' With info lines, the row and edge lines stop after the items and the insert row
            ' instead of filling the box. Example: 12 items from start 0 give 216 px.
            If Me._InfoLines > 0 Then
                GridHeight = ((Me.Items.Count _
                               + IIf(Me._InsertMode, 1, 0) _
                               - Me.WindowStartItemIndex) * Me.ItemHeight)
            End If

            If Me.GridLines Then
                ix = Me.ItemHeight
                While ix <= GridHeight

                    e.Graphics.DrawLine(GridLineColorPen, 0, ix, GridWidth, ix)
                    ix += Me.ItemHeight
                End While
            End If
            ''Ogólny Outline
            With e.Graphics
                .DrawLine(GridLineColorPen, 0, sender.Height - 1, GridWidth, sender.Height - 1)
            End With


            ''Rysowanie kontrolki wybranego itemu
            Me.DrawSelectedItem(e.Graphics)
            ' Column lines are drawn after the selection fill, so a full-row highlight doesn't
            ' cover them.
            If Me.GridLines Then
                For ix = 0 To ColumnsPos.Length - 1
                    GridWidth = ColumnsPos(ix).Right
                    With e.Graphics
                        .DrawLine(GridLineColorPen, GridWidth, 0, GridWidth, GridHeight)
                    End With
                Next
            End If
            ''Dodatkowe zbocze
            e.Graphics.DrawLine(GridLineColorPen, 0, 0, 0, GridHeight)
            ' Left and right edges of the grid, the right one 2 px in from the box's edge.
            e.Graphics.DrawLine(GridLineColorPen, sender.Width - 2, 0, sender.Width - 2, GridHeight)

            Dim BrushText As New SolidBrush(Color.Black)
            Dim CurrentImageIndex As Boolean

            ''Rysowanie właściwe - wiersz po wierszu
            For ix = 0 To (Me.Items.Count - Me.WindowStartItemIndex)
                ' Text top of screen row ix; row 3 starts at 56. Rows past the panel height end
                ' the loop.
                GridHeight = (ix * ItemHeight) + 2

                If GridHeight > MeHeight Then
                    ''mamy wyjsc juz
                    Exit For
                End If
                Dim CurrItem As dsGridItem

                ' Past the last item: in insert mode with InsertLine set this one extra pass draws
                ' it, otherwise the loop ends.
                If ix > Me.Items.Count - Me.WindowStartItemIndex - 1 Then
                    ''INSERTMODE
                    If Me._InsertMode AndAlso Not IsNothing(_dsInsertLine) Then
                        CurrItem = _dsInsertLine
                    Else
                        Exit For
                    End If
                Else
                    ''Normal drawing
                    CurrItem = Me.Items(Me.WindowStartItemIndex + ix)
                End If

                CurrentImageIndex = False

                ' CurrentImageIndex is set before the draw, so the text shifts 16 px even when the
                ' image lookup throws and the empty Catch swallows it.
                If CurrItem.ImageIndex <> -1 AndAlso Not Me._ItemImageList Is Nothing Then
                    Try
                        CurrentImageIndex = True
                        With e.Graphics
                            .DrawImage(Me._ItemImageList.Images(CurrItem.ImageIndex), _
                                       New Point(Me.ColumnsPos(0).Left, GridHeight))
                        End With
                    Catch
                    End Try

                End If
                ' Cell text uses ForeColor, or gray when disabled; the selected cell keeps the
                ' same text color.
                Dim BrushNotSelectedColor As New SolidBrush(IIf(Me.Enabled, Me.ForeColor, Color.Gray))
                ''RYSOWANIE WŁAŚCIWE 
                ''DLA KOLEJNYCH KOLUMN
                For jx = 0 To Me.ColumnsPos.Length - 1
                    tmpstr = ""
                    Try
                        ' The raw string is kept when formatting throws; the Column getter itself
                        ' never throws and returns empty for a missing value.
                        tmpstr = CurrItem(jx)
                        tmpstr = Lanlerix.Common.Formating.GetFormatToShow(Type.GetTypeCode(Me.Columns(jx).DataType), tmpstr)
                    Catch
                    End Try
                    ' Dictionary columns store an ID; the text shown is the name from the column's
                    ' table, or empty when no row matches.
                    If Me.Columns(jx).DictionaryRelated Then ''Slownikowa, tylko ID
                        tmpstr = Me.Columns(jx).DictionaryNameFromID(tmpstr)
                    End If
                    ''Rysowanie pojedynczej kolumny i wiersza

                    Select Case Me.Columns(jx).Alignment
                        Case Windows.Forms.HorizontalAlignment.Left
                            ' Left-aligned text starts 4 px in, and 16 px further when a row image
                            ' is drawn.
                            TextLeft = Me.ColumnsPos(jx).Left + 4
                            If CurrentImageIndex Then TextLeft += 16
                        Case Windows.Forms.HorizontalAlignment.Center
                            ' Centered text is offset by half the free width: column at 100, width
                            ' 80, text 40 wide gives 120. With a row image it isn't placed left of
                            ' x 20.
                            TextWidth = e.Graphics.MeasureString(tmpstr, Me.Font).Width
                            TextLeft = Me.ColumnsPos(jx).Left + ((Me.ColumnsPos(jx).Width - TextWidth) / 2)
                            If CurrentImageIndex And TextLeft < 20 Then TextLeft = 20

                        Case Windows.Forms.HorizontalAlignment.Right
                            ' Right-aligned text ends 4 px inside the column's right edge.
                            TextWidth = e.Graphics.MeasureString(tmpstr, Me.Font).Width
                            TextLeft = Me.ColumnsPos(jx).Right - (TextWidth) - 4

                    End Select

                    ''RYSOWANIE
                    With e.Graphics
                        ' The text box starts at TextLeft, is the column width less 4 wide and 14
                        ' px high, so longer text is cut off.
                        .DrawString(tmpstr, Me.Font, BrushNotSelectedColor, New RectangleF(TextLeft, GridHeight, Me.ColumnsPos(jx).Width - 4, 14))
                    End With
                Next
            Next
            ''DRAWING INFOLINES
            If Me._InfoLines > 0 Then
                ' After the loop, GridHeight is the y of the row just past the items (10 items
                ' from start 0 give 182); in insert mode that row holds the insert line, so the
                ' info lines move one row lower.
                If Me.InsertMode AndAlso Not IsNothing(_dsInsertLine) Then GridHeight += Me.ItemHeight
                Me.PaintInfoLines(e.Graphics, GridHeight)
            End If

            If Me._SplitPosition <> -1 Then
                e.Graphics.DrawLine(System.Drawing.Pens.Black, Me._SplitPosition, 0, Me._SplitPosition, sender.height)
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Draws one box per info line from PosY down, spanning the last three columns, with a
    ''' placeholder caption and the line number. Example: widths 100, 80, 60, 50, 40 give left 180
    ''' and width 150. Overridable, so a derived grid can draw its own content there.
    ''' </summary>
    Public Overridable Sub PaintInfoLines(ByVal G As Graphics, ByVal PosY As Int32)
        Dim infoGridWidth As Int32
        Dim InfoGridLeft As Int32
        Dim GridLineColorPen As New Pen(Me.GridLineColor)
        Dim TextBrush As New System.Drawing.Pen(System.Drawing.Color.Black)

        Dim ix As Int32
        ''Rozmiar Linii Info
        For ix = 0 To Me.Columns.Count - 4
            InfoGridLeft += Me.Columns(ix).Width
        Next
        ''Szerokość pola info
        For ix = (Me.Columns.Count - 3) To (Me.Columns.Count - 1)
            infoGridWidth += Me.Columns(ix).Width
        Next
        For ix = 0 To _InfoLines - 1
            G.DrawRectangle(GridLineColorPen, _
                          New Rectangle(InfoGridLeft, _
                                        (PosY + ((ix) * Me.ItemHeight)), _
                                        infoGridWidth, _
                                        Me.ItemHeight))
            G.DrawString("InfoLine " & ix, Me.Font, TextBrush.Brush, _
                                        New RectangleF(InfoGridLeft, _
                                        (PosY + (ix * Me.ItemHeight)), _
                                        infoGridWidth, _
                                        14))
        Next

    End Sub


    ''' <summary>
    ''' Fills every second screen row, starting at WindowStartItemIndex Mod 2 so the stripes stay on
    ''' the same items while scrolling: with start 7 the fill begins at screen row 1, which is item
    ''' 8, so even items are striped.
    ''' </summary>
    Private Sub Draw2Color(ByVal G As Graphics)
        Dim ix As Int32
        Dim Yval As Int32
        Dim B As New SolidBrush(Color.FromKnownColor(KnownColor.LightGoldenrodYellow))
        For ix = Me.WindowStartItemIndex Mod 2 To Me.Items.Count() + IIf(Me._InsertMode, 1, 0) - Me.WindowStartItemIndex - 1 Step 2
            ''Czy ostatni
            Yval = (ix * Me.ItemHeight) + 2
            ' y includes the 2-px text offset; a row past the panel height ends the fill.
            If Yval > MeHeight Then Exit Sub
            Dim r As New Rectangle(0, Yval, picDetail.Width, Me.ItemHeight)
            G.FillRectangle(B, r)
        Next

    End Sub
    ''' <summary>
    ''' Fills each marked item from the window start to the end of the list in full-width rows from
    ''' y 0, so the pink lies under the grid lines and text drawn later.
    ''' </summary>
    Private Sub DrawMarked(ByVal G As Graphics)
        Dim ix As Int32
        Dim Yval As Int32
        Dim B As New SolidBrush(Color.LightPink)

        For ix = 0 To Me.Items.Count - 1 - Me.WindowStartItemIndex
            ' The >= 0 test keeps a negative window start from indexing before the first item.
            If (Me.WindowStartItemIndex + ix >= 0) AndAlso Items(Me.WindowStartItemIndex + ix).Marked Then
                Yval = ix * Me.ItemHeight
                Dim r As New Rectangle(0, Yval, picDetail.Width, Me.ItemHeight)
                G.FillRectangle(B, r)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Draws the selection in the rectangle from GetItemRectangle: a light fill and dark outline,
    ''' or with FullRowSelect a fill across the whole row. In insert mode -2 maps to the row after
    ''' the last item. An index past the bounds resets the selection to -1 instead; that goes
    ''' through the property setter, which raises SelectedItemChanged from inside the paint.
    ''' </summary>
    Private Sub DrawSelectedItem(ByVal G As Graphics)
        Dim ItemIndex As Int32
        Dim CellRect As Rectangle
        Dim FullRect As Rectangle

        If SelectedItemIndex = -1 Or SelectedItemColumnIndex = -1 Then Exit Sub
        If SelectedItemIndex > Items.Count Then
            SelectedItemIndex = -1
        ElseIf SelectedItemColumnIndex > Columns.Count Then
            SelectedItemColumnIndex = -1
        Else
            ItemIndex = SelectedItemIndex
            If Me.InsertMode = True And ItemIndex = -2 Then
                ItemIndex = Me.Items.Count
            End If
            If ItemIndex < 0 Then Exit Sub
            CellRect = GetItemRectangle(ItemIndex, SelectedItemColumnIndex)
            If FullRowSelect Then
                ' The full-row fill starts at x 1, reaches the last column's right edge and is one
                ' px taller than the cell so it meets the cell outline.
                FullRect = New Rectangle(1, CellRect.Top, ColumnsPos(ColumnsPos.Length - 1).Right - 1, CellRect.Height + 1)
                G.FillRectangle(New SolidBrush(Color.LightBlue), FullRect)
                G.DrawRectangle(Pens.DarkBlue, CellRect)
            Else
                G.FillRectangle(New SolidBrush(Color.LightBlue), CellRect)
                G.DrawRectangle(Pens.DarkBlue, CellRect)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Draws a small triangle outline of three lines in shadow and white at (x, y), 7 px wide and 6
    ''' high: pointing up for ascending, down for descending.
    ''' </summary>
    Private Sub DrawSort(ByVal Asc As Boolean, ByVal G As Graphics, ByVal x As Int32, ByVal y As Int32)
        Dim Pen(1) As System.Drawing.Pen
        Pen(0) = New System.Drawing.Pen(HeaderShadow2color)
        Pen(1) = New System.Drawing.Pen(Color.White)
        If Asc Then
            G.DrawLine(Pen(1), x, y + 6, x + 6, y + 6)
            G.DrawLine(Pen(0), x, y + 6, x + 3, y)
            G.DrawLine(Pen(1), x + 4, y, x + 7, y + 6)
        Else
            G.DrawLine(Pen(0), x, y, x + 6, y)
            G.DrawLine(Pen(0), x, y, x + 3, y + 6)
            G.DrawLine(Pen(1), x + 4, y + 6, x + 7, y)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The single repaint path: does nothing while _NoRefresh is set, else invalidates the header,
    ''' the detail box or both. MeRefresh(False) repaints only the detail; MeRefresh(True, False)
    ''' only the header.
    ''' </summary>
    Private Sub MeRefresh(Optional ByVal Header As Boolean = True, Optional ByVal Detail As Boolean = True)
        If Me._NoRefresh Then Exit Sub
        If Header Then Me.picHeader.Invalidate()
        If Detail Then Me.picDetail.Invalidate()
    End Sub
    ''' <summary>
    ''' Panel1's width with negatives clamped to 0; MeHeight does the same with the height through
    ''' IIf.
    ''' </summary>
    Private ReadOnly Property MeWidth As Int32
        Get
            If Me.Panel1.Width < 0 Then
                Return 0
            Else
                Return Me.Panel1.Width
            End If
        End Get
    End Property

    Private ReadOnly Property MeHeight As Int32
        Get
            Return IIf(Me.Panel1.Height < 0, 0, Me.Panel1.Height)
        End Get
    End Property
    ''' <summary>
    ''' Maps an x in picture-box coordinates, where horizontal scrolling is already applied by
    ''' moving the boxes, to the first column whose Right lies past it. Example: Rights 100, 150,
    ''' 230 map x 120 to 1 and x 230 or more to -1. Zero-width columns are never returned since
    ''' their Right equals the previous one.
    ''' </summary>
    Private Function ConvertScreenPositionXToItem(ByVal x As Int32) As Int32
        Dim ix As Int32
        If ColumnsPos Is Nothing Then Return -1

        For ix = 0 To ColumnsPos.Length - 1
            If x < ColumnsPos(ix).Right Then
                ''Wyliczyliśmy
                Return ix
            End If
        Next
        Return -1
    End Function

    Private Function ConvertScreenPositionYToItem(ByVal y As Int32) As Int32

        ' Example: y 40 with the window starting at 10 gives row 12. The row just past the last
        ' item maps to -2 only in insert mode; anything further is -1.
        y = Int(y / ItemHeight) + Me.WindowStartItemIndex
        If y > (Me.Items.Count - 1) Then
            If (Me.InsertMode And y = Me.Items.Count) Then
                Return -2
            Else
                ''Out of the range
                Return -1
            End If
        End If
        Return y
    End Function


    ''' <summary>
    ''' Cell box in detail-box coordinates, inset 1 px on each side so grid lines stay visible.
    ''' Example: column 100–150, item 12 with the window at 10 gives (101, 37, 48, 16). Rows above
    ''' the window give a negative top.
    ''' </summary>
    Friend Function GetItemRectangle(ByVal ItemIndex As Int32, ByVal ItemColumnIndex As Int32) As Rectangle
        Dim ItemX As Int32
        Dim ItemY As Int32
        Dim topPos As Int32
        ItemX = ColumnsPos(ItemColumnIndex).Left
        topPos = ColumnsPos(ItemColumnIndex).Right
        '''Item Y
        ItemY = (ItemIndex - WindowStartItemIndex) * Me.ItemHeight

        Return New Rectangle(ItemX + 1, _
                             ItemY + 1, _
                             topPos - ItemX - 2, ItemHeight - 2)

    End Function

    ''' <summary>
    ''' Entering the control moves focus to picDetail, whose KeyDown drives navigation.
    ''' </summary>
    Private Sub dsGrid_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        Me.picDetail.Focus()

    End Sub

#Region "Mouse settings"
    ''' <summary>
    ''' Three cases: while a border is dragged, the resize line follows the mouse but stops at the
    ''' dragged column's left edge; near a border, the split cursor shows and the hover highlight is
    ''' dropped; otherwise, for Clickable headers only, the hovered column is tracked, none over the
    ''' group row. The header repaints only when the hovered column changes.
    ''' </summary>
    Private Sub picHeader_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picHeader.MouseMove
        Dim tmpGrabber As Int32 = Me.CursorIsNearColumn(e.X)
        If Not Me._SplitColumn = -1 Then
            ''Przesunięcie Slidera
            Dim preSplit As Int32 = 0
            ' Column 0 keeps preSplit at 0, which equals its Left anyway.
            If Me._SplitColumn > 0 Then preSplit = Me.ColumnsPos(Me._SplitColumn).Left
            If e.X < preSplit Then
                Me._SplitPosition = preSplit
            Else
                Me._SplitPosition = e.X
            End If
            MeRefresh()
        ElseIf tmpGrabber <> -1 Then
            Me.Cursor = Cursors.VSplit
            Me._CurrentHeaderMouseMove = -1
            MeRefresh(True, False)
        Else
            If Not Me.Cursor Is System.Windows.Forms.Cursors.Default Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If

            If Not HeaderStyle = ColumnHeaderStyle.Clickable Then Exit Sub
            If HeaderRows > 1 AndAlso e.Y < ItemHeight Then

                If Not Me._CurrentHeaderMouseMove = -1 Then
                    Me._CurrentHeaderMouseMove = -1
                    MeRefresh(True, False)
                End If
            Else
                Dim NewVal As Int32 = ConvertScreenPositionXToItem(e.X)
                If Not Me._CurrentHeaderMouseMove = NewVal Then
                    Me._CurrentHeaderMouseMove = NewVal
                    Me.MeRefresh(True, False)
                End If
            End If
        End If
    End Sub

    Private Sub picHeader_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picHeader.MouseLeave
        If Not Me.Cursor Is System.Windows.Forms.Cursors.Default Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        If Not HeaderStyle = ColumnHeaderStyle.Clickable Then Exit Sub
        Me._CurrentHeaderMouseMove = -1
        Me.MeRefresh(True, False)
    End Sub

    ''' <summary>
    ''' Left button: selects the column under the mouse and, near a border, starts a resize.
    ''' CursorIsNearColumn returns index + 1, so SplitClick - 1 is the column whose right edge was
    ''' grabbed. The pressed look is set only for a plain click on a caption of a Clickable header.
    ''' </summary>
    Private Sub picHeader_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picHeader.MouseDown
        Dim SplitClick As Int32
        RaiseEvent ValidateXYItem(SelectedItemIndex, SelectedItemColumnIndex)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Runs before any of the checks below, so every left click in the header, a border
            ' grab or group-row click included, moves the selected column.
            Me.SelectedItemColumnIndex = ConvertScreenPositionXToItem(e.X)
            SplitClick = CursorIsNearColumn(e.X)
            If Not SplitClick = -1 Then
                Me._SplitPosition = e.X
                Me._SplitColumn = SplitClick - 1
            End If
            If Not HeaderStyle = ColumnHeaderStyle.Clickable Then Exit Sub
            If Not SplitClick = -1 Then Exit Sub
            If HeaderRows > 1 AndAlso e.Y < ItemHeight Then Exit Sub
            Me._ColumnMouseDown = True
            MeRefresh(True, False)

        End If

    End Sub
    ''' <summary>
    ''' Right button opens the header menu at the cursor. Otherwise a pending resize finishes, or a
    ''' release over a caption of a Clickable header sorts and raises ColumnClick.
    ''' </summary>
    Private Sub picHeader_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picHeader.MouseUp
        Dim ix As Int32
        Dim TmpStr As String
        If e.Button = Windows.Forms.MouseButtons.Right Then

            Menu = Me.GetHeaderMenu
            Menu.TrackPopup(sender.PointToScreen(New Point(e.X, e.Y)))
        ElseIf Not Me._SplitColumn = -1 Then
            ' New width runs from the column's left edge to the release point; under 5 px,
            ' negatives included, the column gets width 0, which the arrow keys and autosize treat
            ' as hidden. Example: left 150, release at 152 gives 2, stored as 0.
            Dim NewWidth As Int32 = e.X - Me.ColumnsPos(Me._SplitColumn).Left
            If NewWidth < 5 Then NewWidth = 0
            Me._SplitPosition = -1
            Me.Columns(Me._SplitColumn).Width = NewWidth
            ' Called directly because setting Width on a ColumnHeader raises no Change.
            Me.Column_change()
            Me._SplitColumn = -1
            Me.Cursor = Cursors.Default
        ElseIf HeaderStyle = ColumnHeaderStyle.Clickable AndAlso (HeaderRows <= 1 OrElse e.Y >= ItemHeight) Then
            ''Sortowanie
            If Not Me._SortOrder = Windows.Forms.SortOrder.None Then
                ' Clicking the sorted column flips the order; another column starts Ascending. The
                ' column is the one from the last mouse move, not worked out from e.X again.
                If Me._CurrentHeaderMouseMove = Me._SortedColumnIndex Then
                    Select Case _SortOrder
                        Case Windows.Forms.SortOrder.None
                        Case Windows.Forms.SortOrder.Ascending
                            Me._SortOrder = Windows.Forms.SortOrder.Descending
                        Case Windows.Forms.SortOrder.Descending
                            Me._SortOrder = Windows.Forms.SortOrder.Ascending
                    End Select

                Else
                    Me._SortedColumnIndex = Me._CurrentHeaderMouseMove
                    Me._SortOrder = Windows.Forms.SortOrder.Ascending
                End If

                ' The selected row's Key is kept to reselect that row after the sort moves it; the
                ' search takes the first item with that Key, so duplicate keys can land on another
                ' row.
                TmpStr = ""
                ' The insert row (-2) has no item, and so no Key.
                If SelectedItem IsNot Nothing Then
                    TmpStr = SelectedItem.Key
                End If

                Me.Items.Sort(Me._SortedColumnIndex, Me._SortOrder, Me.Columns(Me._SortedColumnIndex).DataType)
                If Not TmpStr = "" Then
                    For ix = 0 To Me.Items.Count - 1
                        If Me.Items(ix).Key = TmpStr Then
                            Me.SelectedItemIndex = ix
                            Exit For
                        End If
                    Next
                End If
                Me.MeRefresh(False)

            End If
            ''Rysowanie
            Me._ColumnMouseDown = False
            Me.MeRefresh(True, False)
            ' Raised whether or not a sort ran, with the hovered column or -1.
            RaiseEvent ColumnClick(Me._CurrentHeaderMouseMove)
        End If
        Return

    End Sub

    ''' <summary>
    ''' Order matters: ValidateXYItem sees the old cell; with _NoRefresh set the row setter doesn't
    ''' repaint, and after it is cleared the column setter repaints once for both.
    ''' SelectedItemChanged fires before the column is updated. Any button moves the selection, so a
    ''' right click picks the row the menu acts on.
    ''' </summary>
    Private Sub picDetail_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picDetail.MouseDown
        Me._NoRefresh = True
        RaiseEvent ValidateXYItem(Me.SelectedItemIndex, Me.SelectedItemColumnIndex)
        Me.SelectedItemIndex = Me.ConvertScreenPositionYToItem(e.Y)

        Me._NoRefresh = False
        Me.SelectedItemColumnIndex = Me.ConvertScreenPositionXToItem(e.X)
        picDetail.Focus()
        ' Passes the event on so MouseDown handlers on the control itself run, with coordinates
        ' relative to picDetail.
        Me.OnMouseDown(e)

        If e.Button = Windows.Forms.MouseButtons.Left Then RaiseEvent SelectedXYItemChanged(SelectedItemIndex, SelectedItemColumnIndex)


    End Sub
    ''' <summary>
    ''' Right button opens the detail menu; other buttons raise ItemClick only while a row is
    ''' selected, the insert row (-2) included.
    ''' </summary>
    Private Sub picDetail_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picDetail.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Menu = Me.GetDetailMenu
            Menu.TrackPopup(sender.PointToScreen(New Point(e.X, e.Y)))
        Else

            If Not Me.SelectedItemIndex = -1 Then
                RaiseEvent ItemClick(Me.SelectedItemIndex, Me.SelectedItemColumnIndex)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the selection set by the preceding mouse-down.
    ''' </summary>
    Private Sub picDetail_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picDetail.DoubleClick
        ''Raise events
        RaiseEvent ItemDblClick(Me.SelectedItemIndex, Me.SelectedItemColumnIndex)
    End Sub
    ''' <summary>
    ''' Passes moves on so MouseMove handlers on the control see movement over the detail area.
    ''' </summary>
    Private Sub picDetail_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picDetail.MouseMove
        MyBase.OnMouseMove(e)
    End Sub
#End Region

#Region "Scrolls"
    ''' <summary>
    ''' Both boxes move left by the scroll value, keeping header and rows aligned while ColumnsPos
    ''' stays in unscrolled coordinates.
    ''' </summary>
    Private Sub HScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged
        Me.SuspendLayout()
        Me.picHeader.Left = 0 - Me.HScrollBar1.Value
        Me.picDetail.Left = 0 - Me.HScrollBar1.Value
        Me.ResumeLayout()
    End Sub

    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        ' The scroll value is in pixels, so value 90 starts the window at item 5.
        Me.WindowStartItemIndex = Int(Me.VScrollBar1.Value / ItemHeight)
        ' Upper limit for the window start: items + 1, plus the insert and info rows, less the
        ' whole rows on screen minus one. Example: 50 items in a 265-px box show 14 whole rows, so
        ' RNG = 51 - 13 = 38.
        Dim RNG As Int32 = Me.Items.Count + 1
        If Me._InsertMode Then RNG += 1
        RNG += Me._InfoLines
        RNG = RNG - ((Int(Me.picDetail.Height / ItemHeight)) - 1)

        If Me.WindowStartItemIndex > RNG Then Me.WindowStartItemIndex = RNG

        Me.picDetail.Invalidate()

    End Sub
#End Region

    ''' <summary>
    ''' The layout follows each resize only while the control is visible.
    ''' </summary>
    Private Sub dsGrid_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not Me.Visible Then Exit Sub
        Me.PrzeliczScrolle()
    End Sub

#Region "keys"
    ''' <summary>
    ''' Handles keys from picDetail and from the control. The first Select raises ValidateXYItem for
    ''' navigation keys before anything moves; the second makes the move. PageUp To Down covers the
    ''' paging, End, Home and arrow keys, though only the arrows move here. Other keys go to the
    ''' type-ahead search.
    ''' </summary>
    Private Sub dsGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles picDetail.KeyDown, Me.KeyDown
        Dim ix As Int32
        Select Case e.KeyCode
            Case Keys.Tab, Keys.LineFeed, Keys.Enter, Keys.PageUp To Keys.Down
                RaiseEvent ValidateXYItem(SelectedItemIndex, SelectedItemColumnIndex)
        End Select

        Select Case e.KeyCode
            Case Keys.Right
                ' Right and Left skip zero-width columns; at the first or last visible column the
                ' selection stays.
                For ix = (SelectedItemColumnIndex + 1) To Me.Columns.Count - 1
                    If Me.Columns(ix).Width <> 0 Then ''Not Hidden
                        SelectedItemColumnIndex = ix
                        Exit For
                    End If
                Next

            Case Keys.Left
                For ix = SelectedItemColumnIndex - 1 To 0 Step -1
                    If Me.Columns(ix).Width <> 0 Then ''Not Hidden
                        SelectedItemColumnIndex = ix
                        Exit For
                    End If
                Next
            ' GridDown and GridUp go through SelectedItemIndex, which repaints and raises
            ' SelectedItemChanged.
            Case Keys.Down
                Me.GridDown()
            Case Keys.Up
                Me.GridUp()
            ' Enter acts as a double click on the current cell.
            Case Keys.Enter

                RaiseEvent ItemDblClick(SelectedItemIndex, SelectedItemColumnIndex)


            ' Tab moves right through every column, hidden ones included. Past the last column it
            ' wraps to the first visible column of the next row, or from the last item to the
            ' insert row (-2) in insert mode; on the insert row, and on the last row otherwise, it
            ' stays.
            Case Keys.Tab
                If SelectedItemColumnIndex < Me.Columns.Count - 1 Then
                    SelectedItemColumnIndex = SelectedItemColumnIndex + 1
                Else
                    If SelectedItemIndex = -2 Then
                        ''We are here in the insert mode
                    ElseIf SelectedItemIndex < Items.Count - 1 Then
                        ' _NoRefresh keeps the row setter from repainting; it is cleared below
                        ' before the column is set, so the column setter repaints once.
                        Me._NoRefresh = True
                        SelectedItemIndex = SelectedItemIndex + 1

                        SelectedItemColumnIndex = 0
                    ElseIf SelectedItemIndex = Items.Count - 1 And Me.InsertMode Then
                        Me._NoRefresh = True
                        SelectedItemIndex = -2
                        SelectedItemColumnIndex = 0

                    Else
                        Exit Select
                    End If

                    If SelectedItemColumnIndex = 0 Then
                        Me._NoRefresh = False
                        For ix = 0 To Me.Columns.Count - 1
                            If Columns(ix).Width <> 0 Then
                                SelectedItemColumnIndex = ix
                                Exit For
                            End If
                        Next

                    End If
                End If

            ' LineFeed always goes to the first visible column of the next row, and from the last
            ' item to -2, without checking InsertMode.
            Case Keys.LineFeed
                ''znowu w Insert mode
                Me._NoRefresh = True

                SelectedItemColumnIndex = 0
                If SelectedItemIndex < Me.Items.Count - 1 Then
                    SelectedItemIndex += 1

                Else

                    SelectedItemIndex = -2
                End If
                Me._NoRefresh = False

                For ix = 0 To Me.Columns.Count - 1

                    If Me.Columns(ix).Width <> 0 Then
                        Me.SelectedItemColumnIndex = ix
                        Exit For
                    End If
                Next
            Case Else
                ' Other keys feed the type-ahead search; they neither scroll nor raise
                ' SelectedXYItemChanged.
                e.Handled = ProcessFind(e)
                Exit Sub
        End Select

        ' After a move, GoToItem scrolls only when the cell isn't fully visible.
        If Not ItemVisible(SelectedItemIndex, SelectedItemColumnIndex) Then
            GoToItem(SelectedItemIndex, SelectedItemColumnIndex)
        End If
        RaiseEvent SelectedXYItemChanged(SelectedItemIndex, SelectedItemColumnIndex)
        e.Handled = True

    End Sub
#End Region
    ''' <summary>
    ''' Builds buffor from letters, digits (keypad included) and space, uppercases it and searches
    ''' the selected column for the first item containing it; three specific key values clear buffor
    ''' instead. Example: typing K then O searches KO. The text keeps growing with each key until a
    ''' clearing key.
    ''' </summary>
    Private Function ProcessFind(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
        Select Case e.KeyValue
            Case 13, 46, 8
                buffor = ""
                Return True
        End Select
        Select Case e.KeyCode
            ''Numeric keypad
            Case Keys.NumPad0
                buffor += "0"
            Case Keys.NumPad1
                buffor += "1"
            Case Keys.NumPad2
                buffor += "2"
            Case Keys.NumPad3
                buffor += "3"
            Case Keys.NumPad4
                buffor += "4"
            Case Keys.NumPad5
                buffor += "5"
            Case Keys.NumPad6
                buffor += "6"
            Case Keys.NumPad7
                buffor += "7"
            Case Keys.NumPad8
                buffor += "8"
            Case Keys.NumPad9
                buffor += "9"

            Case Keys.A To Keys.Z, Keys.D0 To Keys.D9, Keys.Space
                ' For A–Z, D0–D9 and Space the key value equals the character code of the
                ' uppercase letter, digit or space.
                buffor += Chr(e.KeyValue)
            Case Else
                ' Modifier, function and punctuation keys are no part of the text searched for.
                Return False
        End Select
        ''Change to uppercase
        buffor = buffor.ToUpper
        ' The result becomes e.Handled: True only when an item matched and was selected.
        Return Find(buffor)
    End Function


#Region "Up and Down in Grid"
    ''' <summary>
    ''' In insert mode Down from the last item enters the insert row (-2) and stays there; otherwise
    ''' it stops at the last item. From no selection (-1) it moves to item 0, or to -2 in insert
    ''' mode with no items.
    ''' </summary>
    Private Sub GridDown()
        If Me.InsertMode Then
            If Me.SelectedItemIndex = -2 Then Exit Sub
            If Me.SelectedItemIndex = Me.Items.Count - 1 Then
                Me.SelectedItemIndex = -2
            ElseIf Me.SelectedItemIndex < Me.Items.Count - 1 Then
                Me.SelectedItemIndex += 1
            End If
        Else
            If Me.SelectedItemIndex < Me.Items.Count - 1 Then
                Me.SelectedItemIndex += 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Up from the insert row returns to the last item; otherwise it stops at item 0, and -1 stays
    ''' -1.
    ''' </summary>
    Private Sub GridUp()
        If Me.InsertMode And Me.SelectedItemIndex = -2 Then
            If Me.Items.Count > 0 Then Me.SelectedItemIndex = Me.Items.Count - 1
        ElseIf Me.SelectedItemIndex > 0 Then
            Me.SelectedItemIndex -= 1
        End If
    End Sub
#End Region

    ''Override Function
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Each wheel step scrolls two rows (2 × 18 = 36 px), clamped to 0 and Maximum; only the
        ' sign of Delta counts. The bar's ValueChanged handler moves the window.
        If Not Me.VScrollBar1.Visible Then Exit Sub
        Dim VAL As Int32 = (Me.VScrollBar1.SmallChange * 2)
        If e.Delta > 0 Then
            ''UP
            If Me.VScrollBar1.Value > VAL Then
                Me.VScrollBar1.Value -= VAL
            Else
                Me.VScrollBar1.Value = 0

            End If

        Else
            ''Down
            If Me.VScrollBar1.Value < Me.VScrollBar1.Maximum - VAL Then
                Me.VScrollBar1.Value += VAL
            Else
                Me.VScrollBar1.Value = Me.VScrollBar1.Maximum
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns index + 1 of the first column whose right edge lies strictly within 4 px of x, or
    ''' -1; callers subtract 1. Example: Right 100 matches x 97 to 103. Zero-width columns share the
    ''' previous Right, so the earlier column wins.
    ''' </summary>
    Private Function CursorIsNearColumn(ByVal Value As Int32) As Int32
        Dim ix As Int32
        Dim Rng1 As Int32
        Dim Rng2 As Int32
        For ix = 0 To Columns.Count - 1
            Rng1 = ColumnsPos(ix).Right - 4
            Rng2 = ColumnsPos(ix).Right + 4
            If Value > Rng1 AndAlso Value < Rng2 Then Return ix + 1
        Next
        Return -1
    End Function

#Region "Column autosize"
    ''' <summary>
    ''' Picks the item with the most characters in the column, measures it in the control font and
    ''' adds 10 px; with IncludingColumns a longer caption is measured instead, plus 20. Example: a
    ''' 73.4-px string gives 83. The minimum is 40 px; an empty column without caption gets 0.
    ''' </summary>
    Private Sub subAutosize(ByVal ColumnIndex As Int32, Optional ByVal IncludingColumns As Boolean = False)
        Dim ItemIndex As Int32
        Dim maxlength As Int32
        Dim Value As Int32
        If Items.Count = 0 Then Exit Sub
        Dim tmp As String
        Dim ColSize As SizeF
        ''Long item
        ItemIndex = 0
        maxlength = 0
        For ix As Int32 = 0 To Items.Count - 1
            tmp = Items(ix).Column(ColumnIndex)
            ' The candidate is chosen by character count, not measured width, so a shorter but
            ' wider string can be skipped.
            If tmp.Length > maxlength Then
                ItemIndex = ix
                maxlength = tmp.Length
            End If
        Next
        Using g As Graphics = Me.CreateGraphics()
            ColSize = g.MeasureString(Items(ItemIndex).Column(ColumnIndex), Font)
        End Using
        Value = ColSize.Width + 10
        ''Including columns = header
        If IncludingColumns Then
            tmp = Columns(ColumnIndex).Text

            If tmp.Length > maxlength Then
                Using g As Graphics = Me.CreateGraphics()
                    ColSize = g.MeasureString(tmp, Font)
                End Using
                Value = ColSize.Width + 20
            End If
        End If
        If Value < 40 Then Value = 40
        ' Only visible columns are written, so an empty uncaptioned visible column becomes hidden
        ' and a hidden column is never widened.
        If maxlength = 0 And Columns(ColumnIndex).Text = "" Then Value = 0
        ''zmiana
        If Me.Columns(ColumnIndex).Width > 0 Then

            Me.Columns(ColumnIndex).Width = Value

        End If
        ' Recomputes positions, since setting Width raises no event.
        Me.Column_change()
    End Sub

    ''' <summary>
    ''' Each column call rebuilds ColumnsPos and the whole scroll layout.
    ''' </summary>
    Public Sub subAutosize(Optional ByVal IncludingColumns As Boolean = False)
        If Items.Count = 0 Then Exit Sub
        For i As Int32 = 0 To Columns.Count - 1
            Me.subAutosize(i, IncludingColumns)
        Next
    End Sub


#End Region
#Region "mark, act"
    Private Sub MarkCurrent()
        ' The mark commands work on the selected row, and a click below the rows selects none.
        If Me.SelectedItem Is Nothing Then Exit Sub
        ' Marked rows are painted pink by DrawMarked.
        Me.SelectedItem.Marked = True
        Me.MeRefresh(False)
    End Sub
    ''' <summary>
    ''' Marks every item whose value in the selected column equals the selected item's, itself
    ''' included, and shows the count. When only the selected row matches, that row is unmarked
    ''' instead, even if it was marked before.
    ''' </summary>
    Private Sub MarkSame()
        ''Zaznaczamy wszystkie te same
        Dim tmp As String
        Dim ix As Int32
        Dim l As Int32
        If Me.SelectedItem Is Nothing Then Exit Sub
        tmp = Me.SelectedItem.Column(SelectedItemColumnIndex)
        l = 0
        For ix = 0 To Me.Items.Count - 1
            If Me.Items(ix).Column(SelectedItemColumnIndex) = tmp Then
                Me.Items(ix).Marked = True
                l = l + 1
            End If
        Next
        If l > 1 Then
            MsgBox("Zaznaczono wierszy: " & l, MsgBoxStyle.Information, "Zaznaczanie")
            MeRefresh(False)
        Else
            MsgBox("Nie znaleziono wierszy.", MsgBoxStyle.Information, "Zaznaczanie")
            Me.SelectedItem.Marked = False
        End If
    End Sub
    ''' <summary>
    ''' Marks every item whose value differs from the selected one; the selected item is never
    ''' marked here and nothing is unmarked.
    ''' </summary>
    Private Sub MarkOther()
        Dim tmp As String
        Dim ix As Int32
        Dim l As Int32
        If Me.SelectedItem Is Nothing Then Exit Sub
        tmp = Me.SelectedItem.Column(SelectedItemColumnIndex)
        l = 0
        For ix = 0 To Me.Items.Count - 1
            If (Me.Items(ix).Column(SelectedItemColumnIndex) <> tmp) Then
                Me.Items(ix).Marked = True
                l = l + 1
            End If
        Next
        If l > 0 Then
            MsgBox("Zaznaczono wierszy: " & l, MsgBoxStyle.Information, "Zaznaczanie")
            MeRefresh(False)
        Else
            MsgBox("Nie znaleziono wierszy.", MsgBoxStyle.Information, "Zaznaczanie")
        End If
    End Sub

#End Region

#Region "Find"

    ''' <summary>
    ''' Prompts for text, uppercases it and searches the selected column; an empty answer or Cancel
    ''' does nothing.
    ''' </summary>
    Private Sub Find()
        Dim tmp As String
        tmp = InputBox("Podaj fragment nazwy", "Szukanie firmy").ToUpper
        If tmp = "" Then Exit Sub
        Find(tmp)
    End Sub

    ''' <summary>
    ''' Scans from item 0 for the first item whose selected-column value contains Val, both
    ''' uppercased, then selects it and scrolls it into view. With no selected column (-1) the
    ''' Column getter returns empty for every item, so a non-empty Val matches nothing.
    ''' </summary>
    Private Function Find(ByVal Val As String) As Boolean
        Dim ItemIndexToSelect As Int32
        Dim ColumnIndexToSelect As Int32
        ItemIndexToSelect = 0
        ColumnIndexToSelect = 0
        For ItemIndexToSelect = 0 To Me.Items.Count - 1
            If Me.Items(ItemIndexToSelect).Column(SelectedItemColumnIndex).ToUpper.IndexOf(Val) >= 0 Then
                Me.SelectedItemIndex = ItemIndexToSelect
                GoToItem(ItemIndexToSelect, SelectedItemColumnIndex)
                Return True
            End If
        Next
        Return False
    End Function
#End Region

    ''' <summary>
    ''' Unmarks only the selected row; the -1 and -2 selections do nothing.
    ''' </summary>
    Private Sub MarkClear()
        If Me.SelectedItem Is Nothing Then Exit Sub
        Me.SelectedItem.Marked = False
        Me.MeRefresh(False)
    End Sub

    ''' <summary>
    ''' Unmarks every item, then repaints the detail once.
    ''' </summary>
    Private Sub MarkClearAll()
        Dim ix As Int32
        For ix = 0 To Items.Count - 1
            Items(ix).Marked = False
        Next
        Me.MeRefresh(False)
    End Sub

#Region "ToClipBoard, ToExcel"
    ''' <summary>
    ''' Builds tab-separated text: a GroupText line, a caption line, then one line per item with
    ''' dictionary IDs replaced by names, each line ending with a tab before the newline. Hidden
    ''' columns are exported too. The text goes to the clipboard.
    ''' </summary>
    Private Sub ToClipBoard()
        ''Exporty
        '' -> ToClipBoard
        '' -> ToExcel
        Dim ix As Int32
        Dim i As Int32
        ''Naglowek
        Dim tmp As String
        tmp = ""
        For ix = 0 To Me.Columns.Count - 1
            tmp += Me.Columns(ix).GroupText & vbTab
        Next
        tmp += vbNewLine
        For ix = 0 To Me.Columns.Count - 1
            tmp += Me.Columns(ix).Text & vbTab
        Next
        tmp += vbNewLine
        For i = 0 To Me.Items.Count - 1
            For ix = 0 To Me.Columns.Count - 1
                If Me.Columns(ix).DictionaryRelated Then
                    tmp += Me.Columns(ix).DictionaryNameFromID(Me.Items(i).Column(ix)) & vbTab
                Else
                    tmp += Me.Items(i).Column(ix) & vbTab
                End If
            Next
            tmp += vbNewLine
        Next
        System.Windows.Forms.Clipboard.SetDataObject(tmp)
    End Sub

    ''' <summary>
    ''' Copies to the clipboard and shows a note, then starts the external program named in the call
    ''' and sends the ^V key string to whatever window has focus at that moment. A failure to start
    ''' shows an error message.
    ''' </summary>
    Private Sub ToExcel()
        Me.ToClipBoard()
        MsgBox("Po uruchomieniu programu, wybierz [Wklej] w wybranym miejscu", MsgBoxStyle.Information, "Export")
        Try
            Process.Start("excel")
            System.Windows.Forms.SendKeys.Send("^V")

        Catch
            MsgBox("Nie udało się uruchomić programu Microsoft Excel ®", MsgBoxStyle.Critical)
            Return
        End Try
    End Sub
#End Region

#Region "Menu"
    ''' <summary>
    ''' Holds the popup from the last right click; each click builds a new one.
    ''' </summary>
    Private Menu As Crownwood.Magic.Menus.PopupMenu
    ''' <summary>
    ''' Header menu: only the autosize commands.
    ''' </summary>
    Private Function GetHeaderMenu() As Crownwood.Magic.Menus.PopupMenu
        Dim localMenu As New Crownwood.Magic.Menus.PopupMenu
        With localMenu
            .Style = Crownwood.Magic.Common.VisualStyle.IDE
            .AnimateStyle = Crownwood.Magic.Menus.Animation.System
            .Font = SystemInformation.MenuFont
            SetCommonMenu(localMenu)
        End With
        Return localMenu
    End Function
    ''' <summary>
    ''' Adds a submenu with two autosize commands. Each command's Tag is the string OnMenuItemClick
    ''' dispatches on, so Tag values and the dispatch strings must match.
    ''' </summary>
    Private Sub SetCommonMenu(ByRef topmenu As Crownwood.Magic.Menus.PopupMenu)
        ''BottomPopup - Grid CommonMenu
        Dim MnuoGroup As Crownwood.Magic.Menus.MenuCommand
        Dim mnu As Crownwood.Magic.Menus.MenuCommand
        With topmenu
            .Style = Crownwood.Magic.Common.VisualStyle.IDE
            .AnimateStyle = Crownwood.Magic.Menus.Animation.System
            .Font = SystemInformation.MenuFont
            MnuoGroup = .MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("Dopasuj szerokość "))
            mnu = MnuoGroup.MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("kolumny", AddressOf OnMenuItemClick))
            mnu.Tag = "autosize.column"
            mnu = MnuoGroup.MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("wszystkich", AddressOf OnMenuItemClick))
            mnu.Tag = "autosize.all"

        End With
    End Sub


    ''' <summary>
    ''' Detail menu: the autosize group, then mark, unmark, find and export commands, with items
    ''' captioned "-" as separators.
    ''' </summary>
    Private Function GetDetailMenu() As Crownwood.Magic.Menus.PopupMenu
        Dim localMenu As New Crownwood.Magic.Menus.PopupMenu
        Dim MnuoGroup As Crownwood.Magic.Menus.MenuCommand
        Dim mnuItem As Crownwood.Magic.Menus.MenuCommand

        With localMenu
            .Style = Crownwood.Magic.Common.VisualStyle.IDE
            .AnimateStyle = Crownwood.Magic.Menus.Animation.System
            .Font = SystemInformation.MenuFont
            SetCommonMenu(localMenu)

            ''Mark current
            MnuoGroup = .MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("-"))
            MnuoGroup = .MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("Zaznacz"))
            mnuItem = MnuoGroup.MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("ten", AddressOf OnMenuItemClick))
            mnuItem.Tag = "mark.current"
            mnuItem = MnuoGroup.MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("takie same", AddressOf OnMenuItemClick))
            mnuItem.Tag = "mark.same"
            mnuItem = MnuoGroup.MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("inne niż ten", AddressOf OnMenuItemClick))
            mnuItem.Tag = "mark.other"
            MnuoGroup = .MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("Odznacz"))
            mnuItem = MnuoGroup.MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("ten", AddressOf OnMenuItemClick))
            mnuItem.Tag = "mark.clear"
            mnuItem = MnuoGroup.MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("wszystkie", AddressOf OnMenuItemClick))
            mnuItem.Tag = "mark.clearall"
            MnuoGroup = .MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("-"))

            MnuoGroup = .MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("Szukaj", AddressOf OnMenuItemClick))
            MnuoGroup.Tag = "find"
            MnuoGroup = .MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("-"))
            MnuoGroup = .MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("Export do schowka", AddressOf OnMenuItemClick))

            MnuoGroup.Tag = "toclipboard"
            MnuoGroup = .MenuCommands.Add(New Crownwood.Magic.Menus.MenuCommand("Export do Microsoft Excel ®", AddressOf OnMenuItemClick))
            MnuoGroup.Tag = "toexcel"
        End With
        Return localMenu
    End Function



    ''' <summary>
    ''' Dispatches on the clicked command's Tag; unknown tags do nothing. Every command acts on the
    ''' current selection, which the right click on the detail area has just moved.
    ''' </summary>
    Private Sub OnMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim Cmd As String = sender.tag.ToString
        If Cmd = "autosize.column" Then
            subAutosize(SelectedItemColumnIndex, False)
        ElseIf Cmd = "autosize.all" Then
            subAutosize(False)
        ElseIf Cmd = "mark.current" Then
            MarkCurrent()
        ElseIf Cmd = "mark.same" Then
            MarkSame()
        ElseIf Cmd = "mark.other" Then
            MarkOther()
        ElseIf Cmd = "mark.clear" Then
            MarkClear()
        ElseIf Cmd = "mark.clearall" Then
            MarkClearAll()
        ElseIf Cmd = "find" Then
            Find()
        ElseIf Cmd = "toclipboard" Then
            ToClipBoard()
        ElseIf Cmd = "toexcel" Then
            ToExcel()

        End If

    End Sub
#End Region

#Region "Items"
    ''' <summary>
    ''' ArrayList of dsGridItem that raises Change after Add and Clear, handled by the grid in
    ''' Items_change; Sort reorders in place without Change, so callers repaint themselves.
    ''' </summary>
    Public Class dsGridItemCollection
        Private _items As New ArrayList
        Public Event Change()

        Default Public ReadOnly Property Item(ByVal Index As Int32) As dsGridItem
            Get
                ' No range check: an index outside the list throws from the ArrayList.
                Return _items(Index)
            End Get
        End Property

        Public ReadOnly Property Count As Int32
            Get
                If _items Is Nothing Then Return 0
                Return _items.Count
            End Get
        End Property


        Public Overloads Function Add(ByVal Value As dsGridItem) As dsGridItem
            _items.Add(Value)
            RaiseEvent Change()
            Return Value
        End Function

        Public Overloads Function Add(ByVal Text As String) As dsGridItem
            Return Add(New dsGridItem(Text, -1))
        End Function

        ''' <summary>
        ''' Replaces the list with a new empty one and raises Change.
        ''' </summary>
        Public Sub Clear()
            _items = Nothing
            _items = New ArrayList
            RaiseEvent Change()
        End Sub

        ''' <summary>
        ''' Picks a comparer by the uppercased Name of the column type: Int16, Int32, Int64 and Byte
        ''' compare as Long, Decimal and Double as Decimal, DateTime as dates, Boolean as yes/no
        ''' text, and all else, Single included, as strings. ArrayList.Sort is not stable, so rows
        ''' with equal values can change order between sorts.
        ''' </summary>
        Public Sub Sort(ByVal ColumnIndex As Int32, ByVal ColumnSortOrder As System.Windows.Forms.SortOrder, ByVal DataType As Type)
            Select Case DataType.Name.ToUpper
                Case "INTEGER", "BYTE", "SHORT", "LONG", "INT16", "INT32", "INT64"
                    _items.Sort(New ComparerItemsLong(ColumnIndex, ColumnSortOrder))
                Case "DECIMAL", "DOUBLE"
                    _items.Sort(New ComparerItemsDecimal(ColumnIndex, ColumnSortOrder))
                Case "DATETIME", "DATE"
                    _items.Sort(New ComparerItemsDate(ColumnIndex, ColumnSortOrder))
                Case "BOOLEAN"
                    _items.Sort(New ComparerItemsBoolean(ColumnIndex, ColumnSortOrder))
                Case Else
                    _items.Sort(New ComparerItemsString(ColumnIndex, ColumnSortOrder))
            End Select
        End Sub

        ''' <summary>
        ''' Culture-aware String.Compare on the column text; Descending swaps the operands, and None
        ''' returns the Function default 0.
        ''' </summary>
        Friend Class ComparerItemsString
            Implements IComparer
            Protected _ColumnIndex As Int32
            Protected _ColumnSortOrder As System.Windows.Forms.SortOrder

            Public Sub New(ByVal ColumnIndex As Int32, ByVal ColumnSortOrder As System.Windows.Forms.SortOrder)
                _ColumnIndex = ColumnIndex
                _ColumnSortOrder = ColumnSortOrder
            End Sub

            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
                Dim SortPowerX As String
                Dim SortPowerY As String
                SortPowerX = DirectCast(x, dsGridItem).Column(_ColumnIndex)
                SortPowerY = DirectCast(y, dsGridItem).Column(_ColumnIndex)
                Select Case _ColumnSortOrder
                    Case Windows.Forms.SortOrder.None
                    Case Windows.Forms.SortOrder.Ascending
                        Return String.Compare(SortPowerX, SortPowerY)
                    Case Windows.Forms.SortOrder.Descending
                        Return String.Compare(SortPowerY, SortPowerX)
                End Select
            End Function
        End Class
        ''' <summary>
        ''' Text that fails to convert, empty included, counts as 0 and sorts among the zeros; None
        ''' returns 0.
        ''' </summary>
        Friend Class ComparerItemsDecimal
            Implements IComparer
            Protected _ColumnIndex As Int32
            Protected _ColumnSortOrder As System.Windows.Forms.SortOrder

            Public Sub New(ByVal ColumnIndex As Int32, ByVal ColumnSortOrder As System.Windows.Forms.SortOrder)
                _ColumnIndex = ColumnIndex
                _ColumnSortOrder = ColumnSortOrder
            End Sub

            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
                ''Decimal compare.
                Dim SortPowerX As Decimal = 0
                Dim SortPowerY As Decimal = 0
                Try
                    SortPowerX = CType(DirectCast(x, dsGridItem).Column(_ColumnIndex), Decimal)
                Catch

                End Try
                Try
                    SortPowerY = CType(DirectCast(y, dsGridItem).Column(_ColumnIndex), Decimal)
                Catch

                End Try
                Select Case _ColumnSortOrder
                    Case Windows.Forms.SortOrder.None
                    Case Windows.Forms.SortOrder.Ascending
                        Return Decimal.Compare(SortPowerX, SortPowerY)
                    Case Windows.Forms.SortOrder.Descending
                        Return Decimal.Compare(SortPowerY, SortPowerX)
                End Select
            End Function
        End Class
        ''' <summary>
        ''' Text is converted with CType to Long, so fractional text is rounded and failures count
        ''' as 0.
        ''' </summary>
        Friend Class ComparerItemsLong
            Implements IComparer
            Protected _ColumnIndex As Int32
            Protected _ColumnSortOrder As System.Windows.Forms.SortOrder

            Public Sub New(ByVal ColumnIndex As Int32, ByVal ColumnSortOrder As System.Windows.Forms.SortOrder)
                _ColumnIndex = ColumnIndex
                _ColumnSortOrder = ColumnSortOrder
            End Sub

            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
                ''Integer compare.
                Dim SortPowerX As Long
                Dim SortPowerY As Long
                Try
                    SortPowerX = CType(DirectCast(x, dsGridItem).Column(_ColumnIndex), Long)
                Catch
                    SortPowerX = 0
                End Try
                Try
                    SortPowerY = CType(DirectCast(y, dsGridItem).Column(_ColumnIndex), Long)
                Catch
                    SortPowerY = 0
                End Try
                Select Case _ColumnSortOrder
                    Case Windows.Forms.SortOrder.None
                    Case Windows.Forms.SortOrder.Ascending
                        Return SortPowerX.CompareTo(SortPowerY)
                    Case Windows.Forms.SortOrder.Descending
                        Return SortPowerY.CompareTo(SortPowerX)
                End Select
            End Function
        End Class
        ''' <summary>
        ''' Text that fails to convert keeps the early fallback date from the declaration, so such
        ''' rows sort before real dates in ascending order.
        ''' </summary>
        Friend Class ComparerItemsDate
            Implements IComparer
            Protected _ColumnIndex As Int32
            Protected _ColumnSortOrder As System.Windows.Forms.SortOrder

            Public Sub New(ByVal ColumnIndex As Int32, ByVal ColumnSortOrder As System.Windows.Forms.SortOrder)
                _ColumnIndex = ColumnIndex
                _ColumnSortOrder = ColumnSortOrder
            End Sub

            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
                ''Date compare.
                Dim SortPowerX As DateTime = DateSerial(1000, 1, 1)
                Dim SortPowerY As DateTime = DateSerial(1000, 1, 1)
                Try
                    SortPowerX = CType(DirectCast(x, dsGridItem).Column(_ColumnIndex), DateTime)
                Catch

                End Try
                Try
                    SortPowerY = CType(DirectCast(y, dsGridItem).Column(_ColumnIndex), DateTime)
                Catch

                End Try
                Select Case _ColumnSortOrder
                    Case Windows.Forms.SortOrder.None
                    Case Windows.Forms.SortOrder.Ascending
                        Return DateTime.Compare(SortPowerX, SortPowerY)
                    Case Windows.Forms.SortOrder.Descending
                        Return DateTime.Compare(SortPowerY, SortPowerX)
                End Select
            End Function
        End Class
        ''' <summary>
        ''' YES, TRUE, TAK or 1 in any case count as True, anything else False; ascending puts False
        ''' first, as Boolean.CompareTo orders False before True.
        ''' </summary>
        Friend Class ComparerItemsBoolean
            Implements IComparer
            Protected _ColumnIndex As Int32
            Protected _ColumnSortOrder As System.Windows.Forms.SortOrder

            Public Sub New(ByVal ColumnIndex As Int32, ByVal ColumnSortOrder As System.Windows.Forms.SortOrder)
                _ColumnIndex = ColumnIndex
                _ColumnSortOrder = ColumnSortOrder
            End Sub

            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
                Dim SortPowerX As Boolean
                Dim SortPowerY As Boolean
                Dim StrPowerX As String
                Dim StrPowerY As String

                StrPowerX = DirectCast(x, dsGridItem).Column(_ColumnIndex)
                StrPowerY = DirectCast(y, dsGridItem).Column(_ColumnIndex)
                Select Case StrPowerX.ToUpper
                    Case "YES", "TRUE", "TAK", "1"
                        SortPowerX = True
                    Case Else
                        SortPowerX = False
                End Select
                Select Case StrPowerY.ToUpper
                    Case "YES", "TRUE", "TAK", "1"
                        SortPowerY = True
                    Case Else
                        SortPowerY = False
                End Select

                Select Case _ColumnSortOrder
                    Case Windows.Forms.SortOrder.None
                    Case Windows.Forms.SortOrder.Ascending
                        Return SortPowerX.CompareTo(SortPowerY)
                    Case Windows.Forms.SortOrder.Descending
                        Return SortPowerY.CompareTo(SortPowerX)
                End Select
            End Function
        End Class
    End Class

    ''' <summary>
    ''' One row: a Key kept apart from the shown values, one string per column in _SubItems, a
    ''' Marked flag and an image index. Reading a column past the array returns empty instead of
    ''' throwing.
    ''' </summary>
    Public Class dsGridItem
        Private _SubItems As String()

        Public Key As String
        Public Marked As Boolean = False
        Private _Text As String = "Column"
        Private _ImageIndex As Int32 = -1

        ''' <summary>
        ''' One-column item holding Value at index 0.
        ''' </summary>
        Public Sub New(ByVal Key As String, ByVal Value As String, Optional ByVal ImageIndex As Int32 = -1)
            Me.Key = Key

            ReDim _SubItems(0)
            Me.Column(0) = Value
            Me.ImageIndex = ImageIndex
        End Sub
        ''' <summary>
        ''' Clones the array, so later changes to the caller's array don't reach the item. An empty
        ''' array leaves _SubItems Nothing and ImageIndex -1, and every Column read then returns
        ''' empty.
        ''' </summary>
        Public Sub New(ByVal Key As String, ByVal Values() As String, Optional ByVal ImageIndex As Int32 = -1)
            Me.Key = Key
            If Values.Length = 0 Then Exit Sub
            _SubItems = Values.Clone
            Me.ImageIndex = ImageIndex
        End Sub

        ''' <summary>
        ''' Column 0 of the row becomes Key and columns 1 on become the values, so a 4-column row
        ''' gives 3 values at 0–2; each cell passes through ADONET.CorrectNull. A one-column row
        ''' gives an empty array.
        ''' </summary>
        Public Sub New(ByVal row As DataRow, Optional ByVal ImageIndex As Int32 = -1)
            Dim ix As Int32
            Dim ItemsCount As Int32
            ItemsCount = row.ItemArray.Length
            If ItemsCount = 0 Then Exit Sub

            ReDim _SubItems(ItemsCount - 2)
            Me.Key = Lanlerix.Common.ADONET.CorrectNull(row(0), "NullKey")
            For ix = 1 To ItemsCount - 1
                _SubItems(ix - 1) = Lanlerix.Common.ADONET.CorrectNull(row(ix), "")
            Next

            Me.ImageIndex = ImageIndex

        End Sub
        ''' <summary>
        ''' Default property, so item(jx) reads column jx. The getter turns any error into empty;
        ''' the setter writes straight into the array and throws for an index past its end.
        ''' </summary>
        Default Public Property Column(ByVal index As Int32) As String
            Get
                Try
                    Return _SubItems(index)
                Catch
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                _SubItems(index) = value
            End Set
        End Property

        Public Property ImageIndex As Int32
            Get
                Return _ImageIndex
            End Get
            Set(ByVal value As Int32)
                _ImageIndex = value
            End Set
        End Property

    End Class

#End Region

#Region "Column Header"
    ''' <summary>
    ''' Wraps a 1-based VB Collection behind a 0-based indexer, so Item(0) is the first added.
    ''' Negative indexes return Nothing; indexes past Count throw from the Collection. Add and Clear
    ''' raise Change; changing a header's properties doesn't.
    ''' </summary>
    Public Class ColumnHeaderCollection
        Public Event Change()
        Private _Items As New Microsoft.VisualBasic.Collection
        Default Public ReadOnly Property Item(ByVal index As Int32) As ColumnHeader
            Get
                If index < 0 Then Return Nothing
                Return _Items.Item(index + 1)
            End Get
        End Property

        Public Overloads Function Add(ByVal Value As ColumnHeader) As ColumnHeader
            _Items.Add(Value)
            RaiseEvent Change()
            Return Value
        End Function

        Public Overloads Function Add() As ColumnHeader
            ' Default column: 100 px, left-aligned, typed String.
            Return Add(New ColumnHeader("Column", 100, HorizontalAlignment.Left, "", GetType(String)))
        End Function
        Public Overloads Function Add(ByVal Text As String) As ColumnHeader
            Return Add(New ColumnHeader(Text, 100, HorizontalAlignment.Left, "", GetType(String)))
        End Function


        Public Overloads Function Add(ByVal Text As String, ByVal Width As Int32, _
                                      Optional ByVal Alignment As System.Windows.Forms.HorizontalAlignment = HorizontalAlignment.Left, _
                                      Optional ByVal GroupText As String = "") As ColumnHeader
            Return Add(New ColumnHeader(Text, Width, Alignment, GroupText, GetType(String)))
        End Function
        ''' <summary>
        ''' The only overload that takes a data type; ColumnsFromDT uses it for Decimal columns, and
        ''' the type steers sorting and display formatting.
        ''' </summary>
        Public Overloads Function Add(ByVal Text As String, ByVal Width As Int32, ByVal ColumnDataType As Type, _
                                      Optional ByVal Alignment As System.Windows.Forms.HorizontalAlignment = HorizontalAlignment.Left, _
                                      Optional ByVal GroupText As String = "") As ColumnHeader
            Return Add(New ColumnHeader(Text, Width, Alignment, GroupText, ColumnDataType))
        End Function

        Public Sub Clear()
            _Items = Nothing
            _Items = New Microsoft.VisualBasic.Collection
            RaiseEvent Change()
        End Sub

        Public ReadOnly Property Count() As Int32
            Get
                Return _Items.Count
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One column: caption, width in px (0 counts as hidden for the arrow keys and autosize), an
    ''' optional group caption for a second header row, alignment, data type for sorting and
    ''' formatting, and an optional lookup table turning stored IDs into names.
    ''' </summary>
    Public Class ColumnHeader
        Private _Text As String = "Column"
        Private _Width As Int32 = 200
        Private _GroupText As String = ""
        Private _Align As System.Windows.Forms.HorizontalAlignment = HorizontalAlignment.Left

        ''' <summary>
        ''' Same as the full constructor with the data type fixed to String.
        ''' </summary>
        Public Sub New(ByVal Text As String, ByVal Width As Int32, ByVal Alignment As System.Windows.Forms.HorizontalAlignment, Optional ByVal GroupText As String = "")
            Me.Text = Text
            Me.Width = Width
            Me.GroupText = GroupText
            Me.Alignment = Alignment
            Me.DataType = GetType(String)
        End Sub

        Public Sub New(ByVal Text As String, ByVal Width As Int32, ByVal Alignment As System.Windows.Forms.HorizontalAlignment, ByVal GroupText As String, ByVal ColumnDatatype As Type)
            Me.Text = Text
            Me.Width = Width
            Me.GroupText = GroupText
            Me.Alignment = Alignment
            Me.DataType = ColumnDatatype

        End Sub

        Public Property Text As String
            Get
                Return Me._Text
            End Get
            Set(ByVal value As String)
                Me._Text = value
            End Set
        End Property

        Public Property Width As Int32
            Get
                Return Me._Width
            End Get
            Set(ByVal value As Int32)
                Me._Width = value
            End Set
        End Property
        Public Property GroupText As String
            Get
                Return Me._GroupText
            End Get
            Set(ByVal value As String)
                Me._GroupText = value
            End Set
        End Property

        Public Property Alignment As System.Windows.Forms.HorizontalAlignment
            Get
                Return Me._Align
            End Get
            Set(ByVal Value As System.Windows.Forms.HorizontalAlignment)
                Me._Align = Value
            End Set
        End Property
        ''DataType
        Private _DataType As Type

        Public Property DataType As Type
            Get
                Return Me._DataType
            End Get
            Set(ByVal value As Type)
                Me._DataType = value
            End Set
        End Property
        ''Dictionary
        Private _DictionaryRelated As Boolean = False
        Private _Dictionary As DataTable

        Public ReadOnly Property DictionaryRelated As Boolean
            Get
                Return Me._DictionaryRelated
            End Get
        End Property

        Public Property Dictionary As DataTable
            Get
                Return _Dictionary
            End Get
            Set(ByVal Diction As DataTable)
                ' Makes column 0 the table's primary key so DictionaryNameFromID can use
                ' Rows.Find; column 1 holds the name shown. Once set, the column stays flagged as
                ' dictionary-backed.
                Dim ColsPrimary(0 To 0) As DataColumn
                Me._Dictionary = Diction
                ColsPrimary(0) = _Dictionary.Columns(0)
                Me._Dictionary.PrimaryKey = ColsPrimary
                Me._DictionaryRelated = True
            End Set
        End Property
        ''' <summary>
        ''' Empty ID gives empty; otherwise Rows.Find on the primary key returns column 1 of the
        ''' match, or empty when no row matches.
        ''' </summary>
        Friend Default ReadOnly Property DictionaryNameFromID(ByVal ID As String) As String
            Get
                If ID = "" Then Return ""
                Dim strret As String = ""
                Dim drw As DataRow = _Dictionary.Rows.Find(ID)
                If Not drw Is Nothing Then strret = drw.Item(1)
                Return strret
            End Get
        End Property

        ''' <summary>
        ''' Free slot for callers; nothing in this class reads it.
        ''' </summary>
        Private _AdditionalInfo As Object = Nothing
        Public Property AdditionalInfo As Object
            Get
                Return _AdditionalInfo
            End Get
            Set(ByVal value As Object)
                _AdditionalInfo = value
            End Set
        End Property
    End Class

#End Region

    ''' <summary>
    ''' A picture box of this type hands every key, arrows and Tab included, to KeyDown instead of
    ''' letting the form use it for focus moves.
    ''' </summary>
    Friend Class dsGridPictureBox
        Inherits System.Windows.Forms.PictureBox

        ''' <summary>
        ''' Returning True for every key makes all of them input keys.
        ''' </summary>
        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Pixel span of one column in unscrolled grid coordinates, filled by Column_change; Right =
    ''' Left + Width, and the next column's Left equals this Right.
    ''' </summary>
    Private Structure structColumnPos
        Public Left As Int32
        Public Center As Int32
        Public Right As Int32
        Public Width As Int32
    End Structure

    ''' <summary>
    ''' Nothing until the first column is added; layout, paint and hit tests check it before
    ''' indexing.
    ''' </summary>
    Private ColumnsPos() As structColumnPos
    Private ColumnsGroupsRightPos() As Int32
    ''' <summary>
    ''' Sum of column widths, never below the panel width; also the width of both picture boxes. The
    ''' paint handler declares a local of the same name.
    ''' </summary>
    Private GridWidth As Int32
    ''' <summary>
    ''' Item shown in the top screen row; set by the vertical scroll bar, GoToItem and
    ''' PrzeliczScrolle.
    ''' </summary>
    Private WindowStartItemIndex As Int32 = 0
    ''' <summary>
    ''' 1 or 2, set by Column_change; HeaderHeight and the header handlers use it to tell the group
    ''' row from the caption row.
    ''' </summary>
    Private HeaderRows As Int32 = 1

#Region "Private STRING"
    Private HeaderColor As Color = Color.FromArgb(243, 246, 246, 246)
    Private HeaderShadow1Color As Color = Color.FromArgb(194, 206, 206, 206)
    Private HeaderShadow2color As Color = Color.FromArgb(137, 148, 148, 148)

    ''' <summary>
    ''' Friend, so other code in the assembly can change the grid line color used by picDetail_Paint
    ''' and PaintInfoLines.
    ''' </summary>
    Friend GridLineColor As Color = Color.FromArgb(194, 206, 206, 206)
    ''' <summary>
    ''' Type-ahead text from ProcessFind; it persists between keystrokes until a clearing key.
    ''' </summary>
    Private buffor As String = ""
#End Region

    ''' <summary>
    ''' Column under the mouse in the header, -1 for none; it picks both the highlighted column and
    ''' the column sorted on release.
    ''' </summary>
    Private _CurrentHeaderMouseMove As Int32 = -1
    ''' <summary>
    ''' Set by a caption press and cleared on release; switches the hover highlight to the pressed
    ''' look.
    ''' </summary>
    Private _ColumnMouseDown As Boolean = False


    ''' <summary>
    ''' Row height in px and the height of each header row; every y-to-row calculation divides by
    ''' it.
    ''' </summary>
    Friend Const ItemHeight As Int32 = 18
    Private _SplitPosition As Int32 = -1
    ''' <summary>
    ''' Column whose right border is being dragged, -1 when no resize is under way; it decides the
    ''' MouseMove and MouseUp branches.
    ''' </summary>
    Private _SplitColumn As Int32 = -1 ''SplitPosition of left column

End Class
End Namespace
