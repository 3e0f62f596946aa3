Imports Microsoft.VisualBasic
Imports System
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Collections
Imports System.Web.UI
Imports System.Configuration
Imports System.IO

''' <summary>
''' Admin page with two parts: a DataGrid that edits the user's compsetup rows, and a report grid
''' that queries competition entries, pages them, draws a random sample and exports to Excel. The
''' report keeps its state in Session between postbacks: strSQL, GridView, Total, Random,
''' Randomdset, RandomTotal and Title.
''' </summary>
Public Class frmServCompAdmin
    Inherits System.Web.UI.Page

    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblInfo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lbtnAddNew As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents UpdatePanel3 As Global.System.Web.UI.UpdatePanel
    Protected WithEvents dgrid1 As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents dList1 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnSelect As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnExcel As Global.System.Web.UI.WebControls.Button
    Protected WithEvents UpdatePanel5 As Global.System.Web.UI.UpdatePanel
    Protected WithEvents btnRandom As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtN As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtAns As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Ch1 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel
    Protected WithEvents UpdatePanel2 As Global.System.Web.UI.UpdatePanel
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CtrlFrom As ctrlCalendar
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CtrlTo As ctrlCalendar
    Protected WithEvents UpdatePanel4 As Global.System.Web.UI.UpdatePanel
    Protected WithEvents lblError1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents dgReport As Global.System.Web.UI.WebControls.GridView

    ''' <summary>
    ''' These fields are refilled on every request by ReloadGrid or dgrid1_Add. dgrid1_Delete reads
    ''' dView.Count, so dView must be reloaded before that read.
    ''' </summary>
    Dim dTable As New DataTable
    Dim dView As DataView
    Dim dSet As DataSet
    ''' <summary>
    ''' btnSelect_Click and BuildTitle fill these from the calendar controls. They hold the date
    ''' strings used in the report filter and in the title.
    ''' </summary>
    Public txtFrom As String
    Public txtTo As String


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A request without a UserID in session is handed to Default.aspx, and the rest of this
        ' page does not run for it.
        If Session("UserID") = Nothing Then
            Server.Transfer("Default.aspx")
        End If
        Me.MaintainScrollPositionOnPostBack = True
        lblError.Text = ""
        lblInfo.Text = ""
        Me.lblError1.Text = ""
        ' The grid, the dropdown, the access-based link visibility and the calendar defaults are
        ' set only on first load. Postbacks keep what view state restored.
        If Not Page.IsPostBack Then
            Try
                ReloadGrid()
                ReloadComp()
            Catch ex As Exception
                lblError.Text = ex.Message
            End Try
            '*****************User Access*************
            'access 12-all,21-user
            If Session("access") <> 12 Then
                Me.lbtnAddNew.Visible = False
            Else
                Me.lbtnAddNew.Visible = True
            End If
            ' The date-range panel starts hidden. Ch1_CheckedChanged shows it when the box is
            ' ticked.
            Me.UpdatePanel2.Visible = False
            'initial the strsql first and if press excel report without selection then will retrun no record
            Session("strSQL") = ""  ' initailize selection
            Dim CPH As ContentPlaceHolder
            CPH = CType(Me.Page.Master.FindControl("ContentPlaceHolder1"), ContentPlaceHolder)

            'initialise dates to today's date
            Dim dtToday As Date = Nothing
            ' Both calendars start on today's date, so a range filter ticked without picking dates
            ' starts from today in both controls.
            dtToday = Now.ToShortDateString
            Dim dtePK As ctrlCalendar
            dtePK = CType(UpdatePanel2.FindControl("CtrlFrom"), ctrlCalendar)
            dtePK.SetDate(dtToday)
            dtePK = CType(UpdatePanel2.FindControl("CtrlTo"), ctrlCalendar)
            dtePK.SetDate(dtToday)
        End If
    End Sub

    Public Sub dgrid1_Page(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs)
        Try
            ' Changing page leaves edit mode first, so the edit index cannot point at a row on the
            ' new page.
            dgrid1.EditItemIndex = -1
            dgrid1.CurrentPageIndex = e.NewPageIndex
            ReloadGrid()
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Public Sub dgrid1_Edit(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        Try
            ' An edit request is ignored while a row is already open for editing.
            If dgrid1.EditItemIndex = -1 Then
                dgrid1.EditItemIndex = CInt(e.Item.ItemIndex)
                ReloadGrid()
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Public Sub dgrid1_Update(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        Dim blnError As Boolean = False
        Dim strID, strSQL, strUserID, strCompName, strBeginT, strEndT, strSMSReply, strSendRef As String
        Try
            strUserID = CType(e.Item.FindControl("txt0"), TextBox).Text
            ' Every check runs before the abort below, so all problems are reported together in
            ' lblError.
            If Len(Trim(strUserID)) = 0 Then
                lblError.Text = " UserID must not be left blank. "
                blnError = True
            End If
            strCompName = CType(e.Item.FindControl("txt1"), TextBox).Text
            If Len(Trim(strCompName)) = 0 Then
                lblError.Text &= " Competition name must not be left blank. "
                blnError = True
            End If
            strBeginT = CType(e.Item.FindControl("txt2"), TextBox).Text
            strEndT = CType(e.Item.FindControl("txt3"), TextBox).Text
            ' IsDate accepts any text VB can parse as a date. The trimmed check passes, but the
            ' untrimmed original text is what gets written to the table.
            If Not IsDate(Trim(strBeginT)) Then
                blnError = True
                lblError.Text &= "BeginDateTime is not a valid date. "
            End If
            If Not IsDate(Trim(strEndT)) Then
                blnError = True
                lblError.Text &= "EndDateTime is not a valid date. "
            End If

            strSMSReply = CType(e.Item.FindControl("txt4"), TextBox).Text
            strSendRef = CType(e.Item.FindControl("txt5"), TextBox).Text
            strID = CType(e.Item.FindControl("lbl1"), Label).Text

            '---- if not ok, abort
            If blnError = True Then Exit Sub

            ' A blank lbl1 marks the unsaved row added by dgrid1_Add, whose id column is left
            ' unset, so that row is inserted. Any other row is updated by its id.
            If strID <> "" Then
                strSQL = "Update compsetup set "
                ' Each single quote is doubled so the value stays inside its SQL string literal.
                ' For example, it's becomes it''s.
                strSQL &= "uid='" & Replace(strUserID, "'", "''") & "', "
                strSQL &= "Compname='" & Replace(strCompName, "'", "''") & "', "
                strSQL &= "begint='" & Replace(strBeginT, "'", "''") & "',"
                strSQL &= "endt='" & Replace(strEndT, "'", "''") & "',"
                strSQL &= "smsreply='" & Replace(strSMSReply, "'", "''") & "',"
                strSQL &= "sendref='" & Replace(strSendRef, "'", "''") & "' "
                strSQL &= " where id=" & strID
                dbCmds.UpdateQuery(ConfigurationManager.AppSettings("strConn"), strSQL)

            Else
                strSQL = "insert into compsetup (CompName,begint,endt,SMSreply,SendRef,uid) values "
                strSQL &= "('" & Replace(strCompName, "'", "''") & "','" & Replace(strBeginT, "'", "''") & "','" & Replace(strEndT, "'", "''") & "','" & Replace(strSMSReply, "'", "''") & "','" & Replace(strSendRef, "'", "''") & "','" & Replace(strUserID, "'", "''") & "')"
                dbCmds.InsertQuery(ConfigurationManager.AppSettings("strConn"), strSQL)

            End If
            ' Edit mode is cleared before the reload so the saved row is shown read-only.
            dgrid1.EditItemIndex = -1
            ReloadGrid()
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Public Sub dgrid1_Cancel(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        Try
            dgrid1.EditItemIndex = -1
            ReloadGrid()
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Public Sub dgrid1_Delete(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        ' Deleting is refused while any row is open for editing.
        If dgrid1.EditItemIndex <> -1 Then GoTo Done
        ' This reload fills dView for the page arithmetic below. Its Count still includes the row
        ' about to be deleted.
        ReloadGrid()
        Dim intKey, intIndex As Integer
        Dim strSQL, strID As String
        ' DataSetIndex is the row's position in the whole data source, not on the current page.
        intIndex = e.Item.DataSetIndex
        strID = CType(e.Item.FindControl("lbl1"), Label).Text
        strSQL = "Delete compsetup where id=" & CInt(strID)
        dbCmds.DeleteQuery(ConfigurationManager.AppSettings("strConn"), strSQL)

        Try
            Dim intPageNo, intRemainder As Integer

            ' Example with PageSize 10 and 21 rows: deleting index 20 gives remainder 0 and the
            ' last row, so intPageNo is 20/10 = 2. Deleting index 15 gives Int(1.5)+1 = 2.
            ' Deleting index 4 gives page 1.
            If intIndex < dgrid1.PageSize Then
                intPageNo = 1
            Else
                intRemainder = intIndex Mod dgrid1.PageSize
                ' Only the last row alone on its page leaves that page empty.
                If intRemainder = 0 And intIndex = dView.Count - 1 Then
                    intPageNo = Int(intIndex / Int(dgrid1.PageSize))
                Else
                    intPageNo = Int(intIndex / Int(dgrid1.PageSize)) + 1
                End If
            End If

            ' CurrentPageIndex is zero-based, while intPageNo counts from one.
            dgrid1.CurrentPageIndex = intPageNo - 1
            ReloadGrid()
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
Done:
    End Sub

    ''' <summary>
    ''' Rebuilds the table from the database and appends a blank row. It then moves to the page
    ''' holding that row and opens it for editing, and dgrid1_Update later inserts it.
    ''' </summary>
    Public Sub dgrid1_Add(ByVal sender As Object, ByVal e As EventArgs) Handles lbtnAddNew.Click
        Dim iRowID, intNumPages, iRemain As Integer
        Dim dRow As DataRow
        Dim strSQL As String
        '------ BuildThe table
        If Session("UserID") = "sa" Then
            strSQL = "select id,uid,CompName,begint,endt,SMSreply,SendRef from compsetup"
        Else
            strSQL = "select id,uid,CompName,begint,endt,SMSreply,SendRef,id from compsetup where uid='" + Replace(Session("UserID"), "'", "''") + "'"
        End If
        dSet = dbCmds.SelectQuery(ConfigurationManager.AppSettings("strConn"), strSQL)

        '-----Create new row
        dRow = dSet.Tables(0).NewRow
        dgrid1.Visible = True
        ' Column 0 (id) is left unset, which is how dgrid1_Update tells an insert from an update.
        ' The two date columns get a fixed default string for the user to overwrite.
        dRow(1) = ""
        dRow(2) = ""
        dRow(3) = "12-12-06 00:00"
        dRow(4) = "12-12-06 00:00"
        dRow(5) = ""
        dRow(6) = "n"
        dSet.Tables(0).Rows.Add(dRow)
        dView = New DataView(dSet.Tables(0))

        Try
            Dim intPageNo, intRemainder As Integer

            ' Example with PageSize 10: 7 rows gives page 1 and remainder 7, so the edit index is
            ' 6. 25 rows gives remainder 5, page 3 and edit index 4. 20 rows gives remainder 0 and
            ' page 2.
            If dView.Count <= dgrid1.PageSize Then
                intPageNo = 1 'set the page to 1
                intRemainder = dView.Count
            Else
                intRemainder = dView.Count Mod dgrid1.PageSize
                If intRemainder = 0 Then
                    intPageNo = Int(dView.Count / dgrid1.PageSize)
                Else
                    intPageNo = Int(dView.Count / dgrid1.PageSize) + 1
                End If
            End If

            dgrid1.CurrentPageIndex = intPageNo - 1
            ' A remainder of 0 means the last page is full, so the new row is that page's last
            ' slot.
            If intRemainder = 0 Then
                dgrid1.EditItemIndex = dgrid1.PageSize - 1
            Else
                dgrid1.EditItemIndex = intRemainder - 1
            End If
            dgrid1.DataSource = dView
            dgrid1.DataBind()
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Private Sub dgrid1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgrid1.SelectedIndexChanged
        dgrid1.EditItemIndex = -1
        ReloadGrid()
    End Sub

    ''' <summary>
    ''' Rows are limited to the user's own uid unless the user is sa. The grid binds with whatever
    ''' EditItemIndex and CurrentPageIndex the caller set, so callers change those first.
    ''' </summary>
    Private Sub ReloadGrid()
        Dim strSQL As String
        If Session("UserID") = "sa" Then
            strSQL = "select id,uid,CompName,begint,endt,SMSreply,SendRef from compsetup"

        Else
            strSQL = "select id,uid,CompName,begint,endt,SMSreply,SendRef from compsetup where uid='" + Replace(Session("UserID"), "'", "''") + "'"

        End If

        Try
            dSet = dbCmds.SelectQuery(ConfigurationManager.AppSettings("strConn"), strSQL)

            dTable = dSet.Tables(0)
            dView = New DataView(dSet.Tables(0))
            ' An empty result hides the grid but still binds the empty view, so no old rows remain
            ' bound.
            If dView.Count = 0 Then
                lblInfo.Text = "Competition Services Empty"
                dgrid1.Visible = False
                dgrid1.DataSource = dView
                dgrid1.DataBind()
            Else
                dgrid1.Visible = True
                ' Column 7 is hidden for users whose access is not 12, the same rule that hides
                ' lbtnAddNew in Page_Load.
                If Session("access") <> 12 Then
                    dgrid1.Columns(7).Visible = False
                End If
                dgrid1.DataSource = dView
                dgrid1.DataBind()
            End If

        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Fills dList1 from dbUserAdmin.GetComp for the session user. When the list has entries, a
    ''' placeholder goes at index 0 and "All Competitions" at index 1.
    ''' </summary>
    Private Sub ReloadComp()
        Try
            Me.dList1.Items.Clear()

            Dim CompList As ArrayList = dbUserAdmin.GetComp(CType(Session("UserID"), String))

            ' With no competitions the only item is a message at index 0, which btnSelect_Click
            ' rejects the same way as the placeholder.
            If CompList.Count = 0 Then
                dList1.Items.Add("Competition Services Empty")
            Else
                Me.dList1.DataSource = CompList
                Me.dList1.DataBind()
                Me.dList1.Items.Insert(0, New ListItem("--Choose a Competition--"))
                Me.dList1.Items.Insert(1, New ListItem("All Competitions"))
            End If

        Catch ex As Exception
            lblError1.Visible = True
            lblError1.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Builds the report SQL from the dropdown, the optional date range and the optional answer. It
    ''' stores the SQL and title in Session and shows the first page.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim strSQL As String

        '=======Read from dropdownlist=====
        ''session("Random")=0 indicates random selection is not used. used for build Title for not random selection 
        ''session("Random")=1 when random button is clicked. Used to build title for random selection

        'inidicates random selection is not used
        Session("Random") = 0
        ' Index 0 is either the placeholder or the empty-list message, so neither can run a query.
        If dList1.SelectedIndex = 0 Then
            lblError1.Text = "Select a CompName"
            Exit Sub
        End If
        ' A single competition filters by its name. "All Competitions" uses a subquery over
        ' compsetup, limited to the user's uid unless Access is 12.
        If dList1.SelectedValue <> "All Competitions" Then
            strSQL = "Select CompName,MSISDN,Answer,dt as DateTime from competition where compname='" & Replace(Trim(dList1.SelectedItem.Text), "'", "''") & "' "
        Else
            strSQL = "Select CompName,MSISDN,Answer,dt as DateTime from competition where compname in "
            If Session("Access") = 12 Then
                strSQL &= "(select compname from compsetup) "
            Else
                strSQL &= "(select compname from compsetup where uid='" + Replace(Session("UserID"), "'", "''") + "') "
            End If

        End If
        '=======Read from datetime range=====
        If Ch1.Checked = True Then
            ' The filter compares dt with the calendar strings as quoted literals. The upper bound
            ' comes from AddDate(1) on the To control.
            Dim strTo As String
            Dim dteFrom As ctrlCalendar = CType(UpdatePanel2.FindControl("CtrlFrom"), ctrlCalendar)
            Dim dteTo As ctrlCalendar = CType(UpdatePanel2.FindControl("CtrlTo"), ctrlCalendar)
            txtFrom = dteFrom.GetDate
            strTo = dteTo.GetDate
            txtTo = dteTo.AddDate(1)
            strSQL &= " and dt>= '" & txtFrom & "' and dt <='" & txtTo & "' "
        End If

        '=======Read from Answer=====
        If Len(Trim(txtAns.Text)) > 0 Then strSQL &= " and answer='" & Replace(Trim(txtAns.Text), "'", "''") & "' "

        ' The title and SQL go to Session so paging, the header row and the footer can reuse them
        ' on later postbacks.
        Session("Title") = BuildTitle()
        Session("strSQL") = strSQL
        ' A new selection always starts on the first page with no row selected.
        dgReport.SelectedIndex = -1
        dgReport.PageIndex = 0
        DisplayGrid(strSQL)
    End Sub

    ''' <summary>
    ''' Runs the given SQL and binds the result to dgReport. It declares its own local dSet rather
    ''' than using the page field.
    ''' </summary>
    Private Sub DisplayGrid(ByVal strSQL As String)
        Dim dSet As New DataSet

        Try
            dSet = dbCmds.SelectQuery(ConfigurationManager.AppSettings("strConn"), strSQL)
            Dim dv As New DataView(dSet.Tables(0))
            ' On an empty result the grid is only hidden. Session GridView and Total keep the
            ' previous selection's values, which btnExcel_Click and btnRandom_Click still read.
            If dv.Count = 0 Then
                dgReport.Visible = False
                lblError1.Text = "There is no data for the selection!"

            Else
                dgReport.Visible = True
                ' The whole result is kept for random sampling, BindData and the Excel export.
                ' Total feeds the footer.
                Session("GridView") = dSet
                Session("Total") = dSet.Tables(0).Rows.Count
                dgReport.DataSource = dv
                dgReport.DataBind()

            End If
        Catch ex As Exception
            lblError1.Visible = True
            lblError1.Text = ex.Message
        End Try
    End Sub

    Protected Sub dgReport_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles dgReport.RowDataBound
        If e.Row.RowType = DataControlRowType.Header Then
            ' A second header row carrying the title is built and inserted at index 0 of the
            ' grid's rendered table, above the normal header. Its ColumnSpan is set afterwards
            ' through the same cell reference, so the title spans every column.
            Dim gvrow As New GridViewRow(0, -1, DataControlRowType.Header, DataControlRowState.Normal)
            Dim cell As New TableHeaderCell
            cell.HorizontalAlign = HorizontalAlign.Center
            ' The title contains the dropdown value and dates, so it is HTML-encoded before
            ' output.
            cell.Text = Server.HtmlEncode(Session("Title"))
            gvrow.Controls.Add(cell)

            CType(dgReport.Controls(0), Table).Rows.AddAt(0, gvrow)
            'add number of columns in a row to a cell as you want to have it in te center
            cell.ColumnSpan = e.Row.Cells.Count
        End If
        'Shows footer for total
        If e.Row.RowType = DataControlRowType.Footer Then
            ' The footer's first cell is widened to the column count and shows the total for
            ' whichever mode produced the grid: the full selection or the random sample.
            e.Row.Cells(0).ColumnSpan = e.Row.Cells.Count
            e.Row.Cells(0).Text = ""
            If Session("Random") = 0 Then
                Dim ds As DataSet = Session("GridView")
                e.Row.Cells(0).Text = "Total: " + Session("Total").ToString()
            ElseIf Session("Random") = 1 Then
                e.Row.Cells(0).Text = "Total: " + Session("RandomTotal").ToString()
            End If
        End If
    End Sub

    Private Sub dgReport_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles dgReport.PageIndexChanging
        dgReport.PageIndex = e.NewPageIndex
        ' In random mode the stored sample is rebound, so every page shows the same sample.
        ' Otherwise the stored SQL is run again for the new page.
        If Session("Random") = 1 Then
            BindData()
        Else
            DisplayGrid(Session("strSQL"))
        End If
    End Sub

    ''' <summary>
    ''' Shows the date-range panel only while the box is ticked. btnSelect_Click applies the range
    ''' only when Ch1 is checked.
    ''' </summary>
    Private Sub Ch1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ch1.CheckedChanged
        If Ch1.Checked = False Then
            UpdatePanel2.Visible = False
        ElseIf Ch1.Checked = True Then
            Me.UpdatePanel2.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Draws N distinct rows at random from the last selection in Session("GridView"), stores them
    ''' in Session("Randomdset") and binds them. Random mode stays on until btnSelect_Click resets
    ''' it.
    ''' </summary>
    Protected Sub btnRandom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRandom.Click
        Dim nValue As Long
        Dim nRowCount As Long = 0
        Dim counter As Integer
        Dim flag As Boolean = False
        Dim N As Integer
        ' Text that is not a whole number, and any number below 1, is rejected before any work is
        ' done.
        If Not Integer.TryParse(Trim(txtN.Text), N) OrElse N < 1 Then
            lblError1.Text = "Enter the number of records to select."
            Exit Sub
        End If
        ' repeated holds the 1-based row numbers already chosen. Its entries start at zero, and
        ' nValue is never below 1, so an unused slot never counts as a match.
        Dim repeated(N - 1) As Integer
        Dim i As Integer = 0
        lblError.Text = ""
        '-----this is to indicate the random comingb from Btnrandom
        Session("Random") = 1

        Try
            'build title
            BuildTitle()
            ' This relies on DisplayGrid having stored a data set. If none exists, the exception
            ' message is shown in lblError.
            Dim dsGrid As DataSet = CType(Session("GridView"), DataSet)
            Dim NewDatable As DataTable = dsGrid.Tables(0).Clone
            ' DataSet.Clone copies the structure without rows, so Newdset starts empty with the
            ' same columns as the selection.
            Dim Newdset As DataSet = dsGrid.Clone
            If dsGrid.Tables(0).Rows.Count > 0 Then
                nRowCount = dsGrid.Tables(0).Rows.Count
                ' Capping N at the row count lets the loop below finish, because it needs N
                ' distinct rows.
                If N > nRowCount Then N = CInt(nRowCount)

' Example: with 5 rows and SecureRnd returning 0.73, Int(5*0.73+1) = Int(4.65) = 4, so row index 3
' is imported unless 4 was already drawn.
nextvalue:      nValue = Int((nRowCount * SecureRnd()) + 1)
                flag = False
                For counter = 0 To N - 1
                    If repeated(counter) = nValue Then
                        flag = True
                        Exit For
                    End If
                Next
                If flag = False Then
                    Newdset.Tables(0).ImportRow(dsGrid.Tables(0).Rows(nValue - 1))
                    repeated(i) = nValue
                    i = i + 1
                End If
                ' A duplicate draw does not advance i, so the loop repeats until exactly N
                ' distinct rows have been imported.
                If i <= N - 1 Then GoTo nextvalue
                Session("Randomdset") = Newdset
                Session("RandomTotal") = Newdset.Tables(0).Rows.Count
                dgReport.DataSource = Newdset
                dgReport.DataBind()
            End If
        Catch ex As Exception
            lblError.Visible = True
            lblError.Text = ex.Message
        End Try
    End Sub

    'Returns a cryptographically random value in the range [0, 1)
    Private Shared Function SecureRnd() As Double
        Dim bytes(3) As Byte
        Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
            rng.GetBytes(bytes)
        End Using
        ' The four bytes are read as a UInt32 from 0 to 4294967295. Dividing by 4294967296 keeps
        ' the result below 1, and the largest possible value is about 0.9999999998.
        Return BitConverter.ToUInt32(bytes, 0) / 4294967296.0
    End Function

    ''' <summary>
    ''' Exports whichever set the grid last showed: the full selection when Random is 0, the sample
    ''' when it is 1. It exits when no matching total has been stored.
    ''' </summary>
    Protected Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExcel.Click
        Dim dset As DataSet
        If Session("Random") = 0 Then
            dset = CType(Session("GridView"), DataSet)
            If Session("Total") = Nothing Then
                Exit Sub
            End If
        ElseIf Session("Random") = 1 Then
            dset = CType(Session("Randomdset"), DataSet)
            If Session("RandomTotal") = Nothing Then
                Exit Sub
            End If
        End If
        ' The random sample is drawn from GridView, so without it neither mode has anything to
        ' export.
        If Session("GridView") Is Nothing Then
            Exit Sub
        End If

        ' Format 3 selects the Excel attachment branch in ExportFile.
        ExportFile(3)

    End Sub

    ''' <summary>
    ''' Renders dgReport to an HTML string and sends it as a downloadable attachment whose type
    ''' depends on format. Format 1 sets no headers.
    ''' </summary>
    Private Sub ExportFile(ByVal format As Integer)

        Dim form1 As New HtmlForm
        Response.Clear()

        Select Case format
            Case 1
                'format = .Rtf
            Case 2
                'format = .Doc
                Response.AddHeader("content-disposition", "attachment;filename=Report.doc")
                Response.Charset = ""
                Response.ContentType = "application/vnd.word"
            Case 3
                'format = .Xls
                Response.AddHeader("content-disposition", "attachment;filename=Report.xls")
                Response.Charset = ""
                Response.ContentType = "application/vnd.ms-excel"
        End Select
        Dim strWrite As New StringWriter()
        Dim htmlWrit As New HtmlTextWriter(strWrite)
        ' This style rule tells Excel to treat cells with the class text as text, so values are
        ' not reformatted as numbers or dates.
        Dim s As String = "<style>.text { mso-number-format:\@; } </style>"
        ' Paging is switched off and the data rebound, so the rendered grid holds every row rather
        ' than only the current page.
        dgReport.AllowPaging = False
        BindData()
        dgReport.RenderControl(htmlWrit)
        Response.Write(s)
        Response.Write(strWrite.ToString)
        Response.End()
        dgReport.AllowPaging = True
        BindData()
    End Sub

    ''' <summary>
    ''' The override has an empty body so that dgReport.RenderControl in ExportFile can render the
    ''' grid outside the page's form without the usual server-form check.
    ''' </summary>
    Public Overrides Sub VerifyRenderingInServerForm(ByVal ctrl As System.Web.UI.Control)

    End Sub

    'BINDING DAta
    Private Sub BindData()
        ' Rebinds from Session without querying the database: the full selection when Random is 0,
        ' the stored sample when it is 1.
        If Session("Random") = 0 Then
            dgReport.DataSource = Session("GridView")
        ElseIf Session("Random") = 1 Then
            dgReport.DataSource = Session("Randomdset")
        End If

        dgReport.DataBind()
    End Sub

    ''' <summary>
    ''' Builds the report title from the mode, the chosen competition and the optional date range,
    ''' and stores it in Session("Title"). For example, a non-random selection of Quiz with the
    ''' range ticked gives "Records from Quiz Period &lt;from&gt; - &lt;to&gt;".
    ''' </summary>
    Public Function BuildTitle() As String
        Dim Title As String
        If Session("Random") = 1 Then
            Title = "Randomly Selected Records from "
        ElseIf Session("Random") = 0 Then
            Title = "Records from "
        End If
        ' SelectedIndex 0 is the placeholder, so only a real choice or "All Competitions" is added
        ' to the title.
        If dList1.SelectedIndex > 0 Then Title &= dList1.SelectedValue
        If Ch1.Checked = True Then
            Dim dteFrom As ctrlCalendar = CType(UpdatePanel2.FindControl("CtrlFrom"), ctrlCalendar)
            Dim dteTo As ctrlCalendar = CType(UpdatePanel2.FindControl("CtrlTo"), ctrlCalendar)
            txtFrom = dteFrom.GetDate
            If txtFrom <> "" Then Title &= " Period " & txtFrom
            txtTo = dteTo.GetDate
            If txtTo <> "" Then Title &= " - " & txtTo
        End If
        Session("Title") = Title
        Return Title
    End Function
End Class
