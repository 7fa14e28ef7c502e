Imports System.IO
Imports System.Net
Imports System.Net.Sockets

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The API stand-in of stubs/CloudApiStub, started for the tests unless CLOUDAPI_URL already points
''' at one (as .ci/run does), and ended by its process id.
''' </summary>
Public NotInheritable Class StandIn
    Implements IDisposable

    Private ReadOnly _process As Process

    Public Sub New()
        If Environment.GetEnvironmentVariable("CLOUDAPI_URL") <> "" Then Return
        ' Port 0 lets the system pick a free port; the listener stops at once so the stub can bind
        ' it.
        Dim socket As New TcpListener(IPAddress.Loopback, 0)
        socket.Start()
        Dim port As Integer = CType(socket.LocalEndpoint, IPEndPoint).Port
        socket.Stop()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CloudApiStub.exe")
        _process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the stub writes its first line, so the URL is published only after that.
        _process.StandardOutput.ReadLine()
        Environment.SetEnvironmentVariable("CLOUDAPI_URL", "http://127.0.0.1:" & port & "/api")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _process Is Nothing Then Return
        ' Ends the started stub and clears CLOUDAPI_URL so a later fixture starts its own.
        Process.GetProcessById(_process.Id).Kill()
        Environment.SetEnvironmentVariable("CLOUDAPI_URL", Nothing)
    End Sub
End Class

<CollectionDefinition("stand-in")>
Public Class StandInCollection
    Implements ICollectionFixture(Of StandIn)
End Class
