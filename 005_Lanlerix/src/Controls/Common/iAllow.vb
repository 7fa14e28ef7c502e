' Lets a caller ask, through a default property, whether a Stale.Allow operation is permitted.
Namespace Controls.Common

    Public Interface iAllow

        Default ReadOnly Property GetAllowCommand(ByVal Operation As Stale.Allow) As Boolean

    End Interface

End Namespace
