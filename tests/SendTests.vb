Imports System.IO
Imports MiteDex.Tests.UserDb

''' <summary>Sending SMS to a number, a group and a list, over HTTP. Debit setting of the site:
''' "2-091,092;1-", so 091/092 numbers cost 2 units and the rest 1.</summary>
Public Class SendTests
    ''' <summary>
    ''' The var folder of the repository; the phone book, spool, queue and list paths below are all
    ''' built on it, and the tests check the site's sends in these folders.
    ''' </summary>
    Private Shared ReadOnly Var As String = VarPath("")

    ''' <summary>A user of its own (unique name), logged in on a new Site; a sub-user when an owner is given.</summary>
    Private Shared Function NewUser(ByVal units As Integer, ByVal max As Integer, ByRef site As Site, Optional ByVal owner As String = Nothing, Optional ByVal subUser As String = "") As String
        ' The UID is "s" followed by up to 14 digits of the current tick count, so it is at most
        ' 15 characters long and differs between runs.
        Dim uid As String = "s" & (DateTime.Now.Ticks Mod 100000000000000L).ToString()
        ' With no owner given, the user owns itself; PIN pw6 and source address SRC6 are fixed,
        ' which is why the queue and spool checks below expect SRC6.
        Q("insert into Users (UID, Owner, PIN, SourceAddr, AllowedSMS, MaxAllowedSMS, Access, SubUser) values (@p0, @p1, 'pw6', 'SRC6', @p2, @p3, 0, @p4)",
          uid, If(owner, uid), units, max, subUser)
        ' site is ByRef, so the caller receives the logged-in session; a second call with the same
        ' variable replaces it, and later requests then run as the newer user.
        site = New Site
        site.Login(uid, "pw6")
        Return uid
    End Function

    ''' <summary>The phone book: group "vc R&D" holding the numbers, and one saved message.</summary>
    Private Shared Sub PhoneBook(ByVal uid As String, ByVal msg As String, ParamArray numbers As String())
        ' The group name holds an ampersand, escaped as &amp; in the XML, so the tests also cover
        ' how such a name is shown and put into the receipt URL.
        Dim xml As String = "<phonebook xmlns=""http://tempuri.org/mtc.xsd""><groups><group>vc R&amp;D</group></groups>"
        For Each n In numbers
            xml &= "<member><name>n" & n & "</name><cell>" & n & "</cell><grn>vc R&amp;D</grn></member>"
        Next
        ' The message is written without escaping, so callers must pass XML-safe text; the file is
        ' phonebook/<uid>.xml under var.
        File.WriteAllText(Path.Combine(Var, "phonebook", uid & ".xml"), xml & "<messages><message>" & msg & "</message></messages></phonebook>")
    End Sub

    ''' <summary>The text of the user's spool files (Nothing when there is none), lines ending in LF.</summary>
    Private Shared Function Spool(ByVal uid As String) As String
        ' The part after uid_ is the send time as yyMMddHHmmss, as the dated-send test checks.
        Dim files As String() = Directory.GetFiles(Path.Combine(Var, "spool"), uid & "_*.sms")
        ' Returning Nothing rather than an empty string lets the refusal tests assert that no file
        ' was written; CR is dropped so expectations can use vbLf alone.
        Return If(files.Length = 0, Nothing, String.Join("", files.Select(Function(f) File.ReadAllText(f))).Replace(vbCr, ""))
    End Function

    ''' <summary>
    ''' A queued text has the form "SUB:number,source,uid,text;", so ",uid," picks this user's files
    ''' out of every test's files.
    ''' </summary>
    Private Shared Function Queued(ByVal uid As String) As String()
        Dim dir As String = Path.Combine(Var, "queue", "sms")
        ' Before any immediate send the folder may not exist, and the empty array keeps
        ' Assert.Empty valid.
        If Not Directory.Exists(dir) Then Return New String() {}
        Return Directory.GetFiles(dir).Select(Function(f) File.ReadAllText(f).Replace(vbCr, "")).Where(Function(t) t.Contains("," & uid & ",")).ToArray()
    End Function

    ''' <summary>Chooses the saved message (a postback of the list), then sends.</summary>
    Private Shared Sub SendSaved(ByVal site As Site, ByVal fields As Dictionary(Of String, String))
        ' The first post sets __EVENTTARGET to the list's full name, a postback that picks "hi
        ' all", the message every caller saved; the second post is built from the page that
        ' postback returned.
        site.Post(New Dictionary(Of String, String) From {{"lstmsg", "hi all"}}, target:="lstmsg")
        site.Post(fields, "btnSend")
    End Sub

    <Fact>
    Public Sub Send_now_queues_the_message_debits_the_number_and_shows_the_receipt()
        Dim site As Site = Nothing
        Dim uid As String = NewUser(10, 5, site)
        site.Get("frmSendSMSInd.aspx")
        Assert.Matches("(?i)<meta charset=""?utf-8", site.Html)
        site.Post(New Dictionary(Of String, String) From {{"txtRec", "0921234567"}, {"txtmsg", "hello" & vbCrLf & "now"}}, "btnSend")
        ' 0921234567 matches the 092 prefix and costs 2 units: 10 - 2 = 8.
        Assert.Equal(8, Units(uid))
        ' Exactly one file is queued: a "txt" line, then the SUB line with the sender's source and
        ' uid; the CR LF inside the message became a single space.
        Assert.Equal({"txt" & vbLf & "SUB:0921234567,SRC6," & uid & ",hello now;"}, Queued(uid))
        ' No date was given, so nothing is spooled and the receipt comes with code 5.
        Assert.Null(Spool(uid))
        Assert.Contains("frmRef1.aspx?C=5", site.Url)
    End Sub

    <Fact>
    Public Sub Send_with_a_date_writes_a_spool_file_with_its_due_line_and_shows_the_receipt()
        Dim site As Site = Nothing
        Dim uid As String = NewUser(10, 5, site)
        site.Get("frmSendSMSInd.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtRec", "0441234567"}, {"txtmsg", "Tom & Jerry #1"}, {"lblDate", "25-Dec-2030"}, {"lstH", "14"}, {"lstM", "30"}}, "btnSend")
        ' 0441234567 matches no 09x prefix, so the empty-prefix entry applies: 10 - 1 = 9.
        Assert.Equal(9, Units(uid))
        Dim text As String = Spool(uid)
        ' The due line joins the posted date with the hour and minute lists as dd-MMM-yyyy HH:mm.
        Assert.Contains("UID:" & uid & vbLf & "DUE:25-Dec-2030 14:30" & vbLf, text)
        Assert.Contains("MSG:Tom & Jerry #1" & vbLf & "0441234567", text)
        Assert.Empty(Queued(uid))
        Dim name As String = Path.GetFileNameWithoutExtension(Directory.GetFiles(Path.Combine(Var, "spool"), uid & "_*.sms").Single())
        ' The stamp after uid_ must fall within the last minute, so it records the write time, not
        ' the due time.
        Dim named As Date = DateTime.ParseExact(name.Substring(uid.Length + 1), "yyMMddHHmmss", Nothing)
        Assert.InRange(named, DateTime.Now.AddMinutes(-1), DateTime.Now)
        ' The receipt shows the message followed by " ...", the sender, the count 1 and the due
        ' time.
        Assert.Equal({"Tom & Jerry #1 ...", uid, "1", "25-Dec-2030 14:30"}, {site.Text("lb2"), site.Text("lb3"), site.Text("lb4"), site.Text("lb5")})
    End Sub

    <Fact>
    Public Sub Send_a_saved_message_to_a_group_spools_its_numbers_and_debits_their_sum()
        Dim site As Site = Nothing
        Dim uid As String = NewUser(20, 5, site)
        PhoneBook(uid, "hi all", "0911111111", "0922222222", "0443333333")
        site.Get("frmSendSMSGroup.aspx")
        SendSaved(site, New Dictionary(Of String, String) From {{"lstRecip", "vc R&D"}})
        ' 091 and 092 cost 2 each and 044 costs 1, so 5 in all: 20 - 5 = 15.
        Assert.Equal(15, Units(uid))
        ' The spool file ends with the recipient count, the message and one number per line, in
        ' phone-book order.
        Assert.EndsWith("RCR:3" & vbLf & "MSG:hi all" & vbLf & "0911111111" & vbLf & "0922222222" & vbLf & "0443333333" & vbLf, Spool(uid))
        ' The group name is form-encoded in the receipt URL: the space becomes + and the & becomes
        ' %26.
        Assert.Contains("frmRef1.aspx?C=3&To=vc+R%26D&", site.Url)
        Assert.Equal("vc R&D", site.Text("lb1"))
        Assert.Contains("&cnt=3&debits=5&", site.Url)
    End Sub

    <Fact>
    Public Sub Send_a_saved_message_to_a_list_spools_its_file_and_debits_their_sum()
        Dim site As Site = Nothing
        Dim uid As String = NewUser(20, 5, site)
        ' No members are needed, since the recipients come from the list file; only the saved
        ' message is used.
        PhoneBook(uid, "hi all")
        Dim dir As String = Path.Combine(Var, "lists", uid)
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "four.lst"), "0911111111" & vbLf & "0442222222" & vbLf & "0443333333" & vbLf & "0444444444" & vbLf)
        site.Get("frmSendSMSList.aspx")
        SendSaved(site, New Dictionary(Of String, String) From {{"lstRecip", "four.lst"}})
        ' One 091 number at 2 units and three 044 numbers at 1 each make 5: 20 - 5 = 15.
        Assert.Equal(15, Units(uid))
        Dim text As String = Spool(uid)
        ' A list send spools a reference to the file instead of the numbers: RCR, the source
        ' address, the message, then LST with the list's path.
        Assert.Contains("RCR:4" & vbLf & "SAD:SRC6" & vbLf & "MSG:hi all" & vbLf & "LST:", text)
        Assert.EndsWith(uid & "\four.lst" & vbLf, text)
        Assert.Contains("frmRef1.aspx?C=4&To=four.lst&", site.Url)
        Assert.Contains("&cnt=4&debits=5&", site.Url)
    End Sub

    <Fact>
    Public Sub A_send_whose_spool_file_cannot_be_written_shows_the_error_and_keeps_the_units()
        Dim site As Site = Nothing
        Dim uid As String = NewUser(20, 5, site)
        PhoneBook(uid, "hi all", "0441111111")
        Directory.CreateDirectory(Path.Combine(Var, "lists", uid))
        File.WriteAllText(Path.Combine(Var, "lists", uid, "one.lst"), "0442222222" & vbLf)
        ' A folder where each spool file of the next minute would go.
        Dim blocked As String() = Enumerable.Range(-2, 62).Select(Function(i) Path.Combine(Var, "spool", uid & "_" & DateTime.Now.AddSeconds(i).ToString("yyMMddHHmmss") & ".sms")).ToArray()
        ' Offsets run from -2 to +59 seconds because file names have second resolution; with a
        ' directory already at a name, the file cannot be created there.
        For Each d In blocked
            Directory.CreateDirectory(d)
        Next
        ' The directories are removed in Finally even when an assertion fails; Directory.Delete
        ' works on them because each is empty.
        Try
            site.Get("frmSendSMSInd.aspx")
            site.Post(New Dictionary(Of String, String) From {{"txtRec", "0441234567"}, {"txtmsg", "later"}, {"lblDate", "25-Dec-2030"}}, "btnSend")
            ' Site.Text also returns "" when the label is missing, so this requires the error
            ' label to be present with text.
            Assert.NotEqual("", site.Text("lblError"))
            site.Get("frmSendSMSGroup.aspx")
            SendSaved(site, New Dictionary(Of String, String) From {{"lstRecip", "vc R&D"}})
            Assert.NotEqual("", site.Text("lblError"))
            site.Get("frmSendSMSList.aspx")
            SendSaved(site, New Dictionary(Of String, String) From {{"lstRecip", "one.lst"}})
            Assert.NotEqual("", site.Text("lblError"))
            ' All three refused sends, dated single, group and list, leave the 20 units untouched.
            Assert.Equal(20, Units(uid))
        Finally
            For Each d In blocked
                Directory.Delete(d)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub A_sub_user_sends_to_its_owner_s_group_from_the_owner_s_phone_book()
        Dim site As Site = Nothing
        Dim owner As String = NewUser(10, 5, site)
        PhoneBook(owner, "hi all", "0441111111")
        ' The sub-user starts with -1 units and SubUser "3" under the first user; site now holds
        ' the sub-user's session.
        Dim uid As String = NewUser(-1, 5, site, owner, "3")
        site.Get("frmSendSMSGroup.aspx")
        site.Post(New Dictionary(Of String, String) From {{"lstRecip", "vc R&D"}, {"txtmsg", "from sub"}}, "btnSend")
        ' The owner pays for the sub-user's send: one 044 number costs 1, so 10 - 1 = 9.
        Assert.Equal(9, Units(owner))
        ' The spool file is named after the sub-user, while the number comes from the owner's
        ' phone book.
        Assert.EndsWith("MSG:from sub" & vbLf & "0441111111" & vbLf, Spool(uid))
    End Sub

    <Theory>
    <InlineData(20, 5, 0, "Group 'vc R&D' is empty.")>
    <InlineData(20, 2, 3, "Your account is set to send maximum of 2 SMS per time. ")>
    <InlineData(0, 5, 3, "Insufficient Credit. Please credit your account.")>
    Public Sub A_group_send_is_refused_when_empty_too_big_or_unpaid(ByVal credit As Integer, ByVal max As Integer, ByVal size As Integer, ByVal message As String)
        Dim site As Site = Nothing
        Dim uid As String = NewUser(credit, max, site)
        ' Take(size) keeps the first size numbers, so size 0 writes a group with no members; the
        ' cases are an empty group, 3 members over a maximum of 2, and no credit for 3.
        PhoneBook(uid, "hi all", {"0441111111", "0442222222", "0443333333"}.Take(size).ToArray())
        site.Get("frmSendSMSGroup.aspx")
        SendSaved(site, New Dictionary(Of String, String) From {{"lstRecip", "vc R&D"}})
        Assert.Equal(message, site.Text("lblError"))
        Assert.Equal(credit, Units(uid))
        Assert.Null(Spool(uid))
    End Sub

    <Theory>
    <InlineData(0, 5, "Insufficient Credit. Please credit your account.")>
    <InlineData(10, 0, "MaxAllowed <1. Contact your administrator.")>
    Public Sub A_send_to_one_number_is_refused_without_units_or_allowance(ByVal credit As Integer, ByVal max As Integer, ByVal message As String)
        Dim site As Site = Nothing
        Dim uid As String = NewUser(credit, max, site)
        site.Get("frmSendSMSInd.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtRec", "0441234567"}, {"txtmsg", "no"}}, "btnSend")
        ' The message is matched as the whole text between a tag's > and <, in the raw HTML.
        Assert.Contains(">" & message & "<", site.Html)
        Assert.Equal(credit, Units(uid))
        Assert.Empty(Queued(uid))
    End Sub

    <Fact>
    Public Sub Clear_on_the_list_page_empties_the_message()
        Dim site As Site = Nothing
        NewUser(1, 1, site)
        site.Get("frmSendSMSList.aspx")
        site.Post(New Dictionary(Of String, String) From {{"txtmsg", "to be cleared"}}, "btnClear")
        ' After Clear, the returned page no longer holds the typed text anywhere.
        Assert.DoesNotContain("to be cleared", site.Html)
    End Sub
End Class
