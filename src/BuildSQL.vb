Imports System.Data.SqlClient
Imports System.Reflection

''' <summary>
''' Builds the parameterized commands of the Users and TransferHistory tables. Each command comes
''' without a connection: the caller attaches its connection and transaction.
''' </summary>
Public Class BuildSQL

    ''' <summary>
    ''' One column per UserDetails field, as PopulateUser reads them back. Nothing is stored as NULL.
    ''' </summary>
    Public Shared Function InsertUser(ByVal myUser As UserDetails) As SqlCommand
        Dim cmd As New SqlCommand()
        Dim cols As New List(Of String)
        For Each f As FieldInfo In GetType(UserDetails).GetFields()
            cols.Add(f.Name)
            cmd.Parameters.AddWithValue("@" & f.Name, If(f.GetValue(myUser), DBNull.Value))
        Next
        cmd.CommandText = "INSERT INTO Users (" & String.Join(",", cols) & ") VALUES (@" & String.Join(",@", cols) & ")"
        Return cmd
    End Function

    ''' <summary>
    ''' Writes the fields frmUpdateUser fills; Owner and Registered stay as they are.
    ''' </summary>
    Public Shared Function EditUser(ByVal myUser As UserDetails) As SqlCommand
        Dim cmd As New SqlCommand("UPDATE Users SET PIN=@PIN, EmailAddr=@EmailAddr, SourceAddr=@SourceAddr, " & _
            "SMOrigName=@SMOrigName, AllowedSMS=@AllowedSMS, MaxAllowedSMS=@MaxAllowedSMS, Access=@Access, " & _
            "SendNotification=@SendNotification, NotifMSISDN=@NotifMSISDN, Details=@Details, " & _
            "LastModified=@LastModified, SubUser=@SubUser WHERE UID=@UID")
        For Each name As String In New String() {"PIN", "EmailAddr", "SourceAddr", "SMOrigName", "AllowedSMS", "MaxAllowedSMS", _
                "Access", "SendNotification", "NotifMSISDN", "Details", "LastModified", "SubUser", "UID"}
            cmd.Parameters.AddWithValue("@" & name, If(GetType(UserDetails).GetField(name).GetValue(myUser), DBNull.Value))
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Adds the user's AllowedSMS to the AllowedSMS of the row with its UID.
    ''' </summary>
    Public Shared Function CreditUser(ByVal myUser As UserDetails) As SqlCommand
        Dim cmd As New SqlCommand("UPDATE Users SET AllowedSMS=AllowedSMS+@units WHERE UID=@UID")
        cmd.Parameters.AddWithValue("@units", myUser.AllowedSMS)
        cmd.Parameters.AddWithValue("@UID", myUser.UID)
        Return cmd
    End Function

    Public Shared Function DeleteUser(ByVal uid As String) As SqlCommand
        Dim cmd As New SqlCommand("DELETE FROM Users WHERE UID=@UID")
        cmd.Parameters.AddWithValue("@UID", uid)
        Return cmd
    End Function

    ''' <summary>
    ''' Direction 0 moves AllowedSMS units from Owner to UID, 1 from UID to Owner. The new history
    ''' id comes back in @RefNumb.
    ''' </summary>
    Public Shared Function InsertUnitHistory(ByVal myUser As UserDetails, ByVal direction As Integer) As SqlCommand
        Dim cmd As New SqlCommand("InsertUnitHistory")
        cmd.CommandType = CommandType.StoredProcedure
        If direction = 0 Then
            cmd.Parameters.AddWithValue("@TransferFrom", myUser.Owner)
            cmd.Parameters.AddWithValue("@TransferTo", myUser.UID)
        Else
            cmd.Parameters.AddWithValue("@TransferFrom", myUser.UID)
            cmd.Parameters.AddWithValue("@TransferTo", myUser.Owner)
        End If
        cmd.Parameters.AddWithValue("@TransferedUnits", myUser.AllowedSMS)
        cmd.Parameters.Add("@RefNumb", SqlDbType.Int).Direction = ParameterDirection.Output
        Return cmd
    End Function

    ''' <summary>
    ''' par 0 and 2: the owner and the users it owns; 1: the users it owns; 3: every user but the
    ''' owner; 4: every user.
    ''' </summary>
    Public Shared Function SelectUsers(ByVal owner As String, ByVal par As Integer) As SqlCommand
        Dim where As String
        Select Case par
            Case 1
                where = " WHERE Owner=@owner AND UID<>@owner"
            Case 3
                where = " WHERE UID<>@owner"
            Case 4
                where = ""
            Case Else
                where = " WHERE UID=@owner OR Owner=@owner"
        End Select
        Dim cmd As New SqlCommand("SELECT UID FROM Users" & where & " ORDER BY UID")
        cmd.Parameters.AddWithValue("@owner", If(owner, ""))
        Return cmd
    End Function

    ''' <summary>
    ''' par 1: the owner's own SourceAddr; 2: the owner's and those of the users it owns.
    ''' </summary>
    Public Shared Function SelectNumber(ByVal owner As String, ByVal par As Integer) As SqlCommand
        Dim where As String = "UID=@owner"
        If par = 2 Then where = "(UID=@owner OR Owner=@owner)"
        Dim cmd As New SqlCommand("SELECT SourceAddr FROM Users WHERE " & where & " AND SourceAddr IS NOT NULL")
        cmd.Parameters.AddWithValue("@owner", If(owner, ""))
        Return cmd
    End Function
End Class
