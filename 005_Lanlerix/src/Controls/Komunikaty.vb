Namespace Controls
'Module Komunikatów dla obiektów
Module Komunikaty

    ''' <summary>
    ''' Shared message text shown when a value has the wrong data type.
    ''' </summary>
    Public Const ErrorType As String = "Nieprawidłowy typ danych"
    Public Const ErrorNoData As String = "Nie ma elementu do którego mogłaby odnosić się ta operacja"

End Module
End Namespace
