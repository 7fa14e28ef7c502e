' Shared enums for controls. Allow names the operations that iAllow answers for, CommandMode is
' the mode iCommand holds, and CommandType lists the commands passed to iCommand.CommandClick.
Namespace Controls
    Public Module Stale

        Public Enum Allow
            Add
            Edit
            Delete
            Print
            Help
            Extended
        End Enum

        'Możliwe tryby komend.
        Public Enum CommandMode
            Add
            Edit
            Delete
            View
        End Enum

        Public Enum CommandType
            Show
            Add
            Edit
            Delete
            OK
            Cancel
            Print
            PrintPreview
            Extended
            Help
            Close
            Refresh
            CancelEdit
            Save
        End Enum

    End Module

End Namespace
