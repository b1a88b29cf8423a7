// Stand-in for the LumiSoft.Net mail library, which no registry serves: the members that 066
// EmailMessage and 067 Email2 call, with LumiSoft's names, handed on to MailKit for IMAP and to
// MimeKit for the parsing of messages.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using LumiSoft.Net.IMAP;
using LumiSoft.Net.MIME;
using MailKit;
using MailKit.Net.Imap;
using MailKit.Security;
using MimeKit;

namespace LumiSoft.Net
{
    public static class Net_Utils
    {
        /// <summary>Copies the rest of source to target in blocks; returns the bytes copied.</summary>
        public static long StreamCopy(Stream source, Stream target, int blockSize)
        {
            var buffer = new byte[blockSize];
            long total = 0;
            int count;
            while ((count = source.Read(buffer, 0, buffer.Length)) > 0)
            {
                target.Write(buffer, 0, count);
                total += count;
            }
            return total;
        }
    }

    public static class WellKnownPorts
    {
        public const int IMAP4 = 143;
        public const int IMAP4_SSL = 993;
    }

    public class EventArgs<T> : EventArgs
    {
        public EventArgs(T value) { Value = value; }
        public T Value { get; }
    }
}

namespace LumiSoft.Net.IMAP
{
    /// <summary>An IMAP sequence set such as "1:*" or "4,7:9".</summary>
    public class IMAP_SequenceSet
    {
        private string mText = "";

        /// <summary>
        /// Parse only keeps the text, where LumiSoft checks the syntax and throws on a malformed
        /// set. Here a bad number shows up later, as a FormatException from int.Parse when Numbers
        /// expands the set.
        /// </summary>
        public void Parse(string sequenceSet) { mText = sequenceSet; }

        /// <summary>The numbers of the set; "*" stands for last.</summary>
        internal List<int> Numbers(int last)
        {
            var numbers = new List<int>();
            // The set is expanded on the client, where LumiSoft sends it to the server as text.
            // Each range is filled in from its lower end to its higher end, so with last 3 the set
            // "4,7:9" gives 4, 7, 8, 9 and "5:*" gives 3, 4, 5. Fetch passes the folder's message
            // count as last, and Uids passes UidNext minus 1.
            foreach (string range in mText.Split(','))
            {
                string[] ends = range.Split(':');
                int low = End(ends[0], last), high = ends.Length > 1 ? End(ends[1], last) : low;
                for (int i = Math.Min(low, high); i <= Math.Max(low, high); i++) numbers.Add(i);
            }
            return numbers;
        }

        private static int End(string end, int last) => end.Trim() == "*" ? last : int.Parse(end);

        public override string ToString() => mText;
    }

    public enum IMAP_Flags_SetType { Replace, Add, Remove }

    /// <summary>The system flags, with the values MailKit gives them.</summary>
    [Flags]
    public enum IMAP_MessageFlags { None = 0, Seen = 1, Answered = 2, Flagged = 4, Deleted = 8, Draft = 16, Recent = 32 }

    /// <summary>An untagged EXPUNGE response: the sequence number of the removed message.</summary>
    public class IMAP_r_u_Expunge
    {
        public IMAP_r_u_Expunge(int seqNo) { SeqNo = seqNo; }
        public int SeqNo { get; }
        public override string ToString() => "* " + SeqNo + " EXPUNGE";
    }

    public class IMAP_Envelope
    {
        internal IMAP_Envelope(Envelope envelope)
        {
            Date = envelope.Date?.DateTime ?? DateTime.MinValue;
            Subject = envelope.Subject;
            From = Addresses(envelope.From);
            Sender = Addresses(envelope.Sender);
            ReplyTo = Addresses(envelope.ReplyTo);
            To = Addresses(envelope.To);
            Cc = Addresses(envelope.Cc);
            Bcc = Addresses(envelope.Bcc);
            InReplyTo = envelope.InReplyTo;
            MessageID = envelope.MessageId;
        }

        private static Mail.Mail_t_Address[] Addresses(InternetAddressList list) =>
            list == null || list.Count == 0 ? null : list.Select(a => new Mail.Mail_t_Address(a)).ToArray();

        public DateTime Date { get; }
        public string Subject { get; }
        public Mail.Mail_t_Address[] From { get; }
        public Mail.Mail_t_Address[] Sender { get; }
        public Mail.Mail_t_Address[] ReplyTo { get; }
        public Mail.Mail_t_Address[] To { get; }
        public Mail.Mail_t_Address[] Cc { get; }
        public Mail.Mail_t_Address[] Bcc { get; }
        public string InReplyTo { get; }
        public string MessageID { get; }
    }

    /// <summary>One item that FETCH asks for; it hands its part of each message to the handler.</summary>
    public abstract class IMAP_Fetch_DataItem
    {
        internal virtual MessageSummaryItems Summary => MessageSummaryItems.None;
        internal abstract void Raise(IMailFolder folder, IMessageSummary message, Client.IMAP_Client_FetchHandler handler);
    }

    public class IMAP_Fetch_DataItem_Envelope : IMAP_Fetch_DataItem
    {
        internal override MessageSummaryItems Summary => MessageSummaryItems.Envelope;
        internal override void Raise(IMailFolder folder, IMessageSummary message, Client.IMAP_Client_FetchHandler handler) =>
            handler.OnEnvelope(new IMAP_Envelope(message.Envelope));
    }

    public class IMAP_Fetch_DataItem_Flags : IMAP_Fetch_DataItem
    {
        internal override MessageSummaryItems Summary => MessageSummaryItems.Flags;
        /// <summary>
        /// Flags come from MessageFlags.ToString, so a message with no flags gives one entry,
        /// "\None", where an empty FLAGS list from the server gives none. Keywords are not passed
        /// on.
        /// </summary>
        internal override void Raise(IMailFolder folder, IMessageSummary message, Client.IMAP_Client_FetchHandler handler) =>
            handler.OnFlags((message.Flags ?? MessageFlags.None).ToString().Split(new[] { ", " }, StringSplitOptions.None).Select(f => "\\" + f).ToArray());
    }

    public class IMAP_Fetch_DataItem_InternalDate : IMAP_Fetch_DataItem
    {
        internal override MessageSummaryItems Summary => MessageSummaryItems.InternalDate;
        internal override void Raise(IMailFolder folder, IMessageSummary message, Client.IMAP_Client_FetchHandler handler) =>
            handler.OnInternalDate(message.InternalDate?.DateTime ?? DateTime.MinValue);
    }

    public class IMAP_Fetch_DataItem_Uid : IMAP_Fetch_DataItem
    {
        internal override MessageSummaryItems Summary => MessageSummaryItems.UniqueId;
        internal override void Raise(IMailFolder folder, IMessageSummary message, Client.IMAP_Client_FetchHandler handler) =>
            handler.OnUID(message.UniqueId.Id);
    }

    public class IMAP_Fetch_DataItem_Rfc822Size : IMAP_Fetch_DataItem
    {
        internal override MessageSummaryItems Summary => MessageSummaryItems.Size;
        internal override void Raise(IMailFolder folder, IMessageSummary message, Client.IMAP_Client_FetchHandler handler) =>
            handler.OnRfc822Size((int)(message.Size ?? 0));
    }

    public class IMAP_Fetch_DataItem_Rfc822Header : IMAP_Fetch_DataItem
    {
        internal override void Raise(IMailFolder folder, IMessageSummary message, Client.IMAP_Client_FetchHandler handler) =>
            handler.OnRfc822Header(folder.GetHeaders(message.UniqueId).ToString());
    }

    public class IMAP_Fetch_DataItem_Rfc822Text : IMAP_Fetch_DataItem
    {
        internal override void Raise(IMailFolder folder, IMessageSummary message, Client.IMAP_Client_FetchHandler handler)
        {
            using (var reader = new StreamReader(folder.GetStream(message.UniqueId, "TEXT")))
                handler.OnRfc822Text(reader.ReadToEnd());
        }
    }

    /// <summary>The whole message, written to the stream that the handler sets.</summary>
    public class IMAP_Fetch_DataItem_Rfc822 : IMAP_Fetch_DataItem
    {
        /// <summary>
        /// The message is read through MailKit's GetStream, which does not set \Seen on the server,
        /// unlike an IMAP RFC822 fetch. Of these items, only IMAP_Fetch_DataItem_Body adds \Seen
        /// itself.
        /// </summary>
        internal override void Raise(IMailFolder folder, IMessageSummary message, Client.IMAP_Client_FetchHandler handler)
        {
            var e = new Client.IMAP_Client_Fetch_Rfc822_EArgs();
            handler.OnRfc822(e);
            if (e.Stream == null) return;
            folder.GetStream(message.UniqueId).CopyTo(e.Stream);
            e.OnStoringCompleted();
        }
    }

    /// <summary>BODY[] (BODY.PEEK[] leaves the message unseen): the whole message, as RFC822.</summary>
    public class IMAP_Fetch_DataItem_Body : IMAP_Fetch_DataItem
    {
        internal virtual bool Peek => false;
        internal override void Raise(IMailFolder folder, IMessageSummary message, Client.IMAP_Client_FetchHandler handler)
        {
            var e = new Client.IMAP_Client_Fetch_Body_EArgs();
            handler.OnBody(e);
            if (e.Stream == null) return;
            folder.GetStream(message.UniqueId).CopyTo(e.Stream);
            if (!Peek) folder.Store(message.UniqueId, new StoreFlagsRequest(StoreAction.Add, MessageFlags.Seen) { Silent = true });
            e.OnStoringCompleted();
        }
    }

    public class IMAP_Fetch_DataItem_BodyPeek : IMAP_Fetch_DataItem_Body
    {
        internal override bool Peek => true;
    }

    public class IMAP_Fetch_DataItem_X_GM_MSGID : IMAP_Fetch_DataItem
    {
        internal override MessageSummaryItems Summary => MessageSummaryItems.GMailMessageId;
        internal override void Raise(IMailFolder folder, IMessageSummary message, Client.IMAP_Client_FetchHandler handler)
        {
            if (message.GMailMessageId.HasValue) handler.OnX_GM_MSGID(message.GMailMessageId.Value);
        }
    }

    public class IMAP_Fetch_DataItem_X_GM_THRID : IMAP_Fetch_DataItem
    {
        internal override MessageSummaryItems Summary => MessageSummaryItems.GMailThreadId;
        internal override void Raise(IMailFolder folder, IMessageSummary message, Client.IMAP_Client_FetchHandler handler)
        {
            if (message.GMailThreadId.HasValue) handler.OnX_GM_THRID(message.GMailThreadId.Value);
        }
    }
}

namespace LumiSoft.Net.IMAP.Client
{
    public class IMAP_Client : IDisposable
    {
        private readonly ImapClient mClient = new ImapClient();
        private IMailFolder mFolder;

        public event EventHandler<EventArgs<IMAP_r_u_Expunge>> MessageExpunged;

        public void Connect(string host, int port, bool ssl) =>
            mClient.Connect(host, port, ssl ? SecureSocketOptions.SslOnConnect : SecureSocketOptions.None);

        public void Login(string userName, string password) => mClient.Authenticate(userName, password);

        public void SelectFolder(string folder)
        {
            mFolder = mClient.GetFolder(folder);
            mFolder.Open(FolderAccess.ReadWrite);
            mFolder.MessageExpunged += (s, e) => MessageExpunged?.Invoke(this, new EventArgs<IMAP_r_u_Expunge>(new IMAP_r_u_Expunge(e.Index + 1)));
        }

        /// <summary>Fetches the items of each message of the set (sequence numbers, or UIDs).</summary>
        public void Fetch(bool uid, IMAP_SequenceSet seqSet, IMAP_Fetch_DataItem[] items, IMAP_Client_FetchHandler handler)
        {
            var request = new FetchRequest(items.Aggregate(MessageSummaryItems.UniqueId, (all, item) => all | item.Summary));
            IList<IMessageSummary> messages = uid
                ? mFolder.Fetch(Uids(seqSet), request)
                : mFolder.Fetch(seqSet.Numbers(mFolder.Count).Where(n => n <= mFolder.Count).Select(n => n - 1).ToList(), request);
            foreach (IMessageSummary message in messages)
            {
                handler.OnNextMessage();
                // Header, text and body items each send a further request per message instead of
                // being part of the single FETCH that LumiSoft sends.
                foreach (IMAP_Fetch_DataItem item in items) item.Raise(mFolder, message, handler);
            }
        }

        public void StoreMessageFlags(bool uid, IMAP_SequenceSet seqSet, IMAP_Flags_SetType setType, IMAP_MessageFlags flags)
        {
            var action = setType == IMAP_Flags_SetType.Add ? StoreAction.Add : setType == IMAP_Flags_SetType.Remove ? StoreAction.Remove : StoreAction.Set;
            var request = new StoreFlagsRequest(action, (MessageFlags)flags) { Silent = true };
            if (uid) mFolder.Store(Uids(seqSet), request);
            else mFolder.Store(seqSet.Numbers(mFolder.Count).Select(n => n - 1).ToList(), request);
        }

        public void Expunge() => mFolder.Expunge();

        private IList<UniqueId> Uids(IMAP_SequenceSet seqSet) =>
            seqSet.Numbers((int)(mFolder.UidNext?.Id ?? 1) - 1).Select(n => new UniqueId((uint)n)).ToList();

        public void Dispose()
        {
            if (mClient.IsConnected) mClient.Disconnect(true);
            mClient.Dispose();
        }
    }

    public class IMAP_Client_FetchHandler
    {
        public event EventHandler NextMessage;
        public event EventHandler<EventArgs<IMAP_Envelope>> Envelope;
        public event EventHandler<EventArgs<string[]>> Flags;
        public event EventHandler<EventArgs<DateTime>> InternalDate;
        public event EventHandler<EventArgs<long>> UID;
        public event EventHandler<IMAP_Client_Fetch_Body_EArgs> Body;
        public event EventHandler<IMAP_Client_Fetch_Rfc822_EArgs> Rfc822;
        public event EventHandler<EventArgs<string>> Rfc822Header;
        public event EventHandler<EventArgs<int>> Rfc822Size;
        public event EventHandler<EventArgs<string>> Rfc822Text;
        public event EventHandler<EventArgs<ulong>> X_GM_MSGID;
        public event EventHandler<EventArgs<ulong>> X_GM_THRID;

        internal void OnNextMessage() => NextMessage?.Invoke(this, EventArgs.Empty);
        internal void OnEnvelope(IMAP_Envelope value) => Envelope?.Invoke(this, new EventArgs<IMAP_Envelope>(value));
        internal void OnFlags(string[] value) => Flags?.Invoke(this, new EventArgs<string[]>(value));
        internal void OnInternalDate(DateTime value) => InternalDate?.Invoke(this, new EventArgs<DateTime>(value));
        internal void OnUID(long value) => UID?.Invoke(this, new EventArgs<long>(value));
        internal void OnBody(IMAP_Client_Fetch_Body_EArgs e) => Body?.Invoke(this, e);
        internal void OnRfc822(IMAP_Client_Fetch_Rfc822_EArgs e) => Rfc822?.Invoke(this, e);
        internal void OnRfc822Header(string value) => Rfc822Header?.Invoke(this, new EventArgs<string>(value));
        internal void OnRfc822Size(int value) => Rfc822Size?.Invoke(this, new EventArgs<int>(value));
        internal void OnRfc822Text(string value) => Rfc822Text?.Invoke(this, new EventArgs<string>(value));
        internal void OnX_GM_MSGID(ulong value) => X_GM_MSGID?.Invoke(this, new EventArgs<ulong>(value));
        internal void OnX_GM_THRID(ulong value) => X_GM_THRID?.Invoke(this, new EventArgs<ulong>(value));
    }

    /// <summary>A handler sets Stream to receive the message; StoringCompleted follows the copy.</summary>
    public class IMAP_Client_Fetch_Rfc822_EArgs : EventArgs
    {
        public Stream Stream { get; set; }
        public event EventHandler StoringCompleted;
        internal void OnStoringCompleted() => StoringCompleted?.Invoke(this, EventArgs.Empty);
    }

    public class IMAP_Client_Fetch_Body_EArgs : IMAP_Client_Fetch_Rfc822_EArgs
    {
        public string BodySection => "";
    }
}

namespace LumiSoft.Net.Mail
{
    public class Mail_t_Address
    {
        private readonly InternetAddress mAddress;
        internal Mail_t_Address(InternetAddress address) { mAddress = address; }
        public override string ToString() => mAddress.ToString();
    }

    /// <summary>A parsed message.</summary>
    public class Mail_Message : MIME_Entity
    {
        private readonly MimeMessage mMessage;

        private Mail_Message(MimeMessage message) : base(message.Body, message.Headers) { mMessage = message; }

        public static Mail_Message ParseFromStream(Stream stream) => new Mail_Message(MimeMessage.Load(stream));

        /// <summary>The Priority header field (RFC 2156: normal, urgent or non-urgent).</summary>
        public string Priority
        {
            get => mMessage.Headers[HeaderId.Priority];
            set => mMessage.Headers[HeaderId.Priority] = value;
        }

        public string BodyText => mMessage.TextBody;
        public string BodyHtmlText => mMessage.HtmlBody;
        public MIME_Entity[] Attachments => mMessage.Attachments.Select(a => new MIME_Entity(a, a.Headers)).ToArray();
    }
}

namespace LumiSoft.Net.MIME
{
    public class MIME_Entity
    {
        private readonly MimeEntity mEntity;

        internal MIME_Entity(MimeEntity entity, HeaderList headers)
        {
            mEntity = entity;
            Header = new MIME_h_Collection(headers);
        }

        public MIME_h_Collection Header { get; }

        /// <summary>The Content-Disposition field, or null when the entity has none.</summary>
        public string ContentDisposition => mEntity?.ContentDisposition?.ToString();

        public MIME_b Body => mEntity is MimePart part ? new MIME_b_SinglepartBase(part) : new MIME_b(mEntity);
    }

    public class MIME_b
    {
        private readonly MimeEntity mEntity;
        internal MIME_b(MimeEntity entity) { mEntity = entity; }
        public override string ToString() => mEntity?.ToString() ?? "";
    }

    public class MIME_b_SinglepartBase : MIME_b
    {
        private readonly MimePart mPart;
        internal MIME_b_SinglepartBase(MimePart part) : base(part) { mPart = part; }

        /// <summary>The decoded data of the part.</summary>
        public Stream GetDataStream()
        {
            var data = new MemoryStream();
            mPart.Content?.DecodeTo(data);
            data.Position = 0;
            return data;
        }
    }

    public class MIME_h
    {
        private readonly Header mHeader;
        internal MIME_h(Header header) { mHeader = header; }
        public string Name => mHeader.Field;
        public string ValueToString() => mHeader.Value;
    }

    public class MIME_h_Collection
    {
        private readonly HeaderList mHeaders;
        internal MIME_h_Collection(HeaderList headers) { mHeaders = headers; }
        public MIME_h[] ToArray() => mHeaders.Select(h => new MIME_h(h)).ToArray();
    }
}
