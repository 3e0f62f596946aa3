Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports MiteDex.Tests.UserDb

' The phone book pages over HTTP, each test with a new user whose phone book is
' var/phonebook/(user).xml; then xmlCmd itself, with the xmlPath of App.config.
Public Class PhoneBookTests
    ''' <summary>
    ''' The schema is read before any data so the book has its three tables, groups, member and
    ''' messages, with their columns, even when there is no file.
    ''' </summary>
    Private Shared ReadOnly Xsd As String = Path.Combine(Root, "src", "mtc.xsd")

    Private Shared Function NewUid() As String
        ' 14 characters: pb followed by 12 hex digits of a new GUID.
        Return "pb" & Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

    ' A new user, logged in; with grn, the phone book first holds that group and members M01...
    Private Shared Function LogIn(ByRef uid As String, Optional ByVal grn As String = Nothing, Optional ByVal count As Integer = 0) As Site
        ' uid is ByRef so the caller learns the name used.
        uid = NewUid()
        Q("INSERT INTO Users (UID, PIN, Access) VALUES (@p0, 'pw1', 0)", uid)
        ' With grn Nothing no file is written and the user starts with no phone book. With an
        ' empty grn no group row is added, and the members are individuals.
        If grn IsNot Nothing Then
            Dim ds As New DataSet
            ds.ReadXmlSchema(Xsd)
            If grn <> "" Then ds.Tables(0).Rows.Add(grn)
            For i As Integer = 1 To count
                ' Member columns are name, cell, grn. With count 12 this writes M01 to M12 with
                ' cells 0840000001 to 0840000012.
                ds.Tables(1).Rows.Add("M" & i.ToString("00"), "08400000" & i.ToString("00"), grn)
            Next
            ' The file is written before login so the pages read this book.
            ds.WriteXml(BookFile(uid))
        End If
        Dim site As New Site
        site.Login(uid, "pw1")
        Return site
    End Function

    Private Shared Function BookFile(ByVal uid As String) As String
        Return VarPath(Path.Combine("phonebook", uid & ".xml"))
    End Function

    Private Shared Function Book(ByVal uid As String) As DataSet
        Dim ds As New DataSet
        ds.ReadXmlSchema(Xsd)
        ds.ReadXml(BookFile(uid))
        Return ds
    End Function

    ' The members of group grn in the user's file, as "cell name".
    Private Shared Function Members(ByVal uid As String, ByVal grn As String) As String()
        ' IsNull makes a missing grn equal the empty string, so grn "" selects the individuals.
        ' Each entry reads like 0840000001 M01.
        Return Book(uid).Tables(1).Select("IsNull(grn, '') = '" & grn & "'").Select(Function(r) CStr(r("cell") & " " & r("name"))).ToArray()
    End Function

    Private Shared Function Groups(ByVal uid As String) As String()
        Return Book(uid).Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("group"))).ToArray()
    End Function

    Private Shared Function Grid(ByVal site As Site) As String
        ' Lazy matching stops at the first </table> after dgrid1, and Singleline lets the match
        ' cross lines.
        Dim t As String = Regex.Match(site.Html, "dgrid1"".*?</table>", RegexOptions.Singleline).Value
        ' Tags become spaces, entities are decoded and whitespace runs collapse to one space,
        ' giving text such as Name Number M11 0840000011.
        Return Regex.Replace(WebUtility.HtmlDecode(Regex.Replace(t, "<[^>]*>", " ")), "\s+", " ")
    End Function

    ' Posts the upload page with a file of this text (Nothing: no file chosen).
    Private Shared Sub Upload(ByVal site As Site, ByVal text As String)
        Dim b As String = "----" & Guid.NewGuid().ToString("N")
        Dim body As New StringBuilder
        ' part leaves the closing quote of the name to the caller, so the file part can append its
        ' filename and a Content-Type line to the same header.
        Dim part = Sub(name As String, value As String) body.Append("--" & b & vbCrLf & "Content-Disposition: form-data; name=""" & name & vbCrLf & vbCrLf & value & vbCrLf)
        ' Every hidden field of the current page, such as view state, is sent back so the server
        ' takes the post as a postback of that page.
        For Each m As Match In Regex.Matches(site.Html, "<input type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""")
            part(m.Groups(1).Value & """", WebUtility.HtmlDecode(m.Groups(2).Value))
        Next
        ' With text Nothing the filename is empty and the body empty, the form a browser sends
        ' when no file is chosen.
        part(site.Name("FileUpload1") & """; filename=""" & If(text Is Nothing, "", "list.txt") & """" & vbCrLf & "Content-Type: text/plain", text)
        part(site.Name("btnUpload") & """", "x")
        body.Append("--" & b & "--" & vbCrLf)
        ' The post goes to the page now shown, with the session cookies.
        Dim req As HttpWebRequest = WebRequest.Create(site.Url)
        req.Method = "POST"
        req.ContentType = "multipart/form-data; boundary=" & b
        req.CookieContainer = site.Cookies
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(body.ToString())
        req.GetRequestStream().Write(bytes, 0, bytes.Length)
        Using resp As WebResponse = req.GetResponse(), r As New StreamReader(resp.GetResponseStream())
            ' ResponseUri is the address after any redirect, which the tests check to see where
            ' the upload ended.
            site.Url = resp.ResponseUri.ToString()
            site.Html = r.ReadToEnd()
        End Using
    End Sub

    <Fact>
    Public Sub New_groups_are_listed_and_written_but_not_an_empty_or_a_taken_name()
        Dim uid As String = Nothing
        Dim site As Site = LogIn(uid)
        site.Get("frmPhGroups.aspx")
        site.Post(F("txtAdd", "Family"), "BtnNewGroup")
        site.Post(F("txtAdd", "Work"), "BtnNewGroup")
        ' The group just added comes back as the selected option.
        Assert.Contains("<option selected=""selected"" value=""Work"">Work</option>", site.Html)
        site.Post(F("txtAdd", "   "), "BtnNewGroup")
        site.Post(F("txtAdd", "Family"), "BtnNewGroup")
        ' The blank name and the second Family were refused, leaving exactly these two in file
        ' order.
        Assert.Equal({"Family", "Work"}, Groups(uid))
    End Sub

    <Fact>
    Public Sub Members_are_added_edited_and_deleted_in_a_group()
        Dim uid As String = Nothing
        Dim site As Site = LogIn(uid, "Family")
        site.Get("frmPhGroups.aspx")
        site.Post(F("dList1", "Family"), target:="dList1")
        ' Add New opens a blank row for editing; txtNo holds the name, txtName the number.
        site.Post(Nothing, target:="lnkAddNew")
        site.Post(F("txtNo", "Ann", "txtName", "0821111111"), target:="lnkUpdate")
        site.Post(Nothing, target:="lnkAddNew")
        site.Post(F("txtNo", "Bob", "txtName", "0822222222"), target:="lnkUpdate")
        ' ctl02 is the first data row and ctl03 the second, so this edits the second member added.
        site.Post(Nothing, target:="dgrid1$ctl03$Linkbutton5")
        site.Post(F("txtNo", "Bobby", "txtName", "0823333333"), target:="lnkUpdate")
        ' Cancel leaves edit mode without a change.
        site.Post(Nothing, target:="dgrid1$ctl02$Linkbutton5")
        site.Post(Nothing, target:="lnkCancel")
        Assert.DoesNotContain("$txtNo", site.Html)
        ' Deleting the first row removes the first member added, leaving only the edited second
        ' one.
        site.Post(Nothing, target:="dgrid1$ctl02$lnkDelGroup")
        Assert.Contains(" Bobby 0823333333 ", Grid(site))
        Assert.Equal({"0823333333 Bobby"}, Members(uid, "Family"))
    End Sub

    <Fact>
    Public Sub Members_page_past_ten_and_edits_on_page_two_change_those_members_and_stay_there()
        Dim uid As String = Nothing
        Dim site As Site = LogIn(uid, "Family", 12)
        site.Get("frmPhGroups.aspx")
        site.Post(F("dList1", "Family"), target:="dList1")
        ' A page holds ten members: M10 is followed straight by the < pager link.
        Assert.Contains(" M10 0840000010 Edit Delete < ", Grid(site))
        ' Finds the postback target of the > pager link, written in the page with &#39; quotes and
        ' &gt;.
        site.Post(Nothing, target:=Regex.Match(site.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">&gt;").Groups(1).Value)
        Assert.Contains(" Name Number M11 0840000011 ", Grid(site))
        ' On page two ctl02 is M11.
        site.Post(Nothing, target:="dgrid1$ctl02$Linkbutton5")
        site.Post(F("txtNo", "Eleven", "txtName", "0848888888"), target:="lnkUpdate")
        ' After the update the grid stays on page two with the edited member first.
        Assert.Contains(" Name Number Eleven 0848888888 Edit Delete M12 ", Grid(site))
        site.Post(Nothing, target:="dgrid1$ctl03$Linkbutton5")
        site.Post(F("txtNo", "Twelve", "txtName", "0849999999"), target:="lnkUpdate")
        ' The edits change members 11 and 12 in place, so they stay last in the file.
        Assert.Equal({"0848888888 Eleven", "0849999999 Twelve"}, Members(uid, "Family").Skip(10))
    End Sub

    <Fact>
    Public Sub An_uploaded_file_fills_the_chosen_group()
        Dim uid As String = Nothing
        Dim site As Site = LogIn(uid, "Work")
        site.Get("frmPhGroups.aspx")
        site.Post(F("dList1", "Work"), target:="dList1")
        site.Post(Nothing, target:="lnkFile")
        Assert.EndsWith("/frmUploadGroup.aspx", site.Url)
        ' Each line holds a number, a comma and a name. The upload returns to the groups page.
        Upload(site, "0831111111,Carol" & vbCrLf & "0832222222,Dan" & vbCrLf)
        Assert.EndsWith("/frmPhGroups.aspx", site.Url)
        site.Post(F("dList1", "Work"), target:="dList1")
        Assert.Contains(" Carol 0831111111 Edit Delete Dan 0832222222 ", Grid(site))
        Assert.Equal({"0831111111 Carol", "0832222222 Dan"}, Members(uid, "Work"))
    End Sub

    <Fact>
    Public Sub An_upload_with_no_file_shows_an_error_and_changes_nothing()
        Dim uid As String = Nothing
        ' One individual and no group row, so the file exists and can be compared byte for byte.
        Dim site As Site = LogIn(uid, "", 1)
        Dim before As String = File.ReadAllText(BookFile(uid))
        site.Get("frmUploadInd.aspx")
        Upload(site, Nothing)
        Assert.Equal("Choose a file.", site.Text("lblError"))
        Assert.Equal(before, File.ReadAllText(BookFile(uid)))
    End Sub

    <Fact>
    Public Sub Deleting_a_group_keeping_its_members_makes_them_individuals()
        Dim uid As String = Nothing
        Dim site As Site = LogIn(uid, "Work", 2)
        site.Get("frmPhGroups.aspx")
        site.Post(F("dList1", "Work"), target:="dList1")
        ' The first press opens the confirmation, which names the group in lbl1.
        site.Post(Nothing, "btnDelete")
        Assert.Equal("Work", site.Text("lbl1"))
        ' RBtn2 keeps the members.
        site.Post(F("members", "RBtn2"), "btnDelete")
        Assert.EndsWith("/frmPhGroups.aspx", site.Url)
        Assert.Empty(Groups(uid))
        ' The members are now individuals, in their old order.
        Assert.Equal({"0840000001 M01", "0840000002 M02"}, Members(uid, ""))
        site.Get("frmPhIndivid.aspx")
        Assert.Contains(" M02 0840000002 ", Grid(site))
    End Sub

    <Fact>
    Public Sub Deleting_a_group_with_its_members_drops_them_and_cancel_drops_nothing()
        Dim uid As String = Nothing
        Dim site As Site = LogIn(uid, "Work", 2)
        ' A group row with a blank name ahead of Work stays.
        Dim ds As DataSet = Book(uid)
        ' The blank group goes ahead of Work, so the delete must remove Work by name, not by
        ' position.
        Dim blank As DataRow = ds.Tables(0).NewRow()
        blank("group") = ""
        ds.Tables(0).Rows.InsertAt(blank, 0)
        ds.WriteXml(BookFile(uid))
        site.Get("frmDeleteGroup.aspx?Gr=Work")
        ' Cancel returns to the groups page and leaves both members.
        site.Post(Nothing, "btnCancel")
        Assert.EndsWith("/frmPhGroups.aspx", site.Url)
        Assert.Equal(2, Members(uid, "Work").Length)
        site.Get("frmDeleteGroup.aspx?Gr=Work")
        site.Post(F("members", "RBtn1"), "btnDelete")
        ' RBtn1 removes the members with the group, and only the blank group row remains.
        Assert.Equal({""}, Groups(uid))
        Assert.Empty(Book(uid).Tables(1).Rows)
    End Sub

    <Fact>
    Public Sub Individuals_are_added_edited_and_deleted()
        Dim uid As String = Nothing
        Dim site As Site = LogIn(uid)
        site.Get("frmPhIndivid.aspx")
        Assert.Equal("Individuals Empty", site.Text("lb2"))
        site.Post(Nothing, target:="lnkAddNew")
        ' On this page Linkbutton8 saves the row being edited.
        site.Post(F("txtNo", "Eve", "txtName", "0851111111"), target:="Linkbutton8")
        site.Post(Nothing, target:="lnkAddNew")
        site.Post(F("txtNo", "Fay", "txtName", "0852222222"), target:="Linkbutton8")
        site.Post(Nothing, target:="dgrid1$ctl02$Linkbutton5")
        ' Only the name is posted, so the number 0851111111 is kept.
        site.Post(F("txtNo", "Eva"), target:="Linkbutton8")
        ' ctl03 is the second individual, the one added last.
        site.Post(Nothing, target:="dgrid1$ctl03$lnkDelGroup")
        Assert.Contains(" Eva 0851111111 ", Grid(site))
        Assert.Equal({"0851111111 Eva"}, Members(uid, ""))
    End Sub

    <Fact>
    Public Sub Clearing_the_only_individual_on_page_two_deletes_it_and_shows_page_one()
        Dim uid As String = Nothing
        ' Eleven individuals put M11 alone on page two.
        Dim site As Site = LogIn(uid, "", 11)
        site.Get("frmPhIndivid.aspx")
        site.Post(Nothing, target:=Regex.Match(site.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">&gt;").Groups(1).Value)
        Assert.Contains(" M11 0840000011 ", Grid(site))
        site.Post(Nothing, target:="dgrid1$ctl02$Linkbutton5")
        ' Clearing both fields deletes the row without an error. With page two empty the grid
        ' falls back to page one.
        site.Post(F("txtNo", "", "txtName", ""), target:="Linkbutton8")
        Assert.Equal("", site.Text("lblError"))
        Assert.Contains(" M10 0840000010 ", Grid(site))
        Assert.Equal(10, Members(uid, "").Length)
    End Sub

    <Fact>
    Public Sub A_new_book_loads_empty_and_a_written_book_loads_back_with_its_rows()
        Dim uid As String = NewUid()
        ' A UID with no file still loads the three tables, each empty.
        Dim ds As DataSet = xmlCmd.LoadData(uid, Xsd)
        Assert.Equal({"groups", "member", "messages"}, ds.Tables.Cast(Of DataTable).Select(Function(t) t.TableName))
        Assert.Equal("cell", ds.Tables(1).Columns(1).ColumnName)
        Assert.Equal(0, ds.Tables(0).Rows.Count + ds.Tables(1).Rows.Count + ds.Tables(2).Rows.Count)
        ds.Tables(0).Rows.Add("Family")
        ds.Tables(1).Rows.Add("Ann", "0821111111", "Family")
        ds.Tables(2).Rows.Add("Hello")
        ' Written, then loaded back with the same row values.
        xmlCmd.WriteData(uid, ds)
        ds = xmlCmd.LoadData(uid, Xsd)
        Assert.Equal("Family", ds.Tables(0).Rows(0)("group"))
        Assert.Equal({"Ann", "0821111111", "Family"}, ds.Tables(1).Rows(0).ItemArray)
        Assert.Equal("Hello", ds.Tables(2).Rows(0)("message"))
    End Sub

    <Fact>
    Public Sub UploadGrFile_splits_lines_at_the_first_comma_skips_the_rest_and_adds_a_group_once()
        Dim uid As String = NewUid()
        ' Three uploads of the same text: two into Work, then one with no group.
        For Each gr As String In {"Work", "Work", ""}
            Dim tmp As String = Path.GetTempFileName()
            ' The first line splits at its first comma, so its name keeps the second comma. The
            ' line without a comma, the one with an empty number and the empty line are skipped.
            ' The last line keeps an empty name.
            File.WriteAllText(tmp, "0831111111,Dan, Jr" & vbLf & "no comma" & vbLf & ",0832222222" & vbLf & vbLf & "0833333333," & vbLf)
            xmlCmd.UploadGrFile(tmp, gr, uid, Xsd)
            ' UploadGrFile removes the file it reads.
            Assert.False(File.Exists(tmp))
        Next
        Dim ds As DataSet = xmlCmd.LoadData(uid, Xsd)
        ' The second Work upload adds no second group row, and the empty group adds none.
        Assert.Equal(1, ds.Tables(0).Rows.Count)
        Dim rows As String() = ds.Tables(1).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("cell") & "|" & r("name") & "|" & r("grn"))).ToArray()
        Assert.Equal({"0831111111|Dan, Jr|Work", "0833333333||Work", "0831111111|Dan, Jr|Work", "0833333333||Work",
                      "0831111111|Dan, Jr|", "0833333333||"}, rows)
    End Sub
End Class
