' Prompts on the console for a server, addresses, subject, body and an optional attachment, then
' sends one plain-text message through the AEMAILLib SMTP objects. Main builds and sends the
' message only when LastError is 0 after Connect, printing each step's error code with its
' description. ReadInput does all console reading and repeats its prompt until it gets an answer,
' unless the caller allows empty.
Option Explicit On

Imports AEMAILLib

Module Module1

    Sub Main()

        Dim objEmailConstants As EmailConstants
        Dim objSmtpMail As SmtpMail
        Dim objSmtpServer As SmtpServer

        objSmtpMail = New SmtpMailClass
        objSmtpServer = New SmtpServerClass
        objEmailConstants = New EmailConstantsClass

        Dim strServer As String
        Dim strTo As String
        Dim strCC As String
        Dim strBCC As String
        Dim strAttachment As String
        Dim strFrom As String

        strServer = ReadInput("Enter mail server (IP address or host name): ", False)

        ' Connect 
        objSmtpServer.Clear()

        objSmtpServer.Connect(strServer, "", "")

        Console.WriteLine("Connect, result: " + CStr(objSmtpServer.LastError) _
            + " (" + objSmtpServer.GetErrorDescription(objSmtpServer.LastError) + ")")

        ' Message setup, send and disconnect run only after a successful connect; any other error
        ' code skips straight to the closing lines.
        If (objSmtpServer.LastError = 0) Then

            ' setup message
            objSmtpMail.Clear()
            strFrom = ReadInput("Enter from address (the sender's e-mail address): ", False)
            ' The entered address doubles as the display name, here and for each recipient added
            ' below.
            objSmtpMail.FromAddress = strFrom
            objSmtpMail.FromName = strFrom

            strTo = ReadInput("Enter TO address: ", False)
            objSmtpMail.AddTo(strTo, strTo)

            strCC = ReadInput("Enter CC address (optional): ", True)
            ' An empty answer to an optional prompt leaves that recipient out; the BCC and
            ' attachment prompts work the same way.
            If (strCC <> "") Then

                objSmtpMail.AddCc(strCC, strCC)
            End If

            strBCC = ReadInput("Enter BCC address (optional): ", True)
            If (strBCC <> "") Then
                objSmtpMail.AddBcc(strBCC, strBCC)
            End If

            objSmtpMail.Encoding = objEmailConstants.asMESSAGE_ENCODING_DEFAULT
            objSmtpMail.BodyType = objEmailConstants.asMESSAGE_BODY_PLAIN
            objSmtpMail.Priority = objEmailConstants.asMESSAGE_PRIORITY_MEDIUM

            objSmtpMail.Subject = ReadInput("Enter subject: ", False)
            objSmtpMail.Body = ReadInput("Enter message: ", False)

            strAttachment = ReadInput("Enter attachment file (optional): ", True)
            If (strAttachment <> "") Then
                objSmtpMail.AddAttachment(strAttachment)
            End If


            ' Send
            objSmtpServer.Send(objSmtpMail)

            Console.WriteLine("Send, result: " + CStr(objSmtpServer.LastError) _
                + " (" + objSmtpServer.GetErrorDescription(objSmtpServer.LastError) + ")")

            ' Disconnect runs whatever Send reported, so the connection is closed after a failed
            ' send too.
            objSmtpServer.Disconnect()
            Console.WriteLine("Disconnected.")
        End If

        Console.WriteLine("Ready.")
        ' Pauses three seconds before Main returns.
        Threading.Thread.Sleep(3000)

    End Sub

    Private Function ReadInput(ByVal strTitle As Object, ByVal bAllowEmpty As Object) As String
        Dim strInput As String
        Dim strResult As String

        strInput = ""
        strResult = ""

        Console.WriteLine(strTitle)

        Do
            Console.Write("  > ")
            strInput = Console.ReadLine()
            ' Only input longer than one character is kept, so a one-character answer counts as
            ' empty: a required prompt asks again, and an optional one returns an empty string.
            If (strInput.Length > 1) Then
                strResult = strInput
            End If

        Loop Until strResult <> "" Or bAllowEmpty

        ReadInput = strResult
    End Function

End Module
