Imports System.IO
Imports System.Configuration
Imports System.Web.UI.WebControls


Partial Public Class frmSendSMSList
    Inherits System.Web.UI.Page

    Public amount, res, credit As Integer
    Public UserId As String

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


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim menu As String

        ' A missing or empty user id hands the request to Default.aspx, because the page builds
        ' every path and debit from the session user.
        If Session("UserID") = Nothing Then
            Server.Transfer("Default.aspx")
        End If

        txtViewList.Visible = True

        lblError.Text = ""
        btnSend.Enabled = True
        If Not Page.IsPostBack Then

            ' set_menu keeps only the digits 4 and 5 of the sub-user string, in order; for
            ' example, "1245" gives "45". Only the exact value "45" shows the own/master choice.
            menu = set_menu()
            If menu = "45" Then
                rbown.Visible = True
                rbmaster.Visible = True
            Else
                rbown.Visible = False
                rbmaster.Visible = False
            End If


            'Load List
            ReloadMsg()

            Reloadlist()
            Load_lstH()
            Load_lstT()
        End If
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click

        lblError.Text = ""
        ' CheckDebits counts the selected list and stores the recipient count and debit total in
        ' txtCnt and txtDebits; any error text it leaves in lblError stops the send.
        CheckDebits()
        If lblError.Text <> "" Then Exit Sub


        Dim debits As Integer
        ' Len is used as a condition, so any non-empty debit text is converted; an empty one
        ' leaves debits at 0.
        If Len(txtDebits.Text) Then
            debits = CInt(txtDebits.Text)
        End If
        'only write to file. it will then scheduled by a service.
        Try
            ' A credit value of "-1" charges the owner's account instead of the signed-in user's,
            ' the same rule CheckDebits and set_filename use.
            If Session("credit") = "-1" Then
                UserId = Session("owner")
            Else
                UserId = Session("UserID")
            End If
            res = 0
            amount = CType(txtCnt.Text, Integer)
            ' res is reset to 0 before the call, and the refund below runs only while it is still
            ' 0 after the debit.
            credit = dbUserAdmin.DebitAccount(UserId, debits, amount, res)
            Session("Cr") = credit
            Try
                CreateFile(CInt(txtCnt.Text))
            Catch
                ' No spool file, no send: the units go back.
                If res = 0 Then Session("Cr") = dbUserAdmin.DebitAccount(UserId, debits, 0, 2)
                Throw
            End Try
            ' OpenWindow redirects to the confirmation page, so nothing after a successful send
            ' runs on this page.
            OpenWindow(CInt(txtCnt.Text), debits)
        Catch Ex As Exception
            lblError.Text = Ex.Message()
        End Try

    End Sub
    ''' <summary>
    ''' Returns the number of numeric lines in the selected list file and, through debits, the sum
    ''' of Tools.GetDebit over those lines. Blank or non-numeric lines are skipped. The loop's final
    ''' ReadLine returns Nothing, which IsNumeric rejects, so it is not counted.
    ''' </summary>
    Private Function CountList(ByRef debits As Integer) As Integer
        Dim tx, ls, pth As String
        Dim SR As StreamReader
        Dim cnt As Integer
        tx = ConfigurationManager.AppSettings("ListPath")
        pth = ListFilePath()
        ' The reader is opened outside the Try, so a missing or rejected file propagates to
        ' CheckDebits' handler. A failure while reading instead leaves the function's default
        ' return of 0.
        SR = New StreamReader(pth)
        cnt = 0
        debits = 0
        Try
            Do

                ls = SR.ReadLine()
                If IsNumeric(ls) Then
                    debits += Tools.GetDebit(ls)
                    cnt += 1
                End If

            Loop Until ls Is Nothing

            SR.Close()
            CountList = cnt

        Catch Ex As Exception
            lblError.Text = Ex.Message()
        End Try
    End Function
    ''' <summary>
    ''' Writes one spool file of tagged lines (UID, optional DUE, RCR, SAD, MSG, LST) that a
    ''' scheduled service picks up; nothing is sent from here.
    ''' </summary>
    Private Sub CreateFile(ByVal cnt As Integer)
        Dim pth, tx, sc, lst, cd, tim As String
        tx = ConfigurationManager.AppSettings("BulkSMSPath")
        lst = ConfigurationManager.AppSettings("ListPath")
        tim = Format(Now, "yyMMddHHmmss")


        ' The name is user id, "_", a twelve-digit yyMMddHHmmss stamp and ".sms". The writer opens
        ' in append mode, so two sends by the same user in the same second end up in one file.
        pth = tx + Session("userid") + "_" + tim + ".sms"

        ' Each CRLF becomes one space, so a multi-line message stays on the single MSG line.
        Dim msg As String = Replace(Trim(txtmsg.Value), vbCrLf, " ")

        Try

            Dim SW As New System.IO.StreamWriter(pth, True)

            Dim usr As UserDetails = Session("myUser")
            SW.WriteLine("UID:" & usr.UID)

            Dim ctrlCalendar1 As ctrlCalendar = CType(UpdatePanel6.FindControl("CtrlSched"), ctrlCalendar)
            If ctrlCalendar1.GetDate <> "" Then

                Dim oDate As String = ctrlCalendar1.GetDate
                ' DUE is the calendar date plus the two-digit hour and minute lists, for example
                ' date, space, "09:05". With no date picked the line is left out.
                cd = oDate & " " & lstH.SelectedValue & ":" & lstM.SelectedValue
                SW.WriteLine("DUE:" & cd)
            End If

            'process the list of recipients
            'perhapes they can be separated into groups.

            SW.WriteLine("RCR:" & cnt)
            SW.WriteLine("SAD:" & CStr(Session("SourceAddr")))
            SW.WriteLine("MSG:" & Left(msg, 160))

            Dim sline As String
            ' LST holds the list directory from set_filename followed by the selected file name,
            ' so the service reads the same file CountList counted.
            sline = set_filename()
            sline = sline & lstRecip.SelectedValue
            SW.WriteLine("LST:" & sline)
            SW.Close()

        Catch Ex As Exception
            lblError.Text = Ex.Message()
            ' The error is shown and then re-thrown so btnSend_Click can return the debited units.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fills lstRecip with the *.lst files in the current list directory, creating the directory if
    ''' it does not exist. In both outcomes index 0 is a non-file entry, the placeholder or
    ''' "Recipient List Empty", which is why the view and delete handlers ignore index 0.
    ''' </summary>
    Private Sub Reloadlist()
        'Load the recipient list
        Dim tx As String
        Dim pth As String
        tx = ConfigurationManager.AppSettings("ListPath")
        pth = set_filename()
        txtTar.Text = pth
        Try

            Dim info As System.IO.FileInfo
            Dim di As New System.IO.DirectoryInfo(pth)
            If Not di.Exists Then
                di.Create()
            End If

            Dim fileArray() As System.IO.FileInfo = di.GetFiles("*.lst")

            Dim count As Integer = 0

            lstRecip.Items.Clear()

            For Each info In fileArray
                lstRecip.Items.Add(info.Name)
                count = count + 1
            Next

            If count > 0 Then
                lstRecip.Items.Insert(0, New ListItem("--Choose a Recipient List--"))
            End If

            If count = 0 Then
                lstRecip.Items.Add("Recipient List Empty")

            End If

        Catch Ex As Exception
            lblError.Text = Ex.Message()
        End Try


    End Sub

    Private Sub btnSaveMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMsg.Click
        Try
            ' Blank or whitespace-only text is not saved; longer text is cut to 160 characters
            ' before it is stored.
            If Len(Trim(Me.txtmsg.Value)) = 0 Then Exit Sub
            Dim msg As String = Left(Trim(Me.txtmsg.Value), 160)
            xmlCmd.SaveMsg(Session("UserID"), msg, Session("xsdPath"))
            ReloadMsg()
        Catch Ex As Exception
            lblError.Text = Ex.Message()
        End Try


    End Sub

    Private Sub btnDeleteMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteMsg.Click
        'Delete the saved message
        Dim uid As String
        Dim idx As Integer

        uid = Session("UserID")
        If Me.lstmsg.SelectedIndex = 0 Then
            Exit Sub
        End If

        ' Index 0 is the placeholder ReloadMsg inserts, so subtracting 1 gives the row position in
        ' the saved-message table.
        idx = lstmsg.SelectedIndex - 1
        Try
            xmlCmd.DeleteMsg(Session("UserID"), idx, Session("xsdPath"))
            ReloadMsg()

        Catch Ex As Exception
            lblError.Text = Ex.Message()
        End Try
        ' The message box is reset even when the delete failed.
        Me.txtmsg.Value = ""
        Me.txtChar.Value = "160 Characters Left... "
    End Sub

    Private Sub ReloadMsg()
        Dim ds As DataSet
        Try
            ds = xmlCmd.LoadData(Session("UserID"), Session("xsdPath"))
            ' Table index 2 of the loaded data set holds the saved messages in its "message"
            ' column.
            If ds.Tables(2).Rows.Count = 0 Then
                Me.lstmsg.Items.Clear()
                Me.lstmsg.Items.Add("Saved Messages Empty")
                Exit Sub
            End If
            ' No value field is bound, so each item's value is its text;
            ' lstmsg_SelectedIndexChanged relies on this to copy the message.
            Me.lstmsg.DataSource = ds.Tables(2)
            Me.lstmsg.DataTextField = "message"
            Me.lstmsg.DataBind()
            Me.lstmsg.Items.Insert(0, New ListItem("--Choose a Saved Message--"))


        Catch Ex As Exception
            lblError.Text = Ex.Message()
        End Try


    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        'Clear the form except the recipient list
        Me.lstRecip.SelectedIndex = 0
        Me.txtmsg.Value = ""
        Me.txtChar.Value = "160 Characters Left..."
        Me.btnSend.Enabled = True
        Me.lblError.Text = ""

    End Sub

    Private Sub btnDeleteList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteList.Click
        'Delete the recipient list
        Dim tg, tx As String
        If Me.lstRecip.SelectedIndex = 0 Then
            Exit Sub
        End If
        tx = ConfigurationManager.AppSettings("ListPath")
        ' ListFilePath throws for a name outside the list directory, and the Try below reports
        ' that in lblError.
        tg = ListFilePath()
        Try
            System.IO.File.Delete(tg)
            Me.txtViewList.Text = ""
            Me.Reloadlist()

        Catch Ex As Exception
            lblError.Text = Ex.Message()
        End Try

    End Sub

    ''' <summary>
    ''' Sets txtCnt and txtDebits for btnSend_Click and leaves any problem as text in lblError; an
    ''' empty lblError means the send may go ahead.
    ''' </summary>
    Private Sub CheckDebits()
        Dim cnt, debits As Integer
        Dim new_credit As Boolean = False
        lblError.Text = ""
        Try
            If Session("credit") = "-1" Then
                UserId = Session("owner")
            Else
                UserId = Session("UserID")
            End If

            cnt = CountList(debits)


            Dim mc As UserDetails = dbUserAdmin.SelectUserDetails(UserId)

            Dim usr As UserDetails = Session("myUser")
            If usr.MaxAllowedSMS < cnt Then
                lblError.Text = "Your account is set to send maximum of " & usr.MaxAllowedSMS & " SMS per time. "
            End If

            Me.txtDebits.Text = debits
            Me.txtCnt.Text = cnt

            If cnt = 0 Then
                ' This assignment replaces any limit message set above, while the credit message
                ' below is appended.
                lblError.Text = "List file: " & lstRecip.SelectedValue & " empty or not in correct format."
            End If
            ' Example: with Session("Cr") at 50 and a list costing 60, the credit message is added
            ' and the send is blocked.
            If Session("Cr") < debits Then
                lblError.Text &= "Insufficient Credit. Please credit your account."
            End If

        Catch Ex As Exception
            lblError.Text &= Ex.Message()
        End Try

    End Sub
    Private Sub OpenWindow(ByVal cnt As Integer, ByVal debits As Integer)
        Dim s As String
        Dim Dt As String
        Dim ctrlCalendar1 As ctrlCalendar = CType(Me.UpdatePanel6.FindControl("CtrlSched"), ctrlCalendar)
        ' In Visual Basic an empty string equals Nothing, so both cases skip the date, and Dt
        ' stays Nothing, giving a trailing "dt=".
        If ctrlCalendar1.GetDate <> Nothing Then
            Dim oDate As String = ctrlCalendar1.GetDate
            Dt = oDate & " " & lstH.SelectedValue & ":" & lstM.SelectedValue
        End If
        s = "frmRef1.aspx?"
        s = s & "C=4&"
        s = s & "To=" & Server.UrlEncode(lstRecip.SelectedValue) & "&"
        ' Only the first 20 characters of the message go in the query string. Example: list
        ' "a.lst", cnt 3, debits 6 gives "...To=a.lst&Msg=...&From=<user>&cnt=3&debits=6&dt=".
        s = s & "Msg=" & Server.UrlEncode(Left(txtmsg.Value, 20)) & "&"
        s = s & "From=" & Session("UserID") + "&"
        s = s & "cnt=" & cnt & "&"
        s = s & "debits=" & debits & "&"
        s = s & "dt=" & Dt
        Response.Redirect(s)
    End Sub

    Protected Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        If lstRecip.SelectedIndex = 0 Then
            Exit Sub

        End If

        Dim pth As String
        Dim readText As String

        readText = ""

        Try
            pth = ListFilePath()

            Using sr As StreamReader = New StreamReader(pth)
                Dim txt As String
                ' Every line is read and followed by CRLF; the final Nothing read also adds one
                ' CRLF, so the text ends with an extra blank line.
                Do
                    txt = sr.ReadLine()
                    readText = readText & txt & vbCrLf
                Loop Until txt Is Nothing
                sr.Close()
                txtViewList.Visible = True
                txtViewList.Text = readText
            End Using


        Catch Ex As Exception
            lblError.Text = "The file could not be read: " & Ex.Message
        End Try
    End Sub
    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim pth As String
        Dim sw As StreamWriter
        ' The selected file is overwritten with the text box contents, plus the newline WriteLine
        ' adds. Errors go to the console rather than lblError.
        pth = ListFilePath()
        sw = New StreamWriter(pth)
        Try
            sw.WriteLine(txtViewList.Text)
        Catch Ex As Exception
            Console.WriteLine("The file could not be read:")
            Console.WriteLine(Ex.Message)
        Finally
            sw.Close()
        End Try
    End Sub

    Protected Sub lstmsg_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstmsg.SelectedIndexChanged
        Me.txtmsg.Value = lstmsg.SelectedValue
        ' Example: a 170-character message shows "10 Characters Too Many!!!" and a 150-character
        ' one "10 Characters Left...".
        If Len(lstmsg.SelectedValue) > 160 Then
            Me.txtChar.Value = (Len(lstmsg.SelectedValue) - 160) & _
            " Characters Too Many!!!"
        Else
            Me.txtChar.Value = (160 - Len(lstmsg.SelectedValue)) & _
        " Characters Left..."

        End If
    End Sub
    Private Sub Load_lstH()
        Dim i As Integer
        Dim s As String
        i = 0

        ' Adds "00" through "23", zero-padded so the DUE and dt values always hold two-digit
        ' hours.
        Do While i <= 23
            s = i.ToString
            If i < 10 Then
                Me.lstH.Items.Add("0" & s)
            Else
                Me.lstH.Items.Add(s)
            End If
            i += 1
        Loop
    End Sub
    Private Sub Load_lstT()
        Dim i As Integer
        Dim s As String
        i = 0

        ' Adds minutes "00" through "59" to lstM, padded the same way as the hours.
        Do While i <= 59
            s = i.ToString
            If i < 10 Then
                Me.lstM.Items.Add("0" & s)
            Else
                Me.lstM.Items.Add(s)
            End If
            i += 1
        Loop
    End Sub

    Protected Sub lstRecip_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The preview is cleared so it never shows the contents of a different list than the one
        ' selected.
        Me.txtViewList.Text = ""
    End Sub

    Protected Sub rbown_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbown.CheckedChanged
        If rbown.Checked = True Then
            ' Own lists may be edited and saved; set_filename now resolves to the user's own
            ' directory for the reload.
            Me.btnSave.Enabled = True
            Me.txtViewList.Text = ""
            Me.Reloadlist()
        End If
    End Sub

    Protected Sub rbmaster_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If rbmaster.Checked = True Then
            ' Saving is disabled while the owner's lists are shown, and the reload switches to the
            ' owner's directory.
            Me.btnSave.Enabled = False
            Me.txtViewList.Text = ""
            Me.Reloadlist()
        End If
    End Sub
    Private Function set_menu() As String
        Dim chs() As Char
        Dim sm, m As String
        Dim i As Integer


        sm = Session("subUser")
        ' An empty sub-user string defaults to "124", which filters down to "4".
        If Len(sm) = 0 Then sm = "124"
        m = ""

        chs = sm.ToCharArray


        For i = 0 To chs.Length - 1
            sm = chs(i).ToString
            Select Case sm
                ' The one-character string is compared with an Integer, so Visual Basic converts
                ' it to a number before the match.
                Case 4
                    m = m & "4"
                Case 5
                    m = m & "5"
            End Select
        Next

        Return m

    End Function

    ''' <summary>
    ''' Resolves the selected list name inside the current list directory. Any name whose full path
    ''' does not have exactly that directory as its parent, such as "..\x.lst" or "sub\x.lst",
    ''' raises UnauthorizedAccessException. The comparison ignores case.
    ''' </summary>
    Private Function ListFilePath() As String
        Dim dir As String = Path.GetFullPath(set_filename())
        Dim full As String = Path.GetFullPath(dir & Me.lstRecip.SelectedValue)
        If Not String.Equals(Path.GetDirectoryName(full), dir.TrimEnd(Path.DirectorySeparatorChar), StringComparison.OrdinalIgnoreCase) Then
            Throw New UnauthorizedAccessException("Invalid list file.")
        End If
        Return full
    End Function

    Private Function set_filename() As String
        Dim pth, menu As String
        pth = ConfigurationManager.AppSettings("ListPath")

        ' For a "-1" credit account, menu "4" uses the user's own folder and "5" the owner's. With
        ' "45" or "54", the own radio button picks the user's folder, and otherwise the owner's.
        If Session("credit") = "-1" Then
            menu = set_menu()

            Select Case menu
                Case "4"
                    set_filename = pth + Session("UserID") + "\"
                Case "5"
                    set_filename = pth + Session("Owner") + "\"
                Case "45", "54"
                    If Me.rbown.Checked = True Then
                        set_filename = pth + Session("UserID") + "\"
                    Else
                        set_filename = pth + Session("Owner") + "\"
                    End If
            End Select


        Else
            set_filename = pth + Session("UserID") + "\"

        End If


    End Function


End Class
