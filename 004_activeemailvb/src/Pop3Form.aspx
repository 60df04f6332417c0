<%@ Page Inherits="activeemailvb.Pop3Form" AutoEventWireup="false" %>
<html>
<body>
<form id="Form1" runat="server">
<asp:Label id="Label1" runat="server">Host:</asp:Label> <asp:TextBox id="ctlHost" runat="server" /><br>
<asp:Label id="Label2" runat="server">Account:</asp:Label> <asp:TextBox id="ctlAccount" runat="server" /><br>
<asp:Label id="Label3" runat="server">Password:</asp:Label> <asp:TextBox id="ctlPassword" runat="server" TextMode="Password" /><br>
<asp:Button id="ctlListMessages" runat="server" Text="List messages" /><br>
<asp:Label id="Label4" runat="server">Result:</asp:Label> <asp:TextBox id="ctlResult" runat="server" /><br>
<asp:Label id="Label5" runat="server">Messages:</asp:Label><br>
<asp:ListBox id="ctlMessages" runat="server" Rows="10" />
</form>
<form id="Form2" runat="server" visible="false"></form>
<form id="Form3" runat="server" visible="false"></form>
</body>
</html>
