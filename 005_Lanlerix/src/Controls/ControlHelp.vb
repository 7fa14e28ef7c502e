' Static helpers map a .NET type name to one of six coarse kinds. From that kind they build SQL
' literals, choose validation messages, filter keystrokes and convert between displayed and raw
' text. Every public helper first passes its type name through TypeNameCollapse, so the names
' listed there decide what all the others accept. TextFormat groups digits with spaces and shows
' Booleans as Tak/Nie, and TextUnformat strips those spaces again. ToBoolean reads back only the
' first letter, which matches the TNtn keys that KeyCharIsAllow allows for Booleans.
Namespace Controls

    Public Class ControlHelp
        Public Enum enTypeCollapse
            dsString
            dsNumberInteger
            dsNumber
            dsBoolean
            dsDate
            dsNumberPrecision
        End Enum

        ''' <summary>
        ''' Matching is case-insensitive on the short type name, so GetType(Int32).Name, "Int32",
        ''' maps to dsNumberInteger. An unlisted name shows a message box and the function then ends
        ''' without Return, so it yields the enum default, dsString.
        ''' </summary>
        Shared Function TypeNameCollapse(ByVal NativeType As String) As enTypeCollapse
            Select Case NativeType.ToUpper
                Case "STRING" : Return enTypeCollapse.dsString
                Case "INTEGER", "INT32", "INT16", "INT64", "LONG", "BYTE" : Return enTypeCollapse.dsNumberInteger
                Case "DECIMAL" : Return enTypeCollapse.dsNumber
                Case "DOUBLE", "SINGLE" : Return enTypeCollapse.dsNumberPrecision
                Case "BOOLEAN" : Return enTypeCollapse.dsBoolean
                Case "DATE", "DATETIME" : Return enTypeCollapse.dsDate
                Case Else : MsgBox("Nie obsluzyles: " & NativeType & " in typenamecollapse - popraw")
            End Select
        End Function

        ''' <summary>
        ''' DBNull gives the unquoted word null. A kind that the Select does not return from falls
        ''' through to the empty string at the end.
        ''' </summary>
        Shared Function GetFormatToDB(ByVal TypeName As String, ByVal Value As Object) As String
            Dim FromInput As Boolean = True
            If IsDBNull(Value) Then Return "null"
            Select Case TypeNameCollapse(TypeName)
                Case enTypeCollapse.dsNumber, enTypeCollapse.dsNumberInteger
                    ' The comma becomes a dot so either separator parses under the invariant
                    ' culture: "12,50" gives "12.50", and Decimal keeps both decimals in the
                    ' output.
                    Dim s As String = Value.ToString.Trim.Replace(",", ".")
                    Return Decimal.Parse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
                Case enTypeCollapse.dsNumberPrecision
                    Dim s As String = Value.ToString.Trim.Replace(",", ".")
                    ' The R format writes a Double that parses back to the same value, with a dot
                    ' separator whatever the current culture.
                    Return Double.Parse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture).ToString("R", System.Globalization.CultureInfo.InvariantCulture)
                Case enTypeCollapse.dsBoolean
                    If CBool(Value) = False Then
                        Return 0
                    ElseIf CBool(Value) = FromInput Then
                        Return 1
                    End If
                Case enTypeCollapse.dsDate
                    Dim d As Date = Value
                    Dim y As Integer = d.Year
                    ' Years before 1900 become 2000, so 5 March 1850 is written '3/5/2000'. The
                    ' literal is always month/day/year.
                    If y < 1900 Then y = 2000
                    Return "'" & d.Month & "/" & d.Day & "/" & y & "'"
                Case enTypeCollapse.dsString
                    ' Apostrophes are removed, not doubled, so O'Neil is stored as ONeil.
                    Value = Value.ToString.Replace("'", "")
                    Return "'" & Value & "'"
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Each message ends in "!", which dsComboBox.ErrorMessage treats as an error rather than a
        ''' warning. dsString has no message and gets the fallback text.
        ''' </summary>
        Shared Function GetErrorMessageForType(ByVal TypeName As String) As String
            Select Case TypeNameCollapse(TypeName)
                Case enTypeCollapse.dsBoolean : Return "To nie jest wartość typu logicznego!"
                Case enTypeCollapse.dsDate : Return "To nie jest data!"
                Case enTypeCollapse.dsNumber, enTypeCollapse.dsNumberPrecision : Return "To nie jest liczba!"
                Case enTypeCollapse.dsNumberInteger : Return "To nie jest liczba całkowita!"
            End Select
            Return "GetErrorMessageForType:ERROR"
        End Function

        ''' <summary>
        ''' Any character outside its kind's list gives False. Decimal kinds accept both comma and
        ''' dot, and dsString accepts everything.
        ''' </summary>
        Shared Function KeyCharIsAllow(ByVal CtrlTypeName As String, ByVal KeyChar As Char) As Boolean
            Select Case TypeNameCollapse(CtrlTypeName)
                Case enTypeCollapse.dsNumber, enTypeCollapse.dsNumberPrecision
                    Dim s As String = "0123456789,."
                    If s.IndexOf(KeyChar) = -1 Then Return False
                Case enTypeCollapse.dsNumberInteger
                    Dim s As String = "0123456789"
                    If s.IndexOf(KeyChar) = -1 Then Return False
                Case enTypeCollapse.dsDate
                    Dim s As String = "0123456789-/"
                    If s.IndexOf(KeyChar) = -1 Then Return False
                Case enTypeCollapse.dsBoolean
                    Dim s As String = "TNtn"
                    If s.IndexOf(KeyChar) = -1 Then Return False
                    Return True
            End Select
            Return True
        End Function

        ''' <summary>
        ''' This reverses TextFormat for numbers by removing the group spaces, so "1 234,50" becomes
        ''' "1234,50".
        ''' </summary>
        Shared Function TextUnformat(ByVal TypeName As String, ByVal Text As String) As String
            Select Case TypeNameCollapse(TypeName)
                Case enTypeCollapse.dsNumber, enTypeCollapse.dsNumberInteger, enTypeCollapse.dsNumberPrecision
                    Return Text.Replace(" ", "")
                Case Else : Return Text
            End Select
        End Function

        ''' <summary>
        ''' Blank input, or any conversion that throws, gives the empty string.
        ''' </summary>
        Shared Function TextFormat(ByVal TypeName As String, ByVal Text As String) As String
            If Text.Trim.Length = 0 Then Return ""
            Try
                Select Case TypeNameCollapse(TypeName)
                    Case enTypeCollapse.dsNumber
                        ' Parsing uses the current culture. Unused # positions leave literal
                        ' leading spaces, which Trim removes, so 1234567,5 shows as "1 234 567,50"
                        ' under a comma culture.
                        Return Format(Convert.ToDecimal(Text.Replace(" ", "")), "### ### ### ##0.00").Trim
                    Case enTypeCollapse.dsNumberInteger
                        ' Each ",0000" and then each ",00" is cut, so that "15,00" converts to
                        ' Int64.
                        Text = Text.Replace(",0000", "")
                        Text = Text.Replace(",00", "")
                        Return Format(Convert.ToInt64(Text.Replace(" ", "")), "### ### ### ##0").Trim
                    Case enTypeCollapse.dsNumberPrecision
                        ' Two decimals always show and up to four more only when present: 2 shows
                        ' as 2,00 and 3,14159 unchanged.
                        Return Format(Convert.ToDecimal(Text.Replace(" ", "")), "### ### ### ##0.00####").Trim
                    Case enTypeCollapse.dsDate
                        Return ToMyDate(Convert.ToDateTime(Text.Trim))
                    Case enTypeCollapse.dsBoolean
                        Return ToMyBoolean(Text)
                    Case Else
                        Return Text.Trim
                End Select
            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Only the first character counts: "Tak" and "t" give True, while "Nie" and anything else
        ''' give False.
        ''' </summary>
        Shared Function ToBoolean(ByVal Text As String) As Boolean
            If Text.Trim.Length = 0 Then Return False
            If Text.Substring(0, 1).ToUpper = "T" Then Return True
            Return False
        End Function

        ''' <summary>
        ''' The Static variable caches the short date pattern on the first call, so a later culture
        ''' change in the process is not seen.
        ''' </summary>
        Shared Function systemDateFormat() As String
            Static DateFormat As String = ""
            If DateFormat = "" Then
                Dim dInfo As System.Globalization.DateTimeFormatInfo
                dInfo = System.Globalization.DateTimeFormatInfo.CurrentInfo
                DateFormat = dInfo.ShortDatePattern
            End If
            Return DateFormat
        End Function


        Shared Function ToMyDate(ByVal Value As DateTime) As String
            Return Format(Value, systemDateFormat)
        End Function

        Private Shared Function ToMyBoolean(ByVal Text As String) As String
            Return IIf(ToBoolean(Text), "Tak", "Nie")
        End Function
        Private Shared Function ToMyBoolean(ByVal Value As Boolean) As String
            Return IIf(Value, "Tak", "Nie")
        End Function
    End Class

End Namespace
