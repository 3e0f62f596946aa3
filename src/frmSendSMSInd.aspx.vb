Imports System.Configuration
Imports System.Web.UI.WebControls

Partial Public Class frmSendSMSInd
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Phonebook data set, loaded on demand by LstName_SelectedIndexChanged; a new page object is
    ''' built for each request, so it is loaded again on each postback that needs it.
    ''' </summary>
    Public dset As DataSet

    Public amount As Integer
    ''' <summary>
    ''' Result code set by dbUserAdmin.DebitAccount: 0 debited, 1 insufficient balance, 2 nothing
    ''' could be debited.
    ''' </summary>
    Public res As Integer
    ''' <summary>
    ''' Balance returned by the debit, copied into Session("Cr") on success.
    ''' </summary>
    Public credit As Integer
    ''' <summary>
    ''' Account that pays for the send: the owner's or the user's own.
    ''' </summary>
    Public UserId As String


    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Server.Transfer ends processing of this page, so the code below runs only for sessions
        ' that hold a user id.
        If Session("UserID") = Nothing Then
            Server.Transfer("Default.aspx")
        End If

        lblError.Text = ""
        ' The lists are filled only on the first request; on postbacks they come back from view
        ' state, and filling them again would add a second set of hour and minute items.
        If Not Page.IsPostBack Then
            ReloadMsg()
            ReloadNames()
            Load_lstH()
            Load_lstT()
        End If

    End Sub

    Public Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click

        Dim myUser As UserDetails
        ' If the session holds no UserDetails, reading AllowedSMS throws and the outer Catch shows
        ' the message in lblError.
        myUser = CType(Session("myUser"), UserDetails)

        Dim debits As Integer

        Try
            lblError.Text = ""
            ' The unit count comes from the recipient text and is shown in txtDebits before any
            ' debit.
            debits = Tools.GetDebit(Trim(txtRec.Text))
            txtDebits.Text = debits

            ' An AllowedSMS value of "-1" charges the owner account instead of the signed-in user.
            If myUser.AllowedSMS = "-1" Then
                UserId = myUser.Owner
            Else
                UserId = myUser.UID
            End If

            Dim strMsg As String
            ' Line breaks become spaces so the message fits on a single queue record or a single
            ' MSG: line in the spool file.
            strMsg = Replace(Trim(txtmsg.Value), vbCrLf, " ")

            'debit Owner
            Me.credit = dbUserAdmin.DebitAccount(UserId, debits, 1, res)

            ' Units are taken before anything is sent, so each path that fails afterwards must
            ' give them back.
            If res = 0 Then
                'Update credit field
                Session("Cr") = CStr(credit)

                'Check for specified date
                Dim ctrlSched As ctrlCalendar
                ctrlSched = CType(UpdatePanel6.FindControl("CtrlSched"), ctrlCalendar)
                Try
                    ' With no scheduled date the message goes to the "txt" queue at once; with a
                    ' date it is written to the outbox folder.
                    If ctrlSched.GetDate = "" Then

                        Dim messageData As String
                        ' Record layout is SUB:recipients,source address,user id,message; with the
                        ' message cut to 160 characters.
                        messageData = "SUB:" & txtRec.Text & "," + Session("SourceAddr") + "," + Session("UserID") + "," + Left(strMsg, 160) + ";"

                        queue.sendq("txt", messageData)
                    Else
                        ' One recipient.
                        CreateFile(1)

                    End If
                Catch
                    ' Nothing was queued or spooled: the units go back.
                    Session("Cr") = CStr(dbUserAdmin.DebitAccount(UserId, debits, 0, 2))
                    ' Rethrowing skips OpenWindow and lets the outer Catch show the error.
                    Throw
                End Try

                OpenWindow(debits)
                Return  'this is to get out of the calling procedure
            End If

            If res = 1 Then 'insufficient balance
                lblError.Text = "Insufficient Credit. Please credit your account."
                Return
            End If

            If res = 2 Then 'zero debit - max reached or suspended acct
                lblError.Text = "MaxAllowed <1. Contact your administrator."
            End If

        Catch ex As Exception
            lblError.Text = ex.Message
        End Try

    End Sub

    Private Sub CreateFile(ByVal cnt As Integer)
        'create a file to drop in the outbox folder
        Dim sp As String
        ' The file name is joined straight onto this setting, so the configured path must end with
        ' a folder separator.
        sp = ConfigurationManager.AppSettings("BulkSMSPath")

        Dim dt As String
        Dim due As String
        dt = Format(Now(), "yyMMddHHmmss")
        Dim filen As String
        ' The name is the user id plus a timestamp to the second; the writer opens in append mode,
        ' so two sends by one user within the same second go into the same file.
        filen = sp + Session("userid") + "_" + dt + ".sms"

        Dim msg As String
        msg = Replace(Trim(txtmsg.Value), vbCrLf, " ")

        Try
            Dim Wr As System.IO.StreamWriter
            Wr = New System.IO.StreamWriter(filen, True)
            ' Layout: UID, optional DUE, RCR count, SAD source address, MSG text, then the
            ' recipient text as typed.
            Wr.WriteLine("UID:" + Session("UserID"))
            'check for due.property
            Dim ctrlSched As ctrlCalendar
            ctrlSched = CType(UpdatePanel6.FindControl("CtrlSched"), ctrlCalendar)
            If ctrlSched.GetDate <> Nothing Then
                due = ctrlSched.GetDate
                ' The date gets the two-digit hour and minute lists appended, for example date & "
                ' 09:30".
                due = due & " " & lstH.SelectedValue & ":" & lstM.SelectedValue
                Wr.WriteLine("DUE:" & due)
            End If

            Wr.WriteLine("RCR:" & cnt)
            Wr.WriteLine("SAD:" & Session("SourceAddr"))
            Wr.WriteLine("MSG:" & Left(msg, 160))
            Wr.WriteLine(Trim(txtRec.Text))

            Wr.Close()
        Catch ex As Exception
            lblError.Text = ex.Message
            Throw
        End Try
    End Sub

    Private Sub ReloadMsg()
        Try
            Dim Ds As DataSet
            Ds = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))

            ' Table 2 holds saved messages; the prompt inserted at index 0 is why
            ' btnDeleteMsg_Click subtracts one from the selected index.
            If Ds.Tables(2).Rows.Count <> 0 Then
                lstmsg.DataSource = Ds.Tables(2)
                lstmsg.DataTextField = "message"
                lstmsg.DataBind()
                lstmsg.Items.Insert(0, New ListItem("--Choose a Saved Message--"))
            Else
                lstmsg.Items.Clear()
                lstmsg.Items.Add("Saved Messages Empty")
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try


    End Sub
    Private Sub ReloadNames()
        Try
            Dim Ds As DataSet
            Ds = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))

            Dim dView As DataView
            ' Table 1 is the phonebook; the view sorts names for the list, while the emptiness
            ' check uses the table itself.
            dView = Ds.Tables(1).DefaultView
            dView.Sort = "name asc"


            If Ds.Tables(1).Rows.Count <> 0 Then
                Me.LstName.DataSource = dView
                LstName.DataTextField = "name"
                LstName.DataBind()
                LstName.Items.Insert(0, New ListItem("--Search by Name--"))
            Else
                LstName.Items.Clear()
                LstName.Items.Add("PhoneBook Empty")
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Private Sub btnSaveMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMsg.Click
        Try

            ' A blank message is ignored; otherwise at most 160 characters are saved.
            If Len(Trim(txtmsg.Value)) = 0 Then Return

            Dim strMsg As String
            strMsg = Left(Trim(txtmsg.Value), 160)
            xmlCmd.SaveMsg(Session("UserID"), strMsg, Session("xsdPath"))
            ReloadMsg()

        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Private Sub btnDeleteMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteMsg.Click
        Dim msgIndex As Integer

        Dim strUserID As String
        strUserID = Session("UserID")
        ' Index 0 is the prompt item, so nothing is deleted; index 3 deletes saved message 2,
        ' counting from zero.
        If lstmsg.SelectedIndex = 0 Then
            Exit Sub
        Else
            msgIndex = lstmsg.SelectedIndex - 1
        End If

        Try
            xmlCmd.DeleteMsg(Session("UserID"), msgIndex, Session("xsdPath"))
            ReloadMsg()
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
        ' The editor and counter are reset whether or not the delete succeeded.
        txtmsg.Value = ""
        txtChar.Value = "160 Characters Left..."
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        txtRec.Text = ""
        txtmsg.Value = ""
        txtChar.Value = "160 Characters Left..."
        LstName.SelectedIndex = 0
        lstmsg.SelectedIndex = 0
        lblError.Text = ""
        ctrlSched.Visible = False
    End Sub

    Private Sub OpenWindow(ByVal debits As Integer)
        'check for specified date
        Dim dt As String
        Dim ctrlSched As ctrlCalendar
        ctrlSched = CType(UpdatePanel6.FindControl("CtrlSched"), ctrlCalendar)
        ' When no date is set, dt stays unset and the query string ends with an empty "dt=".
        If ctrlSched.GetDate <> Nothing Then
            dt = ctrlSched.GetDate
            dt = dt & " " & lstH.SelectedValue & ":" & lstM.SelectedValue
        End If

        Dim l As String
        l = "frmRef1.aspx?"
        l = l & "C=5&"
        l = l & "To=" & Server.UrlEncode(txtRec.Text) & "&"
        ' Only the first 20 characters of the message are passed on.
        l = l & "Msg=" & Server.UrlEncode(Left(txtmsg.Value, 20)) & "&"
        l += "From=" & Session("UserID") + "&"
        l = l & "debits=" & CStr(debits) & "&"
        l = l & "dt=" & dt


        ' Response.Redirect ends the response, so nothing after OpenWindow in btnSend_Click runs.
        Response.Redirect(l)
    End Sub

    Protected Sub lstMsg_ServerChange(ByVal sender As Object, ByVal e As System.EventArgs)
        txtmsg.Value = lstmsg.SelectedIndex
    End Sub

    Protected Sub lstmsg_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        txtmsg.Value = lstmsg.SelectedValue
        ' Counter against the 160-character limit: 175 characters gives "15 Characters Too
        ' Many!!!", 100 gives "60 Characters Left...".
        If Len(lstmsg.SelectedValue) > 160 Then
            txtChar.Value = Len(lstmsg.SelectedValue) - 160 & " Characters Too Many!!!"
        Else
            txtChar.Value = 160 - Len(lstmsg.SelectedValue) & " Characters Left..."
        End If
    End Sub
    Protected Sub LstName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstName.SelectedIndexChanged
        Try
            If dset Is Nothing Then dset = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))
            If Len(Trim(LstName.SelectedValue)) > 0 Then
                Dim Search As New DataView
                With Search
                    .Table = dset.Tables(1)
                    ' Quotes are doubled for the filter syntax, so O'Neil becomes 'O''Neil'.
                    .RowFilter = "name= '" & Replace(Trim(LstName.SelectedValue), "'", "''") & "'"
                End With
                ' The first matching row's second column fills the recipient box; choosing the
                ' prompt item usually matches no name and clears it.
                If Search.Count > 0 Then txtRec.Text = Search(0).Row.ItemArray(1) Else txtRec.Text = ""
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Private Sub Load_lstH()
        Dim h As Integer
        Dim s As String
        h = 0
        ' Fills hours "00" to "23", zero-padded so DUE and the redirect always carry two digits.
        Do While h < 24
            s = h.ToString
            If h < 10 Then
                lstH.Items.Add("0" & s)
            Else
                lstH.Items.Add(s)
            End If
            h = h + 1
        Loop
    End Sub

    Private Sub Load_lstT()
        Dim h As Integer
        Dim s As String
        h = 0
        ' Fills minutes "00" to "59" in the same two-digit form for lstM.
        Do While h < 60
            s = h.ToString
            If h < 10 Then
                lstM.Items.Add("0" & s)
            Else
                lstM.Items.Add(s)
            End If
            h = h + 1
        Loop
    End Sub


End Class
