Option Strict Off
Option Explicit On
Imports MiteDex.dbUserAdmin
Imports System.IO
Imports System.Configuration

''' <summary>
''' Page for creating a new user account under the logged-in session user. It checks the entered
''' UserID and password, builds a UserDetails record from the form, passes it to AddUser, and on
''' success redirects to frmRef1.aspx with the transfer details. Radio buttons choose between
''' drawing units from this account or making a sub-user, whose permissions come from the Ch1 to ch6
''' check boxes.
''' </summary>
Public Class frmNewUser
    Inherits System.Web.UI.Page

    Protected WithEvents txtUrl As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Receives the ref value set after a successful AddUser call.
    ''' </summary>
    Protected WithEvents txtRef As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents txtUserID As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lblUserErr As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtPwd As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator3 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lblPassErr As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtPwdConf As System.Web.UI.WebControls.TextBox
    Protected WithEvents CompareValidator1 As System.Web.UI.WebControls.CompareValidator
    Protected WithEvents txtEmailAddr As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator2 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtSrcAddr As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblSourceAddrErr As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents txtSMOrigAddr As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMaxAllowed As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUserDetails As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstAccess As System.Web.UI.WebControls.DropDownList
    Protected WithEvents UpdatePanel11 As System.Web.UI.UpdatePanel
    Protected WithEvents UpdatePanel10 As System.Web.UI.UpdatePanel
    Protected WithEvents UpdatePanel8 As System.Web.UI.UpdatePanel
    Protected WithEvents UpdatePanel9 As System.Web.UI.UpdatePanel
    Protected WithEvents Lbl3 As System.Web.UI.WebControls.Label
    Protected WithEvents txtnum As System.Web.UI.WebControls.TextBox
    Protected WithEvents UpdatePanel3 As System.Web.UI.UpdatePanel
    Protected WithEvents LbUnits As System.Web.UI.WebControls.Label
    Protected WithEvents UpdatePanel1 As System.Web.UI.UpdatePanel
    Protected WithEvents rbown As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rbmaster As System.Web.UI.WebControls.RadioButton
    Protected WithEvents txtUnits As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblCrErr As System.Web.UI.WebControls.Label
    Protected WithEvents btnAdv As System.Web.UI.WebControls.Button
    Protected WithEvents UpdatePanel7 As System.Web.UI.UpdatePanel
    Protected WithEvents UpdatePanel6 As System.Web.UI.UpdatePanel
    Protected WithEvents lb3 As System.Web.UI.WebControls.Label
    Protected WithEvents Ch1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Ch2 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Ch3 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Ch4 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Ch5 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents ch6 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents UpdatePanel2 As System.Web.UI.UpdatePanel
    Protected WithEvents chNot As System.Web.UI.WebControls.CheckBox
    Protected WithEvents LbMSISDN As System.Web.UI.WebControls.Label
    Protected WithEvents txtMSISDN As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblhelp As System.Web.UI.WebControls.Label
    Protected WithEvents btnAdd As System.Web.UI.WebControls.Button
    Protected WithEvents btnReset As System.Web.UI.WebControls.Button
    Public amount As Integer
    Public res As Integer
    ''' <summary>
    ''' Passed to AddUser; its value after that call decides between the redirect and the credit
    ''' error.
    ''' </summary>
    Public credit As Integer
    ''' <summary>
    ''' The account charged for the new user: session 'owner' when session credit is "-1", otherwise
    ''' session UserID. It is set on postback in Page_Load and again in btnAdd_Click, and OpenWindow
    ''' reads it as DebFrom.
    ''' </summary>
    Public UserId As String
    Protected WithEvents rbown1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rbmaster1 As System.Web.UI.WebControls.RadioButton

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs on every request. It resets the messages and ties the Advanced button to rbmaster. On
    ''' first load it fills the access list; on postback it picks the debited account from session
    ''' state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        If Session("UserID") = Nothing Then
            ' Server.Transfer hands the request to Default.aspx, so the rest of this method does
            ' not run for visitors without a session UserID.
            Server.Transfer("Default.aspx")
        End If
        MaintainScrollPositionOnPostBack = True
        lblCrErr.Visible = False
        lblCrErr.Visible = False
        ' Recomputed on each request so the Advanced button stays in step with the chosen radio
        ' button after any postback.
        If rbmaster.Checked = True Then
            btnAdv.Visible = True
        Else
            btnAdv.Visible = False
        End If

        rbmaster.Text = "Sub-user of '" + Session("UserID") + "' account"
        rbown.Text = "This account"
        lblError.Text = ""
        lblhelp.Text = ""


        If Not Me.Page.IsPostBack Then
            Me.Page.SetFocus("txtUserID")
            loadAccess()
            ' Units start at zero, and the notification number stays hidden until chNot is ticked.
            txtUnits.Text = "0"
            txtMSISDN.Visible = False
            LbMSISDN.Visible = False

        Else
            Try
                ' A session credit of "-1" means units are charged to the session 'owner'. Such
                ' sessions are locked to 'This account', so rbmaster can never be both checked and
                ' enabled in btnAdd_Click. The early Return skips the re-enable below.
                If Session("credit") = "-1" Then
                    UserId = Session("owner")
                    rbown.Enabled = False
                    rbmaster.Enabled = False
                    rbown.Checked = True
                    txtUnits.Enabled = True
                    Return
                End If
                UserId = Session("UserID")
                rbown.Enabled = True
                rbmaster.Enabled = True
            Catch ex As Exception
                lblError.Text = ex.Message
            End Try
        End If


    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ResetText()
    End Sub
    ''' <summary>
    ''' Validation collects every failure into abort, so all messages show at once, and then the
    ''' user record is built. Uniqueness, notification number and credit form one If/ElseIf chain,
    ''' so only the first matching branch runs. A taken UserID skips the later checks, and a ticked
    ''' chNot skips the credit check.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim abort As Boolean = False

        Try
            lblError.Text = ""
            lblPassErr.Text = ""
            lblUserErr.Text = ""

            Dim ch As Integer
            Dim i As Integer
            ' Allowed codes are digits 48-57, upper case 65-90, lower case 97-122 and underscore
            ' 95. For example, 'ann_2' passes while 'ann-2' fails on the hyphen (45). The loop
            ' keeps going after a failure.
            For i = 0 To txtUserID.Text.Length - 1
                ch = Asc(txtUserID.Text.Substring(i, 1))
                If Not ((ch >= 48 And ch <= 57) Or (ch >= 65 And ch <= 90) Or (ch >= 97 And ch <= 122) Or ch = 95) Then
                    lblUserErr.Text = "UserID characters not allowed."
                    abort = True
                End If

            Next
            For i = 0 To txtPwd.Text.Length - 1
                ch = Asc(txtPwd.Text.Substring(i, 1))
                If Not ((ch >= 48 And ch <= 57) Or (ch >= 65 And ch <= 90) Or (ch >= 97 And ch <= 122) Or ch = 95) Then
                    lblPassErr.Text = "Password characters not allowed."
                    abort = True
                End If

            Next
            ' CheckUserID returning False is treated as the name already existing.
            If CheckUserID(txtUserID.Text) = False Then
                lblError.Text = "UserID: '" & txtUserID.Text & "' already exists"
                lblError.Visible = True
                abort = True
            ElseIf chNot.Checked = True Then

                If Len(Trim(txtMSISDN.Text)) = 0 Then
                    lblhelp.Text = "Enter MSISDN for Notification"
                    abort = True
                End If
            ElseIf rbown.Checked = True And Session("cr") < Val(txtUnits.Text) Then
                lblError.Text = "Amount of Units to Tranfer > then Avalable Credit"
                abort = True
            End If
            ' Returning here leaves the field messages set above on the page, and AddUser is never
            ' called.
            If abort Then Return
            Dim User As New UserDetails()
            User.UID = Trim(txtUserID.Text)
            User.PIN = txtPwd.Text
            User.Owner = Session("UserID")


            ' Blank or whitespace-only units become 0; otherwise the raw text is assigned.
            If Trim(txtUnits.Text) = "" Or Len(Trim(txtUnits.Text)) = 0 Then
                User.AllowedSMS = 0
            Else
                User.AllowedSMS = txtUnits.Text
            End If
            ' An empty maximum falls back to 1, the same value ResetText puts in the box.
            If Len(Trim(txtMaxAllowed.Text)) > 0 Then
                User.MaxAllowedSMS = txtMaxAllowed.Text

            Else
                User.MaxAllowedSMS = 1
            End If

            ' The list index is stored, not the item text. loadAccess lists items so that each
            ' leading digit equals its index, so index 2 is the "2 User with Different Services"
            ' item. Sessions with Access 1 or 2 only offer indices 0 and 1.
            User.Access = lstAccess.SelectedIndex
            User.LastModified = Format(Now, "dd-MMM-yyyy HH:mm")
            User.Registered = Format(Now, "dd-MMM-yyyy HH:mm")
            If chNot.Checked = True Then
                User.SendNotification = "yes"
                User.NotifMSISDN = Trim(txtMSISDN.Text)
            End If
            Dim datex As String
            ' datex keeps the LastModified string so the reference page shows the same timestamp
            ' placed on User.
            datex = User.LastModified

            ' Optional fields are set only when non-empty; otherwise UserDetails keeps whatever
            ' value it already has.
            If txtEmailAddr.Text <> "" Then
                User.EmailAddr = txtEmailAddr.Text
            End If
            If txtSrcAddr.Text <> "" Then
                User.SourceAddr = txtSrcAddr.Text
            End If
            If txtSMOrigAddr.Text <> "" Then
                User.SMOrigName = txtSMOrigAddr.Text
            End If
            If txtUserDetails.Text <> "" Then
                User.Details = txtUserDetails.Text
            End If

            ' Same owner-or-self rule as Page_Load, applied again right before AddUser uses
            ' UserId.
            If Session("credit") = "-1" Then
                UserId = Session("owner")
            Else
                UserId = Session("UserID")
            End If

            ' A sub-user gets AllowedSMS -1 and a SubUser string of permission digits. With the
            ' advanced panel open, createSubUser supplies the digits: Ch1, Ch2 and Ch4 ticked give
            ' "124". With the panel closed, "124" is used, the same set Init_advance ticks by
            ' default.
            If rbmaster.Checked And rbmaster.Enabled Then
                User.AllowedSMS = -1
                Dim subuse As String = ""
                If UpdatePanel6.Visible Then
                    subuse = createSubUser()
                ElseIf Len(subuse) = 0 Then
                    subuse = "124"
                End If
                User.SubUser = subuse
            End If

            Dim ref As Integer

            ' After the call, ref is shown in txtRef and passed to OpenWindow, and credit chooses
            ' the branch below.
            If AddUser(User, UserId, credit, ref) Then

                ' Access index 2 users get a service number file written from txtnum.
                If User.Access = 2 Then
                    save_codes(User.UID)
                End If

                txtRef.Text = ref
                ' A non-negative credit updates session 'cr' only when units were transferred,
                ' since sub-users carry -1, and then redirects. A negative credit shows the credit
                ' error and keeps the form.
                If credit >= 0 Then
                    If User.AllowedSMS > 0 Then
                        Session("cr") = CStr(credit)

                    End If
                    OpenWindow(User, ref, datex)

                ElseIf credit < 0 Then
                    lblCrErr.Text = "'Amount' must be less or equal to 'Available credit'."
                Else
                    lblError.Text = "Error Transferring Units"
                End If
            End If

        Catch ex As Exception
            lblError.Text = ex.Message
            lblError.Visible = True
        End Try
    End Sub
    ''' <summary>
    ''' Restores defaults: units 0, maximum 1, first access item, and cleared messages. The password
    ''' boxes, notification fields and advanced panel are left unchanged.
    ''' </summary>
    Private Sub ResetText()
        rbown.Enabled = True
        rbmaster.Enabled = True
        txtUserID.Text = ""
        txtEmailAddr.Text = ""
        txtSrcAddr.Text = ""
        txtSMOrigAddr.Text = ""
        txtUnits.Text = "0"
        txtMaxAllowed.Text = "1"
        txtUserDetails.Text = ""
        lstAccess.SelectedIndex = 0
        lblError.Text = ""
        lblUserErr.Text = ""
        lblCrErr.Text = ""
        lblSourceAddrErr.Text = ""
        lblhelp.Text = ""
    End Sub
    ''' <summary>
    ''' Fills the access list from the session's own Access level. Level 12 offers all six items, 1
    ''' or 2 offers only the first two, and any other level leaves the list empty.
    ''' </summary>
    Private Sub loadAccess()
        lstAccess.Items.Clear()
        If Session("Access") = 12 Then
            lstAccess.Items.Add("0 Limited User")
            lstAccess.Items.Add("1 Admin User")
            lstAccess.Items.Add("2 User with Different Services")
            lstAccess.Items.Add("3 For future use")
            lstAccess.Items.Add("4 Access only to History")
            lstAccess.Items.Add("5 Access only to Credit/Debit")
        ElseIf Session("Access") = 1 Or Session("Access") = 2 Then
            lstAccess.Items.Add("0 Limited User")
            lstAccess.Items.Add("1 Admin User")
        End If

    End Sub

    ''' <summary>
    ''' Choosing 'This account' shows the units box and hides both the Advanced button and the
    ''' permission panel.
    ''' </summary>
    Protected Sub rbown_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbown.CheckedChanged
        If rbown.Checked = True Then
            txtUnits.Visible = True
            LbUnits.Visible = True
            btnAdv.Visible = False
            UpdatePanel6.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Choosing the sub-user option hides the units box, because btnAdd_Click gives sub-users
    ''' AllowedSMS -1, and shows the Advanced button. The permission panel keeps whatever visibility
    ''' it had.
    ''' </summary>
    Protected Sub rbmaster_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If rbmaster.Checked = True Then
            txtUnits.Visible = False
            LbUnits.Visible = False

            btnAdv.Visible = True

        End If

    End Sub

    ''' <summary>
    ''' Shows or hides the number box, its label and the help label together. btnAdd_Click only
    ''' demands a non-blank number while chNot is ticked.
    ''' </summary>
    Protected Sub chNot_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If chNot.Checked = True Then
            txtMSISDN.Visible = True
            LbMSISDN.Visible = True
            lblhelp.Visible = True

        Else
            txtMSISDN.Visible = False
            LbMSISDN.Visible = False
            lblhelp.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the frmRef1.aspx query with C=2, DebFrom as the debited account (UserId), From as the
    ''' session user, To as the new UserID, Debit as the units, Ref and dt. For a sub-user, Debit is
    ''' -1.
    ''' </summary>
    Private Sub OpenWindow(ByVal user As UserDetails, ByVal ref As String, ByVal dt As String)

        Dim qstr As String = "frmRef1.aspx?"

        qstr = qstr & "C=2&"
        qstr = qstr & "DebFrom=" & UserId & "&"
        qstr = qstr + ("From=" & Session("UserID") + "&")
        qstr = qstr & "To=" & txtUserID.Text & "&"
        qstr = qstr & "Debit=" & user.AllowedSMS & "&"
        qstr = qstr & "Ref=" & ref & "&"
        qstr = qstr & "dt=" & dt

        Response.Redirect(qstr)

    End Sub

    ''' <summary>
    ''' Toggles the permission panel. Defaults are applied only when it opens, so reopening resets
    ''' any boxes the user changed.
    ''' </summary>
    Protected Sub btnAdv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdv.Click

        If UpdatePanel6.Visible = True Then
            UpdatePanel6.Visible = False
        ElseIf UpdatePanel6.Visible = False Then
            UpdatePanel6.Visible = True
            Init_advance()
        End If
    End Sub
    ''' <summary>
    ''' Ticks Ch1, Ch2 and Ch4 and leaves Ch3, Ch5 and ch6 as they were. The labels embed txtUserID
    ''' as it is when the panel opens, so a later edit to the UserID does not change them.
    ''' </summary>
    Private Function Init_advance()

        Ch1.Checked = True
        Ch2.Checked = True
        Ch4.Checked = True
        lb3.Text = "Allow Sub-User to Send SMS to:"
        Ch1.Text = "Individual"
        Ch2.Text = "Groups created from UserID '" & txtUserID.Text & "'"
        Ch3.Text = "Groups created from Administrator  '" + Session("UserID") + "'"
        Ch4.Text = "Distrib Lists created from UserID '" & txtUserID.Text & "'"
        Ch5.Text = "Distrib Lists created from Administrator  '" + Session("UserID") + "'"
        ch6.Text = "Sub-User cannot change password."

    End Function

    ''' <summary>
    ''' Appends the digit of each ticked box in ascending order from Ch1 to ch6. For example, Ch1,
    ''' Ch3 and ch6 give "136", and no ticked boxes give an empty string.
    ''' </summary>
    Protected Function createSubUser() As String
        Dim subuser As String = ""

        If Ch1.Checked Then
            subuser = subuser + "1"
        End If
        If Ch2.Checked Then
            subuser = subuser + "2"
        End If
        If Ch3.Checked Then
            subuser = subuser + "3"
        End If
        If Ch4.Checked Then
            subuser = subuser + "4"
        End If
        If Ch5.Checked Then
            subuser = subuser + "5"
        End If
        If ch6.Checked Then
            subuser = subuser + "6"
        End If
        Return subuser
    End Function
    ''' <summary>
    ''' Index 2 reveals the number panels; after a successful add, save_codes writes txtnum for such
    ''' users.
    ''' </summary>
    Protected Sub lstAccess_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAccess.SelectedIndexChanged

        If lstAccess.SelectedIndex = 2 Then ' user with different service
            UpdatePanel9.Visible = True ' Number to be connected
            UpdatePanel10.Visible = True ' textbox for a number
        Else
            UpdatePanel9.Visible = False
            UpdatePanel10.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Writes txtnum as one line to ServiceNum.txt in a folder named after the user under the
    ''' ListPath app setting, creating the folder first. ListPath is joined by plain concatenation,
    ''' so it must end with a backslash. StreamWriter replaces any existing file.
    ''' </summary>
    Protected Sub save_codes(ByVal UserId As String)
        Dim fname As String
        Dim ListPath As String = ConfigurationManager.AppSettings("ListPath") 'web.config or app.coinfig
        Dim dir As String
        dir = ListPath + UserId + "\"
        fname = dir & "ServiceNum.txt"
        Dim diInfo As DirectoryInfo
        diInfo = New DirectoryInfo(dir)
        If Not diInfo.Exists Then
            diInfo.Create()
        End If

        Dim sw As New System.IO.StreamWriter(fname)
        Try
            sw.WriteLine(txtnum.Text)

        Catch e As Exception
            Console.WriteLine("The file could not be read:")
            Console.WriteLine(e.Message)
        Finally
            ' Closing in Finally releases the file even when WriteLine throws.
            sw.Close()
        End Try
    End Sub

End Class
