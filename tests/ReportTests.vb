Imports System.Globalization
Imports System.Text.RegularExpressions
Imports MiteDex.Tests.UserDb

''' <summary>Reports over HTTP; the rows the SMS gateway would write are inserted here.</summary>
Public Class ReportTests
    ''' <summary>
    ''' Index 0 is blank so that report i lines up with marks(2 * i) in the first test.
    ''' </summary>
    Private Shared ReadOnly Reports As String() = {"", "Credit/Debit History", "Sent SMSs to Number", "Sent SMSs from UserID",
        "Total Sent SMSs per UserID", "Received SMSs on Number", "SMSs from Number", "Delivery Receipts from Number", "Failed SMSs"}

    Private Const User = "insert into Users (UID, Owner, PIN, SourceAddr, AllowedSMS, MaxAllowedSMS, Access, SubUser) values (@p0, @p1, 'pw1', @p2, 100, 1000, 0, '')"
    ''' <summary>
    ''' Seed inserts rows with status 0 for the t marks and status 3 for the f marks that the Failed
    ''' SMSs report must list.
    ''' </summary>
    Private Const Sent = "insert into SentSMS (uid, source, dest, sms, appname, logdate, status) values (@p0, @p1, @p2, @p3, 'app', @p4, @p5)"

    Private Shared Function Stamp() As String
        ' Ticks divided by 10, then the last nine digits, zero-padded to nine characters.
        Return (DateTime.Now.Ticks \ 10 Mod 1000000000L).ToString("D9")
    End Function

    Private Shared Function Grid(site As Site) As String
        ' Runs from the dgReport id to the first </table> after it. With no grid the value is the
        ' empty string, which one test asserts.
        Return Regex.Match(site.Html, "id=""[^""]*_dgReport"".*?</table>", RegexOptions.Singleline).Value
    End Function

    Private Shared Function Open(user As String, page As String) As Site
        Dim site As New Site
        site.Login(user, If(user = "sa", "sa2026", "pw1"))
        site.Get(page)
        Return site
    End Function

    Private Shared Function Rows(table As String, col As String, value As String) As Integer
        ' Returns the row count matching value in that column.
        Return CInt(Q("select count(*) from " & table & " where " & col & " = @p0", value))
    End Function

    Private Shared Function Distinct(text As String, pattern As String) As Integer
        ' Repeated matches count once, so a row shown twice does not add to the count.
        Return Regex.Matches(text, pattern).Cast(Of Match).Select(Function(m) m.Value).Distinct().Count()
    End Function

    Private Shared Sub Report(site As Site, name As String, ParamArray fields() As String)
        ' Picking a report is its own postback, made before the fields are posted with btnReport.
        site.Post(F("lstReport", name), target:="lstReport")
        site.Post(F(fields), "btnReport")
    End Sub

    Private Shared Function Link(site As Site, text As String, Optional row As String = "") As String
        ' Returns the postback target of the first link with this text in a row that contains row.
        ' An empty row matches any row, and Nothing comes back when no link is found.
        For Each r As Match In Regex.Matches(site.Html, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline)
            Dim m As Match = Regex.Match(r.Value, "__doPostBack\(&#39;([^&]*dgrid1[^&]*)&#39;[^>]*>" & text & "</a>")
            If m.Success AndAlso r.Value.Contains(row) Then Return m.Groups(1).Value
        Next
        Return Nothing
    End Function

    ''' <summary>Users L, M (access 0, numbers 7s, 8s): transfer, sent, failed, received, receipt rows at At(s).</summary>
    Private Shared Function At(s As String) As DateTime
        ' A minute of today from the stamp: 123456 Mod 1440 = 1056, that is 17:36.
        Return DateTime.Today.AddMinutes(CInt(s) Mod 1440)
    End Function

    Private Shared Function Seed() As String
        Dim s As String = Stamp()
        For Each u As String In {"L", "M"}
            Dim num As String = If(u = "L", "7", "8") & s
            Q(User, u & s, "sa", num)
            ' Units are the last six stamp digits times 10, plus 1 for L and 2 for M, so 000123456
            ' gives 1234561 and 1234562, amounts unique to this run.
            Q("insert into TransferHistory (TransferFrom, TransferTo, TransferedUnits, DateOfTransfer, Interface) values ('sa', @p0, @p1, @p2, 'Web')", u & s, CInt(s.Substring(3)) * 10 + If(u = "L", 1, 2), At(s))
            Q(Sent, u & s, num, "5" & s, "t" & u & s, At(s), 0)
            Q(Sent, u & s, num, "5" & s, "f" & u & s, At(s), 3)
            Q("insert into ReceivedSMS (msisdn, destadr, sms, received) values (@p0, @p1, @p2, @p3)", "6" & s, num, "r" & u & s, At(s))
            Q("insert into Receipts (source, dest, msg_id, received) values (@p0, @p1, @p2, @p3)", "6" & s, num, "d" & u & s, At(s))
        Next
        ' An extra sent row for L eight months back, outside the recent range, which the root test
        ' below finds.
        Q(Sent, "L" & s, "7" & s, "5" & s, "oL" & s, At(s).AddMonths(-8), 0)
        Return s
    End Function

    ''' <summary>A limited user P with sent rows p01..p11 of today (p01 oldest); returns its stamp.</summary>
    Private Shared Function Many() As String
        Dim s As String = Stamp()
        Q(User, "P" & s, "P" & s, "7" & s)
        For i As Integer = 1 To 11
            ' Row i is sent i seconds after midnight today, so p01 is the oldest and p11 the
            ' newest.
            Q(Sent, "P" & s, "7" & s, "5", "p" & i.ToString("00") & s, DateTime.Today.AddSeconds(i), 0)
        Next
        Return s
    End Function

    ''' <summary>Follows the menu's Print Report link.</summary>
    Private Shared Sub Print(site As Site)
        ' Follows the href of the Hyp17 menu link.
        site.Get(Regex.Match(site.Html, "id=""[^""]*_Hyp17""[^>]*href=""([^""]*)""").Groups(1).Value)
    End Sub

    <Fact>
    Public Sub Each_report_lists_todays_rows_for_root_and_only_its_own_for_a_limited_user()
        Dim s As String = Seed()
        Dim t As String() = {At(s).ToString("HH"), At(s).ToString("mm")}
        ' The same amount base as Seed, so marks 2 and 3 are L's and M's transfer amounts.
        Dim u As Integer = CInt(s.Substring(3)) * 10
        ' Report i has L's mark at 2i and M's at 2i + 1: amounts, t marks for reports 2 and 3,
        ' user IDs for the totals, r marks for reports 5 and 6, then d and f.
        Dim marks As String() = {"", "", (u + 1).ToString(), (u + 2).ToString(), "tL" & s, "tM" & s, "tL" & s, "tM" & s, "L" & s, "M" & s,
            "rL" & s, "rM" & s, "rL" & s, "rM" & s, "dL" & s, "dM" & s, "fL" & s, "fM" & s}
        For Each who As String In {"sa", "L" & s}
            Dim site As Site = Open(who, "frmHistoryMain.aspx")
            For i As Integer = 1 To 8
                ' Root's range is the seeded minute alone.
                If who = "sa" Then Report(site, Reports(i), "lstH", t(0), "lstM", t(1), "lstHT", t(0), "lstMT", t(1), "dl", "L" & s) Else Report(site, Reports(i))
                ' L's row appears for both root and L.
                Assert.Contains(marks(2 * i), Grid(site))
                If i = 1 AndAlso who = "sa" Then Assert.Contains("Sort$TranTo", Grid(site))
                ' Root also sees M's row except in Sent SMSs from UserID, where dl picks L. L
                ' never sees M's rows.
                If who = "sa" AndAlso i <> 3 Then Assert.Contains(marks(2 * i + 1), Grid(site)) Else Assert.DoesNotContain(marks(2 * i + 1), Grid(site))
            Next
        Next
    End Sub

    <Fact>
    Public Sub History_rules_on_range_and_choice_of_report()
        Dim s As String = Seed()
        Dim old As String = At(s).AddMonths(-8).ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture)
        Dim site As Site = Open("L" & s, "frmHistoryMain.aspx")
        site.Post(Nothing, "btnReport")
        ' Posting with no report chosen.
        Assert.Equal("Select Report.", site.Text("lblError").Trim())
        ' For L a start date eight months back is refused and no grid is drawn.
        Report(site, Reports(2), "ctrlFrom$lblDate", old)
        Assert.Equal("Start Date is more then 6 months ago.", site.Text("lblErr").Trim())
        Assert.Equal("", Grid(site))
        ' Root has no age limit.
        site = Open("sa", "frmHistoryMain.aspx")
        ' Root filters on the destination number with both dates eight months back and gets the
        ' old row.
        Report(site, Reports(2), "txt", "5" & s, "ctrlFrom$lblDate", old, "ctrlTo$lblDate", old)
        Assert.Contains("oL" & s, Grid(site))
    End Sub

    <Fact>
    Public Sub History_grid_pages_and_sorts()
        Dim s As String = Many()
        Dim site As Site = Open("P" & s, "frmHistoryMain.aspx")
        Report(site, Reports(2))
        ' Ten rows a page, newest first: p11 is on page one and p01 alone on page two.
        Assert.Contains("Total: 11", Grid(site))
        Assert.Contains("p11" & s, Grid(site))
        Assert.DoesNotContain("p01" & s, Grid(site))
        Assert.Contains("Sort$SMS", site.Html)
        site.Post(F("__EVENTARGUMENT", "Page$2"), target:="dgReport")
        Assert.Contains("p01" & s, Grid(site))
        Assert.DoesNotContain("p02" & s, Grid(site))
        ' The first Sort$SMS orders the messages ascending, putting p01 first, and the second
        ' reverses it.
        site.Post(F("__EVENTARGUMENT", "Sort$SMS"), target:="dgReport")
        Assert.Contains("p01" & s, Grid(site))
        Assert.DoesNotContain("p11" & s, Grid(site))
        site.Post(F("__EVENTARGUMENT", "Sort$SMS"), target:="dgReport")
        Assert.Contains("p11" & s, Grid(site))
        Assert.DoesNotContain("p01" & s, Grid(site))
    End Sub

    <Fact>
    Public Sub History_Add_combines_two_received_reports()
        Dim s As String = Seed()
        Dim site As Site = Open("sa", "frmHistoryMain.aspx")
        Report(site, Reports(5), "txt", "7" & s)
        Assert.DoesNotContain("rM" & s, Grid(site))
        ' btnAdd adds the report for M's number to the one for L's, giving a total of 2.
        site.Post(F("txt", "8" & s), "btnAdd")
        Assert.Contains("rL" & s, Grid(site))
        Assert.Contains("rM" & s, Grid(site))
        Assert.Contains("Total: 2", Grid(site))
    End Sub

    <Fact>
    Public Sub History_Random_picks_N_distinct_rows()
        Dim s As String = Many()
        Dim site As Site = Open("P" & s, "frmHistoryMain.aspx")
        Report(site, Reports(2))
        site.Post(F("txtN", "3"), "btnRandom")
        ' Three different rows, and the total follows the pick.
        Assert.Equal(3, Distinct(Grid(site), "p\d\d" & s))
        Assert.Contains("Total: 3", Grid(site))
        site.Post(F("txtN", ""), "btnRandom")
        Assert.Equal("Enter the number of random records.", site.Text("lblError"))
    End Sub

    <Fact>
    Public Sub History_Excel_downloads_every_row_as_a_table()
        Dim s As String = Many()
        Dim site As Site = Open("P" & s, "frmHistoryMain.aspx")
        Report(site, Reports(2))
        site.Post(Nothing, "btnExcel")
        Assert.StartsWith("<style>", site.Html)
        Assert.DoesNotContain("<form", site.Html)
        ' The export holds all 11 rows, not just the ten of the page, with no form around them.
        Assert.Equal(11, Regex.Matches(site.Html, "<td>p\d\d" & s & "</td>").Count)
    End Sub

    <Theory>
    <InlineData("frmCompAdmin.aspx", "compsetup", "compname")>
    <InlineData("frmServVoteAdmin.aspx", "votesetup", "voteid")>
    Public Sub Root_adds_edits_and_deletes_a_service(page As String, table As String, col As String)
        ' M sorts before N, which the comment below relies on.
        Dim n As String = "N" & Stamp(), m As String = "M" & Stamp()
        ' m, listed before n, is edited elsewhere while the page shows n: the next query lists it after n.
        Q("insert into " & table & " (uid, " & col & ", begint, endt, smsreply) values ('sa', @p0, 'x', 'y', 'r')", m)
        Dim site As Site = Open("sa", page)
        site.Post(Nothing, target:="lbtnAddNew")
        ' A new row opens for editing, and Link finds its Update link.
        site.Post(F("txt0", "sa", "txt1", n, "txt2", "01-Dec-2026 00:00", "txt3", "31-Dec-2026 23:00", "txt4", "Thanks", "txt5", "y"), target:=Link(site, "Update"))
        Assert.Equal(1, Rows(table, col, n))
        ' The Edit link in n's row, not in m's.
        site.Post(Nothing, target:=Link(site, "Edit", n))
        site.Post(F("txt1", n & "e"), target:=Link(site, "Update"))
        Assert.Equal(1, Rows(table, col, n & "e"))
        Q("update " & table & " set smsreply = 'r2' where " & col & " = @p0", m)
        ' The delete must remove only n's edited row, whatever the grid order now is.
        site.Post(Nothing, target:=Link(site, "Delete", n & "e"))
        Assert.Equal(0, Rows(table, col, n & "e"))
        Assert.Equal(1, Rows(table, col, m))
        Q("delete from " & table & " where " & col & " = @p0", m)
    End Sub

    <Fact>
    Public Sub Competition_report_selects_by_name_date_and_answer_picks_at_random_exports_and_prints()
        Dim s As String = Stamp()
        ' The & checks that the name is HTML-encoded in the grid heading.
        Dim c As String = "C" & s & " Q&A"
        Q("insert into compsetup (uid, compname, begint, endt, smsreply, sendref) values ('sa', @p0, 'x', 'y', 'r', 'n')", c)
        ' Two answers made now, A and B, and one A made eight months back. With no filter all
        ' three are listed.
        For Each row As Object() In {New Object() {"61", "A", 0}, New Object() {"62", "B", 0}, New Object() {"63", "A", -8}}
            Q("insert into competition (compname, msisdn, answer, dt) values (@p0, @p1, @p2, @p3)", c, row(0) & s, row(1), DateTime.Now.AddMonths(row(2)))
        Next
        Try
            Dim site As Site = Open("sa", "frmCompAdmin.aspx")
            site.Post(F("dList1", c), "btnSelect")
            Assert.Contains(">Records from C" & s & " Q&amp;A<", Grid(site))
            Assert.Contains("Total: 3", Grid(site))
            site.Post(F("txtN", "2"), "btnRandom")
            Assert.Equal(2, Distinct(Grid(site), "6[123]" & s))
            site.Post(Nothing, "btnExcel")
            Assert.StartsWith("<style>", site.Html)
            ' The export holds just the two rows the random pick chose.
            Assert.Equal(2, Regex.Matches(site.Html, "<td>6[123]" & s & "</td>").Count)
            site.Get("frmCompAdmin.aspx")
            ' Ticking Ch1 is its own postback before the answer is given.
            site.Post(F("Ch1", "on"), target:="Ch1")
            site.Post(F("dList1", c, "txtAns", "A"), "btnSelect")
            ' Answer A leaves out 62. 63 answers A but is eight months old and is not listed
            ' either.
            Assert.Contains("61" & s, Grid(site))
            Assert.DoesNotContain("62" & s, Grid(site))
            Assert.DoesNotContain("63" & s, Grid(site))
            Print(site)
            ' The print page repeats the encoded heading, followed by Period and a space but no
            ' colon.
            Assert.Contains(">Records from C" & s & " Q&amp;A Period ", site.Html)
            Assert.DoesNotContain("Period:", site.Html)
            Assert.Contains("value=""1""", site.Html)
            Assert.Contains("61" & s, site.Html)
            Assert.DoesNotContain("62" & s, site.Html)
        Finally
            Q("delete from competition where compname = @p0", c)
            Q("delete from compsetup where compname = @p0", c)
        End Try
    End Sub

    <Fact>
    Public Sub Competition_random_pick_wants_a_count_and_keeps_its_rows_on_the_next_page()
        Dim c As String = "R" & Stamp()
        Q("insert into compsetup (uid, compname, begint, endt, smsreply, sendref) values ('sa', @p0, 'x', 'y', 'r', 'n')", c)
        For i As Integer = 1 To 12
            ' Twelve entries, all answering A and dated now.
            Q("insert into competition (compname, msisdn, answer, dt) values (@p0, @p1, 'A', @p2)", c, "6" & i.ToString("00") & c, DateTime.Now)
        Next
        Try
            Dim site As Site = Open("sa", "frmCompAdmin.aspx")
            site.Post(F("dList1", c), "btnSelect")
            site.Post(F("txtN", ""), "btnRandom")
            Assert.Equal("Enter the number of records to select.", site.Text("lblError1"))
            site.Post(F("txtN", "11"), "btnRandom")
            site.Post(F("__EVENTARGUMENT", "Page$2"), target:="dgReport")
            ' The pick of 11 leaves one row for page two, and it stays a single row with a total
            ' of 11.
            Assert.Equal(1, Distinct(Grid(site), "6\d\d" & c))
            Assert.Contains("Total: 11", Grid(site))
        Finally
            Q("delete from competition where compname = @p0", c)
            Q("delete from compsetup where compname = @p0", c)
        End Try
    End Sub

    <Fact>
    Public Sub Vote_report_selects_by_name_and_exports()
        Dim v As String = "V" & Stamp() & "&"
        Q("insert into votesetup (uid, voteid, begint, endt, smsreply, replyifnotinlist) values ('sa', @p0, 'x', 'y', 'r', 'n')", v)
        Q("insert into votes (voteid, name, cnt) values (@p0, @p1, 5)", v, "red" & v)
        Try
            Dim site As Site = Open("sa", "frmServVoteAdmin.aspx")
            ' How the & in the vote id must appear in the page.
            Dim e As String = v.Replace("&", "&amp;")
            site.Post(F("dList1", v), "btnSelect")
            Assert.Contains(">Records from Voting " & e & "<", Grid(site))
            Assert.Contains("red" & e, Grid(site))
            site.Post(Nothing, "btnExcel")
            Assert.StartsWith("<style>", site.Html)
            Assert.Contains("<td>red" & e & "</td><td>5</td>", site.Html)
            ' Print from another page still shows this vote report.
            site.Get("Empty.aspx")
            Print(site)
            Assert.Contains(">Records from Voting " & e & "<", site.Html)
            Assert.Contains("value=""1""", site.Html)
        Finally
            Q("delete from votes where voteid = @p0", v)
            Q("delete from votesetup where voteid = @p0", v)
        End Try
    End Sub
End Class
