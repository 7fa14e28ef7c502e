Imports System.Text.RegularExpressions

''' <summary>
''' The licence window: shows the state of the licence, takes the user's data (which starts the 61-day
''' demo), a licence number and an activation code. It closes with OK when work may carry on, with
''' Cancel when it must stop.
''' </summary>
Public Class frmLicencja
    Inherits Form

    ''' <summary>
    ''' Set by the caller before the window shows: the program a number must fit, the licence
    ''' object, the state shown first, and the version whose first two parts a number is checked
    ''' against.
    ''' </summary>
    Public Property AktywnyProgram As DbManager.enProgram
    Public Property cLic As cLicencjonowanie
    Public Property ProgramType As cLicencjonowanie.enProgramType
    Public Property Version As String

    ''' <summary>
    ''' WithEvents lets the Handles clauses bind the buttons; the Name each control gets in
    ''' InitializeComponent is what the tests look it up by.
    ''' </summary>
    Friend WithEvents lblStan As Label
    Friend WithEvents lblUzytkownik As Label
    Friend WithEvents lblInfo As Label
    Friend WithEvents grpDane As GroupBox
    Friend WithEvents txtDane As TextBox
    Friend WithEvents btnZapiszDane As Button
    Friend WithEvents grpLicencja As GroupBox
    Friend WithEvents txtLicencja As TextBox
    Friend WithEvents btnZapiszLicencje As Button
    Friend WithEvents txtAktywacja As TextBox
    Friend WithEvents btnAktywuj As Button
    Friend WithEvents btnDalej As Button
    Friend WithEvents btnZakoncz As Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmLicencja_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ShowState()
    End Sub

    ''' <summary>
    ''' Shows the state the window was opened with, or after a change the state the files give now.
    ''' </summary>
    Private Sub ShowState()
        ' The label follows ProgramType as given, so a state such as NowaAktualizacja can be shown
        ' while the buttons below follow the files.
        Select Case ProgramType
            Case cLicencjonowanie.enProgramType.BrakInformacji
                lblStan.Text = "Brak informacji o użytkowniku programu. Wprowadź swoje dane."
            Case cLicencjonowanie.enProgramType.Demo
                lblStan.Text = "Wersja demonstracyjna. Pozostało dni: " & cLic.EndDni(Now.Date)
            Case cLicencjonowanie.enProgramType.LicencjonowanaBezAktywacji
                lblStan.Text = "Wersja licencjonowana bez aktywacji. Pozostało dni: " & cLic.EndDni(Now.Date)
            Case cLicencjonowanie.enProgramType.Licencjonowana
                lblStan.Text = "Wersja licencjonowana"
            Case cLicencjonowanie.enProgramType.Wlamanie
                lblStan.Text = "Wykryto naruszenie zabezpieczeń licencji."
            Case cLicencjonowanie.enProgramType.PrzekroczonyOkres
                lblStan.Text = "Przekroczono dopuszczalny okres użytkowania. Wprowadź numer licencji i kod aktywacji."
            Case cLicencjonowanie.enProgramType.NowaAktualizacja
                lblStan.Text = "Nowa wersja programu: do czasu ponownej aktywacji praca będzie kontynuowana w wersji demonstracyjnej."
        End Select

        ' Enabling follows what the files give now: exactly one group is usable, the data group
        ' only while no data has been saved.
        Dim actual As cLicencjonowanie.enProgramType = cLic.LicencjaType()
        lblUzytkownik.Text = cLic.LegalUser()
        lblInfo.Text = If(actual = cLicencjonowanie.enProgramType.BrakInformacji, "", cLic.GetLicencjaInfo())
        grpDane.Enabled = actual = cLicencjonowanie.enProgramType.BrakInformacji
        grpLicencja.Enabled = Not grpDane.Enabled
        ' Dalej closes with OK, so it is open only in the Demo and the two licensed states;
        ' Zakończ always closes with Cancel.
        btnDalej.Enabled = actual = cLicencjonowanie.enProgramType.Demo OrElse
            actual = cLicencjonowanie.enProgramType.LicencjonowanaBezAktywacji OrElse
            actual = cLicencjonowanie.enProgramType.Licencjonowana
    End Sub

    Private Sub ShowResult(ByVal Message As String)
        MsgBox(Message, MsgBoxStyle.Information, "Licencja")
        ' Re-read after each change so the label matches the files rather than the state the
        ' window opened with.
        ProgramType = cLic.LicencjaType()
        ShowState()
    End Sub

    Private Sub btnZapiszDane_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnZapiszDane.Click
        ' Blank or whitespace-only data is refused and nothing is saved.
        If txtDane.Text.Trim = "" Then
            MsgBox("Wprowadź dane użytkownika programu.", MsgBoxStyle.Exclamation, "Licencja")
            Return
        End If
        cLic.SaveDane(txtDane.Text.Trim)
        ShowResult("Dane zostały zapisane. Rozpoczęto okres demonstracyjny.")
    End Sub

    Private Sub btnZapiszLicencje_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnZapiszLicencje.Click
        ' Dashes are dropped, so "2151-2000-0110-0507" passes as 16 digits.
        Dim numer As String = txtLicencja.Text.Replace("-", "").Trim
        Dim wersja() As String = Version.Split("."c)
        If Not Regex.IsMatch(numer, "^\d{16}$") Then
            MsgBox("Numer licencji składa się z 16 cyfr.", MsgBoxStyle.Exclamation, "Licencja")
            Return
        End If
        ' Saved only when the number's program fits AktywnyProgram and TestLicencja accepts it for
        ' this major and minor version; otherwise one message and no write.
        If Not cLic.CheckExpectedLicenseProgram(cLic.GetstructLicencja(numer).Program, AktywnyProgram) OrElse
           Not cLic.TestLicencja(CInt(wersja(0)), CInt(wersja(1)), numer) Then
            MsgBox("Numer licencji nie dotyczy tego programu lub tej wersji.", MsgBoxStyle.Exclamation, "Licencja")
            Return
        End If
        cLic.SaveLicencje(numer)
        ShowResult("Numer licencji został zapisany.")
    End Sub

    Private Sub btnAktywuj_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAktywuj.Click
        Dim kod As String = txtAktywacja.Text.Trim
        ' An empty code is refused without calling CompareLicencjaAktywacja.
        If kod = "" OrElse Not cLic.CompareLicencjaAktywacja(kod) Then
            MsgBox("Nieprawidłowy kod aktywacji.", MsgBoxStyle.Exclamation, "Licencja")
            Return
        End If
        ' Saved only after the comparison passed; ShowResult then shows the new state.
        cLic.SaveAktywacja(kod)
        ShowResult("Program został aktywowany.")
    End Sub

    Private Sub InitializeComponent()
        lblStan = New Label With {.Name = "lblStan", .Location = New Point(12, 12), .Size = New Size(456, 34)}
        lblUzytkownik = New Label With {.Name = "lblUzytkownik", .Location = New Point(12, 50), .Size = New Size(456, 17)}
        lblInfo = New Label With {.Name = "lblInfo", .Location = New Point(12, 70), .Size = New Size(456, 17)}

        grpDane = New GroupBox With {.Name = "grpDane", .Text = "Dane użytkownika (nazwa, adres, NIP)", .Location = New Point(12, 95), .Size = New Size(456, 110)}
        txtDane = New TextBox With {.Name = "txtDane", .Multiline = True, .Location = New Point(10, 20), .Size = New Size(436, 50)}
        btnZapiszDane = New Button With {.Name = "btnZapiszDane", .Text = "Zapisz dane", .Location = New Point(336, 76), .Size = New Size(110, 25)}
        grpDane.Controls.AddRange(New Control() {txtDane, btnZapiszDane})

        grpLicencja = New GroupBox With {.Name = "grpLicencja", .Text = "Licencja", .Location = New Point(12, 212), .Size = New Size(456, 90)}
        Dim lblLicencja As New Label With {.Text = "Numer licencji:", .Location = New Point(10, 25), .Size = New Size(110, 17)}
        txtLicencja = New TextBox With {.Name = "txtLicencja", .Location = New Point(125, 22), .Size = New Size(200, 20)}
        btnZapiszLicencje = New Button With {.Name = "btnZapiszLicencje", .Text = "Zapisz licencję", .Location = New Point(336, 20), .Size = New Size(110, 25)}
        Dim lblAktywacja As New Label With {.Text = "Kod aktywacji:", .Location = New Point(10, 57), .Size = New Size(110, 17)}
        txtAktywacja = New TextBox With {.Name = "txtAktywacja", .Location = New Point(125, 54), .Size = New Size(200, 20)}
        btnAktywuj = New Button With {.Name = "btnAktywuj", .Text = "Aktywuj", .Location = New Point(336, 52), .Size = New Size(110, 25)}
        grpLicencja.Controls.AddRange(New Control() {lblLicencja, txtLicencja, btnZapiszLicencje, lblAktywacja, txtAktywacja, btnAktywuj})

        btnDalej = New Button With {.Name = "btnDalej", .Text = "Dalej", .DialogResult = DialogResult.OK, .Location = New Point(272, 312), .Size = New Size(95, 25)}
        btnZakoncz = New Button With {.Name = "btnZakoncz", .Text = "Zakończ", .DialogResult = DialogResult.Cancel, .Location = New Point(373, 312), .Size = New Size(95, 25)}

        Controls.AddRange(New Control() {lblStan, lblUzytkownik, lblInfo, grpDane, grpLicencja, btnDalej, btnZakoncz})
        Text = "Licencja"
        ClientSize = New Size(480, 348)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        CancelButton = btnZakoncz
    End Sub
End Class
