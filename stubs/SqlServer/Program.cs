// Stands in for Microsoft SQL Server: listens for TDS clients on 127.0.0.1:1433 (TDS_PORT) and hands
// every batch and RPC on to PostgreSQL. "--load <catalog> <file.sql>..." runs T-SQL scripts instead.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SqlServerStandIn
{
    static class Program
    {
        static int Main(string[] args)
        {
            if (args.Length > 0 && args[0] == "--load")
            {
                if (args.Length < 3) { Console.Error.WriteLine("usage: SqlServer.exe --load <catalog> <file.sql>..."); return 2; }
                using (var s = new Session())
                {
                    s.Open(args[1], true);
                    for (int i = 2; i < args.Length; i++)
                    {
                        s.Batch(File.ReadAllText(args[i]), new System.Collections.Generic.List<RpcParam>(), new TokenWriter(), false);
                        foreach (var e in s.Errors) Console.Error.WriteLine(args[i] + ": " + e);
                        if (s.Errors.Count > 0) return 1;
                        Console.WriteLine("loaded " + args[i] + " into " + s.Database);
                    }
                }
                return 0;
            }
            int port = int.Parse(Environment.GetEnvironmentVariable("TDS_PORT") ?? "1433");
            // Only the loopback address is bound, so only clients on this machine can connect,
            // whereas SQL Server with TCP/IP enabled listens on all of the machine's addresses by
            // default.
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                var client = listener.AcceptTcpClient();
                new Thread(new TdsConnection(client).Run) { IsBackground = true }.Start();
            }
        }
    }
}
