''' <summary>
''' The library's about window: title, version, copyright and description from the assembly.
''' </summary>
Public Class frmAboutBox
    Inherits Form

    Public Sub New()
        Dim info = My.Application.Info
        Text = "O programie " & info.Title
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 150)
        Dim details As New Label With {
            .Name = "detailsLabel",
            .Location = New Point(12, 12), .Size = New Size(336, 90),
            .Text = info.ProductName & vbNewLine & "Wersja " & info.Version.ToString & vbNewLine & info.Copyright & vbNewLine & info.Description}
        ' The button's DialogResult closes a modally shown dialog with OK, and AcceptButton makes
        ' Enter press it. The control names let UiDriver.Find locate the label and button.
        Dim ok As New Button With {.Name = "okButton", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(273, 115)}
        Controls.Add(details)
        Controls.Add(ok)
        AcceptButton = ok
    End Sub
End Class
