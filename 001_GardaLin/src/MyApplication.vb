Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' The program's folder, where the .dat, .dta, .lic and .act files live.
        ''' </summary>
        Public Shared Function CurrentDirectory() As String
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(System.IO.Path.DirectorySeparatorChar)
        End Function
    End Class
End Namespace
