Partial Public Class Permissions_List

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlEmpName control.
    '''</summary>
    Protected WithEvents ddlEmpName As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Label3 control.
    '''</summary>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtDate control.
    '''</summary>
    Protected WithEvents txtDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CalendarExtender1 control.
    '''</summary>
    Protected WithEvents CalendarExtender1 As Global.AjaxControlToolkit.CalendarExtender

    '''<summary>
    '''imgPopup control.
    '''</summary>
    Protected WithEvents imgPopup As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''CAccepted control.
    '''</summary>
    Protected WithEvents CAccepted As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''cbWholeDay control.
    '''</summary>
    Protected WithEvents cbWholeDay As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Label41 control.
    '''</summary>
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txttimeIN control.
    '''</summary>
    Protected WithEvents txttimeIN As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label42 control.
    '''</summary>
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TxtTimeOut control.
    '''</summary>
    Protected WithEvents TxtTimeOut As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Labelw4 control.
    '''</summary>
    Protected WithEvents Labelw4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtRemarks control.
    '''</summary>
    Protected WithEvents txtRemarks As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btn_Add control.
    '''</summary>
    Protected WithEvents btn_Add As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btn_Edit control.
    '''</summary>
    Protected WithEvents btn_Edit As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btn_Del control.
    '''</summary>
    Protected WithEvents btn_Del As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btn_Post control.
    '''</summary>
    Protected WithEvents btn_Post As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''gvPermissions control.
    '''</summary>
    Protected WithEvents gvPermissions As Global.System.Web.UI.WebControls.GridView

End Class
