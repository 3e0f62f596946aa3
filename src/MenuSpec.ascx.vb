Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

''' <summary>
''' A signed-in menu header that shows the user and their credit, and adapts to the access level.
''' Users at level 4 see Hyp12 relabelled as SMS history, lose Hyp8 and the credit labels, and skip
''' the credit call. Other users get a credit figure from dbUserAdmin.DebitAccount on the first
''' load. That figure is cached in Session("cr") and reused on postbacks, and any exception while
''' fetching it is swallowed. Log-out abandons the session and returns to Default.aspx.
''' </summary>
Public Class MenuSpec
    Inherits System.Web.UI.UserControl

    Protected WithEvents lblCredit As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblLogged As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCredit2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCredit1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Link1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Hyp8 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp12 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents Hyp7 As Global.System.Web.UI.WebControls.HyperLink

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.lblLogged.Text = " " + Session("UserID")

        ' A missing Access entry converts to 0 here, so a visitor with no session is handled as a
        ' non-level-4 user.
        Dim intAccess As Integer = Session("Access")
        If intAccess = 4 Then
            Me.Hyp12.Text = "View SMS History"
            Me.Hyp8.Visible = False
            Me.lblCredit1.Visible = False
            Me.lblCredit.Visible = False
        End If

        Dim credit As Integer
        Dim user As String

        If Session("credit") = "-1" Then

            user = Session("owner")
        Else
            user = Session("UserID")
        End If

        ' Level 4 users never trigger the credit call, so Session("cr") is neither read nor
        ' written for them.
        If intAccess <> 4 Then


            Try

                If Not Page.IsPostBack Then

                    credit = dbUserAdmin.DebitAccount(user, 0, 0, 1)


                    Me.lblCredit1.Text = credit
                    Session("cr") = credit
                Else
                    Me.lblCredit1.Text = Session("cr")
                End If


            Catch ex As Exception

            End Try

        End If

    End Sub


    Protected Sub Link1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Link1.Click

        Session.Abandon()
        ' These are cleared because Abandon only ends the session after this request finishes.
        Session("Access") = Nothing
        Session("UserID") = Nothing

        Server.Transfer("Default.aspx")

    End Sub

End Class
