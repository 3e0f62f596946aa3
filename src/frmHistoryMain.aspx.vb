' Web page code that lets a signed-in user pick a report type, a date-time range and an optional
' number or user filter, runs a SQL query built for that choice, and shows the rows in a sortable,
' paged grid. A report click validates the range and builds a title. DisplayGrid then calls
' BuildSelect, which uses BuildWhere and the page fields strFrom and strTo, so those fields must
' be set first. Results are kept in session state (GridView and Total, plus Randomdset and
' RandomTotal after a random sample), and paging, sorting, the footer and the Excel export read
' back whichever set the Random flag points to. The Add flag makes the next query's rows merge
' into the stored ones and its title join the previous title, while Session("Access") decides
' which reports are listed, which filter input is shown and how each query is narrowed.
Imports System
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Net.Mail
Imports System.Data
Imports System.IO
Imports System.Configuration
Imports System.Collections.Generic
Imports System.Security

Partial Class frmHistoryMain
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' strFrom and strTo hold the range as "date HH:MM" text; a new page instance starts with them
    ''' empty, so each click handler sets them before BuildTitle or BuildSelect, and BuildWhere
    ''' pastes them into the SQL.
    ''' </summary>
    Public strFrom As String
    Public strTo As String
    Public comp As String
    Private total As Integer

    ''' <summary>
    ''' Sort expression such as "Date DESC" for the grid's DataView; as a page field it lives only
    ''' for the current request, and dgReport_Sorting sets it just before BindData runs.
    ''' </summary>
    Protected strOrderBy As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Server.Transfer ends processing of this request, so nothing below runs when the session
        ' has no UserID.
        If Session("UserID") = Nothing Then
            Server.Transfer("Default.aspx")
        End If

        Dim access As String = Session("Access")
        lblErr.Text = ""

        If Not Page.IsPostBack Then

            ' First load resets the session flags the other handlers read: Add off so the next
            ' report replaces rather than merges, and an empty sort column and order so the first
            ' header click sorts ascending.
            Session("Add") = 0 'multiple report in 1:off
            strOrderBy = ""
            Session("Column") = ""
            Session("Order") = ""


            Hide_advance()
            lnkAdv.Visible = False

            ' The random-sample controls and the number filters stay hidden until a report returns
            ' rows or a report type asks for them.
            txtN.Visible = False
            btnRandom.Visible = False

            'number list
            dl.Visible = False
            txt.Visible = False
            btnAdd.Visible = False


            Dim dt As DateTime
            ' Assigning the short date string to a DateTime gives today at midnight, so both
            ' calendars open on today.
            dt = Now.ToShortDateString

            Dim myFrom As ctrlCalendar = DirectCast(UpdatePanel2.FindControl("CtrlFrom"), ctrlCalendar)
            myFrom.SetDate(dt)
            Dim myTo As ctrlCalendar = DirectCast(UpdatePanel2.FindControl("CtrlTo"), ctrlCalendar)
            myTo.SetDate(dt)


            ' The hour and minute lists are filled before any handler reads their SelectedValue;
            ' with the end lists preselected at 23 and 59, the default range runs from 00:00 to
            ' 23:59 of the chosen days.
            Call Load_lstH()
            Call Load_lstT()

            loadReports()

        End If
    End Sub

    Protected Sub btnReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReport.Click
        Dim strErr As String = ""
        Dim strSQlUsers As String = ""
        Dim errFoundTo As Boolean = False
        Dim errFoundFrom As Boolean = False
        Dim errFoundRep As Boolean = False
        Dim access As String = Session("Access")

        Session("Add") = 0 'multiple report in 1:off
        ' Random off makes BindData, the footer and the export use the full result set instead of
        ' an earlier sample.
        Session("Random") = 0
        Session("Order") = "DESC"


        lblError.Text = ""
        Try
            Dim FromDate As ctrlCalendar = DirectCast(UpdatePanel6.FindControl("CtrlFrom"), ctrlCalendar)
            Dim ToDate As ctrlCalendar = DirectCast(UpdatePanel7.FindControl("CtrlTo"), ctrlCalendar)

            Dim df As String = FromDate.GetDate()
            Dim dt As String = ToDate.GetDate()

            ' Gives "<calendar date text> HH:MM"; for example, hour "09" and minute "30" append "
            ' 09:30". The date part's format comes from GetDate() and the server culture,
            ' and both CDate below and the SQL have to parse it.
            strFrom = df + " " + lstH.SelectedValue + ":" + lstM.SelectedValue
            strTo = dt + " " + lstHT.SelectedValue + ":" + lstMT.SelectedValue

            'validate date and reports
            If (access <> 12) And (access <> 4) Then
                ' Access levels 12 and 4 skip the age check; for every other level a start or end
                ' earlier than 186 days before now is rejected, e.g. a start 190 days back fails
                ' and one 180 days back passes. Both checks run, so both messages can show
                ' together.
                If CDate(strFrom) < DateAdd(DateInterval.Day, -186, Now()) Then
                    lblErr.Text += "Start Date is more then 6 months ago. "
                    errFoundFrom = True
                End If


                If CDate(strTo) < DateAdd(DateInterval.Day, -186, Now()) Then
                    lblErr.Text += "End Date is more then 6 months ago. "
                    errFoundTo = True
                End If

            End If

            ' Index 0 is the "--Select Report--" placeholder, except at access 5, where
            ' loadReports lists Credit/Debit History alone at index 0, so that level is let
            ' through.
            If lstReport.SelectedIndex = 0 And access <> 5 Then
                ' lblError receives the date messages already gathered in lblErr plus this one.
                lblError.Text = lblErr.Text + "Select Report. "
                errFoundRep = True
            End If

            If errFoundFrom Or errFoundTo Or errFoundRep Then
                Return
            End If

            ' BuildTitle must run after strFrom and strTo are set, since the title ends with them;
            ' the stored title is what dgReport_RowDataBound shows above the grid.
            Session("Title") = BuildTitle()
            DisplayGrid("")


        Catch ex As Exception
            ' CDate throws when the combined date text cannot be parsed, and its message is shown
            ' here.
            lblErr.Text = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' The order of the items matters: indexes 1 to 8 are the case numbers used by
    ''' lstReport_SelectedIndexChanged, BuildSelect and DisplayGrid, and each item is added as plain
    ''' text, so its SelectedValue is that text.
    ''' </summary>
    Private Sub loadReports()

        Dim access As String = Session("Access")

        lstReport.Items.Clear()

        ' Access 5 gets a one-item list, so its SelectedIndex is 0; BuildSelect maps that level to
        ' case 1 itself.
        If access = 5 Then
            lstReport.Items.Add("Credit/Debit History")
        Else
            lstReport.Items.Add("--Select Report--")
            lstReport.Items.Add("Credit/Debit History")
            lstReport.Items.Add("Sent SMSs to Number")
            lstReport.Items.Add("Sent SMSs from UserID")
            lstReport.Items.Add("Total Sent SMSs per UserID")
            lstReport.Items.Add("Received SMSs on Number")
            lstReport.Items.Add("SMSs from Number")
            lstReport.Items.Add("Delivery Receipts from Number")
            lstReport.Items.Add("Failed SMSs")
        End If

    End Sub

    ''' <summary>
    ''' Clears the previous grid and messages, then shows the filter input the chosen report uses:
    ''' txt for a typed number, dl for a list loaded from the database or a file, and the advanced
    ''' checkbox only for report 5.
    ''' </summary>
    Protected Sub lstReport_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstReport.SelectedIndexChanged
        Session("Add") = 0 'multiple report in 1:off
        Session("Random") = 0

        btnAdd.Visible = False
        lblError.Text = ""
        lbInfo.Text = ""
        txt.Text = ""

        ' Binding Nothing empties the grid so rows from the previous report type do not stay on
        ' screen under the new filters.
        Dim ds As DataSet = Nothing
        dgReport.DataSource = ds
        dgReport.DataBind()

        Dim access As String = Session("Access")

        'select results to be displayed according to selected index in report list

        Select Case lstReport.SelectedIndex

            Case 1 'by MSISDN sent to - select Users
                txt.Visible = False
                dl.Visible = False

                lnkAdv.Visible = False
                lnkAdv.Checked = False
                ' Hide_advance also empties the advanced text boxes, so their values cannot reach
                ' the report 5 query later.
                Hide_advance()

            Case 2 'from number to number - type MSISDN
                txt.Visible = True
                dl.Visible = False

                lnkAdv.Visible = False
                lnkAdv.Checked = False
                Hide_advance()

            Case 3 'from selected number - select list 
                txt.Visible = False
                dl.Visible = True
                Hide_advance()
                ' Report 3 lists user IDs in dl, and BuildSelect uses the selected one as the uid
                ' filter.
                LoadUsers()

            Case 4 'total sent sms per user  
                txt.Visible = False
                dl.Visible = False
                lnkAdv.Visible = False
                lnkAdv.Checked = False
                Hide_advance()

            Case 5 'received sms on number
                ' The advanced checkbox is shown, but its checked state and the advanced fields
                ' are left as they were.
                lnkAdv.Visible = True

                ' At access 12 or 4 the number is typed into txt; other levels choose it from dl,
                ' which LoadNumber fills from the database or, at access 2, from the service file.
                If (access <> 12) And (access <> 4) Then
                    dl.Visible = True
                    txt.Visible = False
                    Try
                        LoadNumber()
                    Catch ex As Exception
                        lblErr.Visible = True
                        lblErr.Text = ex.Message
                    End Try
                Else
                    dl.Visible = False
                    txt.Visible = True

                End If


            Case 6 'sms from ser number - added service name
                ' At access 2, dl holds the lines of the user's service number file; other levels
                ' type a number into txt.
                If Session("Access") = 2 Then
                    LoadNumber()
                    dl.Visible = True
                    txt.Visible = False

                Else
                    txt.Visible = True
                    dl.Visible = False
                End If

                lnkAdv.Visible = False
                lnkAdv.Checked = False
                Hide_advance()

            Case 7
                txt.Visible = True
                dl.Visible = False

                lnkAdv.Visible = False
                lnkAdv.Checked = False
                Hide_advance()

            Case 8
                txt.Visible = False
                dl.Visible = False

                lnkAdv.Visible = False
                lnkAdv.Checked = False
                Hide_advance()

        End Select

    End Sub

    ''' <summary>
    ''' Fills dl with user IDs from dbUserAdmin.GetUsers. The second argument is 1 when
    ''' Session("credit") is "-1" and 2 otherwise, and it is forced to 2 when the user is their own
    ''' owner. If no users come back, the UID from Session("myUser") becomes the only item, so
    ''' report 3 still has a value to filter on.
    ''' </summary>
    Private Sub LoadUsers()
        Try
            ' select owner for drop down list
            dl.Items.Clear()

            Dim myAl As ArrayList
            Dim myuser As UserDetails = Session("myUser")
            Dim supervisor As Int32
            Dim user As String
            If Session("credit") = "-1" Then
                user = Session("UserID")
                supervisor = 1
            Else
                user = Session("UserID")
                supervisor = 2
            End If

            If Session("owner") = Session("UserID") Then
                supervisor = 2
            End If

            myAl = dbUserAdmin.GetUsers(user, supervisor)

            If myAl.Count = 0 Then
                dl.Items.Add(myuser.UID)
            Else
                dl.DataSource = myAl
                dl.DataBind()
            End If

        Catch ex As Exception
            lblErr.Visible = True
            lblErr.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' At access 2 the list comes from show_codes and the method returns. Otherwise
    ''' dbUserAdmin.GetNumber is queried, with the owner's ID instead of the user's own when
    ''' Session("credit") is "-1".
    ''' </summary>
    Private Sub LoadNumber()
        Try
            dl.Items.Clear()
            If Session("Access") = 2 Then 'provider
                show_codes()
                Return
            Else
                Dim supervisor As Int32
                Dim user As String
                If Session("credit") = "-1" Then
                    user = Session("owner")
                    supervisor = 1
                Else ' normal users + supervisors
                    user = Session("UserID")
                    supervisor = 2
                End If
                If Session("owner") = Session("UserID") Then
                    supervisor = 2
                End If
                Dim myAl As ArrayList = dbUserAdmin.GetNumber(user, supervisor)
                If myAl.Count = 0 Then
                    ' With no numbers, dl holds only this text, which then becomes its
                    ' SelectedValue.
                    dl.Items.Add("Number List Empty")
                Else
                    dl.DataSource = myAl
                    dl.DataBind()
                End If
            End If

        Catch ex As Exception
            lblErr.Visible = True
            lblErr.Text = ex.Message
        End Try
    End Sub

    'build where clause in sql statement
    Private Function BuildWhere(ByVal fld As String) As String
        ' Builds an inclusive range on the given column; for fld "LogDate" it yields " Where
        ' LogDate>= '<strFrom>' and LogDate<='<strTo>' ", and each case of BuildSelect appends
        ' further conditions with " and ".
        BuildWhere = " Where " + fld + ">= '" + strFrom + "' and " + fld + "<='" + strTo + "' "
    End Function

    'double single quotes so a value stays inside its sql string literal
    Private Function SqlQuote(ByVal value As String) As String
        If value Is Nothing Then Return value
        ' Doubling quotes keeps text such as O'Brien inside one literal: it becomes O''Brien
        ' between the quotes.
        Return value.Replace("'", "''")
    End Function

    'create sql statement
    Private Sub BuildSelect(ByRef strSQL As String)
        ' Builds the report's SQL into the ByRef strSQL; when the report index matches no case,
        ' e.g. -1 after Clear, strSQL is left as the caller passed it.
        Dim strWhere As String
        Dim access As String = Session("Access")
        Dim LstVal As Int32


        ''access codes
        'case 0 customer/supervisor
        'case 5 activator

        If access = 5 Then 'activator can see only credit/debit history
            ' Access 5 gets the credit/debit query whatever the list index.
            LstVal = 1
        Else
            LstVal = lstReport.SelectedIndex
        End If

        Select Case LstVal
            Case 1 ' Credit/debit history
                strWhere = BuildWhere("dateoftransfer") 'where clause
                ' Levels other than 12 and 4 see only transfers involving themselves; levels 12
                ' and 4 get every transfer in the range.
                If (access <> 12) And (access <> 4) Then

                    ' Access 0 gets one row per transfer to or from the user: incoming units go in
                    ' Credits, and outgoing units go in Debits with a trailing '-', so 50 units
                    ' sent shows "50-". Both halves return the same column names so UNION can join
                    ' them, and UNION also drops rows that are identical in all four columns.
                    If (Session("Access") = 0) Then
                        strSQL = "select transferfrom as UserID,CAST(transferedunits AS varchar(10)) as Credits,'' as Debits, "
                        strSQL = strSQL & "dateoftransfer as Date  from TransferHistory " & strWhere & " and transferto='" & Session("UserID") & "'"
                        strSQL = strSQL & " union "
                        strSQL = strSQL & "select transferto as UserID,'' as Credits,CAST(transferedunits AS varchar(10))+'-' as Debits, "
                        strSQL = strSQL & "dateoftransfer as Date  from TransferHistory " & strWhere & " and transferfrom='" & Session("UserID") & "'"
                        strSQL = strSQL & "order by  Date DESC "
                    Else
                        ' Other levels also see transfers to or from any user whose owner is the
                        ' current user.
                        strSQL = "select TransferFrom as TranFrom, TransferTo as TranTo, TransferedUnits as Units,DateOfTransfer as Date, Interface, id as Ref "
                        strSQL = strSQL & " from transferhistory " & strWhere
                        strSQL = strSQL & " and (TransferFrom='" & Session("UserID") & "' or "
                        strSQL = strSQL & " TransferFrom in (select uid from users where owner='" & Session("UserID") & "') or "
                        strSQL = strSQL & " TransferTo='" & Session("UserID") & "' or "
                        strSQL = strSQL & " TransferTo in (select uid from users where owner='" & Session("UserID") & "')) "

                        strSQL = strSQL & " order by  dateoftransfer DESC "
                    End If
                Else
                    'activator can see all transactions
                    strSQL = "select TransferFrom as TranFrom, TransferTo as TranTo, TransferedUnits as Units,DateOfTransfer as Date, Interface, id as Ref "
                    strSQL = strSQL & " from transferhistory " & strWhere
                    strSQL = strSQL & " order by  dateoftransfer DESC "

                End If

            Case 2 'number to number
                strWhere = BuildWhere("LogDate")
                strSQL = "select dest as SentTo,SMS, UID as FromUser,LogDate from SentSMS " & strWhere
                If (access <> 12) And (access <> 4) Then
                    ' Levels other than 12 and 4 see only their own sent messages.
                    strSQL = strSQL & " and uid='" & Session("UserID") & "' "
                End If

                ' An empty txt leaves the destination unfiltered, so every message in the range is
                ' returned.
                If Len(Trim(txt.Text)) <> 0 Then
                    strSQL = strSQL & " and dest='" & SqlQuote(Trim(txt.Text)) & "' "
                End If


                strSQL = strSQL & " and status=0 order by logdate desc"
            Case 3 'from selected number
                strWhere = BuildWhere("LogDate")
                strSQL = "select dest as SentTo,SMS, LogDate from SentSMS " & strWhere
                ' The uid comes from dl, which LoadUsers filled.
                strSQL = strSQL & " and uid='" & SqlQuote(Trim(dl.SelectedValue)) & "' "
                strSQL = strSQL & " and status=0 order by logdate desc"

            Case 4 'total send sms/ + user; fld is for provider only  
                strWhere = BuildWhere("LogDate")
                ' Returns one row per uid with its message count. Levels 12 and 4 count every
                ' non-empty uid, level 0 counts only the myUser UID, and other levels count
                ' themselves and the users they own.
                strSQL = "select uid,count(ID) as TotalSentSMS from SentSMS" & strWhere

                If (access = 12) Or (access = 4) Then
                    strSQL = strSQL & " and uid<>'' and status=0 Group by uid"
                ElseIf access = 0 Then 'user view subordinate's transactions                             
                    Dim myuser As UserDetails = Session("myUser")
                    strSQL = strSQL & " and uid='" & myuser.UID & "' and status=0 Group by uid"
                Else
                    strSQL = strSQL & " and (uid='" & Session("UserID") & "' or "
                    strSQL = strSQL & " uid in (select uid from users where owner='" & Session("UserID") & "')) and status=0 Group by uid"
                End If

            Case 5 'from number to number - all received
                strWhere = BuildWhere("Received")
                strSQL = "select destadr as OnMSISDN,msisdn as FromMSISDN,received as DateTime,SMS from Receivedsms " & strWhere


                If (access <> 12) And (access <> 4) Then 'for activators nothing to add;show all
                    ' A selected dl number narrows destadr; for levels other than 2 the query is
                    ' also tied to the user's own sourceaddr, so both conditions must hold.
                    If Len(Trim(dl.SelectedValue)) <> 0 Then
                        strSQL = strSQL & " and destadr='" & SqlQuote(Trim(dl.SelectedValue)) & "' "
                    End If

                    If access <> 2 Then 'provider can selc. number from list
                        strSQL = strSQL & " and destadr=(select sourceaddr from users where uid='" & Session("UserID") & "') "
                    End If

                Else
                    If Len(Trim(txt.Text)) <> 0 Then
                        strSQL = strSQL & " and destadr='" & SqlQuote(Trim(txt.Text)) & "' "
                    End If

                End If

                ' Only rows with a null status are listed as received messages.
                strSQL = strSQL & " and status is null "

                'advanced
                If Len(Trim(txtFromN.Text)) > 0 Then
                    ' The advanced sender filter matches exactly, while the text filter matches
                    ' anywhere in SMS: "abc" becomes like '%abc%'.
                    strSQL = strSQL & " and msisdn='" & SqlQuote(Trim(txtFromN.Text)) & "'"
                End If

                If Len(Trim(txtSMS.Text)) > 0 Then
                    strSQL = strSQL & " and SMS like '%" & SqlQuote(Trim(txtSMS.Text)) & "%'"

                End If


                strSQL = strSQL & " order by received desc"

            Case 6 'sms from ser number - added service name

                ' Access 2 with a selected service number gets the messages sent from that source,
                ' with the service name; every other case gets received messages.
                If (access = 2) And (Len(dl.SelectedValue) <> 0) Then
                    'sms from particular short code or long number
                    strWhere = BuildWhere("logdate")
                    strSQL = "select source as SentFromNumber,appname as ServName, dest as SentToNumber,SMS, logdate as Date_Time from Sentsms " & strWhere
                    strSQL = strSQL & " and source='" & SqlQuote(dl.SelectedValue) & "' "
                Else
                    strWhere = BuildWhere("Received")
                    strSQL = "select destadr as Received_on_MSISDN,msisdn as From_MSISDN,received as Date_Time,SMS  from Receivedsms " & strWhere

                    'access = provider
                    If access = 2 Then
                        If Len(dl.SelectedValue) <> 0 Then
                            strSQL = strSQL & " and msisdn='" & SqlQuote(dl.SelectedValue) & "' "
                        End If
                    Else
                        If Len(Trim(txt.Text)) <> 0 Then
                            strSQL = strSQL & " and msisdn='" & SqlQuote(Trim(txt.Text)) & "' "
                        End If
                    End If

                    ' Levels other than 12, 4 and 2 see only messages received on their own
                    ' sourceaddr.
                    If (access <> 12) And (access <> 4) And (access <> 2) Then
                        strSQL = strSQL & " and destadr=(select sourceaddr from users where uid='" & Session("UserID") & "') "
                    End If


                    strSQL = strSQL & " and status is null "
                    strSQL = strSQL & " order by received desc"
                End If

            Case 7
                strWhere = BuildWhere("Received")
                ' Typed text narrows the receipt source, and levels other than 12 and 4 see only
                ' receipts whose dest is their sourceaddr.
                strSQL = "select source as DeliveryRecFrom,dest as SMSSendFromMSISDN,received as Date_Time,msg_id from Receipts " & strWhere

                If Len(Trim(txt.Text)) <> 0 Then
                    strSQL = strSQL & " and source='" & SqlQuote(Trim(txt.Text)) & "' "
                End If
                If (access <> 12) And (access <> 4) Then
                    strSQL = strSQL & " and dest=(select sourceaddr from users where uid='" & Session("UserID") & "') "
                End If
                strSQL = strSQL & " order by received desc"

            Case 8
                strWhere = BuildWhere("LogDate")
                ' Lists sent rows with a non-zero status; access 12 sees every user's rows, and
                ' every other level, 4 included, sees only its own.
                strSQL = "select * from SentSMS" & strWhere

                If (access = 12) Then
                    strSQL = strSQL & " and uid<>'' and status<>0 order by logdate desc"
                Else
                    strSQL = strSQL & " and uid='" & Session("UserID") & "' and status<>0 order by logdate desc"
                End If

        End Select

    End Sub

    ''' <summary>
    ''' The header branch inserts an extra row above the column headers. dgReport.Controls(0) is the
    ''' grid's inner Table, and the new row's single cell spans as many columns as the header row
    ''' has and shows Session("Title").
    ''' </summary>
    Protected Sub dgReport_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles dgReport.RowDataBound

        'for header
        If e.Row.RowType = DataControlRowType.Header Then

            'Creating a gridview row
            Dim headerRow As GridViewRow
            headerRow = New GridViewRow(0, -1, DataControlRowType.Header, DataControlRowState.Normal)

            'Creating a table header cell to set the text information
            Dim headerCell As New TableHeaderCell()

            headerCell.HorizontalAlign = HorizontalAlign.Center
            headerCell.Text = CStr(Session("Title"))

            'Add the Header cell in to the Header row
            headerRow.Controls.Add(headerCell)

            DirectCast(dgReport.Controls(0), Table).Rows.AddAt(0, headerRow)
            headerCell.ColumnSpan = e.Row.Cells.Count
        End If


        'for footer
        If e.Row.RowType = DataControlRowType.Footer Then
            ' The footer's first cell is stretched across the row and shows the count of the set
            ' on screen: Total for a full report, RandomTotal for a sample.
            e.Row.Cells(0).ColumnSpan = e.Row.Cells.Count
            e.Row.Cells(0).Text = ""

            If Session("Random") = 0 Then
                e.Row.Cells(0).Text = "Total: " & Session("Total").ToString
            ElseIf Session("Random") = 1 Then
                e.Row.Cells(0).Text = "Total: " & Session("RandomTotal").ToString
            End If


        End If
    End Sub

    'build report title, in case of multiple report adds current title to previous one
    Function BuildTitle() As String
        ' TitleCur starts as Nothing, which VB string concatenation treats as empty text.
        Dim TitleCur As String
        Dim TitlePrev As String

        If Session("Random") = 1 Then
            TitleCur = "Randomly Selected Records from Report: "
        End If

        ' For report "Sent SMSs to Number" with txt "0123", the title reads "Sent SMSs to Number:
        ' 0123   <from>  to <to>".
        If lstReport.SelectedIndex > 0 Then
            TitleCur = TitleCur + lstReport.SelectedValue
        End If

        ' Only visible inputs count, so a value left in a hidden dl or txt is not named in the
        ' title.
        If Len(dl.SelectedValue) > 0 And dl.Visible = True Then
            TitleCur = TitleCur + ":  " + dl.SelectedValue + " "
        End If

        If Len(Trim(txt.Text)) > 0 And txt.Visible = True Then
            TitleCur = TitleCur + ":  " + txt.Text + " "
        End If
        TitleCur = TitleCur + "  " + strFrom
        TitleCur = TitleCur + "  to " + strTo

        ' In Add mode the session title gains a line break and the new part, but the returned
        ' value joins the two parts directly. btnReport_Click and btnAdd_Click store that return
        ' value back into Session("Title"), so the title kept after those handlers has no line
        ' break.
        If Session("Add") = 1 Then
            TitlePrev = Session("Title")
            Session("Title") = TitlePrev + vbCrLf + " " + TitleCur
            Return TitlePrev + TitleCur
        Else
            Session("Title") = TitleCur
            Return TitleCur
        End If


    End Function

    ''' <summary>
    ''' Resets the flags and inputs and empties the grid; the datasets in session stay until the
    ''' next report overwrites them.
    ''' </summary>
    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Session("Add") = 0
        Session("Random") = 0

        btnAdd.Visible = False
        lblError.Text = ""
        lbInfo.Text = ""
        txt.Text = ""
        btnRandom.Visible = False
        txtN.Visible = False

        dl.SelectedIndex = -1
        dl.Visible = False

        lstReport.SelectedIndex = -1
        txt.Visible = False

        Dim ds As DataSet = Nothing
        dgReport.DataSource = ds
        dgReport.DataBind()
    End Sub

    Protected Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExcel.Click
        Dim ds As DataSet

        If Session("Random") = 0 Then
            ds = CType(Session("GridView"), DataSet)
        ElseIf Session("Random") = 1 Then
            ds = CType(Session("Randomdset"), DataSet)
        End If

        ' Session("Total") = Nothing is also true when Total is 0, because Nothing compares as
        ' zero, so an empty report is not exported.
        If Session("Total") = Nothing Then
            Return
        End If

        If Session("GridView") Is Nothing Then
            Return
        End If

        Try
            ' Format 3 selects the Excel headers in ExportFile.
            ExportFile(3)    'output to excel
        Catch ex As Exception
            lblError.Visible = True
            lblError.Text = ex.Message
        End Try

    End Sub

    'export grid to excel or word
    Private Sub ExportFile(ByVal format As Int32)
        ' Replaces the page output with the grid rendered as HTML and sends it as a download,
        ' which Excel opens as a sheet. Format 1 sets no headers, so its output keeps the page's
        ' normal content type.
        Dim frm As New HtmlForm
        Dim strStyle As String
        Response.Clear()   'clear response buffer (default content will be removed)

        Select Case format
            Case 1  'output to txt

            Case 2  'output to word
                Response.AddHeader("content-disposition", "attachment;filename=Report.doc")
                ' An empty Charset leaves the charset out of the Content-Type header.
                Response.Charset = ""
                Response.ContentType = "application/vnd.word"

            Case 3   'output to excel
                Response.AddHeader("content-disposition", "attachment;filename=Report.xls")
                Response.Charset = ""
                Response.ContentType = "application/vnd.ms-excel"
        End Select

        'set up htmltextwriter to write grid to stringwriter 
        Dim sw As New StringWriter()
        Dim htw As New HtmlTextWriter(sw)

        'style for excel
        strStyle = "<style>.text { mso-number-format:\@; } </style>"

        ' Paging and sorting are turned off so the render holds all rows and plain header text
        ' rather than one page with sort links.
        dgReport.AllowPaging = False
        dgReport.AllowSorting = False

        'call control for export
        BindData() 'populate grid with data and use asc sorting
        ' Rendering the grid outside the page's form works because VerifyRenderingInServerForm is
        ' overridden below.
        dgReport.RenderControl(htw)   'write position of gridview in htmltextwriter

        'write upload results   to the screen
        Response.Write(strStyle)
        Response.Write(sw.ToString())

        ' Response.End sends the buffered file and stops the request, so page processing ends at
        ' this point.
        Response.End()


        dgReport.AllowPaging = True

        'call control to repopulate data
        BindData()
    End Sub

    ''' <summary>
    ''' The empty override replaces the page's check that server controls sit inside a form, which
    ''' RenderControl on the grid in ExportFile would otherwise fail.
    ''' </summary>
    Public Overrides Sub VerifyRenderingInServerForm(ByVal control As Control)
        ' Confirms that an HtmlForm control is rendered for the specified ASP.NET
        ' server control at run time. No code is required here.
    End Sub


    ''' <summary>
    ''' Sets url to "Export.aspx?" followed by "C=&lt;par&gt;&amp;" for par 1 to 3; any other par
    ''' leaves just "Export.aspx?".
    ''' </summary>
    Protected Sub BuildStr(ByVal par As Integer, ByRef url As String)
        url = "Export.aspx?"

        Select Case par
            Case 1
                url = url & "C=1&"
            Case 2
                url = url & "C=2&"
            Case 3
                url = url & "C=3&"
        End Select

    End Sub

    ''' <summary>
    ''' Picks txtN distinct rows at random from the stored full result and binds them as the sample.
    ''' </summary>
    Protected Sub btnRandom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRandom.Click

        Dim ds As DataSet
        Dim dt As DataTable
        Dim temp As DataSet
        Dim AllRows As Long
        Dim oneResult As Long
        Dim i As Integer
        Dim flag As Boolean = False

        Dim MAX As Integer
        Dim Counter As Integer = 0
        lblError.Text = ""
        lbInfo.Text = ""
        ' Empty, non-numeric or below-one input stops here, so Numbers is sized from a valid
        ' count.
        If Not Integer.TryParse(Trim(txtN.Text), MAX) OrElse MAX < 1 Then
            lblError.Text = "Enter the number of random records."
            Return
        End If
        ' Numbers records the 1-based row numbers already taken; it starts all zeros, and since
        ' picks run from 1 upward, an unused slot never matches.
        Dim Numbers(MAX - 1) As Integer
        btnAdd.Visible = False
        Session("Order") = "DESC"

        ' A count above the stored total would leave the loop below unable to find enough distinct
        ' rows. A missing Total converts to 0, so every count is refused in that case.
        If Convert.ToInt32(Trim(txtN.Text)) > Convert.ToInt32(Session("Total")) Then
            lblError.Text = "Number of Random selection cannot be > then Total Number of SMSS."
            Return
        End If

        ' From here on, the footer, paging and export use the sample set.
        Session("Random") = 1 'multiple report in 1:off

        ' The title's range is the one on the page, as the report had it.
        strFrom = DirectCast(UpdatePanel6.FindControl("CtrlFrom"), ctrlCalendar).GetDate() + " " + lstH.SelectedValue + ":" + lstM.SelectedValue
        strTo = DirectCast(UpdatePanel7.FindControl("CtrlTo"), ctrlCalendar).GetDate() + " " + lstHT.SelectedValue + ":" + lstMT.SelectedValue
        ' The result is not stored here; BuildTitle writes Session("Title") itself, with the
        ' "Randomly Selected" prefix.
        BuildTitle()

        ds = CType(Session("GridView"), DataSet)
        ' Clone copies only the schema, so temp starts with an empty table of the same columns.
        dt = ds.Tables(0).Clone()
        temp = ds.Clone()

        Try
            If ds.Tables(0).Rows.Count > 0 Then
                AllRows = ds.Tables(0).Rows.Count

                Do While True 'get random rows

                    ' Rnd returns a value in [0,1), so this gives 1 to AllRows; with 10 rows and
                    ' Rnd 0.37 the pick is Int(4.7)+1 = 4, which is row index 3.
                    oneResult = CLng(Int(AllRows * Rnd() + 1))

                    flag = False 'check if already selected
                    For i = 0 To MAX - 1
                        If Numbers(i) = oneResult Then
                            flag = True
                            Exit For
                        End If
                    Next i

                    ' Repeated picks are skipped and the loop draws again until MAX distinct rows
                    ' are copied: asking for 3 of 10 with draws 7, 2, 7, 9 copies rows 7, 2 and 9.
                    If Not flag Then
                        temp.Tables(0).ImportRow(ds.Tables(0).Rows(Int(oneResult) - 1))

                        Numbers(Counter) = oneResult
                        Counter += 1
                    End If

                    If Counter > MAX - 1 Then Exit Do
                Loop

                ' The sample and its count are kept for BindData, the footer and the export.
                Session("Randomdset") = temp
                Session("RandomTotal") = temp.Tables(0).Rows.Count

                ' The sample is bound in draw order, without the sort applied.
                dgReport.DataSource = temp.Tables(0)
                dgReport.DataBind()

            End If

        Catch ex As Exception
            lblError.Visible = True
            lblError.Text = ex.Message
        End Try

    End Sub

    Function Show_advance()
        lbFromN.Visible = True
        txtFromN.Visible = True
        lbSMS.Visible = True
        txtSMS.Visible = True
    End Function

    ''' <summary>
    ''' Hiding also clears the two advanced boxes, because the report 5 query applies any non-empty
    ''' value in them even when they are hidden.
    ''' </summary>
    Function Hide_advance()
        lbFromN.Visible = False
        txtFromN.Visible = False
        txtFromN.Text = ""
        lbSMS.Visible = False
        txtSMS.Visible = False
        txtSMS.Text = ""
    End Function

    Protected Sub lnkAdv_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkAdv.CheckedChanged
        If lnkAdv.Checked = True Then
            Show_advance()
        Else
            Hide_advance()
        End If
    End Sub

    ''' <summary>
    ''' Fills dl with one item per line of ServiceNum.txt in the user's folder under the ListPath
    ''' setting; a missing or unreadable file leaves dl empty and shows the read error in lblErr.
    ''' </summary>
    Protected Sub show_codes()

        Dim path As String = ConfigurationManager.AppSettings("ListPath")
        ' The ListPath value is joined as it stands, so it has to end with a path separator for
        ' the user folder to form correctly.
        Dim fullpath As String = path + Session("UserId") + "\"
        Dim filepath As String = fullpath + "ServiceNum.txt"
        Dim userDirectory As New DirectoryInfo(fullpath)
        ' Creates the per-user folder if it is missing. The file may still be absent, in which
        ' case dl stays empty and lblErr says so.
        If Not userDirectory.Exists Then
            userDirectory.Create()
        End If

        dl.Items.Clear()

        Try
            ' Open the file to read from.
            Dim line As String = ""
            Using sr As StreamReader = New StreamReader(filepath)
                Do
                    ' ReadLine returns Nothing at end of file, which both skips the add and ends
                    ' the loop; empty lines are still added as empty items.
                    line = sr.ReadLine()
                    If line IsNot Nothing Then dl.Items.Add(line)
                Loop Until line Is Nothing
                sr.Close()
            End Using
        Catch e As Exception
            lblErr.Visible = True
            lblErr.Text = "The file could not be read: " & e.Message
        End Try

    End Sub

    Protected Sub dl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dl.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Fills both hour lists with "00" to "23"; the zero padding keeps strFrom and strTo in HH:MM
    ''' form.
    ''' </summary>
    Private Sub Load_lstH()
        Dim i As Integer = 00
        Dim TextI As String

        Do
            TextI = CStr(i)
            If i < 10 Then
                lstH.Items.Add("0" + TextI)
                lstHT.Items.Add("0" + TextI)
            Else
                lstH.Items.Add(TextI)
                lstHT.Items.Add(TextI)
            End If

            i += 1
        Loop Until i > 23
        ' The end hour defaults to 23, the last item.
        lstHT.SelectedIndex = 23
    End Sub

    ''' <summary>
    ''' Fills both minute lists the same way, with "00" to "59".
    ''' </summary>
    Private Sub Load_lstT()
        Dim i As Integer = 00
        Dim TextI As String

        Do
            TextI = CStr(i)
            If i < 10 Then
                lstM.Items.Add("0" + TextI)
                lstMT.Items.Add("0" + TextI)
            Else
                lstM.Items.Add(TextI)
                lstMT.Items.Add(TextI)
            End If

            i += 1
        Loop Until i > 59
        ' The end minute defaults to 59, so an untouched range ends at 23:59.
        lstMT.SelectedIndex = 59
    End Sub

    ''' <summary>
    ''' Runs the same validation as btnReport_Click, but Add mode is set first, so DisplayGrid
    ''' merges the new rows into the stored result and BuildTitle appends to the old title; Random
    ''' and Order are left as they were.
    ''' </summary>
    Protected Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Session("Add") = 1 'multiple report
        Dim strErr As String = ""
        Dim strSQlUsers As String = ""
        Dim errFoundTo As Boolean = False
        Dim errFoundFrom As Boolean = False
        Dim errFoundRep As Boolean = False
        Dim access As String = Session("Access")


        lblError.Text = ""
        Try
            Dim FromDate As ctrlCalendar = DirectCast(UpdatePanel6.FindControl("CtrlFrom"), ctrlCalendar)
            Dim ToDate As ctrlCalendar = DirectCast(UpdatePanel7.FindControl("CtrlTo"), ctrlCalendar)

            Dim df As String = FromDate.GetDate()
            Dim dt As String = ToDate.GetDate()

            strFrom = df + " " + lstH.SelectedValue + ":" + lstM.SelectedValue
            strTo = dt + " " + lstHT.SelectedValue + ":" + lstMT.SelectedValue

            'validate date and reports
            If (access <> 12) And (access <> 4) Then
                If CDate(strFrom) < DateAdd(DateInterval.Day, -186, Now()) Then
                    lblErr.Text += "Start Date is more then a month ago. "
                    errFoundFrom = True
                End If


                If CDate(strTo) < DateAdd(DateInterval.Day, -186, Now()) Then
                    lblErr.Text += "End Date is more then a month ago. "
                    errFoundTo = True
                End If

            End If

            If lstReport.SelectedIndex = 0 And access <> 5 Then
                lblError.Text = lblErr.Text + "Select Report. "
                errFoundRep = True
            End If

            If errFoundFrom Or errFoundTo Or errFoundRep Then
                Return
            End If

            Session("Title") = BuildTitle()
            DisplayGrid("")


        Catch ex As Exception
            lblErr.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Runs the query built by BuildSelect through dbCmds.SelectQuery, stores the result and its
    ''' row count in session, then binds it and shows the random-sample controls.
    ''' </summary>
    Private Sub DisplayGrid(ByVal SortField As String)
        Dim ds As DataSet
        Dim strSQL As String
        Dim strconn As String = ConfigurationManager.AppSettings("strConn")
        Dim temp As DataSet = New DataSet
        Try

            lbInfo.Text = ""

            BuildSelect(strSQL)
            ds = dbCmds.SelectQuery(strconn, strSQL)        'retrieve sql statement results  

            If Session("Add") = 1 Then
                temp = CType(Session("GridView"), DataSet)
                ' DataSet.Merge adds the stored rows to the new ones when the tables have no
                ' primary key, so Total then counts both reports.
                ds.Merge(temp)
            End If

            'keep viewstate
            Session("GridView") = ds
            ' Total feeds the footer, the random-count check and the export check.
            Session("Total") = ds.Tables(0).Rows.Count

            ' Zero rows hide the random controls and empty the grid; the empty dataset is still
            ' stored in GridView.
            If Session("Total") = 0 Then
                lbInfo.Text = "0 records"

                txtN.Visible = False 'random
                btnRandom.Visible = False 'random

                ds = Nothing
                dgReport.DataSource = ds
                dgReport.DataBind()
                Return
            Else
                ' Only report 5 offers the Add button once rows come back, and the typed number is
                ' cleared for the next one.
                If lstReport.SelectedIndex = 5 Then
                    txt.Text = "" 'reset test
                    btnAdd.Visible = True
                End If

            End If

            'sort dataset
            Dim dv As DataView
            dv = ds.Tables(0).DefaultView
            ' strOrderBy is set only inside dgReport_Sorting, so on a report click the grid keeps
            ' the query's ORDER BY.
            If Len(strOrderBy) > 0 Then
                dv.Sort = strOrderBy
            End If

            dgReport.DataSource = dv
            dgReport.DataBind()

            txtN.Visible = True 'random
            btnRandom.Visible = True 'random

        Catch ex As Exception
            lblError.Visible = True
            lblError.Text = ex.Message
        End Try
    End Sub


    ''' <summary>
    ''' Clicking the current column flips the direction, and a new column starts ascending: clicking
    ''' Date gives "Date ASC", clicking it again gives "Date DESC", and then clicking SMS gives "SMS
    ''' ASC".
    ''' </summary>
    Private Sub dgReport_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles dgReport.Sorting

        Dim sSortField As String
        ' Returns to the first page so the re-sorted rows start from the top.
        dgReport.PageIndex = 0 'returned to 1 page

        'create custom sort order
        sSortField = e.SortExpression

        If sSortField = Session("Column") Then
            If Session("Order") = "ASC" Then
                strOrderBy = e.SortExpression & " DESC"
                Session("Order") = "DESC"
            Else
                strOrderBy = e.SortExpression & " ASC"
                Session("Order") = "ASC"
            End If
        Else
            strOrderBy = e.SortExpression & " ASC"
            Session("Order") = "ASC"
        End If

        Session("Column") = e.SortExpression
        Call BindData()

    End Sub

    Private Sub dgReport_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles dgReport.PageIndexChanging
        ' A page change rebinds from the stored data without running the query again.
        dgReport.PageIndex = e.NewPageIndex
        Call BindData()
    End Sub


    ''' <summary>
    ''' Rebinds from session rather than the database, and Random selects the sample or the full
    ''' set; the chosen set has to be in session for Tables(0) to be read.
    ''' </summary>
    Private Sub BindData() 'reset ds after paging or export

        Dim ds As DataSet

        If Session("Random") = 0 Then
            ds = CType(Session("GridView"), DataSet)
        ElseIf Session("Random") = 1 Then
            ds = CType(Session("Randomdset"), DataSet)
        End If

        'sort dataset
        Dim dv As DataView
        dv = ds.Tables(0).DefaultView
        If Len(strOrderBy) > 0 Then
            dv.Sort = strOrderBy
        End If

        dgReport.DataSource = dv
        dgReport.DataBind()

    End Sub


End Class
