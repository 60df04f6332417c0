/*
 * Two ASP.NET pages drive a COM email library: one lists the message headers in a POP3 mailbox,
 * and the other composes a message and sends it through an SMTP server. Each page creates its
 * library objects in Page_Load, which InitializeComponent wires up, and ASP.NET raises Load before
 * the button click handler that uses them. After every library call, the handler writes LastError
 * and its description into ctlResult, then stops or skips when the code is nonzero. No connection
 * is kept between requests; each click opens its own.
 */
using System;
using System.ComponentModel;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

namespace activeemailcsharp
{
	/// <summary>
	/// 
	/// Demonstration program for the Email Component
	/// 
	/// POP3 shows how to retrieve email from POP3 email accounts.
	/// 
	/// </summary>

	public class Pop3Form : System.Web.UI.Page
	{
		protected System.Web.UI.WebControls.Label Label2;
		protected System.Web.UI.WebControls.Label Label3;
		protected System.Web.UI.WebControls.TextBox ctlHost;
		protected System.Web.UI.WebControls.TextBox ctlAccount;
		protected System.Web.UI.WebControls.TextBox ctlPassword;
		protected System.Web.UI.WebControls.Label Label4;
		protected System.Web.UI.WebControls.TextBox ctlResult;
		protected System.Web.UI.WebControls.Button ctlListMessages;
		protected System.Web.UI.WebControls.Label Label1;
		protected System.Web.UI.WebControls.ListBox ctlMessages;
		protected System.Web.UI.WebControls.Label Label5;

		/// <summary>
		/// Runs on every request, postbacks included, so the click handler always gets newly
		/// created library objects for that request.
		/// </summary>
		private void Page_Load(object sender, System.EventArgs e)
		{
			// Create POP3 server object and Email constants object
			objPop3Server = new AEMAILLib.Pop3ServerClass();
			objConstants = new AEMAILLib.EmailConstantsClass();
		}

		protected override void OnInit(EventArgs e)
		{
			InitializeComponent();
			base.OnInit(e);
		}

		private void InitializeComponent()
		{    
			this.ctlListMessages.Click += new System.EventHandler(this.ctlListMessages_Click);
			this.Load += new System.EventHandler(this.Page_Load);

		}

		/// <summary>
		/// Connects with automatic authentication and counts the messages, then fetches headers
		/// numbered 1 through numMessages; the library numbers messages starting at 1.
		/// </summary>
		private void ctlListMessages_Click(object sender, System.EventArgs e)
		{
			int numMessages;
			AEMAILLib.Pop3Mail email;
			int i;

			// Clear message listbox
			ctlMessages.Items.Clear();

			// Set authentication type
			objPop3Server.Authentication = objConstants.asAUTH_POP3_AUTO;
			// Connect with POP3 server; retrieve number of messages in mailbox

			objPop3Server.Connect(ctlHost.Text ,ctlAccount.Text , ctlPassword.Text);
			// LastError is numeric, so the concatenation reads like "0: " followed by the
			// description; a failed connect returns without Disconnect.
			ctlResult.Text = objPop3Server.LastError + ": " + objPop3Server.GetErrorDescription(objPop3Server.LastError);
			if (objPop3Server.LastError != 0)
				return;

			numMessages = objPop3Server.CountMessages();
			ctlResult.Text = objPop3Server.LastError + ": " + objPop3Server.GetErrorDescription(objPop3Server.LastError);
			if (objPop3Server.LastError != 0)
			{
				// The connection is open at this point, so a failed count disconnects before
				// returning.
				objPop3Server.Disconnect();
				return;
			}
			
			// Display message headers
			for (i = 1; i <= numMessages; i++)
			{
				// With zero messages this body never runs and ctlResult keeps the count status;
				// otherwise each pass overwrites ctlResult, so after the loop it shows the last
				// header's status, and a failed header is skipped rather than ending the loop.
				email = (AEMAILLib.Pop3Mail)objPop3Server.GetEmailHeader(i);
				ctlResult.Text = objPop3Server.LastError + ": " + objPop3Server.GetErrorDescription(objPop3Server.LastError);
				if (objPop3Server.LastError != 0)
					continue;
			
				// Retrieved message header successfully
				ctlMessages.Items.Add(email.Date + "; " 
					      + email.FromAddress + "; "
					      + "Subject: " + email.Subject);
			}
		
			objPop3Server.Disconnect();
		}

		/// <summary>
		/// These fields stay null until Page_Load assigns them on each request.
		/// </summary>
		private AEMAILLib.Pop3Server	objPop3Server = null;
		private AEMAILLib.EmailConstants	objConstants = null;
	}


	/// <summary>
	/// Demonstration program for the Email Component
	/// 
	/// SMTP shows how to send email from a SMTP email accounts.
	/// </summary>
	public class SmtpForm : System.Web.UI.Page
	{
		protected System.Web.UI.WebControls.Label Label1;
		protected System.Web.UI.WebControls.Label Label2;
		protected System.Web.UI.WebControls.Label Label3;
		protected System.Web.UI.WebControls.Label Label4;
		protected System.Web.UI.WebControls.Label Label5;
		protected System.Web.UI.WebControls.Label Label6;
		protected System.Web.UI.WebControls.Label Label7;
		protected System.Web.UI.WebControls.Label Label8;
		protected System.Web.UI.WebControls.Label Label9;
		protected System.Web.UI.WebControls.Label Label10;
		protected System.Web.UI.WebControls.TextBox ctlBccAddress;
		protected System.Web.UI.WebControls.TextBox ctlCcAddress;
		protected System.Web.UI.WebControls.TextBox ctlToAddress;
		protected System.Web.UI.WebControls.TextBox ctlFromAddress;
		protected System.Web.UI.WebControls.TextBox ctlHost;
		protected System.Web.UI.WebControls.TextBox ctlSubject;
		protected System.Web.UI.WebControls.TextBox ctlBody;
		protected System.Web.UI.WebControls.DropDownList ctlFormat;
		protected System.Web.UI.WebControls.DropDownList ctlEncoding;
		protected System.Web.UI.WebControls.DropDownList ctlPriority;
		protected System.Web.UI.WebControls.Label Label11;
		protected System.Web.UI.WebControls.Button ctlSend;
		protected System.Web.UI.WebControls.TextBox ctlResult;
		protected System.Web.UI.WebControls.Label Label12;

		/// <summary>
		/// The send handler reads these lists by SelectedIndex, so the order in which items are
		/// added decides the values sent.
		/// </summary>
		private void Page_Load(object sender, System.EventArgs e)
		{
			// Create email objects
			objSmtpMail = new AEMAILLib.SmtpMailClass();
			objSmtpServer = new AEMAILLib.SmtpServerClass();
			objConstants = new AEMAILLib.EmailConstantsClass();

			// Initialize controls on the first request; a postback keeps the user's choices
			if (IsPostBack)
				return;
			ctlFormat.Items.Add("Plain Text");
			ctlFormat.Items.Add("HTML");
			ctlFormat.SelectedIndex = 0;

			ctlPriority.Items.Add("Highest Priority");
			ctlPriority.Items.Add("High Priority");
			ctlPriority.Items.Add("Normal Priority");
			ctlPriority.Items.Add("Low Priority");
			ctlPriority.Items.Add("Lowest Priority");
			// Index 2 is "Normal Priority"; the handler passes the index itself as Priority, so
			// the list runs from 0 for highest to 4 for lowest.
			ctlPriority.SelectedIndex = 2;

			ctlEncoding.Items.Add("Standard");
			ctlEncoding.Items.Add("UTF8");
			ctlEncoding.SelectedIndex = 0;
		}

		protected override void OnInit(EventArgs e)
		{
			InitializeComponent();
			base.OnInit(e);
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{    
			this.ctlSend.Click += new System.EventHandler(this.ctlSend_Click);
			this.Load += new System.EventHandler(this.Page_Load);

		}
		
		private void ctlSend_Click(object sender, System.EventArgs e)
		{
			// Receipients are separated by a ';' or a ','
			// Construct array of delimited receipients
			
			object objTempMail = null;
			char[] separator = new char[2];
			
			separator[0] = ';' ;
			separator[1] = ',' ;
			
			// Splitting on both characters keeps any spaces, so "a@x; b@y" gives "a@x" and " b@y";
			// an empty box gives one empty string, which is still passed on to AddTo, AddCc or
			// AddBcc.
			string[] strTo = ctlToAddress.Text.Split(separator);
			string[] strCc = ctlCcAddress.Text.Split(separator);
			string[] strBcc = ctlBccAddress.Text.Split(separator);
			
			// Clear Smtpserver object

			objSmtpServer.Clear();

			// Connect to Smtp server

			objSmtpServer.Connect(ctlHost.Text, "", "");
			// Connects with empty user name and password; on a nonzero code the handler returns
			// before building the message.
			ctlResult.Text = objSmtpServer.LastError + ": " + objSmtpServer.GetErrorDescription(objSmtpServer.LastError);
			if (objSmtpServer.LastError != 0)
				return;
			
			// Clear Smtpmail object
			objSmtpMail.Clear();

			// Set properties
			objSmtpMail.FromAddress = ctlFromAddress.Text;

			int i;
			for (i = 0; i < strTo.Length; i++)
			{
				// Each address is passed as both arguments.
				objSmtpMail.AddTo(strTo[i], strTo[i]);
			}

			for (i = 0; i < strCc.Length; i++)
			{
				objSmtpMail.AddCc(strCc[i], strCc[i]);
			}
			for (i = 0; i < strBcc.Length; i++)
			{
				objSmtpMail.AddBcc(strBcc[i], strBcc[i]);
			}
			
			objSmtpMail.Subject = ctlSubject.Text;
			// Passes the dropdown position directly, matching the order built in Page_Load.
			objSmtpMail.Priority = ctlPriority.SelectedIndex; 

			if(ctlEncoding.SelectedIndex==0)
				objSmtpMail.Encoding = objConstants.asMESSAGE_ENCODING_DEFAULT;
			else
				objSmtpMail.Encoding = objConstants.asMESSAGE_ENCODING_UTF8;

			// Index 0 is "Plain Text" as added in Page_Load; any other index sends HTML.
			if (ctlFormat.SelectedIndex == 0)
				objSmtpMail.BodyType = objConstants.asMESSAGE_BODY_PLAIN;
			else
				objSmtpMail.BodyType = objConstants.asMESSAGE_BODY_HTML;

			objSmtpMail.Body = ctlBody.Text ;

			// And send mail
			objTempMail = objSmtpMail;
			// Send takes its argument by ref as an object, so the mail is first assigned to an
			// object variable.
			objSmtpServer.Send(ref objTempMail);
			// Shows the result of Send; Disconnect runs after it whether Send worked or not.
			ctlResult.Text = objSmtpServer.LastError + ": " + objSmtpServer.GetErrorDescription(objSmtpServer.LastError);		
			
			// Disconnect with server
			objSmtpServer.Disconnect();
		}
		
		private AEMAILLib.SmtpMail		objSmtpMail = null;
		private AEMAILLib.SmtpServer		objSmtpServer = null;
		private AEMAILLib.EmailConstants	objConstants = null;
	}
}
