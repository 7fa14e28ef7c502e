// Stand-in for Microsoft SQL Server, which cannot be had here: a small TDS server on 127.0.0.1 (port
// from the first argument or SQLSERVER_STUB_PORT, 14330 when neither) that answers .NET's SqlClient
// well enough to log in without encryption and to run text batches, parameterised commands
// (sp_executesql) and stored-procedure calls. Each statement goes to SQLite (one in-memory database per
// catalogue) to do the real work; the few T-SQL forms Lanlerix writes that SQLite lacks are mapped in
// Sql.cs. It serves those callers, not SQL Server at large.
using System;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SqlServerStub
{
    internal static class Program
    {
        private static void Main(string[] args)
        {
            string port = args.Length > 0 ? args[0] : Environment.GetEnvironmentVariable("SQLSERVER_STUB_PORT") ?? "14330";
            var listener = new TcpListener(IPAddress.Loopback, int.Parse(port));
            listener.Start();
            Console.WriteLine("SqlServerStub listening on 127.0.0.1," + port);
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                new Thread(() => new Session(client).Run()) { IsBackground = true }.Start();
            }
        }
    }
}
