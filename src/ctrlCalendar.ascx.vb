' A date picker that keeps one date as dd-MMM-yyyy text in lblDate and shows or hides the calendar
' when Image1 is clicked. The label holds the value: picking a date or closing the calendar copies
' the selection into it. GetDate and AddDate parse the label back with CDate, so they rely on the
' current culture reading the month abbreviation that Format wrote.
Partial Class ctrlCalendar
    Inherits System.Web.UI.UserControl

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
    End Sub


    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' Required by the Web Form Designer.
        '
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Me.Page.IsPostBack Then
        End If
    End Sub

    Private Sub calendar_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles calendar.SelectionChanged
        lblDate.Text = Format(calendar.SelectedDate, "dd-MMM-yyyy")
        calendar.Visible = False
    End Sub

    Public Function GetDate() As String
        Dim dt As Date

        ' A blank or whitespace-only label returns an empty string instead of failing to parse.
        If Len(Trim(lblDate.Text)) = 0 Then
            Return ""
        End If
        dt = CDate(lblDate.Text)
        Return Format(dt, "dd-MMM-yyyy")
    End Function

    Public Function AddDate(ByVal i As Integer) As String
        Dim dt, df As Date

        ' Expects a date in the label, since a blank label makes CDate throw. A negative i moves
        ' backward, so -1 gives the day before.
        dt = CDate(lblDate.Text)
        df = DateAdd(DateInterval.Day, i, dt)

        Return Format(df, "dd-MMM-yyyy")
    End Function

    Public Sub SetDate(ByVal dt As Date)
        lblDate.Text = Format(dt, "dd-MMM-yyyy")
        ' Sets the label and the calendar selection together so that both show the same date.
        calendar.SelectedDate = dt
    End Sub

    Protected Sub Image1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Image1.Click
        If calendar.Visible Then
            calendar.Visible = False
            lblDate.Text = Format(calendar.SelectedDate, "dd-MMM-yyyy")
        Else
            calendar.Visible = True
        End If
        Return
    End Sub
End Class
