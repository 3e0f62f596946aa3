''' <summary>
''' The menu of the masters: loads the menu of whoever is on the page at Init, early enough for
''' that menu's own events (logon, logout) to fire on postback.
''' </summary>
Public Class Menu1
    Inherits System.Web.UI.UserControl

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        Dim menu As String
        If Session("UserID") Is Nothing Then
            menu = "MenuDefault.ascx"
        Else
            Select Case CInt(Session("Access"))
                Case 4, 5
                    menu = "MenuSpec.ascx"
                Case 1, 2, 12
                    menu = "MenuAdmin.ascx"
                Case Else
                    menu = "MenuUser.ascx"
            End Select
        End If
        Controls.Add(LoadControl("~/" & menu))
    End Sub

End Class
