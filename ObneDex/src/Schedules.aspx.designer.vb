Option Strict On
Option Explicit On

Partial Public Class Schedules

    '''<summary>
    '''Label5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SqlDataSource1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SqlDataSource1 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''btnsat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnsat As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnSun control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSun As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Btnmon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Btnmon As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Btntue control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Btntue As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Btnwed control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Btnwed As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Btnthr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Btnthr As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Btnfri control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Btnfri As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''LbDayName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LbDayName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Labl13 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Labl13 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Labl6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Labl6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Labl14 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Labl14 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Labl8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Labl8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Labl9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Labl9 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Labl10 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Labl10 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Labl11 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Labl11 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Labl12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Labl12 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Labe1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Labe1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtStartIN_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStartIN_1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIN_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIN_1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEndIn_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEndIn_1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtStartOut_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStartOut_1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtOut_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOut_1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEndOut_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEndOut_1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtLate_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtLate_1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEarly_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEarly_1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Lael2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lael2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtStartIN_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStartIN_2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIN_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIN_2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEndIN_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEndIN_2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtStartOut_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStartOut_2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtOut_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOut_2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEndOut_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEndOut_2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtLate_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtLate_2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEarly_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEarly_2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Lbel3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lbel3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtStartIN_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStartIN_3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIN_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIN_3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEndIN_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEndIN_3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtStartOut_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStartOut_3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtOut_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOut_3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEndOut_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEndOut_3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtLate_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtLate_3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEarly_3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEarly_3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Lael4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Lael4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtStartIN_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStartIN_4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIN_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIN_4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEndIN_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEndIN_4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtStartOut_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStartOut_4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtOut_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOut_4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEndOut_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEndOut_4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtLate_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtLate_4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEarly_4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEarly_4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cbHliday control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cbHliday As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''overlapshift control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents overlapshift As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''HyperLink1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents HyperLink1 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''FOpenShiftEndDay control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents FOpenShiftEndDay As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''HyperLink2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents HyperLink2 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''OpenShiftTotalduty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents OpenShiftTotalduty As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Button8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Button8 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnRepeat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnRepeat As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnDurrations control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnDurrations As Global.System.Web.UI.WebControls.Button
End Class
