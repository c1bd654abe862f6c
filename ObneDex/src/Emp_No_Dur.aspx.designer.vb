Partial Public Class Emp_No_Dur

    '''<summary>
    '''أدوات التحكم Label1.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''أدوات التحكم gvEmployees.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents gvEmployees As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''أدوات التحكم Label2.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''أدوات التحكم txtEmpID.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents txtEmpID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''أدوات التحكم Label6.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''أدوات التحكم txtBadgeID.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents txtBadgeID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''أدوات التحكم Label7.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''أدوات التحكم txtEmpNameA.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents txtEmpNameA As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''أدوات التحكم Label3.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''أدوات التحكم txtEmpNameE.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents txtEmpNameE As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''أدوات التحكم Label4.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''أدوات التحكم dlSchedule.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents dlSchedule As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''أدوات التحكم cbAllowOvertime.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents cbAllowOvertime As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''أدوات التحكم cbAllowOvertimeHolidays.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents cbAllowOvertimeHolidays As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''أدوات التحكم cbAllowBalancing.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents cbAllowBalancing As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''أدوات التحكم cbAutoCheckOut.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents cbAutoCheckOut As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''أدوات التحكم btnSave.
    '''</summary>
    '''<remarks>
    '''حقل تم إنشاؤه تلقائيًا.
    '''لتعديل هذا الحقل، نقل إعلان الحقل من ملف التصميم إلى ملف التعليمة البرمجية الخلفية.
    '''</remarks>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
End Class
