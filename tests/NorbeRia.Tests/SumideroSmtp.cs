/*
 * Minimal SMTP server for the mail test. A background thread accepts one loopback connection at a
 * time, answers each command with a fixed success code, and stores the text between DATA and the
 * lone '.' line in Mensajes. Port 0 lets the system choose a free port, read back through Puerto.
 * Dispose stops the listener, which makes the pending accept throw and ends the thread.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace NorbeRia.Tests
{
    /// <summary>
    /// An SMTP sink on loopback that keeps every message it is given (netDumbster drops the
    /// messages with attachments that Mono's SmtpClient sends).
    /// </summary>
    public sealed class SumideroSmtp : IDisposable
    {
        readonly TcpListener escucha = new TcpListener(IPAddress.Loopback, 0);
        public readonly List<string> Mensajes = new List<string>();
        public int Puerto { get { return ((IPEndPoint)escucha.LocalEndpoint).Port; } }

        public SumideroSmtp()
        {
            escucha.Start();
            new Thread(Atiende) { IsBackground = true }.Start();
        }

        void Atiende()
        {
            try
            {
                while (true)
                {
                    using (TcpClient cliente = escucha.AcceptTcpClient())
                    using (var lector = new StreamReader(cliente.GetStream(), Encoding.ASCII))
                    using (var escritor = new StreamWriter(cliente.GetStream(), Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true })
                    {
                        escritor.WriteLine("220 sumidero");
                        string linea;
                        while ((linea = lector.ReadLine()) != null)
                        {
                            string orden = linea.ToUpperInvariant();
                            if (orden.StartsWith("QUIT")) { escritor.WriteLine("221 adios"); break; }
                            // A one-line EHLO reply advertises no extensions, so the client goes
                            // straight to plain commands.
                            if (orden.StartsWith("EHLO")) { escritor.WriteLine("250 sumidero"); continue; }
                            // MAIL FROM, RCPT TO, HELO and any other command just get 250 OK.
                            if (!orden.StartsWith("DATA")) { escritor.WriteLine("250 OK"); continue; }
                            escritor.WriteLine("354 datos");
                            var mensaje = new StringBuilder();
                            while ((linea = lector.ReadLine()) != null && linea != ".") mensaje.AppendLine(linea);
                            // Locked because the list is filled on the listener thread.
                            lock (Mensajes) Mensajes.Add(mensaje.ToString());
                            escritor.WriteLine("250 recibido");
                        }
                    }
                }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }

        public void Dispose() { escucha.Stop(); }
    }
}
