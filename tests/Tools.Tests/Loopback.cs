/*
 * Provides three loopback helpers for the tool tests. SmtpReceiver accepts one SMTP session on a
 * free port, switches to TLS on STARTTLS and keeps the DATA text. HttpFileServer answers every
 * request with its current Body until it is disposed. MessageBoxes polls the open forms on a
 * WinForms timer, records each message box's text and closes it with a fixed answer. The two
 * servers each run their loop on a thread-pool task, and their Dispose only stops the listener.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Reflection;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace Tools.Tests
{
    /// <summary>A loopback SMTP receiver for one session: STARTTLS with the test certificate, keeps the message's DATA.</summary>
    public sealed class SmtpReceiver : IDisposable
    {
        /// <summary>
        /// Port 0 lets the system pick a free port; Port reads the real one back after Start.
        /// </summary>
        private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
        private readonly X509Certificate2 certificate;
        private readonly Task<string> session;

        public SmtpReceiver(X509Certificate2 certificate)
        {
            this.certificate = certificate;
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            // Serve runs on the thread pool and accepts exactly one client. The session task
            // carries the received message or null.
            session = Task.Run(() => Serve());
        }

        public int Port { get; private set; }

        /// <summary>The message the session received, or null after the time given.</summary>
        public string Received(int seconds)
        {
            // A call with 20 waits up to 20000 ms and returns null if the session has not finished
            // by then.
            return session.Wait(seconds * 1000) ? session.Result : null;
        }

        private string Serve()
        {
            using (TcpClient client = listener.AcceptTcpClient())
            {
                // A stalled client makes ReadLine throw after 20 seconds instead of blocking the
                // session forever.
                client.ReceiveTimeout = 20000;
                Stream stream = client.GetStream();
                var reader = new StreamReader(stream, Encoding.ASCII);
                // The lambda captures the stream variable itself, so once STARTTLS reassigns it,
                // later replies go out encrypted.
                Action<string> reply = text => { byte[] b = Encoding.ASCII.GetBytes(text + "\r\n"); stream.Write(b, 0, b.Length); stream.Flush(); };
                string message = null, line;
                reply("220 localhost ESMTP");
                while ((line = reader.ReadLine()) != null)
                {
                    string verb = line.Split(' ')[0].ToUpperInvariant();
                    // Before TLS the multiline reply advertises STARTTLS. Inside TLS a plain 250
                    // does not offer it again.
                    if (verb == "EHLO") reply(stream is SslStream ? "250 localhost" : "250-localhost\r\n250 STARTTLS");
                    else if (verb == "STARTTLS")
                    {
                        reply("220 ready");
                        // The SslStream wraps the plain network stream, and the server
                        // authenticates with the given certificate.
                        var ssl = new SslStream(stream);
                        ssl.AuthenticateAsServer(certificate);
                        stream = ssl;
                        // A new reader is needed because the old one read and buffered the plain
                        // stream.
                        reader = new StreamReader(stream, Encoding.ASCII);
                    }
                    else if (verb == "DATA")
                    {
                        reply("354 go on");
                        var data = new StringBuilder();
                        while ((line = reader.ReadLine()) != null && line != ".") data.AppendLine(line);
                        message = data.ToString();
                        reply("250 queued");
                    }
                    else if (verb == "QUIT") { reply("221 bye"); break; }
                    else reply("250 OK");
                }
                // The result is null when the client quit without sending DATA.
                return message;
            }
        }

        public void Dispose()
        {
            listener.Stop();
        }
    }

    /// <summary>A loopback HTTP server answering every GET with Body, until disposed.</summary>
    public sealed class HttpFileServer : IDisposable
    {
        private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);

        public HttpFileServer()
        {
            listener.Start();
            // The address ends in a slash, so callers append file names to it.
            Address = "http://127.0.0.1:" + ((IPEndPoint)listener.LocalEndpoint).Port + "/";
            Task.Run(() => Serve());
        }

        public string Address { get; private set; }

        public string Body { get; set; }

        private void Serve()
        {
            try
            {
                // Connections are served one at a time. Stopping the listener makes
                // AcceptTcpClient throw, the exception is caught, and the task ends.
                while (true)
                    using (TcpClient client = listener.AcceptTcpClient())
                    {
                        var stream = client.GetStream();
                        var reader = new StreamReader(stream);
                        // Request headers are read up to the blank line and ignored, so every
                        // method and path gets the same Body.
                        while (!string.IsNullOrEmpty(reader.ReadLine())) { }
                        // Body is read at each request, so a test can change the answer between
                        // requests.
                        byte[] body = Encoding.ASCII.GetBytes(Body);
                        // HTTP/1.0 with Content-Length and Connection: close. The client is then
                        // disposed, ending the response.
                        byte[] head = Encoding.ASCII.GetBytes("HTTP/1.0 200 OK\r\nContent-Length: " + body.Length + "\r\nConnection: close\r\n\r\n");
                        stream.Write(head, 0, head.Length);
                        stream.Write(body, 0, body.Length);
                    }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }

        public void Dispose()
        {
            listener.Stop();
        }
    }

    /// <summary>Answers each message box that shows while it lives, as a user would, and keeps their texts.</summary>
    public sealed class MessageBoxes : IDisposable
    {
        /// <summary>
        /// A WinForms timer ticks through the UI message loop, so it also fires while a modal
        /// message box runs its own loop.
        /// </summary>
        private readonly Timer timer = new Timer { Interval = 50 };

        public MessageBoxes(DialogResult answer)
        {
            Texts = new List<string>();
            timer.Tick += (s, e) =>
            {
                // ToList takes a copy first, because closing a box alters Application.OpenForms
                // during the loop. Boxes are matched by type name and read by reflection.
                foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm").ToList())
                {
                    Texts.Add((string)box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(box));
                    // Setting DialogResult closes the modal box with the chosen answer. Texts
                    // keeps the boxes in the order they were seen.
                    box.DialogResult = answer;
                }
            };
            timer.Start();
        }

        public List<string> Texts { get; private set; }

        public void Dispose()
        {
            timer.Dispose();
        }
    }
}
