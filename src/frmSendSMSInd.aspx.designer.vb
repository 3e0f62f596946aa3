Partial Public Class frmSendSMSInd

    '''<summary>
    '''txtUrl control.
    '''</summary>
    Protected WithEvents txtUrl As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtDebits control.
    '''</summary>
    Protected WithEvents txtDebits As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblError control.
    '''</summary>
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''UpdatePanel1 control.
    '''</summary>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''txtRec control.
    '''</summary>
    Protected WithEvents txtRec As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LstName control.
    '''</summary>
    Protected WithEvents LstName As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''RequiredFieldValidator2 control.
    '''</summary>
    Protected WithEvents RequiredFieldValidator2 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''UpdatePanel2 control.
    '''</summary>
    Protected WithEvents UpdatePanel2 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''lstmsg control.
    '''</summary>
    Protected WithEvents lstmsg As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''btnDeleteMsg control.
    '''</summary>
    Protected WithEvents btnDeleteMsg As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Lb control.
    '''</summary>
    Protected WithEvents Lb As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''UpdatePanel3 control.
    '''</summary>
    Protected WithEvents UpdatePanel3 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''txtmsg control.
    '''</summary>
    Protected WithEvents txtmsg As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''btnSaveMsg control.
    '''</summary>
    Protected WithEvents btnSaveMsg As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''RequiredFieldValidator3 control.
    '''</summary>
    Protected WithEvents RequiredFieldValidator3 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''UpdatePanel4 control.
    '''</summary>
    Protected WithEvents UpdatePanel4 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''txtChar control.
    '''</summary>
    Protected WithEvents txtChar As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''UpdatePanel6 control.
    '''</summary>
    Protected WithEvents UpdatePanel6 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''ctrlSched control.
    '''</summary>
    Protected WithEvents ctrlSched As Global.MiteDex.ctrlCalendar

    '''<summary>
    '''lstH control.
    '''</summary>
    Protected WithEvents lstH As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lstM control.
    '''</summary>
    Protected WithEvents lstM As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''btnSend control.
    '''</summary>
    Protected WithEvents btnSend As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnClear control.
    '''</summary>
    Protected WithEvents btnClear As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnList control.
    '''</summary>
    Protected WithEvents btnList As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Text1 control.
    '''</summary>
    Protected WithEvents Text1 As Global.System.Web.UI.HtmlControls.HtmlInputText
End Class
