Imports Lanlerix.Common

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Parallel runs are off for this assembly, so the UiDriver tests never overlap.
''' </summary>
Public Class CommonTests
    <Fact>
    Public Sub AmountIsSpelledInPolishWords()
        Dim k As New KwotySlownie
        Assert.Equal("jeden milion dwieście trzydzieści cztery tysiące pięćset sześćdziesiąt siedem złotych 89/100", k.Slownie(1234567.89D))
        ' Two billion and one shows empty groups skipped and the grosze kept in "/100" form.
        Assert.Equal("dwa miliardy jeden złotych 5/100", k.Slownie(2000000001.05D))
        Assert.Equal("jeden tysiąc jeden złotych", k.Slownie(1001D))
        Assert.Equal("jeden złoty", k.Slownie(1D))
        ' Under one złoty only the fraction is written.
        Assert.Equal("40/100", k.Slownie(0.4D))
    End Sub

    <Fact>
    Public Sub GroupsEndingInTeensTakeTheManyForm()
        Dim k As New KwotySlownie
        ' Groups ending in 12 to 14 take the many form (tysięcy, milionów, złotych), while 22 ends
        ' with "złote".
        Assert.Equal("sto dwanaście tysięcy złotych", k.Slownie(112000D))
        Assert.Equal("sto trzynaście złotych", k.Slownie(113D))
        Assert.Equal("sto czternaście milionów sto dwa tysiące złotych", k.Slownie(114102000D))
        Assert.Equal("dwadzieścia dwa złote", k.Slownie(22D))
    End Sub

    <Fact>
    Public Sub AmountsPastBillionsAreRefused()
        Using driver As New UiDriver(Sub(f) f.Close())
            Dim k As New KwotySlownie
            ' 999,999,999,999 is still spelled; one trillion comes back as plain digits after a
            ' single message box.
            Assert.StartsWith("dziewięćset dziewięćdziesiąt dziewięć miliardów", k.Slownie(999999999999D))
            Assert.Equal("1000000000000", k.Slownie(1000000000000D))
            Assert.Single(driver.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub LocalMachineSettingsAreWrittenAndRead()
        Dim section As String = "SOFTWARE\LanlerixTests"
        ' A missing value gives back the default passed in.
        Registry.SetLocalMachineKeyValue(section, "Wersja", "5.12")
        Assert.Equal("5.12", Registry.GetLocalMachineKeyValue(section, "Wersja", "brak"))
        Assert.Equal("brak", Registry.GetLocalMachineKeyValue(section, "Inny", "brak"))
    End Sub

    <Fact>
    Public Sub InputBoxTakesANumberAndNamesWeekdays()
        Dim odpowiedz As Decimal
        Using driver As New UiDriver(Sub(f)
                                         ' The box takes "12,5" with a comma as 12.5, and the
                                         ' accept button makes MyInputBox return True.
                                         f.Controls.OfType(Of TextBox)().First().Text = "12,5"
                                         f.AcceptButton.PerformClick()
                                     End Sub)
            Assert.True(Utility.MyInputBox("Kwota", odpowiedz))
        End Using
        Assert.Equal(12.5D, odpowiedz)
        ' Day numbers run from 1 for Monday to 7 for Sunday; 0 gives an empty string.
        Assert.Equal("Poniedziałek", Utility.DzienTygodniaNazwa(1))
        Assert.Equal("Niedziela", Utility.DzienTygodniaNazwa(7))
        Assert.Equal("", Utility.DzienTygodniaNazwa(0))
    End Sub

    <Fact>
    Public Sub FormatingMakesSqlLiteralsAndReadsDates()
        Assert.Equal("'It''s'", Formating.AddOgraniczniki("It's", "'"))
        ' Numbers are written with a dot for SQL, whether given as a decimal or as a comma string.
        Assert.Equal("12.5", Formating.ToDBNumeric(12.5D))
        Assert.Equal("12.5", Formating.ToDBNumeric("12,5"))
        Assert.Equal("1", Formating.ToDbBoolean(True))
        ' Dates become quoted month/day/year literals.
        Assert.Equal("'3/15/2009'", Formating.ToDBDate(New Date(2009, 3, 15)))
        ' 2.345 rounded to 0.01 gives 2.35, so the midpoint goes up, not to the even 2.34.
        Assert.Equal(2.35D, Formating.Zaokr(2.345D, 0.01D))
        ' Only day-month-year with dashes counts as a date; year first is refused.
        Assert.True(Formating.IsMyDate("15-03-2009"))
        Assert.False(Formating.IsMyDate("2009-03-15"))
        Assert.Equal(New Date(2009, 3, 15), Formating.ToDate("15-03-2009"))
    End Sub
End Class
