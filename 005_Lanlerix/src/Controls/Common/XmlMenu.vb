Imports System.Xml
Imports System.Drawing
Imports System.Windows.Forms

Namespace Controls.Common
Public Class XmlMenu


    Public Event SelectedMenuChanged(ByVal Index As Integer, ByVal Text As String)
    Private _menu As ContextMenu
    Private _Values As Collection

    Private mCurrentViewIndex As Integer = 0
    Private _Checked As Boolean = True
    Public Property ShowChecked() As Boolean
        Get
            Return _Checked
        End Get
        Set(value As Boolean)
            _Checked = value
        End Set
    End Property

    Public ReadOnly Property CurrentViewIndex() As Integer
        Get
            Return mCurrentViewIndex
        End Get
    End Property

    Public ReadOnly Property CurrentValue() As String
        Get
            ' Values are stored under the key "K" plus the item's position, set by the load
            ' methods.
            Return _Values("K" & CurrentViewIndex)
        End Get
    End Property


    Public Sub ShowMenu(ByVal Ctrl As Control, Optional ByVal AddToLeftPosition As Single = 0)
        ' The menu opens just below the control, shifted right by AddToLeftPosition.
        _menu.Show(Ctrl, New Point(AddToLeftPosition, Ctrl.Size.Height))
    End Sub

    Public Function LoadMenuItemsFromXML(ByVal XMLFileName As String, ByVal ID As String, ByVal StartViewIndex As Integer) As Boolean
        Dim StrucLogic As New Lanlerix.Common.Xml.StructLogic(XMLFileName)
        Dim dr() As DataRow
        dr = StrucLogic.GetItems(ID)
        If dr Is Nothing Then
            Return False
        End If
        Dim mi(dr.Length - 1) As MenuItem
        _Values = New Collection
        Dim i As Integer
        For i = 0 To dr.Length - 1
            mi(i) = New MenuItem()
            ' XML rows use column 0 as the text and column 1 as the value;
            ' LoadMenuItemsFromDataTable uses the opposite order.
            mi(i).Text = dr(i)(0)
            AddHandler mi(i).Click, AddressOf MenuItem_Click
            _Values.Add(dr(i)(1).ToString, "K" & i)
        Next
        _menu = New ContextMenu(mi)
        mCurrentViewIndex = 0
        ' An index past the last item falls back to 0. An index of -1 leaves nothing checked and
        ' raises no event; for example, 5 on a 3-item menu selects item 0.
        If StartViewIndex > dr.Length - 1 Then
            StartViewIndex = 0
        End If
        If StartViewIndex <> -1 Then
            SetView(StartViewIndex)
        End If
        Return True


    End Function

    Public Function LoadMenuItemsFromDataTable(ByVal dt As DataTable, ByVal StartViewIndex As Integer) As Boolean

        If dt.Rows.Count = 0 Then
            Return False
        End If
        Dim mi(dt.Rows.Count - 1) As MenuItem
        _Values = New Collection
        Dim i As Integer
        For i = 0 To dt.Rows.Count - 1
            mi(i) = New MenuItem()
            mi(i).Text = dt.Rows(i)(1)
            AddHandler mi(i).Click, AddressOf MenuItem_Click
            _Values.Add(dt.Rows(i)(0).ToString, "K" & i)
        Next
        _menu = New ContextMenu(mi)
        mCurrentViewIndex = 0
        If StartViewIndex > dt.Rows.Count - 1 Then
            StartViewIndex = 0
        End If
        If StartViewIndex <> -1 Then
            SetView(StartViewIndex)
        End If
        Return True
    End Function


    Public Sub SetView(ByVal Index As Integer)
        If _Checked Then
            ' A newly loaded menu starts at 0 (the loaders reset it), so item 0 is the one unchecked.
            _menu.MenuItems(mCurrentViewIndex).Checked = False
        End If
        mCurrentViewIndex = Index
        If _Checked Then
            _menu.MenuItems(mCurrentViewIndex).Checked = True
        End If
        RaiseEvent SelectedMenuChanged(Index, _menu.MenuItems(mCurrentViewIndex).Text)

    End Sub

    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' MenuItem.Index is the item's position in the menu, which matches its "K" key.
        SetView(sender.index)
    End Sub

End Class
End Namespace
