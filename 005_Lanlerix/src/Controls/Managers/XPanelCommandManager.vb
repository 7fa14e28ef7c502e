' Loads one section of an ini-style file into an XPanelCommand. The panel's commands are always
' cleared first. Each name=value entry is added with a priority taken from the first letter of the
' value, and the section's first comment becomes the caption. An empty section name, or a section
' for which the reader returns no collection, leaves the panel empty. Every path ends with
' Invalidate.
Imports Lanlerix.Common.Xml

Namespace Controls.Managers
Public Class XPanelCommandManager


    Public Sub PanelShowSection(ByVal XpPanel As XPanelCommand, ByVal XmlFileName As String, ByVal SectionName As String)
        XpPanel.Commands.Clear()

        If SectionName = "" Then
            XpPanel.Invalidate()
            Exit Sub
        End If

        Dim ini As New IniFileReader(XmlFileName)

        Dim s As System.Collections.Specialized.StringCollection = ini.AllItemsInSection(SectionName)
        If s Is Nothing Then
            XpPanel.Invalidate()
            Exit Sub
        End If

        Dim idx As Integer
        For idx = 0 To s.Count - 1
            Dim tokens() As String = s(idx).Split(CChar("="))
            Dim Priority As Integer
            ' "H" gives priority 2 and "F" gives 1, in either case; anything else gives 0. An
            ' entry without "=" or with an empty value throws here.
            Select Case tokens(1).Substring(0, 1).ToUpper
                Case "H"
                    Priority = 2
                Case "F"
                    Priority = 1
                Case Else
                    Priority = 0
            End Select
            XpPanel.Commands.Add(tokens(0), tokens(1), Priority, True, True)
        Next

        If ini.GetIniComments(SectionName).Count > 0 Then
            XpPanel.CaptionText = ini.GetIniComments(SectionName)(0)
        End If


        XpPanel.Invalidate()
    End Sub

End Class
End Namespace
