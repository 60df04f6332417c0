// Stand-in for the COM e-mail library AEMAILLib, which cannot be had here (no COM).
// It holds only the members that the five demo parts call and hands the real work on to MailKit/MimeKit.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using MailKit;
using MailKit.Net.Pop3;
using MailKit.Net.Smtp;
using MailKit.Security;
using MimeKit;

namespace AEMAILLib
{
    public interface EmailConstants
    {
        int asMESSAGE_ENCODING_DEFAULT { get; }
        int asMESSAGE_ENCODING_UTF8 { get; }
        int asMESSAGE_BODY_PLAIN { get; }
        int asMESSAGE_BODY_HTML { get; }
        int asMESSAGE_PRIORITY_MEDIUM { get; }
        int asAUTH_POP3_AUTO { get; }
    }

    public class EmailConstantsClass : EmailConstants
    {
        public int asMESSAGE_ENCODING_DEFAULT => 0;
        public int asMESSAGE_ENCODING_UTF8 => 1;
        public int asMESSAGE_BODY_PLAIN => 0;
        public int asMESSAGE_BODY_HTML => 1;
        // Priorities run 0 Highest, 1 High, 2 Medium (Normal), 3 Low, 4 Lowest.
        public int asMESSAGE_PRIORITY_MEDIUM => 2;
        public int asAUTH_POP3_AUTO => 0;
    }

    /// <summary>LastError and its description, shared by every object of the library.</summary>
    public abstract class ErrorHolder
    {
        static readonly string[] Descriptions =
        {
            "Success",
            "The server does not answer",
            "The server refused the account or password",
            "The server refused the command",
            "The file cannot be read",
            "Not connected to a server",
            "The message or an address is not valid",
            "Unexpected error",
        };

        public int LastError { get; protected set; }

        public string GetErrorDescription(int code) =>
            code >= 0 && code < Descriptions.Length ? Descriptions[code] : "Unknown error code";

        // Ends the session of a client, if there is one, and frees it.
        protected void Quit(IMailService client)
        {
            if (client?.IsConnected == true)
                Run(() => client.Disconnect(true));
            client?.Dispose();
        }

        // Runs an action and sets LastError to 0, or to the code of what it threw.
        protected void Run(Action action)
        {
            try
            {
                action();
                LastError = 0;
            }
            catch (Exception e)
            {
                LastError = e is SocketException || e is SslHandshakeException ? 1
                    : e is AuthenticationException ? 2
                    : e is CommandException || e is ProtocolException ? 3
                    : e is IOException || e is UnauthorizedAccessException ? 4
                    : e is ServiceNotConnectedException ? 5
                    : e is FormatException ? 6
                    : 7;
            }
        }
    }

    public interface SmtpMail
    {
        string FromAddress { get; set; }
        string FromName { get; set; }
        int Encoding { get; set; }
        int BodyType { get; set; }
        int Priority { get; set; }
        string Subject { get; set; }
        string Body { get; set; }
        int LastError { get; }
        void Clear();
        void AddTo(string address, string name);
        void AddCc(string address, string name);
        void AddBcc(string address, string name);
        void AddAttachment(string path);
        void LoadMIME(string path);
        string GetErrorDescription(int code);
    }

    public class SmtpMailClass : ErrorHolder, SmtpMail
    {
        readonly InternetAddressList to = new InternetAddressList(), cc = new InternetAddressList(), bcc = new InternetAddressList();
        readonly List<string> attachments = new List<string>();
        MimeMessage loaded;
        static readonly EmailConstants Constants = new EmailConstantsClass();

        public SmtpMailClass() { Clear(); }

        public string FromAddress { get; set; }
        public string FromName { get; set; }
        public int Encoding { get; set; }
        public int BodyType { get; set; }
        public int Priority { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }

        public void Clear()
        {
            FromAddress = FromName = Subject = Body = "";
            Encoding = Constants.asMESSAGE_ENCODING_DEFAULT;
            BodyType = Constants.asMESSAGE_BODY_PLAIN;
            Priority = Constants.asMESSAGE_PRIORITY_MEDIUM;
            to.Clear(); cc.Clear(); bcc.Clear(); attachments.Clear();
            loaded = null;
            LastError = 0;
        }

        public void AddTo(string address, string name) => Add(to, address, name);
        public void AddCc(string address, string name) => Add(cc, address, name);
        public void AddBcc(string address, string name) => Add(bcc, address, name);

        // An empty address is skipped.
        void Add(InternetAddressList list, string address, string name) => Run(() =>
        {
            if (!string.IsNullOrWhiteSpace(address))
                list.Add(new MailboxAddress(name?.Trim() ?? "", address.Trim()));
        });

        public void AddAttachment(string path) => Run(() => attachments.Add(path));

        public void LoadMIME(string path) => Run(() => loaded = MimeMessage.Load(path));

        /// <summary>The message that LoadMIME loaded as it stands, else one built from the fields.</summary>
        internal MimeMessage ToMessage()
        {
            if (loaded != null)
                return loaded;
            var message = new MimeMessage { Subject = Subject, XPriority = (XMessagePriority)(Priority + 1) };
            message.From.Add(new MailboxAddress(FromName ?? "", FromAddress));
            message.To.AddRange(to);
            message.Cc.AddRange(cc);
            message.Bcc.AddRange(bcc);
            var text = new TextPart(BodyType == Constants.asMESSAGE_BODY_HTML ? "html" : "plain");
            text.SetText(Encoding == Constants.asMESSAGE_ENCODING_UTF8 ? "utf-8" : "iso-8859-1", Body ?? "");
            if (attachments.Count == 0)
            {
                message.Body = text;
                return message;
            }
            var files = new AttachmentCollection();
            var mixed = new Multipart("mixed") { text };
            foreach (var path in attachments)
                mixed.Add(files.Add(path));
            message.Body = mixed;
            return message;
        }
    }

    public interface SmtpServer
    {
        string LogFile { get; set; }
        int LastError { get; }
        void Clear();
        void Connect(string host, string account, string password);
        void Send(ref object mail);
        void Disconnect();
        string GetErrorDescription(int code);
    }

    public class SmtpServerClass : ErrorHolder, SmtpServer
    {
        SmtpClient client;

        public string LogFile { get; set; } = "";

        public void Clear()
        {
            Disconnect();
            LogFile = "";
            LastError = 0;
        }

        public void Connect(string host, string account, string password) => Run(() =>
        {
            Disconnect();
            client = string.IsNullOrEmpty(LogFile) ? new SmtpClient() : new SmtpClient(new ProtocolLogger(LogFile, true));
            client.Connect(host, 25, SecureSocketOptions.Auto);
            if (!string.IsNullOrEmpty(account))
                client.Authenticate(account, password);
        });

        public void Send(ref object mail)
        {
            var smtpMail = (SmtpMailClass)mail;
            Run(() => (client ?? throw new ServiceNotConnectedException()).Send(smtpMail.ToMessage()));
        }

        public void Disconnect()
        {
            Quit(client);
            client = null;
        }
    }

    public interface Pop3Mail
    {
        string Date { get; }
        string FromAddress { get; }
        string Subject { get; }
    }

    public class Pop3MailClass : Pop3Mail
    {
        internal Pop3MailClass(HeaderList headers)
        {
            Date = headers[HeaderId.Date] ?? "";
            InternetAddressList.TryParse(headers[HeaderId.From] ?? "", out var from);
            FromAddress = from?.Mailboxes.FirstOrDefault()?.Address ?? "";
            Subject = headers[HeaderId.Subject] ?? "";
        }

        public string Date { get; }
        public string FromAddress { get; }
        public string Subject { get; }
    }

    // ComImport and CoClass let callers write New Pop3Server, as the COM library allows.
    [ComImport, Guid("4C8D2E61-5B7A-4F0E-9A3C-2D1E6F7A8B90"), CoClass(typeof(Pop3ServerClass))]
    public interface Pop3Server
    {
        int Authentication { get; set; }
        int LastError { get; }
        void Connect(string host, string account, string password);
        int CountMessages();
        object GetEmailHeader(int index);
        void Disconnect();
        string GetErrorDescription(int code);
    }

    public class Pop3ServerClass : ErrorHolder, Pop3Server
    {
        Pop3Client client;

        public int Authentication { get; set; }

        public void Connect(string host, string account, string password) => Run(() =>
        {
            Disconnect();
            client = new Pop3Client();
            client.Connect(host, 110, SecureSocketOptions.Auto);
            client.Authenticate(account, password);
        });

        public int CountMessages()
        {
            int count = 0;
            Run(() => count = (client ?? throw new ServiceNotConnectedException()).GetMessageCount());
            return count;
        }

        // index runs from 1 to CountMessages().
        public object GetEmailHeader(int index)
        {
            Pop3Mail mail = null;
            Run(() => mail = new Pop3MailClass((client ?? throw new ServiceNotConnectedException()).GetMessageHeaders(index - 1)));
            return mail;
        }

        public void Disconnect()
        {
            Quit(client);
            client = null;
        }
    }
}
