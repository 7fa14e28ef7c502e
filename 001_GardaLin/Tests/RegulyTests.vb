Imports System.IO
Imports GardaLin

''' <summary>
''' Shares the KadryApplication files with LicencjaTests; the assembly runs tests one at a time, so
''' the two classes never use the files at once.
''' </summary>
Public Class RegulyTests
    Private ReadOnly _pliki As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & "\KadryApplication"

    <Fact>
    Public Sub LicenceNumberIsParsedByPosition()
        ' Pins every field of one sample number: ralveNix, Kadry, version 5.12, production number
        ' 42, 0 companies and ProgramSpec 50.
        Dim lic As cLicencjonowanie.structLicencja = New cLicencjonowanie(DbManager.enProgram.Kadry).GetstructLicencja("2151200042200507")
        Assert.Equal(cLicencjonowanie.enProducent.ralveNix, lic.Producent)
        Assert.Equal("ralveNix S.A.", lic.ProducentName())
        Assert.Equal(cLicencjonowanie.enProgram.Kadry, lic.Program)
        Assert.Equal(5, lic.WersjaGL)
        Assert.Equal(12, lic.Wersja)
        Assert.Equal(42, lic.NumerProdukcji)
        Assert.Equal(0, lic.IleFirm)
        Assert.Equal(50, lic.ProgramSpec)
    End Sub

    <Fact>
    Public Sub CompanyCountCodeAndWrongLengthFollowTheirRules()
        Dim c As New cLicencjonowanie(DbManager.enProgram.Kadry)
        ' The three numbers differ only in the eleventh digit; 0, 1 and 9 give 3, 50 and 1
        ' companies.
        Assert.Equal(3, c.GetstructLicencja("2151200042000507").IleFirm)
        Assert.Equal(50, c.GetstructLicencja("2151200042100507").IleFirm)
        Assert.Equal(1, c.GetstructLicencja("2151200042900507").IleFirm)
        ' A number of the wrong length yields the Demo program and producer, with WersjaGL 10.
        Dim demo As cLicencjonowanie.structLicencja = c.GetstructLicencja("215120")
        Assert.Equal(cLicencjonowanie.enProgram.Demo, demo.Program)
        Assert.Equal(cLicencjonowanie.enProducent.Demo, demo.Producent)
        Assert.Equal(10, demo.WersjaGL)
    End Sub

    <Fact>
    Public Sub ExpectedProgramAcceptsItsOwnAndDemoLicencesOnly()
        ' A Kadry licence fits KadryPodatnik and a Demo licence fits Magazyn, but plain and Plus
        ' programs refuse each other's licences in both directions.
        Assert.True(New cLicencjonowanie(DbManager.enProgram.KadryPodatnik).CheckExpectedLicenseProgram(cLicencjonowanie.enProgram.Kadry, DbManager.enProgram.KadryPodatnik))
        Assert.True(New cLicencjonowanie(DbManager.enProgram.Magazyn).CheckExpectedLicenseProgram(cLicencjonowanie.enProgram.Demo, DbManager.enProgram.Magazyn))
        Assert.False(New cLicencjonowanie(DbManager.enProgram.Kadry).CheckExpectedLicenseProgram(cLicencjonowanie.enProgram.KadryPlus, DbManager.enProgram.Kadry))
        Assert.False(New cLicencjonowanie(DbManager.enProgram.KPiRPlus).CheckExpectedLicenseProgram(cLicencjonowanie.enProgram.KPiR, DbManager.enProgram.KPiRPlus))
    End Sub

    <Fact>
    Public Sub LicenceInfoAndDaysLeftComeFromTheFiles()
        ' This class has no constructor cleanup, so the date file is removed first and SaveDane
        ' starts the demo from today.
        File.Delete(_pliki & ".dta")
        Dim kadry As New cLicencjonowanie(DbManager.enProgram.Kadry)
        kadry.SaveDane("Firma")
        kadry.SaveLicencje("2151200042200507")
        Assert.Equal("Obsługa baz (bez ograniczeń); pracowników ( do50)", kadry.GetLicencjaInfo())
        ' EndDni counts down from 61 on the saving day: one day later it gives 60.
        Assert.Equal(61, kadry.EndDni(Now.Date))
        Assert.Equal(60, kadry.EndDni(Now.Date.AddDays(1)))
        ' With the files removed, a new KPiR object reports one database.
        For Each rozszerzenie As String In {".dat", ".dta", ".lic"}
            File.Delete(_pliki & rozszerzenie)
        Next
        Assert.Equal("Obsługa baz (do 1)", New cLicencjonowanie(DbManager.enProgram.KPiR).GetLicencjaInfo())
    End Sub
End Class
