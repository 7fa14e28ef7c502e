Imports System.Xml
Namespace Common.Xml
Public Class MapowanieNazw
    Private _xml As IniFileReader

    ''' <summary>
    ''' Konstruktor z domyślną nazwą źródłowego pliku XML
    ''' </summary>
    Public Sub New()
        Me.New("Mapowanie.xml")
    End Sub

    ''' <summary>
    ''' Konstruktor z podaniem źródłowego pliku XML
    ''' </summary>
    ''' <param name="XMLFileName">Nazwa żródłowego pliku XML</param>
    Public Sub New(ByVal XMLFileName As String)
        _xml = New IniFileReader(My.MyApplication.CurrentDirectory() & XMLFileName, True)
    End Sub

    ''' <summary>
    ''' Zamknięcie źródłowego pliku XML
    ''' </summary>
    Public Sub Close()
        _xml = Nothing
    End Sub

    ''' <summary>
    ''' Zwraca przyjazną nazwę dla nazwy pola
    ''' </summary>
    Public Function GetFriendlyName(ByVal Name As String) As String
        ' Keys are looked up in lower case.
        Dim val As String = _xml.GetIniValue("fields", Name.ToLower)
        ' The fallback capitalises the first letter: "CUSTOMER" gives "Customer". An empty name
        ' makes Substring throw.
        If val = "" Then Return Name.ToUpper.Substring(0, 1) & Name.ToLower.Substring(1)

        Return val
    End Function

    ''' <summary>
    ''' Zwraca nazwę tabeli zmapowaną z przyjaznej nazwy
    ''' </summary>
    Public Function GetTableName(ByVal VirtualName As String) As String

        Dim val As String = _xml.GetIniValue("tables", VirtualName.ToLower)
        ' An unmapped name is returned unchanged.
        If val = "" Then Return VirtualName

        Return val
    End Function

End Class
End Namespace
