/*
 * Sends outgoing email over SMTP and collects incoming email over IMAP. Sending takes a collection
 * grouped by logon key and opens one SmtpClient per group from the first message's logon. Each
 * EmailMessage becomes a MailMessage with attachments, CC, BCC and delivery flags, and Sent is
 * raised with the message Uid after each send. Receiving logs on to an IMAP server and fetches
 * every message in the default folder. Fetch callbacks build one EmailMessage per message through
 * a shared current-message field, a raw RFC 822 buffer and a server-message collection. Each
 * gathered message then goes to the Publish subscribers, which can ask for it to be deleted from
 * the server.
 */
namespace ValreRa.NetzFrame.Notification
{
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Net.Mail;
    using Desk.Controls;
    using LanraTra.Desk.Controls;
    using Exceptions;
    using Extensions;
    using LumiSoft.Net;
    using LumiSoft.Net.IMAP;
    using LumiSoft.Net.IMAP.Client;
    using LumiSoft.Net.Mail;
    using LumiSoft.Net.MIME;
    using Security.Encryption;
    using Syztem;
    using Data;
    using Data.@base;
    using Data.@base.Objects;
    using Data.HardDrive;



    /// <summary>
    ///     Sends and receives email.
    /// </summary>
    /// <remarks>
    ///     Inbound emails are processed through the published event.
    /// </remarks>
    [Serializable]
    [CLSCompliant(false)]
    public class Email2 : IDisposable
    {
        /// <summary>
        /// Direction selector with values for sending, receiving or both.
        /// </summary>
        private enum Flow
        {
            Send,
            Receive,
            All
        }

        private const Flow TestFlow = Flow.All;
        /// <summary>
        /// Mailbox selected on the IMAP server before fetching; it is readonly, so only a
        /// constructor sets it.
        /// </summary>
        private readonly string mstrDefaultFolder;
        /// <summary>
        /// Static, so every instance shares it. The first constructor that finds it empty resolves
        /// it through GetConfig, and later instances reuse that path whatever fileFolder they pass.
        /// Received attachments are saved under this folder.
        /// </summary>
        private static string mstrFileFolder = "";

        /// <summary>
        /// Backing delegates for Publish and Sent. They are invoked directly when the events are
        /// raised, so a null value means no subscribers.
        /// </summary>
        private PublishEmailHandler mobjPublishHandler;
        private SentEmailHandler mobjSentHandler;

        /// <summary>
        ///     Occurs when an email is received.
        /// </summary>
        /// <param name="emailmessage">Class EmailMessage.</param>
        /// <param name="okDeleteFromImapServer">Yes or no indicator to delete email from the server.</param>
        /// <remarks>This is useful to handle the publishing for all mail accounts.
        /// The implications for having false is that as emails are received they will over time stack up on the server.
        /// In addition you will receive duplicate emails in your inbox for N number of emails based on the number of sends.</remarks>
        public delegate void PublishEmailHandler(EmailMessage emailmessage, out bool okDeleteFromImapServer);

        /// <summary>Event is raised when an email has been received.</summary>
        public event PublishEmailHandler Publish
        {
            // Adds a subscriber without a lock. It combines onto a snapshot and stores the result
            // with CompareExchange, and retries if another thread changed the field in between, so
            // concurrent subscriptions are not lost. For example, if this thread reads null and
            // another thread stores handler X before the exchange, the exchange returns X instead
            // of null, so the loop runs again and combines onto X.
            add
            {
                PublishEmailHandler lobjHandler = mobjPublishHandler;
                PublishEmailHandler lobjI;
                do
                {
                    lobjI = lobjHandler;
                    PublishEmailHandler lobjSnapshot = (PublishEmailHandler)System.Delegate.Combine(lobjI, value);
                    lobjHandler = System.Threading.Interlocked.CompareExchange(ref mobjPublishHandler, lobjSnapshot, lobjI);
                } while (lobjHandler != lobjI);
            }
            // Same compare-and-swap loop as add, but with Delegate.Remove. Removing a handler that
            // was never added leaves the delegate unchanged, so the exchange succeeds on the first
            // pass.
            remove
            {
                PublishEmailHandler lobjHandler = mobjPublishHandler;
                PublishEmailHandler lobjI;
                do
                {
                    lobjI = lobjHandler;
                    PublishEmailHandler lobjSnapshot = (PublishEmailHandler)System.Delegate.Remove(lobjI, value);
                    lobjHandler = System.Threading.Interlocked.CompareExchange(ref mobjPublishHandler, lobjSnapshot, lobjI);
                } while (lobjHandler != lobjI);
            }
        }

        /// <summary>
        ///     Occurs when SmtpClient has send an email.
        /// </summary>
        /// <param name="rowId">The ID of the row in the database.</param>
        public delegate void SentEmailHandler(long rowId);

        /// <summary>Event is raised when an email has been sent.</summary>
        public event SentEmailHandler Sent
        {
            // Lock-free add for Sent, following the same retry-on-change pattern as Publish.
            add
            {
                SentEmailHandler lobjHandler = mobjSentHandler;
                SentEmailHandler lobjI;
                do
                {
                    lobjI = lobjHandler;
                    SentEmailHandler lobjSnapshot = (SentEmailHandler)System.Delegate.Combine(lobjI, value);
                    lobjHandler = System.Threading.Interlocked.CompareExchange(ref mobjSentHandler, lobjSnapshot, lobjI);
                } while (lobjHandler != lobjI);
            }
            // Lock-free remove for Sent; it retries whenever another thread replaced the delegate
            // between the read and the exchange.
            remove
            {
                SentEmailHandler lobjHandler = mobjSentHandler;
                SentEmailHandler lobjI;
                do
                {
                    lobjI = lobjHandler;
                    SentEmailHandler lobjSnapshot = (SentEmailHandler)System.Delegate.Remove(lobjI, value);
                    lobjHandler = System.Threading.Interlocked.CompareExchange(ref mobjSentHandler, lobjSnapshot, lobjI);
                } while (lobjHandler != lobjI);
            }
        }

        #region PRIVATE

        /// <summary>
        /// Received messages grouped by logon key. Each Receive call creates it anew, the fetch
        /// callbacks fill it, and publishing clears it.
        /// </summary>
        private EmailServerMessages mcolEsm;
        /// <summary>
        /// Message being assembled during an IMAP fetch. Every data callback writes into it, so
        /// FetchHandler_NextMessage must create it before they run.
        /// </summary>
        private EmailMessage mobjEmailMessage;
        /// <summary>
        /// Port and SSL flag chosen in Receive, kept so each new fetched message gets the same
        /// logon settings.
        /// </summary>
        private int mintServerPort;
        private bool mbooEnableSsL;

        /// <summary>
        /// Direction of the last operation. Receive sets Imap, and FetchHandler_NextMessage stamps
        /// that type into each fetched message's logon.
        /// </summary>
        private EmailMessage.Logon.ServerType menuServerType = EmailMessage.Logon.ServerType.None;
        /// <summary>
        /// Server name and credentials saved by Receive for the same stamping. The password is kept
        /// in the form it was passed in.
        /// </summary>
        private string mstrServer = string.Empty;
        private string mstrUserName = string.Empty;
        private string mstrPassword = string.Empty;
        /// <summary>
        /// Buffer that receives each message's raw RFC 822 data. It is emptied at each new message
        /// and disposed with the instance.
        /// </summary>
        private readonly MemoryStream mobjEmailStream = new MemoryStream();

        /// <summary>
        /// Private parameterless construction sets only the mailbox name and leaves the shared
        /// attachment folder unresolved.
        /// </summary>
        private Email2()
        {
            mstrDefaultFolder = "INBOX";
        }

        /// <summary>Initializes a new instance of the <see cref="Email2" /> class.</summary>
        /// <param name="defaultFolder">
        /// The optional default folder used for storing emails on the email server.
        /// <para>e.g. INBOX is also the default value.</para>
        /// </param>
        /// <param name="fileFolder">
        /// The optional default folder used for storing the physical copies of all attachments for all emails.
        /// If not specified the execution path will be used.
        /// </param>
        public Email2(string defaultFolder = "INBOX",
                      string fileFolder = "Emails")
        {
            // Folder resolution runs only while the shared static path is still empty, so only the
            // first instance's fileFolder argument can take effect.
            mstrDefaultFolder = defaultFolder;
            if (mstrFileFolder == "") GetConfig(ref mstrFileFolder, ref fileFolder);
        }

        /// <summary>Gets the configuration.</summary>
        /// <param name="cFileFolder">The c file folder.</param>
        /// <param name="fileFolder">The file folder.</param>
        /// <exception cref="T:System.ArgumentNullException">
        /// cFileFolder
        /// or
        /// fileFolder
        /// </exception>
        private static void GetConfig(ref string cFileFolder,
                                      ref string fileFolder)
        {
            // Both references must be non-null even though the first is overwritten below.
            if (cFileFolder == null) throw new ArgumentNullException("cFileFolder");
            if (fileFolder == null) throw new ArgumentNullException("fileFolder");

            // A configured attachments folder takes precedence. Otherwise fileFolder is joined to
            // the local base location by plain string concatenation, so any path separator must
            // already end the base.
            cFileFolder = Config.EmailAttachmentsFolder;
            if (string.IsNullOrEmpty(cFileFolder))
            {
                cFileFolder = Local.NetzFolderLocation + fileFolder;
            }
            // Creates the folder when it is missing, so later attachment writes have a target.
            if (!new Folder().Exists(cFileFolder)) new Folder().Create(cFileFolder);
        }

        /// <summary>
        /// Opens the store first, then runs the send scenario and the receive scenario in that
        /// order.
        /// </summary>
        private void Test()
        {
            Store.Open("SpekTor1.0.0.0");
            TestSend();
            TestReceive();
        }

        /// <summary>
        /// Builds three messages that share one SMTP server setup, groups them by logon key, and
        /// sends them through a new instance.
        /// </summary>
        private static void TestSend()
        {
            var lcolEsm = new EmailServerMessages();

            // Create a new message:
            var lobjEmailMessage1 = new EmailMessage("sandbox@mail.example", "testFrom1@local.example")
            {
                OperationStattus = EmailMessage.OperationStatus.Start,
                Subject = "Test1",
                Body = "This is test #1",
                Priority = MailPriority.High
            };
            lobjEmailMessage1.Attachmentz.Add(new EmailMessage.Attachment(@"E:\TestDoc.txt", "TestDoc.txt"));
            lobjEmailMessage1.Attachmentz.Add(new EmailMessage.Attachment(@"E:\TestDoc2.txt", "TestDoc2.txt"));

            // Set SMTP server logon info:
            lobjEmailMessage1.Logonn.AddServer(EmailMessage.Logon.ServerType.Smtp, "smtp.gmail.com", 587, true)
                            .AddCredentials("smtp-sender@mail.example", "<encrypted-smtp-password>", encrypted: true);
            var lobjKey = lobjEmailMessage1.Logonn.Key;

            // Create a new message:
            var lobjEmailMessage2 = new EmailMessage("sandbox@mail.example", "testFrom2@local.example")
            {
                OperationStattus = EmailMessage.OperationStatus.Start,
                Subject = "Test2",
                Body = "This is test #2",
                Priority = MailPriority.Normal
            };
            lobjEmailMessage2.Attachmentz.Add(new EmailMessage.Attachment(@"E:\TestDoc.txt", "TestDoc.txt"));

            // Set SMTP server logon info:
            lobjEmailMessage2.Logonn.AddServer(EmailMessage.Logon.ServerType.Smtp, "smtp.gmail.com", 587, true)
                            .AddCredentials("smtp-sender@mail.example", "<encrypted-smtp-password>", encrypted: true);
            lobjKey = lobjEmailMessage1.Logonn.Key;

            var lobjEmailMessage3 = new EmailMessage("sandbox@mail.example", "testFrom3@local.example")
            {
                OperationStattus = EmailMessage.OperationStatus.Start,
                Subject = "Test3",
                Body = "This is test #3",
                Priority = MailPriority.Low
            };
            lobjEmailMessage3.Attachmentz.Add(new EmailMessage.Attachment(@"E:\TestDoc2.txt", "TestDoc2.txt"));

            // Set SMTP server logon info:
            lobjEmailMessage3.Logonn.AddServer(EmailMessage.Logon.ServerType.Smtp, "smtp.gmail.com", 587, true)
                            .AddCredentials("sandbox@mail.example", "<encrypted-sandbox-password>",
                                            encrypted: true);
            lobjKey = lobjEmailMessage1.Logonn.Key;

            // Messages are added under their logon key, so messages with the same logon land in
            // one list, which Send serves with a single SmtpClient.
            lcolEsm.Add(lobjEmailMessage1.Logonn.Key, lobjEmailMessage1);
            lcolEsm.Add(lobjEmailMessage2.Logonn.Key, lobjEmailMessage2);
            lcolEsm.Add(lobjEmailMessage3.Logonn.Key, lobjEmailMessage3);

            var lobjEmail2 = new Email2(Local.NetzFolderLocation, "INBOX");
            lobjEmail2.Send(lcolEsm);
        }

        /// <summary>
        /// Subscribes a handler that stores each message, then fetches, publishes and deletes
        /// everything in the mailbox, with the password marked as encrypted.
        /// </summary>
        private void TestReceive()
        {
            /* imap settings
             * server = imap.gmail.com
             * port   = 993
             */

            var lobjEmail2 = new Email2(fileFolder: Local.NetzFolderLocation);
            lobjEmail2.Publish += TestReceiveEmail2Publish;
            lobjEmail2.Receive("imap.gmail.com", true, "sandbox@mail.example", "<encrypted-sandbox-password>", true, true, true, true);
        }

        /// <summary>
        /// Sample Publish handler: it stores the message and answers true, so the message is
        /// removed from the server.
        /// </summary>
        private void TestReceiveEmail2Publish(EmailMessage emailmessage, out bool okDeleteFromImapServer)
        {
            Debug.WriteLine("Test receive email2 publish event being handled.");
            PublishEmail(ref emailmessage);
            okDeleteFromImapServer = true;  //Otherwise you will receive the same emails too many times.
        }

        #region TEST DATA
        /// <summary>
        /// Only parses a semicolon-separated contact list through EmailMessage.Eaf and discards the
        /// result.
        /// </summary>
        private static void Test2()
        {
            var lstrContacts = EmailMessage.Eaf("Alex and Jo Sample <alex.sample@mail.example>;Robin Tester <robin.tester@mail.example>;" +
                                                "Kim Tester <kim.tester@mail.example>;Lee Demo <lee.demo@mail.example>;" +
                                                "Pat Sample <pat.sample@mail.example>;Chris Sample <chris.sample@mail.example>;" +
                                                "Dana Sample <dana.sample@mail.example>;casey.demo@mail.example;Jamie Example <jamie.example@mail.example>");
        }
        #endregion

        /// <summary>Stores the email2 record in the database and saves any attachment instances on the local drive.</summary>
        /// <param name="emailmessage">The email2 item to be stored.</param>
        /// <returns>A Boolean value.</returns>
        public bool PublishEmail(ref EmailMessage emailmessage)
        {
            {
                // Converts the message to the CRUD interface and runs its insert on the lazily
                // created server. C# evaluates the SqlServer property before the argument, so
                // mobjSqlServer is already set when Insert receives it.
                IMssqlcrud lobjEntity = C.Typ<IMssqlcrud>(emailmessage);
                SqlServer.Execute(lobjEntity.Insert(mobjSqlServer));
            }

            // Stored procedure results are checked before any attachment is written. A reported
            // error throws AppException, so files are written only after a successful insert.
            if (!CheckSprocReturn()) return false;

            // The method's result is whatever the attachment collection's file write returns.
            return emailmessage.Attachmentz.WriteToFile();
        }

        #region DATA

        private IMssqlServer mobjSqlServer;

        /// <summary>
        /// Creates the server on first use from DbCc.Val() and caches it in the field. ServerCast
        /// and the insert both depend on this field.
        /// </summary>
        private IMssqlServer SqlServer
        {
            get
            {
                return mobjSqlServer ?? (mobjSqlServer = new Server(DbCc.Val()));
            }
        }

        /// <summary>
        /// Reads the outputs and return value of the last command run on the cached server, so it
        /// must follow an Execute. It throws AppException when the procedure flagged an error or
        /// returned a negative code, and otherwise returns true.
        /// </summary>
        private bool CheckSprocReturn()
        {
            SprocOutputs lcolSprocOutputs = ServerCast().Outputs;

            string lstrErrorMessage;
            if (SprocHasError(ref lcolSprocOutputs, out lstrErrorMessage))
                throw new AppException("Stored procedure returned reported Error:" + lstrErrorMessage);

            // Negative return values count as failure and zero or positive values pass; for
            // example, -1 throws with the text "error code -1".
            var lintSprocReturnValue = (int)ServerCast().Returned;
            if (lintSprocReturnValue < 0) throw new AppException("Stored procedure returned error code " + lintSprocReturnValue.ToString(CultureInfo.InvariantCulture));

            return true;
        }

        private static bool SprocHasError(ref SprocOutputs sprocOuts, out string errorMessage)
        {
            if ((bool)sprocOuts["@HasError"])
            {
                errorMessage = (string)sprocOuts["@ErrorMessage"];
                Debug.WriteLine("Stored procedure error message: " + errorMessage);

                return true;
            }
            errorMessage = null;
            Debug.WriteLine("Stored procedure error message: None.");

            return false;
        }

        /// <summary>
        /// Downcast to the concrete Server to reach Outputs and Returned. It yields null if no
        /// server has been created yet, and throws InvalidCastException if the field holds another
        /// IMssqlServer implementation.
        /// </summary>
        private Server ServerCast()
        {
            return (Server)mobjSqlServer;
        }

        #endregion

        /// <summary>Initiates send processing for a collection of email messages.</summary>
        /// <param name="serverMessages">A collection of EmailMessages indexed by each unique mail server.</param>
        /// <remarks>The collection of email messages is grouped by mail server for efficient SmtpClient use.</remarks>
        public void Send(EmailServerMessages serverMessages)
        {
            // Marks this instance as doing SMTP work before any group is processed.
            menuServerType = EmailMessage.Logon.ServerType.Smtp;

            // Each key yields one message list, and each list is sent with its own SMTP client.
            foreach (List<EmailMessage> lobjList in serverMessages.GetKeys().Select(serverMessages.GetList))
            {
                Send(lobjList);
            }
        }

        /// <summary>
        /// Sends one server group. The client is built from the first message's logon and reused
        /// for the rest, so every message in the list is expected to share that server and those
        /// credentials.
        /// </summary>
        private void Send(IReadOnlyList<EmailMessage> emailMessageList)
        {
            menuServerType = EmailMessage.Logon.ServerType.Smtp;

            SmtpClient lobjSmtpClient = null;
            for (var i = 0; i < emailMessageList.Count; i++)
            {
                EmailMessage lobjEmailMessage = emailMessageList[i];
                lobjEmailMessage.OperationStattus = EmailMessage.OperationStatus.Start;

                // Only the first message opens the client. An empty list sends nothing, and
                // LogoffSmtp then receives null.
                if (0 == i)
                {
                    LogonSmtp(out lobjSmtpClient, lobjEmailMessage.Logonn);
                }

                MailMessage lobjMailMessage;
                // Builds the MailMessage here, before the try block, so the finally block can
                // dispose it.
                Send(out lobjMailMessage, ref lobjEmailMessage);

                try
                {
                    // Sent is raised only after SmtpClient.Send returns, so subscribers get the
                    // Uid of each delivered message. Only AppException is rewrapped below; other
                    // exceptions pass through unchanged after the finally block runs.
                    if (lobjSmtpClient != null) lobjSmtpClient.Send(lobjMailMessage);
                    if (mobjSentHandler != null) mobjSentHandler(lobjEmailMessage.Uid);
                }
                catch (AppException exception)
                {
                    Debug.WriteLine("Error: " + exception.Message);
                    throw new AppException("Email send error: " + exception.Message);
                }
                finally
                {
                    // Runs after every attempt, successful or not, so each message's attachment
                    // streams are released before the next message is built.
                    if (lobjMailMessage != null)
                    {
                        // Mono's MailMessage.Dispose leaves the attachments' files open.
                        lobjMailMessage.Attachments.Dispose();
                        lobjMailMessage.Dispose();
                    }
                }
            }

            // Disposed once after the loop, when the whole group has been sent.
            LogoffSmtp(ref lobjSmtpClient);
        }

        /// <summary>
        /// Takes the server, credentials, port and SSL flag from the logon.
        /// </summary>
        private static void LogonSmtp(out SmtpClient smtpClient, EmailMessage.Logon logon)
        {
            LogonSmtp(out smtpClient, logon.Server, logon.Security.Credentials, logon.ServerPort, logon.EnableSsL);
        }

        private static void LogonSmtp(out SmtpClient smtpClient, string smtpServer, ICredentialsByHost netCredential,
            int smtpServerPort = 587, bool enableSsL = true)
        {
            // Network delivery with the given credentials. Port 587 and SSL are defaults that
            // apply only when a caller omits those arguments.
            smtpClient = new SmtpClient(smtpServer, smtpServerPort)
            {
                DeliveryMethod = SmtpDeliveryMethod.Network,
                EnableSsl = enableSsL,
                Credentials = netCredential
            };
        }

        /// <summary>
        /// Takes the client by ref and disposes it only when one was created.
        /// </summary>
        private static void LogoffSmtp(ref SmtpClient smtpClient)
        {
            if (smtpClient != null) smtpClient.Dispose();
        }

        /// <summary>
        /// Copies sender, recipient, subject, body, priority and the HTML flag, then hands the
        /// list-valued parts to the overload below.
        /// </summary>
        private static void Send(out MailMessage mailMessage, ref EmailMessage emailMessage)
        {
            mailMessage = new MailMessage(emailMessage.AddressFrom, emailMessage.AddressTo)
            {
                Subject = emailMessage.Subject,
                Body = emailMessage.Body,
                Priority = emailMessage.Priority,
                IsBodyHtml = emailMessage.IsBodyHtml
            };

            Send(ref mailMessage,
                 emailMessage.Attachmentz,
                 emailMessage.CCs,
                 emailMessage.BcCs,
                 emailMessage.DeliveryNotificationOptionz);
        }

        /// <summary>
        /// Any of the four collections may be null and is then skipped.
        /// </summary>
        private static void Send(ref MailMessage mailMessage,
                                 IEnumerable<EmailMessage.Attachment> attachments,
                                 IEnumerable<string> cCs,
                                 IEnumerable<string> bcCs,
                                 IEnumerable<DeliveryNotificationOptions> deliveryNotificatioNOptions)
        {
            if (attachments != null)
            {
                Attachment lobjAttachment;
                foreach (EmailMessage.Attachment attachment in attachments)
                {
                    // Attachment opens the file by path with the message's MIME type. The file
                    // stays open until the sending loop disposes the MailMessage attachments.
                    lobjAttachment = new Attachment(attachment.PathFileName, attachment.MimeContentType);
                    Debug.WriteLine("Content disposition: " + lobjAttachment.ContentDisposition);
                    Debug.WriteLine("File creation time: " + System.IO.File.GetCreationTime(attachment.PathFileName).ToString(CultureInfo.InvariantCulture));
                    mailMessage.Attachments.Add(lobjAttachment);
                }
            }

            if (bcCs != null)
            {
                MailAddress lobjCc;
                foreach (string address in bcCs)
                {
                    // MailAddress parses each entry and throws FormatException for a malformed
                    // address, which stops the building of this message.
                    lobjCc = new MailAddress(address);
                    mailMessage.Bcc.Add(lobjCc);
                }
            }

            if (cCs != null)
            {
                MailAddress lobjCc;
                foreach (string address in cCs)
                {
                    // CC entries are parsed the same way as BCC entries above.
                    lobjCc = new MailAddress(address);
                    mailMessage.CC.Add(lobjCc);
                }
            }

            if (deliveryNotificatioNOptions != null)
            {
                foreach (DeliveryNotificationOptions deliveryNotificationOptions in deliveryNotificatioNOptions)
                {
                    // The options are flags and are OR-combined; for example, OnSuccess and
                    // OnFailure together request both notices.
                    mailMessage.DeliveryNotificationOptions |= deliveryNotificationOptions;
                }
            }
        }

        /// <summary>Initiates receive processing for an email server.</summary>
        /// <param name="imapServer">The server name.  E.g. imap.gmail.com</param>
        /// <param name="useSsL"> if set to <c>true</c> [use ssL].</param>
        /// <param name="userName">The user's email name for logon.</param>
        /// <param name="password">The password used for logon.</param>
        /// <param name="passwordIsEncrypted">if set to <c>true</c> [password is encrypted].</param>
        /// <param name="publish">If set to <c>true</c> publishing will be attempted.</param>
        /// <param name="publishAsTestData">if set to <c>true</c> [publish as test data].</param>
        /// <param name="deleteAfterPublish">if set to <c>true</c> [delete after publish].</param>
        public void Receive(string imapServer, bool useSsL, string userName, string password, bool passwordIsEncrypted, bool publish = false, bool publishAsTestData = false, bool deleteAfterPublish = false)
        {
            // Saves the connection settings so every fetched message can carry them in its logon.
            menuServerType = EmailMessage.Logon.ServerType.Imap;
            mstrServer = imapServer;
            mbooEnableSsL = useSsL;
            mstrUserName = userName;
            mstrPassword = password;

            // A fresh collection for each call, so messages gathered by an earlier Receive are not
            // published again.
            mcolEsm = new EmailServerMessages();

            var lobjImapClient = new IMAP_Client();
            // Expunge notifications are only logged.
            lobjImapClient.MessageExpunged += LobjImapClientMessageExpunged;

            // SSL selects the implicit-TLS IMAP port and a plain connection selects the standard
            // IMAP port. The chosen port is saved for the message logons.
            if (useSsL)
            {
                lobjImapClient.Connect(imapServer, WellKnownPorts.IMAP4_SSL, true);
                mintServerPort = WellKnownPorts.IMAP4_SSL;
            }
            else
            {
                lobjImapClient.Connect(imapServer, WellKnownPorts.IMAP4, false);
                mintServerPort = WellKnownPorts.IMAP4;
            }

            // An encrypted password is decrypted only for the login. mstrPassword keeps the form
            // it was passed in, and that form goes into each message's credentials.
            lobjImapClient.Login(userName, passwordIsEncrypted ? AlgorithmForText.Decrypt(password) : password);
            // Fetch and deletion both act on this selected folder.
            lobjImapClient.SelectFolder(mstrDefaultFolder);

            IMAP_Fetch_DataItem[] lobjImapFetchItems;
            IMAP_Client_FetchHandler lobjFetchHandler;
            BuildFetcher(out lobjImapFetchItems, out lobjFetchHandler);

            FetchMail(ref lobjImapClient, ref lobjImapFetchItems, ref lobjFetchHandler);

            // Publishing happens while the connection is still open, because deletions go through
            // the same client.
            if (publish) PublishEmail(ref lobjImapClient, publishAsTestData, deleteAfterPublish);

            lobjImapClient.Dispose();
        }

        #region PROCESS MAIL

        /// <summary>
        /// Fetches every message in the folder. Each time a new message starts, the handler
        /// callbacks push the previous message into mcolEsm and begin filling a fresh
        /// mobjEmailMessage.
        /// </summary>
        private void FetchMail(ref IMAP_Client imapClient,
                               ref IMAP_Fetch_DataItem[] fetchDataItems,
                               ref IMAP_Client_FetchHandler fetchHandler)
        {
            // Fetch all messages.
            var lobjImapSequenceSet = new IMAP_SequenceSet();
            // "1:*" is the range from the first message to the last; in a mailbox of 5 messages it
            // covers 1 through 5. Passing false to Fetch treats the range as sequence numbers
            // rather than UIDs.
            lobjImapSequenceSet.Parse("1:*");

            try
            {
                imapClient.Fetch(false, lobjImapSequenceSet, fetchDataItems, fetchHandler);

                #region BUG: last email if not finalized.

                // A message moves into the collection only when the next one starts, so the final
                // message is still pending after Fetch returns and is added here. An empty mailbox
                // leaves nothing pending.
                if (mobjEmailMessage != null)
                {
                    mcolEsm.Add(mobjEmailMessage.Logonn.Key, mobjEmailMessage);
                }

                #endregion
            }
            catch (AppException exception)
            {
                // Only AppException is logged here before being rethrown; other exceptions
                // propagate without logging.
                Debug.WriteLine("Error : " + exception.Message);
                throw;
            }
        }

        private void BuildFetcher(out IMAP_Fetch_DataItem[] fetchDataItems,
                                  out IMAP_Client_FetchHandler fetchHandler)
        {
            // Twelve data items, one per slot. The handler below subscribes to the matching
            // callbacks, so each returned item arrives in its own event.
            fetchDataItems = new IMAP_Fetch_DataItem[12];
            fetchDataItems[0] = new IMAP_Fetch_DataItem_Envelope();
            fetchDataItems[1] = new IMAP_Fetch_DataItem_Flags();
            fetchDataItems[2] = new IMAP_Fetch_DataItem_InternalDate();
            fetchDataItems[3] = new IMAP_Fetch_DataItem_Uid();
            fetchDataItems[4] = new IMAP_Fetch_DataItem_Body();
            fetchDataItems[5] = new IMAP_Fetch_DataItem_BodyPeek();
            fetchDataItems[6] = new IMAP_Fetch_DataItem_Rfc822();
            fetchDataItems[7] = new IMAP_Fetch_DataItem_Rfc822Header();
            fetchDataItems[8] = new IMAP_Fetch_DataItem_Rfc822Size();
            fetchDataItems[9] = new IMAP_Fetch_DataItem_Rfc822Text();
            fetchDataItems[10] = new IMAP_Fetch_DataItem_X_GM_MSGID();
            fetchDataItems[11] = new IMAP_Fetch_DataItem_X_GM_THRID();

            // Create fetch handler.
            fetchHandler = new IMAP_Client_FetchHandler();
            // NextMessage must be subscribed, because it creates the message object that every
            // other data callback writes into.
            fetchHandler.NextMessage += FetchHandler_NextMessage;
            fetchHandler.Envelope += FetchHandler_Envelope;
            fetchHandler.Flags += FetchHandler_Flags;
            fetchHandler.InternalDate += FetchHandler_InternalDate;
            fetchHandler.UID += FetchHandler_UID;
            fetchHandler.Body += FetchHandler_Body;
            fetchHandler.Rfc822 += FetchHandler_Rfc822;
            fetchHandler.Rfc822Header += FetchHandler_Rfc822Header;
            fetchHandler.Rfc822Size += FetchHandler_Rfc822Size;
            fetchHandler.Rfc822Text += FetchHandler_Rfc822Text;
            // X_GM_MSGID and X_GM_THRID are Gmail IMAP extension items, and their handlers only
            // log.
            fetchHandler.X_GM_MSGID += FetchHandler_X_GM_MSGID;
            fetchHandler.X_GM_THRID += FetchHandler_X_GM_THRID;
        }

        /// <summary>
        /// Flattens every list in the collection into one sequence and passes each message to the
        /// Publish subscribers. Nothing is passed when no subscriber is attached.
        /// </summary>
        private void PublishEmail(ref IMAP_Client imapClient,
                                  bool publishAsTestData = false,
                                  bool deleteAfterPublish = false)
        {
            string[] lstrEmailKeys = mcolEsm.GetKeys();
            // With nothing gathered, the method returns before touching the collection or the
            // pending message.
            if (lstrEmailKeys.Length < 1)
            {
                Debug.WriteLine("No email to publish.");
                return;
            }

            // The Where clause tests the handler field rather than the message, so it yields every
            // message when subscribers exist and none otherwise.
            foreach (EmailMessage lobjEmailMessage in lstrEmailKeys.Select(lstrKey => mcolEsm.GetList(lstrKey))
                                               .SelectMany(lcolEmailMessages => lcolEmailMessages,
                                                           (lcolEmailMessages, lobjEmailMessage) => new { lcolEmailMessages, lobjEmailMessage })
                                               .Where(e => mobjPublishHandler != null)
                                               .Select(e => e.lobjEmailMessage)
                           )
            {
                lobjEmailMessage.Tesst = publishAsTestData;
                // The subscriber's out value overwrites deleteAfterPublish before it is read, so
                // the caller's argument does not decide deletion. With several subscribers, the
                // last one invoked sets the value.
                mobjPublishHandler(lobjEmailMessage, out deleteAfterPublish);
                Debug.WriteLine("Email2 published Subject: " + lobjEmailMessage.Subject);

                // A false answer leaves the message on the server.
                if (!deleteAfterPublish) continue;  // DeleteEmailFromImapServer.

                var lobjImapSequenceSet = new IMAP_SequenceSet();
                // The fetched Uid becomes a one-item set; for example, Uid 42 gives the set "42".
                lobjImapSequenceSet.Parse(lobjEmailMessage.Uid.ToString(CultureInfo.InvariantCulture));

                DeleteEmailFromImapServer(ref imapClient, ref lobjImapSequenceSet);
            }

            // Resetting the pending message stops a later fetch on this instance from adding it
            // again at the first NextMessage.
            mcolEsm.Clear();
            mobjEmailMessage = null;
        }

        private static void DeleteEmailFromImapServer(ref IMAP_Client imapClient,
                                                      ref IMAP_SequenceSet imapSequenceSet)
        {
            // Marks the message \Deleted by UID, then expunges at once. IMAP EXPUNGE removes every
            // message in the folder flagged \Deleted, not only this one, and each deletion costs
            // its own round trips.
            imapClient.StoreMessageFlags(true, imapSequenceSet, IMAP_Flags_SetType.Add, IMAP_MessageFlags.Deleted);
            imapClient.Expunge();
        }
        #endregion // PROCESS MAIL

        #region IMAP FETCH HANDLERS.

        private static void FetchHandler_Body(object sender, IMAP_Client_Fetch_Body_EArgs e)
        {
            // Body data items are only logged; the body text comes from the RFC 822 parse instead.
            Debug.WriteLine("Body: " + e);
        }

        private static void FetchHandler_X_GM_THRID(object sender, EventArgs<ulong> e)
        {
            Debug.WriteLine("X_GM_THRID: " + e.Value.ToString(CultureInfo.InvariantCulture));
        }

        private static void FetchHandler_X_GM_MSGID(object sender, EventArgs<ulong> e)
        {
            Debug.WriteLine("X_GM_MSGID: " + e.Value);
        }

        private static void FetchHandler_Rfc822Text(object sender, EventArgs<string> e)
        {
            Debug.WriteLine("Rfc822Text: " + (null == e.Value ? string.Empty : e.Value.ToString(CultureInfo.InvariantCulture)));
        }

        private void FetchHandler_Rfc822Header(object sender, EventArgs<string> e)
        {
            Debug.WriteLine("Rfc822Header: " + e.Value);
            // Requires the message that NextMessage created; a null header value is stored as an
            // empty string.
            mobjEmailMessage.Rfc822Header = (null == e.Value ? string.Empty : e.Value.ToString(CultureInfo.InvariantCulture));
        }

        private void FetchHandler_Rfc822(object sender, IMAP_Client_Fetch_Rfc822_EArgs e)
        {
            // Sends the raw message into the shared buffer and parses it once the library reports
            // that storing is complete.
            if (e == null) return;
            e.Stream = mobjEmailStream;
            e.StoringCompleted += EStoringCompleted;
        }

        private void EStoringCompleted(object sender, EventArgs e)
        {
            Debug.WriteLine("Rfc822 Storing Completed: " + e);

            // An empty buffer means no raw data arrived for this message, so priority, body and
            // attachments are left as they are.
            if (mobjEmailStream == null || mobjEmailStream.Length <= 0) return;

            // Writing left the position at the end of the data, and parsing reads from the current
            // position, so it must return to 0.
            mobjEmailStream.Position = 0; // Reset the position.
            Mail_Message lobjEmailMailMessage = Mail_Message.ParseFromStream(mobjEmailStream);

            // All three readers fill the message that NextMessage most recently created.
            GetPriority(lobjEmailMailMessage);
            GetBody(lobjEmailMailMessage);
            GetAttachments(lobjEmailMailMessage);
        }

        private void GetPriority(Mail_Message mailMessage)
        {
            // A missing header becomes the text "null", which avoids calling ToLower on null and
            // falls through to the default branch.
            if (null == mailMessage.Priority) mailMessage.Priority = "null";
            Debug.WriteLine("Email2 Mailmessage priority: " + mailMessage.Priority);

            // Case-insensitive mapping: urgent gives High, non-urgent gives Low, and normal or
            // anything else gives Normal. For example, "Urgent" lowers to "urgent" and gives High.
            switch (mailMessage.Priority.ToLower())
            {
                case "normal":
                    {
                        mobjEmailMessage.Priority = MailPriority.Normal;
                        break;
                    }
                case "urgent":
                    {
                        mobjEmailMessage.Priority = MailPriority.High;
                        break;
                    }
                case "non-urgent":
                    {
                        mobjEmailMessage.Priority = MailPriority.Low;
                        break;
                    }
                default:
                    {
                        mobjEmailMessage.Priority = MailPriority.Normal;
                        break;
                    }
            }
        }

        private void GetBody(Mail_Message mailMessage)
        {
            // Prefers HTML text, then plain text, then the body entity's string form; the first
            // non-empty one sets both Body and IsBodyHtml.
            if (!string.IsNullOrEmpty(mailMessage.BodyHtmlText))
            {
                mobjEmailMessage.Body = mailMessage.BodyHtmlText;
                mobjEmailMessage.IsBodyHtml = true;
            }
            else if (!string.IsNullOrEmpty(mailMessage.BodyText))
            {
                mobjEmailMessage.Body = mailMessage.BodyText;
                mobjEmailMessage.IsBodyHtml = false;
            }
            else if (!string.IsNullOrEmpty(mailMessage.Body.ToString()))
            {
                mobjEmailMessage.Body = mailMessage.Body.ToString();
                mobjEmailMessage.IsBodyHtml = false;
            }

            // A message with no usable body in any form throws AppException from inside the
            // storing callback.
            if (string.IsNullOrEmpty(mobjEmailMessage.Body)) throw new AppException("EmailMessage Body is null or empty.");

            Debug.WriteLine("EmailMessage.Body: " + mobjEmailMessage.Body);
        }

        private void GetAttachments(Mail_Message mailMessage)
        {
            // A null attachment collection leaves the message's attachments untouched.
            if (mailMessage.Attachments == null) return;

            // Only MIME parts with a Content-Disposition header are taken. Each gets a new GUID
            // file name under the shared attachments folder, a display name from AttachmentName,
            // and the data stream of its single-part body, converted with C.Typ.
            foreach (EmailMessage.Attachment attachment in mailMessage.Attachments
                                             .Where(lobjAttachment => null != lobjAttachment.ContentDisposition)
                                             .Select(lobjAttachment => new EmailMessage.Attachment(
                                                                           Path.Combine(mstrFileFolder,
                                                                                        Guid.NewGuid().ToString())
                                                                         , AttachmentName(lobjAttachment.Header)
                                                                         , C.Typ<MIME_b_SinglepartBase>(lobjAttachment.Body)
                                                                               .GetDataStream())))
            {
                mobjEmailMessage.Attachmentz.Add(attachment);
            }
        }

        private static string AttachmentName(MIME_h_Collection header)
        {
            string lstrResult = string.Empty;

            // Only a collection with no headers at all yields "Untitled". Headers without a
            // Content-Type leave the result empty.
            MIME_h[] lobjMimeHeader = header.ToArray();
            if (lobjMimeHeader.Length > 0)
            {
                // Uses the first Content-Type header only. For example, 'application/pdf;
                // name="report.pdf"' becomes ' name="report.pdf"' after the ';' split, then
                // '"report.pdf"' after the '=' split, and trimming the quotes leaves report.pdf.
                foreach (MIME_h lobjMimeH in lobjMimeHeader.Where(lobjMime => (lobjMime).Name == "Content-Type"))
                {
                    lstrResult = lobjMimeH.ValueToString();
                    // Text with no ';' or '=' is kept whole, so a bare type such as text/plain
                    // becomes the name.
                    if (lstrResult.IndexOf(';') > -1) lstrResult = lstrResult.Split(';')[1];
                    if (lstrResult.IndexOf('=') > -1) lstrResult = lstrResult.Split('=')[1];
                    lstrResult = lstrResult.Replace("\r\n", "").Trim('"');
                    break;
                }
            }
            else lstrResult = "Untitled";

            return lstrResult;
        }

        private static void LobjImapClientMessageExpunged(object sender, EventArgs<IMAP_r_u_Expunge> e)
        {
            // Logs each message the server reports as removed.
            Debug.WriteLine("Message Expunged: " + e.Value);
        }

        private void FetchHandler_UID(object sender, EventArgs<long> e)
        {
            Debug.WriteLine("UID: " + e.Value.ToString(CultureInfo.InvariantCulture));
            // PublishEmail later uses this value as the UID when it deletes the message.
            mobjEmailMessage.Uid = e.Value;
        }

        private void FetchHandler_Rfc822Size(object sender, EventArgs<int> e)
        {
            Debug.WriteLine("Size: " + e.Value);
            // Size and date below are stored as invariant-culture text, so the stored form does
            // not depend on the machine's culture.
            mobjEmailMessage.Size = e.Value.ToString(CultureInfo.InvariantCulture);
        }

        private void FetchHandler_InternalDate(object sender, EventArgs<DateTime> e)
        {
            Debug.WriteLine("Internal Date: " + e.Value);
            mobjEmailMessage.InternalDate = e.Value.ToString(CultureInfo.InvariantCulture);
        }

        private static void FetchHandler_Flags(object sender, EventArgs<string[]> e)
        {
            // Flags are only logged and are not copied into the message.
            foreach (string lstrFlag in e.Value)
            {
                Debug.WriteLine("Flag : " + lstrFlag);
            }
        }

        private void FetchHandler_Envelope(object sender, EventArgs<IMAP_Envelope> e)
        {
            IMAP_Envelope lobjEnvelope = e.Value;

            // Single-valued address fields become ';'-delimited strings, or empty text when
            // absent. CC, BCC and Reply-To stay arrays, or null when absent.
            mobjEmailMessage.AddressTo = null == lobjEnvelope.To ? string.Empty : Delimit(lobjEnvelope.To);
            // Same To list with every double quote removed, such as quotes around display names.
            mobjEmailMessage.AddressToX = null == lobjEnvelope.To ? string.Empty : Delimit(lobjEnvelope.To).Replace("\"", "");
            mobjEmailMessage.AddressFrom = null == lobjEnvelope.From ? string.Empty : Delimit(lobjEnvelope.From);
            mobjEmailMessage.Subject = lobjEnvelope.Subject ?? string.Empty;
            mobjEmailMessage.InReplyTo = lobjEnvelope.InReplyTo ?? string.Empty;
            mobjEmailMessage.CCs = null == lobjEnvelope.Cc ? null : Pack(lobjEnvelope.Cc);
            mobjEmailMessage.BcCs = null == lobjEnvelope.Bcc ? null : Pack(lobjEnvelope.Bcc);
            mobjEmailMessage.Datee = lobjEnvelope.Date;
            mobjEmailMessage.IspMessageId = lobjEnvelope.MessageID ?? string.Empty;
            mobjEmailMessage.ReplyTos = null == lobjEnvelope.ReplyTo ? null : Pack(lobjEnvelope.ReplyTo);
            mobjEmailMessage.Sender = null == lobjEnvelope.Sender ? string.Empty : Delimit(lobjEnvelope.Sender);
        }

        /// <summary>
        /// Runs at the start of each fetched message. It files the finished previous message under
        /// its logon key, starts a new receive-status message stamped with the saved connection
        /// settings, and resets the raw buffer.
        /// </summary>
        private void FetchHandler_NextMessage(object sender, EventArgs e)
        {
            Debug.WriteLine("NextMessage EventArgs " + e);

            if (mobjEmailMessage != null)
                mcolEsm.Add(mobjEmailMessage.Logonn.Key, mobjEmailMessage);

            mobjEmailMessage = new EmailMessage { OperationStattus = EmailMessage.OperationStatus.Receive };
            mobjEmailMessage.Logonn.AddServer(menuServerType, mstrServer, mintServerPort, mbooEnableSsL)
                            .AddCredentials(mstrUserName, mstrPassword);

            // Done here, before the next message's RFC 822 data is written into the buffer.
            if (mobjEmailStream != null) mobjEmailStream.Clear();
        }
        #endregion

        #region DATA TEXT

        private static string[] Pack(Mail_t_Address[] mailAddresses)
        {
            // Returns one ToString entry per address, in the same order. GetUpperBound(0) + 1
            // equals the array length: 3 addresses give 3 slots, and an empty array gives 0.
            if (mailAddresses == null) return null;
            var lstrResult = new string[mailAddresses.GetUpperBound(0) + 1];
            int i = 0;
            foreach (Mail_t_Address mailAddress in mailAddresses)
            {
                lstrResult[i++] = mailAddress.ToString();
            }

            return lstrResult;
        }

        private static string Delimit(Mail_t_Address[] mailAddresses)
        {
            // Joins the packed addresses with ';' through StringZ.Delimit. Null input returns
            // null, but the envelope handler checks for null before calling.
            if (mailAddresses == null) return null;

            string lstrResult = string.Empty;

            string[] lstrValues = Pack(mailAddresses);
            StringZ.Delimit(ref lstrResult, ref lstrValues, ';');

            return lstrResult;
        }

        #endregion

        #endregion

        /// <summary>Executes tasks defined by application associated with resetting or releasing unmanaged resources.</summary>
        void IDisposable.Dispose()
        {
            // Explicit interface implementation, reachable only through an IDisposable reference
            // such as a using statement. It releases the raw-message buffer and the pending
            // message; Send and Receive dispose their own SMTP and IMAP clients.
            if (mobjEmailStream != null) mobjEmailStream.Dispose();
            if (mobjEmailMessage != null) mobjEmailMessage.Dispose();
        }
    }
}
