Namespace Controls
''' <summary>
''' Declares an empty class with no members, fields or behavior.
''' </summary>
Public Class DynamicTextboxList
End Class
End Namespace
