Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration.ConfigurationManager
Imports MiteDex.dbUserAdmin
Imports System.Data.SqlClient
Public Class frmCreditAcc
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds the balance returned by DebitAccount or handed to TransferUnits during one request;
    ''' each request gets a new page object, so it does not carry over, and btnTrans_Click stores it
    ''' in Session("cr") so the next load can show it.
    ''' </summary>
    Public credit As Integer

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
#Region "Page Load/Page Init/Page Unload"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Server.Transfer ends the current request, so a visitor without a UserID never reaches
        ' the session reads below.
        If Session("UserID") = Nothing Then
            Server.Transfer("Default.aspx")
        End If
        Dim UserName As String = Session("UserID")
        lblError.Text = ""
        lblUserErr.Text = ""
        lblCrErr.Text = ""
        If Not Page.IsPostBack Then
            Try
                LoadUsers()
            Catch ex As Exception
                lblError.Text = ex.Message
            End Try
        End If
        ' Runs on every load, postbacks included, so txtCredit always shows the session value.
        ' ValidateF compares credit transfers against it. Session keys ignore case, so this reads
        ' the value stored under "cr".
        txtCredit.Text = Session("Cr")
    End Sub

#End Region
#Region "Private Methods"

    Private Sub LoadUsers()
        Dim uid, scope, access As Integer
        Dim UserName As String = Session("UserID")
        access = Session("Access")
        Try
            dlUsers.Items.Clear()
            If access = 12 Or access = 5 Then 'Admin
                scope = 3
            Else
                scope = 1
            End If
            ' scope depends only on the access level above. An empty result leaves only the
            ' placeholder item, and PopulateFields is skipped.
            Dim arl As ArrayList = dbUserAdmin.GetUsers(UserName, scope)
            If arl.Count = 0 Then
                dlUsers.Items.Add("Users to Credit/Debit Empty")
            Else
                dlUsers.DataSource = arl
                dlUsers.DataBind()
                ' Called after DataBind so the details and credit of the first listed user are
                ' shown without the user having to change the selection.
                PopulateFields()
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
        End Try
    End Sub

    Private Sub btnTrans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrans.Click
        Dim user As String
        Dim access As Integer = Session("Access")
        Dim units, ref As Integer
        Dim UserName, dt As String
        ' ValidateF sets lblCrErr when the amount fails, so nothing is opened or changed.
        If Not ValidateF() Then Exit Sub
        units = Trim(txtUnits.Text)
        Dim cn As New SqlConnection(AppSettings.Item("strConn"))
        cn.Open()
        Dim ud As New UserDetails
        ' Gives day, abbreviated month name, four-digit year and 24-hour time. OpenWindow passes
        ' it on to the receipt page.
        dt = Format(Now, "dd-MMM-yyyy HH:mm")
        Dim msg, owner As String
        Dim uid As Integer
        Dim trans As SqlTransaction
        Dim cmd1, cmd2 As SqlCommand
        Dim ex As Exception
        ' The selected user is debited and the current account, or Session("owner") when
        ' Session("credit") is "-1", is credited. All steps share one transaction.
        If RBtn2.Checked Then ' credit from
            trans = cn.BeginTransaction
            If Session("credit") = "-1" Then
                ud.UID = Session("owner")
            Else
                ud.UID = Session("UserID")
            End If
            ud.AllowedSMS = Trim(txtUnits.Text)
            owner = dlUsers.SelectedItem.Text
            Try
                ' Preset to 1. The check below relies on DebitAccount writing its result back into
                ' uid, and any nonzero value aborts before the credit runs.
                uid = 1
                Me.credit = dbUserAdmin.DebitAccount(owner, units, 0, uid, trans)
                ' CreditAcc refuses (res 1) when the user no longer holds the units.
                If uid <> 0 Then Throw New Exception("'Amount to Transfer' > 'Available Credit'")
                ' cmd1 is built while ud.UID still names the account to credit. UID and Owner are
                ' then reassigned for the history row built from the same object.
                cmd1 = BuildSQL.CreditUser(ud)
                ud.UID = Session("UserID")
                ud.Owner = dlUsers.SelectedItem.Text
                cmd1.Connection = cn
                cmd1.Transaction = trans
                cmd2 = BuildSQL.InsertUnitHistory(ud, 0)
                cmd2.Connection = cn
                cmd2.Transaction = trans

                cmd1.ExecuteNonQuery()
                cmd2.ExecuteNonQuery()
                ' The history insert returns the reference number through its @RefNumb parameter.
                ' It becomes the receipt reference shown in txtRef and sent to OpenWindow.
                uid = cmd2.Parameters("@RefNumb").Value
                txtRef.Text = uid
                trans.Commit()
            Catch ex
                ' Rolling back undoes the debit as well, because DebitAccount was given the same
                ' transaction.
                trans.Rollback()
                lblError.Text = ex.Message
                Exit Sub
            Finally
                cn.Close()
            End Try
        End If
        ' The selected user receives the units. The source is Session("owner") when
        ' Session("credit") is "-1", otherwise the current user. TransferUnits reports failure by
        ' returning False, and uid afterwards holds the reference.
        If RBtn1.Checked Then
            ud.UID = dlUsers.SelectedItem.Text
            ud.Owner = Session("UserID")
            ud.AllowedSMS = Trim(txtUnits.Text)
            Try
                If Session("credit") = "-1" Then
                    owner = Session("owner")
                Else
                    owner = Session("UserID")
                End If
                uid = 1
                If Not dbUserAdmin.TransferUnits(ud, owner, credit, uid) Then Throw New Exception("'Amount to Transfer' > 'Credits'")
                txtRef.Text = uid
            Catch ex
                lblError.Text = ex.Message
                cn.Close()
                Exit Sub
            End Try
        End If
        cn.Close()
        txtCredit.Text = credit
        Session("cr") = CStr(credit)
        msg = "Your MiteDex account was "
        If RBtn1.Checked = True Then
            msg += "credited with " & txtUnits.Text & " units "
        ElseIf RBtn2.Checked = True Then
            msg += "debited with " & txtUnits.Text & " units "
        End If
        ' The text box is prefilled from the selected user's SourceAddr in PopulateFields. For 50
        ' units credited, msg ends "credited with 50 units ".
        If chNot.Checked = True AndAlso Len(txtNot.Text) > 0 Then
            ' Builds a single comma-separated record: the SUB: prefix with the address, a fixed
            ' name, the sender's UserID, then the message, ended by a semicolon.
            Dim sndr As String = "SUB:" & txtNot.Text & _
            ",MiteDex," & Session("UserID") & "," & msg & ";"
            queue.sendq("txt", sndr)
        End If
        OpenWindow(uid, dt)
    End Sub
    Private Function ValidateF() As Boolean
        Dim strUnits As String = Trim(txtUnits.Text)
        ' strUnits itself stays empty, so an empty entry still fails the numeric check below even
        ' though the box now shows 0.
        If Len(strUnits) = 0 Then txtUnits.Text = "0"
        If Not IsNumeric(strUnits) Then
            lblCrErr.Text = "'Amount to Transfer' must be numeric"
            Return False
        End If
        If CInt(strUnits) <= 0 Then
            lblCrErr.Text = "'Amount to Transfer' must be > than 0"
            Return False
        End If
        ' A credit is limited by the caller's own credits in txtCredit. A debit is limited by the
        ' selected user's balance in lblCredit. For example, 30 units against a lblCredit of 20 is
        ' refused.
        If RBtn1.Checked Then
            If CInt(strUnits) > CInt(txtCredit.Text) Then
                lblCrErr.Text = "'Amount to Transfer' > 'Credits'"
                Return False
            End If
        ElseIf RBtn2.Checked Then
            If CInt(strUnits) > CInt(lblCredit.Text) Then
                lblCrErr.Text = "'Amount to Transfer' > 'Available Credit'"
                Return False
            End If
        End If
        Return True
    End Function
    Private Sub dlUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dlUsers.SelectedIndexChanged
        PopulateFields()
    End Sub
    Private Sub PopulateFields()
        If dlUsers.SelectedIndex > -1 Then
            Dim ud As UserDetails
            Dim uid As String
            ud = dbUserAdmin.SelectUserDetails(dlUsers.SelectedItem.Text)
            txtUserDetails.Text = ud.Details
            txtNot.Text = ud.SourceAddr
            ' When AllowedSMS is "-1", the shown credit is fetched by calling DebitAccount for
            ' ud.Owner with zero units, and the result is also kept in Me.credit. Otherwise
            ' AllowedSMS is shown as it is.
            If ud.AllowedSMS = "-1" Then
                Me.credit = dbUserAdmin.DebitAccount(ud.Owner, 0, 0, 1)
                lblCredit.Text = credit
            Else
                lblCredit.Text = ud.AllowedSMS
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the receipt URL: C is 1 when RBtn1 is checked, otherwise 7, followed by sender,
    ''' recipient, reference, amount and time. Response.Redirect ends the request.
    ''' </summary>
    Private Sub OpenWindow(ByVal ref As String, ByVal dt As String)
        Dim loc As String = "frmRef1.aspx?"
        If RBtn1.Checked Then
            loc &= "C=1&"
        Else
            loc &= "C=7&"
        End If
        loc += "From=" & Session("UserID") + "&"
        loc &= "To=" & dlUsers.SelectedItem.Text & "&"
        loc &= "Ref=" & ref & "&"
        loc &= "Amount=" & txtUnits.Text & "&"
        loc &= "dt=" & dt
        Response.Redirect(loc)
    End Sub
#End Region

End Class
