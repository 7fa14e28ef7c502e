' Spells a Decimal amount in Polish words for złoty and adds the grosze as digits over 100, such
' as "89/100". The sign is dropped and the amount is passed through Zaokr with a step of 0.01. It
' is then split into four three-digit groups (billions, millions, thousands and units), each held
' as a left-padded string. Every group is spelled the same way through tslownie, whose columns
' hold units and teens, tens, hundreds and the group names, while Wiersz picks the plural form of
' a name. The groups are joined with single spaces, and the currency name is added only when some
' word was produced.
Option Explicit On
#Region "Imports"
Imports System.Math
Imports Microsoft.VisualBasic
Imports Lanlerix.Common.Formating

Imports System
#End Region


Namespace Common
Public Class KwotySlownie
    Public Function Slownie(ByVal Kwota As Decimal) As String
        Dim sKwota, sKwotyKopiejki As String
        Dim strMiliardy, strMiliony, strTysiace, strJednostki As String
        Dim sSetkiMiliardow, sDziesiatkiMiliardow, sNazwaMiliardow, sMiliardy As String
        Dim sSetkiMilionow, sDziesiatkiMilionow, sNazwaMilionow, sMiliony As String
        Dim sSetkiTysiecy, sDziesiatkiTysiecy, sNazwaTysiecy, sTysiace As String
        Dim sSetkiZlotych, sDziesiatkiZlotych, sNazwaZlotych, sZlote As String
        Dim sDziesiatkiGroszy, sNazwaGroszy, sGrosze As String
        ' A negative amount is spelled as its absolute value, and nothing in the result marks the
        ' sign.
        Kwota = System.Math.Abs(Kwota)
        ' Billions are the largest group it can spell, so from 10^12 on the amount is refused with a
        ' message box, and the number itself comes back as text instead of words.
        If Kwota >= 1000000000000D Then
            MsgBox("Kwota - " & Kwota & " - jest za duża. Nie potrafię przedstawić jej słownie", MsgBoxStyle.Exclamation, "Przekroczony zakres")
            Return Kwota
        End If
        Kwota = Zaokr(Kwota, 0.01D)
        ' Each group string is right-aligned to three characters with spaces, so Left, Mid and
        ' Right below always see three positions and Val reads a blank as 0. For 1234567.89 the
        ' groups are "  0", "  1", "234" and "567".
        strMiliardy = RSet(CStr(Int(Kwota / 1000000000.0#)).Trim, 3)
        ' Right keeps only the last three digits of the quotient, which drops the part already
        ' held by the higher group.
        strMiliony = RSet(Right(CStr(Int(Kwota / 1000000.0#)).Trim, 3), 3)
        strTysiace = RSet(Right(CStr(Int(Kwota / 1000.0#)).Trim, 3), 3)
        ' The whole part becomes text by implicit conversion, and is then cut and padded like the
        ' other groups.
        strJednostki = Int(Kwota)
        strJednostki = Right(strJednostki, 3)
        strJednostki = RSet(strJednostki, 3)

        ' The grosze are the last two characters of the text from FormatToDecimal, so this step
        ' relies on that text ending in two decimal digits. Mid from Length - 1 takes exactly
        ' those two characters.
        sKwotyKopiejki = FormatToDecimal(Kwota)
        sKwotyKopiejki = Mid(sKwotyKopiejki, sKwotyKopiejki.Length - 1)
        sKwotyKopiejki = RSet(sKwotyKopiejki, 2)


        ' Val(" ") is 0, so a blank hundreds position gives no word. The same pattern repeats for
        ' each lower group.
        sSetkiMiliardow = tslownie(2, Val(Left(strMiliardy, 1)))
        ' Endings below 20 come whole from column 0, so 11 gives "jedenaście". From 20 up, the
        ' tens word and the unit word are joined, so "245" gives "czterdzieści pięć", and a unit
        ' of 0 adds only a space that is trimmed later.
        If Val(Right(strMiliardy, 2)) < 20 Then
            sDziesiatkiMiliardow = tslownie(0, Val(Right(strMiliardy, 2)))
        Else
            sDziesiatkiMiliardow = tslownie(1, Val(Mid(strMiliardy, 2, 1))) & " " & tslownie(0, Val(Right(strMiliardy, 1)))
        End If

        ' Counts 0 and 1 are shifted to rows 20 and 21. Row 20 gives no name for an empty group
        ' and row 21 gives the singular. From 20 upward Wiersz picks the form, so 22 takes the row
        ' for 2, 25 the row for 5 and 112 the row for 12.
        If Val(strMiliardy) < 2 Then
            sNazwaMiliardow = tslownie(7, Val(strMiliardy) + 20)
        ElseIf Val(strMiliardy) < 20 Then
            sNazwaMiliardow = tslownie(7, Val(strMiliardy))
        Else
            sNazwaMiliardow = tslownie(7, Wiersz(strMiliardy))
        End If

        ' Trimming after each join keeps empty parts from leaving extra spaces, so an all-zero
        ' group ends as "" and adds nothing to sKwota.
        sMiliardy = Trim(sSetkiMiliardow & " " & sDziesiatkiMiliardow)
        sMiliardy = Trim(sMiliardy & " " & sNazwaMiliardow)


        ' Millions follow the same steps as billions, with column 6 for the name, so "  1" yields
        ' "jeden milion".
        sSetkiMilionow = tslownie(2, Val(Left(strMiliony, 1)))
        If Val(Right(strMiliony, 2)) < 20 Then
            sDziesiatkiMilionow = tslownie(0, Val(Right(strMiliony, 2)))
        Else
            sDziesiatkiMilionow = tslownie(1, Val(Mid(strMiliony, 2, 1))) & " " & tslownie(0, Val(Right(strMiliony, 1)))
        End If

        If Val(strMiliony) < 2 Then
            sNazwaMilionow = tslownie(6, Val(strMiliony) + 20)
        ElseIf Val(strMiliony) < 20 Then
            sNazwaMilionow = tslownie(6, Val(strMiliony))
        Else
            sNazwaMilionow = tslownie(6, Wiersz(strMiliony))
        End If

        sMiliony = Trim(sSetkiMilionow & " " & sDziesiatkiMilionow)
        sMiliony = Trim(sMiliony & " " & sNazwaMilionow)


        ' Thousands follow the same steps with column 5. "234" gives "dwieście trzydzieści
        ' cztery", and because Wiersz reads 34 as row 4, the name is "tysiące".
        sSetkiTysiecy = tslownie(2, Val(Left(strTysiace, 1)))
        If Val(Right(strTysiace, 2)) < 20 Then
            sDziesiatkiTysiecy = tslownie(0, Val(Right(strTysiace, 2)))
        Else
            sDziesiatkiTysiecy = tslownie(1, Val(Mid(strTysiace, 2, 1))) & " " & tslownie(0, Val(Right(strTysiace, 1)))
        End If

        If Val(strTysiace) < 2 Then
            sNazwaTysiecy = tslownie(5, Val(strTysiace) + 20)
        ElseIf Val(strTysiace) < 20 Then
            sNazwaTysiecy = tslownie(5, Val(strTysiace))
        Else
            sNazwaTysiecy = tslownie(5, Wiersz(strTysiace))
        End If

        sTysiace = Trim(sSetkiTysiecy & " " & sDziesiatkiTysiecy)
        sTysiace = Trim(sTysiace & " " & sNazwaTysiecy)


        sSetkiZlotych = tslownie(2, Val(Left(strJednostki, 1)))
        If Val(Right(strJednostki, 2)) < 20 Then
            sDziesiatkiZlotych = tslownie(0, Val(Right(strJednostki, 2)))
        Else
            sDziesiatkiZlotych = tslownie(1, Val(Mid(strJednostki, 2, 1))) & " " & tslownie(0, Val(Right(strJednostki, 1)))
        End If

        ' Unlike the higher groups, row 20 here gives "złotych", so a round amount like 1000.00
        ' ends in "złotych". Only a whole amount of 1 takes "złoty"; 1001 ends in "złotych".
        If Int(Kwota) < 2 Then
            sNazwaZlotych = tslownie(4, Int(Kwota) + 20)
        ElseIf Val(strJednostki) < 20 Then
            sNazwaZlotych = tslownie(4, Val(strJednostki))
        ElseIf Val(strJednostki) < 100 Then
            sNazwaZlotych = tslownie(4, Val(Right(strJednostki, 1)))
        Else
            sNazwaZlotych = tslownie(4, Wiersz(strJednostki))
        End If

        ' The currency name is kept apart here so that it is added only when there are words for
        ' the whole part.
        sZlote = Trim(sSetkiZlotych & " " & sDziesiatkiZlotych)


        sKwota = Trim(sMiliardy & " " & sMiliony)
        sKwota = Trim(sKwota & " " & sTysiace)
        sKwota = Trim(sKwota & " " & sZlote)

        ' When the whole part is 0, every group gives no words and no currency name is added. So
        ' grosze digits "50" with a zero whole part yield just "50/100", and 0.00 yields an empty
        ' string.
        If sKwota <> "" Then
            sKwota = Trim(sKwota & " " & sNazwaZlotych)
        Else
            sKwota = ""
        End If

        If Val(Right(sKwotyKopiejki, 2)) < 20 Then
            sDziesiatkiGroszy = tslownie(0, Val(Right(sKwotyKopiejki, 2)))
        Else
            sDziesiatkiGroszy = tslownie(1, Val(Mid(sKwotyKopiejki, 1, 1))) & " " & tslownie(0, Val(Right(sKwotyKopiejki, 1)))
        End If

        If Val(sKwotyKopiejki) < 2 Then
            sNazwaGroszy = tslownie(3, Val(sKwotyKopiejki) + 20)
        ElseIf Val(sKwotyKopiejki) < 20 Then
            sNazwaGroszy = tslownie(3, Val(sKwotyKopiejki))
        Else
            sNazwaGroszy = tslownie(3, Val(Right(sKwotyKopiejki, 1)))
        End If

        If sDziesiatkiGroszy <> "" Then
            sGrosze = Trim(sDziesiatkiGroszy & " " & sNazwaGroszy)
        Else
            sGrosze = ""
        End If
        ' The grosze are written as a number over 100, and Val drops a leading zero, so "05"
        ' becomes "5/100". Zero grosze add nothing. For 1234567.89 the result is "jeden milion
        ' dwieście trzydzieści cztery tysiące pięćset sześćdziesiąt siedem złotych 89/100".
        If Val(Right(sKwotyKopiejki, 2)) <> 0 Then
            sGrosze = Val(Right(sKwotyKopiejki, 2)) & "/100"
        Else
            sGrosze = ""
        End If

        sKwota = Trim(sKwota & " " & sGrosze)
        Return sKwota

    End Function

    ''' <summary>
    ''' The row of a group's name for counts from 20 up: a group ending in 10 to 19 takes the form of
    ''' that teen (112 000 is "sto dwanaście tysięcy"), any other the form of its last digit.
    ''' </summary>
    Private Function Wiersz(ByVal Grupa As String) As Integer
        ' Val ignores the space padding, so " 12" and "112" both read as 12 here.
        If Val(Right(Grupa, 2)) < 20 Then Return Val(Right(Grupa, 2))
        Return Val(Right(Grupa, 1))
    End Function

    ''' <summary>
    ''' Looks up one word by column and row. Column 0 holds units and teens, column 1 tens, column 2
    ''' hundreds, and columns 3 to 7 the names for grosze, złoty, thousands, millions and billions.
    ''' In the name columns, rows 0 to 19 are counts, with 2 to 4 taking the few-form, while rows 20
    ''' and 21 stand for counts 0 and 1 shifted up by the caller. Any row or column outside these
    ''' tables gives "".
    ''' </summary>
    Private Function tslownie(ByVal kolumna As Integer, ByVal Wiersz As Integer) As String
        '    Funkcja konwertuje liczby na tekst
        Select Case kolumna
            Case 0
                Select Case Wiersz
                    Case 0 : Return ""
                    Case 1 : Return "jeden"
                    Case 2 : Return "dwa"
                    Case 3 : Return "trzy"
                    Case 4 : Return "cztery"
                    Case 5 : Return "pięć"
                    Case 6 : Return "sześć"
                    Case 7 : Return "siedem"
                    Case 8 : Return "osiem"
                    Case 9 : Return "dziewięć"
                    Case 10 : Return "dziesięć"
                    Case 11 : Return "jedenaście"
                    Case 12 : Return "dwanaście"
                    Case 13 : Return "trzynaście"
                    Case 14 : Return "czternaście"
                    Case 15 : Return "piętnaście"
                    Case 16 : Return "szesnaście"
                    Case 17 : Return "siedemnaście"
                    Case 18 : Return "osiemnaście"
                    Case 19 : Return "dziewiętnaście"
                    Case 20 : Return "zero"
                    Case 21 : Return "jeden"
                    Case Else
                        Return ""
                End Select

            Case 1
                Select Case Wiersz
                    Case 0 : Return ""
                    Case 1 : Return "dziesięć"
                    Case 2 : Return "dwadzieścia"
                    Case 3 : Return "trzydzieści"
                    Case 4 : Return "czterdzieści"
                    Case 5 : Return "pięćdziesiąt"
                    Case 6 : Return "sześćdziesiąt"
                    Case 7 : Return "siedemdziesiąt"
                    Case 8 : Return "osiemdziesiąt"
                    Case 9 : Return "dziewięćdziesiąt"
                    Case Else
                        Return ""
                End Select

            Case 2
                Select Case Wiersz
                    Case 0 : Return ""
                    Case 1 : Return "sto"
                    Case 2 : Return "dwieście"
                    Case 3 : Return "trzysta"
                    Case 4 : Return "czterysta"
                    Case 5 : Return "pięćset"
                    Case 6 : Return "sześćset"
                    Case 7 : Return "siedemset"
                    Case 8 : Return "osiemset"
                    Case 9 : Return "dziewięćset"
                    Case Else
                        Return ""
                End Select

            Case 3
                Select Case Wiersz
                    Case 0, 1 : Return "groszy"
                    Case 2, 3, 4 : Return "grosze"
                    Case 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20 : Return "groszy"
                    Case 21 : Return "grosz"
                    Case Else
                        Return ""
                End Select
            Case 4
                Select Case Wiersz
                    Case 0, 1 : Return "złotych"
                    Case 2, 3, 4 : Return "złote"
                    Case 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20 : Return "złotych"
                    Case 21 : Return "złoty"
                    Case Else
                        Return ""
                End Select
            Case 5
                Select Case Wiersz
                    Case 0, 1 : Return "tysięcy"
                    Case 2, 3, 4 : Return "tysiące"

                    Case 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19 : Return "tysięcy"
                    Case 20 : Return ""
                    Case 21 : Return "tysiąc"
                    Case Else
                        Return ""
                End Select
            Case 6
                Select Case Wiersz
                    Case 0, 1 : Return "milionów"
                    Case 2, 3, 4 : Return "miliony"
                    Case 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19 : Return "milionów"
                    Case 20 : Return ""
                    Case 21 : Return "milion"
                    Case Else
                        Return ""
                End Select
            Case 7
                Select Case Wiersz
                    Case 0, 1 : Return "miliardów"
                    Case 2, 3, 4 : Return "miliardy"
                    Case 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19 : Return "miliardów"
                    Case 20 : Return ""
                    Case 21 : Return "miliard"
                End Select
        End Select
        ' Reached for an unknown column, or when column 7, which has no Case Else, gets a row
        ' outside 0 to 21.
        Return ""
    End Function

End Class

End Namespace
