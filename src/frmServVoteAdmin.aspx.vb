Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Configuration


''' <summary>
''' Page for managing votesetup rows and reporting vote counts. Rows are edited in the DataGrid
''' dgrid1, and counts are shown in the GridView dgReport, which can be exported to Excel. State
''' that must survive postbacks is kept in Session: UserID and access come from elsewhere, while
''' this page writes strSQL, Title, GridView and Total so that paging, the header row, the footer
''' and export can reuse the last report query.
''' </summary>
Public Class frmServVoteAdmin
    Inherits System.Web.UI.Page

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' These three fields are rebuilt on every request. ReloadGrid fills them, and dgrid1_Delete
    ''' reads dView.Count right after calling ReloadGrid.
    ''' </summary>
    Private dTable As New DataTable()
    Private dView As DataView
    Private dSet As DataSet

    ''' <summary>
    ''' Inside this page the unqualified name ConfigurationManager resolves to this nested class, so
    ''' the data calls below spell out System.Configuration.ConfigurationManager to read strConn.
    ''' </summary>
    Public NotInheritable Class ConfigurationManager
        Public strConn As String = ConfigurationSettings.AppSettings("strConn")
    End Class

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Without a UserID in Session the request is handed to Default.aspx before any data is loaded.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        If Session("UserID") = Nothing Then
            Server.Transfer("Default.aspx")
        End If
        Me.MaintainScrollPositionOnPostBack = True


        ' The labels are cleared on every request, so a message appears only on the postback whose
        ' handler set it.
        lblError.Text = ""
        lblInfo.Text = ""
        lblError1.Text = ""


        ' Grid and list data are loaded only on first display. On postbacks the controls keep
        ' their state and each handler rebinds what it changes.
        If Not Page.IsPostBack Then
            Try
                ReloadGrid()
                ReloadComp()
            Catch ex As Exception
                lblError.Text = ex.Message
            End Try
            ' Only access level 12 sees the Add New link. ReloadGrid repeats this check and also
            ' hides grid column 7.
            If Session("access") <> 12 Then
                lbtnAddNew.Visible = False
            Else
                lbtnAddNew.Visible = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' Edit mode is cleared because EditItemIndex is a position on the page, and it would point at
    ''' a different row on the new page.
    ''' </summary>
    Public Sub dgrid1_Page(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs)
        Try
            dgrid1.EditItemIndex = -1
            dgrid1.CurrentPageIndex = e.NewPageIndex
            ReloadGrid()
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try

    End Sub
    Public Sub dgrid1_Edit(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        Try
            ' A second Edit click while another row is open is ignored, so at most one row is in
            ' edit mode.
            If dgrid1.EditItemIndex = -1 Then
                dgrid1.EditItemIndex = CInt(e.Item.ItemIndex)
                ReloadGrid()
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Saves the row being edited. An empty lbl1 id marks a row created in memory by dgrid1_Add,
    ''' which is inserted; any other id updates that record. Every text value has its single quotes
    ''' doubled before it is placed in the SQL.
    ''' </summary>
    Public Sub dgrid1_Update(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        Dim strSQL As String
        Dim strID, strUserID, strVoteName, strBeginT, strEndT, strSMSReply, strReplySMS As String

        Dim bError As Boolean = False
        Try
            strUserID = Trim(CType(e.Item.FindControl("txt0"), TextBox).Text)
            If Len(Trim(strUserID)) = 0 Then
                lblError.Text = " UserID must not be left blank. "
                bError = True
            End If

            strVoteName = CType(e.Item.FindControl("txt1"), TextBox).Text
            If Len(Trim(strVoteName)) = 0 Then
                lblError.Text += " VoteName must not be left blank. "
                bError = True
            End If
            strBeginT = CType(e.Item.FindControl("txt2"), TextBox).Text
            strEndT = CType(e.Item.FindControl("txt3"), TextBox).Text
            If Not IsDate(Trim(strBeginT)) Then
                bError = True
                lblError.Text += "BeginDateTime is not a valid date. "
            End If
            If Not IsDate(Trim(strEndT)) Then
                bError = True
                lblError.Text += "EndDateTime is not a valid date. "
            End If
            strSMSReply = CType(e.Item.FindControl("txt4"), TextBox).Text
            strReplySMS = CType(e.Item.FindControl("txt5"), TextBox).Text

            strID = CType(e.Item.FindControl("lbl1"), Label).Text

            ' All checks run before this exit, so the user sees every error at once while the row
            ' stays in edit mode.
            If bError Then
                Exit Sub
            End If
            If strID <> "" Then
                strSQL = "Update votesetup set "
                strSQL += "uid='" & Replace(strUserID, "'", "''") & "', "
                strSQL += "voteid='" & Replace(strVoteName, "'", "''") & "', "
                strSQL += "begint='" & Replace(strBeginT, "'", "''") & "',"
                strSQL += "endt='" & Replace(strEndT, "'", "''") & "',"
                strSQL += "smsreply='" & Replace(strSMSReply, "'", "''") & "',"
                strSQL += "ReplyIfNotInList='" & Replace(strReplySMS, "'", "''") & "' "
                strSQL += " where id=" & strID
                dbCmds.UpdateQuery(System.Configuration.ConfigurationManager.AppSettings("strConn"), strSQL)
            Else
                strSQL = "insert into votesetup (voteid,begint,endt,SMSreply,ReplyIfNotInList,uid) values "
                strSQL += "('" & Replace(strVoteName, "'", "''") & "','" & Replace(strBeginT, "'", "''") & "','" & Replace(strEndT, "'", "''") & "','" & Replace(strSMSReply, "'", "''") & "','" & Replace(strReplySMS, "'", "''") & "','" & Replace(strUserID, "'", "''") & "')"
                dbCmds.InsertQuery(System.Configuration.ConfigurationManager.AppSettings("strConn"), strSQL)
            End If
            ' Edit mode is cleared before the reload, so the saved row comes back read-only.
            dgrid1.EditItemIndex = -1

            ReloadGrid()
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try

    End Sub
    ''' <summary>
    ''' Leaving edit mode and reloading from the database also drops an unsaved row added by
    ''' dgrid1_Add, because that row exists only in memory.
    ''' </summary>
    Public Sub dgrid1_Cancel(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        Try
            dgrid1.EditItemIndex = -1
            ReloadGrid()
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Appends a blank row to a fresh copy of the data without saving it, then moves to the last
    ''' page with that row in edit mode. The row reaches the database only through dgrid1_Update.
    ''' </summary>
    Public Sub dgrid1_Add(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim nRow As System.Data.DataRow
        Dim strSQL As String
        If Session("UserID") = "sa" Then
            strSQL = "select id,uid,VoteId,begint,endt,SMSreply,ReplyIfNotInList from votesetup"
        Else
            strSQL = "select id,uid,VoteId,begint,endt,SMSreply,ReplyIfNotInList from votesetup where uid='" & Replace(CStr(Session("UserID")), "'", "''") & "'"
        End If
        dSet = dbCmds.SelectQuery(System.Configuration.ConfigurationManager.AppSettings("strConn"), strSQL)
        nRow = dSet.Tables(0).NewRow()
        dgrid1.Visible = True
        ' The indexes follow the select's column order: 1 is uid, 3 begint, 4 endt, 5 SMSreply and
        ' 6 ReplyIfNotInList. Column 0 (id) is left unset, so lbl1 is empty and Update chooses
        ' insert.
        nRow(1) = ""
        nRow(1) = ""
        nRow(3) = "12-12-06 00:00"
        nRow(4) = "12-12-06 00:00"
        nRow(5) = ""
        nRow(6) = ""
        dSet.Tables(0).Rows.Add(nRow)

        dView = New DataView(dSet.Tables(0))

        Try
            Dim nPageNo, remainder As Integer

            ' The view always holds at least the new row. With PageSize 10, a count of 4 gives
            ' page 1 with edit index 3. A count of exactly 10 gives remainder 10 and edit index 9.
            If dView.Count <= dgrid1.PageSize Then
                nPageNo = 1
                remainder = dView.Count
            Else
                ' With PageSize 10 and 23 rows, the remainder is 3 and nPageNo is Int(2.3)+1 = 3,
                ' so page index 2 opens with edit index 2. With 20 rows, the remainder is 0 and
                ' nPageNo is 2, so edit index 9 is the last item.
                remainder = dView.Count Mod dgrid1.PageSize
                If remainder = 0 Then
                    nPageNo = Int(dView.Count / dgrid1.PageSize)
                Else
                    nPageNo = Int(dView.Count / dgrid1.PageSize) + 1
                End If
            End If
            dgrid1.CurrentPageIndex = nPageNo - 1
            If remainder = 0 Then
                dgrid1.EditItemIndex = dgrid1.PageSize - 1
            Else
                dgrid1.EditItemIndex = remainder - 1
            End If
            dgrid1.DataSource = dView
            dgrid1.DataBind()
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the clicked record, then picks which page to show. Nothing happens while a row is
    ''' being edited.
    ''' </summary>
    Public Sub dgrid1_Delete(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        Dim strSQL, strID As String
        Dim nPageNo As Integer

        If dgrid1.EditItemIndex <> -1 Then Exit Sub
        ' Reloading first makes dView hold the rows as they were before the delete, so dView.Count
        ' below includes the deleted row.
        ReloadGrid()

        ' DataSetIndex is the row's position across all pages, not within the current page.
        Dim nRowIndex As Integer = e.Item.DataSetIndex

        strID = CType(e.Item.FindControl("lbl1"), Label).Text
        ' CInt throws on a non-numeric id. This line and the delete run before the Try, so their
        ' errors do not reach lblError.
        strSQL = "Delete votesetup where id=" & CInt(strID)
        dbCmds.DeleteQuery(System.Configuration.ConfigurationManager.AppSettings("strConn"), strSQL)
        Try
            ' Any row from the first page keeps the grid on page 1.
            If nRowIndex < dgrid1.PageSize Then
                nPageNo = 1
            Else
                Dim remainder As Integer = nRowIndex Mod dgrid1.PageSize
                ' Only the last row alone on its page leaves that page empty.
                If remainder = 0 And nRowIndex = dView.Count - 1 Then
                    ' With PageSize 10 and 21 rows, deleting index 20 gives remainder 0 as the
                    ' last row, so nPageNo is 2. Deleting index 20 of 25 stays on page 3, and
                    ' deleting index 15 gives Int(1.5)+1 = 2.
                    nPageNo = Int(nRowIndex / Int(dgrid1.PageSize))
                Else
                    nPageNo = Int(nRowIndex / Int(dgrid1.PageSize)) + 1
                End If
            End If
            dgrid1.CurrentPageIndex = nPageNo - 1
            ReloadGrid()
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub
    Private Sub dgrid1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        dgrid1.EditItemIndex = -1
        ReloadGrid()
    End Sub
    ''' <summary>
    ''' The user "sa" sees every votesetup row, and any other user sees only rows whose uid matches
    ''' their UserID. The empty case still binds, so the grid is cleared as well as hidden.
    ''' </summary>
    Private Sub ReloadGrid()
        Dim strSql As String

        If Session("UserID") = "sa" Then
            strSql = "select id,uid,VoteId,begint,endt,SMSreply,ReplyIfNotInList from votesetup"
        Else
            strSql = "select id,uid,VoteId,begint,endt,SMSreply,ReplyIfNotInList from votesetup where uid='" & Replace(CStr(Session("UserID")), "'", "''") & "'"
        End If
        Try

            dSet = dbCmds.SelectQuery(System.Configuration.ConfigurationManager.AppSettings("strConn"), strSql)
            dTable = dSet.Tables(0)
            dView = New DataView(dSet.Tables(0))

            If dView.Count = 0 Then
                lblInfo.Text = "Table VoteSetup Empty"
                dgrid1.Visible = False
                dgrid1.DataSource = dView
                dgrid1.DataBind()
                Exit Sub
            End If
            dgrid1.Visible = True
            If Session("access") <> 12 Then
                dgrid1.Columns(7).Visible = False
                lbtnAddNew.Visible = False
            Else
                lbtnAddNew.Visible = True

            End If
            dgrid1.DataSource = dView
            dgrid1.DataBind()
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Fills dList1 with vote ids for the current user. The two fixed entries are inserted after
    ''' binding at positions 0 and 1, and btnSelect_Click relies on both that position and the exact
    ''' text "All Voting Services".
    ''' </summary>
    Private Sub ReloadComp()
        Try
            dList1.Items.Clear()

            Dim list As ArrayList = dbUserAdmin.GetVoteID(Session("UserID"))
            If list.Count = 0 Then
                ' With no ids, this placeholder is item 0, so choosing it also triggers the
                ' "Select Voting Service!" message.
                dList1.Items.Add("Voting Services Empty")
                Exit Sub
            End If

            dList1.DataSource = list
            dList1.DataBind()
            dList1.Items.Insert(0, New ListItem("--Choose Voting Service--"))
            dList1.Items.Insert(1, New ListItem("All Voting Services"))
        Catch ex As Exception
            lblError1.Visible = True
            lblError1.Text = ex.Message
        End Try
    End Sub
    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim strSql As String

        ' Index 0 is the prompt entry, or the placeholder when the list is empty.
        If dList1.SelectedIndex = 0 Then
            lblError1.Text = "Select Voting Service!"
            Exit Sub
        End If
        ' Level 12 reads every row in votes. Other users are limited to vote ids that appear in
        ' their own votesetup rows, and a chosen service narrows either query further.
        If Session("Access") = 12 Then
            strSql = "Select VoteID as VoteServName,name as VotedFor, cnt as counter from votes "
            If dList1.SelectedValue <> "All Voting Services" Then
                strSql += " where voteid='" & Replace(Trim(dList1.SelectedItem.Text), "'", "''") & "' "
            End If
        Else ' Role 4 and 0
            strSql = "Select VoteID as VoteServName,name as VotedFor, cnt as counter from votes " &
            "where voteid in (select voteid from votesetup where uid='" & Replace(CStr(Session("UserID")), "'", "''") & "') "
            If dList1.SelectedValue <> "All Voting Services" Then
                strSql += " and voteid='" & Replace(Trim(dList1.SelectedItem.Text), "'", "''") & "' "
            End If

        End If

        ' The query and title are kept in Session because paging reruns the query and RowDataBound
        ' reads the title on later requests.
        Session("strSQL") = strSql
        dgReport.PageIndex = 0
        Dim strTitle As String = "Records from Voting "
        If dList1.SelectedIndex > 0 Then
            strTitle += dList1.SelectedValue
        End If
        Session("Title") = strTitle

        DisplayGrid(strSql)

    End Sub
    ''' <summary>
    ''' Runs the report query and binds dgReport. On success it stores the whole DataSet and its row
    ''' count in Session for export and the footer total. With no rows it hides the grid and leaves
    ''' those Session values as they were.
    ''' </summary>
    Private Sub DisplayGrid(ByVal strSQL As String)
        Dim dsResult As New DataSet()

        Try

            dsResult = dbCmds.SelectQuery(System.Configuration.ConfigurationManager.AppSettings("strConn"), strSQL)
            Dim dView1 As New DataView(dsResult.Tables(0))
            If dView1.Count = 0 Then
                dgReport.Visible = False
                lblError1.Text = "There is no data for the selection!"
                Exit Sub
            End If
            dgReport.Visible = True
            Session("GridView") = dsResult
            ' This is the count across all pages, not just the rows shown on the current page.
            Session("Total") = dsResult.Tables(0).Rows.Count

            dgReport.DataSource = dView1
            dgReport.DataBind()
        Catch ex As Exception
            lblError1.Visible = True
            lblError1.Text = ex.Message
        End Try
    End Sub

    Protected Sub dgReport_RowDataBound(ByVal sender As Object, _
    ByVal e As GridViewRowEventArgs) Handles dgReport.RowDataBound
        ' For the header, an extra row holding the HTML-encoded title is inserted above the grid's
        ' column headers. Its ColumnSpan is taken from the header's cell count, so it spans every
        ' column.
        If e.Row.RowType = DataControlRowType.Header Then
            Dim headerRow As New GridViewRow(0, -1, _
            DataControlRowType.Header, DataControlRowState.Normal)

            Dim headerCell As New TableHeaderCell()
            headerCell.HorizontalAlign = HorizontalAlign.Center
            headerCell.Text = Server.HtmlEncode(CType(Session("Title"), String))

            headerRow.Controls.Add(headerCell)
            DirectCast(dgReport.Controls(0), Table).Rows.AddAt(0, headerRow)
            headerCell.ColumnSpan = e.Row.Cells.Count
        End If
        ' The footer's first cell is stretched across the row and shows the Session total.
        If e.Row.RowType = DataControlRowType.Footer Then
            e.Row.Cells(0).ColumnSpan = e.Row.Cells.Count
            e.Row.Cells(0).Text = ""
            e.Row.Cells(0).Text = "Total: " & Session("Total").ToString
        End If

    End Sub

    Private Sub dgReport_PageIndexChanging(ByVal sender As Object, _
    ByVal e As GridViewPageEventArgs) Handles dgReport.PageIndexChanging
        ' The grid keeps no data between requests, so the stored query is run again for the new
        ' page.
        dgReport.PageIndex = e.NewPageIndex()
        DisplayGrid(Session("strSQL"))
    End Sub
    Protected Sub btnExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExcel.Click
        Dim dsGrid As DataSet = Session("GridView")
        ExportFile(3)
    End Sub

    ''' <summary>
    ''' Format 3 sends an Excel attachment and 2 a Word one, while 1 sets no headers. The grid is
    ''' rendered as HTML with paging off, so every row from the stored DataSet is included.
    ''' </summary>
    Private Sub ExportFile(ByVal format As Integer)
        Dim frm As New HtmlForm()

        ' Clearing the buffered output means the download holds only the style and the grid
        ' markup.
        Response.Clear()

        Select Case format
            Case 1
            Case 2
                Response.AddHeader("content-disposition", "attachment;filename=Report.doc")
                Response.Charset = ""
                Response.ContentType = "application/vnd.word"
            Case 3
                Response.AddHeader("content-disposition", "attachment;filename=Report.xls")
                Response.Charset = ""
                Response.ContentType = "application/vnd.ms-excel"
        End Select

        Dim sw As New StringWriter()
        Dim hw As New HtmlTextWriter(sw)

        ' Render the grid into the writer
        Dim style As String = "<style>.text { mso-number-format:\@; } </style>"
        dgReport.AllowPaging = False
        dgReport.DataSource = Session("GridView")
        dgReport.DataBind()
        dgReport.RenderControl(hw)
        ' Render the htmlwriter into the response
        Response.Write(style)
        Response.Write(sw.ToString())
        ' Response.End stops the request once the file has been written.
        Response.End()
        dgReport.AllowPaging = True
        dgReport.DataBind()
    End Sub

    ''' <summary>
    ''' RenderControl on dgReport outside a server form would otherwise fail this check. The empty
    ''' override skips it so ExportFile can render the grid.
    ''' </summary>
    Public Overrides Sub VerifyRenderingInServerForm(ByVal ctrl As Control)
    End Sub

End Class
