' Reassigns the duration (Dur_id) of stored employee day and transaction records within a date
' range. Button1_Click first checks that a date range and a duration were chosen. BuildCriteria
' then turns the Date_From_TO1 and Search_CRI1 controls into a SET clause and one WHERE clause per
' table. That SET clause is applied to Emp_days and then to Emp_Trans, each with the same date
' bounds and optional firm, group, employee-range and national-ID filters.
Imports System.Data.SqlClient

Public Class Correct_Shift
    Inherits BasForm

    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Date_From_TO1 As Global.ObneDex.Date_From_TO
    Protected WithEvents Search_CRI1 As Global.ObneDex.Search_CRI
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    Dim Formname As String = "Correct_Shift"

    ''' <summary>
    ''' Runs on every request, postbacks included, so a user without the "Open" right is sent to
    ''' DefaultPage before Button1 can act.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not (UserSec.CanUserDoOperation(Formname, "Open")) Then
            Show_msg(BiMsg(MSG0001A, MSG0001E), "")
            Response.Redirect(DefaultPage)
            Response.Flush()
            Return
        End If
    End Sub

    ''' <summary>
    ''' Renders a value as a plain integer literal for splicing into SQL: the text is trimmed and
    ''' parsed as Long, so " 42 " gives "42", while "abc", "" or "4.5" give the keyword NULL and no
    ''' raw input text reaches the statement.
    ''' </summary>
    Private Function SqlNumber(ByVal Value As Object) As String
        Dim Number As Long
        If Long.TryParse(Convert.ToString(Value).Trim(), Number) Then
            Return Number.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function

    ''' <summary>
    ''' Parameter order matters: MyCRI becomes the SET clause, Cri the Emp_days filter and Cri2 the
    ''' Emp_Trans filter, and Button1_Click depends on this order.
    ''' </summary>
    Public Sub BuildCriteria(ByRef MyCRI As String, ByRef Cri As String, ByRef Cri2 As String)
        Cri = ""
        MyCRI = ""
        Cri2 = ""
        MyCRI = " Dur_id = " + SqlNumber(Search_CRI1.Duration_Id)
        Cri = "( [Emp_days].[nDate] Between " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) & " And " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) & ")"
        Cri2 = "( [Emp_Trans].[Trans_date] Between " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) & " And " & Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))) & ")"

        ' Each filter applies only when its check box is ticked and its value is non-empty, and it
        ' is added to both filters so the two tables are limited alike.
        If Search_CRI1.Ch_Firm_ID And Not IsEmpty(Search_CRI1.Firm_ID) Then
            AddTo("[Emp_days].Emp_ID in (select Employees.Emp_Id from Employees where  Employees.Firm_id = " + SqlNumber(Search_CRI1.Firm_ID) + ")", Cri, True)
            AddTo("[Emp_Trans].Emp_ID in (select Employees.Emp_Id from Employees where  Employees.Firm_id = " + SqlNumber(Search_CRI1.Firm_ID) + ")", Cri2, True)
        End If


        If Search_CRI1.Ch_Group_ID And Not IsEmpty(Search_CRI1.Group_ID) Then
            AddTo("[Emp_days].Emp_ID in (select Employees.Emp_Id from Employees where  Employees.Group_id = " + SqlNumber(Search_CRI1.Group_ID) + ")", Cri, True)
            AddTo("[Emp_Trans].Emp_ID in (select Employees.Emp_Id from Employees where  Employees.Group_id = " + SqlNumber(Search_CRI1.Group_ID) + ")", Cri2, True)
        End If

        If Search_CRI1.Ch_EmpId And Not IsEmpty(Search_CRI1.EmpId_From) Then
            AddTo(" Emp_Days.Emp_id Between " + SqlNumber(Search_CRI1.EmpId_From) + " And " + SqlNumber(Search_CRI1.EmpId_To), Cri, True)
            AddTo(" Emp_Trans.Emp_id Between " + SqlNumber(Search_CRI1.EmpId_From) + " And " + SqlNumber(Search_CRI1.EmpId_To), Cri2, True)
        End If

        If Search_CRI1.Ch_nationalID And Not IsEmpty(Search_CRI1.national_ID) Then
            AddTo("[Emp_days].Emp_ID in (select Employees.Emp_Id from Employees where  Employees.National_id = " + SqlNumber(Search_CRI1.national_ID) + ")", Cri, True)
            AddTo("[Emp_Trans].Emp_ID in (select Employees.Emp_Id from Employees where  Employees.National_id = " + SqlNumber(Search_CRI1.national_ID) + ")", Cri2, True)
        End If

    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Cri As String = ""
        Dim Cri_trans As String = ""
        Dim Cri_Trans2 As String = ""
        Dim UpdateText As String = ""

        If IsEmpty(Date_From_TO1.DateFrom) Or IsEmpty(Date_From_TO1.DateTo) Then
            Label7.Text = BiMsg("تاريخ الفترة خطأ", "Wrong date")
            Return
        End If

        ' The duration is the value the update writes, so both its check box and its value are
        ' required.
        If Not Search_CRI1.Ch_dur_ID Or IsEmpty(Search_CRI1.Duration_Id) Then
            Label7.Text = BiMsg("لابد من اختيار الدوام", "Duration must be selected")
            Return
        End If


        BuildCriteria(Cri, Cri_trans, Cri_Trans2)

        UpdateText = " Update [Emp_days]  Set " & Cri & " where " & Cri_trans

        T11_AdoDB.Excute_SQL(Nothing, UpdateText)

        UpdateText = " Update [Emp_Trans]  Set " & Cri & " where " & Cri_Trans2
        T11_AdoDB.Excute_SQL(Nothing, UpdateText)

        Label7.Text = BiMsg("تم التحديث", "Update completed")
    End Sub
End Class
