''' <summary>
''' The start: GardaLin.exe [program] [/cloud], where program is a DbManager.enProgram name (Kadry when
''' none) and /cloud chooses the cloud licence. The licence check runs first; the main window opens
''' only when it passes.
''' </summary>
Module Program
    <STAThread>
    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Dim program As DbManager.enProgram = DbManager.enProgram.Kadry
        Dim cloud As Boolean = False
        For Each arg As String In args
            If arg.ToLowerInvariant() = "/cloud" Then
                cloud = True
            Else
                [Enum].TryParse(arg, True, program)
            End If
        Next

        Dim version As String = My.Application.Info.Version.ToString()
        Dim licencja As New cLicencjonowanie(program)
        If Not licencja.Test(version, cloud) Then Return
        Application.Run(New frmMain(licencja, version))
    End Sub
End Module
