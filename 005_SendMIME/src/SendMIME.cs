/*
 * Loads a MIME message from a file the user names, connects to an SMTP host the user enters, and
 * sends the loaded message through that host. After each call it prints the LastError code and its
 * description. Connecting runs only if loading left LastError at zero, and sending runs only if
 * connecting did too.
 */
using System;
using System.Linq;
using AEMAILLib;

namespace SendMIME
{
    class SendMIME
    {
        [STAThread]
        static void Main(string[] args)
        {
            string filepath;
            string mailhost;
            AEMAILLib.SmtpMail mail = new AEMAILLib.SmtpMailClass();
            AEMAILLib.SmtpServer server = new AEMAILLib.SmtpServerClass();
            AEMAILLib.EmailConstantsClass Emailconst = new AEMAILLib.EmailConstantsClass();
            object obj;

            //Get MIME to send from a MIME file:
            filepath = ReadInput("Load MIME information to the following MIME file: ", false);
            mail.LoadMIME(filepath);
            Console.WriteLine("LoadMIME, result: " + mail.LastError + " (" + mail.GetErrorDescription(mail.LastError) + ")");
            if (mail.LastError == 0)
            {
                mailhost = ReadInput("Enter mail server (IP address or host name): ", false);
                server.Clear();
                server.Connect(mailhost, "", "");
                Console.WriteLine("Connect, result: " + server.LastError + " (" + server.GetErrorDescription(server.LastError) + ")");
                if (server.LastError == 0)
                {
                    // Send takes an object by ref, so the message is passed through an object
                    // variable.
                    obj = mail;
                    server.Send(ref obj);
                    Console.WriteLine("Send, result: " + server.LastError + " (" + server.GetErrorDescription(server.LastError) + ")");
                    server.Disconnect();
                    Console.WriteLine("Disconnected.");
                }
            }

            Console.WriteLine("Ready.");
            System.Threading.Thread.Sleep(3000);
        }

        private static string ReadInput(string strTitle, bool bAllowEmpty)
        {
            string tempstring;
            string result = "";

            Console.WriteLine(strTitle);
            do
            {
                Console.Write("  > ");
                tempstring = Console.ReadLine();
                // Only input longer than one character is kept. With bAllowEmpty false, "a"
                // prompts again, while "ab" is returned.
                if (tempstring.Length > 1) result = tempstring;
            } while (result == "" && !(bAllowEmpty));
            return result;
        }
    }
}
