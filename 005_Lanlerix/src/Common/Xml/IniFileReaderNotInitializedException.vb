' Application exception whose Message always returns a fixed text saying the IniFileReader
' instance has not been properly initialized.
Imports System
Namespace Common.Xml
Public Class IniFileReaderNotInitializedException
    Inherits ApplicationException
    Overrides ReadOnly Property Message() As String
        Get
            Return "The IniFileReader instance has not been properly initialized."
        End Get
    End Property

End Class
End Namespace
