' Runs a procedure named by a string, with any number of string arguments.
Namespace Controls.Common
    Public Interface iExecute
        Sub Execute(ByVal ProcedureName As String, ByVal ParamArray Parameters() As String)
    End Interface
End Namespace
