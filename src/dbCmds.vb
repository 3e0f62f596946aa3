' Thin wrappers that each run one raw SQL string on a new SqlConnection, which is closed and
' disposed in Finally whether or not the command succeeds. SelectQuery returns the filled DataSet,
' and the other three only execute their command. UpdateQuery rethrows the original exception.
' DeleteQuery and InsertQuery raise a new Exception that carries only the message, so their
' callers cannot catch SqlException or read its error number.
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient

Public Class dbCmds

    Public Shared Function SelectQuery(ByVal strConn As String, ByVal SelectSQL As String) As DataSet
        Dim DBConnection = New SqlConnection(strConn)
        Dim DBCommand As SqlClient.SqlCommand
        Dim DBDataAdapter As SqlDataAdapter
        Dim DataSet As New DataSet
        Try
            DBConnection.Open()
            DBCommand = New SqlClient.SqlCommand(SelectSQL, DBConnection)
            ' CommandTimeout is in seconds, so a query may run for 20000 seconds before SqlClient
            ' cancels it.
            DBCommand.CommandTimeout = 20000
            DBDataAdapter = New SqlDataAdapter(DBCommand)
            ' Fill adds one DataTable for each result set; callers such as CheckUserID read
            ' Tables(0).
            DBDataAdapter.Fill(DataSet)
            Return DataSet
        Catch ex As Exception
            Throw ex
        Finally
            If Not DBConnection Is Nothing Then
                DBConnection.Close()
                DBConnection.Dispose()
            End If
        End Try
    End Function

    Public Sub New()
    End Sub

    Public Shared Sub UpdateQuery(ByVal strConn As String, ByVal UpdateSQL As String)

        Dim DBConnection = New SqlConnection(strConn)
        Dim DBCommand As SqlClient.SqlCommand
        Try
            DBConnection.Open()
            ' The SQL runs exactly as given, with no parameters, so the caller must already have
            ' done any quoting, as dbUserAdmin does by doubling quotes.
            DBCommand = New SqlClient.SqlCommand(UpdateSQL, DBConnection)
            DBCommand.ExecuteNonQuery()
            DBCommand.Dispose()
        Catch ex As Exception
            Throw ex
        Finally
            If Not DBConnection Is Nothing Then
                DBConnection.Close()
                DBConnection.Dispose()
            End If
        End Try
    End Sub

    Public Shared Sub DeleteQuery(ByVal strConn As String, ByVal DeleteSQL As String)
        Dim DBConnection = New SqlConnection(strConn)
        Dim DBCommand As SqlClient.SqlCommand
        Try
            DBConnection.Open()
            DBCommand = New SqlClient.SqlCommand(DeleteSQL, DBConnection)
            DBCommand.ExecuteNonQuery()
            DBCommand.Dispose()

        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            If Not DBConnection Is Nothing Then
                DBConnection.Close()
                DBConnection.Dispose()
            End If
        End Try
    End Sub

    Public Shared Sub InsertQuery(ByVal strConn As String, ByVal InsertSQL As String)
        Dim DBConnection = New SqlConnection(strConn)
        Dim DBCommand As SqlClient.SqlCommand
        Try
            DBConnection.Open()
            DBCommand = New SqlClient.SqlCommand(InsertSQL, DBConnection)
            DBCommand.ExecuteNonQuery()
            DBCommand.Dispose()

        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            If Not DBConnection Is Nothing Then
                DBConnection.Close()
                DBConnection.Dispose()
            End If
        End Try
    End Sub

End Class
