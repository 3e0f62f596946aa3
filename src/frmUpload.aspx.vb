Imports System.IO
Imports System.Web.UI.WebControls

' Serves frmUploadGroup.aspx (members of Session("GroupName")) and frmUploadInd.aspx
' (individuals): the page's own path tells which one it is and where to return.
Public Class frmUpload
    Inherits System.Web.UI.Page

    Protected WithEvents FileUpload1 As Global.System.Web.UI.WebControls.FileUpload
    Protected WithEvents btnUpload As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When Session("UserID") holds nothing, Server.Transfer ends this request's processing, so
        ' a visitor who has not logged on never reaches the lines below.
        If Session("UserID") = Nothing Then
            Server.Transfer("Default.aspx")
        End If
        lblError.Text = ""
    End Sub

    Private Sub btnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpload.Click
        Dim grName As String = ""
        Dim back As String = "frmPhIndivid.aspx"
        ' Lower-casing the path makes the match ignore the URL's case. Any other path counts as an
        ' upload of individuals, with an empty group name and a return to frmPhIndivid.aspx.
        If Request.Path.ToLower().EndsWith("frmuploadgroup.aspx") Then
            grName = Trim(Session("GroupName"))
            back = "frmPhGroups.aspx"
        End If
        If Not FileUpload1.HasFile Then
            lblError.Text = "Choose a file."
            Exit Sub
        End If
        Try
            ' UploadGrFile deletes the file once it has read it.
            Dim tmpFile As String = Path.GetTempFileName()
            FileUpload1.SaveAs(tmpFile)
            xmlCmd.UploadGrFile(tmpFile, grName, Session("UserID"), Session("xsdPath"))
        Catch ex As Exception
            ' On a failure the message stays on the page and there is no redirect.
            lblError.Text = ex.Message
            Exit Sub
        End Try
        Response.Redirect(back)
    End Sub

End Class
