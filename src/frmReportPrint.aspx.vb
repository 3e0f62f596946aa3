Option Strict Off
Imports System.Configuration
Public Class frmReportPrint
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strTit As String
        Dim strPeriod As String

        If Session("UserID") = Nothing Then Server.Transfer("Default.aspx")
        If Not Page.IsPostBack Then
            DisplayGrid(CStr(Session("strSQL")))
            '' Put user code to initialize the page here
            strTit = Session("Title")
            Me.lbTitle.Text = Server.HtmlEncode(strTit)
            Dim intC As Integer

            strPeriod = Request.QueryString("Period") 'date from
            If strPeriod = "NOT" Then
                Me.LbPeriod.Text = ""
            Else
                Me.LbPeriod.Text = "Period: " & Server.HtmlEncode(strPeriod)
            End If

            intC = Request.QueryString("C")
            ' A total that the report query returned itself is kept.
            If Len(Trim(Me.txtTotal.Text)) = 0 Then Me.txtTotal.Text = Session("Total")
            If Len(Trim(Me.txtTotal.Text)) = 0 Then
                Me.lbTotal.Visible = False
            Else
                Me.lbTotal.Visible = True
            End If
        End If

    End Sub
    Private Sub DisplayGrid(ByVal strSQL As String)

        Dim ds As DataSet
        Try
            ds = dbCmds.SelectQuery(ConfigurationManager.AppSettings("strConn"), strSQL)
            Dim dv As New DataView(ds.Tables(0))
            Me.dgReport.DataSource = dv
            Me.dgReport.DataBind()
            If ds.Tables.Count > 1 Then
                Me.txtTotal.Text = ds.Tables(1).Rows(0)(0)
            End If
        Catch myEx As Exception
            lblError.Visible = True
            lblError.Text = myEx.Message
        End Try
    End Sub

    Private Sub dgReport_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        dgReport.CurrentPageIndex = e.NewPageIndex
        DisplayGrid(CStr(Session("strSQL")))

    End Sub


End Class
