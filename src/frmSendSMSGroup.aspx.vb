Imports System.IO
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls

Imports System.Runtime.InteropServices
Imports System.Configuration

''' <summary>
''' Web form that sends one message to every entry of a saved recipient group. It checks the group's
''' size and cost, debits the account, writes a spool file to the folder named by the BulkSMSPath
''' setting, then redirects to frmRef1.aspx with a summary.
''' </summary>
Public Class frmSendSMSGroup
    Inherits System.Web.UI.Page

    Protected WithEvents txtUrl As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCnt As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDebits As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents UpdatePanel5 As System.Web.UI.UpdatePanel
    Protected WithEvents rbown As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rbmaster As System.Web.UI.WebControls.RadioButton
    Protected WithEvents lstRecip As System.Web.UI.WebControls.DropDownList
    Protected WithEvents UpdatePanel1 As System.Web.UI.UpdatePanel
    Protected WithEvents lstmsg As System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnDeleteMsg As System.Web.UI.WebControls.Button
    Protected WithEvents UpdatePanel2 As System.Web.UI.UpdatePanel
    Protected WithEvents txtmsg As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents btnSaveMsg As System.Web.UI.WebControls.Button
    Protected WithEvents RequiredFieldValidator3 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents UpdatePanel3 As System.Web.UI.UpdatePanel
    Protected WithEvents txtChar As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents UpdatePanel6 As System.Web.UI.UpdatePanel
    Protected WithEvents ctrlSched As ctrlCalendar
    Protected WithEvents lstH As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents lstM As System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnSend As System.Web.UI.WebControls.Button
    Protected WithEvents btnClear As System.Web.UI.WebControls.Button

    Dim dset As DataSet
    ''' <summary>
    ''' Passed to dbUserAdmin.DebitAccount when the send is charged, and checked afterwards; the
    ''' debit is reversed after a failed spool write only while it is still 0.
    ''' </summary>
    Public res As Integer
    Public amount As Int32
    Public credit As Int32
    Public UserId As String

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()

    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim myMenu As String

        ' A request without a signed-in user is handed to Default.aspx, and Server.Transfer ends
        ' the processing of this page.
        If Session("UserID") = Nothing Then
            Server.Transfer("Default.aspx")
        End If
        ' Cleared on every request, so an error shows only for the postback that produced it.
        lblError.Text = ""
        btnSend.Enabled = True
        ' The lists are filled only on the first request; on postbacks they come back from view
        ' state with their selections kept.
        If Not Page.IsPostBack Then
            myMenu = set_menu()
            ' The own/master choice is offered only when the sub-user menu is exactly "23".
            If myMenu = "23" Then
                rbown.Visible = True
                rbmaster.Visible = True
            Else
                rbown.Visible = False
                rbmaster.Visible = False
            End If
            ReloadGr() 'Recipient Group
            ReloadMsg() 'Saved Messages
            Load_lstH() 'Time
            Load_lstT()
        End If

    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        lblError.Text = ""
        ' CheckDebits recounts the selected group and writes the count to txtCnt and the total
        ' cost to txtDebits. It leaves text in lblError for an empty group, too many recipients or
        ' too little credit, and any such text stops the send here.
        CheckDebits()
        If lblError.Text <> "" Then Exit Sub

        Dim debits As Integer
        ' Len returns a number, so a non-empty box counts as True; an empty box leaves debits at
        ' 0.
        If Len(txtDebits.Text) Then
            debits = CInt(txtDebits.Text)
        End If

        Try
            ' The "-1" credit marker charges the owner's account instead of the signed-in user's,
            ' matching the account CheckDebits checked.
            If Session("credit") = "-1" Then
                UserId = Session("owner")
            Else
                UserId = Session("UserID")
            End If
            res = 0
            amount = CInt(txtCnt.Text)
            ' The returned credit becomes Session("Cr"), which CheckDebits compares with the group
            ' cost on the next send.
            credit = dbUserAdmin.DebitAccount(UserId, debits, amount, res)
            Session("Cr") = credit
            Try
                ' The file is written only after the debit. A failure rethrows after the reversal,
                ' so the outer Catch reports it and OpenWindow is skipped.
                CreateFile(CInt(txtCnt.Text))
            Catch
                ' No spool file, no send: the units go back.
                If res = 0 Then Session("Cr") = dbUserAdmin.DebitAccount(UserId, debits, 0, 2)
                Throw
            End Try
            ' Reached only once the spool file exists; OpenWindow ends the response with a
            ' redirect.
            OpenWindow(CInt(txtCnt.Text), debits)
        Catch eX As Exception
            lblError.Text = eX.Message
        End Try
    End Sub

    ''' <summary>
    ''' Returns how many entries of the selected group are numeric, and adds each one's
    ''' Tools.GetDebit cost to debits, which the caller passes in at 0. For a group of three rows
    ''' where one entry is not numeric, it returns 2 and adds two costs.
    ''' </summary>
    Private Function CountList(ByRef debits As Integer) As Integer
        Dim ds As DataSet
        Dim myMenu As String
        Dim cnt As Integer
        Dim dv As DataView
        Dim dvText As String
        Dim i As Integer

        Try
            ' For the "-1" marker, the data source follows set_menu: "2" reads the user's own
            ' data, "3" the owner's, and "23" or "32" follow rbown. Any other menu leaves ds as
            ' Nothing, and its first use below lands in the Catch.
            If Session("credit") = "-1" Then
                myMenu = set_menu()
                Select Case myMenu
                    Case "2"
                        ds = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))
                    Case "3"
                        ds = xmlCmd.LoadData(Session("Owner"), Session("xsdPath"))
                    Case "23", "32"
                        If rbown.Checked Then
                            ds = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))
                        Else
                            ds = xmlCmd.LoadData(Session("Owner"), Session("xsdPath"))
                        End If
                End Select
            Else
                ds = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))
            End If

            'load recipients
            dv = New DataView
            With dv
                .Table = ds.Tables(1)
                ' Table 1 holds one row per group member, with the group name in column grn and
                ' the entry in the second column. Apostrophes are doubled so a group name
                ' containing one still forms a valid filter literal.
                .RowFilter = "grn = '" & Replace(lstRecip.SelectedValue, "'", "''") & "'"
                .AllowEdit = True
            End With
            i = 0
            cnt = 0
            ' ItemArray gives DBNull.Value rather than Nothing for an empty field, so in practice
            ' the loop ends through the count check below. An empty view throws on Item(0); the
            ' Catch then fills lblError and the function returns 0.
            Do While Not IsNothing(dv.Item(i).Row.ItemArray(1))
                dvText = (dv.Item(i).Row.ItemArray(1))
                If IsNumeric(dvText) Then
                    debits = debits + Tools.GetDebit(dvText)
                    cnt = cnt + 1
                End If
                i = i + 1
                If i > dv.Count - 1 Then Exit Do
            Loop
            Return (cnt)
        Catch eX As Exception
            lblError.Text = eX.Message
        End Try

    End Function

    ''' <summary>
    ''' Writes one spool file: header lines UID, optional DUE, SAD, RCR and MSG, followed by one
    ''' line per group entry.
    ''' </summary>
    Private Sub CreateFile(ByVal cnt As Integer)

        Dim myTime As String
        Dim path As String
        Dim msg As String
        Dim filePath As String = ConfigurationManager.AppSettings("BulkSMSPath")
        ' Twelve digits to the second, so two sends by one user in the same second share a name;
        ' the append-mode StreamWriter then adds to that file.
        myTime = Format(Now(), "yyMMddHHmmss")
        ' The setting is joined directly, so it must end with a path separator.
        path = filePath & Session("userid") & "_" & myTime & ".sms"

        ' Line breaks become spaces so the whole message stays on the single MSG: line.
        msg = Replace(Trim(txtmsg.Value), vbCrLf, " ")
        Try
            'open or create the destination file
            Dim info As New DirectoryInfo(filePath)
            If info.Exists = False Then
                info.Create()
            End If
            Dim sw As StreamWriter = New StreamWriter(path, True)

            'Write UID
            sw.WriteLine("UID:" & Session("UserID"))

            'duedate
            Dim ctrlSched As ctrlCalendar = CType(Me.UpdatePanel6.FindControl("CtrlSched"), ctrlCalendar)
            ' DUE appears only when a date is chosen, as the calendar's date text followed by
            ' "HH:mm" from the hour and minute lists.
            If ctrlSched.GetDate() <> "" Then
                Dim dt As String = ctrlSched.GetDate()
                myTime = dt + " " & lstH.SelectedValue & ":" & lstM.SelectedValue
                sw.WriteLine("DUE:" & myTime)
            End If

            'Write sender
            sw.WriteLine("SAD:" & Session("SourceAddr"))

            'write record count
            sw.WriteLine("RCR:" & cnt)

            'Write msg (truncate msg if > 160)
            sw.WriteLine("MSG:" & Left(msg, 160))

            'write recipients
            Dim dset As DataSet
            Dim dv As DataView
            ' Picks the same data as CountList for menus "2", "3", "23" and "32": the owner's for
            ' "3", or for "23" and "32" when rbown is not checked.
            If Session("credit") = "-1" AndAlso (set_menu() = "3" OrElse (set_menu() <> "2" AndAlso Not rbown.Checked)) Then
                dset = xmlCmd.LoadData(Session("Owner"), Session("xsdPath"))
            Else
                dset = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))
            End If
            dv = New DataView
            With dv
                .Table = dset.Tables(1)
                .RowFilter = "grn = '" & Replace(lstRecip.SelectedValue, "'", "''") & "'"
                .AllowEdit = True
            End With
            Dim i As Integer = 0
            Do While Not IsNothing(dv.Item(i).Row.ItemArray(1))
                sw.WriteLine(dv.Item(i).Row.ItemArray(1))
                i = i + 1
                If i > dv.Count - 1 Then Exit Do
            Loop

            ' Close the file
            sw.Close()
        Catch eX As Exception
            lblError.Text = eX.Message
            ' Rethrown so btnSend_Click can reverse the debit and skip the redirect.
            Throw
        End Try

    End Sub

    Private Sub btnSaveMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMsg.Click
        Try
            ' Blank input is ignored, and longer text is cut to 160 characters, the same limit the
            ' spool file uses.
            If Len(Trim(txtmsg.Value)) = 0 Then
                Exit Sub
            End If
            Dim msg As String = Left(Trim(txtmsg.Value), 160)
            xmlCmd.SaveMsg(Session("UserID"), msg, Session("xsdpath"))
            ReloadMsg()
        Catch eX As Exception
            lblError.Text = eX.Message
        End Try
    End Sub

    Private Sub btnDeleteMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteMsg.Click
        Dim sessionUserId As String = Session("UserID")
        ' Item 0 is the prompt added by ReloadMsg, so list position n maps to stored message n-1.
        ' Selecting the prompt, or the lone "Saved Messages Empty" item, deletes nothing.
        Dim index As Integer = lstmsg.SelectedIndex - 1

        If lstmsg.SelectedIndex = 0 Then Exit Sub
        Try
            xmlCmd.DeleteMsg(Session("UserID"), index, Session("xsdPath"))
            ReloadMsg()
        Catch eX As Exception
            lblError.Text = eX.Message
        End Try
        ' Runs whether or not the delete succeeded, resetting the editor and its counter.
        txtmsg.Value = ""
        txtChar.Value = "160 Characters Left..."
    End Sub
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Index 0 is the prompt or empty-list item added by ReloadGr and ReloadMsg.
        lstRecip.SelectedIndex = 0
        lstmsg.SelectedIndex = 0
        txtmsg.Value = ""
        txtChar.Value = "160 Characters Left..."
        lblError.Text = ""
    End Sub

    Private Sub ReloadGr()
        Dim ds As DataSet
        ' Loading sits outside the Try below, so a LoadData failure propagates to the caller; only
        ' binding errors, including a Nothing ds, end up in lblError.
        If Session("credit") = "-1" Then
            Dim myMenu As String
            myMenu = set_menu()
            Select Case myMenu
                Case "2"
                    ds = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))
                Case "3"
                    ds = xmlCmd.LoadData(Session("Owner"), Session("xsdPath"))
                Case "23", "32"
                    If rbown.Checked Then
                        ds = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))
                    Else
                        ds = xmlCmd.LoadData(Session("Owner"), Session("xsdPath"))
                    End If
            End Select
        Else
            ds = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))
        End If

        'Recipients
        Try
            If ds.Tables(0).Rows.Count = 0 Then
                lstRecip.Items.Clear()
                lstRecip.Items.Add("Recipient Group Empty")
                Exit Sub
            Else
                ' No DataValueField is set, so each item's value is its "group" text, which
                ' CountList and CreateFile filter on through grn.
                lstRecip.DataSource = ds.Tables(0)
                lstRecip.DataTextField = "group"
                lstRecip.DataBind()
                lstRecip.Items.Insert(0, New ListItem("--Choose a Recipient Group--"))
            End If
        Catch eX As Exception
            lblError.Text = eX.Message
        End Try

    End Sub
    ''' <summary>
    ''' Saved messages always come from the user's own data, table 2, column "message". Item values
    ''' equal their text, which lstmsg_SelectedIndexChanged copies into the editor.
    ''' </summary>
    Private Sub ReloadMsg()
        Try
            Dim dset As DataSet = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))
            If dset.Tables(2).Rows.Count = 0 Then
                lstmsg.Items.Clear()
                lstmsg.Items.Add("Saved Messages Empty")
            Else
                lstmsg.DataSource = dset.Tables(2)
                lstmsg.DataTextField = "message"
                lstmsg.DataBind()
                lstmsg.Items.Insert(0, New ListItem("--Choose a Saved Message--"))
            End If
        Catch eX As Exception
            lblError.Text = eX.Message
        End Try
    End Sub

    ''' <summary>
    ''' Runs before every send. Later checks overwrite lblError with "=", so the limit message
    ''' replaces the empty-group one, while the credit message is appended to whatever is already
    ''' there.
    ''' </summary>
    Private Sub CheckDebits()

        Dim credit As Boolean = False

        lblError.Text = ""
        Dim TotalDebits As Integer
        Dim NoOfSMS As Integer
        Try
            If Session("credit") = "-1" Then
                UserId = Session("owner")
            Else
                UserId = Session("UserID")
            End If
            ' TotalDebits starts at 0 and is filled by CountList through its ByRef parameter. If
            ' CountList fails it returns 0, so the group is then reported as empty.
            NoOfSMS = CountList(TotalDebits)
            Dim UserDet As UserDetails = dbUserAdmin.SelectUserDetails(UserId)

            ' The send limit comes from the user stored in session, not from the charged account.
            ' A missing entry throws, and its message is appended in the Catch.
            Dim myUser As UserDetails = CType(Session("myUser"), UserDetails)

            If NoOfSMS = 0 Then lblError.Text = "Group '" & lstRecip.SelectedValue & "' is empty."
            If myUser.MaxAllowedSMS < NoOfSMS Then lblError.Text = "Your account is set to send maximum of " & myUser.MaxAllowedSMS & " SMS per time. "
            ' These boxes are written even when a check failed; btnSend_Click reads them only when
            ' lblError is empty.
            txtDebits.Text = TotalDebits
            txtCnt.Text = NoOfSMS

            ' Example: a Session("Cr") of 10 against a group costing 12 adds the credit warning
            ' and blocks the send.
            If Session("Cr") < TotalDebits Then lblError.Text &= "Insufficient Credit. Please credit your account."
        Catch ex As Exception
            lblError.Text &= ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Ends the request with a redirect to frmRef1.aspx, passing the group name, the first 20
    ''' characters of the message, the count, the cost and the schedule.
    ''' </summary>
    Private Sub OpenWindow(ByVal cnt As Integer, ByVal debits As Integer)
        Dim dtTime As String
        Dim ctrlSched As ctrlCalendar = CType(Me.UpdatePanel6.FindControl("CtrlSched"), ctrlCalendar)
        ' Visual Basic compares a String with Nothing as with "", so this matches the check in
        ' CreateFile; without a date, dt is sent empty.
        If ctrlSched.GetDate() <> Nothing Then
            Dim dt As String = ctrlSched.GetDate()
            dtTime = dt + " " & lstH.SelectedValue & ":" & lstM.SelectedValue
        End If
        Dim url As String
        url = "frmRef1.aspx?"
        url &= "C=3&"
        url &= "To=" & Server.UrlEncode(lstRecip.SelectedValue) & "&"
        url &= "Msg=" & Server.UrlEncode(Left(txtmsg.Value, 20)) & "&"
        url += "From=" & Session("UserID") + "&"
        url &= "cnt=" & cnt & "&"
        url &= "debits=" & debits & "&"
        url &= "dt=" & dtTime
        Response.Redirect(url)
    End Sub

    Protected Sub lstmsg_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        txtmsg.Value = lstmsg.SelectedValue
        ' Example: a 175-character message shows "15 Characters Too Many!!!", and a 100-character
        ' one shows "60 Characters Left...".
        If Len(lstmsg.SelectedValue) > 160 Then
            txtChar.Value = (Len(lstmsg.SelectedValue) - 160) & " Characters Too Many!!!"
        Else
            txtChar.Value = (160 - (Len(lstmsg.SelectedValue))) & " Characters Left..."
        End If
    End Sub
    ''' <summary>
    ''' Fills the hour list with two-digit values 00 to 23, used as the HH part of the due time.
    ''' </summary>
    Private Sub Load_lstH()
        Dim i As Integer = 0
        Dim tempStr As String
        While i <= 23
            tempStr = i.ToString()
            If i < 10 Then
                lstH.Items.Add("0" + tempStr)
            Else
                lstH.Items.Add(tempStr)
            End If

            i = i + 1
        End While
    End Sub

    ''' <summary>
    ''' Fills the minute list lstM with 00 to 59 in the same two-digit form.
    ''' </summary>
    Private Sub Load_lstT()
        Dim i As Integer = 0
        Dim tempStr As String
        While i <= 59
            tempStr = i.ToString()
            If i < 10 Then
                lstM.Items.Add("0" + tempStr)
            Else
                lstM.Items.Add(tempStr)
            End If

            i = i + 1
        End While
    End Sub

    ''' <summary>
    ''' Keeps only the characters 2 and 3 of Session("subUser"), in their original order; an empty
    ''' value is treated as "124", giving "2". Examples: "1234" gives "23", "32" gives "32", and
    ''' "14" gives "".
    ''' </summary>
    Private Function set_menu() As String
        Dim sbuser As String = Session("subUser")
        If Len(sbuser) = 0 Then
            sbuser = "124"
        End If
        Dim userArr As Char() = sbuser.ToCharArray()
        Dim i As Integer
        Dim myMenu As String
        Dim userTmp As String
        myMenu = ""
        For i = 0 To userArr.Length - 1
            userTmp = userArr(i).ToString
            Select Case userTmp
                Case 2
                    myMenu &= "2"
                Case 3
                    myMenu &= "3"
            End Select
        Next
        Return myMenu
    End Function

    ''' <summary>
    ''' Choosing own data rebuilds the group list from the user's data, since ReloadGr reads rbown.
    ''' </summary>
    Protected Sub rbown_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbown.CheckedChanged
        If rbown.Checked Then
            ReloadGr()
        End If
    End Sub

    ''' <summary>
    ''' Choosing master rebuilds the group list from the owner's data, because rbown is then
    ''' unchecked.
    ''' </summary>
    Protected Sub rbmaster_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If rbmaster.Checked Then
            ReloadGr()
        End If
    End Sub

    Protected Sub lstRecip_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
