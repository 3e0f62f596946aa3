''' <summary>
''' Shows the logged-in name and a credit figure in a menu control and, for sub-users, limits which
''' menu links can be used. When the session credit flag is "-1", the owner's account is used and
''' the sub-user's permission string goes to set_menu; otherwise the session user ID is used. Credit
''' is read through dbUserAdmin.DebitAccount on the first request and cached in Session("cr") for
''' postbacks. The logout link ends the session and transfers to Default.aspx.
''' </summary>
Public Class MenuUser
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
    Protected WithEvents Hyp9 As Global.System.Web.UI.WebControls.HyperLink

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init

        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        'Put user code to initialize the page here
        Dim udet As UserDetails
        Dim user As String
        udet = Session("myUser")
        ' Only this branch calls set_menu, so for other users the links keep the enabled state
        ' given in the markup.
        If Session("credit") = "-1" Then
            user = Session("owner")
            set_menu(udet.SubUser)
        Else
            user = Session("UserID")
        End If
        Dim cred As Integer
        ' Any exception is swallowed, which leaves the labels unchanged.
        Try
            If Not (Page.IsPostBack) Then

                cred = dbUserAdmin.DebitAccount(user, 0, 0, 1)
                lblLogged.Text = "Logged in as: " + Session("UserID")
                lblCredit1.Text = cred
                Session("cr") = cred
            Else
                lblCredit1.Text = Session("cr")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Link1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Link1.Click
        Session.Abandon()
        ' Abandon takes effect only when the request ends, and Server.Transfer stays in the same
        ' request, so these keys are cleared explicitly.
        Session("Access") = Nothing
        Session("UserID") = Nothing
        Server.Transfer("Default.aspx")
    End Sub

    Private Function set_menu(ByVal str As String)
        ' Every link starts disabled, and the loop below only turns links on.
        Hyp1.Enabled = False
        Hyp2.Enabled = False
        Hyp3.Enabled = False
        Hyp4.Enabled = False
        Hyp5.Enabled = False
        Hyp6.Enabled = False

        ' An empty string falls back to "124", which enables Hyp1 through Hyp6.
        If Len(str) = 0 Then
            str = "124"
        End If
        Dim characters As Char() = str.ToCharArray
        Dim myletter As String
        ' For example, "35" enables only Hyp2 and Hyp3. Characters other than 1 to 5 are ignored,
        ' and Hyp7 and Hyp9 are never changed.
        For Each letter As Char In characters
            myletter = letter.ToString

            If myletter = "1" Then
                Hyp1.Enabled = True
                Hyp4.Enabled = True
            ElseIf myletter = "2" Then
                Hyp2.Enabled = True
                Hyp5.Enabled = True
            ElseIf myletter = "3" Then
                Hyp2.Enabled = True
            ElseIf myletter = "4" Then
                Hyp3.Enabled = True
                Hyp6.Enabled = True
            ElseIf myletter = "5" Then
                Hyp3.Enabled = True
            End If
        Next
    End Function

End Class
