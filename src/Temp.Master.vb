' Master page code-behind whose Load handler is empty, so loading adds no behavior.
Partial Public Class TempNew
    Inherits System.Web.UI.MasterPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
