Imports System.Windows.Forms

Namespace Controls.Managers
''' <summary>
''' Wraps a ComboBox or ListBox bound to a DataTable with "id" and "name" columns. Every item is
''' expected to be a DataRowView.
''' </summary>
Public Class ExtendedList
    Private _IsFilling As Boolean
    Private WithEvents _Control As ListControl

    Public Sub New(ByVal ConnectedControl As ListControl)
        _Control = ConnectedControl
    End Sub
    Public Sub Dispose()
        _Control = Nothing
    End Sub

    Public ReadOnly Property IsFilling() As Boolean
        Get
            Return _IsFilling
        End Get
    End Property

    'Zwraca ID danego elementu wyszukiwanego poprzez numer rekordu
    Default Public ReadOnly Property ID(ByVal index As Integer) As Long
        Get
            Return CType(TypedCtrl.items(index), DataRowView).Item("id")
        End Get
    End Property
    ' Zwraca ID aktualnego elementu
    Public Property CurrentID() As String
        Get
            If Not TypedCtrl.SelectedIndex = -1 Then
                Return CType(TypedCtrl.items(TypedCtrl.SelectedIndex), DataRowView).Item("id")
            End If
            ' The property type is String, so "no selection" is returned as "-1".
            Return -1
        End Get
        Set(ByVal Value As String)
            Dim tmp_ID As Long
            'Przegladamy wszystkie elementy 
            For i As Integer = 0 To TypedCtrl.Items.Count - 1
                ' Badajac indeks i Wartosc
                tmp_ID = CType(TypedCtrl.items(i), DataRowView).Item(0)
                ' The comparison uses column 0, not the "id" column by name, so id must be the
                ' first column. Value is converted to Long, and a non-numeric string throws. When
                ' no row matches, the selection is cleared.
                If tmp_ID = Value Then
                    'Jezeli jest zgodne ustawiamy zaznaczany element na i 
                    _Control.SelectedIndex = i
                    'Wychodzimy
                    Exit Property
                End If
            Next
            'Jezeli nie odnaleziono zadnego elementu ustawiamy na Nic
            ' A data-bound list may answer the first -1 by selecting item 0, so it is set twice.
            _Control.SelectedIndex = -1
            _Control.SelectedIndex = -1
        End Set
    End Property
    'Zwraca text danego elementu wyszukiwanego poprzez index
    Public ReadOnly Property Text(ByVal Index As Integer) As String
        Get
            Return CType(TypedCtrl.items(Index), DataRowView).Item("name")
        End Get
    End Property

    ' zwraca tekst aktualnego elementu
    Public ReadOnly Property CurrentText() As String
        Get
            If Not TypedCtrl.SelectedIndex = -1 Then
                Return CType(TypedCtrl.items(TypedCtrl.SelectedIndex), DataRowView).Item("name")
            End If
            ' An empty string means nothing is selected.
            Return ""
        End Get
    End Property
    'Zwraca biezacy index lub ustawia go
    Public Property CurrentIndex() As Integer
        Get
            Return CInt(TypedCtrl.selectedIndex)
        End Get
        Set(ByVal Value As Integer)
            ' An out-of-range index is ignored and the current selection is kept.
            Try
                TypedCtrl.SelectedIndex = Value
            Catch
            End Try
        End Set
    End Property
    'funkcja wypełnia element listy z danego datatable
    Public Sub FillFromDT(ByVal dt As DataTable)
        ' Setting DataSource raises selection-change events. Handlers can check IsFilling to
        ' ignore them during binding.
        _IsFilling = True
        If dt Is Nothing Then
            ' A null table only clears the text. Any previously bound source stays attached.
            _Control.Text = ""
        Else
            With _Control
                .SuspendLayout()
                .DataSource = dt
                .DisplayMember = "name"
                .ValueMember = "id"
                .ResumeLayout()
            End With
        End If
        _IsFilling = False
    End Sub
    'Tworzy kolekcje z wartosciami - wartości pochodzą z zaznaczonej kolumny 0
    Public ReadOnly Property GetValuesColection() As Collection
        Get
            ' CObj gives late-bound access to Items, which works for both ComboBox and ListBox.
            With CObj(_Control)
                GetValuesColection = New Collection
                For i As Integer = 0 To .Items.Count - 1
                    ' Every item is taken, whether selected or not.
                    GetValuesColection.Add(.Items(i).item(0))
                Next
            End With
        End Get
    End Property
    'Tworzy kolekcje z wartosciami - wartości pochodzą z zaznaczonej kolumny 0
    'jezeli tabela ma 3 kolumny a trzecia jest rowna TJ, wartosc dostaje przedrostek TJ
    Public ReadOnly Property GetValuesColectionSpecial() As Collection
        Get
            With CObj(_Control)
                GetValuesColectionSpecial = New Collection
                Dim tmp_RowView As DataRowView
                For i As Integer = 0 To .Items.Count - 1
                    tmp_RowView = CType(.Items(i), DataRowView)
                    ' AndAlso avoids reading Item(2) from tables with fewer columns. For example,
                    ' id 15 with a third column "TJ" gives "TJ15", and otherwise it gives 15.
                    If tmp_RowView.DataView.Table.Columns.Count = 3 AndAlso tmp_RowView.Item(2) = "TJ" Then
                        GetValuesColectionSpecial.Add("TJ" & .Items(i).item(0))
                    Else
                        GetValuesColectionSpecial.Add(.Items(i).item(0))
                    End If
                Next
            End With
        End Get
    End Property

#Region "Property private"
    Private ReadOnly Property TypedCtrl() As Object
        Get
            ' The match is on the exact type name. Any other control type, including a differently
            ' named subclass, yields Nothing.
            Select Case _Control.GetType().Name.ToUpper
                Case "COMBOBOX"
                    Return CType(_Control, ComboBox)
                Case "LISTBOX"
                    Return CType(_Control, ListBox)
                Case "DSCOMBOBOX"
                    Return CType(_Control, ComboBox)
            End Select
            Return Nothing
        End Get
    End Property
#End Region

End Class
End Namespace
