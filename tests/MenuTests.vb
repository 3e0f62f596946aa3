Imports System.IO
Imports System.Text.RegularExpressions
Imports MiteDex.Tests.UserDb

''' <summary>Login, the menus by role, logout, the receipt page and Contact Us, over HTTP.</summary>
Public Class MenuTests
    ''' <summary>
    ''' Contact_Us_mails_the_message_it_builds reads every file here and expects exactly one to
    ''' carry its subject.
    ''' </summary>
    Private Shared ReadOnly MailDir As String = VarPath("mail/new")

    ''' <summary>Inserts a user with a unique name (letter + clock) and returns the name.</summary>
    Private Shared Function NewUser(ByVal letter As String, ByVal access As Integer, ByVal units As Integer, Optional ByVal owner As String = Nothing, Optional ByVal subUser As String = "") As String
        ' Only the low 14 digits of the tick count are kept, so a name is at most 15 characters.
        ' Each call gives a different name unless two calls fall in the same tick.
        Dim uid As String = letter & (DateTime.Now.Ticks Mod 100000000000000L).ToString()
        Q("insert into Users (UID, Owner, PIN, AllowedSMS, MaxAllowedSMS, Access, SubUser) values (@p0, @p1, 'pw1', @p2, 1000, @p3, @p4)",
          uid, If(owner, uid), units, access, subUser)
        Return uid
    End Function

    ''' <summary>True when the menu link whose id ends in _id is rendered as a live link.</summary>
    Private Shared Function Enabled(ByVal site As Site, ByVal id As String) As Boolean
        ' The id must end in _ plus the name and then a quote, so asking for Hyp1 does not pick up
        ' Hyp10 or Hyp11.
        Dim tag As String = Regex.Match(site.Html, "<a [^>]*id=""[^""]*_" & id & """[^>]*>").Value
        ' A link missing from the page fails the test rather than counting as disabled.
        Assert.NotEqual("", tag)
        ' A link counts as live only when it has an href and no disabled marking.
        Return tag.Contains("href=") AndAlso Not tag.Contains("disabled")
    End Function

    <Fact>
    Public Sub Wrong_password_and_unknown_user_get_the_same_answer()
        Dim uid As String = NewUser("w", 1, 10)
        Dim site As New Site
        site.Login(uid, "pw2")
        ' The unknown UID below must get the same text, so the message does not tell which part
        ' was wrong.
        Assert.Equal("User details are incorrect.", site.Text("lblerror"))
        site.Login(uid & "x", "pw1")
        Assert.Equal("User details are incorrect.", site.Text("lblerror"))
    End Sub

    <Fact>
    Public Sub Sa_sees_MenuAdmin_with_its_balance_and_logs_out_to_the_login_box()
        Dim site As New Site
        Dim before As String = CStr(Units("sa"))
        site.Login("sa", "sa2026")
        ' The balance label may match either read, so a change to sa's units between the two reads
        ' does not fail the test.
        Assert.Contains(site.Text("lblCredit1"), {before, CStr(Units("sa"))})
        ' sa's label is the bare name after a space, unlike the Logged in as: text a sub-user
        ' gets.
        Assert.Equal(" sa", site.Text("lblLogged"))
        For Each hyp In {"Hyp1", "Hyp8", "Hyp9", "Hyp10", "Hyp11", "Hyp14", "Hyp17", "Hyp18"}
            Assert.True(Enabled(site, hyp), hyp)
        Next
        ' Posting Link1 logs out. Asking for Empty.aspx afterwards must still show the login box,
        ' so the session is gone, not just the page.
        site.Post(Nothing, target:="Link1")
        Assert.Contains("$logon", site.Html)
        site.Get("Empty.aspx")
        Assert.Contains("$logon", site.Html)
    End Sub

    <Fact>
    Public Sub Access_4_gets_MenuSpec_without_the_credit_line_and_access_5_with_it()
        Dim uid As String = NewUser("h", 4, 50)
        Dim site As New Site
        site.Login(uid, "pw1")
        site.Get("Empty.aspx")
        ' Access 4 gets the menu with View SMS History as Hyp12, and neither Hyp8 nor a credit
        ' label.
        Assert.Equal("View SMS History", site.Text("Hyp12"))
        Assert.DoesNotContain("_Hyp8""", site.Html)
        Assert.DoesNotContain("_lblCredit", site.Html)
        Assert.True(Enabled(site, "Hyp7"))
        Dim site5 As New Site
        site5.Login(NewUser("c", 5, 50), "pw1")
        ' Tags are stripped first because the credit text spans several elements.
        Assert.Contains("Credit: 50 units", Regex.Replace(site5.Html, "<[^>]*>", ""))
    End Sub

    <Fact>
    Public Sub Sub_user_with_permission_1_gets_only_individual_SMS_and_individuals()
        ' Access 0 with -1 units, owned by sa, with SubUser permission 1.
        Dim uid As String = NewUser("s", 0, -1, "sa", "1")
        Dim site As New Site
        site.Login(uid, "pw1")
        Assert.Equal("Logged in as: " & uid, site.Text("lblLogged"))
        Assert.True(Enabled(site, "Hyp1"))
        Assert.True(Enabled(site, "Hyp4"))
        For Each hyp In {"Hyp2", "Hyp3", "Hyp5", "Hyp6"}
            Assert.False(Enabled(site, hyp), hyp)
        Next
    End Sub

    <Fact>
    Public Sub Credit_receipt_shows_the_transfer_and_Close_goes_to_frmCreditAcc()
        Dim site As New Site
        site.Login(NewUser("r", 1, 10), "pw1")
        ' The query string fields appear in lb1 to lb5 in the order From, To, Ref, Amount, dt, and
        ' C=1 gives the credit receipt titles checked below.
        site.Get("frmRef1.aspx?C=1&From=a&To=b&Ref=7&Amount=5&dt=x")
        Assert.Equal("Credit Transfer Receipt", site.Text("tl"))
        Assert.Equal({"a", "b", "7", "5", "x"}, {site.Text("lb1"), site.Text("lb2"), site.Text("lb3"), site.Text("lb4"), site.Text("lb5")})
        Assert.Equal("Credited UserID:", site.Text("tl2"))
        site.Post(Nothing, "btnClose")
        ' The btnTrans field shows the post landed on frmCreditAcc.
        Assert.Contains("$btnTrans", site.Html)
    End Sub

    <Fact>
    Public Sub Contact_Us_refuses_a_blank_name_and_a_malformed_address()
        Dim site As New Site
        site.Get("frmContactUs.aspx")
        ' A name of one space counts as blank and an address without @ is malformed. Both errors
        ' appear on the same post.
        site.Post(New Dictionary(Of String, String) From {{"txtName", " "}, {"txtEmail", "nobody"}, {"txtSub", "s"}, {"txtMsg", "m"}}, "btnSubmit")
        Assert.Equal("Name must not be left blank!", site.Text("lbl1"))
        Assert.Equal("Email is not in a correct format", site.Text("lbl2"))
        ' An empty info label means no mail was reported sent.
        Assert.Equal("", site.Text("lblInfo"))
    End Sub

    <Fact>
    Public Sub Contact_Us_mails_the_message_it_builds()
        ' The tick count makes the subject unique among files left in the mail folder by earlier
        ' runs.
        Dim subject As String = "Question " & DateTime.Now.Ticks
        Dim site As New Site
        site.Get("frmContactUs.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtName", "Ann"}, {"txtEmail", "ann@example.org"}, {"txtSub", subject}, {"txtMsg", "Hello there"}}, "btnSubmit")
        Assert.Equal("Your E-mail has been sent.", site.Text("lblInfo"))
        ' Single throws when no file, or more than one, carries the subject, so a duplicate send
        ' fails too.
        Dim mail As String = Directory.GetFiles(MailDir).Select(Function(f) File.ReadAllText(f)).Single(Function(t) t.Contains("Subject: " & subject))
        ' The maildir stores lines ending in LF alone.
        Assert.Contains("From: Ann" & vbLf & "UserID:  The user is not logged in. " & vbLf & "E-mail address: ann@example.org" & vbLf &
                        "Subject: " & subject & vbLf & "Message: " & vbLf & "Hello there", mail.Replace(vbCr, ""))
    End Sub
End Class
