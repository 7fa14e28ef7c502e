Imports System.Globalization
Imports Lanlerix.Controls

Namespace Common
''' <summary>
''' Conversions of amounts, dates and flags for display and for SQL text. The SQL literals come from
''' ControlHelp.GetFormatToDB and the display texts from ControlHelp.TextFormat.
''' </summary>
Public Class Formating
    Private Shared ReadOnly MyDateFormats() As String = {"dd-MM-yyyy", "d-M-yyyy"}

    ''' <summary>
    ''' Rounds to the nearest multiple of Dokladnosc, halves away from zero: Zaokr(2.345, 0.01) = 2.35.
    ''' </summary>
    Public Shared Function Zaokr(ByVal Wartosc As Decimal, ByVal Dokladnosc As Decimal) As Decimal
        Return Math.Round(Wartosc / Dokladnosc, MidpointRounding.AwayFromZero) * Dokladnosc
    End Function

    ''' <summary>
    ''' The amount with two decimals and grouped thousands, e.g. "1 234,50".
    ''' </summary>
    Public Shared Function FormatToDecimal(ByVal Wartosc As Decimal) As String
        Return ControlHelp.TextFormat("Decimal", Wartosc.ToString())
    End Function

    ''' <summary>
    ''' A number typed with a comma or a dot as the decimal separator.
    ''' </summary>
    Public Shared Function ToDecimal(ByVal Tekst As String) As Decimal
        Return Decimal.Parse(ToDBNumeric(Tekst), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Encloses the value in the delimiter and doubles the delimiters inside: "It's" gives 'It''s'.
    ''' </summary>
    Public Shared Function AddOgraniczniki(ByVal Wartosc As String, ByVal Ogranicznik As String) As String
        Return Ogranicznik & Wartosc.Replace(Ogranicznik, Ogranicznik & Ogranicznik) & Ogranicznik
    End Function

    Public Shared Function ToDBDateFromDBString(ByVal Wartosc As String) As String
        Return ToDBDate(CDate(Wartosc))
    End Function

    Public Shared Function ToDBDate(ByVal Wartosc As Object) As String
        Return ControlHelp.GetFormatToDB("Date", CDate(Wartosc))
    End Function

    Public Shared Function ToDbBoolean(ByVal Wartosc As Boolean) As String
        Return ControlHelp.GetFormatToDB("Boolean", Wartosc)
    End Function

    ''' <summary>
    ''' A number, or its text with a comma or a dot, as an SQL literal with a dot: 12,5 gives "12.5".
    ''' </summary>
    Public Shared Function ToDBNumeric(ByVal Wartosc As Object) As String
        Return ControlHelp.GetFormatToDB("Decimal", Wartosc)
    End Function

    ''' <summary>
    ''' True for a date written as dd-mm-rrrr.
    ''' </summary>
    Public Shared Function IsMyDate(ByVal Wartosc As String) As Boolean
        Dim d As Date
        Return Date.TryParseExact(Wartosc.Trim, MyDateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, d)
    End Function

    Public Shared Function ToDate(ByVal Wartosc As String) As Date
        Return Date.ParseExact(Wartosc.Trim, MyDateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None)
    End Function

    Public Shared Function GetFormatToShow(ByVal Typ As TypeCode, ByVal Tekst As String) As String
        Return ControlHelp.TextFormat(Typ.ToString, Tekst)
    End Function

    Public Shared Function GetFormatToShow(ByVal Typ As Type, ByVal Tekst As String) As String
        Return ControlHelp.TextFormat(Typ.Name, Tekst)
    End Function
End Class
End Namespace
