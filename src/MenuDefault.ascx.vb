Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

''' <summary>
''' A login control that signs the visitor in and sends them to a page chosen by access level. Every
''' load clears Session("UserID"), so showing this control drops any earlier sign-in. On the first
''' display, the user ID box gets focus. Logon_Click first calls Tools.CheckCredetials on the
''' trimmed inputs and rejects the login when it returns True. Otherwise it loads the user's record
''' and compares its PIN with the typed password. On a match, it copies the record's fields into the
''' session before transferring.
''' </summary>
Public Class MenuDefault
    Inherits System.Web.UI.UserControl

    Protected WithEvents lblerror As Global.System.Web.UI.WebControls.Label
    Protected WithEvents UserID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents password As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents logon As Global.System.Web.UI.WebControls.Button
    Protected WithEvents LnkBtnContact As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents td1 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("UserID") <> Nothing Then
            Session("UserID") = Nothing
        End If
        If Not Page.IsPostBack Then
            Page.SetFocus(Me.UserID)

        End If

        ' Load runs before the click handler, so this clears old messages while still letting
        ' Logon_Click set a new one for the same request.
        Me.lblerror.Text = ""
    End Sub

    Private Sub Logon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles logon.Click
        Dim result As Boolean = False
        result = Tools.CheckCredetials(Trim(UserID.Text), Trim(password.Text))
        If result = True Then
            lblerror.Text = "Invalid Credentials."
        Else

            ' Server.Transfer ends the request by raising ThreadAbortException, and the catch
            ' filter lets that pass so a successful login is not shown as an error.
            Try
                Dim smtpServer As String = ""
                Dim user As String = ""
                Dim password As String = ""
                Dim emailPort As Integer = 10
                Dim edit As String = ""

                Dim email As String = ""

                Dim item As UserDetails = dbUserAdmin.SelectUserDetails(UserID.Text)

                ' A record whose UID is Nothing is treated as no such user.
                If Not item.UID = Nothing Then

                    If item.PIN <> Trim(Me.password.Text) Then
                        lblerror.Text = "User details are incorrect."
                        ' Exit Try leaves the handler with the error text set and the session
                        ' untouched.
                        Exit Try
                    Else


                        ' The whole record and its separate fields are both kept, and the menu
                        ' controls read Credit, Owner, Access and UserID from here.
                        Session("myUser") = item
                        Session("SourceAddr") = item.SourceAddr

                        Session("Credit") = item.AllowedSMS
                        Session("Owner") = item.Owner
                        Session("access") = item.Access
                        Session("UserID") = Trim(Me.UserID.Text)
                        ' This stores the full disk path of mtc.xsd in the site root.
                        Session("xsdPath") = Server.MapPath("~/") + "mtc.xsd"
                        Session("SubUser") = item.SubUser

                        ' Access 4 goes to the history page and 5 to the credit account page;
                        ' every other level lands on Empty.aspx.
                        If item.Access = 4 Then
                            Server.Transfer("frmHistoryMain.aspx")
                        ElseIf item.Access = 5 Then
                            Server.Transfer("frmCreditAcc.aspx")
                        Else

                            If edit = "yes" AndAlso Len(email) > 0 Then

                                Dim message As String = "SUB:" + email + ",MiteDex," + Session("UserID") + ",Your are logged in MiteDex web account ;"
                                queue.sendq("txt", message)

                            End If

                            Server.Transfer("Empty.aspx")

                        End If


                    End If
                Else
                    lblerror.Text = "User details are incorrect."
                    lblerror.Visible = True
                End If
            Catch ex As Exception When Not TypeOf ex Is Threading.ThreadAbortException

                lblerror.Text = ex.Message
                lblerror.Visible = True

            End Try
        End If

    End Sub


    Protected Sub LnkBtnContact_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LnkBtnContact.Click
        Server.Transfer("frmContactUs.aspx")
    End Sub

End Class
