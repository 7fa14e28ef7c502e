Namespace Controls
''' <summary>
''' Copies a list to the clipboard as tab-separated text: the column headers, then one line a row.
''' </summary>
Public Class MyClipboard
    Public Sub ToClipboard(ByVal List As ListView)
        Dim text As New System.Text.StringBuilder
        Dim cells As New List(Of String)
        For Each column As ColumnHeader In List.Columns
            cells.Add(column.Text)
        Next
        text.AppendLine(String.Join(vbTab, cells))
        For Each item As ListViewItem In List.Items
            cells.Clear()
            For Each cell As ListViewItem.ListViewSubItem In item.SubItems
                cells.Add(cell.Text)
            Next
            text.AppendLine(String.Join(vbTab, cells))
        Next
        Clipboard.SetText(text.ToString)
    End Sub
End Class
End Namespace
