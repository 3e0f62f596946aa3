Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO

''' <summary>Rows and files for the tests: the database through the stand-in, the folders of the repository.</summary>
Friend NotInheritable Class UserDb
    ''' <summary>
    ''' Counter shared by every NewUid call, raised with Interlocked so that calls made at the same
    ''' moment still get distinct suffixes.
    ''' </summary>
    Private Shared n As Integer

    ''' <summary>A UserID no other run has used (Users.UID is 16 long).</summary>
    Shared Function NewUid(ByVal prefix As String) As String
        ' \ binds tighter than Mod, so ticks become microseconds and up to 8 trailing digits are
        ' kept, followed by the counter; for example, prefix "nu", 12345678 and count 3 give
        ' "nu123456783".
        Return prefix & (DateTime.UtcNow.Ticks \ 10 Mod 100000000L).ToString() & Threading.Interlocked.Increment(n)
    End Function

    ''' <summary>The first row's columns joined by "|", Nothing when there is no row.</summary>
    Shared Function Q(ByVal sql As String, ParamArray args() As Object) As String
        ' Arguments bind by position as @p0, @p1 and so on in the SQL text.
        Using cn As New SqlConnection(ConfigurationManager.AppSettings("strConn")), cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, args(i))
            Next
            cn.Open()
            Using r As SqlDataReader = cmd.ExecuteReader()
                ' Statements that return no rows, such as INSERT and UPDATE, also come back as
                ' Nothing.
                If Not r.Read() Then Return Nothing
                Dim vals(r.FieldCount - 1) As String
                For i As Integer = 0 To r.FieldCount - 1
                    ' Convert.ToString turns DBNull into an empty string, so a null column shows
                    ' as nothing between the bars.
                    vals(i) = Convert.ToString(r(i))
                Next
                Return String.Join("|", vals)
            End Using
        End Using
    End Function

    Shared Sub AddRow(ByVal uid As String, ByVal owner As String, ByVal units As Integer, Optional ByVal src As String = "")
        ' PIN pw1, e-mail <uid>@test.local, MaxAllowedSMS 100 and Access 0 are fixed, and the user
        ' tests rely on them when logging in and checking e-mail.
        Q("INSERT INTO Users (UID, Owner, PIN, EmailAddr, SourceAddr, AllowedSMS, MaxAllowedSMS, Access, SendNotification) " &
          "VALUES (@p0, @p1, 'pw1', @p2, @p3, @p4, 100, 0, 'no')", uid, owner, uid & "@test.local", src, units)
    End Sub

    Shared Function Units(ByVal uid As String) As Integer
        Return CInt(Q("SELECT AllowedSMS FROM Users WHERE UID=@p0", uid))
    End Function

    Shared Function History(ByVal ref As Object) As String
        Return Q("SELECT TransferFrom, TransferTo, TransferedUnits FROM TransferHistory WHERE id=@p0", CInt(ref))
    End Function

    ''' <summary>The repository's folder.</summary>
    Friend Shared ReadOnly Root As String = FindRoot(New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory))

    Private Shared Function FindRoot(ByVal d As DirectoryInfo) As String
        ' Walks up from the test output folder until one holds the project file under src; if none
        ' does, d becomes Nothing and the loop throws.
        Do Until File.Exists(Path.Combine(d.FullName, "src", "MiteDex.vbproj"))
            d = d.Parent
        Loop
        Return d.FullName
    End Function

    ''' <summary>A path under var/ of the repository.</summary>
    Shared Function VarPath(ByVal rel As String) As String
        Return Path.Combine(Root, "var", rel)
    End Function

    ''' <summary>Form fields from name, value pairs.</summary>
    Shared Function F(ParamArray kv() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        ' Step 2 reads key-value pairs; a trailing key with no value is dropped, and a repeated
        ' key keeps its last value.
        For i As Integer = 0 To kv.Length - 2 Step 2
            d(kv(i)) = kv(i + 1)
        Next
        Return d
    End Function
End Class
