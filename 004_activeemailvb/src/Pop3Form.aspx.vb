Imports AEMAILLib

Public Class Pop3Form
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
    Private objPop3Server As Pop3Server
    Private objConstants As AEMAILLib.EmailConstants
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        objPop3Server = New Pop3Server
        objConstants = New AEMAILLib.EmailConstantsClass
    End Sub

    Private Sub ctlListMessages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlListMessages.Click
        Dim objPop3Mail As Pop3Mail
        Dim nCount, nTotal As Integer

        ctlMessages.Items.Clear()
        objPop3Server.Authentication = objConstants.asAUTH_POP3_AUTO
        objPop3Server.Connect(ctlHost.Text, ctlAccount.Text, ctlPassword.Text)
        ctlResult.Text = objPop3Server.LastError.ToString() & ": " & objPop3Server.GetErrorDescription(objPop3Server.LastError)
        If objPop3Server.LastError <> 0 Then
            Return
        End If
        nTotal = objPop3Server.CountMessages()
        ctlResult.Text = objPop3Server.LastError.ToString() & ": " & objPop3Server.GetErrorDescription(objPop3Server.LastError)
        If objPop3Server.LastError = 0 Then
            For nCount = 1 To nTotal
                objPop3Mail = objPop3Server.GetEmailHeader(nCount)
                ctlResult.Text = objPop3Server.LastError.ToString() & ": " & objPop3Server.GetErrorDescription(objPop3Server.LastError)
                If objPop3Server.LastError = 0 Then
                    ctlMessages.Items.Add(objPop3Mail.Date & "; " & objPop3Mail.FromAddress & "; Subject: " & objPop3Mail.Subject)
                End If
            Next
        End If
        objPop3Server.Disconnect()
    End Sub

End Class
