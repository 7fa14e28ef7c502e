Imports System.IO

Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' The application's folder, ending in a separator so that a file name can be appended.
        ''' </summary>
        Public Shared Function CurrentDirectory() As String
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        End Function
    End Class
End Namespace
