''' <summary>
''' Drives the site over HTTP through Site. The default page must show the user ID field and the
''' logon button, a user ID with a character outside the allowed set is refused, and sa reaches the
''' empty page showing a whole-number balance.
''' </summary>
Public Class LoginTests

    <Fact>
    Public Sub Default_page_shows_the_login_box()
        Dim site As New Site
        Dim html As String = site.Get("Default.aspx")
        Assert.Contains("$UserID", html)
        Assert.Contains("$logon", html)
    End Sub

    <Fact>
    Public Sub Login_refuses_characters_outside_the_set_before_asking_the_database()
        Dim site As New Site
        site.Login("s'a", "x")
        Assert.Equal("Invalid Credentials.", site.Text("lblerror"))
    End Sub

    <Fact>
    Public Sub Sa_logs_in_and_lands_on_the_empty_page_with_its_balance()
        Dim site As New Site
        site.Login("sa", "sa2026")
        Assert.Contains("Choose a task from the menu.", site.Html)
        Assert.Matches("^-?\d+$", site.Text("lblCredit1"))
    End Sub
End Class
