' Shared helpers for user dialogs: an error message box that appends the source, a numeric prompt,
' and Polish weekday names. ShowAboutBox is an instance method, so it needs a Utility object,
' unlike the others.
Namespace Common
Public Class Utility
    Public Shared Sub ShowError(ByVal Message As String, _
                                ByVal Source As String, _
                                Optional ByVal Title As String = "Lanlerix")
        MsgBox("Błąd: " & Message & _
               vbNewLine & vbNewLine & _
               "w: " & Source, MsgBoxStyle.Exclamation, Title)
    End Sub

    Public Sub ShowAboutBox()
        Dim AboutBox As New frmAboutBox
        AboutBox.ShowDialog()
    End Sub
    ''' <summary>
    ''' Re-prompts until the reply is numeric or empty. It returns False on empty or Cancel, leaving
    ''' Odpowiedz unchanged. Otherwise it returns True with the value converted by
    ''' Formating.ToDecimal.
    ''' </summary>
    Public Shared Function MyInputBox(ByVal Msg As String, ByRef Odpowiedz As Decimal, Optional ByVal DefaultValue As String = "0", Optional ByVal Title As String = "Wprowadź wartość") As Boolean
        Dim tmp As Boolean
        Dim Wynik As String
        Do
            tmp = True
            Wynik = InputBox(Msg, Title, DefaultValue)
            If IsNumeric(Wynik) = False And Wynik <> "" Then
                MsgBox("To nie jest liczba")
                tmp = False
            End If
            ' This check runs after the numeric test, so an empty reply is not reported as "not a
            ' number".
            If Wynik = "" Then Return False
            If tmp = True Then
                Odpowiedz = Formating.ToDecimal(Wynik)
            End If
        Loop While tmp = False
        Return True
    End Function
    ''' <summary>
    ''' 1 is Monday and 7 is Sunday; anything else gives "". DayOfWeek.Sunday is 0, so it would map
    ''' to "" if passed directly.
    ''' </summary>
    Public Shared Function DzienTygodniaNazwa(ByVal Index As Integer) As String
        Select Case Index
            Case 1
                Return "Poniedziałek"
            Case 2
                Return "Wtorek"
            Case 3
                Return "Środa"
            Case 4
                Return "Czwartek"
            Case 5
                Return "Piątek"
            Case 6
                Return "Sobota"
            Case 7
                Return "Niedziela"
            Case Else
                Return ""
        End Select
    End Function

End Class
End Namespace
