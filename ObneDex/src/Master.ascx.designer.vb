Option Strict On
Option Explicit On


Partial Public Class Master

    '''<summary>
    '''LanguageEnglish control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LanguageEnglish As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''LanguageArabic control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LanguageArabic As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnHome control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnHome As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''LblUserName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LblUserName As Global.System.Web.UI.WebControls.Label
End Class
