Partial Public Class ctrlCalendar

    Protected WithEvents lblDate As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.ImageButton

    Protected WithEvents calendar As Global.System.Web.UI.WebControls.Calendar
End Class
