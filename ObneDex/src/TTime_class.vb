Imports System.Data.SqlClient
Imports EO.Web
Imports FastReport.Utils
''' <summary>
''' Holds one employee's schedule state, so Emp_id must be set before FillTimes or PostPermition is
''' called. ReadTimes loads the weekly table into Days. FillTimes copies one day's periods from Days
''' into the T fields. PostPermition turns those periods into Emp_Trans rows through TimeAddRecord.
''' </summary>
Public Class TTime_class
    Inherits GenTypes
    Public Emp_id, CLName As String
    ''' <summary>
    ''' T1a..T4b hold the start and end of up to four periods for the date last given to FillTimes;
    ''' all are zero on a holiday, on leave, or when the employee has no Dur_id.
    ''' </summary>
    Public Dur_id, T1a, T1b, T2a, T2b, T3a, T3b, T4a, T4b As Integer
    ''' <summary>
    ''' Bounds 0 to 7 give eight slots, but only indices 1 to 7 are used, keyed by the weekday from
    ''' nDay_of_Week.
    ''' </summary>
    Public Days(7) As GenTypes.TDays_Dur
    Dim DBConn As SqlConnection
    ''' <summary>
    ''' Trans_id comes from GetNextID filtered to this employee and date, so several rows on the
    ''' same day get distinct ids; Dur_id is read from Employees at insert time, not from the class
    ''' field.
    ''' </summary>
    Sub TimeAddRecord(ByVal Emp_id As String, ByVal T1 As Integer, ByVal T2 As Integer, ByVal TransDate As Integer, ByVal Permission As Integer, ByVal ManualEdit As Integer, ByVal Posted As Integer, ByVal Check_in As Integer, ByVal Check_out As Integer, ByVal Remarks As String)
        Dim EmpIdText As String = EmpIdLiteral(Emp_id)
        Dim TransId As Integer = T11_AdoDB.GetNextID("Emp_Trans", "Trans_id", "(Emp_id=" & EmpIdText & ") And (Trans_date=" & T11.Asstring(TransDate) & ")")
        Dim Dur_id As Integer = T11_AdoDB.DLookup("Employees", "Dur_id", "Emp_ID=" & EmpIdText)
        ' Doubling each apostrophe keeps Remarks inside its quoted literal; the numeric values are
        ' written unquoted.
        Dim sSQl As String = "Insert Into Emp_Trans (Emp_id, Trans_date, Trans_id, Time_in, Time_out, Check_in, Check_out,Dur_id, Posted, ManualEdit, Permission, Remarks) Values (" & EmpIdText & "," & T11.Asstring(TransDate) & "," & T11.IntToStr(TransId) & "," & T11.Asstring(T1) & ", " & T11.Asstring(T2) & ", " & T11.Asstring(Check_in) & ", " & T11.Asstring(Check_out) & ", " & T11.Asstring(Dur_id) & "," & T11.Asstring(Posted) & "," & T11.Asstring(ManualEdit) & "," & T11.Asstring(Permission) & ",'" & Replace(Remarks, "'", "''") & "' )"
        T11_AdoDB.Excute_SQL(DBConn, sSQl)
    End Sub 'TimeAddRecord
    ''' <summary>
    ''' Parses with the invariant culture and Float style and re-emits the number, so " 42 " becomes
    ''' "42" and "1e3" becomes "1000"; non-numeric text throws before any SQL is built.
    ''' </summary>
    Private Function EmpIdLiteral(ByVal Value As String) As String
        Dim Number As Decimal
        If Not Decimal.TryParse(Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, Number) Then
            Throw New ArgumentException("Employee id must be numeric.")
        End If
        Return Number.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
    ''' <summary>
    ''' Returns False when Times_b is empty or has no row for DurID and the weekday of ADate;
    ''' otherwise fills Time_b from the first matching row.
    ''' </summary>
    Function LocateTimes_b(ByVal Emp_id As Double, ByVal ADate As Integer, ByVal DurID As Integer, ByVal Time_b As GenTypes.TTimes_B) As Boolean
        Dim DTime_b As DataTable = T11_AdoDB.OpenRecordSet("Select * From Times_b Order By Dur_id, Day_id")
        Dim inDayinWeek As Integer = T11.nDay_of_Week(ADate)
        If DTime_b.Rows.Count <= 0 Then Return False
        Dim Row_Array() As DataRow = Nothing
        If (Not T11_AdoDB.LocateDatatable(DTime_b, "(Dur_id=" & T11.Asstring(DurID) & ")and (Day_id=" & T11.Asstring(inDayinWeek) & ")", Row_Array)) Then Return False

        Dim Row_Local As DataRow = Row_Array(0)
        ' OpenShift is True only when the Times_a Shift_Type for this duration equals 2.
        Time_b.OpenShift = T11_AdoDB.DLookup("Times_a", "Shift_Type", "Dur_id=" & T11.IntToStr(DurID)) = 2
        Time_b.nStart_1 = T11.IIf(Row_Local("nStart_1") Is Nothing, 0, T11.AsIntegerF(Row_Local("nStart_1")))
        Time_b.nStart_2 = T11.IIf(Row_Local("nStart_2") Is Nothing, 0, T11.AsIntegerF(Row_Local("nStart_2")))
        Time_b.nStart_3 = T11.IIf(Row_Local("nStart_3") Is Nothing, 0, T11.AsIntegerF(Row_Local("nStart_3")))
        Time_b.nStart_4 = T11.IIf(Row_Local("nStart_4") Is Nothing, 0, T11.AsIntegerF(Row_Local("nStart_4")))
        Time_b.nEnd_1 = T11.IIf(Row_Local("nEnd_1") Is Nothing, 0, T11.AsIntegerF(Row_Local("nEnd_1")))
        Time_b.nEnd_2 = T11.IIf(Row_Local("nEnd_2") Is Nothing, 0, T11.AsIntegerF(Row_Local("nEnd_2")))
        Time_b.nEnd_3 = T11.IIf(Row_Local("nEnd_3") Is Nothing, 0, T11.AsIntegerF(Row_Local("nEnd_3")))
        Time_b.nEnd_4 = T11.IIf(Row_Local("nEnd_4") Is Nothing, 0, T11.AsIntegerF(Row_Local("nEnd_4")))
        Time_b.Next_Day_nEnd = T11.IIf(Row_Local("Next_Day_nEnd") Is Nothing, 0, T11.AsIntegerF(Row_Local("Next_Day_nEnd")))
        Time_b.Dur_ID = DurID
        Time_b.Day_id = inDayinWeek
        Time_b.Is_Vac = T11.AsBooleanF(Row_Local("Is_Vac"))
        Time_b.IS_OverLap = T11.AsBooleanF(Row_Local("IS_OverLap"))
        ' An overlapping day with no Next_Day_nEnd of its own borrows that value from the previous
        ' weekday's row; day 1 wraps to day 7.
        If Time_b.IS_OverLap And Time_b.Next_Day_nEnd = 0 Then
            Dim PrevDay As Integer = inDayinWeek - 1
            If PrevDay < 1 Then PrevDay = 7
            If T11_AdoDB.LocateDatatable(DTime_b, "(Dur_id=" & T11.Asstring(DurID) & ")and (Day_id=" & T11.Asstring(PrevDay) & ")", Row_Array) Then
                Row_Local = Row_Array(0)
                ' A DBNull in the previous day's row yields 0.
                Time_b.Next_Day_nEnd = If(IsDBNull(Row_Local("Next_Day_nEnd")), 0, T11.AsIntegerF(Row_Local("Next_Day_nEnd")))
            End If
            T11_AdoDB.LocateDatatable(DTime_b, "(Dur_id=" & T11.Asstring(DurID) & ")and (Day_id=" & T11.Asstring(inDayinWeek) & ")", Row_Array)
            Row_Local = Row_Array(0)

        End If
        Return True
    End Function 'LocateTimes_b


    ''' <summary>
    ''' Order matters: the Dur_id lookup, then ReadTimes, then date splitting, the public-holiday
    ''' check, the leave check, and finally the weekday copy; any early exit leaves every T field
    ''' zero.
    ''' </summary>
    Sub FillTimes(ByVal CurDate As Integer)
        If Emp_id = "" Then Exit Sub
        Dim YYYYMMDD As Integer
        Dim iDay As Integer

        Dim M_Y, DayId, Index, VacDayId As Integer
        Dim EM As Double
        Dim Start_Date, Start_YYYYMMDD, End_Date As Integer
        Dim VacDays As Integer

        ' EmpIdLiteral throws for a non-numeric Emp_id before any field changes.
        Dim Duration As Integer = T11_AdoDB.DLookup("Employees", "Dur_id", "Emp_id= " & EmpIdLiteral(Emp_id))
        ' With no Dur_id all T fields are cleared.
        If Duration = 0 Then
            T1a = 0 : T1b = 0 : T2a = 0 : T2b = 0 : T3a = 0 : T3b = 0 : T4a = 0 : T4b = 0
            Exit Sub
        End If
        Dur_id = Duration

        ReadTimes(Duration)
        ' CurDate is YYYYMMDD. The divisions are floating and CInt rounds, but the fractions stay
        ' below .5: month 12, day 31 gives .1231 and then 12.31, so both round down like
        ' truncation.
        YYYYMMDD = CInt(CurDate / 10000)
        M_Y = YYYYMMDD * 10000
        M_Y = CInt((CurDate - M_Y) / 100)
        DayId = CurDate Mod 100
        ' Rebuilding the date through EncodeDate and DateToInt hands nDay_of_Week a normalized
        ' integer.
        Start_YYYYMMDD = T11.DateToInt(T11.EncodeDate(YYYYMMDD, M_Y, DayId))
        iDay = T11.nDay_of_Week(Start_YYYYMMDD)

        ' Each Table_01 row is a month/day pair matched in any year; a match zeroes all periods.
        Dim DVacs As DataTable = T11_AdoDB.OpenRecordSet("Select Month_id, Day_id From Table_01 Order By Vac_id")
        Dim Run_On_Vacs As DataRow = Nothing
        If Not DVacs Is Nothing Then
            For Each Run_On_Vacs In DVacs.Rows
                Index = Run_On_Vacs.Item(0)
                VacDayId = Run_On_Vacs.Item(1)
                If (Index = M_Y) And (VacDayId = DayId) Then
                    T1a = 0 : T1b = 0 : T2a = 0 : T2b = 0 : T3a = 0 : T3b = 0 : T4a = 0 : T4b = 0
                    Exit Sub
                End If
            Next
        End If

        ' Every Emp_Vac row is read and filtered here. A leave covers ndate through ndate plus
        ' Days minus 1 inclusive, so Days=1 covers only the start date and Days=3 covers two more.
        DVacs = T11_AdoDB.OpenRecordSet("Select emp_id,ndate,Days From Emp_Vac")
        If Not DVacs Is Nothing Then
            For Each Run_On_Vacs In DVacs.Rows
                EM = Run_On_Vacs.Item(0)
                Start_Date = Run_On_Vacs.Item(1)
                VacDays = Run_On_Vacs.Item(2)
                Dim N As Date = T11.IntToDate(Start_Date)
                End_Date = T11.DateToInt(T11.IncDay(N, VacDays - 1))
                ' The employee match is numeric, using Val(Emp_id).
                If (EM = Val(Emp_id)) And (CurDate >= Start_Date) And (CurDate <= End_Date) Then
                    T1a = 0 : T1b = 0 : T2a = 0 : T2b = 0 : T3a = 0 : T3b = 0 : T4a = 0 : T4b = 0
                    Exit Sub
                End If
            Next
        End If

        ' An out-of-range weekday above 7 wraps to 1.
        If iDay > 7 Then iDay = 1
        ' When ReadTimes found fewer than seven rows, Days still holds the zeros from
        ' ResetTDays_Dur, so every T field becomes 0.
        T1a = Days(iDay).TStart(1)
        T1b = Days(iDay).TEnd(1)
        T2a = Days(iDay).TStart(2)
        T2b = Days(iDay).TEnd(2)
        T3a = Days(iDay).TStart(3)
        T3b = Days(iDay).TEnd(3)
        T4a = Days(iDay).TStart(4)
        T4b = Days(iDay).TEnd(4)
    End Sub 'FillTimes
    ''' <summary>
    ''' ReDim without Preserve replaces each array with a fresh zeroed one of bounds 0 to 4; slot 0
    ''' is unused.
    ''' </summary>
    Sub ResetTDays_Dur()
        For i As Integer = 1 To 7
            ReDim Days(i).TStart(4)
            ReDim Days(i).TEnd(4)
            ReDim Days(i).TLate(4)
            ReDim Days(i).TEarly(4)
            ReDim Days(i).BeginIn(4)
            ReDim Days(i).EndIn(4)
            ReDim Days(i).BeginOut(4)
            ReDim Days(i).EndOut(4)
        Next
    End Sub
    ''' <summary>
    ''' Rows are mapped by position, so row L-1 in Day_id order goes to Days(L) whatever its Day_id
    ''' is.
    ''' </summary>
    Sub ReadTimes(ByVal DurID As Integer)
        Dim DDur As DataTable
        Dim Row_Local As DataRow = Nothing
        ResetTDays_Dur()
        DDur = T11_AdoDB.OpenRecordSet("Select Day_id, Is_Vac, nStart_1, " _
      & "nStart_2, nStart_3, nStart_4, nEnd_1, " _
      & "nEnd_2, nEnd_3, nEnd_4, Late_1, " _
      & "Late_2, Late_3, Late_4, Early_1, " _
      & "Early_2, Early_3, Early_4, Total_duty From Times_b Where Dur_id=" & T11.Asstring(DurID) & " Order By Day_id")

        If DDur Is Nothing Then Exit Sub
        ' With fewer than seven rows, Days stays fully zeroed.
        If DDur.Rows.Count < 7 Then Exit Sub

        For L As Integer = 1 To 7
            ' Column offsets follow the select list: 1 is Is_Vac, 2-5 nStart, 6-9 nEnd, 10-13
            ' Late, 14-17 Early and 18 Total_duty; i=1 plus 1 reads nStart_1.
            Row_Local = DDur.Rows(L - 1)
            Days(L).Is_Vac = Row_Local(1)
            Days(L).Total_duty = Row_Local(18)
            For i As Integer = 1 To 4
                Days(L).TStart(i) = T11.AsIntegerF(Row_Local(i + 1))
            Next
            For i As Integer = 1 To 4
                Days(L).TEnd(i) = T11.AsIntegerF(Row_Local(i + 5))
            Next
            For i As Integer = 1 To 4
                Days(L).TLate(i) = T11.AsIntegerF(Row_Local(i + 9))
            Next
            For i As Integer = 1 To 4
                Days(L).TEarly(i) = T11.AsIntegerF(Row_Local(i + 13))
            Next

        Next
    End Sub 'ReadTimes
    ''' <summary>
    ''' The quota counts Emp_Trans rows with nonzero Permission in the calendar year of Trans_Date.
    ''' A whole-day permission can add up to four rows, and a YearPermissions of 0 blocks every
    ''' post.
    ''' </summary>
    Sub PostPermition(ByVal Trans_Date As Integer, ByVal Whole_Day As Boolean, ByVal Remarks As String, ByVal TimeIn As String, ByVal TimeOut As String)
        Dim EmpIdText As String = EmpIdLiteral(Emp_id)
        Dim MaxOfYearPermission As Integer = T11_AdoDB.DLookup("Employees", "YearPermissions", "Emp_id=" & EmpIdText)
        Dim TransDate As Date = T11.IntToDate(Trans_Date)
        Dim intYear As Integer = T11.YearOf(TransDate)
        ' Comparing YYYY0101 and YYYY1231 numerically against Trans_date bounds the count to that
        ' year.
        Dim sFromDate As String = T11.IntToStr(intYear) & "0101"
        Dim sToDate As String = T11.IntToStr(intYear) & "1231"
        Dim Dc As Integer = T11_AdoDB.DCount("Emp_Trans", "(Emp_id=" & EmpIdText & ") And (Permission<>0) And(Trans_date >= " & sFromDate & ") And (Trans_date <= " & sToDate & ")")
        If Dc >= MaxOfYearPermission Then Exit Sub
        Try
            Dim inDate As Integer = T11.DateToInt(TransDate)
            ' FillTimes sets the T fields for this date; on a holiday or leave day they are all
            ' zero, so whole-day mode inserts nothing.
            FillTimes(inDate)
            If Whole_Day Then
                ' Flags passed are Permission=1, ManualEdit=1, Posted=0, Check_in=1 and
                ' Check_out=1; a period is skipped only when its start and end sum to zero.
                If T1a + T1b > 0 Then TimeAddRecord(Emp_id, T1a, T1b, inDate, 1, 1, 0, 1, 1, Remarks)
                If T2a + T2b > 0 Then TimeAddRecord(Emp_id, T2a, T2b, inDate, 1, 1, 0, 1, 1, Remarks)
                If T3a + T3b > 0 Then TimeAddRecord(Emp_id, T3a, T3b, inDate, 1, 1, 0, 1, 1, Remarks)
                If T4a + T4b > 0 Then TimeAddRecord(Emp_id, T4a, T4b, inDate, 1, 1, 0, 1, 1, Remarks)
            Else
                ' The time text is parsed and converted to a minute index, then round-tripped
                ' through a string to an integer.
                Dim T1 As Integer = T11.StrToInt(T11.Asstring(T11.TimeToMinIndex(T11.TimeToInt(T11.STrToTime(TimeIn)))))
                Dim T2 As Integer = T11.StrToInt(T11.Asstring(T11.TimeToMinIndex(T11.TimeToInt(T11.STrToTime(TimeOut)))))
                TimeAddRecord(Emp_id, T1, T2, inDate, 1, 1, 0, 1, 1, Remarks)
            End If
        Catch ex As Exception
            ' Errors raised inside the Try, including a bad Emp_id caught by FillTimes, are logged
            ' and not rethrown; the EmpIdLiteral call above the Try still propagates.
            T11.AddToLog(ex.Message, 0)
        End Try

    End Sub 'PostPermition
End Class
