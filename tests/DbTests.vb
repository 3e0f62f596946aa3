Imports MiteDex.Tests.UserDb

''' <summary>Issue 3: the rules of dbUserAdmin and of CreditAcc, called directly through the stand-in.</summary>
Public Class DbTests

    ''' <summary>DebitAccount as "credit res maxallowed balance-after".</summary>
    Private Shared Function Acc(ByVal u As String, ByVal debits As Integer, ByVal cnt As Integer, ByVal par As Integer) As String
        ' DebitAccount gets cnt and par by reference. The assertions show par comes back as a
        ' result code and cnt as the account's MaxAllowedSMS, so both are printed after the call
        ' rather than as passed in.
        Dim credit As Integer = dbUserAdmin.DebitAccount(u, debits, cnt, par)
        ' The fourth field is the AllowedSMS read after the call. For a UID with no row it is
        ' empty, so the string ends in a space, as in the last case below.
        Return credit & " " & par & " " & cnt & " " & Q("SELECT AllowedSMS FROM Users WHERE UID=@p0", u)
    End Function

    <Fact>
    Public Sub CreditAcc_debits_adds_or_refuses_by_par()
        Dim u As String = NewUid("ca")
        AddRow(u, u, 10) ' MaxAllowedSMS 100
        ' Balance 10, par 1, 3 debits: credit and balance both become 7 and the code is 0. The
        ' later cases reuse this row, so each starts from the balance the one before left.
        Assert.Equal("7 0 100 7", Acc(u, 3, 0, 1))     ' par 1, enough
        ' 8 debits against 7 are refused. Credit is -1, the code is 1 and the balance stays 7.
        Assert.Equal("-1 1 100 7", Acc(u, 8, 0, 1))    ' par 1, short: the shortfall, no change
        Assert.Equal("7 0 100 7", Acc(u, 0, 0, 1))     ' par 1, 0 debits: reads only
        ' Par 2 adds instead of taking away: 7 + 5 = 12.
        Assert.Equal("12 0 100 12", Acc(u, 5, 0, 2))   ' par 2 hands units back
        ' Par 0 with cnt 2 within MaxAllowedSMS 100: 2 is taken from 12, leaving 10, and credit
        ' reports that balance.
        Assert.Equal("10 0 100 10", Acc(u, 2, 2, 0))   ' par 0, sent
        Assert.Equal("10 1 100 10", Acc(u, 11, 1, 0))  ' par 0, balance < debits
        ' Code 2 comes from cnt 101 exceeding MaxAllowedSMS 100, although 1 debit would fit the
        ' balance.
        Assert.Equal("10 2 100 10", Acc(u, 1, 101, 0)) ' par 0, MaxAllowedSMS < cntSMS
        ' An unknown UID gives credit -1, code 1 and MaxAllowedSMS 0.
        Assert.Equal("-1 1 0 ", Acc(NewUid("no"), 1, 1, 1))
    End Sub

    <Fact>
    Public Sub AddUser_and_TransferUnits_debit_the_owner_with_history_or_refuse()
        Dim o As String = NewUid("ow")
        AddRow(o, o, 100)
        Dim credit As Integer, ref As Integer
        Dim nu As New UserDetails With {.UID = NewUid("ad"), .Owner = o, .PIN = "p", .AllowedSMS = 60, .MaxAllowedSMS = 1}
        ' The owner starts with 100, and giving 60 leaves 40, which AddUser also returns in
        ' credit. ref comes back as the id of the history row owner|new|60.
        Assert.True(dbUserAdmin.AddUser(nu, o, credit, ref))
        Assert.Equal(40, credit)
        Assert.Equal(40, Units(o))
        Assert.Equal(60, Units(nu.UID))
        Assert.Equal(o & "|" & nu.UID & "|60", History(ref))

        Dim big As New UserDetails With {.UID = NewUid("ad"), .Owner = o, .AllowedSMS = 41}
        ' 41 units exceed the owner's 40, so AddUser returns False, credit is -1, no user row is
        ' made and the owner keeps 40.
        Assert.False(dbUserAdmin.AddUser(big, o, credit, ref))
        Assert.Equal(-1, credit)
        Assert.Null(Q("SELECT UID FROM Users WHERE UID=@p0", big.UID))
        Assert.Equal(40, Units(o))

        ' An existing UID fails on the insert: the history row is rolled back with it.
        Dim dup As New UserDetails With {.UID = nu.UID, .Owner = o, .AllowedSMS = 1}
        Assert.ThrowsAny(Of Exception)(Function() dbUserAdmin.AddUser(dup, o, credit, ref))
        ' The failed insert left only the first history row to that user and the owner still at
        ' 40.
        Assert.Equal("1", Q("SELECT COUNT(*) FROM TransferHistory WHERE TransferTo=@p0", nu.UID))
        Assert.Equal(40, Units(o))

        Dim t As New UserDetails With {.UID = nu.UID, .Owner = o, .AllowedSMS = 15}
        ' The call overwrites ref with the new history row's id, which is read below.
        ref = 1
        Assert.True(dbUserAdmin.TransferUnits(t, o, credit, ref))
        Assert.Equal(o & "|" & nu.UID & "|15", History(ref))
        ' 60 + 15 = 75 for the receiver. The owner's 40 - 15 = 25 is what comes back in credit.
        Assert.Equal(75, Units(nu.UID))
        Assert.Equal(credit, Units(o))

        ' A history row that can't be written (a UID longer than the column) undoes the debit too.
        Dim before As Integer = Units(o)
        Dim bad As New UserDetails With {.UID = nu.UID & "-too-long", .Owner = o, .AllowedSMS = 5}
        Assert.ThrowsAny(Of Exception)(Function() dbUserAdmin.TransferUnits(bad, o, credit, ref))
        ' After the throw the owner's balance must equal the value read just before it.
        Assert.Equal(before, Units(o))

        ' One unit more than the owner holds (25 + 1 = 26): refused, the receiver keeps 75 and
        ' credit is -1.
        t.AllowedSMS = credit + 1
        ref = 1 ' TransferUnits takes CreditAcc's par in Ref
        Assert.False(dbUserAdmin.TransferUnits(t, o, credit, ref))
        Assert.Equal(75, Units(nu.UID))
        Assert.Equal(-1, credit)
    End Sub

    <Fact>
    Public Sub DeleteUser_hands_units_to_the_deleting_account_with_a_history_row()
        Dim o As String = NewUid("ow")
        AddRow(o, o, 0)
        Dim d As String = NewUid("dl")
        ' d belongs to sa, not to o, so deleting it from o must also move its ownership.
        AddRow(d, "sa", 30)
        Dim user As UserDetails = dbUserAdmin.SelectUserDetails(d)
        Dim credit As Integer, ref As Integer = -1
        ' d's 30 units go to o (0 + 30), the details' Owner becomes o, and ref points at the row
        ' d|o|30.
        Assert.True(dbUserAdmin.DeleteUser(user, o, credit, ref))
        Assert.Equal(o, user.Owner)
        Assert.Equal(30, credit)
        Assert.Equal(30, Units(o))
        Assert.Equal(d & "|" & o & "|30", History(ref))
        Assert.Null(Q("SELECT UID FROM Users WHERE UID=@p0", d))

        ' A sub-user (-1) holds no units: no history row, ref untouched.
        Dim s As String = NewUid("dl")
        AddRow(s, o, -1)
        ref = -1
        Assert.True(dbUserAdmin.DeleteUser(dbUserAdmin.SelectUserDetails(s), o, credit, ref))
        Assert.Equal(-1, ref)
        ' The -1 is not added, so o still holds 30.
        Assert.Equal(30, Units(o))
        Assert.Null(Q("SELECT UID FROM Users WHERE UID=@p0", s))
    End Sub

    <Fact>
    Public Sub GetUsers_and_GetNumber_by_par()
        Dim o As String = NewUid("ga"), a As String = NewUid("gb"), b As String = NewUid("gc")
        AddRow(o, o, 0, "111")
        AddRow(a, o, 0, "222")
        AddRow(b, o, 0)
        ' Par 0 and 2 list o first, then the users it owns, in insert order. Par 1 leaves o out.
        Assert.Equal(New Object() {o, a, b}, dbUserAdmin.GetUsers(o, 0).ToArray())
        Assert.Equal(New Object() {o, a, b}, dbUserAdmin.GetUsers(o, 2).ToArray())
        Assert.Equal(New Object() {a, b}, dbUserAdmin.GetUsers(o, 1).ToArray())
        Dim others As ArrayList = dbUserAdmin.GetUsers(o, 3)
        ' Par 3 lists users other than o, including ones o does not own, such as sa. Par 4
        ' includes o.
        Assert.True(others.Contains(a) AndAlso others.Contains("sa") AndAlso Not others.Contains(o))
        Assert.True(dbUserAdmin.GetUsers(o, 4).Contains(o))
        ' Par 1 gives o's own SourceAddr. Par 2 gives those of the users o owns, o included, in no
        ' set order, hence the sort.
        Assert.Equal(New Object() {"111"}, dbUserAdmin.GetNumber(o, 1).ToArray())
        Dim nums As ArrayList = dbUserAdmin.GetNumber(o, 2) ' b's empty SourceAddr is left out
        nums.Sort()
        Assert.Equal(New Object() {"111", "222"}, nums.ToArray())
    End Sub

    <Fact>
    Public Sub CheckUserID_and_SelectUserDetails_of_known_and_unknown_users()
        ' False for a UID that has a row, True for one that has none. The quote inside the unknown
        ' UID must not stop the check.
        Assert.False(dbUserAdmin.CheckUserID("sa"))
        Assert.True(dbUserAdmin.CheckUserID("x'" & NewUid("no")))
        Assert.Equal(12, dbUserAdmin.SelectUserDetails("sa").Access)
        ' An unknown UID still yields a details object, with UID Nothing and AllowedSMS 0, so
        ' absence shows in the UID, not in a Nothing object.
        Dim none As UserDetails = dbUserAdmin.SelectUserDetails(NewUid("no"))
        Assert.NotNull(none)
        Assert.Null(none.UID)
        Assert.Equal(0, none.AllowedSMS)
    End Sub
End Class
