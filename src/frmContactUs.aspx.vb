' Contact form page that checks four text boxes and sends their contents as an e-mail through the
' SMTP host named in app settings. Page_Load clears every message label on each request, so any
' message shown comes from the current postback's handler. The submit handler first calls
' ValidateFields, which records its outcome in the "validate" view-state entry, and then reads
' that entry to decide whether to send. The reset button empties the inputs.
Imports System.Net.Mail

Partial Public Class frmContactUs
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Focus moves to the name box only on the first request, not after postbacks.
        If Page.IsPostBack = False Then
            Page.SetFocus("txtName")
        End If
        ' Page_Load runs before the click handlers, so clearing here keeps messages from an
        ' earlier request from carrying over.
        lblInfo.Text = ""
        lblError.Text = ""
        lbl1.Text = ""
        lbl2.Text = ""
        lbl3.Text = ""
        lbl4.Text = ""
        ' Put user code to initialize the page here

    End Sub

    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        ValidateFields()

        ' If any field failed, its label already holds the reason and nothing is sent.
        If ViewState("validate") = False Then
            Exit Sub
        End If

        Dim Mailmsg As New MailMessage()
        Dim smtpSubmit As SmtpClient
        Dim body As String
        Dim smtphost As String

        smtphost = System.Configuration.ConfigurationManager.AppSettings("SMTP")

        Mailmsg.From = New MailAddress(System.Configuration.ConfigurationManager.AppSettings("Mailfrom"))

        Mailmsg.To.Add(System.Configuration.ConfigurationManager.AppSettings("Mailto"))

        ' The body lists name, user id (or a note when the session has none), e-mail and subject,
        ' then the message on its own line.
        body = "From: " + Trim(txtName.Text) + vbCrLf + "UserID: "
        If Session("UserID") = Nothing Then
            body = body + " The user is not logged in. " + vbCrLf
        Else
            body += Session("UserID") + vbCrLf
        End If

        body = body & "E-mail address: " & txtEmail.Text & vbCrLf
        body = body & "Subject: " & txtSub.Text & vbCrLf

        Mailmsg.Subject = Trim(txtSub.Text)
        Mailmsg.Body = body & "Message: " & vbCrLf & Trim(txtMsg.Text)

        smtpSubmit = New SmtpClient(smtphost)

        ' A failed send shows the exception text in lblError; Finally disposes the message and
        ' client either way.
        Try
            smtpSubmit.Send(Mailmsg)
            lblInfo.Text = "Your E-mail has been sent."
        Catch objException As Exception
            lblError.Text = objException.Message
        Finally
            Mailmsg.Dispose()
            smtpSubmit.Dispose()
        End Try

    End Sub

    Private Function ValidateFields() As Boolean
        Dim FieldsOK As Boolean
        ' Each failing check below fills its own label, so all problems show at once instead of
        ' stopping at the first.
        ViewState("validate") = True

        lbl1.Text = ""
        lbl2.Text = ""
        lbl3.Text = ""
        lbl4.Text = ""

        'Set flag to true, assume everything OK
        FieldsOK = True

        'Validate Field 1 for Null
        If Trim(txtName.Text) = "" Then
            FieldsOK = False
            lbl1.Text = "Name must not be left blank!"
        End If

        'Validate Field 2 for Null
        If txtEmail.Text = "" Then
            FieldsOK = False
            lbl2.Text = "Email must not be left blank"
        Else
            If Not txtEmail.Text Like "*@*.*" Then
                FieldsOK = False
                lbl2.Text = "Email is not in a correct format"
            End If
        End If

        'Validate Field 3 for Null
        If Trim(txtSub.Text) = "" Then
            FieldsOK = False
            lbl3.Text = "Subject must not be left blank!"
        End If

        'Validate Field 4 for Null
        If Trim(txtMsg.Text) = "" Then
            FieldsOK = False
            lbl4.Text = "Message must not be left blank!"
        End If


        ' Only failure writes False here, so the True set above stands when all four checks pass.
        If FieldsOK = False Then
            ViewState("validate") = False
        End If

    End Function

    ''' <summary>
    ''' The per-field labels are not cleared here; Page_Load already empties them on this postback.
    ''' </summary>
    Private Sub ResetText()
        lblInfo.Text = ""
        lblError.Text = ""
        txtName.Text = ""
        txtEmail.Text = ""
        txtSub.Text = ""
        txtMsg.Text = ""
        btnSubmit.Enabled = True


    End Sub

    Private Sub BtnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ResetText()
    End Sub

End Class
