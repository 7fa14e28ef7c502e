Imports Lanlerix.Common.Xml

Public Class XmlTests
    ''' <summary>
    ''' Writes an XML file into the application folder; returns its name.
    ''' </summary>
    Friend Shared Function Plik(ByVal name As String, ByVal xml As String) As String
        ' The XML declaration is put in front of the given text, so each test passes only the
        ' sections element.
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), "<?xml version=""1.0"" encoding=""utf-8""?>" & vbNewLine & xml)
        ' Only the name is returned; a caller that needs a full path joins it to the base
        ' directory.
        Return name
    End Function

    <Fact>
    Public Sub DictionaryGivesTableNamesIdsAndCaseTextAndSavesNewNames()
        Dim name As String = Plik("slowniki.xml",
            "<sections><section name=""kolory""><item key=""1"" value=""Czerwony"" /><item key=""2"" value=""Zielony"" /></section></sections>")
        Dim d As New Dictionary(name)
        ' The "int16" argument must type the ID column as Short.
        Dim table As DataTable = d.GetDictionaryTable("kolory", "int16")
        Assert.Equal(GetType(Short), table.Columns("ID").DataType)
        Assert.Equal("Zielony", table.Rows(1)("name"))
        Assert.Equal("Czerwony", d.GetName("kolory", "1"))
        ' A partial name, "Ziel", finds the key of "Zielony"; a name that matches nothing gives
        ' -1.
        Assert.Equal(2, d.GetId("kolory", "Ziel"))
        Assert.Equal(-1, d.GetId("kolory", "Fiolet"))
        ' The expected text is matched exactly, including the double space before END.
        Assert.Equal("CASE kolor WHEN 1 THEN 'Czerwony' WHEN 2 THEN 'Zielony'  END", d.GetCaseString("kolory", "kolor"))
        Assert.True(d.AddName("kolory", "Niebieski"))

        ' A fresh Dictionary over the same file proves that AddName saved "Niebieski" under the
        ' next key, 3.
        Assert.Equal("Niebieski", New Dictionary(name).GetName("kolory", "3"))
    End Sub

    <Fact>
    Public Sub MissingDictionaryIsReported()
        Dim name As String = Plik("slowniki2.xml", "<sections />")
        ' The driver closes any window that is not a message box; message-box texts are collected
        ' in Messages.
        Using driver As New UiDriver(Sub(f) f.Close())
            Assert.Null(New Dictionary(name).GetDictionaryTable("brak"))
            ' Single requires that exactly one message box was shown.
            Assert.StartsWith("Brak słownika: brak", driver.Messages.Single())
        End Using
    End Sub

    <Fact>
    Public Sub FriendlyNamesComeFromTheMappingOrTheName()
        Dim name As String = Plik("mapowanie.xml",
            "<sections><section name=""fields""><item key=""nip"" value=""Numer NIP"" /></section><section name=""tables""><item key=""klienci"" value=""dbo.Kontrahenci"" /></section></sections>")
        Dim m As New MapowanieNazw(name)
        Assert.Equal("Numer NIP", m.GetFriendlyName("NIP"))
        ' An unmapped field comes back as its name, with only the first letter upper case:
        ' "MIASTO" gives "Miasto".
        Assert.Equal("Miasto", m.GetFriendlyName("MIASTO"))
        ' The mapping key "klienci" matches "Klienci", so lookup ignores case.
        Assert.Equal("dbo.Kontrahenci", m.GetTableName("Klienci"))
        Assert.Equal("faktury", m.GetTableName("faktury"))
    End Sub

    <Fact>
    Public Sub FormDefinitionGivesItsHeaderAndItems()
        Dim name As String = Plik("formy.xml",
            "<sections><section name=""Klient"" caption=""Dane klienta"" db=""Kadry"" typ=""2"" kryteria=""1"">" &
            "<item t=""Nazwa"" v=""name"" /><item t=""Miasto"" v=""city"" /></section></sections>")
        Dim s As New StructLogic(name)
        Assert.Equal("Dane klienta", s.GetCaption("Klient"))
        Assert.Equal("Kadry", s.GetDatabaseName("Klient"))
        Assert.Equal(2, s.GetTyp("Klient"))
        Assert.Equal(1, s.GetKryteria("Klient"))
        Assert.Equal("city", s.GetItem("Klient", 1)("v"))
        ' An unknown section gives its own name as the caption.
        Assert.Equal("Inny", s.GetCaption("Inny"))
    End Sub

    <Fact>
    Public Sub SettingsAreSavedInTheApplicationFolder()
        ' The settings file is deleted first, so the default value is returned.
        File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ustawienia.xml"))
        Dim v As New VariableInFile("ustawienia.xml")
        Assert.Equal("domyślna", v.GetVariable("druk", "drukarka", "domyślna"))
        Dim folder As String = Environment.CurrentDirectory
        ' The current directory is moved to the temp folder while saving. The read at the end,
        ' relative to the application folder, then shows that the save did not follow the current
        ' directory.
        Environment.CurrentDirectory = Path.GetTempPath()
        Try
            v.SetVariable("druk", "drukarka", "HP")
        Finally
            Environment.CurrentDirectory = folder
        End Try

        Assert.Equal("HP", New VariableInFile("ustawienia.xml").GetVariable("druk", "drukarka"))
    End Sub
End Class
