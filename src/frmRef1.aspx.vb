''' <summary>
''' Renders a confirmation receipt for an earlier account or messaging action, choosing its layout
''' from the numeric query-string value C. Page_Load fills the caption labels (tl, tl1 to tl6) with
''' fixed text and the paired value labels (lb1 to lb6) with HTML-encoded query-string values, so
''' the calling page must pass the keys that its case reads. The close button reads the same C value
''' again and uses Server.Transfer to hand control back to the form that matches it. The only state
''' read beyond the query string is the Session value used in case 2.
''' </summary>
Public Class frmRef1
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'Placeholder declaration used by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intC As Integer
        Dim dt As Date
        ' Implicit conversion of the query-string text to Integer; a missing C becomes 0, and any
        ' value outside 1 to 7 matches no case, so no label is set here.
        intC = Request.QueryString("C")
        Try
            Select Case intC
                ' Cases 1 and 7 show the same five rows and differ only in the captions; every
                ' value taken from the query string is HTML-encoded before it reaches a label.
                Case 1 'credit customer account
                    Me.tl.Text = "Credit Transfer Receipt"
                    Me.tl1.Text = "From UserID:"
                    Me.tl2.Text = "Credited UserID:"
                    Me.tl3.Text = "Reference No:"
                    Me.tl4.Text = "Amount:"
                    Me.tl5.Text = "Date:"
                    Me.lb1.Text = Server.HtmlEncode(Request.QueryString("From"))
                    Me.lb2.Text = Server.HtmlEncode(Request.QueryString("To"))
                    Me.lb3.Text = Server.HtmlEncode(Request.QueryString("Ref"))
                    Me.lb4.Text = Server.HtmlEncode(Request.QueryString("Amount"))
                    Me.lb5.Text = Server.HtmlEncode(Request.QueryString("dt"))

                Case 7 'debit customer account
                    Me.tl.Text = "Debit Transfer Receipt"
                    Me.tl1.Text = "From UserID:"
                    Me.tl2.Text = "Debited UserID:"
                    Me.tl3.Text = "Reference No:"
                    Me.tl4.Text = "Amount:"
                    Me.tl5.Text = "Date:"
                    Me.lb1.Text = Server.HtmlEncode(Request.QueryString("From"))
                    Me.lb2.Text = Server.HtmlEncode(Request.QueryString("To"))
                    Me.lb3.Text = Server.HtmlEncode(Request.QueryString("Ref"))
                    Me.lb4.Text = Server.HtmlEncode(Request.QueryString("Amount"))
                    Me.lb5.Text = Server.HtmlEncode(Request.QueryString("dt"))

                Case 2 'new user created
                    Me.tl.Text = "New User was Created"
                    Me.tl1.Text = "From UserID:"
                    Me.lb1.Text = Server.HtmlEncode(Request.QueryString("From"))
                    Me.tl2.Text = "New UserID:"
                    Me.lb2.Text = Server.HtmlEncode(Request.QueryString("To"))
                    Me.tl3.Text = "Account to be Debited:"
                    Me.tl4.Text = "Available Credit:"
                    ' Debit selects one of three layouts: -1, 0, or a positive transferred amount.
                    Dim intDebit As Integer
                    intDebit = CInt(Request.QueryString("Debit"))
                    ' With -1 the creator's own ID is shown as the account to debit, and the
                    ' available credit comes from Session rather than the query string.
                    If intDebit = -1 Then  'if info required
                        Me.lb3.Text = Server.HtmlEncode(Request.QueryString("From"))
                        Me.lb4.Text = CStr(Session("cr"))
                    Else
                        ' For 0 or more, DebFrom and Debit are shown; with Debit 0 the caption
                        ' stays "Available Credit:" and row 5 stays empty, while Debit 50 relabels
                        ' row 4 "Credit Transferred:", shows 50 and adds the Ref row.
                        Me.lb3.Text = Server.HtmlEncode(Request.QueryString("DebFrom"))
                        Me.lb4.Text = Server.HtmlEncode(Request.QueryString("Debit"))
                        If intDebit > 0 Then
                            Me.tl4.Text = "Credit Transferred:"
                            Me.tl5.Text = "Reference No of Transfer:"
                            Me.lb5.Text = Server.HtmlEncode(Request.QueryString("Ref"))
                        End If
                    End If

                    ' The date sits in row 6 because row 5 is only filled when credit was
                    ' transferred.
                    Me.tl6.Text = "Date:"
                    Me.lb6.Text = Server.HtmlEncode(Request.QueryString("dt"))

                ' Group (3) and list (4) sends share one layout; only the first caption differs.
                Case 3, 4 'sending SMSs to group or list
                    Me.tl.Text = "SMS will be Send"
                    If intC = 3 Then
                        Me.tl1.Text = "To Group:"
                    ElseIf intC = 4 Then
                        Me.tl1.Text = "To List:"
                    End If
                    Me.tl2.Text = "Message:"
                    Me.tl3.Text = "From UserID:"
                    Me.tl4.Text = "Number of SMSs:"
                    Me.tl5.Text = "Reserved Credits:"
                    Me.tl6.Text = "Scheduled for:"
                    Me.lb1.Text = Server.HtmlEncode(Request.QueryString("To"))
                    ' The message text is shown with " ..." appended after the encoded value.
                    Me.lb2.Text = Server.HtmlEncode(Request.QueryString("Msg")) & " ..."
                    Me.lb3.Text = Server.HtmlEncode(Request.QueryString("From"))
                    Me.lb4.Text = Server.HtmlEncode(Request.QueryString("cnt"))
                    Me.lb5.Text = Server.HtmlEncode(Request.QueryString("debits"))
                    ' A blank or missing dt shows "Now"; otherwise the text is converted to Date
                    ' using the server's current culture and reformatted as day, abbreviated month
                    ' name, four-digit year and 24-hour time.
                    If Len(Trim(Request.QueryString("dt"))) > 0 Then
                        dt = Request.QueryString("dt")
                        Me.lb6.Text = Format(dt, "dd-MMM-yyyy HH:mm")
                    Else
                        Me.lb6.Text = "Now"
                    End If

                ' Same fields as the group send minus the SMS count, so the schedule lands in row
                ' 5 and row 6 is left unset.
                Case 5 'individual sms sent
                    Me.tl.Text = "SMS will be Sent"
                    Me.tl1.Text = "To:"
                    Me.tl2.Text = "Message:"
                    Me.tl3.Text = "From UserID:"
                    Me.tl4.Text = "Credits:"
                    Me.tl5.Text = "Scheduled for:"
                    Me.lb1.Text = Server.HtmlEncode(Request.QueryString("To"))
                    Me.lb2.Text = Server.HtmlEncode(Request.QueryString("Msg")) & " ..."
                    Me.lb3.Text = Server.HtmlEncode(Request.QueryString("From"))
                    Me.lb4.Text = Server.HtmlEncode(Request.QueryString("debits"))
                    If Len(Trim(Request.QueryString("dt"))) > 0 Then
                        dt = Request.QueryString("dt")
                        Me.lb5.Text = Format(dt, "dd-MMM-yyyy HH:mm")
                    Else
                        Me.lb5.Text = "Now"
                    End If

                Case 6 'sub user deleted
                    Me.tl.Text = "User was Deleted"
                    Me.tl1.Text = "Deleted UserID:"
                    Me.lb1.Text = Server.HtmlEncode(Request.QueryString("Del"))
                    Me.tl2.Text = "Deleted From UserID:"
                    Me.lb2.Text = Server.HtmlEncode(Request.QueryString("DelFrom"))
                    ' Only a positive Amount fills rows 3 to 5 with the transfer details; with 0
                    ' those rows stay unset and the date still appears in row 6.
                    If CInt(Request.QueryString("Amount")) > 0 Then
                        Me.tl3.Text = "Credits Transferred to:"
                        Me.lb3.Text = Server.HtmlEncode(Request.QueryString("From"))
                        Me.tl4.Text = "Amount:"
                        Me.lb4.Text = Server.HtmlEncode(Request.QueryString("Amount"))
                        Me.tl5.Text = "Reference No of Transfer:"
                        Me.lb5.Text = Server.HtmlEncode(Request.QueryString("Ref"))
                    End If
                    Me.tl6.Text = "Date:"
                    Me.lb6.Text = Server.HtmlEncode(Request.QueryString("dt"))

            End Select
        Catch myEx As Exception

            ' Any conversion or lookup error is rethrown to the page's caller unchanged.
            Throw myEx
        End Try
    End Sub

    ''' <summary>
    ''' Goes back to the form matching the same C value, with 1 and 7 both returning to the credit
    ''' page; any other C matches no case and the receipt stays displayed.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Select Case CInt(Request.QueryString("C"))
            Case 1, 7
                Server.Transfer("frmCreditAcc.aspx")
            Case 2
                Server.Transfer("frmNewUser.aspx")
            Case 3
                Server.Transfer("frmSendSMSGroup.aspx")
            Case 4
                Server.Transfer("frmSendSMSList.aspx")
            Case 5
                Server.Transfer("frmSendSMSInd.aspx")
            Case 6
                Server.Transfer("frmUpdateUser.aspx")
        End Select

    End Sub

End Class
