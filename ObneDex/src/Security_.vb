Imports System.Management
Imports System.Data.SqlClient
''' <summary>
''' Keeps the list of program screens with their permission flags, loads a user's rights from
''' secUsers and secUsersList, checks user and employee logins, and reads and writes the Settings
''' table into SetupData; ScreenSec, filled by initScreenNames, is the default permission list from
''' which every user's own list is built.
''' </summary>
Public Class Security_
    Inherits GenTypes

    ''' <summary>
    ''' Set through OpenRecordSet_ in ReadOptions and SaveSetupData, then used by SaveSetting to
    ''' write tblSetting back, so one of those two methods must run before any SaveSetting or
    ''' ReadSetting call.
    ''' </summary>
    Private adapterSett As SqlDataAdapter
    ''' <summary>
    ''' Shared with OpenRecordSet_ and Excute_SQL calls; ResetUserFormSecurity and
    ''' UserFormSecurityUpdate close it when they finish.
    ''' </summary>
    Private dbconn As SqlConnection
    Private tblname As String = "tblAppsett"
    ''' <summary>
    ''' Cached copy of the whole Settings table; ReadSetting and SaveSetting search it by
    ''' Setting_name, and it stays Nothing until ReadOptions or SaveSetupData loads it.
    ''' </summary>
    Private tblSetting As System.Data.DataTable
    Public secEmp_ As TSecEmp ' logged in employee
    Private secUser_ As TzSecUserInfo ' logged in user
    ''' <summary>
    ''' Filled by the Integer constructor; CanUserDoOperation reads its ScreenSec to answer
    ''' permission checks.
    ''' </summary>
    Public UserData As TzSecUserInfo
    ''' <summary>
    ''' Set by Login_User and Login_Employee to the result of the latest login attempt, whether it
    ''' passed or failed.
    ''' </summary>
    Public IsLogIn As Boolean = False
    ''' <summary>
    ''' Builds only the screen list; UserData keeps its default value until GetUserInfo fills it.
    ''' </summary>
    Public Sub New()
        initScreenNames()
    End Sub
    ''' <summary>
    ''' initScreenNames must run first, because GetUserInfo copies ScreenSec into UserData.ScreenSec
    ''' before it applies the user's stored rights.
    ''' </summary>
    Public Sub New(ByVal PUserID As Integer)
        initScreenNames()
        GetUserInfo(PUserID, UserData)
    End Sub
  
    ''' <summary>
    ''' dest is ByRef so the seven assignments land in the array element the caller passes, not in a
    ''' copy.
    ''' </summary>
    Public Sub CopySecUsersFormPreviliges(ByVal orgin As TzSecUsersFormPreviliges, ByRef dest As TzSecUsersFormPreviliges)
        dest.ScreenKey = orgin.ScreenKey
        dest.ScreenNameA = orgin.ScreenNameA
        dest.ScreenNameE = orgin.ScreenNameE
        dest.CanOperate = orgin.CanOperate
        dest.CanAdd = orgin.CanAdd
        dest.CanEdit = orgin.CanEdit
        dest.CanDel = orgin.CanDel
    End Sub
    ''' <summary>
    ''' Rebuilds orgin with upper bound leng, so it ends with leng + 1 elements, and keeps the old
    ''' entries. leng must be at least orgin.Length - 1, or the first loop indexes past dest.
    ''' Example: 3 entries and leng 3 give 4 slots, with index 3 left at its default.
    ''' </summary>
    Public Sub RedimSecUsersFormPreviliges(ByRef orgin As TzSecUsersFormPreviliges(), ByVal leng As Integer)
        Dim dest(leng) As TzSecUsersFormPreviliges
        For i As Integer = 0 To orgin.Length - 1
            CopySecUsersFormPreviliges(orgin(i), dest(i))
        Next
        ' ReDim without Preserve clears the array, which is why the entries were copied into dest
        ' first.
        ReDim orgin(leng)
        For i As Integer = 0 To dest.Length - 1
            CopySecUsersFormPreviliges(dest(i), orgin(i))
        Next
        ' Cuts the scratch array down to one element once its contents are back in orgin.
        ReDim dest(0)
    End Sub
    ''' <summary>
    ''' Appends one screen at index Count, the old element count, with all four rights True, so a
    ''' screen a user has no stored row for stays fully allowed.
    ''' </summary>
    Public Sub AddToScreenList(ByVal Key As String, ByVal ScrNameE As String, ByVal ScrNameA As String)
        Dim Iorgin As Integer = ScreenSec.Count
        ' On an empty array ReDim(0) makes the single slot 0. Otherwise the array grows to upper
        ' bound Iorgin. Example: with 2 entries, Iorgin is 2, the array grows to 3 slots and the
        ' new screen goes into slot 2.
        If ScreenSec.Count = 0 Then
            ReDim ScreenSec(0)
        Else
            RedimSecUsersFormPreviliges(ScreenSec, Iorgin)
        End If
        ScreenSec(Iorgin).ScreenKey = Key
        ScreenSec(Iorgin).ScreenNameE = ScrNameE
        ScreenSec(Iorgin).ScreenNameA = ScrNameA
        ScreenSec(Iorgin).CanAdd = True
        ScreenSec(Iorgin).CanDel = True
        ScreenSec(Iorgin).CanEdit = True
        ScreenSec(Iorgin).CanOperate = True
    End Sub
  
    ''' <summary>
    ''' Rebuilds the list from scratch on every call. The order of the calls below fixes each
    ''' screen's index, which GetUserInfo copies and ResetUserFormSecurity follows when it inserts
    ''' rows.
    ''' </summary>
    Public Sub initScreenNames()
        ' An upper bound of -1 gives an empty array, so the first AddToScreenList call takes its
        ' Count = 0 branch instead of appending to an older list.
        ReDim ScreenSec(-1)
        ' Keys must stay unique: GetFormIndex returns the first case-insensitive match and
        ' CanUserDoOperation the first exact match, so a repeated key would hide the later entry.
        AddToScreenList("EmptyDbTrans", "Empty Database Transactions", "تفريغ حركات قاعدة البيانات")
        AddToScreenList("KillUncompleted", "Cancel uncomplete", "الغاء الحركات غير مكتملة")
        AddToScreenList("Group_Sec", "Group and useres Security", "المجموعات والمستخدمين")
        ' Report screens start here; the key is what secUsersList.Sec_name stores, and the two
        ' texts are what GetFormName returns for each interface language.
        AddToScreenList("Rep_Generic", "Generic Report", " تقرير عام ")
        AddToScreenList("Rep400", "Departments tree Report", "الأقسام والإدارات")
        AddToScreenList("Rep411", "Official holidays list Report", "قائمة العطلات الرسمية")
        AddToScreenList("Rep401", "Schedules Report", "أوقات الدوام")
        AddToScreenList("Rep402", "Employee List Report", "قوائم الموظفين")
        AddToScreenList("Rep420", "Employee Vacations Report", "تقريرأجازات الموظفين")
        AddToScreenList("Rep413", "Complete Transaction Report", "تقرير الحركات المكتملة")
        AddToScreenList("Rep403", "Broken transactions", "الحركات الغير مكتملة")
        AddToScreenList("Rep426", "Permissions Report", "تقرير إذونات الموظفين")
        AddToScreenList("Rep424", "InCorrect Transaction Report", "تقرير الحركات الغير صحيحة")
        AddToScreenList("Rep417", "Daily absent", "تقرير الغياب اليومي")
        AddToScreenList("Rep418", "Daily start day Late  Report", "تقرير التأخيرعن بداية الدوام اليومي")
        AddToScreenList("RepAbsence", "Absent in a period report", "الغياب خلال فترة")
        AddToScreenList("Rep405", "Late in period report", " التأخير عن الدوام فى فترة")
        AddToScreenList("Rep406", "Overtime - report", "ساعات العمل الإضافي")
        AddToScreenList("Rep407", "Work in holidays", "العمل في أيام الأجازات")
        AddToScreenList("Rep408", "Employees inside/outside the firm", "الموظفون المتواجدون داخل أو خارج المنشأة")
        AddToScreenList("Rep_Time_summary", "Time report - Summary", "تقرير الحضور والإنصراف - إجمالي")
        AddToScreenList("Rep_Time_Details", "Time report - Detailed", "تقرير الحضور والإنصراف - تفصيلي")
        AddToScreenList("Rep_Time_Summary_Details", "Time Sumary - Detailed", "تقرير الحضور والإنصراف اجمالى - تفصيلي")
        AddToScreenList("Rep_Day_Status", "Day Status", "حالة اليوم")
        AddToScreenList("Rep_Day_shifts", "Day shifts", "الفترات اليوم")
        AddToScreenList("Rep_Salary_summary", "Salary report- Summary", "تقريرالرواتب إجمالي")
        AddToScreenList("Rep_Control_system", "System control", "التحكم في الدخول و الخروج")
        AddToScreenList("Rep414", "Employee summary", "ملخص الحضور والانصراف")
        AddToScreenList("Rep423", "Export Transactions Report", "تقرير تصدير حركات الموظفين")
       
        ' Setup and master-list screens.
        AddToScreenList("Options_Edit", "Program options", "خيارات تشغيل البرنامج")
        AddToScreenList("Setup_Clock", "Clock Settings", "إعدادات الساعات")
        AddToScreenList("Setup_list_Form", "Setup_list_Form", "اعداد قوائم البرنامج ")
        AddToScreenList("Dep_Tree", "Departments tree", "قوائم الأقسام والإدارات")
        AddToScreenList("Vac_List", "Official holidays list", "قائمة العطلات الرسمية")
        AddToScreenList("Emp_Vac_List", "Emp. Vacations", "اجازات الموظفين")
        AddToScreenList("Dur_Groups", "Duration Groups", "مجموعات أوقات الدوام")
        AddToScreenList("Dur_Details", "Setup Durations", "إعداد مواعيد العمل")
        AddToScreenList("List_Nationals", "Nationals List", "الجنسيات")
       
        ' Data entry, transaction and clock-operation screens.
        AddToScreenList("Emp_List", "Employees List", "قوائم الموظفين")
        AddToScreenList("Groups_List", "Employee Groups", "مجموعات الموظفين")
        AddToScreenList("Trans_List", "Browse Transactions", "استعراض بيانات آلة الحضور والإنصراف")
        AddToScreenList("Trans_Edit", "Time Attendance record", "سجل حركة حضور وانصراف")
        AddToScreenList("Trans_List_2", "Uncomplete transactions", "الحركات الغير مكتملة")
        AddToScreenList("Time_List", "Browse Employees Durations", "استعراض دوام الموظفين")
        AddToScreenList("Dur_Change", "Change schedule for group", "تغيير دوام مجموعة من الموظفين")
        AddToScreenList("Trans_Add", "Add transactions for employee", "إضافة حركات لموظف")
        AddToScreenList("Add_Permissions", "Add transactions for employee", "إضافة حركات لموظف")
        AddToScreenList("Delete_Photos", "DeletePhotos", "إلغاء الصور")
        AddToScreenList("Mail_Sender", "Mail Sender", "مرسل الرسائل")
        AddToScreenList("Emp_No_Dur", "Employees with no duration specified", "الموظفين بدون مواعيد")
        AddToScreenList("TransCancel", "Cancel transactions posting", "إلغاء ترحيل الحركات")
        AddToScreenList("Correct_Shift", "Change Previous Shifts Data ", "تغيير فترات العمل للبيانات القديمة")
        AddToScreenList("Send_Config", "Clocks Programming", "برمجة الساعات")
        AddToScreenList("Init_settings", "Initialize Data ", "حذف بيانات ")
        AddToScreenList("General_Trans_Read", "General Clock read", "قراءة عامة للآلات")
        AddToScreenList("Trans_Post", "Post duration transactions", "ترحيل سجلات الحضور والإنصراف")
        AddToScreenList("Permissions_List", "Permissions List", "الاذونات")
        AddToScreenList("ACTrans_List", "Browse Access Control Transactions", "حركات ساعات التحكم فى الدخول والخروج")
        AddToScreenList("AccessControl", "Access Control ", "ساعات التحكم فى الدخول والخروج")
        AddToScreenList("Full_Auto_Pull", "Autopoll in progress", "جاري السحب التلقائي للحركات")
        AddToScreenList("Emp_Training", "Emp. Training", "تدريب الموظفين")
        AddToScreenList("Emp_BuzTrip", "Emp. Business Trips", "رحلات عمل الموظفين")
    End Sub
   
    ''' <summary>
    ''' Output goes through ByRef pFeatures as the decrypted comma list of the six main rights, in
    ''' the order GetUserPremRecValues reads them.
    ''' </summary>
    Public Sub GetUserMainPerm(ByVal pUser_Id As Integer, ByRef pFeatures As String)
        pFeatures = DecryptStr(Asstring(DLookup("secUsers", "wFeatures", "(User_ID = " + IntToStr(pUser_Id) + ")")))
    End Sub
    ''' <summary>
    ''' Fills only User_id, User_name and the six main rights; unlike the Sub overload it does not
    ''' build ScreenSec. When no row is found, Exit Function returns the default value of
    ''' TzSecUserInfo.
    ''' </summary>
    Public Function GetUserInfo(ByVal pUserID As Integer) As TzSecUserInfo
        Dim R As New TzSecUserInfo

        Dim rsTemp As DataTable
        Dim tempRow As DataRow
        rsTemp = OpenRecordSet("Select * From secUsers Where User_Id = " & IntToStr(pUserID))
        If rsTemp Is Nothing OrElse rsTemp.Rows.Count <= 0 Then
            Exit Function
        End If
        tempRow = rsTemp.Rows(0)
        R.User_id = tempRow("User_id")
        R.User_name = tempRow("User_name")
        ' Features is decrypted before parsing, because wFeatures is stored encrypted.
        GetUserPremRecValues(DecryptStr(Asstring(tempRow("wFeatures"))), R)
        Return R
    End Function
    ''' <summary>
    ''' Builds R in two steps: first a copy of the default screen list, then the stored values from
    ''' secUsers and the per-screen rows of secUsersList. R.ScreenSec is copied even when no
    ''' secUsers row exists, so an unknown ID leaves every screen right True.
    ''' </summary>
    Public Sub GetUserInfo(ByVal pUserID As Integer, ByRef R As TzSecUserInfo)
        Dim rsTemp As DataTable
        Dim tempRow As DataRow
        Dim I As Integer
        rsTemp = OpenRecordSet("Select * From secUsers Where User_Id = " & IntToStr(pUserID))

        ' The upper bound is Count, so R.ScreenSec gets one more slot than ScreenSec. The loop
        ' fills the first Length slots and the last one keeps default values.
        ReDim R.ScreenSec(ScreenSec.Count)
        For I = 0 To ScreenSec.Length - 1
            CopySecUsersFormPreviliges(ScreenSec(I), R.ScreenSec(I))
        Next
        ' Everything from here on, including the per-screen rows, runs only when the user row
        ' exists.
        If Not rsTemp Is Nothing AndAlso rsTemp.Rows.Count > 0 Then
            tempRow = rsTemp.Rows(0)
            R.User_id = AsIntegerF(tempRow("User_id"))
            R.User_name = AsstringF(tempRow("User_name"))
            ' The decrypted text is kept on R.Features and also parsed into the six main flags
            ' below.
            R.Features = DecryptStr(Asstring(tempRow("WFeatures")))

            R.Expired = AsBooleanF(tempRow("Expired"))
            R.Expire_date = AsIntegerF(tempRow("Expire_date"))
            R.Expires = AsBooleanF(tempRow("Expires"))
            GetUserPremRecValues(R.Features, R)
            ' Disposed here because rsTemp is reused for the secUsersList query.
            rsTemp.Dispose()

            ' Get the users form previliges
            rsTemp = OpenRecordSet("Select * From [secUsersList] Where [User_id] = " & IntToStr(R.User_id))
            ' Screens with no stored row keep the defaults copied above, all True.
            If Not rsTemp Is Nothing AndAlso rsTemp.Rows.Count > 0 Then
                For Each tempRow In rsTemp.Rows
                    ' Rows whose Sec_name matches no known screen return -1 and are skipped, so
                    ' stored rows for removed screens are ignored.
                    I = GetFormIndex(R, AsstringF(tempRow("Sec_name")))
                    If Not I = -1 Then
                        Dim Temp As String = ""
                        Temp = DecryptStr(AsstringF(tempRow("wFeatures")))
                        ' First char means Operator - the 2 char mean Add the third one mean Edit and the last one means delete
                        R.ScreenSec(I).ScreenKey = tempRow("Sec_name")
                        ' The four GetToken calls on the same Temp read the fields in the order
                        ' the comment above gives, so they must stay in this order. Any value
                        ' other than "0", even an empty one, grants the right.
                        R.ScreenSec(I).CanOperate = (GetToken(Temp, ",") <> "0")
                        R.ScreenSec(I).CanAdd = (GetToken(Temp, ",") <> "0")
                        R.ScreenSec(I).CanEdit = (GetToken(Temp, ",") <> "0")
                        R.ScreenSec(I).CanDel = (GetToken(Temp, ",") <> "0")
                    End If
                Next
                rsTemp.Dispose()
            End If
        End If
    End Sub
   
    ''' <summary>
    ''' Only rows with Parent_Id &gt; 0 can log in, and only the first row with the user name is
    ''' checked. puserID is set from that row even when the password differs, so it is 0 only when
    ''' no row was found.
    ''' </summary>
    Public Function IsAccountValid(ByVal pUserName As String, ByVal pPassword As String, ByRef puserID As Integer) As Boolean
        Dim rsTemp As DataTable
        Dim tempRow As DataRow
        Dim Validate As String
        puserID = 0
        rsTemp = OpenRecordSet("Select * From secUsers Where ( User_name = " + QuotedStr(pUserName) + ") and (Parent_Id>0)")
        If rsTemp Is Nothing Then
            Return False
        End If
        If rsTemp.Rows.Count = 0 Then
            Return False
        End If

        ' Create the validation string.
        tempRow = rsTemp.Rows(0)
        ' The stored password is decrypted and compared to the plain text passed in; the result
        ' goes through the String Validate and back to Boolean on return.
        Validate = (DecryptStr((tempRow("User_pass"))) = pPassword)
        puserID = AsIntegerF(tempRow("User_id"))
        rsTemp.Dispose()
        Return Validate
    End Function
   
    ''' <summary>
    ''' Writes a log entry for every attempt. Success is logged under the ID looked up again by
    ''' name, failure under user 0.
    ''' </summary>
    Public Function Login_User(ByVal PUserName As String, ByVal pPassword As String, ByRef puserID As Integer) As Boolean
        Dim TLogin_User As Boolean = IsAccountValid(PUserName, pPassword, puserID)
        If TLogin_User Then
            UpdateLogUserActivity(AsIntegerF(DLookup("[secUsers]", "[User_id]", "[User_name]= " + QuotedStr(PUserName))), Log_in_user, "Log in  success of User Name :" + PUserName)
        Else
            UpdateLogUserActivity(0, Log_in_user, "Log in Failed of User Name :" + PUserName)
        End If
        IsLogIn = TLogin_User
        Return TLogin_User
    End Function
    ''' <summary>
    ''' True when no user with a different ID already has the name. Example: user 5 named "ali"
    ''' checking "ali" for ID 5 gives a count of 0, so True; a new user with ID 0 asking for "ali"
    ''' gives 1, so False.
    ''' </summary>
    Public Function IsUserNameValid(ByVal pUser_Id As Integer, ByVal pUserName As String) As Boolean
        If DCount("secUsers", "(User_ID<>" + IntToStr(pUser_Id) + " )and ( User_name = " + QuotedStr(pUserName) + ")") > 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Both inputs arrive encrypted and are decrypted first. The ByRef manager outputs are set only
    ''' after the password matches, each in its own Try, so a missing or bad column leaves that
    ''' output as the caller passed it. Any error in the outer block makes the login fail.
    ''' </summary>
    Public Function Login_Employee(ByVal pEmpId As String, ByVal pPassword As String, ByRef ISManager As Boolean, ByRef ManagedGroupID As Integer, ByRef Manage_Dept_ID As Double, ByRef DeprCri As String) As Boolean
        Dim rsTemp As System.Data.DataTable
        Dim tempRow As DataRow
        Dim Validate As String = False
        Dim EmpIdF As String
        Dim passWordf As String
        Try
            EmpIdF = DecryptStr(pEmpId)
            passWordf = DecryptStr(pPassword)
            ' If the query returns Nothing, the next line throws and the outer Catch turns that
            ' into a failed login.
            rsTemp = OpenRecordSet("Select * From Employees Where ( [Emp_id] = " + QuotedStr(EmpIdF) + ")")

            ' When no employee matches, nothing is logged, since both log calls sit in the Else
            ' branch.
            If rsTemp.Rows.Count = 0 Then
                Validate = False
            Else
                tempRow = rsTemp.Rows(0)
                ' Employee passwords are compared against the decrypted input, not decrypted from
                ' the table as user passwords are.
                Validate = (tempRow("Password") = passWordf)
                If Validate Then
                    Try
                        ' A right password is not enough: AllowLogin must convert to a non-zero
                        ' integer, and a conversion error also denies the login.
                        If tempRow("AllowLogin") Is Nothing Or Not (AsIntegerF(tempRow("AllowLogin")) <> 0) Then
                            Validate = False
                        End If
                    Catch
                        Validate = False
                    End Try
                    Try
                        ISManager = AsBooleanF(tempRow("IsManager"))
                    Catch

                    End Try
                    Try
                        ManagedGroupID = AsIntegerF(tempRow("Manage_Group_ID"))
                    Catch
                    End Try
                    Try
                        Manage_Dept_ID = AscurrencyF(tempRow("Manage_Dept_ID"))
                        ' DeprCri lists the managed department together with all of its
                        ' descendants, built by GetFirmFullchildCRI.
                        DeprCri = GetFirmFullchildCRI(AscurrencyF(tempRow("Manage_Dept_ID")))
                    Catch
                    End Try
                End If
                rsTemp.Dispose()
                ' Success is logged under the ID that EmpUsers gives for the employee ID, failure
                ' under 0.
                If Validate Then
                    UpdateLogUserActivity(AscurrencyF(DLookup("[EmpUsers]", "[Emp_id]", "[Emp_Name]= " + QuotedStr(EmpIdF))), Log_in_user, "Log in  success of Emp  ID :" + EmpIdF)
                Else
                    UpdateLogUserActivity(0, Log_in_user, "Log in Failed of Emp ID :" + EmpIdF)
                End If
            End If
        Catch
            Validate = False
        End Try
        IsLogIn = Validate
        Return Validate
    End Function

    ''' <summary>
    ''' Writes one wFeatures value to every user whose parent_Id is pParent_Id. An empty or "0"
    ''' pFeatures is replaced by the parent's own rights, re-encrypted. Any other value is written
    ''' as given, so it must already be encrypted. Returns False and logs the message if the update
    ''' throws.
    ''' </summary>
    Public Function OverrideChildrenPremissions(ByVal pParent_Id As Integer, ByVal pFeatures As String) As Boolean
        Dim RetVar As Boolean = False
        Dim anException As Exception
        Dim dbconn As SqlConnection = Nothing
        Try
            If pFeatures = "" OrElse pFeatures = "0" Then
                GetUserMainPerm(pParent_Id, pFeatures)
                pFeatures = EncryptStr(pFeatures)
            End If
            ' Single quotes are doubled so the encrypted text stays one SQL string literal.
            Excute_SQL(dbconn, "update [secUsers] set [wFeatures]='" & Replace(pFeatures, "'", "''") & "' where parent_Id=" & IntToStr(pParent_Id) & "  ")
            RetVar = True
        Catch anException
            AddToLog(anException.Message, 0)
        End Try
        Return RetVar
    End Function 'OverrideChildrenPremissions

    ''' <summary>
    ''' Recursively builds a comma list of Firm_id and all of its descendants, each child's subtree
    ''' following it in depth-first order. Example: firm 1 with children 2 and 3, where 2 has child
    ''' 4, gives "1,2,4,3". The Parent_id links must form a tree for the recursion to end.
    ''' </summary>
    Public Function GetFirmFullchildCRI(ByVal Firm_id As Double) As String
        Dim rsTemp As DataTable
        Dim CRITemp As String
        Dim ChildCRI As String
        Dim Tcount As Integer
        Dim Retstr As String = ""
        Try
            rsTemp = OpenRecordSet("Select * From Firms where  [Parent_id] = " + CurrToStr(Firm_id))
            If rsTemp Is Nothing Then
                Return Retstr
            End If

            Tcount = 0
            ' A firm with no children returns just its own ID.
            CRITemp = CurrToStr(Firm_id)
            For Each tempRow As DataRow In rsTemp.Rows
                ChildCRI = GetFirmFullchildCRI(AscurrencyF(tempRow("Firm_id")))
                ' A child whose query failed returns "", which is skipped, so one bad branch drops
                ' only that subtree.
                If Not (ChildCRI = "") Then
                    CRITemp = CRITemp + "," + ChildCRI
                End If
            Next
            rsTemp.Dispose()
            Return CRITemp
        Catch
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Finds the row by Setting_name alone. New rows get Dept_ID and User_ID 0 and an ID from
    ''' GetNextID, so each name maps to one row shared by all users. Every call writes to the
    ''' database at once through adapterSett.
    ''' </summary>
    Public Sub SaveSetting(ByVal Setting_id As Integer, ByVal SettingName As String, ByVal Value As Object, Optional ByVal User_id As Integer = 0, Optional ByVal DeptID As Integer = 0)
        Dim rowsAr As DataRow() = Nothing
        Dim tempRow As DataRow = Nothing
        Dim NewRow As DataRow
        If tblSetting.Rows.Count > 0 Then
            ' DataTable.Select follows the table's CaseSensitive property, which is False by
            ' default, so names differing only in case find the same row.
            rowsAr = tblSetting.Select("Setting_name='" + SettingName + "'")
            If rowsAr.Length > 0 Then
                tempRow = rowsAr(0)
            Else
                tempRow = Nothing
            End If
        End If
        ' Also reached when the table is empty, because tempRow is then never assigned.
        If tempRow Is Nothing Then
            NewRow = tblSetting.NewRow()
            NewRow("Setting_value") = Value
            NewRow("Setting_name") = SettingName
            ' The ID comes from GetNextID on Settings rather than from the Setting_id argument.
            NewRow("Setting_id") = GetNextID("Settings", "Setting_id", "")
            NewRow("Dept_ID") = 0
            NewRow("User_ID") = 0
            tblSetting.Rows.Add(NewRow)
            adapterSett.Update(tblSetting)
        Else
            ' Writing the name again stores the spelling of this call, even when the match ignored
            ' case.
            tempRow("Setting_value") = Value
            tempRow("Setting_name") = SettingName
            adapterSett.Update(tblSetting)
        End If
    End Sub

    ''' <summary>
    ''' Returns the stored Setting_value as text when the name exists. Otherwise it saves PDefault
    ''' as a new row and returns the default. Callers rely on Visual Basic's implicit conversion
    ''' when they assign the result to typed SetupData fields.
    ''' </summary>
    Public Function ReadSetting(ByVal Setting_id As Integer, ByVal SettingName As String, ByVal PDefault As Object, Optional ByVal User_id As Integer = 0, Optional ByVal DeptID As Integer = 0) As Object
        Dim Sdefault As String = ""
        ' Converts the default to text, so 5 becomes "5" and False becomes "False".
        Sdefault = PDefault
        Dim rowsAr As DataRow() = Nothing
        Dim ret As String

        ' When the table has no rows, rowsAr stays Nothing, and the second check below keeps it
        ' from being read.
        If tblSetting.Rows.Count > 0 Then
            rowsAr = tblSetting.Select("Setting_name='" + SettingName + "'")
        End If
        If tblSetting.Rows.Count > 0 Then
            If rowsAr.Length > 0 Then
                ret = rowsAr(0)("Setting_value").ToString
                Return ret
            Else
                ' A missing name is seeded with its default, so ReadOptions fills an empty
                ' Settings table on its first run.
                SaveSetting(Setting_id, SettingName, PDefault)
            End If
        Else
            SaveSetting(Setting_id, SettingName, PDefault)
        End If
        ' A missing setting therefore comes back as the text form of its default. Only when that
        ' text is empty is PDefault itself returned.
        If Sdefault = "" Then
            Return PDefault
        Else
            Return Sdefault
        End If
    End Function

    ''' <summary>
    ''' Loads the whole Settings table before any ReadSetting call, which relies on tblSetting and
    ''' adapterSett. Since lookup is by name only, the numeric IDs and the user and department
    ''' arguments below do not pick different rows.
    ''' </summary>
    Public Sub ReadOptions(ByVal User_id As Integer, Optional ByVal DeptID As Integer = 0)
        tblSetting = OpenRecordSet_("Select * From Settings ", adapterSett, dbconn, tblname).Tables(0)
        SetupData.FirmInfo_Name = ReadSetting(100, "FirmInfo_Name", "اسم الشركة")
        SetupData.FirmInfo_Address = ReadSetting(101, "FirmInfo_Address", "عنوان الشركة")
        SetupData.FirmInfo_Phone = ReadSetting(102, "FirmInfo_Phone", "تليفون الشركة")
        SetupData.FirmInfo_Fax = ReadSetting(103, "FirmInfo_Fax", "فاكس الشركة")
        SetupData.DepartmantName = ReadSetting(105, "DepartmantName", "القسم", User_id, DeptID)
        SetupData.FooterText = ReadSetting(108, "FooterText", "footer", User_id)
        SetupData.BadgeDigits = ReadSetting(109, "BadgeDigits", 5, User_id)
        SetupData.LeaveEarly = ReadSetting(110, "LeaveEarly", False, User_id)
        SetupData.IgnoreTransbef = ReadSetting(111, "IgnoreTransbef", False, User_id)
        SetupData.IgnoreTransbefTime = ReadSetting(112, "IgnoreTransbefTime", "", User_id)
        SetupData.BadgeOffset = ReadSetting(113, "BadgeOffset", 0, User_id)
        SetupData.MaxBadgeDigits = ReadSetting(114, "MaxBadgeDigits", 5, User_id)
        SetupData.AlphaNumericBabge = ReadSetting(115, "AlphaNumericBabge", False, User_id)
        SetupData.BadgeSeq = ReadSetting(116, "BadgeSeq", 0, User_id)
        SetupData.BadgeSeqStart = ReadSetting(117, "BadgeSeqStart", "1", User_id)
        SetupData.DateFormat = ReadSetting(118, "DateFormat", "dd/mm/yyyy", User_id)
        SetupData.DateSeparator = ReadSetting(119, "DateSeparator", "-", User_id)
        SetupData.TimeAM_PM = ReadSetting(120, "TimeAM_PM", False, User_id)
        SetupData.GRowCount = ReadSetting(121, "GRowCount", 31, User_id)
        SetupData.AutoPoll = ReadSetting(122, "AutoPoll", False, User_id)
        SetupData.AutPDays = ReadSetting(123, "AutPDays", "0000000", User_id)
        SetupData.AutoPExecT = ReadSetting(124, "AutoPExecT", "00:00", User_id)
        SetupData.AutoPExecM = ReadSetting(125, "AutoPExecM", 15, User_id)
        SetupData.AutoPollLastDate = ReadSetting(126, "AutoPollLastDate", 0, User_id)
        SetupData.SecondTransCheckOut = ReadSetting(127, "SecondTransCheckOut", 0, 0)
        SetupData.KeepTransFile = ReadSetting(128, "KeepTransFile", True, User_id)
        SetupData.OverTimeUnit = ReadSetting(129, "OverTimeUnit", 30, User_id)
        SetupData.OverTimeScale = ReadSetting(130, "OverTimeScale", 1, User_id)
        SetupData.HOverTimeScale = ReadSetting(131, "HOverTimeScale", 1, User_id)
        SetupData.IgnoreEarlyTime = ReadSetting(132, "IgnoreEarlyTime", False, User_id)
        SetupData.ClockReset = ReadSetting(133, "ClockReset", False, User_id)
        SetupData.UseSerialAmano = ReadSetting(134, "UseSerialAmano", False, User_id)
        SetupData.UseBeginEndShifts = ReadSetting(135, "UseBeginEndShifts", False, User_id)
        SetupData.TimeGap = ReadSetting(136, "TimeGap", 5, User_id)
        SetupData.UseHijri = ReadSetting(137, "UseHijri", False, User_id)
        SetupData.AutoMailSendLastDate = ReadSetting(138, "AutoMailSendLastDate", 0, 0, 0)
        SetupData.AllowMailSender = ReadSetting(139, "AllowMailSender", 0, 0, 0)

        ' The mail and clock entries are keyed by dotted names such as "Mail.Host"; SaveSetupData
        ' must use the same names to write back to the same rows.
        SetupData.Mail.SenderAdress = ReadSetting(140, "Mail.SenderAdress", 0, 0, 0)
        SetupData.Mail.SenderPassword = ReadSetting(141, "Mail.SenderPassword", 0, 0, 0)
        SetupData.Mail.Host = ReadSetting(142, "Mail.Host", "smtp.gmail.com")
        SetupData.Mail.Port = ReadSetting(143, "Mail.Port", 587)
        SetupData.Mail.AbsenceDay = ReadSetting(144, "Mail.AbsenceDay", 3)
        SetupData.Mail.BCC = ReadSetting(145, "Mail.BCC", "")
        SetupData.Mail.CC = ReadSetting(146, "Mail.CC", "")
        SetupData.Mail.Automatic = ReadSetting(147, "Mail.Automatic", False)
        SetupData.Mail.sendTime = ReadSetting(148, "Mail.sendTime", "00:00", User_id)
        SetupData.Mail.SendAutoToManager = ReadSetting(149, "Mail.SendAutoToManager", False, 0, 0)
        SetupData.Mail.DayNumber = ReadSetting(150, "Mail.DayNumber", 1, 0, 0)
        SetupData.Mail.SendPrevMonthReport = ReadSetting(151, "Mail.SendPrevMonthReport", True, 0, 0)
        SetupData.Mail.IsSentEmail = ReadSetting(152, "Mail.IsSentEmail", False, 0, 0)

        SetupData.Clock1.CommPort = ReadSetting(153, "Clock1.CommPort", 1, User_id)
        SetupData.Clock1.BaudRate = ReadSetting(154, "Clock1.BaudRate", 1200, User_id)
        SetupData.Clock1.Terminal = ReadSetting(155, "Clock1.Terminal", "1", User_id)
        SetupData.Clock1.DialMode = ReadSetting(156, "Clock1.DialMode", 1, User_id)
        SetupData.Clock1.Phone = ReadSetting(157, "Clock1.Phone", "", User_id)
        SetupData.Clock1.ModemInitStr = ReadSetting(158, "Clock1.ModemInitStr", "", User_id)
        SetupData.Clock1.TimeOut = ReadSetting(159, "Clock1.TimeOut", 2, User_id)
        SetupData.Clock1.TcpAddress = ReadSetting(160, "Clock1.TcpAddress", "", User_id)
        SetupData.Clock1.TcpPort = ReadSetting(161, "Clock1.TcpPort", "1001", User_id)
        SetupData.Clock1.LinkType = ReadSetting(162, "Clock1.LinkType", 0, User_id)

        ' These calls all pass 1 as the ID, which has no effect because rows are found by name.
        SetupData.Clock2.Code_out = ReadSetting(1, "Clock2.Code_out", "0002", User_id, 0)
        SetupData.Clock3.Password = ReadSetting(1, "Clock3.Password", "", User_id, 0)
        SetupData.Clock4.CommPort = ReadSetting(1, "Clock4.CommPort", 1, User_id)
        SetupData.Clock4.BaudRate = ReadSetting(1, "Clock4.BaudRate", 115200, User_id)
        SetupData.Clock4.TcpAddress = ReadSetting(1, "Clock4.TcpAddress", "192.168.1.225", User_id)
        SetupData.Clock4.TcpPort = ReadSetting(1, "Clock4.TcpPort", "4370", User_id)
        SetupData.Clock4.UserName = ReadSetting(1, "Clock4.UserName", "Admin", User_id)
        SetupData.Clock4.Password = ReadSetting(1, "Clock4.Password", "", User_id)
        SetupData.Clock5.Code_out = ReadSetting(1, "Clock5.Code_out", "OUT", User_id)
 
        SetupData.LinkToPayroll = ReadSetting(172, "LinkToPayroll", False, User_id)
        SetupData.Trans_10_id = ReadSetting(173, "Trans_10_id", "", User_id)
        SetupData.Trans_11_id = ReadSetting(174, "Trans_11_id", "", User_id)
        SetupData.PayrollPath = ReadSetting(175, "PayrollPath", "", User_id)
        SetupData.ExcludeWeekEndFromEmpVac = ReadSetting(176, "ExcludeWeekEndFromEmpVac", False, User_id)
        SetupData.CalcAfterPermitionTime = ReadSetting(177, "CalcAfterPermitionTime", False, User_id)
        SetupData.HDiscINAM = ReadSetting(178, "HDiscINAM", 0, User_id)
        SetupData.HDiscINPM = ReadSetting(179, "HDiscINPM", 0, User_id)
        SetupData.HDiscOUTAM = ReadSetting(180, "HDiscOUTAM", 0, User_id)
        SetupData.HDiscOUTPM = ReadSetting(181, "HDiscOUTPM", 0, User_id)

    End Sub
    ''' <summary>
    ''' Reloads the table and then writes every SetupData field back by name. Each SaveSetting
    ''' commits on its own, so a failure partway leaves the earlier settings saved. The IDs passed
    ''' here differ from ReadOptions in places without effect, since only names are matched.
    ''' </summary>
    Public Sub SaveSetupData(ByVal User_id As Integer, ByVal DeptID As Integer)
        Try
            tblSetting = OpenRecordSet_("Select * From Settings ", adapterSett, dbconn, tblname).Tables(0)
            SaveSetting(100, "FirmInfo_Name", SetupData.FirmInfo_Name)
            SaveSetting(101, "FirmInfo_Address", SetupData.FirmInfo_Address)
            SaveSetting(102, "FirmInfo_Phone", SetupData.FirmInfo_Phone)
            SaveSetting(103, "FirmInfo_Fax", SetupData.FirmInfo_Fax)
            SaveSetting(105, "DepartmantName", SetupData.DepartmantName, User_id, DeptID)
            SaveSetting(108, "FooterText", SetupData.FooterText, User_id)
            SaveSetting(109, "BadgeDigits", SetupData.BadgeDigits, User_id)
            SaveSetting(110, "LeaveEarly", SetupData.LeaveEarly, User_id)
            SaveSetting(111, "IgnoreTransbef", SetupData.IgnoreTransbef, User_id)
            SaveSetting(112, "IgnoreTransbefTime", SetupData.IgnoreTransbefTime, User_id)
            SaveSetting(113, "BadgeOffset", SetupData.BadgeOffset, User_id)
            SaveSetting(114, "MaxBadgeDigits", SetupData.MaxBadgeDigits, User_id)
            SaveSetting(115, "AlphaNumericBabge", SetupData.AlphaNumericBabge, User_id)
            SaveSetting(116, "BadgeSeq", SetupData.BadgeSeq, User_id)
            SaveSetting(117, "BadgeSeqStart", SetupData.BadgeSeqStart, User_id)
            SaveSetting(118, "DateFormat", SetupData.DateFormat, User_id)
            SaveSetting(119, "DateSeparator", SetupData.DateSeparator, User_id)
            SaveSetting(120, "TimeAM_PM", SetupData.TimeAM_PM, User_id)
            SaveSetting(121, "GRowCount", SetupData.GRowCount, User_id)
            SaveSetting(122, "AutoPoll", SetupData.AutoPoll, User_id)
            SaveSetting(123, "AutPDays", SetupData.AutPDays, User_id)
            SaveSetting(124, "AutoPExecT", SetupData.AutoPExecT, User_id)
            SaveSetting(125, "AutoPExecM", SetupData.AutoPExecM, User_id)
            SaveSetting(126, "AutoPollLastDate", SetupData.AutoPollLastDate, User_id)
            SaveSetting(127, "SecondTransCheckOut", SetupData.SecondTransCheckOut, 0, 0)
            SaveSetting(128, "KeepTransFile", SetupData.KeepTransFile, User_id)
            SaveSetting(129, "OverTimeUnit", SetupData.OverTimeUnit, User_id)
            SaveSetting(130, "OverTimeScale", SetupData.OverTimeScale, User_id)
            SaveSetting(131, "HOverTimeScale", SetupData.HOverTimeScale, User_id)
            SaveSetting(132, "IgnoreEarlyTime", SetupData.IgnoreEarlyTime, User_id)
            SaveSetting(133, "ClockReset", SetupData.ClockReset, User_id)
            SaveSetting(134, "UseSerialAmano", SetupData.UseSerialAmano, User_id)
            SaveSetting(135, "UseBeginEndShifts", SetupData.UseBeginEndShifts, User_id)
            SaveSetting(136, "TimeGap", SetupData.TimeGap, User_id)
            SaveSetting(137, "UseHijri", SetupData.UseHijri, User_id)
            SaveSetting(138, "AutoMailSendLastDate", SetupData.AutoMailSendLastDate, 0, 0)
            SaveSetting(139, "AllowMailSender", SetupData.AllowMailSender, 0, 0)
            SaveSetting(140, "Mail.SenderAdress", SetupData.Mail.SenderAdress, 0, 0)
            SaveSetting(141, "Mail.SenderPassword", SetupData.Mail.SenderPassword, 0, 0)
            SaveSetting(142, "Mail.Host", SetupData.Mail.Host, 0, 0)
            SaveSetting(143, "Mail.Port", SetupData.Mail.Port, 0, 0)
            SaveSetting(144, "Mail.AbsenceDay", SetupData.Mail.AbsenceDay, 0, 0)
            SaveSetting(145, "Mail.BCC", SetupData.Mail.BCC, 0, 0)
            SaveSetting(146, "Mail.CC", SetupData.Mail.CC, 0, 0)
            SaveSetting(147, "Mail.Automatic", SetupData.Mail.Automatic, 0, 0)
            SaveSetting(148, "Mail.sendTime", SetupData.Mail.sendTime, 0, 0)
            SaveSetting(149, "Mail.SendAutoToManager", SetupData.Mail.SendAutoToManager, 0, 0)
            SaveSetting(150, "Mail.DayNumber", SetupData.Mail.DayNumber, 0, 0)
            SaveSetting(151, "Mail.SendPrevMonthReport", SetupData.Mail.SendPrevMonthReport, 0, 0)
            SaveSetting(152, "Mail.IsSentEmail", SetupData.Mail.IsSentEmail, 0, 0)

            SaveSetting(150, "Clock1.CommPort", SetupData.Clock1.CommPort, User_id, 0)
            SaveSetting(151, "Clock1.BaudRate", SetupData.Clock1.BaudRate, User_id, 0)
            SaveSetting(152, "Clock1.Terminal", SetupData.Clock1.Terminal, User_id, 0)
            SaveSetting(153, "Clock1.DialMode", SetupData.Clock1.DialMode, User_id, 0)
            SaveSetting(154, "Clock1.Phone", SetupData.Clock1.Phone, User_id, 0)
            SaveSetting(155, "Clock1.ModemInitStr", SetupData.Clock1.ModemInitStr, User_id, 0)
            SaveSetting(156, "Clock1.TimeOut", SetupData.Clock1.TimeOut, User_id, 0)
            SaveSetting(157, "Clock1.TcpAddress", SetupData.Clock1.TcpAddress, User_id, 0)
            SaveSetting(158, "Clock1.TcpPort", SetupData.Clock1.TcpPort, User_id, 0)
            SaveSetting(162, "Clock1.LinkType", SetupData.Clock1.LinkType, User_id, 0)
            SaveSetting(160, "Clock2.Code_out", SetupData.Clock2.Code_out, User_id, 0)
            SaveSetting(162, "Clock3.Password", SetupData.Clock3.Password, User_id, 0)
            SaveSetting(164, "Clock4.CommPort", SetupData.Clock4.CommPort, User_id, 0)
            SaveSetting(165, "Clock4.BaudRate", SetupData.Clock4.BaudRate, User_id, 0)
            SaveSetting(166, "Clock4.TcpAddress", SetupData.Clock4.TcpAddress, User_id, 0)
            SaveSetting(167, "Clock4.TcpPort", SetupData.Clock4.TcpPort, User_id, 0)
            SaveSetting(168, "Clock4.UserName", SetupData.Clock4.UserName, User_id, 0)
            SaveSetting(169, "Clock4.Password", SetupData.Clock4.Password, User_id, 0)
            SaveSetting(171, "Clock5.Code_out", SetupData.Clock5.Code_out, User_id, 0)
           
            SaveSetting(172, "LinkToPayroll", SetupData.LinkToPayroll, User_id, 0)
            SaveSetting(173, "Trans_10_id", SetupData.Trans_10_id, User_id, 0)
            SaveSetting(174, "Trans_11_id", SetupData.Trans_11_id, User_id, 0)
            SaveSetting(175, "PayrollPath", SetupData.PayrollPath, User_id, 0)
            SaveSetting(176, "ExcludeWeekEndFromEmpVac", SetupData.ExcludeWeekEndFromEmpVac, User_id, 0)
            SaveSetting(177, "CalcAfterPermitionTime", SetupData.CalcAfterPermitionTime, User_id, 0)
            SaveSetting(178, "HDiscINAM", SetupData.HDiscINAM, User_id, 0)
            SaveSetting(179, "HDiscINPM", SetupData.HDiscINPM, User_id, 0)
            SaveSetting(180, "HDiscOUTAM", SetupData.HDiscOUTAM, User_id, 0)
            SaveSetting(181, "HDiscOUTPM", SetupData.HDiscOUTPM, User_id, 0)

        Catch ex As Exception
            ' The error is logged and then rethrown unchanged, so callers still see the failure.
            AddToLog(ex.Message, 0)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Replaces whatever Days_Dur held with a new instance and gives each of its eight arrays upper
    ''' bound 4, so each has 5 slots.
    ''' </summary>
    Public Sub TDays_DurUse(ByRef Days_Dur As TDays_Dur)
        Days_Dur = New TDays_Dur
        ReDim Days_Dur.TStart(4)
        ReDim Days_Dur.TEnd(4)
        ReDim Days_Dur.TLate(4)
        ReDim Days_Dur.TEarly(4)
        ReDim Days_Dur.BeginIn(4)
        ReDim Days_Dur.EndIn(4)
        ReDim Days_Dur.BeginOut(4)
        ReDim Days_Dur.EndOut(4)
    End Sub

    ''' <summary>
    ''' Copies the same seven fields as CopySecUsersFormPreviliges, only in a different order, so
    ''' the result is the same.
    ''' </summary>
    Public Sub CopyScreen_List(ByVal orgin As TzSecUsersFormPreviliges, ByRef dest As TzSecUsersFormPreviliges)
        dest.ScreenKey = orgin.ScreenKey
        dest.ScreenNameA = orgin.ScreenNameA
        dest.ScreenNameE = orgin.ScreenNameE
        dest.CanAdd = orgin.CanAdd
        dest.CanDel = orgin.CanDel
        dest.CanEdit = orgin.CanEdit
        dest.CanOperate = orgin.CanOperate
    End Sub

    ''' <summary>
    ''' Like RedimSecUsersFormPreviliges, but Math.Min lets it shrink as well. Example: 10 entries
    ''' and leng 3 keep the first 4 entries in a 4-slot array.
    ''' </summary>
    Public Sub RedimScreen_List(ByRef orgin As TzSecUsersFormPreviliges(), ByVal leng As Integer)
        Dim dest(leng) As TzSecUsersFormPreviliges
        For i As Integer = 0 To Math.Min(orgin.Length, dest.Length) - 1
            CopyScreen_List(orgin(i), dest(i))
        Next

        ReDim orgin(leng)
        For i As Integer = 0 To dest.Length - 1
            CopyScreen_List(dest(i), orgin(i))
        Next

        ReDim dest(0)
    End Sub
    ''' <summary>
    ''' Searches the default list, not the user's. The loop does not stop at a match, so the last
    ''' entry with the key wins, and an unknown key returns "".
    ''' </summary>
    Public Function GetFormName(ByVal ScreenKey As String) As String
        Dim I As Integer
        Dim RetStr As String = ""
        For I = 0 To ScreenSec.Count - 1
            If ScreenSec(I).ScreenKey = ScreenKey Then
                ' IsArabic picks the Arabic or English screen name.
                If IsArabic() Then
                    RetStr = ScreenSec(I).ScreenNameA
                Else
                    RetStr = ScreenSec(I).ScreenNameE
                End If
            End If
        Next
        Return RetStr
    End Function

    ' Return the index of the screen key, or -1 if it is not found
    Public Function GetFormIndex(ByVal R As TzSecUserInfo, ByVal ScreenKey As String) As Integer
        Dim I As Integer
        Dim RetInt As Integer = -1
        For I = 0 To R.ScreenSec.Count - 1
            ' The stored key goes through AsstringF before ToUpper because the last slot that
            ' GetUserInfo allocates is never filled. The match ignores case.
            If AsstringF(R.ScreenSec(I).ScreenKey).ToUpper() = ScreenKey.ToUpper Then
                Return I
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Only a listed screen with one of the four known operations can return False. Example:
    ''' ("Rep400", "Print") returns False, but ("NoSuchScreen", "Open") returns True, since an
    ''' unknown screen leaves NotFound False.
    ''' </summary>
    Public Function CanUserDoOperation(ByVal FormName As String, ByVal Operation As String) As Boolean
        Dim I As Integer
        Dim NotFound As Boolean = False
        ' Returns False until UserData.ScreenSec has been filled, as the Integer constructor does.
        If UserData.ScreenSec Is Nothing Then
            Return False
        End If

        For I = 0 To UserData.ScreenSec.Count - 1
            If UserData.ScreenSec(I).ScreenKey = FormName Then
                ' Operation names are matched without regard to case: Open, Add, Edit or Delete.
                If Operation.ToUpper = "Open".ToUpper Then
                    Return UserData.ScreenSec(I).CanOperate
                ElseIf Operation.ToUpper = "Add".ToUpper Then
                    Return UserData.ScreenSec(I).CanAdd
                ElseIf Operation.ToUpper = "Edit".ToUpper Then
                    Return UserData.ScreenSec(I).CanEdit
                ElseIf Operation.ToUpper = "Delete".ToUpper Then
                    Return UserData.ScreenSec(I).CanDel
                Else
                    ' An unknown operation on a listed screen sets NotFound, which denies it.
                    NotFound = True
                End If
                Exit For
            End If
        Next

        If NotFound Then
            Return False
        Else
            Return True
        End If

    End Function


    ''' <summary>
    ''' Reads six comma fields in a fixed order, each true unless it is "0". Example: "1,0,1,1,0,1"
    ''' clears CanDelGroup and CanEditPerm. GetUserPremMainValues writes the same order.
    ''' </summary>
    Public Sub GetUserPremRecValues _
         (ByVal sFeatures As String, _
          ByRef R As TzSecUserInfo)
        Dim temp As String = sFeatures
        R.secUser.CanAddGroup = (GetToken(temp, ",") <> "0")
        R.secUser.CanDelGroup = (GetToken(temp, ",") <> "0")
        R.secUser.CanAddUser = (GetToken(temp, ",") <> "0")
        R.secUser.CanDelUser = (GetToken(temp, ",") <> "0")
        R.secUser.CanEditPerm = (GetToken(temp, ",") <> "0")
        R.secUser.CanViewUserLog = (GetToken(temp, ",") <> "0")
    End Sub

    ''' <summary>
    ''' The reverse of GetUserPremRecValues: writes the six flags as "1" or "0" in the same order,
    ''' so all True gives "1,1,1,1,1,1". The text is left unencrypted.
    ''' </summary>
    Public Sub GetUserPremMainValues _
         (ByVal R As TzSecUserInfo, _
          ByRef sFeatures As String)
        Dim temp As String = ""
        If R.secUser.CanAddGroup Then temp = "1" Else temp = "0"
        If R.secUser.CanDelGroup Then temp += ",1" Else temp += ",0"
        If R.secUser.CanAddUser Then temp += ",1" Else temp += ",0"
        If R.secUser.CanDelUser Then temp += ",1" Else temp += ",0"
        If R.secUser.CanEditPerm Then temp += ",1" Else temp += ",0"
        If R.secUser.CanViewUserLog Then temp += ",1" Else temp += ",0"
        sFeatures = temp
    End Sub

    Public Sub ResetUserFormSecurity(ByVal pUser_Id As Integer, ByVal Features As String)
        ' Deletes every stored screen row for the user first, so the loop below rebuilds the list
        ' completely.
        Excute_SQL(dbconn, "Delete From secUsersList where User_id=" & IntToStr(pUser_Id))
        Dim adapt As SqlDataAdapter = Nothing
        Dim NewRow As DataRow
        ' Reloads the now empty set only to get an adapter and table schema for inserting new
        ' rows.
        Dim ds As DataSet = OpenRecordSet_("select * from [secUsersList]  Where User_ID=" & IntToStr(pUser_Id), adapt, dbconn, "dbSPerm")
        For i As Integer = 0 To ScreenSec.Length - 1
            NewRow = ds.Tables(0).NewRow()
            NewRow("User_id") = pUser_Id
            ' GetNextID runs per row within the user's rows. Update is called after each Add, so
            ' the next GetNextID sees the row just inserted.
            NewRow("Sec_ID") = AsIntegerF(GetNextID("secUsersList", "Sec_ID", " [User_id] = " + IntToStr(pUser_Id)))
            ' Every screen is reset to all four rights allowed, stored encrypted in the format
            ' GetUserInfo parses.
            NewRow("wFeatures") = EncryptStr("1,1,1,1")
            NewRow("Sec_name") = ScreenSec(i).ScreenKey
            ds.Tables(0).Rows.Add(NewRow)
            adapt.Update(ds, "dbSPerm")
        Next
        ds.Dispose()
        adapt.Dispose()
        ' Closes the connection that OpenRecordSet_ handed back through dbconn.
        dbconn.Close()
    End Sub

    ''' <summary>
    ''' Sets one right on every screen row of the user and writes the other three back unchanged.
    ''' FieldName is matched without regard to case. Example: a row "1,1,0,1" with "canedit" and
    ''' True becomes "1,1,1,1". An unknown FieldName rewrites the rows unchanged.
    ''' </summary>
    Public Sub UserFormSecurityUpdate(ByVal pUser_Id As Integer, ByVal FieldName As String, ByVal Value_ As Boolean)
        Dim adapt As SqlDataAdapter = Nothing
        Dim ds As DataSet = OpenRecordSet_("select * from [secUsersList]  Where User_ID=" & IntToStr(pUser_Id), adapt, dbconn, "dbSPerm")

        For Each row As DataRow In ds.Tables(0).Rows
            Dim strTemp As String = DecryptStr(AsstringF(row("wFeatures")))
            Dim CanAdd As Boolean, CanOperate As Boolean, CanEdit As Boolean, CanDel As Boolean
            ' Parses the four rights in the same order GetUserInfo uses: open, add, edit, delete.
            CanOperate = (GetToken(strTemp, ",") <> "0")
            CanAdd = (GetToken(strTemp, ",") <> "0")
            CanEdit = (GetToken(strTemp, ",") <> "0")
            CanDel = (GetToken(strTemp, ",") <> "0")

            If FieldName.ToUpper = "CanOperate".ToUpper Then
                CanOperate = Value_
            ElseIf FieldName.ToUpper = "CanAdd".ToUpper Then
                CanAdd = Value_
            ElseIf FieldName.ToUpper = "CanEdit".ToUpper Then
                CanEdit = Value_
            ElseIf FieldName.ToUpper = "CanDel".ToUpper Then
                CanDel = Value_
            End If

            ' Rebuilds the text in the same order so GetUserInfo reads it back correctly.
            If CanOperate Then strTemp = "1" Else strTemp = "0"
            If CanAdd Then strTemp += ",1" Else strTemp += ",0"
            If CanEdit Then strTemp += ",1" Else strTemp += ",0"
            If CanDel Then strTemp += ",1" Else strTemp += ",0"

            row("wFeatures") = EncryptStr(strTemp)
            ' Each Update pushes all pending row changes in the DataSet, here the row just
            ' modified.
            adapt.Update(ds, "dbSPerm")
        Next
        ds.Dispose()
        adapt.Dispose()
        ' Closes the shared connection once all rows are written.
        dbconn.Close()
    End Sub
End Class
