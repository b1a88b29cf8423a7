using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Mail;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using ValreRa.LanraTra.Mime;
using ValreRa.NetzFrame.Notification;
using Xunit;

namespace ValreRa.Tests
{
    /// <summary>
    /// Stand-in for an SMTP server, on loopback at a free port: it takes one session, answers each
    /// command as a mail server does and keeps the commands and the message that the client sent.
    /// </summary>
    internal sealed class SmtpStandIn : IDisposable
    {
        private readonly TcpListener mListener = new TcpListener(IPAddress.Loopback, 0);
        private readonly Thread mThread;
        public readonly List<string> Commands = new List<string>();
        public string Message = "";

        public SmtpStandIn()
        {
            mListener.Start();
            mThread = new Thread(Serve) { IsBackground = true };
            mThread.Start();
        }

        public int Port => ((IPEndPoint)mListener.LocalEndpoint).Port;

        private void Serve()
        {
            TcpClient accepted;
            // A test that fails before sending stops the listener while it waits: no session.
            try { accepted = mListener.AcceptTcpClient(); } catch (SocketException) { return; }
            using (TcpClient client = accepted)
            {
                var reader = new StreamReader(client.GetStream());
                var writer = new StreamWriter(client.GetStream()) { AutoFlush = true, NewLine = "\r\n" };
                writer.WriteLine("220 localhost ready");
                StringBuilder data = null;
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    if (data != null)
                    {
                        if (line != ".") { data.AppendLine(line); continue; }
                        Message = data.ToString();
                        data = null;
                        writer.WriteLine("250 queued");
                        continue;
                    }
                    Commands.Add(line);
                    string verb = line.Split(' ')[0].ToUpperInvariant();
                    if (verb == "DATA") { data = new StringBuilder(); writer.WriteLine("354 end with <CRLF>.<CRLF>"); }
                    else if (verb == "QUIT") { writer.WriteLine("221 bye"); break; }
                    else if (verb == "EHLO") writer.WriteLine("250-localhost\r\n250 AUTH PLAIN");
                    else if (verb == "AUTH") writer.WriteLine("235 accepted");
                    else writer.WriteLine("250 ok");
                }
            }
        }

        /// <summary>Waits until the session has ended.</summary>
        public void Wait() => mThread.Join(10000);

        public void Dispose() => mListener.Stop();
    }

    public class NotificationTests
    {
        /// <summary>
        /// Email2 sends each message of a logon through that logon's SMTP server, with its
        /// copies and attachments (typed by 045's MIME lookup), and reports each one sent.
        /// </summary>
        [Fact]
        public void Email2SendsTheMessagesOfALogonOverSmtp()
        {
            string folder = Path.Combine(Path.GetTempPath(), "valrera-mail2") + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(folder);
            File.WriteAllText(folder + "prices.pdf", "%PDF-1.4 prices");
            // Email2 reads its attachments folder from the options of the store that its desk opened.
            System.Environment.SetEnvironmentVariable("SystemDrive", Path.Combine(Path.GetTempPath(), "ValreRa.Tests.Drive"));
            ValreRa.NetzFrame.Desk.Controls.Store.Open("SpekTor1.0.0.0");
            using (var smtp = new SmtpStandIn())
            {
                var message = new EmailMessage("user@mail.example", "desk@mail.example") { Subject = "Prices", Body = "The list is attached.", Priority = MailPriority.High, Uid = 7 };
                message.CCs = new[] { "office@mail.example" };
                message.Attachmentz.Add(new EmailMessage.Attachment(folder + "prices.pdf", "prices.pdf"));
                message.Logonn.AddServer(EmailMessage.Logon.ServerType.Smtp, "127.0.0.1", smtp.Port, false).AddCredentials("desk", "secret", false);
                var messages = new EmailServerMessages();
                messages.Add(message.Logonn.Key, message);
                var sent = new List<long>();
                var email2 = new Email2(fileFolder: folder);
                email2.Sent += uid => sent.Add(uid);

                email2.Send(messages);
                smtp.Wait();

                Assert.Equal(new long[] { 7 }, sent);
                Assert.Contains("AUTH PLAIN " + Convert.ToBase64String(Encoding.UTF8.GetBytes("\0desk\0secret")), smtp.Commands);
                Assert.Contains(smtp.Commands, c => c.StartsWith("RCPT TO:") && c.Contains("<office@mail.example>"));
                Assert.Contains("Subject: Prices", smtp.Message);
                Assert.Contains("application/pdf; name=prices.pdf", smtp.Message);
                // The sent attachment's file is free again: it can be written over.
                File.WriteAllText(folder + "prices.pdf", "%PDF-1.4 new prices");
            }
        }

        [Fact]
        public void ContentTypeFollowsTheSuffixOfTheFile()
        {
            Assert.Equal("application/pdf", Content.Type(@"C:\Docs\prices.pdf").MediaType);
            Assert.Equal("text/html", Content.Type("notice.html").MediaType);
            Assert.Equal("application/octet-stream", Content.Type("README").MediaType);
        }
    }
}
