<%@ Page Inherits="activeemailvb.SmtpForm" AutoEventWireup="false" %>
<html>
<body>
<form id="Form1" runat="server">
<asp:Label id="Label12" runat="server">Send an e-mail</asp:Label><br>
<asp:Label id="Label1" runat="server">Host:</asp:Label> <asp:TextBox id="ctlHost" runat="server" /><br>
<asp:Label id="Label2" runat="server">From:</asp:Label> <asp:TextBox id="ctlFromAddress" runat="server" /><br>
<asp:Label id="Label3" runat="server">To:</asp:Label> <asp:TextBox id="ctlToAddress" runat="server" /><br>
<asp:Label id="Label4" runat="server">Cc:</asp:Label> <asp:TextBox id="ctlCcAddress" runat="server" /><br>
<asp:Label id="Label5" runat="server">Bcc:</asp:Label> <asp:TextBox id="ctlBccAddress" runat="server" /><br>
<asp:Label id="Label6" runat="server">Subject:</asp:Label> <asp:TextBox id="ctlSubject" runat="server" /><br>
<asp:Label id="Label7" runat="server">Format:</asp:Label> <asp:DropDownList id="ctlFormat" runat="server" /><br>
<asp:Label id="Label8" runat="server">Encoding:</asp:Label> <asp:DropDownList id="ctlEncoding" runat="server" /><br>
<asp:Label id="Label9" runat="server">Priority:</asp:Label> <asp:DropDownList id="ctlPriority" runat="server" /><br>
<asp:Label id="Label10" runat="server">Body:</asp:Label><br>
<asp:TextBox id="ctlBody" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /><br>
<asp:Button id="ctlSend" runat="server" Text="Send" /><br>
<asp:Label id="Label11" runat="server">Result:</asp:Label> <asp:TextBox id="ctlResult" runat="server" />
</form>
<form id="Form2" runat="server" visible="false"></form>
<form id="Form3" runat="server" visible="false"></form>
</body>
</html>
