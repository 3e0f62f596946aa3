Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions
Imports MiteDex.Tests.UserDb

''' <summary>Issue 7 over HTTP as sa: new user, update, password reset, credit/debit, delete.</summary>
Public Class UserTests

    ''' <summary>
    ''' Each call makes a new Site, so every page opened this way has its own cookies and its own
    ''' session as sa.
    ''' </summary>
    Private Shared Function AsSa(ByVal page As String) As Site
        Dim s As New Site
        s.Login("sa", "sa2026")
        s.Get(page)
        Return s
    End Function

    ''' <summary>
    ''' Asserts the receipt code C, then returns the Ref number, the TransferHistory id that History
    ''' reads; the trailing &amp; stops C=2 from matching C=20.
    ''' </summary>
    Private Shared Function Ref(ByVal s As Site, ByVal c As Integer) As String
        Assert.Contains("frmRef1.aspx?C=" & c & "&", s.Url)
        Return Regex.Match(s.Url, "Ref=(\d+)").Groups(1).Value
    End Function

    <Fact>
    Public Sub New_user_with_units_debits_sa_writes_history_and_service_numbers()
        Dim u As String = NewUid("nu")
        Dim s As Site = AsSa("frmNewUser.aspx")
        ' A postback of the access list comes before the add, and the add is posted from the page
        ' that postback returned.
        s.Post(F("lstAccess", "2 User with Different Services"), target:="lstAccess")
        ' sa's units are read just before the add, so only its transfer counts.
        Dim before As Integer = Units("sa")
        s.Post(F("txtUserID", u, "txtPwd", "pw1", "txtPwdConf", "pw1", "txtEmailAddr", "a@b.c", "txtUnits", "50", "txtnum", "1234"), "btnAdd")
        Assert.Equal(before - 50, Units("sa"))
        ' Code 2 receipt; the history row moves 50 units from sa to the new user.
        Assert.Equal("sa|" & u & "|50", History(Ref(s, 2)))
        Assert.Equal("50|2|sa", Q("SELECT AllowedSMS, Access, Owner FROM Users WHERE UID=@p0", u))
        ' Registered is stored as text, parsed in the invariant culture, and must fall within the
        ' last two minutes.
        Dim registered As Date = DateTime.ParseExact(Q("SELECT Registered FROM Users WHERE UID=@p0", u), "dd-MMM-yyyy HH:mm", Globalization.CultureInfo.InvariantCulture)
        Assert.InRange(registered, DateTime.Now.AddMinutes(-2), DateTime.Now)
        ' The number entered as txtnum is written to lists/<uid>/ServiceNum.txt under var.
        Assert.Equal("1234", File.ReadAllText(VarPath("lists/" & u & "/ServiceNum.txt")).Trim())
    End Sub

    <Fact>
    Public Sub Sub_user_with_permissions_1_and_2_is_created_and_logs_in()
        Dim u As String = NewUid("su")
        Dim s As Site = AsSa("frmNewUser.aspx")
        ' Chooses the rbmaster radio of group acc with a postback, then posts btnAdv before the
        ' add.
        s.Post(F("acc", "rbmaster"), target:="rbmaster")
        s.Post(Nothing, "btnAdv")
        ' Post rebuilds the form from Html and drops any checkbox without "checked", so removing
        ' the attribute from the Ch4 input leaves that box unposted.
        s.Html = Regex.Replace(s.Html, "(<input[^>]*\$Ch4""[^>]*?)checked=""checked""", "$1")
        s.Post(F("txtUserID", u, "txtPwd", "pw2", "txtPwdConf", "pw2", "txtEmailAddr", "a@b.c"), "btnAdd")
        Ref(s, 2)
        ' The sub-user gets -1 units and SubUser 12, owned by sa.
        Assert.Equal("-1|12|sa", Q("SELECT AllowedSMS, SubUser, Owner FROM Users WHERE UID=@p0", u))
        Dim sub1 As New Site
        sub1.Login(u, "pw2")
        Assert.Contains("Choose a task from the menu.", sub1.Html)
    End Sub

    <Fact>
    Public Sub New_user_refusals_show_their_message_and_create_nothing()
        Dim u As String = NewUid("nr")
        Dim cases = New String()() {
            New String() {"txtUserID", "a b" & u, "lblUserErr", "UserID characters not allowed."},
            New String() {"txtUserID", "sa", "lblError", "UserID: 'sa' already exists"},
            New String() {"chNot", "on", "lblhelp", "Enter MSISDN for Notification"},
            New String() {"txtUnits", "999999999", "lblError", "Amount of Units to Tranfer > then Avalable Credit"}}
        ' Each case starts from a fresh page with valid fields and overrides one: bad characters,
        ' the existing sa, notification without a number, or too many units; the message is read
        ' from the label named in the case.
        For Each c In cases
            Dim s As Site = AsSa("frmNewUser.aspx")
            Dim fields = F("txtUserID", u, "txtPwd", "pw1", "txtPwdConf", "pw1", "txtEmailAddr", "a@b.c", "txtUnits", "1")
            fields(c(0)) = c(1)
            s.Post(fields, "btnAdd")
            Assert.Equal(c(3), s.Text(c(2)))
            ' No case may create a row, neither for u nor for the name with the space.
            Assert.Null(Q("SELECT UID FROM Users WHERE UID=@p0 OR UID=@p1", u, "a b" & u))
        Next
    End Sub

    <Fact>
    Public Sub Update_writes_email_and_max_allowed_and_a_user_updates_its_own_account()
        Dim u As String = NewUid("up")
        AddRow(u, "sa", 5)
        Dim s As Site = AsSa("frmUpdateUser.aspx")
        ' Selecting the user is a postback of dlUsers, and the returned form holds that user's
        ' e-mail.
        s.Post(F("dlUsers", u), target:="dlUsers")
        Assert.Contains("value=""" & u & "@test.local""", s.Html)
        Assert.DoesNotMatch("<select [^>]*\$lstAccess""[^>]*disabled", s.Html)
        s.Post(F("txtEmailAddr", "new@test.local", "txtMaxAllowed", "7"), "btnEdit")
        Assert.Equal("User '" & u & "' was successfully Updated", s.Text("lblInfo"))
        ' E-mail and maximum change while the units stay at 5.
        Assert.Equal("new@test.local|7|5", Q("SELECT EmailAddr, MaxAllowedSMS, AllowedSMS FROM Users WHERE UID=@p0", u))

        ' u (access 0) saves its own e-mail and password, keeping the units it has spent since login.
        Dim own As New Site
        own.Login(u, "pw1")
        ' The units are changed in the database after login, so the saved row must keep 4, not the
        ' 5 the user had when the session began.
        Q("UPDATE Users SET AllowedSMS=4 WHERE UID=@p0", u)
        own.Get("frmUpdateUser.aspx")
        own.Post(F("txtEmailAddr", "self@test.local", "txtPwd", "pw9", "txtPwdConf", "pw9"), "btnEdit")
        Assert.Equal("self@test.local|pw9|4|0", Q("SELECT EmailAddr, PIN, AllowedSMS, Access FROM Users WHERE UID=@p0", u))
        ' As an admin, u's own Access list is disabled.
        Q("UPDATE Users SET Access=1 WHERE UID=@p0", u)
        ' Logs in again with the new PIN after Access is raised to 1.
        own.Login(u, "pw9")
        own.Get("frmUpdateUser.aspx")
        own.Post(F("dlUsers", u), target:="dlUsers")
        Assert.Matches("<select [^>]*\$lstAccess""[^>]*disabled=""disabled""", own.Html)
    End Sub

    <Fact>
    Public Sub Password_reset_mails_a_new_pin_that_logs_in()
        Dim u As String = NewUid("pw")
        AddRow(u, "sa", 0)
        Dim s As Site = AsSa("frmUpdateUser.aspx")
        s.Post(F("dlUsers", u), target:="dlUsers")
        s.Post(Nothing, "btnReset")
        Assert.Equal("", s.Text("lblError"))
        Assert.Equal("E-mail with new password has been sent.", s.Text("lblInfo"))
        ' Exactly one mail file in mail/new may mention this user; the space after the uid stops a
        ' longer uid with the same start from matching.
        Dim mail As String = Directory.GetFiles(VarPath("mail/new")).Select(Function(p) File.ReadAllText(p)).
            Single(Function(t) t.Contains("userID:" & u & " "))
        Assert.Contains(u & "@test.local", mail)
        Assert.Contains("admin@mitedex.local", mail)
        ' The new PIN is the word after "is: "; it must equal the stored PIN and open a session.
        Dim pin As String = Regex.Match(mail, "is: (\w+)").Groups(1).Value
        Assert.Equal(pin, Q("SELECT PIN FROM Users WHERE UID=@p0", u))
        Dim s2 As New Site
        s2.Login(u, pin)
        Assert.Contains("Choose a task from the menu.", s2.Html)
    End Sub

    <Fact>
    Public Sub Credit_20_then_debit_10_moves_units_with_history_and_notification()
        Dim u As String = NewUid("cr")
        ' The source address, "0917" plus the uid without its two-letter prefix, is the number the
        ' credit notification is queued to.
        AddRow(u, "sa", 0, "0917" & u.Substring(2))
        Dim s As Site = AsSa("frmCreditAcc.aspx")
        s.Post(F("dlUsers", u), target:="dlUsers")
        Dim before As Integer = Units("sa")
        ' A credit with chNot: code 1 receipt, history from sa to u for 20, and a queued SMS to
        ' u's source address.
        s.Post(F("txtUnits", "20", "chNot", "on"), "btnTrans")
        Assert.Equal("sa|" & u & "|20", History(Ref(s, 1)))
        Assert.Equal(20, Units(u))
        Assert.Equal(before - 20, Units("sa"))
        Assert.Contains(Directory.GetFiles(VarPath("queue/sms")).Select(Function(p) File.ReadAllText(p)),
            Function(t) t.Contains("SUB:0917" & u.Substring(2) & ",MiteDex,sa,Your MiteDex account was credited with 20 units ;"))

        s.Get("frmCreditAcc.aspx")
        s.Post(F("dlUsers", u), target:="dlUsers")
        ' RBtn2 of the dir radio group is the debit: code 7 receipt, with history from u back to
        ' sa.
        s.Post(F("dir", "RBtn2", "txtUnits", "10"), "btnTrans")
        Assert.Equal(u & "|sa|10", History(Ref(s, 7)))
        Assert.Equal(10, Units(u))
        ' sa's net change is -20 + 10 = -10.
        Assert.Equal(before - 10, Units("sa"))
    End Sub

    <Fact>
    Public Sub Credit_page_refusals_show_their_message_and_move_nothing()
        Dim u As String = NewUid("cx")
        AddRow(u, "sa", 5)
        Dim cases = New String()() {
            New String() {"RBtn1", "abc", "'Amount to Transfer' must be numeric"},
            New String() {"RBtn1", "0", "'Amount to Transfer' must be > than 0"},
            New String() {"RBtn1", "999999999", "'Amount to Transfer' > 'Credits'"},
            New String() {"RBtn2", "6", "'Amount to Transfer' > 'Available Credit'"}}
        ' Each refusal shows in lblCrErr: non-numeric, zero, more than sa holds, and a debit of 6
        ' from u's 5.
        For Each c In cases
            Dim s As Site = AsSa("frmCreditAcc.aspx")
            s.Post(F("dlUsers", u), target:="dlUsers")
            s.Post(F("dir", c(0), "txtUnits", c(1)), "btnTrans")
            Assert.Equal(c(2), s.Text("lblCrErr"))
        Next
        ' u spends units after the page showed its 5: the server refuses the debit too.
        Dim late As Site = AsSa("frmCreditAcc.aspx")
        late.Post(F("dlUsers", u), target:="dlUsers")
        ' The database drops u to 2 after the page showed 5; the debit of 4 passes the page's
        ' figure but is refused in lblError.
        Q("UPDATE Users SET AllowedSMS=2 WHERE UID=@p0", u)
        late.Post(F("dir", "RBtn2", "txtUnits", "4"), "btnTrans")
        Assert.Equal("'Amount to Transfer' > 'Available Credit'", late.Text("lblError"))
        Assert.Equal(2, Units(u))
        ' No history row is written in either direction across all the refusals.
        Assert.Null(Q("SELECT id FROM TransferHistory WHERE TransferTo=@p0 OR TransferFrom=@p0", u))
    End Sub

    <Fact>
    Public Sub Delete_returns_the_units_to_sa_with_a_history_row()
        Dim u As String = NewUid("de")
        AddRow(u, "sa", 30)
        Dim s As Site = AsSa("frmUpdateUser.aspx")
        s.Post(F("dlUsers", u), target:="dlUsers")
        Dim before As Integer = Units("sa")
        ' Code 6 receipt: the user's 30 units go back to sa and the row is removed.
        s.Post(Nothing, "btnDelete")
        Assert.Equal(u & "|sa|30", History(Ref(s, 6)))
        Assert.Equal(before + 30, Units("sa"))
        Assert.Null(Q("SELECT UID FROM Users WHERE UID=@p0", u))
    End Sub
End Class
