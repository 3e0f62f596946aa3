' Data access for user accounts and their SMS unit balances on SQL Server, where each method opens
' its own connection from the strConn app setting. UserDetails carries one user row:
' SelectUserDetails and PopulateUser fill it by matching field names to columns, and AddUser,
' TransferUnits and DeleteUser read its AllowedSMS to move units. Those three open one transaction
' and pass it to DebitAccount, so the CreditAcc procedure runs on the same connection. The
' BuildSQL commands then run in that transaction, so the debit, the history row and the user
' change commit together. Lookups return ArrayLists of strings, and failures are rethrown to the
' caller.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Configuration.ConfigurationSettings
Imports System.Reflection
Imports System.Security.Cryptography

''' <summary>
''' One user record. PopulateUser copies each public field from the Users column of the same name,
''' so every field here needs a matching column, and only String and Int32 fields receive values.
''' </summary>
Public Class UserDetails
    Public UID As String
    ''' <summary>
    ''' DeleteUser overwrites this with the owner ID before it builds the unit-history row from the
    ''' record.
    ''' </summary>
    Public Owner As String
    Public PIN As String
    Public EmailAddr As String
    Public SourceAddr As String
    Public SMOrigName As String
    Public AllowedSMS As Int32
    Public MaxAllowedSMS As Int32
    Public Access As Int32
    Public SendNotification As String
    Public NotifMSISDN As String
    Public a As String
    Public Registered As String
    Public LastModified As String
    Public SubUser As String
    Public Details As String
End Class

''' <summary>
''' Holds only shared methods and keeps no state between calls. Each call opens and closes its own
''' connection, except DebitAccount when it is handed a transaction.
''' </summary>
Public Class dbUserAdmin
    ''' <summary>
    ''' Runs CreditAcc on its own connection, or inside the caller's transaction when one is given.
    ''' </summary>
    Public Shared Function DebitAccount(ByVal UserID As String, ByRef debits As Int32, ByRef cntSMS As Int32, ByRef par As Int32, Optional ByVal trans As SqlTransaction = Nothing) As Int32
        ' With a transaction, the command must run on that transaction's own connection, because
        ' SqlClient rejects a command whose transaction belongs to a different connection.
        Dim cn As SqlConnection = If(trans Is Nothing, New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("strConn")), trans.Connection)
        Dim cmd As New SqlCommand("CreditAcc", cn, trans)
        cmd.CommandType = CommandType.StoredProcedure

        Dim pmUserId As New SqlParameter("@UserId", SqlDbType.VarChar, 16)
        pmUserId.Value = UserID
        cmd.Parameters.Add(pmUserId)

        ' debits is ByRef but is only read, so its value is sent unchanged.
        Dim pmdebits = New SqlParameter("@debits", SqlDbType.Int, 4)
        pmdebits.Value = debits
        cmd.Parameters.Add(pmdebits)

        Dim pmCntSMS = New SqlParameter("@cntSMS", SqlDbType.Int, 4)
        pmCntSMS.Value = cntSMS
        cmd.Parameters.Add(pmCntSMS)

        Dim pmpar = New SqlParameter("@par", SqlDbType.Int, 4)
        pmpar.Value = par
        cmd.Parameters.Add(pmpar)

        Dim pmmaxallowed As New SqlParameter("@maxallowed", SqlDbType.Int, 4)
        pmmaxallowed.Direction = ParameterDirection.Output
        cmd.Parameters.Add(pmmaxallowed)

        Dim pmCredit As New SqlParameter("@credit", SqlDbType.Int, 4)
        pmCredit.Direction = ParameterDirection.Output
        cmd.Parameters.Add(pmCredit)

        Dim pmres As New SqlParameter("@res", SqlDbType.Int, 4)
        pmres.Direction = ParameterDirection.Output
        cmd.Parameters.Add(pmres)

        Try
            ' A caller's transaction already holds an open connection, so only the connection
            ' created above is opened here.
            If cn.State = Data.ConnectionState.Closed Then
                cn.Open()
            End If
            cmd.ExecuteNonQuery()
            ' The ByRef arguments are written back here: par receives @res, and cntSMS receives
            ' @maxallowed rather than the count that was sent in, while @credit becomes the return
            ' value. When a caller passes a literal such as 0 for cntSMS, VB passes a temporary,
            ' so that write-back is discarded.
            par = pmres.Value
            cntSMS = pmmaxallowed.Value
            Return pmCredit.Value
        Catch ex As Exception
            Throw ex
        Finally
            ' A caller's connection is left open so its transaction can continue with later
            ' commands; only a connection opened here is closed.
            If cn.State = Data.ConnectionState.Open And trans Is Nothing Then
                cn.Close()
            End If
        End Try
    End Function

    Public Shared Function UpdateAllowed(ByVal strUserID As String, ByVal nmsg As Integer) As Boolean
        Dim strSQLCmd As String
        ' For example, nmsg = 5 and strUserID ab'c produce allowedSMs=allowedSMs-5 WHERE
        ' UID='ab''c', where the doubled quote keeps the ID inside its literal. An unknown UID
        ' matches no row and still returns True.
        strSQLCmd = "Update  USERS set allowedSMs=allowedSMs-" & nmsg & " WHERE UID='" & Replace(strUserID, "'", "''") & "'"
        Try
            dbCmds.UpdateQuery(System.Configuration.ConfigurationManager.AppSettings("strConn"), strSQLCmd)
        Catch ex As Exception
            Throw ex
        End Try
        Return (True)
    End Function

    Public Shared Function GetComp(ByVal UserID As String) As ArrayList
        Dim cn As New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("strConn"))
        cn.Open()
        Dim sql As String
        ' sa sees company names for every uid. Any other ID gets only its own rows, including
        ' Nothing, which VB compares as an empty string.
        If UserID = "sa" Then
            sql = "SELECT distinct compname FROM compsetup "
        Else
            sql = "SELECT distinct compname FROM compsetup where uid=@uid"
        End If
        Try
            Dim dr As SqlDataReader
            Dim sqlCmd As SqlCommand
            Dim Comp As String
            Dim compArr As ArrayList
            sqlCmd = New SqlCommand(sql)
            With sqlCmd
                .Connection = cn
                ' Nothing is turned into an empty string so the parameter always carries a value.
                ' The unfiltered sa query simply ignores @uid.
                .Parameters.AddWithValue("@uid", If(UserID, ""))
                dr = .ExecuteReader
            End With
            compArr = New ArrayList(10)

            ' The reader is not closed on its own; closing the connection in Finally ends it once
            ' the list is built.
            Do While dr.Read
                Comp = dr("CompName")
                compArr.Add(Comp)
            Loop
            Return compArr
        Catch e As Exception
            Throw e
        Finally
            cn.Close()
        End Try
    End Function


    ''' <summary>
    ''' Follows the same shape as GetComp over votesetup: sa gets every distinct voteid, and other
    ''' users get only their own.
    ''' </summary>
    Public Shared Function GetVoteID(ByVal UserID As String) As ArrayList
        Dim cn As New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("strConn"))
        cn.Open()
        Try
            Dim sql As String
            If UserID = "sa" Then
                sql = "SELECT distinct voteid FROM votesetup"
            Else
                sql = "SELECT distinct voteid FROM votesetup where uid=@uid"
            End If
            Dim dr As SqlDataReader
            Dim sqlCmd As SqlCommand
            Dim VoteID As String
            Dim voteArr As ArrayList
            sqlCmd = New SqlCommand(sql)
            With sqlCmd
                .Connection = cn
                .Parameters.AddWithValue("@uid", If(UserID, ""))
                dr = .ExecuteReader
            End With
            voteArr = New ArrayList(10)

            Do While dr.Read
                VoteID = dr("VoteID")
                voteArr.Add(VoteID)
            Loop
            Return voteArr
        Catch e As Exception
            Throw e
        Finally
            cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' True means the ID is free, because no USERS row matches it; an existing UID returns False.
    ''' </summary>
    Public Shared Function CheckUserID(ByVal strUserID As String) As Boolean
        Dim SQLCmd As String
        SQLCmd = "SELECT UID FROM USERS WHERE UID='" & Replace(strUserID, "'", "''") & "'"
        Dim ds As DataSet
        Try
            ds = dbCmds.SelectQuery(System.Configuration.ConfigurationManager.AppSettings("strConn"), SQLCmd)
            If ds.Tables(0).Rows.Count < 1 Then
                Return True
            Else
                Return False
            End If
        Catch e As Exception
            Throw e
        End Try
    End Function


    ''' <summary>
    ''' Debits the owner for the new user's starting allowance in the same transaction as the
    ''' inserts. A negative credit returns False and creates no user. Ref is set only when AllowedSMS
    ''' is above zero.
    ''' </summary>
    Public Shared Function AddUser(ByVal myUser As UserDetails, ByVal OwnerID As String, ByRef credit As Integer, ByRef Ref As Integer) As Boolean

        Dim cn As New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("strConn"))
        cn.Open()
        Dim transaction As SqlTransaction
        transaction = cn.BeginTransaction()
        Try
            Dim SQLCmd As SqlClient.SqlCommand
            Dim SQLCmd2 As SqlClient.SqlCommand
            ' Sent to CreditAcc as @par. Afterwards it holds @res and is not read again.
            Dim par As Integer = 1
            Dim cnt As Integer

            cnt = myUser.AllowedSMS
            ' When AllowedSMS is zero or less, no debit and no history row are written, and credit
            ' and Ref keep whatever values the caller passed in.
            If cnt > 0 Then
                credit = DebitAccount(OwnerID, cnt, 0, par, transaction)
                If credit < 0 Then
                    ' CreditAcc changed nothing, and closing the connection in Finally ends the
                    ' transaction uncommitted.
                    Return False
                End If
            End If


            SQLCmd = BuildSQL.InsertUser(myUser)
            SQLCmd.Connection = cn
            SQLCmd.Transaction = transaction
            ' The history row is inserted before the user row. Ref is read from the @RefNumb
            ' parameter of the command BuildSQL.InsertUnitHistory returns, so that command must
            ' expose it.
            If cnt > 0 Then
                SQLCmd2 = BuildSQL.InsertUnitHistory(myUser, 0)
                SQLCmd2.Connection = cn
                SQLCmd2.Transaction = transaction
                SQLCmd2.ExecuteNonQuery()
                Ref = SQLCmd2.Parameters("@RefNumb").Value
            End If
            SQLCmd.ExecuteNonQuery()
            transaction.Commit()
            Return True
        Catch ex As Exception
            ' Undoes the debit, the history row and the user row written under this transaction.
            transaction.Rollback()
            Throw ex
        Finally
            cn.Close()
        End Try
    End Function

    Public Shared Function TransferUnits(ByVal myUser As UserDetails, ByVal OwnerID As String, ByRef credit As Integer, ByRef Ref As Integer) As Boolean
        Dim cn As New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("strConn"))
        cn.Open()
        Dim transaction As SqlTransaction
        transaction = cn.BeginTransaction()
        Try
            Dim SQLCmd As SqlClient.SqlCommand
            Dim SQLCmd2 As SqlClient.SqlCommand

            ' The incoming Ref is what CreditAcc receives as @par. After the commit, Ref is
            ' replaced by @RefNumb from the new history row.
            Dim par As Integer = Ref
            Dim cnt As Integer

            cnt = myUser.AllowedSMS
            ' There is no test on AllowedSMS here, so CreditAcc runs for any count, zero included.
            credit = DebitAccount(OwnerID, cnt, 0, par, transaction)
            If credit < 0 Then
                ' When CreditAcc reports a negative credit, nothing is credited to the user and no
                ' history row is written.
                Return False
            End If
            SQLCmd = BuildSQL.CreditUser(myUser)
            SQLCmd.Connection = cn
            SQLCmd.Transaction = transaction
            SQLCmd2 = BuildSQL.InsertUnitHistory(myUser, 0)
            SQLCmd2.Connection = cn
            SQLCmd2.Transaction = transaction
            ' The debit, the credit and its history row share the transaction, so they commit or
            ' roll back together.
            SQLCmd.ExecuteNonQuery()
            SQLCmd2.ExecuteNonQuery()
            Ref = SQLCmd2.Parameters("@RefNumb").Value
            transaction.Commit()
            Return True
        Catch ex As Exception
            transaction.Rollback()
            Throw ex
        Finally
            cn.Close()
        End Try
    End Function


    ''' <summary>
    ''' BuildSQL.SelectUsers decides which users of strOwner match par; this method only collects
    ''' their UID values in read order.
    ''' </summary>
    Public Shared Function GetUsers(ByVal strOwner As String, ByVal par As Integer) As ArrayList
        Dim cnt As Integer = 0
        Dim cn As New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("strConn"))
        cn.Open()

        Try

            Dim cmd As SqlCommand
            cmd = BuildSQL.SelectUsers(strOwner, par)
            cmd.Connection = cn
            Dim dr As SqlDataReader
            dr = cmd.ExecuteReader
            Dim UserID As String
            Dim UserArr As New ArrayList(10)
            Do While dr.Read
                UserID = dr("UID")
                UserArr.Add(UserID)
            Loop
            Return UserArr
        Catch e As Exception
            Throw e
        Finally
            cn.Close()
        End Try
    End Function

    Public Shared Function GetNumber(ByVal strOwner As String, ByVal par As Integer) As ArrayList
        Dim cnt As Integer = 0
        Dim cn As New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("strConn"))
        cn.Open()

        Try

            Dim cmd As SqlCommand
            cmd = BuildSQL.SelectNumber(strOwner, par)
            cmd.Connection = cn
            Dim dr As SqlDataReader
            dr = cmd.ExecuteReader
            Dim Number As String
            Dim NumberArr As New ArrayList(10)
            Do While dr.Read
                ' Rows whose SourceAddr compares equal to Nothing are skipped. For a string value
                ' this includes an empty string, because VB compares Nothing as an empty string.
                If Not dr("SourceAddr") = Nothing Then
                    Number = dr("SourceAddr")
                    NumberArr.Add(Number)
                End If
            Loop
            Return NumberArr
        Catch e As Exception
            Throw e
        Finally
            cn.Close()
        End Try
    End Function

    Public Shared Function SelectUserDetails(strUserID As String) As UserDetails
        Dim SQLCmd As String
        ' Returns a UserDetails built from the matching row. When the UID does not exist, every
        ' field of the result is left at its default.
        SQLCmd = "SELECT * FROM Users WHERE UID='" & Replace(strUserID, "'", "''") & "'"
        Dim ds As DataSet
        Try
            ds = dbCmds.SelectQuery(ConfigurationManager.AppSettings("strConn"), SQLCmd)
            Return PopulateUser(ds)
        Catch e As Exception
            Throw e
        End Try
    End Function


    Private Shared Function PopulateUser(ByVal ds As DataSet) As UserDetails
        Dim myUser As New UserDetails
        Dim t As Type
        t = GetType(UserDetails)
        Dim objInfo As FieldInfo
        ' GetFields lists the public fields, so each field of UserDetails is looked up as a column
        ' of the same name. Item throws if a name has no matching column.
        Dim objInfoArray() As FieldInfo = t.GetFields()
        Dim newVal As Object
        ' Only the first row is read. With no rows, the new empty UserDetails is returned as it
        ' is.
        If ds.Tables(0).Rows.Count > 0 Then
            For Each objInfo In objInfoArray
                newVal = ds.Tables(0).Rows(0).Item(objInfo.Name)
                ' A NULL column leaves the field at its default. For example, a NULL Details stays
                ' Nothing, while an AllowedSMS of 50 is stored as 50 through CInt.
                If newVal IsNot DBNull.Value Then
                    ' Fields of any other type are skipped, so adding a field of a new type needs
                    ' another branch here.
                    If objInfo.FieldType.ToString = "System.String" Then
                        objInfo.SetValue(myUser, CStr(newVal))
                    ElseIf objInfo.FieldType.ToString = "System.Int32" Then
                        objInfo.SetValue(myUser, CInt(newVal))
                    End If
                End If
            Next
        End If
        PopulateUser = myUser
    End Function

    ''' <summary>
    ''' Runs the BuildSQL.EditUser command without a transaction and returns True once it has
    ''' executed; errors propagate to the caller.
    ''' </summary>
    Public Shared Function UpdateUser(ByVal myUser As UserDetails) As Boolean
        Dim cn As New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("strConn"))
        cn.Open()
        Try
            Dim SQLCmd As SqlClient.SqlCommand
            SQLCmd = BuildSQL.EditUser(myUser)
            SQLCmd.Connection = cn
            SQLCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Throw ex
        Finally
            cn.Close()
        End Try
    End Function

    Public Shared Function DeleteUser(ByRef myUser As UserDetails, ByVal ownerID As String, ByRef credit As Integer, ByRef ref As Integer) As Boolean
        Dim cn As New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("strConn"))
        cn.Open()
        Dim transaction As SqlTransaction
        transaction = cn.BeginTransaction()
        Try
            Dim SQLCmd As SqlClient.SqlCommand
            Dim SQLCmd2 As SqlClient.SqlCommand
            Dim par As Integer
            Dim cnt As Integer

            cnt = myUser.AllowedSMS
            ' When AllowedSMS is zero or less, nothing is debited or recorded, and credit and ref
            ' keep the caller's values.
            If cnt > 0 Then
                ' par goes in as 2 here, where AddUser sends 1. The value written back into it is
                ' not used afterwards.
                par = 2
                credit = DebitAccount(ownerID, cnt, 0, par, transaction)
                If cn.State = Data.ConnectionState.Closed Then
                    cn.Open()
                End If
                ' The caller sees this change to Owner. InsertUnitHistory receives 1 here, whereas
                ' AddUser and TransferUnits pass 0.
                myUser.Owner = ownerID
                SQLCmd2 = BuildSQL.InsertUnitHistory(myUser, 1)
                SQLCmd2.Connection = cn
                SQLCmd2.Transaction = transaction
                SQLCmd2.ExecuteNonQuery()
                ref = SQLCmd2.Parameters("@RefNumb").Value
            End If
            If cn.State = Data.ConnectionState.Closed Then
                cn.Open()
            End If
            ' The user row is deleted after its history row is written, and both run under the
            ' same transaction.
            SQLCmd = BuildSQL.DeleteUser(myUser.UID)
            SQLCmd.Connection = cn
            SQLCmd.Transaction = transaction
            SQLCmd.ExecuteNonQuery()
            transaction.Commit()
            Return True
        Catch ex As Exception
            ' No Rollback runs here. The uncommitted transaction ends when Finally closes the
            ' connection.
            Throw ex
        Finally
            If cn.State = Data.ConnectionState.Open Then
                cn.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Uses the same BuildSQL.EditUser command as UpdateUser, so it saves whatever that command
    ''' writes from myUser, not only a password; it returns nothing and rethrows failures.
    ''' </summary>
    Public Shared Sub ChangePassword(ByVal myUser As UserDetails)
        Dim cn As New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("strConn"))
        cn.Open()
        Try
            Dim SQLCmd As SqlClient.SqlCommand
            SQLCmd = BuildSQL.EditUser(myUser)
            SQLCmd.Connection = cn
            SQLCmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw ex
        Finally
            cn.Close()
        End Try
    End Sub
End Class
