Namespace Controls
    Public Class dsComboBoxBool
        Inherits Lanlerix.Controls.dsComboBox

        Sub New()
            ' DropDownList stops users typing free text, so they can only pick one of the listed
            ' items.
            Me.DropDownStyle = ComboBoxStyle.DropDownList
            ' Item order carries the value: the Type setter adds "Tak" (index 0, True) and "Nie"
            ' (index 1, False).
            Me.Type = GetType(Boolean)
        End Sub

        <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue("")> Public Overrides Property Value() As Object
            Get

                ' Reads the value from the selection: index 0 gives True, and any other index,
                ' including -1 when nothing is selected, gives False.
                Return IIf(Me.SelectedIndex = 0, True, False)

            End Get
            Set(ByVal Value As Object)
                Dim MyTmpBool As Boolean

                ' Input that CBool cannot convert, such as a non-numeric string, becomes False
                ' instead of raising an exception.
                Try
                    MyTmpBool = CBool(Value)
                    Value = CType(Value, Boolean)
                Catch
                    Value = False
                End Try

                If Value = True Then
                    SelectedIndex = 0
                ElseIf Value = False Then
                    SelectedIndex = 1
                ElseIf Value = 1 Then
                    SelectedIndex = 0
                End If

                ' Resets Modified after every assignment, including ones that fell back to False.
                Me.Modified = False

            End Set
        End Property


    End Class

End Namespace
