Partial Public Class Group_User_Details

    '''<summary>
    '''btnAddGroup control.
    '''</summary>
    Protected WithEvents btnAddGroup As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnAddUser control.
    '''</summary>
    Protected WithEvents btnAddUser As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TreeView1 control.
    '''</summary>
    Protected WithEvents TreeView1 As Global.System.Web.UI.WebControls.TreeView

    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''xUser_name control.
    '''</summary>
    Protected WithEvents xUser_name As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label6 control.
    '''</summary>
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''xPhone control.
    '''</summary>
    Protected WithEvents xPhone As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator1 control.
    '''</summary>
    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''Label3 control.
    '''</summary>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbgroupName control.
    '''</summary>
    Protected WithEvents lbgroupName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label7 control.
    '''</summary>
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''xEmail control.
    '''</summary>
    Protected WithEvents xEmail As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label4 control.
    '''</summary>
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''xUser_pass control.
    '''</summary>
    Protected WithEvents xUser_pass As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''xExpired control.
    '''</summary>
    Protected WithEvents xExpired As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''xExpire_date control.
    '''</summary>
    Protected WithEvents xExpire_date As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''RequiredFieldValidator4 control.
    '''</summary>
    Protected WithEvents RequiredFieldValidator4 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''Label5 control.
    '''</summary>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''xpass control.
    '''</summary>
    Protected WithEvents xpass As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label9 control.
    '''</summary>
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''xExpire_date_ control.
    '''</summary>
    Protected WithEvents xExpire_date_ As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CompareValidator1 control.
    '''</summary>
    Protected WithEvents CompareValidator1 As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''Label10 control.
    '''</summary>
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''xGAddUser control.
    '''</summary>
    Protected WithEvents xGAddUser As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''xGGDelete control.
    '''</summary>
    Protected WithEvents xGGDelete As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''xGGAdd control.
    '''</summary>
    Protected WithEvents xGGAdd As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''xGDeleteUser control.
    '''</summary>
    Protected WithEvents xGDeleteUser As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''xGEditPerm control.
    '''</summary>
    Protected WithEvents xGEditPerm As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''xGViewUserLog control.
    '''</summary>
    Protected WithEvents xGViewUserLog As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Label11 control.
    '''</summary>
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnSave control.
    '''</summary>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnCancel control.
    '''</summary>
    Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnDelete control.
    '''</summary>
    Protected WithEvents btnDelete As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnLog control.
    '''</summary>
    Protected WithEvents btnLog As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ChOperateAll control.
    '''</summary>
    Protected WithEvents ChOperateAll As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''ChAddAll control.
    '''</summary>
    Protected WithEvents ChAddAll As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''ChEditAll control.
    '''</summary>
    Protected WithEvents ChEditAll As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''ChDeleteAll control.
    '''</summary>
    Protected WithEvents ChDeleteAll As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''gvTransList control.
    '''</summary>
    Protected WithEvents gvTransList As Global.System.Web.UI.WebControls.GridView
End Class
