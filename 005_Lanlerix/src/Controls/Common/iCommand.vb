' Holds a current Stale.CommandMode and handles command clicks, which the implementer can cancel
' through the ByRef Cancel flag.
Namespace Controls.Common
    Public Interface iCommand

        Property CurrentCommandMode() As Stale.CommandMode

        Sub CommandClick(ByVal Command As Stale.CommandType, ByVal OptionalParameter As String, ByRef Cancel As Boolean)

    End Interface
End Namespace
