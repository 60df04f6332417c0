Option Explicit On 

Imports AEMAILLib

Public Class SmtpForm
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private objSmtpMail As SmtpMail
    Private objSmtpServer As SmtpServer
    Private objConstants As EmailConstants
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Initialize classes
        objSmtpMail = New SmtpMailClass
        objSmtpServer = New SmtpServerClass
        objConstants = New EmailConstantsClass
        ' Initialize variables on the first request; a postback keeps the user's choices
        If IsPostBack Then Return
        ctlFormat.Items.Add("Plain Text")
        ctlFormat.Items.Add("HTML")
        ctlFormat.SelectedIndex = 0
        ctlPriority.Items.Add("Highest Priority")
        ctlPriority.Items.Add("High Priority")
        ctlPriority.Items.Add("Normal Priority")
        ctlPriority.Items.Add("Low Priority")
        ctlPriority.Items.Add("Lowest Priority")
        ctlPriority.SelectedIndex = 2
        ctlEncoding.Items.Add("Standard")
        ctlEncoding.Items.Add("UTF8")
        ctlEncoding.SelectedIndex = 0
    End Sub

    Private Sub ctlSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlSend.Click

        Dim nCount As Integer
        Dim strAddresses() As String
        Dim strNames() As String

        ' Reset environment
        objSmtpServer.Clear()
        objSmtpServer.LogFile = "c:\temp\smtp.log"
        ' Connect to mail server
        objSmtpServer.Connect(ctlHost.Text, "", "")
        ctlResult.Text = CStr(objSmtpServer.LastError) & ": " & objSmtpServer.GetErrorDescription(objSmtpServer.LastError)
        If objSmtpServer.LastError <> 0 Then
            Return
        End If
        ' Clear message object
        objSmtpMail.Clear()
        ' Assign objSmtpMail properties
        objSmtpMail.FromAddress = ctlFromAddress.Text
        ' Support multiple recipients separated by a semicolon
        strAddresses = Split(ctlToAddress.Text, ";")
        For nCount = 0 To UBound(strAddresses)
            objSmtpMail.AddTo(strAddresses(nCount), strAddresses(nCount))
        Next
        strNames = Split(ctlCcAddress.Text, ";")
        For nCount = 0 To UBound(strNames)
            objSmtpMail.AddCc(strNames(nCount), strNames(nCount))
        Next
        strNames = Split(ctlBccAddress.Text, ";")
        For nCount = 0 To UBound(strNames)
            objSmtpMail.AddBcc(strNames(nCount), strNames(nCount))
        Next
        objSmtpMail.Subject = ctlSubject.Text
        objSmtpMail.Priority = ctlPriority.SelectedIndex
        If ctlEncoding.SelectedIndex = 0 Then
            objSmtpMail.Encoding = objConstants.asMESSAGE_ENCODING_DEFAULT
        Else
            objSmtpMail.Encoding = objConstants.asMESSAGE_ENCODING_UTF8
        End If
        If ctlFormat.SelectedIndex = 0 Then
            objSmtpMail.BodyType = objConstants.asMESSAGE_BODY_PLAIN
        Else
            objSmtpMail.BodyType = objConstants.asMESSAGE_BODY_HTML
        End If
        objSmtpMail.Body = ctlBody.Text
        objSmtpServer.Send(objSmtpMail)
        ctlResult.Text = CStr(objSmtpServer.LastError) & ": " & objSmtpServer.GetErrorDescription(objSmtpServer.LastError)
        ' Disconnect from mail server
        objSmtpServer.Disconnect()
    End Sub
End Class
