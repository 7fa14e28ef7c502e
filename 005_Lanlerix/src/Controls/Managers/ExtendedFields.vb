' Copies one DataRow into a set of ExtendedFieldBase wrappers, each one reading the column named
' by its DbFieldName.
Namespace Controls.Managers
Public Class ExtendedFields
    Private _tb As ExtendedFieldBase()

    Public Sub New(ByVal tb As ExtendedFieldBase())
        _tb = tb
    End Sub

    Public Sub Show(ByVal row As DataRow)
        For COL As Integer = 0 To _tb.Length - 1
            ' CStr throws if the cell holds DBNull, and row() throws if the Tag names no column of
            ' the row.
            _tb(COL).Value = CStr(row(_tb(COL).DbFieldName))
        Next
    End Sub

End Class
End Namespace
