''' <summary>The rules of Tools, with the Debit setting of App.config: "2-091,092;1-;".</summary>
Public Class ToolsTests

    <Fact>
    Public Sub GetDebit_takes_the_units_of_the_first_matching_prefix()
        Assert.Equal(2, Tools.GetDebit("0921234567"))
        ' The entry "1-" has an empty prefix, which matches every other number.
        Assert.Equal(1, Tools.GetDebit("0441234567"))
    End Sub

    <Fact>
    Public Sub HelpDebits_splits_each_entry_at_its_last_dash_and_stops_at_the_empty_one()
        Dim debits(5) As String, prefixes(5) As String
        Tools.HelpDebits(debits, prefixes)
        Assert.Equal(New String() {"2", "1", Nothing}, debits.Take(3).ToArray())
        Assert.Equal(New String() {"091,092", "", Nothing}, prefixes.Take(3).ToArray())
        ' With no trailing ';' reading stops at the end of the setting: a domain of its own reads
        ' a config file that holds "3-093".
        Dim cfg As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(cfg, "<configuration><appSettings><add key=""Debit"" value=""3-093""/></appSettings></configuration>")
        Dim domain As AppDomain = AppDomain.CreateDomain("Debit", Nothing, New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = cfg})
        Try
            domain.DoCallBack(AddressOf HelpDebitsHere)
            Assert.Equal("3 093", domain.GetData("read"))
        Finally
            AppDomain.Unload(domain)
            IO.File.Delete(cfg)
        End Try
    End Sub

    Private Shared Sub HelpDebitsHere()
        Dim debits(5) As String, prefixes(5) As String
        Tools.HelpDebits(debits, prefixes)
        AppDomain.CurrentDomain.SetData("read", debits(0) & " " & prefixes(0))
    End Sub

    <Theory>
    <InlineData("sa", "sa2026", False)>
    <InlineData("", "sa2026", True)>
    <InlineData("sa", "   ", True)>
    <InlineData("s'a", "x", True)>
    <InlineData("sa", "pa ss", True)>
    Public Sub CheckCredetials_rejects_empty_values_and_characters_outside_the_set(user As String, pin As String, rejected As Boolean)
        Assert.Equal(rejected, Tools.CheckCredetials(user, pin))
    End Sub
End Class
