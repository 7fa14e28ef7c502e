Imports Lanlerix.Controls
Imports Lanlerix.Controls.Managers

''' <summary>
''' The main window: its caption names the program and the licence's user; a command panel read from
''' GardaLin.xml beside the program reaches the licence window, the cloud licence and the e-archiver.
''' </summary>
Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Kept to hand to the licence window, the cloud dialog and the archiver on each command.
    ''' </summary>
    Private _licencja As cLicencjonowanie
    Private _version As String

    Friend WithEvents pnlLista As XPanelList
    Friend WithEvents pnlPolecenia As XPanelCommand

    Public Sub New(ByVal Licencja As cLicencjonowanie, ByVal Version As String)
        _licencja = Licencja
        _version = Version
        pnlLista = New XPanelList With {.Name = "pnlLista", .Dock = DockStyle.Left, .Width = 220}
        pnlPolecenia = New XPanelCommand With {.Name = "pnlPolecenia", .Width = 200}
        pnlLista.Controls.Add(pnlPolecenia)
        Controls.Add(pnlLista)
        ' For a demo the tests expect "Kadry, Płace i ZUS PRO - Wersja demonstracyjna -
        ' nielicencjonowana".
        Text = Licencja.GetCloudName() & " - " & Licencja.LegalUser()
        ClientSize = New Size(800, 500)
        StartPosition = FormStartPosition.CenterScreen
        Dim manager As New XPanelCommandManager
        ' Commands come from the Polecenia section of GardaLin.xml in the program folder; their
        ' execute names are what CommandClick switches on.
        manager.PanelShowSection(pnlPolecenia, My.MyApplication.CurrentDirectory() & "\GardaLin.xml", "Polecenia")
    End Sub

    Private Sub pnlPolecenia_CommandClick(ByVal ExecuteName As String, ByRef Cancel As Boolean) Handles pnlPolecenia.CommandClick
        Select Case ExecuteName
            Case "licencja"
                _licencja.ShowForm(_version)
            Case "chmura"
                _licencja.ShowLicenceDialog(_version)
            Case "archiwizuj"
                ' A new ArchiverManager is made on every click, named by the cloud name and the
                ' version.
                Dim archiver As New CloudApiClient.ArchiverManager(_licencja.GetCloudName(), _version)
                archiver.CreateArchive()
            Case "archiwa"
                Dim archiver As New CloudApiClient.ArchiverManager(_licencja.GetCloudName(), _version)
                archiver.ShowArchives()
            Case Else
                ' Any name not matched above only sets Cancel.
                Cancel = True
        End Select
    End Sub
End Class
