Imports System.IO
Imports System.Reflection
Imports GardaLin

<Collection("stand-in")>
Public Class LicencjaTests
    Private Const Wersja As String = "5.12.0.0"
    ''' <summary>
    ''' The number these tests treat as valid for Kadry at this version; the refused numbers below
    ''' differ from it in a few leading digits.
    ''' </summary>
    Private Const LicencjaKadry As String = "2151200001100507"

    ''' <summary>
    ''' The licence files' common base: the test folder plus KadryApplication, to which the tests
    ''' append .dat, .dta, .lic or .act; MyApplication.CurrentDirectory trims the same folder the
    ''' same way.
    ''' </summary>
    Private ReadOnly _pliki As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & "\KadryApplication"

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test starts with none of the four files;
    ''' File.Delete does nothing when a file is absent.
    ''' </summary>
    Public Sub New()
        For Each rozszerzenie As String In {".dat", ".dta", ".lic", ".act"}
            File.Delete(_pliki & rozszerzenie)
        Next
    End Sub

    ''' <summary>
    ''' Tests make a fresh Kadry licence object to read back what earlier steps wrote to the files.
    ''' </summary>
    Private Shared Function NowaLicencja() As cLicencjonowanie
        Return New cLicencjonowanie(DbManager.enProgram.Kadry)
    End Function

    ''' <summary>
    ''' Runs the program's own Sub Main; returns the caption of the main window, Nothing when none opened,
    ''' and the messages shown.
    ''' </summary>
    Private Shared Function Start(ByVal script As Action(Of Form), ByRef messages As List(Of String), ByVal ParamArray args() As String) As String
        ' Stays Nothing unless frmMain is shown, which is how a refused licence reaches the
        ' caller.
        Dim caption As String = Nothing
        Using driver As New UiDriver(Sub(form)
                                         If TypeOf form Is frmMain Then
                                             ' Closing the main window ends Application.Run inside
                                             ' Main, so Invoke returns instead of blocking the
                                             ' test.
                                             caption = form.Text
                                             form.Close()
                                         Else
                                             script(form)
                                         End If
                                     End Sub)
            ' Program is a Module with no access modifier, so it is Friend and needs NonPublic;
            ' args is wrapped in an Object array because Invoke takes the parameter list, and a
            ' bare String() would be read as that list.
            GetType(frmMain).Assembly.GetType("GardaLin.Program").GetMethod("Main", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Nothing, New Object() {args})
            ' Taken before End Using disposes the driver.
            messages = driver.Messages
        End Using
        Return caption
    End Function

    Private Sub ZapiszDateKonca(ByVal lic As cLicencjonowanie, ByVal data As Date)
        ' Reads the licence object's private _Key by reflection so the test can write a date file
        ' the program can decrypt.
        Dim key As String = CStr(GetType(cLicencjonowanie).GetField("_Key", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(lic))
        ' Overwrites .dta with the date in the current culture's short format, AES-encrypted as
        ' Base64 text, stored in windows-1250.
        File.WriteAllText(_pliki & ".dta", New clsCryptAES(key).Encrypting(data.ToShortDateString()), Text.Encoding.GetEncoding("windows-1250"))
    End Sub

    <Fact>
    Public Sub FirstStartAsksForUserDataThenOpensTheMainWindowInDemo()
        Dim messages As List(Of String) = Nothing
        Dim caption As String = Start(Sub(form)
                                          Assert.False(UiDriver.Find(Of Button)(form, "btnDalej").Enabled)
                                          UiDriver.Find(Of TextBox)(form, "txtDane").Text = "Firma Test, Polna 1, Warszawa"
                                          UiDriver.Click(form, "btnZapiszDane")
                                          ' ShowResult re-reads the type from the files, so the
                                          ' label shows Demo with EndDni(Now.Date), which is 61 on
                                          ' the day the data is saved.
                                          Assert.StartsWith("Wersja demonstracyjna. Pozostało dni: 61", UiDriver.Find(Of Label)(form, "lblStan").Text)
                                          UiDriver.Click(form, "btnDalej")
                                      End Sub, messages)

        Assert.Equal("Kadry, Płace i ZUS PRO - Wersja demonstracyjna - nielicencjonowana", caption)
        ' The saved-data notice is the only message box of the whole start.
        Assert.Equal({"Dane zostały zapisane. Rozpoczęto okres demonstracyjny."}, messages)
        Assert.Equal("Firma Test, Polna 1, Warszawa", NowaLicencja().GetDane())
    End Sub

    <Fact>
    Public Sub CancelInTheLicenceWindowEndsTheProgram()
        ' The test expects Zakończ, which closes with Cancel, to make Test return False, so Main
        ' returns before creating frmMain and the caption stays Nothing.
        Dim caption As String = Start(Sub(form) UiDriver.Click(form, "btnZakoncz"), Nothing, "KPiR")
        Assert.Null(caption)
    End Sub

    <Fact>
    Public Sub DemoCarriesOnOnlyWhileDaysRemain()
        Dim lic As cLicencjonowanie = NowaLicencja()
        lic.SaveDane("Firma Test")
        ' Fresh data and date file: the window shows 61 days and Dalej closes it with OK.
        Using New UiDriver(Sub(form)
                               Assert.Equal("Wersja demonstracyjna. Pozostało dni: 61", UiDriver.Find(Of Label)(form, "lblStan").Text)
                               UiDriver.Click(form, "btnDalej")
                           End Sub)
            Assert.True(lic.Test(Wersja))
        End Using

        ' Storing yesterday puts the demo past its end, which LicencjaType reports as
        ' PrzekroczonyOkres.
        ZapiszDateKonca(lic, Now.Date.AddDays(-1))
        Assert.Equal(cLicencjonowanie.enProgramType.PrzekroczonyOkres, lic.LicencjaType())
        Dim offered As Boolean = False
        ' Message boxes are answered Yes here; the test expects the expiry message, then the
        ' licence window, and Zakończ there to make Test fail.
        Using driver As New UiDriver(Sub(form)
                                         offered = True
                                         ' In PrzekroczonyOkres Dalej stays off, while grpLicencja
                                         ' and its activation box are enabled because the state is
                                         ' not BrakInformacji.
                                         Assert.False(UiDriver.Find(Of Button)(form, "btnDalej").Enabled)
                                         Assert.True(UiDriver.Find(Of TextBox)(form, "txtAktywacja").Enabled)
                                         UiDriver.Click(form, "btnZakoncz")
                                     End Sub) With {.Answer = DialogResult.Yes}
            Assert.False(lic.Test(Wersja))
            Assert.StartsWith("Przekroczono dopuszczalny okres użytkowania.", driver.Messages.Single())
        End Using
        Assert.True(offered)
    End Sub

    <Fact>
    Public Sub MissingDateFileIsABreakInAndIsRefused()
        NowaLicencja().SaveDane("Firma Test")
        File.Delete(_pliki & ".dta")
        Using driver As New UiDriver(Sub(form) form.Close())
            Assert.False(NowaLicencja().Test(Wersja))
            Assert.Equal({"Wykryto naruszenie zabezpieczeń licencji." & vbCrLf & "Praca nie będzie kontynuowana"}, driver.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub LicenceForAnotherProgramOrVersionIsRefusedAndRemoved()
        Dim lic As cLicencjonowanie = NowaLicencja()
        lic.SaveDane("Firma Test")
        For Each numer As String In {"2751200001100507", "2141100001100507"}
            lic.SaveLicencje(numer)
            Using driver As New UiDriver(Sub(form) form.Close())
                Assert.False(lic.Test(Wersja))
                Assert.StartsWith("Wykryto naruszenie zabezpieczeń licencji." & vbCrLf & "Nieprawidłowa", driver.Messages.Single())
            End Using
            Assert.False(File.Exists(_pliki & ".lic"))
        Next
    End Sub

    <Fact>
    Public Sub WellFormedLicenceIsLicensedWithoutActivationAndAWrongCodeIsRefused()
        Dim lic As cLicencjonowanie = NowaLicencja()
        lic.SaveDane("Firma Test")
        Dim messages As New List(Of String)
        Using driver As New UiDriver(Sub(form)
                                         ' The same number Test refuses above; here
                                         ' btnZapiszLicencje refuses it first, so nothing is
                                         ' saved.
                                         UiDriver.Find(Of TextBox)(form, "txtLicencja").Text = "2751200001100507"
                                         UiDriver.Click(form, "btnZapiszLicencje")
                                         UiDriver.Find(Of TextBox)(form, "txtLicencja").Text = LicencjaKadry
                                         UiDriver.Click(form, "btnZapiszLicencje")
                                         Assert.StartsWith("Wersja licencjonowana bez aktywacji", UiDriver.Find(Of Label)(form, "lblStan").Text)
                                         Assert.Equal("Firma Test", UiDriver.Find(Of Label)(form, "lblUzytkownik").Text)
                                         UiDriver.Find(Of TextBox)(form, "txtAktywacja").Text = "ABCDE-12345-ABCDE-12345"
                                         UiDriver.Click(form, "btnAktywuj")
                                         ' Dalej is enabled because LicencjonowanaBezAktywacji is
                                         ' one of the three states that let work go on.
                                         UiDriver.Click(form, "btnDalej")
                                     End Sub)
            Assert.True(lic.Test(Wersja))
            messages.AddRange(driver.Messages)
        End Using

        Assert.Equal({"Numer licencji nie dotyczy tego programu lub tej wersji.", "Numer licencji został zapisany.", "Nieprawidłowy kod aktywacji."}, messages)
        Assert.Equal(cLicencjonowanie.enProgramType.LicencjonowanaBezAktywacji, lic.LicencjaType())
        Assert.False(File.Exists(_pliki & ".act"))
    End Sub

    <Fact>
    Public Sub CloudLicenceRefusedByTheServerEndsTheProgram()
        Dim messages As List(Of String) = Nothing
        Dim caption As String = Start(Sub(form)
                                          ' Any form other than the type chooser is treated as the
                                          ' login window.
                                          If TypeOf form Is CloudApiClient.FormsViews.ChooseLicenseType Then
                                              UiDriver.Find(Of RadioButton)(form, "demoLicenseRadioButton").Checked = True
                                              UiDriver.Click(form, "chooseLicenseTypeButton")
                                              form.Close()
                                          Else
                                              UiDriver.Find(Of TextBox)(form, "loginNIPTextBox").Text = "123-456-78-90"
                                              UiDriver.Find(Of TextBox)(form, "loginPasswordTextBox").Text = "secret"
                                              UiDriver.Click(form, "loginButton")
                                              form.Close()
                                          End If
                                      End Sub, messages, "/cloud")

        Assert.Null(caption)
        Assert.Equal({CloudApiClient.Consts.ActionMessage.LoginFailed}, messages)
    End Sub

    <Fact>
    Public Sub EachMainWindowCommandOpensItsWindow()
        Dim lic As cLicencjonowanie = NowaLicencja()
        lic.SaveDane("Firma Test")
        Dim opened As New List(Of String)
        Using driver As New UiDriver(Sub(form)
                                         If TypeOf form Is frmMain Then
                                             Dim panel As Lanlerix.Controls.XPanelCommand = UiDriver.Find(Of Lanlerix.Controls.XPanelCommand)(form, "pnlPolecenia")
                                             Assert.Equal("Licencja i archiwum", panel.CaptionText)
                                             Dim click As MethodInfo = panel.GetType().GetMethod("ProcessClick", BindingFlags.NonPublic Or BindingFlags.Instance)
                                             For index As Integer = 0 To panel.Commands.Count - 1
                                                 click.Invoke(panel, New Object() {index})
                                             Next
                                             form.Close()
                                         Else
                                             opened.Add(form.GetType().Name)
                                             form.Close()
                                         End If
                                     End Sub)
            Dim main As New frmMain(lic, Wersja)
            ' Blocks until the callback closes the main window after the last command.
            Application.Run(main)
            Assert.Equal({"frmLicencja"}, opened)
            Assert.Equal({"Brak aktywacji", "Brak aktywacji"}, driver.Messages)
        End Using
    End Sub
End Class
