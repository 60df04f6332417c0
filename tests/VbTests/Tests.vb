' Runs the VB parts as a user does, against the local mail server (scripts/start-mail-server),
' and checks what really arrives in its mailboxes under /var/mail/demo.
Module Local
    ''' <summary>
    ''' Resolved once, when the module is first used, by walking up from the folder of the test
    ''' binaries.
    ''' </summary>
    Public ReadOnly Root As String = FindRoot(AppContext.BaseDirectory)

    ''' <summary>
    ''' Checks the folder itself first, then recurses into its parent. Trailing slashes are trimmed
    ''' first so that GetDirectoryName returns the parent and not the same folder, so
    ''' ".../bin/Debug/" becomes ".../bin".
    ''' </summary>
    Private Function FindRoot(dir As String) As String
        If File.Exists(Path.Combine(dir, "BackEnd.slnx")) Then Return dir
        Return FindRoot(Path.GetDirectoryName(dir.TrimEnd("/"c)))
    End Function

    ''' <summary>
    ''' Appends the first 8 hex digits of a new GUID, so "to" becomes "to-" plus 8 characters. Each
    ''' run therefore uses fresh mailboxes and subjects, and older messages can't match.
    ''' </summary>
    Function Unique(name As String) As String
        Return name & "-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ' Starts a console part with `dotnet run`, types the answers and returns what it printed.
    Function Run(project As String, ParamArray answers As String()) As String
        ' --no-build expects the projects to be built already. Only input and output are
        ' redirected, so errors still go to the console.
        Dim start As New ProcessStartInfo("dotnet", "run --no-build --project " & Path.Combine(Root, project)) With {
            .RedirectStandardInput = True, .RedirectStandardOutput = True}
        Using process As Process = Process.Start(start)
            ' All answers are written at once, one per line. Input is then closed, so a prompt
            ' past the last answer gets end of input instead of waiting.
            process.StandardInput.Write(String.Join(vbLf, answers) & vbLf)
            process.StandardInput.Close()
            ' Reading all output before WaitForExit keeps the child from blocking on a full output
            ' pipe.
            Dim output = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            Return output
        End Using
    End Function

    ' Waits for the message with this subject in a mailbox of the local server.
    Function Arrived(user As String, subject As String) As MimeMessage
        ' Polls up to 100 times, 200 ms apart, which gives about 20 seconds before failing.
        For i = 1 To 100
            ' Both maildir folders are searched, since a message moves from new to cur once a
            ' client has seen it.
            For Each folder In {"new", "cur"}
                Dim dir = $"/var/mail/demo/{user}/{folder}"
                If Directory.Exists(dir) Then
                    For Each file In Directory.GetFiles(dir)
                        ' Every file is parsed again on each pass, and the first one with an
                        ' exactly equal subject wins.
                        Dim message = MimeMessage.Load(file)
                        If message.Subject = subject Then Return message
                    Next
                End If
            Next
            Threading.Thread.Sleep(200)
        Next
        ' Thrown as xunit's own failure, so the test is reported as failed with this text.
        Throw New Sdk.XunitException($"no message '{subject}' for {user}")
    End Function

    ' Puts a message into the demo account's mailbox through the local SMTP server.
    Function Deliver(subject As String) As MimeMessage
        Using client As New MailKit.Net.Smtp.SmtpClient()
            ' Plain connection on port 25, with no TLS and no login.
            client.Connect("localhost", 25, MailKit.Security.SecureSocketOptions.None)
            client.Send(New MimeMessage({New MailboxAddress("", "lister@localhost")}, {New MailboxAddress("", "demo@localhost")}, subject, New TextPart("plain") With {.Text = "listed"}))
            client.Disconnect(True)
        End Using
        ' Returns the copy the server stored, so later checks compare against its headers.
        Return Arrived("demo", subject)
    End Function
End Module

Public Class SmtpDemoTests
    <Fact>
    Public Sub DeliversToCcBccSubjectBodyAndAttachment()
        Dim toUser = Unique("to"), ccUser = Unique("cc"), bccUser = Unique("bcc"), subject = Unique("smtpdemo")
        Dim attachment = Path.GetTempFileName()
        File.WriteAllText(attachment, "attached text")

        ' The answers follow the part's prompts in order: host, sender, to, cc, bcc, subject, body
        ' and attachment path.
        Dim output = Run("001_SmtpDemo/src", "localhost", "sender@localhost", toUser & "@localhost", ccUser & "@localhost",
                         bccUser & "@localhost", subject, "The message body", attachment)

        Assert.Contains("Connect, result: 0 (Success)", output)
        Assert.Contains("Send, result: 0 (Success)", output)
        ' All three recipients get the same message, and no copy may carry the bcc address as a
        ' header, not even the bcc user's own.
        For Each user In {toUser, ccUser, bccUser}
            Dim message = Arrived(user, subject)
            Assert.Equal("sender@localhost", message.From.Mailboxes.Single().Address)
            Assert.Equal(toUser & "@localhost", message.To.Mailboxes.Single().Address)
            Assert.Equal(ccUser & "@localhost", message.Cc.Mailboxes.Single().Address)
            Assert.Empty(message.Bcc)
            ' TrimEnd allows for a line ending added to the body in transit.
            Assert.Equal("The message body", message.TextBody.TrimEnd())
            Dim part = CType(message.Attachments.Single(), MimePart)
            Assert.Equal(Path.GetFileName(attachment), part.FileName)
            Assert.Equal("attached text", New StreamReader(part.Content.Open()).ReadToEnd())
        Next
    End Sub

    <Fact>
    Public Sub AServerThatDoesNotAnswerEndsAfterConnect()
        Dim output = Run("001_SmtpDemo/src", "127.0.0.2")

        ' Any nonzero code followed by text in brackets counts as a failed connect. The part must
        ' then skip sending but still end with "Ready.".
        Assert.Matches("Connect, result: [1-9]\d* \(.+\)", output)
        Assert.DoesNotContain("Send", output)
        Assert.Contains("Ready.", output)
    End Sub
End Class

Public Class Pop3DemoTests
    <Fact>
    Public Sub ListsDateSenderAndSubjectOfEachMessage()
        Dim subject = Unique("pop3demo")
        Dim message = Deliver(subject)

        Dim output = Run("002_Pop3Demo/src", "localhost", "demo", "demo")

        Assert.Contains("Connect, result: 0 (Success)", output)
        ' At least one message must be listed, since Deliver just put one there.
        Assert.Matches("#Messages in inbox: [1-9]", output)
        ' Each message is expected as its Date header, then indented From and Subject lines,
        ' joined by line feeds.
        Assert.Contains(message.Headers(HeaderId.Date) & vbLf & "  From: lister@localhost" & vbLf & "  Subject: " & subject & vbLf, output)
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsRefused()
        Dim output = Run("002_Pop3Demo/src", "localhost", "demo", "wrong password")

        Assert.Matches("Connect, result: [1-9]\d* \(.+\)", output)
        Assert.DoesNotContain("#Messages", output)
    End Sub

    <Fact>
    Public Sub AnEmptyAnswerIsAskedAgain()
        ' The empty first answer must make the account prompt repeat, so the first "demo" becomes
        ' the account and the second the password.
        Dim output = Run("002_Pop3Demo/src", "localhost", "", "demo", "demo")

        ' The input marker shows twice, once for the refused empty answer and once for the
        ' repeated ask, before the password prompt.
        Assert.Contains("Enter POP3 account: " & vbLf & "  >   > Enter POP3 password:", output)
        Assert.Contains("Connect, result: 0 (Success)", output)
    End Sub
End Class

' The served pages of 004, through scripts/serve-web, posted as a browser does.
Public Class WebFormTests
    ''' <summary>
    ''' Lazy starts serve-web once for the whole class, on first use, and waits for the script to
    ''' exit before port 8004 is used.
    ''' </summary>
    Private Shared ReadOnly Site As New Lazy(Of String)(
        Function()
            Process.Start("bash", Root & "/scripts/serve-web 004_activeemailvb 8004").WaitForExit()
            Return "http://127.0.0.1:8004/"
        End Function)

    ' GETs the page, then posts its hidden fields with the given ones; returns the answer.
    Private Shared Function Post(page As String, fields As Dictionary(Of String, String)) As String
        Using http As New HttpClient()
            Dim html = http.GetStringAsync(Site.Value & page).Result
            ' Matches only hidden inputs whose attributes come in type, name, id, value order.
            ' These carry the page state (such as ASP.NET view state) that the post must send
            ' back.
            For Each hidden As Match In Regex.Matches(html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]+"" value=""([^""]*)""")
                ' A hidden value overwrites any given field with the same name.
                fields(hidden.Groups(1).Value) = WebUtility.HtmlDecode(hidden.Groups(2).Value)
            Next
            ' The same client is used for the GET and the POST, so cookies from the first request
            ' go with the second.
            Return http.PostAsync(Site.Value & page, New FormUrlEncodedContent(fields)).Result.Content.ReadAsStringAsync().Result
        End Using
    End Function

    Private Shared Function Result(page As String) As String
        ' Needs the value attribute before the name attribute. If no match is found, the result is
        ' an empty string.
        Return WebUtility.HtmlDecode(Regex.Match(page, "value=""([^""]*)"" name=""ctlResult""").Groups(1).Value)
    End Function

    Private Shared Function Send(host As String, toAddresses As String, cc As String, bcc As String, subject As String) As String
        ' Includes ctlSend, the button's name, so the post acts as a click on Send.
        Return Post("SmtpForm.aspx", New Dictionary(Of String, String) From {
            {"ctlHost", host}, {"ctlFromAddress", "web@localhost"}, {"ctlToAddress", toAddresses}, {"ctlCcAddress", cc},
            {"ctlBccAddress", bcc}, {"ctlSubject", subject}, {"ctlBody", "Grüße, HTML body"},
            {"ctlFormat", "HTML"}, {"ctlEncoding", "UTF8"}, {"ctlPriority", "Lowest Priority"}, {"ctlSend", "Send"}})
    End Function

    Private Shared Function List(password As String) As String
        Return Post("Pop3Form.aspx", New Dictionary(Of String, String) From {
            {"ctlHost", "localhost"}, {"ctlAccount", "demo"}, {"ctlPassword", password}, {"ctlListMessages", "List messages"}})
    End Function

    <Fact>
    Public Sub SmtpFormSendsWithTheChosenSettingsAndWritesTheLog()
        Dim to1 = Unique("to"), to2 = Unique("to"), cc = Unique("cc"), bcc = Unique("bcc"), subject = Unique("web")

        ' The two To addresses, joined with a semicolon in the form, must become two To entries in
        ' each copy.
        Assert.Equal("0: Success", Result(Send("localhost", $"{to1}@localhost;{to2}@localhost", cc & "@localhost", bcc & "@localhost", subject)))

        For Each user In {to1, to2, cc, bcc}
            Dim message = Arrived(user, subject)
            Assert.Equal(2, message.To.Count)
            ' A tuple checks MIME type and charset in one assertion.
            Assert.Equal(("text/html", "utf-8"), (message.Body.ContentType.MimeType, message.Body.ContentType.Charset))
            Assert.Equal("Grüße, HTML body", message.HtmlBody.TrimEnd())
            Assert.Equal(XMessagePriority.Lowest, message.XPriority)
        Next
        ' The page's LogFile c:\temp\smtp.log, in the folder that serve-web runs the server in.
        Assert.Contains($"RCPT TO:<{bcc}@localhost>", File.ReadAllText("/var/log/aemail-web/c:\temp\smtp.log"))
    End Sub

    <Fact>
    Public Sub Pop3FormListsTheMessagesInTheMailbox()
        Dim subject = Unique("listed")
        Dim message = Deliver(subject)

        Dim page = List("demo")

        Assert.Equal("0: Success", Result(page))
        ' The page HTML-encodes each entry, so the expected text is encoded before matching.
        Assert.Contains(WebUtility.HtmlEncode($"{message.Headers(HeaderId.Date)}; lister@localhost; Subject: {subject}"), page)
    End Sub

    <Fact>
    Public Sub ErrorsShowInTheResultBox()
        ' A host that does not answer must give a nonzero code, a colon and the error text.
        Assert.Matches("^[1-9]\d*: .+", Result(Send("127.0.0.2", "x@localhost", "", "", "unsent")))

        Dim page = List("wrong password")
        Assert.Matches("^[1-9]\d*: .+", Result(page))
        ' A refused login must leave the message list with no options.
        Assert.DoesNotContain("<option", page)
    End Sub
End Class
