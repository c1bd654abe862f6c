' Turns unposted attendance punches from Emp_Trans into one Emp_days row of duty, late, left-early
' and overtime minutes per employee and date. PostTransActions runs Initialize to tidy the tables
' and count pending rows, then StartDoPost runs DoPost. DoPost walks each employee and duration
' group from Sql1 and loads that group's weekly schedule into Days through ReadTimes. For every
' new transaction date it lays the schedule into a 1440-minute byte map with FillArray, marks each
' punched period with StudyPeriod, and when the date changes hands the map to AddNewTrans, which
' totals it with CalcResults and writes Emp_days. The steps share the Days cache, CurGroupID,
' DataReady, TempCurDay, the db tables with their adapters, and DBConn.
Partial Public Class TranactionsPost
    Inherits GenTypes

    ''' <summary>
    ''' Each message comes as an A and an E variant, and pRightLeft picks the A variant when it is
    ''' True. An "@" in a message is replaced with a count before it is shown.
    ''' </summary>
    Private Msg100A As String = "ÌãíÚ ÇáÓÌáÇÊ Êã ÊÑÍíáåÇ."
    Private Msg100E As String = "All records have been posted."
    Private Msg101A As String = "åäÇß ÚÏÏ (@) ãæÙÝ áã íÊã ÊÍÏíÏ ãæÇÚíÏ ÇáÍÖæÑ æÇáÅäÕÑÇÝ áåã æÈÇáÊÇáí áä íãßä ÊÑÍíá ÇáÍÑßÇÊ ÇáÎÇÕÉ Èåã."
    Private Msg101E As String = "There are (@) employees have no shift information. You will not be able to post their transactions."

    Private Msg102A As String = "ÚÏÏ ÇáãæÙÝíä Ýí ÌÏæá ÇáÍÖæÑ (@1) ÃßÈÑ ãä ÚÏÏ ÇáãæÙÝíä  Ýí ÌÏæá ÇáÑæÇÊÈ  (@2) æáÇ íãßä ÇáÑÈØ ÈíäåãÇ."
    Private Msg102E As String = " Number of Employees in InTime (@1) greater than Number of Employees in Payroll Table  (@2) and disable Link between them."

    Private Msg103e As String = "There is Employee who is number (@) in InTime not exist in Payroll,so You will not be able to post transactions to Payroll."
    Private Msg103a As String = "åäÇß ãæÙÝ ÑÞãå (@) Ýí ÈÑäÇãÌ ÇáÍÖæÑ æÇáÅäÕÑÇÝ æáÇ íæÌÏ Ýí ÈÑäÇãÌ ÇáÑæÇÊÈ æáÐÇ áÇ íãßä ÇáÑÈØ ÈíäåãÇ ."

    Private Msg300A As String = "ÓíÊã  ÊÑÍíá ÓÌáÇÊ ÇáÍÖæÑ æÇáÅäÕÑÇÝ áÈÑäÇãÌ ÇáÑæÇÊÈ ÇáÂä."
    Private Msg300E As String = "Do you want to Post records of Payroll Program Now?"

    Private Msg301A As String = "áÇ íæÌÏ  ãÌãæÚÇÊ áÇæÞÇÊ ÇáÚãá."
    Private Msg301E As String = "There is no duration group."

    Private Msg302A As String = "áÇ ÊæÌÏ ÈíÇäÇÊ ááÝÑæÚ æ ÇáÇÏÇÑÇÊ. ãä ÝÖáß Ýã ÈÅÚÏÇÏ ÔÌÑÉ ÇáÝÑæÚ æ ÇáÇÏÇÑÇÊ ÇæáÇ."
    Private Msg302E As String = "No records for departments. Please define departments first."


    Private Msg303A As String = "Name_a"
    Private Msg303E As String = "Name_e"

    ''' <summary>
    ''' Each dbN table holds the result of SqlN and is filled in OpenTables through the adapter with
    ''' the same number. DoPost reopens db2 and db3 for every employee and duration group.
    ''' </summary>
    Private db1 As DataTable
    Private db2 As DataTable
    Private db3 As DataTable
    Private db4 As DataTable
    Private db5 As DataTable
    Private db6 As DataTable
    Private db7 As DataTable
    Private dbPayroll As DataTable

    ''' <summary>
    ''' db2Adapter and db3Adapter are the ones whose Update writes changed rows back: posted flags
    ''' on Emp_Trans and new rows in Emp_days.
    ''' </summary>
    Private PayrollAdapter As SqlClient.SqlDataAdapter
    Private db1Adapter As SqlClient.SqlDataAdapter
    Private db2Adapter As SqlClient.SqlDataAdapter
    Private db3Adapter As SqlClient.SqlDataAdapter
    Private db4Adapter As SqlClient.SqlDataAdapter
    Private db5Adapter As SqlClient.SqlDataAdapter
    Private db6Adapter As SqlClient.SqlDataAdapter
    Private db7Adapter As SqlClient.SqlDataAdapter

    Private DBConn As SqlClient.SqlConnection
    ''' <summary>
    ''' String forms of the flag values. Asstring splices them into SQL filters such as
    ''' "(Posted=0)".
    ''' </summary>
    Private True_Value As String = "1"
    Private False_Value As String = "0"


    ''' <summary>
    ''' StudyPeriod sets DataReady, and AddNewTrans clears it, as does the start of DoPost. DoPost
    ''' therefore saves a day only after at least one period of that day has been studied.
    ''' </summary>
    Private Running As Boolean
    Private DataReady As Boolean
    Private Busy As Boolean
    ''' <summary>
    ''' Each holiday is held as month*100+day, so month 3 day 21 is stored as 321. The year plays no
    ''' part, so a holiday matches every year.
    ''' </summary>
    Private HDay() As Integer
    ''' <summary>
    ''' Only indices 1 to 7 are filled by ReadTimes, from the Times_b rows in Day_id order. Index 0
    ''' is reset but never filled.
    ''' </summary>
    Private Days(7) As TDays_Dur
    ''' <summary>
    ''' The Dur_id whose schedule is currently in Days. OpenTables sets it to -1 so that the first
    ''' ReadTimes call always loads.
    ''' </summary>
    Private CurGroupID As Integer

    ''' <summary>
    ''' Outputs read after posting. PostTransActions copies the four counters back to its caller.
    ''' </summary>
    Public ErrorMessage As String
    Public pRightLeft As Boolean
    Public UnPostedDelayedRecords As Integer
    Public UnPostedOveRecords As Integer
    Public Unpostedrecords As Integer
    Public Uncompletedrecords As Integer
    ''' <summary>
    ''' DoPost sets this before each StudyPeriod, and CalcResults uses it to find the day whose late
    ''' allowances count as permission.
    ''' </summary>
    Public TempCurDay As Integer


    ''' <summary>
    ''' Returns one row per distinct employee and duration group that has unposted transactions with
    ''' both check flags set and Dur_id&gt;0. Admin employees are left out. It also carries the
    ''' per-employee options that CalcResults and DoPost branch on.
    ''' </summary>
    Private Sql1 As String = "SELECT  " & vbTab & " distinct Employees.Emp_id, " & vbTab & "  Emp_Trans.Dur_id,   Times_a.Shift_Type, Employees.UseOverTime, Employees.UseHourOverTime,  " & _
    "     Employees.UseHoliday, Employees.FixLate, Employees.AutoCheckOut  FROM  " & _
    " ( Emp_Trans inner join Employees on     (Emp_Trans.Emp_id = Employees.Emp_id))      inner join Times_a  on  ((Emp_Trans.Dur_id = Times_a.Dur_id ) )  WHERE (Employees.Admin=0) " & _
    " and  (Emp_Trans.Check_in <> 0) And    (Emp_Trans.Check_out <> 0) And  (Emp_Trans.Posted = 0) and " & vbTab & "(Emp_Trans.Dur_id >0 ) ORDER BY      " & _
    "Employees.Emp_id,     Emp_Trans.Dur_id  "


    ''' <summary>
    ''' Base filter only. Callers append the employee, the Dur_id and the ordering, so the tab-free
    ''' trailing space matters.
    ''' </summary>
    Private Sql2 As String = "Select *  From  Emp_Trans  Where     (Check_in <> 0) And (Check_out <> 0) And(Posted = 0) and (Emp_Trans.Dur_id >0 ) "

    ''' <summary>
    ''' Used for the Emp_days column layout that NewRow in AddNewTrans needs. New rows added to this
    ''' table are inserted through db3Adapter.
    ''' </summary>
    Private Sql3 As String = "Select * From Emp_Days Where Emp_id=0"


    ''' <summary>
    ''' Sql4 to Sql7 are opened by OpenTables only when SetupData.LinkToPayroll is set.
    ''' </summary>
    Private Sql4 As String = "SELECT Employees.Emp_id,Emp_days.nDate, " & _
         "Emp_days.Total_Late, Emp_days.Total_Over  FROM       " & _
         "Employees INNER JOIN Emp_days ON  Employees.Emp_id = Emp_days.Emp_id   " & _
         "Where  (Emp_days.Posted=0)  ORDER BY  Employees.Emp_id,    Emp_days.nDate "

    Private Sql5 As String = "Select Emp_id, nDate, Total_Over, Total_Late, Posted  " & _
                " From Emp_days " & _
                " Where    (Emp_id = 0) and (Posted= 0) and    ((Total_over<>0) or (Total_Late<>0))" & _
                "   order by      Emp_id,     nDate "


    Private Sql6 As String = "Select Trans_id , Emp_id, Amount, Method_id,Item_id, Run_Month, Run_Year,Use_Basic,Run_Count ," & _
        " Posted, Trans_Date From trans_10  " & _
        " Where (Emp_id=0) and (Posted= 0)  "

    Private Sql7 As String = "Select Trans_id, Emp_id, Trans_Date, Amount, Method_id, Item_id, Run_Month,Run_Count, Run_Year, Posted,Use_Basic " & _
        "  From trans_11 " & _
        "Where (Emp_id=0) and (Posted= 0)  "

    ''' <summary>
    ''' Refills dbPayroll through PayrollAdapter. Initialize calls it only when LinkToPayroll is
    ''' set.
    ''' </summary>
    Public Sub ResetdbPayroll()
        Dim ssql As String = " "
        dbPayroll = T11_AdoDB.OpenRecordSet_(ssql, PayrollAdapter, DBConn, "Payroll").Tables(0)
    End Sub

    ''' <summary>
    ''' Returns False when there are too few Firms rows or no postable transactions, with
    ''' ErrorMessage set. Before counting it repairs punch order and clears flags on rows with zero
    ''' times. It then deletes empty Emp_days rows and empty unposted transactions, so the counts
    ''' reflect only rows that can be posted.
    ''' </summary>
    Public Function Initialize(ByVal RightLeft As Boolean) As Boolean
        Dim blnFound As Boolean
        Initialize = False
        Dim Msg As String
        Dim nRecCount As Integer

        Try
            Me.pRightLeft = RightLeft
            'Correct Records with wrong order

            Call CorrectTransOrder()


            ' A Firms count of 0 or 1 is taken as no department tree, and the method stops before
            ' any cleanup.
            nRecCount = T11_AdoDB.DCount("Firms", "")
            blnFound = nRecCount <= 1
            If blnFound Then
                Me.ErrorMessage = T11.IIf(pRightLeft, Me.Msg302A, Me.Msg302E)
                Initialize = False
                Exit Function
            End If

            ' When Times_a has no rows, the Msg301 text is set and the method returns before any
            ' cleanup or counting.
            blnFound = T11_AdoDB.DCount("Times_a", "") < 1
            If blnFound Then
                Me.ErrorMessage = T11.IIf(pRightLeft, Me.Msg301A, Me.Msg301E)
                Initialize = True
                Exit Function
            End If
            'Delete Empty records ( 0 ) from EMp_Dayes
            Try
                ' The inner Try logs a failed delete and lets the remaining cleanup statements
                ' run.
                T11_AdoDB.Excute_SQL(DBConn, "delete from emp_days where ( Total_duty=0)and (Total_Late=0)and (Total_Over=0)")
            Catch ex As Exception
                T11.AddToLog("_Initialze_" & ex.Message, 0)
            End Try

            ' Turning a Null Dur_id into 0 lets LoadData's "Dur_id=0" count include those
            ' employees.
            T11_AdoDB.Excute_SQL(DBConn, "Update Employees set Dur_id=0 where Dur_Id Is Null ")
            ' A record with no Time_in has its Check_in flag cleared, and Sql2 then skips it until
            ' the time is set.
            T11_AdoDB.Excute_SQL(DBConn, "Update [Emp_Trans]   Set  [Emp_Trans].[Check_in]= 0 ,[Emp_Trans].[Posted]=0  where  [Emp_Trans].[Time_in]=0 ")
            T11_AdoDB.Excute_SQL(DBConn, " Update [Emp_Trans]   Set  [Emp_Trans].[Check_out]= 0 ,[Emp_Trans].[Posted]=0   where  [Emp_Trans].[Time_out]=0")
            ' After the two updates above, a row with both times 0 also has both flags 0, so every
            ' unposted row with no times at all is removed here.
            T11_AdoDB.Excute_SQL(DBConn, "Delete from Emp_Trans  where  (Posted=0) And (Check_in=Check_out) And (Time_out=0)And (Time_in=0) ")
            Msg = "Delete from  Emp_days where " & vbTab & "Exists (  select A.emp_id,A.trans_date from (   select  c.emp_id, c.trans_date,count(*) as recNo from ( " & vbTab & "select emp_id, trans_date ,posted from Emp_trans  " & vbTab & "where (Check_in=" + Asstring(Me.True_Value) + ") and (Check_out=" + Asstring(Me.True_Value) + ") " & vbTab & "group by " & vbTab & vbTab & "emp_id,trans_date,posted ) as C group by c.emp_id,c.trans_date ) as A " & _
                         "where (recNo>1) and " & vbTab & vbTab & vbTab & "( Emp_days.nDate = Trans_date) " & vbTab & vbTab & "and (Emp_days.emp_ID = A.Emp_Id" & vbTab & ") )"

            Msg = "Update Emp_Trans  set Emp_Trans.posted=0  " & _
             "   where  (   Emp_Trans.trans_date in    (" & vbTab & vbTab & vbTab & "     " & vbTab & "select A.trans_date from               (" & _
             "              select  E.emp_id, E.trans_date,count(*) as recNo from              (" & _
             "                  select emp_id, trans_date ,posted from Emp_trans                   where (Check_in=" & Asstring(True_Value) & ") and (Check_out=" & Asstring(True_Value) & ")" & _
             "                  group by                                             emp_id,trans_date,posted                    ) as E" & _
             "                                            group by E.emp_id,E.trans_date              ) as   A              where (recNo>1)          )" & _
             "         )  and  (  Emp_Trans.Emp_Id in    (" & vbTab & vbTab & vbTab & "     " & vbTab & "select A.Emp_Id from             (" & _
             "             select  C.emp_id,C.trans_date,count(*) as recNo from             (" & _
             "                 select emp_id, trans_date ,posted from Emp_trans                   where (Check_in=" & Asstring(True_Value) & ") and (Check_out=" & Asstring(True_Value) & ")" & _
             "                 group by                   emp_id,trans_date,posted               ) As C" & _
             "               group by C.emp_id,c.trans_date             ) as   A             where (recNo>1)         )" & _
             "         )    and Emp_trans.posted=" & Asstring(True_Value)
        Catch ex As Exception
            T11.AddToLog("_Initialze_" & ex.Message, 0)
        End Try

        ' Unpostedrecords counts unposted rows whose check flags agree and whose Dur_id>0.
        ' Uncompletedrecords counts rows with only one flag set, that is a missing check in or
        ' check out.
        Me.Unpostedrecords = T11_AdoDB.DCount("Emp_Trans", "(Posted=" & Asstring(False_Value) & ") And (Check_in=Check_out) And (Time_out>=0)and (dur_ID>0)")
        Me.Uncompletedrecords = T11_AdoDB.DCount("Emp_Trans", "(Posted=" & Asstring(False_Value) & ") And (Check_in<>Check_out)")
        ' With nothing to post, the method returns False, and ErrorMessage says that everything
        ' has been posted.
        blnFound = Me.Unpostedrecords < 1
        If blnFound Then
            Me.ErrorMessage = T11.IIf(pRightLeft, Me.Msg100A, Me.Msg100E)
            Initialize = False
            Exit Function
        End If
        Me.Running = False
        Me.Busy = False


        Me.UnPostedDelayedRecords = 0
        Me.UnPostedOveRecords = 0

        Try
            ' Payroll counters stay 0 unless the payroll link is on. A failure here is logged and
            ' Initialize still returns True.
            If SetupData.LinkToPayroll = True Then
                Me.UnPostedDelayedRecords = T11_AdoDB.DCount("Emp_days", "(Posted=" & Asstring(False_Value) & ") and (Total_Late <>0)")
                Me.UnPostedOveRecords = T11_AdoDB.DCount("Emp_days", "(Posted=" & Asstring(False_Value) & ") and (Total_Over <>0)")
                Me.ResetdbPayroll()
            End If
        Catch ex As Exception
            T11.AddToLog("_Initialze_" & ex.Message, 0)
        End Try
        Initialize = True

    End Function

    ''' <summary>
    ''' Returns True only when every table opened. An empty Sql1 result makes Rows(0) throw, and
    ''' that exception is logged and gives False, which makes DoPost stop.
    ''' </summary>
    Public Function OpenTables() As Boolean

        Dim LastRecord As DataRow
        Dim ssql As String = ""
        OpenTables = False
        LastRecord = Nothing
        Try

            ' -1 matches no Dur_id, so the next ReadTimes always reloads Days.
            Me.CurGroupID = -1

            Me.db1 = T11_AdoDB.OpenRecordSet_(Me.Sql1, Me.db1Adapter, Me.DBConn, "db1Adapter").Tables(0)
            LastRecord = Me.db1.Rows(0)

            ' db2 is filtered to the first db1 row only. DoPost reopens it for every db1 row with
            ' the same filter and ordering.
            ssql = Me.Sql2 & " And (Emp_Trans.Emp_id =" & currAsStrF(LastRecord("Emp_id")) & " ) and (  Emp_Trans.Dur_id =" & _
                        IntAsStrF(LastRecord("Dur_id")) & " ) Order By Emp_id, Trans_date,   Trans_id"

            Me.db2 = T11_AdoDB.OpenRecordSet_(ssql, Me.db2Adapter, Me.DBConn, "db2Adapter").Tables(0)

            Me.db3 = T11_AdoDB.OpenRecordSet_(Me.Sql3, Me.db3Adapter, Me.DBConn, "db3Adapter").Tables(0)

            If SetupData.LinkToPayroll Then

                Me.db4 = T11_AdoDB.OpenRecordSet_(Me.Sql4, Me.db4Adapter, Me.DBConn, "db4Adapter").Tables(0)

                Me.db5 = T11_AdoDB.OpenRecordSet_(Me.Sql5, Me.db5Adapter, Me.DBConn, "db5Adapter").Tables(0)

                Me.db6 = T11_AdoDB.OpenRecordSet_(Me.Sql6, Me.db6Adapter, Me.DBConn, "db6Adapter").Tables(0)

                Me.db7 = T11_AdoDB.OpenRecordSet_(Me.Sql7, Me.db7Adapter, Me.DBConn, "db7Adapter").Tables(0)

            End If
            OpenTables = True

        Catch ex As Exception
            T11.AddToLog("OpenTables" & ex.Message, 0)
        End Try

    End Function

    ''' <summary>
    ''' Repeats the order repair and the pre-checks without cleaning up. It relies on
    ''' Unpostedrecords from an earlier Initialize call, which still reads 0 if Initialize has not
    ''' run.
    ''' </summary>
    Public Sub LoadData()

        Dim blnFound As Boolean
        Dim RecNo As Integer

        Call CorrectTransOrder()

        'Check if we have any record in emp_Trans

        blnFound = Me.Unpostedrecords < 1
        If blnFound Then
            Me.ErrorMessage = T11.IIf(pRightLeft, Me.Msg100A, Me.Msg100E)
            Exit Sub
        End If

        'Check if we have records in Employees with Dur_id<1
        RecNo = T11_AdoDB.DCount("Employees", "Dur_id=0")
        ' This is a warning only and does not stop the method. For example, 3 employees with
        ' Dur_id=0 give "There are (3) employees have no shift information...".
        blnFound = RecNo > 0
        If blnFound Then
            Me.ErrorMessage = StringReplace_(T11.IIf(pRightLeft, Me.Msg101A, Me.Msg101E), "@", Asstring(RecNo))
        End If

        Me.Running = False
        Me.Busy = False


        Me.UnPostedDelayedRecords = 0
        Me.UnPostedOveRecords = 0

    End Sub

    ''' <summary>
    ''' Fills Total_duty, Total_Late, Left_early and Total_Over of dRdb3 from a minute map already
    ''' processed by FillArray and StudyPeriod. Codes 0, 4, 5 and 15 add to no total. Duty comes
    ''' first, then late and early leave for shifts other than type 2, then the overtime offsets and
    ''' scaling.
    ''' </summary>
    Public Sub CalcResults(ByVal dRdb1 As DataRow, ByRef dRdb3 As DataRow, ByVal A() As Byte)
        ' ******************************************************************************************************************************
        ' This sub calculate the total lates & overtimes according to the passing array 
        ' Array value = 1, 2, 3 => Late
        '               6 => Duty
        '               9 => OverTime
        '               10 => Holiday OverTime
        ' ******************************************************************************************************************************
        Dim LateTime As Integer
        Dim Count_ As Integer
        Dim Local_Counters(5) As Integer
        Dim Loop_ As Integer
        Dim InDutyRun As Boolean
        Dim HourOverTimeScale As Double
        Dim d As Integer

        'Use Permetion Time if It is >0
        If SetupData.CalcAfterPermitionTime Then
            ' A late allowance counts as permission: still-unworked late minutes (code 2) at
            ' TStart to TStart+TLate-1 become duty. With TStart 480 and TLate 15, minutes 480 to
            ' 494 turn into 6.
            For d = 1 To 4
                If Days(TempCurDay).TLate(d) <> 0 Then
                    For Loop_ = Days(TempCurDay).TStart(d) To Days(TempCurDay).TStart(d) + Days(TempCurDay).TLate(d) - 1
                        If A(Loop_) = 2 Then
                            A(Loop_) = 6
                        End If
                    Next Loop_
                End If
            Next
        End If

        ' Count Number of Time (late time & a duty time & HourOver Time)
        For Count_ = 0 To 1439

            If InDutyRun = False Then
                ' InDutyRun turns on at the first duty minute (6). It stays on across 6, 1 and 3
                ' and turns off at any other code. So absent scheduled minutes (1 or 3) that
                ' directly follow duty are counted as leaving early.
                InDutyRun = (A(Count_) = 6)
            End If

            If InDutyRun Then
                'Count Only Positive Values  Duty time & early time
                If A(Count_) = 1 Or A(Count_) = 3 Then
                    Inc(Local_Counters(5))
                End If

            End If

            If InDutyRun = True Then
                'Check if Early Time is Ended
                If A(Count_) <> 6 And A(Count_) <> 1 And A(Count_) <> 3 Then
                    InDutyRun = False
                End If
            End If


            ' Counter 1 is duty (6), 2 is overtime (9), 3 is late (1, 2 or 3), 4 is holiday
            ' overtime (10) and 5 is left early. A 1 or 3 minute that follows duty lands in both
            ' counter 3 and counter 5.
            Select Case A(Count_)
                Case 0
                Case 1, 2, 3
                    Inc(Local_Counters(3))
                Case 6
                    Inc(Local_Counters(1))
                Case 9
                    Inc(Local_Counters(2))
                Case 10
                    Inc(Local_Counters(4))
            End Select

        Next Count_

        ' Total_duty is written for every shift type. For type 2, AddNewTrans later replaces these
        ' totals against the day's Total_duty.
        dRdb3("Total_duty") = Local_Counters(1)

        'In case of type "Delay more than duty" no need to calc late time.
        If dRdb1("Shift_Type") <> 2 Then
            dRdb3("Total_Late") = Local_Counters(3)
            dRdb3("Left_early") = Local_Counters(5)
            ' Subtracting Left_early removes the minutes counted twice. For example, 20 late-coded
            ' minutes of which 5 follow duty give Total_Late 20, Left_early 5 and LateTime 15.
            LateTime = CInt(dRdb3("Total_Late") - dRdb3("Left_early"))
        End If

        ' Overtime is kept only for employees with overtime or holiday use. Otherwise Total_Over
        ' keeps whatever value the new row had.
        If dRdb1("UseOverTime") Or dRdb1("UseHoliday") Then
            dRdb3("Total_Over") = Local_Counters(4) + Local_Counters(2)
            ' Overtime pays off LateTime first and Left_early second, and each minute paid moves
            ' into duty. Over 30, LateTime 15 and Left_early 20 give duty +15 and Over 15, then
            ' duty +15, Left_early 5 and Over 0, so Total_Late ends at 0+5=5.
            If dRdb1("FixLate") Then    ' First do Fix Late correction
                ' Delete Delay Using OverTime
                If dRdb3("Total_Over") >= LateTime Then
                    dRdb3("Total_duty") = dRdb3("Total_duty") + LateTime
                    dRdb3("Total_Over") -= LateTime
                    LateTime = 0
                Else
                    dRdb3("Total_duty") = dRdb3("Total_duty") + dRdb3("Total_Over")
                    LateTime -= dRdb3("Total_Over")
                    dRdb3("Total_Over") = 0
                End If

                'Delete Fix Early Leave Using OverTime
                If dRdb3("Total_Over") >= dRdb3("Left_early") Then
                    dRdb3("Total_duty") = dRdb3("Total_duty") + dRdb3("Left_early")
                    dRdb3("Total_Over") -= dRdb3("Left_early")
                    dRdb3("Left_early") = 0
                Else
                    dRdb3("Total_duty") = dRdb3("Total_duty") + dRdb3("Total_Over")
                    dRdb3("Left_early") -= dRdb3("Total_Over")
                    dRdb3("Total_Over") = 0
                End If
                dRdb3("Total_Late") = LateTime + dRdb3("Left_early")
            End If

            If SetupData.OverTimeUnit > 1 Then
                ' Integer assignment rounds the quotient rather than truncating it. Over 50 with
                ' unit 30 gives 1.67, which becomes 2 units, or 60 minutes.
                Count_ = dRdb3("Total_Over") / SetupData.OverTimeUnit
                ' Any holiday-overtime minute switches the whole day to the holiday scale. With a
                ' scale of 1.5, the 60 minutes above become 90.
                HourOverTimeScale = T11.IIf(Local_Counters(4) > 0, SetupData.HOverTimeScale, SetupData.OverTimeScale)
                dRdb3("Total_Over") = Math.Round((Count_ * SetupData.OverTimeUnit) * HourOverTimeScale)
            End If
        End If
    End Sub

    Public Sub LogArray(ByVal A() As Byte, ByVal Title As String)

        'log Array Data
        Dim Count_ As Integer
        Dim temp As String = ""

        For Count_ = 400 To 1300
            If A(Count_) = 0 Then
                temp += "."
            Else
                temp += Asstring(A(Count_))

            End If
        Next Count_

    End Sub

    ''' <summary>
    ''' Marks the minutes from TimeStart up to but not including TimeEnd as worked. Free minutes
    ''' become 9, scheduled minutes (1) become duty, weekly holiday minutes (4) become 10, and code
    ''' 5 stays unchanged. Minutes outside the range keep their schedule codes, so absent scheduled
    ''' time still counts as late in CalcResults.
    ''' </summary>
    Public Sub StudyPeriod(ByVal dRdb1 As DataRow, ByRef A() As Byte, ByVal TimeStart As Integer, ByVal TimeEnd As Integer)
        ' ******************************************************************************************************************************
        ' This sub Parse the given period (TimeStart , TimeEnd) to see if we have overtime (day Vac or Not )
        ' Array value = 0 => delay Or No action at all
        '               1 => Duty => Early Time For Work (Early Time only > 0)
        '               2 => Late Time >> Late for work  ( Late time >0)
        '               3 => Left early
        ' ******************************************************************************************************************************
        Dim Count_ As Integer
        Dim Count1 As Integer
        Dim ScheduleReached As Boolean

        ' Both branches rewrite the period in the same way. Only the branch for other shift types
        ' adds the leave-early pass afterwards.
        If AsIntegerF(dRdb1("Shift_Type")) = 2 Then

            'Count Number of Time (late time & a duty time & HourOver Time)
            For Count_ = TimeStart To TimeEnd - 1

                ' ScheduleReached turns on at the first non-zero minute in the period and stays on. Zero
                ' minutes before it are early arrival and become overtime only when
                ' IgnoreEarlyTime is off. Later zero minutes always become overtime.
                If ScheduleReached = False Then
                    ScheduleReached = (A(Count_) <> 0)
                End If

                Select Case A(Count_)
                    Case 0

                        'Check to see if it is Over Time
                        If ScheduleReached Then
                            A(Count_) = 9
                        Else
                            If SetupData.IgnoreEarlyTime = False Then
                                A(Count_) = 9
                            End If
                        End If
                    Case 1
                        A(Count_) = 6   'Count_ Over->0
                    ' Being present during a late-allowance minute forgives the whole allowance
                    ' before it, because the backward walk turns the contiguous 2s into duty. With
                    ' 2s at 480 to 495 and arrival at 490, minutes 480 to 490 become 6, and 491 to
                    ' 495 follow as the loop reaches them.
                    Case 2
                        Count1 = Count_
                        While (Count1 >= 0) AndAlso (A(Count1) = 2)
                            A(Count1) = 6   'Count1 Over
                            Dec(Count1)
                        End While

                    ' Being present at the first minute of the early-leave window forgives the
                    ' whole window, because the forward walk converts every contiguous 3, even
                    ' past TimeEnd. With 3s at 1009 to 1019 and check out at 1012, all eleven
                    ' minutes become 6.
                    Case 3
                        Count1 = Count_
                        While (Count1 <= 1439) AndAlso (A(Count1) = 3)
                            A(Count1) = 6
                            Inc(Count1)
                        End While
                    ' Code 4 comes only from DoPost filling a holiday map, so every worked minute
                    ' of a holiday is holiday overtime.
                    Case 4
                        A(Count_) = 10      'Over Time

                    Case 5
                        'Don't Change anything
                End Select
                Continue For
            Next Count_
            DataReady = True
        Else
            'Count Number of Time (late time & a duty time & HourOver Time)
            For Count_ = TimeStart To TimeEnd - 1

                If ScheduleReached = False Then
                    ScheduleReached = (A(Count_) <> 0)
                End If

                Select Case A(Count_)
                    Case 0

                        'Check to see if it is Over Time
                        If ScheduleReached Then
                            A(Count_) = 9
                        Else
                            If SetupData.IgnoreEarlyTime = False Then
                                A(Count_) = 9
                            End If
                        End If
                    Case 1
                        A(Count_) = 6   'Count_ Over->0
                    Case 2
                        Count1 = Count_
                        While (Count1 >= 0) AndAlso (A(Count1) = 2)
                            A(Count1) = 6   'Count1 Over
                            Dec(Count1)
                        End While

                    Case 3
                        Count1 = Count_
                        While (Count1 <= 1439) AndAlso (A(Count1) = 3)
                            A(Count1) = 6
                            Inc(Count1)
                        End While

                    Case 4
                        A(Count_) = 10      'Over Time

                    Case 5
                        'Don't Change anything
                End Select

            Next Count_

            'Fill #  after allow left early
            If SetupData.LeaveEarly Then
                For Count_ = TimeEnd To 1439
                    If A(Count_) = 0 Then
                        Exit For
                    End If
                    If A(Count_) = 1 Or A(Count_) = 3 Then
                        A(Count_) = 15  'left early 
                    End If
                Next
            End If
            DataReady = True
        End If
    End Sub

    ''' <summary>
    ''' Lays one scheduled period into the minute map. 1 marks scheduled minutes, 2 marks the late
    ''' allowance from the start and 3 marks the early-leave allowance before the end. Later calls
    ''' overwrite earlier ones, and the early run overwrites the late run where they meet.
    ''' </summary>
    Public Sub FillArray(ByRef A() As Byte, ByVal TimeStart As Integer, ByVal TimeEnd As Integer, _
                                           ByVal TimeLate As Integer, ByVal TimeEarly As Integer)
        Dim i_ As Integer
        Dim Counter As Integer
        Dim CounterEarly As Integer
        ' A period with start and end both 0 is unused and leaves the map untouched.
        If TimeStart = 0 And TimeEnd = 0 Then Exit Sub  ' Check if Shift =0
        ' Same-day period. With 480 to 960, late 15 and early 10, minutes 480 to 959 are 1, 480 to
        ' 495 are 2 (TimeLate+1 minutes) and 949 to 959 are 3.
        If TimeEnd >= TimeStart Then
            For i_ = TimeStart To TimeEnd - 1
                A(i_) = 1
            Next
            CounterEarly = TimeEnd - 1
            If TimeLate > 0 Then
                Counter = TimeStart + TimeLate
                For i_ = TimeStart To Counter
                    A(i_) = 2
                Next
            End If
            If TimeEarly > 0 Then
                'Start Filling from last out time ( leave early time)
                For i_ = CounterEarly - TimeEarly To CounterEarly
                    A(i_) = 3
                Next
            End If
        Else
            ' Start Fill from 0 To CounterEarly (TimeEnd)
            For i_ = 0 To TimeEnd - 1
                ' Overnight period. With start 1320 and end 360, minutes 1320 to 1439 and 0 to 359
                ' are scheduled.
                A(i_) = 1
            Next
            ' Start Fill from TimeStart To End Of Day (TimeStart)
            For i_ = TimeStart To 1439
                A(i_) = 1
            Next

            ' Fill LateTime from TimeStart to End Of Day (TimeStart)
            If TimeLate <> 0 Then
                ' The loop runs while Counter >= 0, so TimeLate+1 minutes are marked, and a run
                ' that starts near 1439 wraps to minute 0.
                Counter = TimeLate
                CounterEarly = TimeStart
                While Counter >= 0
                    A(CounterEarly) = 2
                    Inc(CounterEarly)
                    ' Wrap to the start of the day
                    If CounterEarly > 1439 Then CounterEarly = 0

                    Dec(Counter)
                End While
            End If

            ' This mirrors the late run backwards from TimeEnd-1. TimeEarly+1 minutes are marked,
            ' wrapping from 0 to 1439.
            If TimeEarly <> 0 Then
                Counter = TimeEarly
                CounterEarly = TimeEnd - 1
                While Counter >= 0
                    A(CounterEarly) = 3
                    Dec(CounterEarly)
                    ' Wrap to the end of the day
                    If CounterEarly < 0 Then CounterEarly = 1439
                    Dec(Counter)
                End While
            End If
        End If
    End Sub

    Public Function IsMatchedEmployees() As Boolean

        IsMatchedEmployees = True

    End Function


    ''' <summary>
    ''' Every per-period array gets indices 0 to 4, and only 1 to 4 are used. A day left unfilled by
    ''' ReadTimes keeps all zeros, which FillArray treats as no period.
    ''' </summary>
    Public Sub ResetTDays_Dur()
        Dim i_ As Integer
        For i_ = 0 To 7
            Me.Days(i_).TStart = New Integer(4) {}
            Me.Days(i_).TEnd = New Integer(4) {}
            Me.Days(i_).TLate = New Integer(4) {}
            Me.Days(i_).TEarly = New Integer(4) {}
            'InOut Figer Use  & Allowed Options
            Me.Days(i_).BeginIn = New Integer(4) {}
            Me.Days(i_).EndIn = New Integer(4) {}
            Me.Days(i_).BeginOut = New Integer(4) {}
            Me.Days(i_).EndOut = New Integer(4) {}
        Next i_
    End Sub

    ''' <summary>
    ''' Loads the seven day rows of Times_b for one duration group into Days(1..7). Row position, in
    ''' Day_id order, picks the Days index.
    ''' </summary>
    Public Sub ReadTimes(ByVal GroupID As Integer)

        Dim i As Integer
        Dim i_ As Integer
        Dim ssql As String
        Dim Days_ As DataTable

        ' Caches the group, so consecutive db1 rows with the same Dur_id do not query again.
        If GroupID = Me.CurGroupID Then     ' Already loaded
            Exit Sub
        End If
        Call ResetTDays_Dur()
        ' The group is marked loaded before the query. If the query returns nothing or fewer than
        ' 7 rows, Days stays zeroed, and later calls for that group return at once.
        Me.CurGroupID = GroupID
        ssql = "Select Day_id, Is_Vac, nStart_1, nStart_2, nStart_3, nStart_4, nEnd_1, nEnd_2, nEnd_3, nEnd_4, " & _
                    "Late_1, Late_2, Late_3, Late_4, Early_1, Early_2, Early_3, Early_4, Total_duty ,Dur_id ,BeginIn_1,BeginIn_2,BeginIn_3,BeginIn_4 " & _
                    ",EndIn_1,EndIn_2,EndIn_3,EndIn_4  ,BeginOut_1,BeginOut_2,BeginOut_3,BeginOut_4  ,EndOut_1,EndOut_2,EndOut_3,EndOut_4 " & _
               "  From Times_b Where Dur_id=" & Asstring(GroupID) & _
               " Order By Day_id"
        Days_ = T11_AdoDB.OpenRecordSet(ssql)
        If Days_ Is Nothing Then Exit Sub
        If Days_.Rows.Count < 7 Then Exit Sub


        Dim LastRecord As DataRow = Nothing
        For i_ = 1 To 7
            Try
                LastRecord = Days_.Rows(i_ - 1)
            Catch

                Continue For
            End Try

            ' Column positions follow the select list: 1 Is_Vac, 2 to 5 starts, 6 to 9 ends, 10 to
            ' 13 late, 14 to 17 early, 18 Total_duty.
            Me.Days(i_).Is_Vac = AsBooleanF(LastRecord.Item(1))
            Me.Days(i_).Total_duty = AsIntegerF(LastRecord.Item(18))

            For i = 1 To 4
                Me.Days(i_).TStart(i) = AsIntegerF(LastRecord.Item(i + 1))
                Me.Days(i_).TEnd(i) = AsIntegerF(LastRecord.Item(i + 5))
                Me.Days(i_).TLate(i) = AsIntegerF(LastRecord.Item(i + 9))
                Me.Days(i_).TEarly(i) = AsIntegerF(LastRecord.Item(i + 13))
            Next

            'InOut Figer Use  & Allowed Options
            Me.Days(i_).Dur_ID = AsIntegerF(LastRecord.Item(19))
            ' 19 is Dur_id, then 20 to 23 BeginIn, 24 to 27 EndIn, 28 to 31 BeginOut and 32 to 35
            ' EndOut, each at i plus an offset.
            For i = 1 To 4
                Me.Days(i_).BeginIn(i) = AsIntegerF(LastRecord.Item(i + 19))
                Me.Days(i_).EndIn(i) = AsIntegerF(LastRecord.Item(i + 23))
                Me.Days(i_).BeginOut(i) = AsIntegerF(LastRecord.Item(i + 27))
                Me.Days(i_).EndOut(i) = AsIntegerF(LastRecord.Item(i + 31))
            Next

        Next i_
    End Sub

    Public Sub ReadHolidays()

        Dim LastRecord As DataRow
        Dim i As Integer
        Dim qHDay As DataTable

        qHDay = T11_AdoDB.OpenRecordSet("Select Month_id, Day_id From Table_01 Order By Vac_id;")

        If qHDay Is Nothing Then Exit Sub


        ' ReDim takes the upper bound, so HDay gets Count+1 slots and the last stays 0. Zero never
        ' equals a real month*100+day, which is at least 101.
        ReDim Me.HDay(qHDay.Rows.Count)
        LastRecord = Nothing
        i = 0
        For Each LastRecord In qHDay.Rows
            i += 1
            Me.HDay(i - 1) = AsIntegerF(LastRecord.Item(0)) * 100 + AsIntegerF(LastRecord.Item(1))
        Next
    End Sub

    ''' <summary>
    ''' Builds an Emp_days row for one employee and date from the finished minute map and saves it.
    ''' Shift_Type 2 totals are then replaced against the day's scheduled Total_duty.
    ''' </summary>
    Public Sub AddNewTrans(ByVal dRdb1 As DataRow, ByVal Caller As String, ByVal TheDate As Integer, ByVal Shift() As Byte, ByVal CurDay As Integer)

        Dim ssql As String
        Dim DurID As Integer

        Dim dRdb3 As DataRow = Nothing
        'Add to EmpDays
        dRdb3 = Me.db3.NewRow
        dRdb3.Item("Emp_id") = dRdb1.Item("Emp_id")
        dRdb3.Item("nDate") = TheDate
        Call CalcResults(dRdb1, dRdb3, Shift)

        ' DoPost skips ReadTimes for Shift_Type 2, so for those employees this call is what loads
        ' the Days Total_duty compared below.
        Call ReadTimes(dRdb1.Item("Dur_ID"))
        ' A zero Dur_id falls back to a Times_c entry covering TheDate for the employee, then to
        ' the employee's own Dur_id.
        If AsIntegerF(dRdb1("Dur_ID")) <> 0 Then
            dRdb3("Dur_id") = AsIntegerF(dRdb1("Dur_ID"))
        Else
            DurID = T11_AdoDB.DLookup("Times_c", "Dur_ID", _
                  "(Start_Date<=" & IntToStr(TheDate) & _
                  ")and(End_Date>=" & IntToStr(TheDate) & _
                  ")and(emp_ID=" & CurrToStr(dRdb3("Emp_id")) & ")")
            If DurID = 0 Then
                DurID = T11_AdoDB.DLookup("Employees", "Dur_id", "(Emp_id= " & CurrToStr(dRdb3("Emp_id")) & ")")
            End If
            dRdb3("Dur_id") = DurID
        End If


        'Now Correct this in the case of Delay more than Duty
        'we must correct this and change duty results from 12 to Days(Curday).Total_Dur "عدد ساعات العمل اليومية"
        ' And Over time will be Dur -12
        If AsIntegerF(dRdb1("Shift_Type")) = 2 Then
            ' Duty is capped at the scheduled Total_duty and the surplus becomes overtime: 600
            ' worked against 480 gives duty 480 and Over 120. A shortfall becomes late instead:
            ' 450 worked gives Total_Late 30, and Over keeps its value from CalcResults.
            Dim iTmpVar As Integer

            ' 1) if (total_Duty from calc)> = (Shift from Dur_id used)
            '      then suppose that employee have only this shift no more 
            '     duty = total shift
            '     OverTime = total_Duty  - total Shift
            '     TotalLate = 0

            If dRdb3("Total_duty") > Days(CurDay).Total_duty Then       ' True OverTime
                iTmpVar = AsIntegerF(dRdb3("Total_duty"))
                dRdb3("Total_duty") = AsIntegerF(Days(CurDay).Total_duty)
                dRdb3("Total_Over") = iTmpVar - AsIntegerF(Days(CurDay).Total_duty)
            Else
                dRdb3("Total_Late") = AsIntegerF(Days(CurDay).Total_duty) - AsIntegerF(dRdb3("Total_duty"))
            End If

            dRdb3.Item("Left_early") = 0
            dRdb3("Remarks") = ""

        End If

        Try
            ' First try an insert. If the insert throws, the same totals are written over the
            ' Emp_days row for that employee and date. Dur_id and Remarks are not part of that
            ' update, and the failed row is taken out of db3 so that later days are not held up.
            Me.db3.Rows.Add(dRdb3)   'This is Add without Update
            Me.db3Adapter.Update(Me.db3)
        Catch
            ssql = "Update Emp_days set Total_duty =" & IntAsStrF(dRdb3("Total_duty")) & " ,Total_Late=" & _
                            IntAsStrF(dRdb3("Total_Late")) & ",Total_Over=" & _
                            IntAsStrF(dRdb3("Total_Over")) & ", Left_early=" & _
                            IntAsStrF(dRdb3("Left_early")) & " where (nDate=" & _
                            IntAsStrF(dRdb3("nDate")) & ")and(Emp_id =" & _
                            currAsStrF(dRdb1("Emp_id")) & ")"
            T11_AdoDB.Excute_SQL(Me.DBConn, ssql)
            dRdb3.RejectChanges()

        End Try


        ' Clearing DataReady means the next date is saved only after StudyPeriod has run for it.
        Me.DataReady = False
    End Sub
    ''' <summary>
    ''' Finds days whose punches 1 to 4 overlap, or follow each other within 15 minutes, and has
    ''' TClockTransRead reorder each such employee and date. Errors from the query or the reordering
    ''' are swallowed, so posting goes on with the rows as they are.
    ''' </summary>
    Public Sub CorrectTransOrder()
        Dim ssql As String
        Dim _dr As DataTable
        Dim objTClockTransRead As TClockTransRead
        ' Clearing flags on rows with zero times first keeps them out of the punch comparisons and
        ' out of Sql2.
        ssql = "Update [Emp_Trans] set [Check_in] =0 where time_in=0 "
        T11_AdoDB.Excute_SQL(Me.DBConn, ssql)
        ssql = "Update [Emp_Trans] set [Check_out]=0 where time_Out=0 "
        T11_AdoDB.Excute_SQL(Me.DBConn, ssql)
        ' With the left joins, a missing later punch gives NULL comparisons. Those are not true,
        ' so a day with a single punch is picked only when it meets the other conditions.
        ssql = "Select Emp_days.*,  nDate AS Trans_date, Times_a.Dur_ID, " & vbTab & "a.[Trans_Id],Employees.AutoCheckOut , a.[Time_in] as ATimeIn ,a.[Time_out] as ATimeOut ,  b.[Time_in] as bTimeIn ,b.[Time_out] as bTimeOut ,  c.[Time_in] as CTimeIn ,c.[Time_out]  as CTimeOut, " & _
                        " d.[Time_in] as DTimeIn,d.[Time_out] as DTimeOut   From     ((  ( ( ( (  (     Emp_days INNER JOIN Employees ON Emp_days.Emp_id = Employees.Emp_id       ) INNER JOIN Times_a ON Employees.Dur_id = Times_a.Dur_id) " & _
                        "    left join (select * from Emp_trans where Trans_Id=1) as A  on     ((Emp_days.Emp_Id=A.Emp_Id)and (Emp_days.nDate=A.Trans_Date)))     left join     (Select * from Emp_trans where Trans_Id=2  ) as b     on( (A.Emp_id=B.Emp_id) and (A.Trans_date=B.Trans_date)) )     ) left join (Select * from Emp_trans where Trans_Id=3  ) as c " & _
                        "    on( (A.Emp_id=c.Emp_id) and (A.Trans_date=C.Trans_date)) )     Left join     (Select * from Emp_trans where Trans_Id=4  ) as d     on( (A.Emp_id=D.Emp_id) and (A.Trans_date=D.Trans_date))     )   where " & _
                        " ((a.[Time_out] > b.[Time_in]) and (b.[Time_in]<>0) )  or  ((b.[Time_out] > c.[Time_in]) and (c.[Time_in]<>0) )  or  ((c.[Time_out] > d.[Time_in]) and (d.[Time_in]<>0) ) " & _
                        " or  (((b.[Time_in] - a.[Time_in])<=15) or" & vbTab & "((b.[Time_in] - a.[Time_out])<=15))  or  (((c.[Time_in] - b.[Time_in])<=15) or" & vbTab & "((c.[Time_in] - b.[Time_out])<=15)) " & _
                        " or (((d.[Time_in] - c.[Time_in])<=15) or" & vbTab & "((d.[Time_in] - c.[Time_out])<=15))"
        Try
            _dr = T11_AdoDB.OpenRecordSet(ssql)


            objTClockTransRead = New TClockTransRead()
            objTClockTransRead.IntializeGenralVar(SetupData, True, GenTypes.TMachineType.CZKem, False, False)
            For Each dr As DataRow In _dr.Rows
                objTClockTransRead.CorrectTransTimeOrder(AscurrencyF(dr("Emp_ID")),
                                                         AsIntegerF(dr("Trans_date")),
                                                         AsBooleanF(dr("AutoCheckOut")), AsIntegerF(dr("Dur_ID")))
            Next dr
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Posts every unposted transaction. For each db1 row it reopens db2 and db3, then walks the
    ''' transactions by date, and a change of date saves the finished day and lays out the next.
    ''' Each transaction is flagged Posted and written back at once, so a run that stops partway
    ''' leaves the processed rows posted.
    ''' </summary>
    Public Sub DoPost()

        Dim CurDay As Integer
        Dim PrevTransDate As Integer
        Dim Temp As Integer
        Dim ThisDay As Integer
        Dim SrcYear As Integer
        Dim SrcMonth As Integer
        Dim SrcDay As Integer

        Dim dRdb1 As DataRow
        Dim dRdb2 As Object

        ' One byte per minute of the day, from minute 0 to 1439.
        Dim Shift(1439) As Byte      '0=delay time Mins 0 -> 1439
        Dim HDayIn As Integer
        Dim HDayDate As Integer
        Dim jx As Integer


        Try


            ' A failed OpenTables, for example because there is nothing in Sql1, ends the run
            ' before any row is touched.
            If Me.OpenTables = False Then
                Running = False
                Exit Sub
            End If

            Me.DataReady = False

            Me.ReadHolidays()

            Temp = 0
            ' Key Field
            For Each dRdb1 In Me.db1.Rows
                ' Shift_Type 2 skips the schedule load here, and AddNewTrans loads it before it is
                ' needed.
                If AsIntegerF(dRdb1("Shift_Type")) <> 2 Then
                    Me.ReadTimes(AsIntegerF(dRdb1("Dur_ID")))
                End If

                Me.db2 = T11_AdoDB.OpenRecordSet_(Me.Sql2 & " And (Emp_Trans.Emp_id =" & currAsStrF(dRdb1("Emp_id")) & " )" & _
                                             " and (  Emp_Trans.Dur_id =" & _
                                              IntAsStrF(dRdb1("Dur_id")) & " ) Order By   Emp_id, Trans_date,   Trans_id", Me.db2Adapter, Me.DBConn, "db2Adapter").Tables(0)


                Me.db3 = T11_AdoDB.OpenRecordSet_(Me.Sql3, Me.db3Adapter, Me.DBConn, "db3Adapter").Tables(0)


                ' PrevTransDate is reset for each db1 row. A day that was pending from the
                ' previous row was already saved after that row's loop.
                PrevTransDate = -1

                For Each dRdb2 In Me.db2.Rows
                    Temp += 1
                    ' PrevTransDate holds the previous record's Trans_date. A change of date saves
                    ' the finished day and lays out the new one. It is reset to -1 for each db1
                    ' row, so the first record always starts a day.
                    If PrevTransDate <> AsIntegerF(dRdb2("Trans_date")) Then

                        'Try to save last one
                        If Me.DataReady Then Me.AddNewTrans(dRdb1, "New day", ThisDay, Shift, CurDay)
                        PrevTransDate = AsIntegerF(dRdb2("Trans_date"))

                        ' Trans_date is yyyymmdd. Each division leaves a fraction below .5 (at
                        ' most .1231 or .31), so the rounding Integer assignment acts as
                        ' truncation.
                        SrcYear = AsIntegerF(dRdb2("Trans_date")) / 10000
                        SrcMonth = SrcYear * 10000
                        SrcMonth = (AsIntegerF(dRdb2("Trans_date")) - SrcMonth) / 100
                        SrcDay = AsIntegerF(dRdb2("Trans_date")) Mod 100

                        ThisDay = DateToInt(EncodeDate(SrcYear, SrcMonth, SrcDay))

                        ' Find when Start Tran day
                        CurDay = nDay_of_Week(ThisDay)

                        'Array(0) = Early time   (When employee Check in as early time )
                        '             1)  refere to deaty time of employee from 0 time
                        '             2)  refere to delay time after start duty
                        '             3)  refere to left early before leave time(Must we use hour over time or no)
                        '              Daily permission
                        If Me.Days(CurDay).Is_Vac = False Then
                            ' Working day: the map is cleared and up to four scheduled periods are
                            ' laid in. On a vacation day the map is not reset here.
                            FillChar(Shift, Shift.Length, 0)
                            For jx = 1 To 4
                                With Me.Days(CurDay)
                                    Call FillArray(Shift, .TStart(jx), .TEnd(jx), .TLate(jx), .TEarly(jx))
                                End With
                            Next jx
                        End If


                        'Be Sure that Delay More than Duty will Not be Effected by any vac
                        If dRdb1.Item("Shift_Type") = 2 Then
                            ' Shift_Type 2 treats the whole day as scheduled, so every worked
                            ' minute becomes duty, and AddNewTrans later splits it against
                            ' Total_duty.
                            FillChar(Shift, Shift.Length, 1)
                        End If
                        'Day Vacations
                        If AsBooleanF(dRdb1("UseHoliday")) Then
                            ' With UseHoliday, a weekly vacation day becomes all holiday minutes
                            ' (4). Otherwise the public holiday table is checked by month*100+day,
                            ' and the first match fills the map with 4.
                            If Me.Days(CurDay).Is_Vac Then
                                FillChar(Shift, Shift.Length, 4)
                            End If
                        Else
                            HDayIn = Me.HDay.Length
                            If HDayIn > 0 Then
                                ' Month and day only, for example 7 and 15 give 715, the same
                                ' encoding as HDay.
                                HDayDate = SrcMonth * 100 + SrcDay
                                For jx = 0 To HDayIn - 1
                                    If Me.HDay(jx) = HDayDate Then
                                        FillChar(Shift, Shift.Length, 4)
                                        GoTo Exit_L1       ' Leave both statements
                                    End If
                                Next jx
Exit_L1:
                            End If
                        End If


                    End If
                    Me.TempCurDay = CurDay

                    'Now handle if Check In >Check out "Half Problem in AutoCheckout"
                    'We must Correct StudyPeriod (TimeStart,TimeEnd) Also


                    If AsIntegerF(dRdb2("Time_out")) >= AsIntegerF(dRdb2("Time_in")) Then
                        If AsBooleanF(dRdb1("UseHourOverTime")) Then
                            ' With hourly overtime, early arrival counts at most 60 minutes before
                            ' the first period. With TStart(1) 480 and Time_in 400, the study
                            ' starts at 420.
                            If (Me.Days(CurDay).TStart(1) > dRdb2("Time_in") + 60) Then
                                Me.StudyPeriod(dRdb1, Shift, Me.Days(CurDay).TStart(1) - 60, AsIntegerF(dRdb2("Time_out")))
                            Else
                                Me.StudyPeriod(dRdb1, Shift, AsIntegerF(dRdb2("Time_in")), AsIntegerF(dRdb2("Time_out")))
                            End If
                        Else
                            Me.StudyPeriod(dRdb1, Shift, AsIntegerF(dRdb2("Time_in")), AsIntegerF(dRdb2("Time_out")))
                        End If
                    Else
                        ' A check out earlier than the check in is read as crossing midnight, so
                        ' the period is studied in two parts, from Time_in to OneDayMIns and from
                        ' 0 to Time_out.
                        Me.StudyPeriod(dRdb1, Shift, AsIntegerF(dRdb2("Time_in")), OneDayMIns)
                        Me.StudyPeriod(dRdb1, Shift, 0, AsIntegerF(dRdb2("Time_out")))
                    End If
                    ' On a weekly vacation day for an employee without UseHoliday, the map is
                    ' zeroed after studying, so that day's saved totals are zero.
                    If Not dRdb1("UseHoliday") And Me.Days(CurDay).Is_Vac Then FillChar(Shift, Shift.Length, 0)
                    dRdb2("Posted") = True
                    Me.db2Adapter.Update(Me.db2)
                Next

                ' Saves the last pending day of this employee and group, which no later date
                ' change would trigger.
                If Me.DataReady Then Me.AddNewTrans(dRdb1, "Save last calculated transaction.", ThisDay, Shift, CurDay)
            Next

            Me.Running = False
            Me.db1Adapter.Dispose()
            Me.db2Adapter.Dispose()
            Me.db3Adapter.Dispose()

            If SetupData.LinkToPayroll = False Then
                Exit Sub
            End If

            ' Recounts the unposted late and overtime rows after posting. If both are zero,
            ' ErrorMessage reports that everything has been posted.
            Me.UnPostedDelayedRecords = T11_AdoDB.DCount("Emp_days", "(Posted=" & Asstring(False_Value) & ") and (Total_Late <>0)")
            Me.UnPostedOveRecords = T11_AdoDB.DCount("Emp_days", "(Posted=" & Asstring(False_Value) & ") and (Total_Over <>0)")
            Dim blnFound As Boolean
            blnFound = (Me.UnPostedDelayedRecords + Me.UnPostedOveRecords) < 1
            If blnFound Then
                Me.ErrorMessage = T11.IIf(Me.pRightLeft, Me.Msg100A, Me.Msg100E)
                Exit Sub
            End If

        Catch ex As Exception
            T11.AddToLog("_DOPOST_" & ex.Message, 0)
        End Try
    End Sub

    Public Sub PostToPayroll()

    End Sub
    ''' <summary>
    ''' Runs posting, then hands over to PostToPayroll only when the payroll link is on.
    ''' </summary>
    Public Sub StartDoPost()

        Me.DoPost()
        If SetupData.LinkToPayroll Then Me.PostToPayroll()

    End Sub
    ''' <summary>
    ''' Refuses to run for an unregistered copy: ErrorMessage is set, it returns False, and the
    ''' ByRef counters are left as they were. Otherwise it zeroes the counters, runs Initialize and
    ''' posting, and returns True whatever Initialize reported, so callers read ErrorMessage and the
    ''' counters for the outcome.
    ''' </summary>
    Public Function PostTransActions(ByVal ResetCounters As Boolean, ByVal pUser_ID As Integer, ByVal Isregistered As Boolean, ByRef UnPostedDelayedRecords As Integer, ByRef UnPostedOveRecords As Integer, ByRef Unpostedrecords As Integer, ByRef Uncompletedrecords As Integer, ByVal RightLeft As Boolean) As Boolean
        Dim msgUnregA As String = "هذه النسخة غير مرخصة"
        Dim msgUnregE As String = "This is Unregistered Copy,for show only."
        If Isregistered = False Then
            Me.ErrorMessage = T11.IIf(RightLeft, msgUnregA, msgUnregE)
            PostTransActions = False
            Exit Function
        End If
        UnPostedDelayedRecords = 0
        UnPostedOveRecords = 0
        Unpostedrecords = 0
        Uncompletedrecords = 0


        ' The Boolean returned by Initialize is not checked, so StartDoPost runs even when
        ' Initialize found nothing to post.
        Me.Initialize(RightLeft)
        'Run exceplicitly
        Me.StartDoPost()
        ' The counters DoPost left in the fields go back to the caller.
        UnPostedDelayedRecords = Me.UnPostedDelayedRecords
        UnPostedOveRecords = Me.UnPostedOveRecords
        Unpostedrecords = Me.Unpostedrecords
        Uncompletedrecords = Me.Uncompletedrecords
        PostTransActions = True
    End Function
End Class ' TranactionsPost
