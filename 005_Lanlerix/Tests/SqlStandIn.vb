Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The SQL Server stand-in of stubs/SqlServerStub, started for the tests unless SQLSERVER_STUB already
''' names one ("127.0.0.1,port", as .ci/run does), and ended by its process id.
''' </summary>
Public NotInheritable Class SqlStandIn
    Implements IDisposable

    Private ReadOnly _process As Process
    Public ReadOnly Server As String

    Public Sub New()
        Server = Environment.GetEnvironmentVariable("SQLSERVER_STUB")
        If Server <> "" Then Return
        Dim socket As New TcpListener(IPAddress.Loopback, 0)
        socket.Start()
        Dim port As Integer = CType(socket.LocalEndpoint, IPEndPoint).Port
        socket.Stop()
        Dim dll As String = Directory.GetFiles(Path.Combine(Stubs(), "SqlServerStub", "bin"), "SqlServerStub.dll", SearchOption.AllDirectories).First()
        _process = Process.Start(New ProcessStartInfo("dotnet", """" & dll & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        _process.StandardOutput.ReadLine()
        Server = "127.0.0.1," & port
    End Sub

    ''' <summary>
    ''' The repository's stubs folder, found upwards from the test assembly.
    ''' </summary>
    Friend Shared Function Stubs() As String
        Dim folder As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(folder.FullName, "stubs"))
            folder = folder.Parent
        End While
        Return Path.Combine(folder.FullName, "stubs")
    End Function

    ''' <summary>
    ''' A connection string to a new, empty catalogue.
    ''' </summary>
    Public Function NewDatabase() As String
        Return Lanlerix.Common.ADONET.BuildConnection(Server, "db" & Guid.NewGuid().ToString("N"), True, "sa", "haslo")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If _process IsNot Nothing Then Process.GetProcessById(_process.Id).Kill()
    End Sub
End Class

<CollectionDefinition("sql")>
Public Class SqlCollection
    Implements ICollectionFixture(Of SqlStandIn)
End Class
