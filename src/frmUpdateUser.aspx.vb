Imports System.Data.SqlClient
Imports System.Math
Imports System.Net.Mail
Imports System.IO
Imports System.Configuration


''' <summary>
''' Code-behind for the user-maintenance page. The logged-in user's session access level decides
''' which accounts appear in dlUsers and which access levels can be assigned. Choosing an account
''' fills the form through PopulateFields. btnEdit writes the form back, btnDelete removes the
''' account, and btnReset mails out a new PIN.
''' </summary>
Public Class frmUpdateUser
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the account the delete is charged to. btnDelete sets it from the session just before
    ''' calling DeleteUser and then passes it to OpenWindow.
    ''' </summary>
    Public userID As String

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
        ' A missing session value becomes 0 here. The UserID check that follows is what sends
        ' visitors without a session back to Default.aspx.
        Dim access As Integer = Session("Access")
        If Session("UserID") = Nothing Then
            Server.Transfer("Default.aspx")
        End If
        lblError.Text = ""
        lblInfo.Text = ""
        ' Only root sessions (access 12) may edit the source address or use the password reset
        ' button. The check runs on every request, including postbacks.
        If access = 12 Then
            btnReset.Visible = True
            txtSrcAddr.Enabled = True
        Else
            txtSrcAddr.Enabled = False
            btnReset.Visible = False
        End If
        ' The user list is built only on the first request, so the dropdown keeps the user's
        ' choice across postbacks.
        If Not Page.IsPostBack() Then
            Try
                LoadUsers()
                Me.loadAccess()
                txtMSISDN.Visible = False
                lbMSISDN.Visible = False
            Catch err As Exception
                lblError.Visible = True
                lblError.Text = err.Message
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Copies one account's stored details into the form. For limited sessions (access 0) that
    ''' account is always the logged-in user. For any other session it is the account chosen in
    ''' dlUsers.
    ''' </summary>
    Private Sub PopulateFields()
        Dim myUser As UserDetails
        Dim strsub As String
        lblCr.Text = ""
        If Session("Access") = 0 Then        ' limited user
            myUser = dbUserAdmin.SelectUserDetails(Session("UserID"))
            ' AllowedSMS of -1 marks a sub-user. Its SubUser string of digits drives the
            ' permission checkboxes. An empty string falls back to "124", which Init_advance turns
            ' into Ch1, Ch2 and Ch4 being checked.
            If myUser.AllowedSMS = -1 Then
                lblCr.Text = "When -1 user '" + myUser.UID + "' is sub-user of '" + myUser.Owner + "'"
                UpdatePanel6.Visible = True
                strsub = myUser.SubUser
                If Len(strsub) = 0 Then
                    strsub = "124"
                End If
                Init_advance(strsub, myUser)
                ' A limited sub-user can see the permission boxes but not change them. If Ch6 is
                ' set, the password fields are locked as well.
                set_check_false()
                If Ch6.Checked = True Then
                    txtPwd.Enabled = False
                    txtPwdConf.Enabled = False
                End If

            Else
                UpdatePanel6.Visible = False
            End If
        Else
            myUser = dbUserAdmin.SelectUserDetails(dlUsers.SelectedItem.Text)
            txtPwd.Enabled = True
            txtPwdConf.Enabled = True
            If myUser.AllowedSMS = -1 Then
                lblCr.Text = "When -1 user '" + myUser.UID + "' is sub-user of '" + myUser.Owner + "'"
                UpdatePanel6.Visible = True
                strsub = myUser.SubUser
                If Len(strsub) = 0 Then
                    strsub = "124"
                End If
                Init_advance(strsub, myUser)
            Else
                UpdatePanel6.Visible = False
            End If
        End If
        txtCredits.Text = myUser.AllowedSMS
        txtEmailAddr.Text = myUser.EmailAddr
        txtSrcAddr.Text = myUser.SourceAddr

        txtSMOrigAddr.Text = myUser.SMOrigName
        txtMaxAllowed.Text = myUser.MaxAllowedSMS
        txtUserDetails.Text = myUser.Details
        txtHidden.Text = ""
        txtMSISDN.Text = ""
        If myUser.SendNotification = "no" Or myUser.SendNotification = Nothing Then
            chNot.Checked = False
            txtMSISDN.Visible = False
            lbMSISDN.Visible = False
        Else
            chNot.Checked = True
            txtMSISDN.Visible = True
            txtMSISDN.Text = myUser.NotifMSISDN
            lbMSISDN.Visible = True
        End If

        ' Editing your own account with access 0 or 1 locks the access level and the maximum. A
        ' root editing itself gets no access list at all. btnEdit reads that hidden list as "keep
        ' access 12".
        If Session("UserID") = myUser.UID And myUser.Access < 2 Then
            txtMaxAllowed.Enabled = False
            lstAccess.Enabled = False
            lstAccess.Visible = True
        ElseIf Session("UserID") = myUser.UID And myUser.Access = 12 Then
            txtMaxAllowed.Enabled = True
            lstAccess.Visible = False
        ElseIf Session("UserID") <> myUser.UID Then
            txtMaxAllowed.Enabled = True
            lstAccess.Visible = True
            lstAccess.Enabled = True
        End If

        If Session("UserID") = myUser.UID Then
            btnDelete.Visible = False
        Else
            btnDelete.Visible = True
        End If

        ' The list is rebuilt before selecting. SelectedIndex is taken as the access number, so
        ' for a root session the account with access 3 selects the fourth item. Items in
        ' loadAccess must therefore stay in numeric order.
        loadAccess()
        If myUser.Access <> 12 Then
            lstAccess.SelectedIndex = myUser.Access
            show_hide_codes()
        End If

    End Sub
    Private Sub dlUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dlUsers.SelectedIndexChanged
        PopulateFields()
    End Sub

    ''' <summary>
    ''' Saves the form back to the selected account through dbUserAdmin.UpdateUser. A new
    ''' LastModified time is set on each save.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click

        Dim myUser As New UserDetails
        ' Index 0 is the "--Select User--" placeholder that LoadUsers inserts. Limited sessions
        ' are exempt because their own account sits at index 0.
        If dlUsers.SelectedIndex = 0 And Session("Access") <> 0 Then
            lblError.Text = "Select User"
            Exit Sub
        End If
        myUser.UID = Trim(dlUsers.SelectedItem.Text)
        ' A blank password box keeps the stored PIN. The PIN is re-read from the database rather
        ' than overwritten with an empty value.
        If Len(Trim(txtPwd.Text)) = 0 Then
            Try
                myUser.PIN = dbUserAdmin.SelectUserDetails(dlUsers.SelectedItem.Text).PIN
            Catch err As Exception
                lblError.Text = err.Message
                lblError.Visible = True
                Exit Sub
            End Try
        Else
            myUser.PIN = Trim(txtPwd.Text)
        End If

        ' Both numbers are validated before either is assigned, so a non-numeric entry stops the
        ' save with nothing changed.
        If Not IsNumeric(Trim(txtCredits.Text)) Or Not IsNumeric(Trim(txtMaxAllowed.Text)) Then
            lblError.Text = "Credits and Max Allowed must be numeric"
            Exit Sub
        End If
        myUser.EmailAddr = Trim(txtEmailAddr.Text)
        myUser.SourceAddr = Trim(txtSrcAddr.Text)
        myUser.SMOrigName = Trim(txtSMOrigAddr.Text)
        myUser.AllowedSMS = Trim(txtCredits.Text)
        myUser.MaxAllowedSMS = Trim(txtMaxAllowed.Text)
        myUser.Details = Trim(txtUserDetails.Text)
        If myUser.AllowedSMS = -1 Then
            myUser.SubUser = set_advance()
        End If

        ' A hidden list only happens when a root edits itself, so access 12 is kept rather than
        ' taking an index from the list.
        If lstAccess.Visible = False Then
            myUser.Access = 12
        Else

            myUser.Access = lstAccess.SelectedIndex

        End If
        If chNot.Checked = True Then
            myUser.SendNotification = "yes"
            myUser.NotifMSISDN = Trim(txtMSISDN.Text)
            txtMSISDN.Visible = True
        Else
            myUser.SendNotification = "no"
            txtMSISDN.Visible = False
        End If
        myUser.LastModified = Now
        Try
            If dbUserAdmin.UpdateUser(myUser) = True Then
                ' Service numbers are written only after the database update reports success, and
                ' only for access 2.
                If myUser.Access = 2 Then
                    save_codes(myUser.UID)
                End If
                lblInfo.Text = "User '" & Trim(dlUsers.SelectedItem.Text) & "' was successfully Updated"

            End If
        Catch err As Exception
            lblError.Text = err.Message
            lblError.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the selected account, then redirects to frmRef1.aspx with a record of the deletion.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        Dim credit As Integer
        Try
            ' "Users to Update Empty" is the single entry LoadUsers adds when there are no
            ' accounts, so it must never be deleted.
            If dlUsers.SelectedIndex > -1 And dlUsers.SelectedValue <> "Users to Update Empty" Then
                Dim user As UserDetails = dbUserAdmin.SelectUserDetails(dlUsers.SelectedItem.Text)
                ' A session credit of "-1" marks a sub-user session. The deletion is then charged
                ' to the session's owner instead of the logged-in user.
                If Session("credit") = "-1" Then
                    userID = Session("owner")
                Else
                    userID = Session("UserID")
                End If

                Dim ref As Integer = -1
                user.LastModified = Now
                If dbUserAdmin.DeleteUser(user, userID, credit, ref) = True Then
                    ' credit and ref are read after DeleteUser returns. The session credit is
                    ' refreshed only when the removed account held a positive balance.
                    If user.AllowedSMS > 0 Then
                        Session("cr") = credit
                    End If
                    txtUser.Text = userID
                    txtRef.Text = ref
                    OpenWindow(user, userID, ref)
                End If
            End If
        Catch err As Exception
            lblError.Text = err.Message
            lblError.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' Fills dlUsers according to the session access level. Limited users see only themselves and
    ''' get their details loaded straight away.
    ''' </summary>
    Private Sub LoadUsers()
        Dim access As Integer = Session("Access")
        Dim limUsers As Integer
        Try
            dlUsers.Items.Clear()
            Dim loggedIn As String = Session("UserID")
            ' The second argument to GetUsers is 0 for admins and 4 for root. Any other access
            ' level matches no case and leaves it at its default of 0.
            Select Case access
                Case 0 '0==limited user 
                    dlUsers.Items.Insert(0, New ListItem(Session("UserID")))
                    PopulateFields()
                    Exit Sub
                Case 1 ' 1==admin
                    limUsers = 0
                Case 12 ' 12==root
                    limUsers = 4

            End Select
            Dim listOfUsers As ArrayList = dbUserAdmin.GetUsers(loggedIn, limUsers)
            If listOfUsers.Count = 0 Then
                dlUsers.Items.Add("Users to Update Empty")
            Else
                dlUsers.DataSource = listOfUsers
                dlUsers.DataBind()

                ' The placeholder goes in after DataBind, so real accounts start at index 1.
                ' btnEdit relies on that order.
                dlUsers.Items.Insert(0, New ListItem("--Select User--"))
            End If
        Catch err As Exception
            lblError.Visible = True
            lblError.Text = err.Message
        End Try
    End Sub
    ''' <summary>
    ''' Blanks the main detail fields and the info label. The password, credit and notification
    ''' fields are left as they are.
    ''' </summary>
    Private Sub ClearUsers()
        txtEmailAddr.Text = ""
        txtSrcAddr.Text = ""
        txtSMOrigAddr.Text = ""
        txtMaxAllowed.Text = ""
        txtUserDetails.Text = ""
        lstAccess.SelectedValue = 0
        lblInfo.Text = ""
    End Sub

    ''' <summary>
    ''' Deducts nmsg messages from an account's allowance in a single UPDATE. For example, nmsg 5
    ''' produces "allowedSMs=allowedSMs-5". Single quotes in the UID are doubled before it goes into
    ''' the SQL text. The function returns True whenever no exception is raised. Database errors are
    ''' passed on to the caller.
    ''' </summary>
    Public Shared Function UpdateAllowed(ByVal strUserID As String, ByVal nmsg As Integer) As Boolean
        Dim strSql As String
        strSql = "Update  USERS set allowedSMs=allowedSMs-" & nmsg & " WHERE UID='" & Replace(strUserID, "'", "''") & "'"

        Try
            dbCmds.UpdateQuery(ConfigurationManager.AppSettings("strConn"), strSql)
        Catch er As Exception
            Throw (er)
        End Try


        Return True
    End Function


    ''' <summary>
    ''' Generates a new PIN, mails it to the address in the form with a copy to the configured
    ''' address, and then stores it.
    ''' </summary>
    Protected Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click
        Dim objSender As New SmtpClient(ConfigurationManager.AppSettings("SMTP"))
        Try
            ' The new PIN is the first six characters of a GUID that SQL Server creates.
            Dim strSql As String = "select LEFT(CONVERT(varchar(255), NEWID()), 6 ) as randpin"
            Dim ds As DataSet
            ds = dbCmds.SelectQuery(ConfigurationManager.AppSettings("strConn"), strSql)
            Dim newpwd As String = ds.Tables(0).Rows(0).Item("randpin")
            Dim message As New MailMessage()
            Dim body As String
            Dim smtpMailServer As String = ConfigurationManager.AppSettings("SMTP")
            Dim subject As String = "New Password for MiteDex Portal"
            message.From = New MailAddress(ConfigurationManager.AppSettings("Mailfrom"))

            message.To.Add(Trim(txtEmailAddr.Text))
            message.CC.Add(Trim(ConfigurationManager.AppSettings("Mailto")))
            message.Subject = subject
            body = "The new password for userID:" + dlUsers.SelectedValue + "   is: " + newpwd + ControlChars.NewLine + ControlChars.NewLine
            body = body & "This e-mail message and any attachment hereto are confidential information intended for a specific addressee and purpose.  If you are not the intended recipient, or a person responsible for delivering it to the intended recipient, you may not disclose, copy, distribute or take any action based on the contents hereof, or retaining this message or any part of it, in any form whatsoever. Any such conduct is prohibited and may be unlawful.  If you have received this e-mail in error, please notify the sender immediately by replying to this message and destroy all copies hereof.    No opinion expressed by the sender necessarily constitutes the opinion of Northwind Networks Ltd (LANTEBEX). This message does not constitute a guarantee or proof of the facts mentioned herein.  No employee or intermediary is authorized to conclude a binding agreement on behalf of LANTEBEX by e-mail without the express written confirmation by a duly authorized representative of LANTEBEX.  All reasonable precautions have been taken to ensure a virus free message however, LANTEBEX  cannot guarantee this nor accept responsibility whatsoever for loss or damage arising from the use of this e-mail or attachments. LANTEBEX reserve the right to monitor all e-mail communications transmitted through our network."

            message.Body = body

            ' The mail is sent before the PIN is changed. If sending fails, the exception skips
            ' the UPDATE and the old PIN stays valid.
            objSender.Send(message)
            ' The account is identified by dlUsers.SelectedValue, and its single quotes are
            ' doubled.
            strSql = "UPDATE USERS SET PIN = '" & newpwd & "' WHERE UID = '" & Replace(dlUsers.SelectedValue, "'", "''") & "'"
            dbCmds.UpdateQuery(ConfigurationManager.AppSettings("strConn"), strSql)
            lblInfo.Text = "E-mail with new password has been sent."


        Catch err As Exception
            lblError.Text = err.Message
        End Try

    End Sub
    ''' <summary>
    ''' Shows the MSISDN field and its label only while notifications are switched on.
    ''' </summary>
    Protected Sub chNot_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chNot.CheckedChanged
        If chNot.Checked = True Then
            txtMSISDN.Visible = True
            lbMSISDN.Visible = True
        Else
            txtMSISDN.Visible = False
            lbMSISDN.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the query string for frmRef1.aspx. It carries the deleted UID, its owner, the charged
    ''' account, the removed credit, DeleteUser's reference and a timestamp such as "05-Mar-2021
    ''' 14:30".
    ''' </summary>
    Private Sub OpenWindow(ByVal user As UserDetails, ByVal userID As String, ByVal ref As Integer)
        Dim myStr As String = "frmRef1.aspx?"
        myStr = myStr & "C=6&"
        myStr = myStr & "Del=" & user.UID & "&"
        myStr = myStr & "DelFrom=" & user.Owner & "&"
        myStr = myStr & "From=" & userID & "&"
        myStr = myStr & "Amount=" & user.AllowedSMS & "&"
        myStr = myStr & "Ref=" & ref & "&"
        myStr = myStr & "dt=" & Format(Now, "dd-MMM-yyyy HH:mm")
        Response.Redirect(myStr)
    End Sub

    ''' <summary>
    ''' The assignable levels depend on the session's own level. Root gets all six and admin gets 0
    ''' and 1. Levels 0, 4 and 5 each get only their own entry. Any other level gets an empty list.
    ''' </summary>
    Private Sub loadAccess()
        lstAccess.Items.Clear()
        If Session("Access") = 12 Then
            lstAccess.Items.Add("0 Limited User")
            lstAccess.Items.Add("1 Admin User")
            lstAccess.Items.Add("2 User with Multiple Services")
            lstAccess.Items.Add("3 for future use")
            lstAccess.Items.Add("4 Access only to History")
            lstAccess.Items.Add("5 Access only to Credit/Debit")
        ElseIf Session("Access") = 1 Then
            lstAccess.Items.Add("0 Limited User")
            lstAccess.Items.Add("1 Admin User")
        ElseIf Session("Access") = 2 Then
            lstAccess.Items.Add("0 Limited User")
            lstAccess.Items.Add("1 Admin User")
            lstAccess.Items.Add("2 User with Multiple Services")
        ElseIf Session("Access") = 0 Then
            lstAccess.Items.Add("0 Limited User")

        ElseIf Session("Access") = 4 Then
            lstAccess.Items.Add("4 Access only to History")
        ElseIf Session("Access") = 5 Then
            lstAccess.Items.Add("5 Access only to Credit/Debit")

        End If

    End Sub

    ''' <summary>
    ''' Resets all six permission boxes, then checks one box for each digit found in str. For
    ''' example, "135" checks Ch1, Ch3 and Ch5. Digits outside 1 to 6 match no case. It also sets
    ''' the box captions from the selected account and its owner.
    ''' </summary>
    Private Function Init_advance(ByVal str As String, ByVal myUser As UserDetails)
        Ch1.Checked = False
        Ch2.Checked = False
        Ch3.Checked = False
        Ch4.Checked = False
        Ch5.Checked = False
        Ch6.Checked = False


        For Each c As Char In str.ToCharArray
            Dim st As String = c.ToString
            Select Case st
                Case 1
                    Ch1.Checked = True

                Case 2
                    Ch2.Checked = True

                Case 3
                    Ch3.Checked = True

                Case 4
                    Ch4.Checked = True

                Case 5
                    Ch5.Checked = True

                Case 6
                    Ch6.Checked = True

            End Select
        Next

        lb3.Text = "Allow Sub-User to Send SMS to:"
        Ch1.Text = "Individual"
        Ch2.Text = "Groups created from UserID '" & dlUsers.SelectedItem.Text & "'"
        Ch3.Text = "Groups created from Administrator  '" & myUser.Owner & "'"
        Ch4.Text = "Distrib Lists created from UserID '" & dlUsers.SelectedItem.Text & "'"
        Ch5.Text = "Distrib Lists created from Administrator  '" & myUser.Owner & "'"
        Ch6.Text = "Sub-User cannot change password."
    End Function
    ''' <summary>
    ''' Reverses Init_advance by turning the checked boxes into a digit string in ascending order.
    ''' For example, Ch2 plus Ch6 gives "26". When nothing is checked it returns the same "124"
    ''' default that PopulateFields uses.
    ''' </summary>
    Private Function set_advance() As String

        Dim advance As String = ""

        If Ch1.Checked = True Then
            advance = advance & 1

        End If
        If Ch2.Checked = True Then
            advance = advance & 2

        End If
        If Ch3.Checked = True Then
            advance = advance & 3

        End If
        If Ch4.Checked = True Then
            advance = advance & 4

        End If
        If Ch5.Checked = True Then
            advance = advance & 5

        End If
        If Ch6.Checked = True Then
            advance = advance & 6

        End If
        If Len(advance) = 0 Then
            advance = "124"

        End If

        Return advance
    End Function
    ''' <summary>
    ''' Makes the permission boxes read-only for limited sub-users while keeping their checked state
    ''' visible.
    ''' </summary>
    Private Function set_check_false()

        Ch1.Enabled = False
        Ch2.Enabled = False
        Ch3.Enabled = False
        Ch4.Enabled = False
        Ch5.Enabled = False
        Ch6.Enabled = False

    End Function
    ''' <summary>
    ''' Writes txtnum to ListPath\&lt;UserId&gt;\ServiceNum.txt, creating the folder first if
    ''' needed. The StreamWriter replaces any existing file. A write error goes to the console and
    ''' does not show on the page.
    ''' </summary>
    Protected Sub save_codes(ByVal UserId As String)
        Dim path As String
        Dim path1 As String
        Dim path2 As String
        path1 = ConfigurationManager.AppSettings("ListPath")
        path2 = path1 & UserId & "\"
        path = path2 & "ServiceNum.txt"
        Dim Dir As New DirectoryInfo(path2)
        If Not (Dir.Exists) Then
            Dir.Create()
        End If
        Dim file As New System.IO.StreamWriter(path)

        Try
            file.Write(txtnum.Text)
        Catch e As Exception

            Console.WriteLine("The file could not be read:")
            Console.WriteLine(e.Message)
        Finally
            file.Close()
        End Try

    End Sub

    Protected Sub lstAccess_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstAccess.SelectedIndexChanged

        show_hide_codes()

    End Sub
    ''' <summary>
    ''' Index 2 is the multiple-services level. Only that level shows the service-number panels and
    ''' loads the selected account's saved numbers.
    ''' </summary>
    Protected Sub show_hide_codes()

        If lstAccess.SelectedIndex = 2 Then

            UpdatePanel9.Visible = True

            UpdatePanel10.Visible = True
            show_codes(dlUsers.SelectedValue)


        Else
            UpdatePanel9.Visible = False

            UpdatePanel10.Visible = False


        End If

    End Sub
    ''' <summary>
    ''' Loads ServiceNum.txt for UserId into txtnum, using the same path rule as save_codes. The
    ''' folder is created if it is missing.
    ''' </summary>
    Protected Sub show_codes(ByVal UserId As String)
        Dim path As String
        Dim path1 As String
        Dim path2 As String
        path1 = ConfigurationManager.AppSettings("ListPath")
        path2 = path1 & UserId & "\"
        path = path2 & "ServiceNum.txt"
        Dim Dir As New DirectoryInfo(path2)
        If Not (Dir.Exists) Then
            Dir.Create()
        End If
        txtnum.Text = ""

        Dim file As String = ""
        Dim line As String
        Try
            Using sr As New StreamReader(path)
                Do
                    line = sr.ReadLine()
                    ' Each line is re-joined with vbNewLine, so the text always ends with a
                    ' newline. If the file is missing, StreamReader throws, the error goes to the
                    ' console, and txtnum stays empty.
                    If line IsNot Nothing Then file = file & line & vbNewLine

                Loop Until line Is Nothing
                sr.Close()
                txtnum.Text = file
            End Using
        Catch e As Exception

            Console.WriteLine("The file could not be read:")
            Console.WriteLine(e.Message)
        End Try

    End Sub

End Class
