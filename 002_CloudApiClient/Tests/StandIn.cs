using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Xunit;

namespace CloudApiClient.Tests
{
    /// <summary>
    /// The API stand-in of stubs/CloudApiStub, started for the tests unless CLOUDAPI_URL already
    /// points at one (as .ci/run does), and ended by its process id.
    /// </summary>
    public sealed class StandIn : IDisposable
    {
        private readonly Process process;

        public StandIn()
        {
            Url = Environment.GetEnvironmentVariable("CLOUDAPI_URL");
            if (string.IsNullOrEmpty(Url))
            {
                // Binding port 0 lets the operating system pick a free port; the listener is
                // stopped at once so the stub can bind that port.
                var socket = new TcpListener(IPAddress.Loopback, 0);
                socket.Start();
                int port = ((IPEndPoint)socket.LocalEndpoint).Port;
                socket.Stop();
                string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CloudApiStub.exe");
                process = Process.Start(new ProcessStartInfo("mono", "\"" + exe + "\" " + port) { UseShellExecute = false, RedirectStandardOutput = true });
                // Reading the first output line waits for the stub to start before any test sends
                // it a request.
                process.StandardOutput.ReadLine();
                Url = "http://127.0.0.1:" + port + "/api";
                Environment.SetEnvironmentVariable("CLOUDAPI_URL", Url);
            }
        }

        public string Url { get; private set; }

        public void Dispose()
        {
            // Only a process this fixture started is killed, and only then is the variable
            // cleared; a URL given from outside stays set.
            if (process != null)
            {
                Process.GetProcessById(process.Id).Kill();
                Environment.SetEnvironmentVariable("CLOUDAPI_URL", null);
            }
        }
    }

    [CollectionDefinition("stand-in")]
    public class StandInCollection : ICollectionFixture<StandIn>
    {
    }
}
