''' <summary>
''' A user control that shows the signed-in user and a credit figure, and offers a log-out link. On
''' the first load it calls dbUserAdmin.DebitAccount with zero amounts and shows the integer it
''' returns. When Session("credit") is "-1", that call uses the owner's ID; otherwise it uses the
''' user's own ID. The result is cached in Session("cr"), and postbacks read the cache instead of
''' calling again. Any exception while reading credit is swallowed, leaving the label as it was.
''' Logging out abandons the session and transfers to Default.aspx.
''' </summary>
Public Class MenuAdmin
    Inherits System.Web.UI.UserControl

    Protected WithEvents lblCredit2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblLogged As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCredit As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCredit1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Link1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Hyp1 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp2 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp3 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp4 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp5 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp6 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp7 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp8 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp9 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp10 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp11 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp18 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp12 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp16 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp17 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp14 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp15 As Global.System.Web.UI.WebControls.HyperLink

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim credit As Integer
        Dim user As String
        ' Session keys ignore case, so this reads the value logon stores as Session("Credit"); a
        ' "-1" there makes the credit come from the owner's account.
        If Session("credit") = "-1" Then

            user = Session("owner")
        Else
            user = Session("UserID")
        End If

        Try

            If Not Page.IsPostBack Then
                ' This runs only on first display, so the call is made once per visit to the page
                ' rather than on every postback.
                credit = dbUserAdmin.DebitAccount(user, 0, 0, 1)
                lblLogged.Text = " " + Session("UserID")

                lblCredit1.Text = credit
                Session("cr") = credit
            Else
                ' On a postback the cached value is used; if nothing was cached, the label gets no
                ' number.
                lblCredit1.Text = Session("cr")
            End If

        Catch ex As Exception
        End Try

        If Session("Access") = 12 Then
        End If

    End Sub

    Private Sub Link1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Link1.Click
        Session.Abandon()
        ' Abandon takes effect only when the request ends, so these keys are cleared now so the
        ' rest of this request no longer sees a signed-in user.
        Session("Access") = Nothing
        Session("UserID") = Nothing
        Server.Transfer("Default.aspx")
    End Sub

End Class
