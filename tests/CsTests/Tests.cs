/*
 * Integration tests that run the demo parts the way a user would, then check the mail that the
 * local server actually delivers. Local finds the repository root by walking up from the test
 * binary's folder to the folder that holds BackEnd.slnx. It runs console parts with piped answers
 * and polls the Maildir folders for a given subject. Unique names keep each test's recipients and
 * subjects apart from mail left by earlier runs. WebFormTests starts the site once, on first use,
 * then GETs each form, posts its hidden fields back with the chosen control values, and reads the
 * result box.
 */
using System.Diagnostics;
using System.Text.RegularExpressions;
using MimeKit;

// Runs the C# parts as a user does, against the local mail server (scripts/start-mail-server),
// and checks what really arrives in its mailboxes under /var/mail/demo.
static class Local
{
    public static readonly string Root = FindRoot(AppContext.BaseDirectory);

    /// <summary>
    /// Recurses one directory up per call, and TrimEnd('/') keeps a trailing slash from making
    /// GetDirectoryName return the same folder again.
    /// </summary>
    static string FindRoot(string dir) =>
        File.Exists(Path.Combine(dir, "BackEnd.slnx")) ? dir : FindRoot(Path.GetDirectoryName(dir.TrimEnd('/'))!);

    /// <summary>
    /// Appends the first eight hex digits of a new GUID, such as "to-" followed by eight digits, so
    /// every run gets fresh mailboxes and subjects.
    /// </summary>
    public static string Unique(string name) => name + "-" + Guid.NewGuid().ToString("N")[..8];

    // Starts a console part with `dotnet run`, types the answers and returns what it printed.
    public static string Run(string project, params string[] answers)
    {
        // With --no-build the projects must already be built before the tests run.
        var start = new ProcessStartInfo("dotnet", $"run --no-build --project {Path.Combine(Root, project)}")
            { RedirectStandardInput = true, RedirectStandardOutput = true };
        using var process = Process.Start(start)!;
        // Each answer goes on its own line, and closing stdin afterwards gives the part end of
        // input if it asks for more.
        process.StandardInput.Write(string.Join("\n", answers) + "\n");
        process.StandardInput.Close();
        // Reading all output before WaitForExit keeps a full output pipe from blocking the child
        // process.
        var output = process.StandardOutput.ReadToEnd();
        process.WaitForExit();
        return output;
    }

    // Waits for the message with this subject in a mailbox of the local server.
    public static MimeMessage Arrived(string user, string subject)
    {
        // Polls up to 100 times with 200 ms sleeps, about 20 seconds in all, and checks both the
        // new and cur Maildir folders; a folder that does not exist counts as empty.
        for (var i = 0; i < 100; i++, Thread.Sleep(200))
            foreach (var dir in new[] { "new", "cur" })
                foreach (var file in Directory.Exists($"/var/mail/demo/{user}/{dir}") ? Directory.GetFiles($"/var/mail/demo/{user}/{dir}") : [])
                    if (MimeMessage.Load(file) is var message && message.Subject == subject)
                        return message;
        // Throwing this exception fails the calling test with the user and subject in its message.
        throw new Xunit.Sdk.XunitException($"no message '{subject}' for {user}");
    }
}

public class SendMimeTests
{
    [Fact]
    public void SendsTheFileAsItStandsToItsOwnRecipients()
    {
        string to = Local.Unique("to"), cc = Local.Unique("cc"), bcc = Local.Unique("bcc"), subject = Local.Unique("mime");
        var file = Path.GetTempFileName();
        File.WriteAllText(file, $"From: Sender <sender@localhost>\nTo: {to}@localhost\nCc: {cc}@localhost\n" +
            $"Bcc: {bcc}@localhost\nSubject: {subject}\n\nSent as it stands.\n");

        var output = Local.Run("005_SendMIME/src", file, "localhost");

        Assert.Contains("LoadMIME, result: 0 (Success)", output);
        Assert.Contains("Send, result: 0 (Success)", output);
        foreach (var user in new[] { to, cc, bcc })
            Assert.Contains("Sent as it stands.", Local.Arrived(user, subject).TextBody);
        // Checks the copy delivered to the To recipient, which must carry no Bcc addresses even
        // though the file listed one.
        Assert.Empty(Local.Arrived(to, subject).Bcc);
    }

    [Fact]
    public void AMissingFileIsReportedAndNothingIsSent()
    {
        var output = Local.Run("005_SendMIME/src", "/nonexistent/missing.eml", "localhost");

        // Any nonzero code followed by a description in parentheses passes.
        Assert.Matches(@"LoadMIME, result: [1-9]\d* \(.+\)", output);
        // Finding no "Connect" in the output shows the part stopped before contacting the server.
        Assert.DoesNotContain("Connect", output);
        Assert.Contains("Ready.", output);
    }
}

// The served pages of 003, through scripts/serve-web, posted as a browser does.
public class WebFormTests
{
    /// <summary>
    /// Lazy runs the serve script only for the first test that reads Value, and waits for the
    /// script to exit before handing back the base address.
    /// </summary>
    static readonly Lazy<string> Site = new(() =>
    {
        Process.Start("bash", $"{Local.Root}/scripts/serve-web 003_activeemailcsharp 8003")!.WaitForExit();
        return "http://127.0.0.1:8003/";
    });

    // GETs the page, then posts its hidden fields with the given ones; returns the answer.
    static string Post(string url, Dictionary<string, string> fields)
    {
        using var http = new HttpClient();
        var page = http.GetStringAsync(url).Result;
        // The pattern expects the attributes in the order type, name, id, value; decoded hidden
        // values overwrite any given field with the same name.
        foreach (Match hidden in Regex.Matches(page, "<input type=\"hidden\" name=\"([^\"]+)\" id=\"[^\"]+\" value=\"([^\"]*)\""))
            fields[hidden.Groups[1].Value] = System.Net.WebUtility.HtmlDecode(hidden.Groups[2].Value);
        return http.PostAsync(url, new FormUrlEncodedContent(fields)).Result.Content.ReadAsStringAsync().Result;
    }

    /// <summary>
    /// Takes the value attribute written just before name="ctlResult", or an empty string if the
    /// page has no match.
    /// </summary>
    static string Result(string page) => System.Net.WebUtility.HtmlDecode(
        Regex.Match(page, "value=\"([^\"]*)\" name=\"ctlResult\"").Groups[1].Value);

    static string Send(string host, string to, string cc, string bcc, string subject) =>
        Post(Site.Value + "SmtpForm.aspx", new()
        {
            ["ctlHost"] = host, ["ctlFromAddress"] = "web@localhost", ["ctlToAddress"] = to, ["ctlCcAddress"] = cc,
            ["ctlBccAddress"] = bcc, ["ctlSubject"] = subject, ["ctlBody"] = "Grüße, HTML body",
            ["ctlFormat"] = "HTML", ["ctlEncoding"] = "UTF8", ["ctlPriority"] = "High Priority", ["ctlSend"] = "Send",
        });

    static string List(string password) =>
        Post(Site.Value + "Pop3Form.aspx", new()
        {
            ["ctlHost"] = "localhost", ["ctlAccount"] = "demo", ["ctlPassword"] = password, ["ctlListMessages"] = "List messages",
        });

    [Fact]
    public void SmtpFormSendsWithTheChosenSettings()
    {
        string to1 = Local.Unique("to"), to2 = Local.Unique("to"), cc = Local.Unique("cc"), bcc = Local.Unique("bcc");
        var subject = Local.Unique("web");

        // Two To addresses are joined with a semicolon in one field.
        Assert.Equal("0: Success", Result(Send("localhost", $"{to1}@localhost;{to2}@localhost", $"{cc}@localhost", $"{bcc}@localhost", subject)));

        foreach (var user in new[] { to1, to2, cc, bcc })
        {
            var message = Local.Arrived(user, subject);
            // Every copy, including the Bcc recipient's, must list both To addresses.
            Assert.Equal(2, message.To.Count);
            Assert.Equal(("text/html", "utf-8"), (message.Body.ContentType.MimeType, message.Body.ContentType.Charset));
            Assert.Equal("Grüße, HTML body", message.HtmlBody.TrimEnd());
            // The form's "High Priority" choice must arrive as XPriority High.
            Assert.Equal(XMessagePriority.High, message.XPriority);
        }
    }

    [Fact]
    public void Pop3FormListsTheMessagesInTheMailbox()
    {
        var subject = Local.Unique("listed");
        Send("localhost", "demo@localhost", "", "", subject);
        // The Date header is read from the delivered copy so the listing can be compared with it
        // exactly.
        var date = Local.Arrived("demo", subject).Headers[HeaderId.Date];

        var page = List("demo");

        Assert.Equal("0: Success", Result(page));
        // Expects a listing line of the form "date; sender; Subject: subject", HTML-encoded the
        // way the page renders it.
        Assert.Contains(System.Net.WebUtility.HtmlEncode($"{date}; web@localhost; Subject: {subject}"), page);
    }

    [Fact]
    public void ErrorsShowInTheResultBox()
    {
        // Sends to a loopback address where no mail server is expected to listen, so the result
        // box must show a nonzero code.
        Assert.Matches(@"^[1-9]\d*: .+", Result(Send("127.0.0.2", "x@localhost", "", "", "unsent")));

        var page = List("wrong password");
        Assert.Matches(@"^[1-9]\d*: .+", Result(page));
        // No option elements means the message list stayed empty after the rejected login.
        Assert.DoesNotContain("<option", page);
    }
}
