' Stand-in for Microsoft SQL Server for this project: the few rewrites of T-SQL that the project's
' SQL needs on PostgreSQL, @name parameters, and the column names' spelling in the SQL text.
Imports System.Text.RegularExpressions
Imports Npgsql

Public Module Translate
    Private Const Opts = RegexOptions.IgnoreCase
    Private ReadOnly Literal As New Regex("'(?:[^']|'')*'")
    ' CAST(... AS varchar(n)) and the other character types: + next to it joins strings.
    Private Const CharCast = "\bCAST\s*\((?:[^()]|\([^()]*\))*?\bAS\s+n?(?:var)?char\b(?:\s*\(\s*\w+\s*\))?\s*\)"
    Private ReadOnly Rules As (Regex, String)() = {
        (New Regex("^\s*DELETE\s+(?!FROM\b)", Opts), "DELETE FROM "),
        (New Regex("\bNEWID\s*\(\s*\)", Opts), "gen_random_uuid()"),
        (New Regex("\bGETDATE\s*\(\s*\)", Opts), "LOCALTIMESTAMP"),
        (New Regex("\bCONVERT\s*\(\s*(\w+(?:\s*\(\s*\d+\s*\))?)\s*,\s*((?:[^()]|\([^()]*\))+?)\s*\)", Opts), "CAST($2 AS $1)"),
        (New Regex("('\d+'|" & CharCast & ")\s*\+", Opts), "$1 ||"),
        (New Regex("\+\s*('\d+'|" & CharCast & ")", Opts), "|| $1"),
        (New Regex("\[(\w+)\]"), "$1")}
    Private ReadOnly Top As New Regex("^(\s*SELECT\s+(?:DISTINCT\s+)?)TOP\s+(\d+)\s+", Opts)

    ''' <summary>PostgreSQL text for T-SQL text; each @name of pars used becomes $n, its value
    ''' added to args.</summary>
    Public Function ToPostgres(sql As String, pars As List(Of Param), args As List(Of NpgsqlParameter)) As String
        ' String literals are set aside as '0', '1', ... so that no rule looks inside them.
        Dim lits As New List(Of String)
        Dim s = Literal.Replace(sql, Function(m)
                                         lits.Add(m.Value)
                                         Return "'" & (lits.Count - 1) & "'"
                                     End Function)
        For Each r In Rules
            s = r.Item1.Replace(s, r.Item2)
        Next
        Dim t = Top.Match(s)
        If t.Success Then s = t.Groups(1).Value & s.Substring(t.Length) & " LIMIT " & t.Groups(2).Value
        Dim used As New List(Of String)
        s = Regex.Replace(s, "@\w+", Function(m)
                                         Dim p = pars.Find(Function(x) String.Equals(x.Name, m.Value, StringComparison.OrdinalIgnoreCase))
                                         If p Is Nothing Then Return m.Value
                                         If Not used.Contains(p.Name) Then
                                             used.Add(p.Name)
                                             args.Add(New NpgsqlParameter With {.Value = p.Value, .NpgsqlDbType = p.PgType})
                                         End If
                                         Return "$" & (used.IndexOf(p.Name) + 1)
                                     End Function)
        Return Regex.Replace(s, "'(\d+)'", Function(m) lits(CInt(m.Groups(1).Value)))
    End Function

    ''' <summary>Each identifier of the text, keyed by its lower case, as first spelled there.</summary>
    Public Function Spellings(sql As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Literal.Replace(sql, "''"), "(?<![@\w])[A-Za-z_]\w*")
            If Not d.ContainsKey(m.Value.ToLower()) Then d(m.Value.ToLower()) = m.Value
        Next
        Return d
    End Function
End Module
