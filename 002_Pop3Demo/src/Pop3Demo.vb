' Prompts for a POP3 server, account and password, connects through AEMAILLib, and, if the connect
' reports error 0, prints each message header's date, sender and subject, then disconnects.
Imports AEMAILLib

Module Pop3Demo

    Sub Main()
        Dim aPop3 As Pop3Server = New Pop3ServerClass()
        Dim aPop3Mail As Pop3Mail = Nothing
        Dim aConst As EmailConstants = New EmailConstantsClass()
        Dim nIndex As Integer = 0
        Dim nTotal As Integer = 0

        Dim server As String
        server = ReadInput("Enter POP3 server (IP address or host name): ", False)
        Dim login As String
        login = ReadInput("Enter POP3 account: ", False)
        Dim password As String
        password = ReadInput("Enter POP3 password: ", False)

        'Connect to server
        aPop3.Connect(server, login, password)

        'Check connect error
        Console.WriteLine("Connect, result: " & aPop3.LastError & " (" & aPop3.GetErrorDescription(aPop3.LastError) & ")")
        ' LastError is the only success signal here; a nonzero value skips the listing and the
        ' disconnect and goes straight to the closing message.
        If aPop3.LastError = 0 Then

            'Total Mails Count
            nTotal = aPop3.CountMessages
            Console.WriteLine("#Messages in inbox: " & nTotal.ToString)

            'Recive Emails 
            For nIndex = 1 To nTotal

                'Get Mail's Head
                aPop3Mail = aPop3.GetEmailHeader(nIndex)
                ' Messages are numbered from 1, so an nTotal of 0 runs no passes, and a failed
                ' header fetch skips only that message.
                If aPop3.LastError = 0 Then

                    'Show Mail's brief informations.
                    Console.WriteLine(aPop3Mail.[Date])
                    Console.WriteLine("  From: " + aPop3Mail.FromAddress)
                    Console.WriteLine("  Subject: " + aPop3Mail.Subject)
                End If
            Next

            'Disconnect
            aPop3.Disconnect()
            Console.WriteLine("Disconnected.")
        End If

        'For Waiting
        Console.WriteLine("Ready.")
        ' The three-second pause keeps the output visible before the program exits.
        System.Threading.Thread.Sleep(3000)
    End Sub

    'Get input from console
    Private Function ReadInput(ByVal strTitle, ByVal bAllowEmpty) As String
        Dim strInput As String = ""
        Dim strResult As String = ""
        Console.WriteLine(strTitle)
        Do
            Console.Write("  > ")
            strInput = Console.ReadLine()
            ' Only input longer than one character is kept, so a single character like "y" prompts
            ' again.
            If strInput.Length > 1 Then strResult = strInput
        Loop Until (strResult <> "" Or bAllowEmpty)
        Return strResult
    End Function

End Module
