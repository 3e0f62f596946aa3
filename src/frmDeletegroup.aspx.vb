Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration.ConfigurationManager
Imports MiteDex.xmlCmd
Public Class frmDeletegroup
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        If Session("UserID") = Nothing Then
            Server.Transfer("Default.aspx")
        End If
        ' The group name is encoded for display. btnDelete_Click decodes the label again to
        ' recover the exact name to match.
        lbl1.Text = Server.HtmlEncode(Request.QueryString("gr"))
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim count, i, lastRow As Integer
        ' Tables(0) holds one row per group name and Tables(1) holds members linked by their grn
        ' column.
        Dim ds As DataSet = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))
        Dim found As Boolean = False
        Dim grp As String = Server.HtmlDecode(lbl1.Text)
        Try
            lastRow = ds.Tables(0).Rows.Count - 1
            For i = 0 To lastRow
                ' Only the first matching group row is removed.
                If ds.Tables(0).Rows(i).Item("group") = grp Then
                    ds.Tables(0).Rows(i).Delete()
                    Exit For
                End If
            Next
            Dim dv As New DataView
            If Len(Trim(grp)) > 0 Then
                With dv
                    .Table = ds.Tables(1)
                    ' Quotes are doubled for the filter literal, so a group named O'Neil filters
                    ' on 'O''Neil'.
                    .RowFilter = "grn = '" & Replace(grp, "'", "''") & "'"
                End With
                If RBtn1.Checked Then

                    ' The count is captured first and index 0 is deleted each time, because every
                    ' delete removes that row from the filtered view.
                    count = dv.Count
                    For i = 1 To count
                        dv.Delete(0)
                    Next
                ElseIf RBtn2.Checked Then
                    ' Clearing grn drops the row out of the filter, so item 0 is always the next
                    ' match. The loop from 0 to Count-1 runs once per member.
                    count = dv.Count - 1
                    For i = 0 To count
                        Dim rowView As DataRowView = dv.Item(0)
                        rowView.Item("grn") = ""
                    Next
                End If
            End If
            ' The whole DataSet, with the group and its member changes, is written back for this
            ' user.
            xmlCmd.WriteData(Session("UserID"), ds)
            Dim loc As String = "frmPhGroups.aspx"
            ' Passing False lets the request continue instead of aborting inside the Try, so the
            ' Catch does not see an abort exception.
            Response.Redirect(loc, False)
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' These two handlers keep the radio buttons mutually exclusive on the server side.
    ''' </summary>
    Private Sub RBtn1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBtn1.CheckedChanged
        RBtn1.Checked = True
        RBtn2.Checked = False
    End Sub

    Private Sub RBtn2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBtn2.CheckedChanged
        RBtn1.Checked = False
        RBtn2.Checked = True
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Leaves without writing, so the stored data is unchanged.
        Response.Redirect("frmPhGroups.aspx")
    End Sub

End Class
