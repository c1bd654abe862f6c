''' <summary>
''' Finds the employees absent on each working day of a date range and turns them into report rows.
''' GenData loads yearly fixed holidays, weekly days off per schedule (Dur_id) and employee
''' vacations into the public arrays. For each date that is not a holiday, it queries employees with
''' no attendance and no transactions, and keeps in EData those not on a weekly day off or vacation.
''' When IsSumaryRep is set, GenData also totals each employee's absent dates into TAbs. FillEmpDb
''' must run afterwards with the same IsSumaryRep value, and copies either TAbs or EData into a
''' DataTable. Both methods report progress when a progress bar is given.
''' </summary>
Public Class Employee_Absence_Record
    Inherits GenTypes

    ''' <summary>
    ''' One absent employee on one date; TheDate is a yyyymmdd integer.
    ''' </summary>
    Public Structure TEData_
        Public TheDate As Integer
        Public TheEmp As Double
        Public TheName As String
        Public TheFirm As String
    End Structure

    ''' <summary>
    ''' One employee with the number of EData entries that carry that employee's id.
    ''' </summary>
    Public Structure TTAbs_
        Public TheEmp As Double
        Public TheName As String
        Public TheFirm As String
        Public Totaldays As Integer
    End Structure

    ''' <summary>
    ''' A holiday fixed by month and day, so it recurs in every year.
    ''' </summary>
    Public Structure THDays_
        Public Month_id As Byte
        Public Day_id As Byte
    End Structure
    ''' <summary>
    ''' A weekly day off for one schedule; Day_id uses the numbering GenData computes, 1 for
    ''' Saturday to 7 for Friday.
    ''' </summary>
    Public Structure TWDays_
        Public Dur_id As Integer
        Public Day_id As Byte
    End Structure


    ''' <summary>
    ''' A vacation of Days days starting on nDate, a yyyymmdd integer.
    ''' </summary>
    Public Structure TVdays_
        Public Emp_id As Double
        Public nDate As Integer
        Public Days As Integer
    End Structure
    ''' <summary>
    ''' Chooses the summary path (TAbs) over the per-date path (EData) in both GenData and
    ''' FillEmpDb, so it must not change between the two calls.
    ''' </summary>
    Public IsSumaryRep As Boolean
    ''' <summary>
    ''' Filled by GenData and read by FillEmpDb; each GenData call replaces them.
    ''' </summary>
    Public HDays() As THDays_, WDays() As TWDays_, Vdays() As TVdays_, EData() As TEData_
    Public TAbs() As TTAbs_


    ''' <summary>
    ''' The vacation covers nDate through nDate + Days - 1: a start on the 10th with Days 3 covers
    ''' the 10th, 11th and 12th. With Days 0 the end falls before the start, so no date matches. An
    ''' nDate that is no date becomes 30/12/1899.
    ''' </summary>
    Public Function IsEmpVacation(ByVal Emp_id As Double, ByVal EDate As Date, ByVal Vdays() As TVdays_) As Boolean
        Dim i As Integer = Vdays.Count
        For i = 0 To Vdays.Count - 1
            If Vdays(i).Emp_id = Emp_id And EDate >= IntToDate(Vdays(i).nDate) And EDate <= IncDay(IntToDate(Vdays(i).nDate), Vdays(i).Days - 1) Then Return True
        Next
        Return False

    End Function


    ''' <summary>
    ''' Compares only month and day, so a stored entry matches that day in every year; an empty
    ''' array gives False.
    ''' </summary>
    Public Function IsHoliday(ByVal MonthID As Integer, ByVal DayID As Integer, ByVal HDays() As THDays_) As Boolean
        Dim i As Integer, n As Integer, Isld As Boolean = True
        n = (HDays.Count)
        If n > 0 Then
            For i = 0 To n - 1
                If HDays(i).Month_id = MonthID And HDays(i).Day_id = DayID Then
                    Return Isld
                End If
            Next
        End If
        Isld = False
        Return Isld
    End Function


    ''' <summary>
    ''' True when the schedule Durid has DayID as an off day; an empty array gives False.
    ''' </summary>
    Public Function IsWeeklyHoliday(ByVal Durid As Integer, ByVal DayID As Integer, ByVal WDays() As TWDays_) As Boolean
        Dim i As Integer, n As Integer, Isld As Boolean = True
        n = (WDays.Count)
        If n > 0 Then
            For i = 0 To n - 1
                If WDays(i).Dur_id = Durid And WDays(i).Day_id = DayID Then
                    Return Isld
                End If
            Next
        End If
        Isld = False
        Return Isld
    End Function

    Public Sub Fill_Holiday(ByRef HDays() As THDays_)
        ' Month_id and Day_id are Byte, so a stored value outside 0 to 255 throws on assignment.
        ' Zero rows leave an empty array, and a Nothing result leaves HDays as it was.
        Dim RecSet As DataTable = OpenRecordSet("Select Month_id, Day_id From Table_01 Order By Vac_id")
        If RecSet Is Nothing Then Exit Sub
        ReDim HDays(RecSet.Rows.Count - 1)
        Dim i As Integer = -1
        For Each rRec As DataRow In RecSet.Rows
            i += 1
            HDays(i).Month_id = AsIntegerF(rRec(0))
            HDays(i).Day_id = AsIntegerF(rRec(1))
        Next
        RecSet.Dispose()
    End Sub

    ''' <summary>
    ''' Cri is added as raw SQL, joined with And to the Is_Vac test on Times_b columns.
    ''' </summary>
    Public Sub FillWeeklyHoliday(ByRef WDays() As TWDays_, Optional ByVal Cri As String = "")
        Dim RecSet As DataTable
        If Cri = "" Then
            RecSet = OpenRecordSet("Select Dur_id, Day_id From Times_b Where Is_Vac=" & Asstring(TRUE_VALUE))
        Else
            RecSet = OpenRecordSet("Select Dur_id, Day_id From Times_b Where (Is_Vac=" & Asstring(TRUE_VALUE) & ") and " & Cri)
        End If
        If RecSet Is Nothing Then
            Exit Sub
        End If
        ReDim WDays(RecSet.Rows.Count - 1)
        Dim i As Integer = -1
        For Each rRec As DataRow In RecSet.Rows
            i += 1
            WDays(i).Dur_id = AsIntegerF(rRec(0))
            WDays(i).Day_id = AsIntegerF(rRec(1))
        Next
        RecSet.Dispose()
    End Sub

    ''' <summary>
    ''' Only emp_id, ndate and Days are kept; the other selected columns are not read.
    ''' </summary>
    Public Sub Fill_EmpVacation(ByRef Vdays() As TVdays_, Optional ByVal Cri As String = "")
        Dim RecSet As DataTable
        If Cri = "" Then
            RecSet = OpenRecordSet("Select emp_id,ndate,Days,Vac_Type,Trans_Type,Vac_Desc From Emp_Vac")
        Else
            RecSet = OpenRecordSet("Select emp_id,ndate,Days,Vac_Type ,Trans_Type,Vac_Desc  From Emp_Vac Where " & Cri)
        End If
        If RecSet Is Nothing Then
            Exit Sub
        End If
        ReDim Vdays(RecSet.Rows.Count - 1)
        Dim i As Integer = -1
        For Each rRec As DataRow In RecSet.Rows
            i += 1
            Vdays(i).Emp_id = AscurrencyF(rRec(0))
            Vdays(i).nDate = AsIntegerF(rRec(1))
            Vdays(i).Days = AsIntegerF(rRec(2))
        Next
        RecSet.Dispose()
    End Sub
    ''' <summary>
    ''' DayOfWeek gives 1 for Sunday to 7 for Saturday. Adding 1 and wrapping 8 to 1 gives Saturday
    ''' 1, Sunday 2 … Friday 7, and either branch gives the same number.
    ''' </summary>
    Function GetDayNo(ByVal Trans_Date As Date) As Integer
        Dim i As Integer = 0
        If IsHijri(DateToInt(Trans_Date)) Then
            i = DayOfWeek(Trans_Date)
            i = i + 1
        Else
            i = DayOfWeek(Trans_Date)
            i = i + 1
        End If
        If i > 7 Then
            i = 1
        End If
        Return i
    End Function
    Sub GenData(ByVal cri As String, ByVal FromDate As Integer, ByVal ToDate As Integer, _
       ByRef sender As EO.Web.ProgressBar, ByRef e As EO.Web.ProgressTaskEventArgs)
        Dim i As Integer, FromDt As Date, ToDt As Date, TempDate As Date, _
            y As Integer, m As Integer, d As Integer
        Dim u As String, sql As String = cri
        Dim RecSet As DataTable
        Dim CurEmp As Object, EmpRec As DataRow
        Dim nId As Integer, j As Integer
        Dim iCount As Integer
        ' Same loading as Fill_Holiday, repeated here into the class field HDays.
        RecSet = OpenRecordSet("Select Month_id, Day_id From Table_01 Order By Vac_id")
        If Not RecSet Is Nothing Then
            ReDim HDays(RecSet.Rows.Count - 1)
            nId = -1
            For Each rRec As DataRow In RecSet.Rows
                nId += 1
                HDays(nId).Month_id = AsIntegerF(rRec(0))
                HDays(nId).Day_id = AsIntegerF(rRec(1))
            Next
            RecSet.Dispose()
        End If
        If cri = "" Then
            RecSet = OpenRecordSet("Select Dur_id, Day_id From Times_b Where Is_Vac=" & Asstring(TRUE_VALUE))
        Else
            ' Here cri filters Employees, and only the schedules of the matching employees are
            ' kept.
            RecSet = OpenRecordSet("Select Dur_id, Day_id From Times_b Where (Is_Vac=" & Asstring(TRUE_VALUE) & ") and Dur_id In (Select Dur_id From Employees Where " & cri & ")")
        End If
        If Not RecSet Is Nothing Then
            ReDim WDays(RecSet.Rows.Count - 1)
            nId = -1
            For Each rRec As DataRow In RecSet.Rows
                nId += 1
                WDays(nId).Dur_id = AsIntegerF(rRec(0))
                WDays(nId).Day_id = AsIntegerF(rRec(1))
            Next
            RecSet.Dispose()
        End If

        If cri = "" Then
            RecSet = OpenRecordSet("Select emp_id,ndate,Days From Emp_Vac")
        Else
            ' Vacations are limited to employees that match cri.
            RecSet = OpenRecordSet("Select emp_id,ndate,Days From Emp_Vac Where emp_id In (Select Emp_id From Employees Where " & cri & ")")
        End If
        If Not RecSet Is Nothing Then
            ReDim Vdays(RecSet.Rows.Count - 1)
            nId = -1
            For Each rRec As DataRow In RecSet.Rows
                nId += 1
                Vdays(nId).Emp_id = AscurrencyF(rRec(0))
                Vdays(nId).nDate = AsIntegerF(rRec(1))
                Vdays(nId).Days = AsIntegerF(rRec(2))
            Next
            RecSet.Dispose()
        End If

        ' Starts with one slot; the per-date ReDim Preserve and the final trim set the real size.
        ReDim EData(0)

        ' The original criterion stays in sql for the summary query. The " And " form is appended
        ' inside both subqueries below.
        If Not cri = "" Then cri = " And " & cri

        j = 0
        FromDt = IntToDate(FromDate)
        ToDt = IntToDate(ToDate)

        TempDate = FromDt
        ' Swaps a reversed range so the loop always runs upward.
        If FromDt > ToDt Then
            FromDt = ToDt
            ToDt = TempDate
            TempDate = FromDt
        End If

        Do While TempDate <= ToDt
            DecodeDate(TempDate, y, m, d)
            ' A fixed holiday skips the date for every employee before any query runs.
            If IsHoliday(m, d, HDays) Then
                TempDate = IncDay(TempDate, 1)
                Continue Do
            End If
            ' Same numbering as GetDayNo: Saturday 1 … Friday 7, to match Times_b.Day_id.
            d = nDayofWeek(TempDate)
            d = d + 1
            If d > 7 Then d = 1
            ' Employees count as absent when no Emp_days row for the date has Total_Duty +
            ' Total_Late + Total_Over above 0, and no Emp_Trans row has that Trans_Date. Dates are
            ' compared as yyyymmdd integers.
            u = "Select Employees.Emp_id, Employees.Dur_id, Employees.Name_a, Employees.Name_e,Firms.Name_a, Firms.Name_e " & _
                "From ( Employees " & _
                "Inner Join Firms ON (Employees.Firm_id=Firms.Firm_id) )  " & _
                "Where " & _
                "((Emp_id Not In (Select Emp_id From Emp_days Where ((Total_Duty + Total_Late + Total_Over )>0 ) And nDate=" & _
                IntToStr(DateToInt(TempDate)) & ")" & cri & _
                ") And " & _
                "(Emp_id Not In (Select Emp_id From Emp_Trans Where (Trans_Date=" & _
                IntToStr(DateToInt(TempDate)) & ")" & cri & _
                ")))"
            RecSet = OpenRecordSet(u)

            ' Makes room for every row of this date after the j entries kept so far. Unused slots
            ' are cut by the next date's ReDim or by the final trim.
            ReDim Preserve EData(j + RecSet.Rows.Count - 1)
            i = 0
            iCount = 0
            If Not sender Is Nothing Then e.UpdateProgress(0, "Running...")


            For Each CurEmp In RecSet.Rows
                If Not sender Is Nothing Then
                    ' Exit For ends only this date's rows; each later date re-enters and leaves at
                    ' its first row, so the rows already gathered are still returned.
                    If e.IsStopped Then
                        Exit For
                    End If
                End If
                i += 1
                iCount += 1
                If Not sender Is Nothing Then
                    ' The counter wraps at the bar's maximum, so the bar cycles rather than
                    ' overflowing.
                    If iCount >= sender.Maximum Then iCount = 0
                    e.UpdateProgress(iCount, "operating ....")
                End If
                ' Only employees who are neither on a weekly day off for their schedule nor on
                ' vacation that date are recorded.
                If IsWeeklyHoliday(AsIntegerF(CurEmp(1)), d, WDays) Or IsEmpVacation(AscurrencyF(CurEmp(0)), TempDate, Vdays) Then
                Else

                    EData(j).TheDate = DateToInt(TempDate)
                    EData(j).TheEmp = AscurrencyF(CurEmp(0))
                    ' Columns 2 and 4 hold the Arabic names, 3 and 5 the English names.
                    If IsArabic() Then
                        EData(j).TheName = Asstring(CurEmp(2))
                        EData(j).TheFirm = Asstring(CurEmp(4))
                    Else
                        EData(j).TheName = Asstring(CurEmp(3))
                        EData(j).TheFirm = Asstring(CurEmp(5))
                    End If
                    Inc(j, 1)
                End If

            Next
            RecSet.Dispose()
            TempDate = IncDay(TempDate, 1)
        Loop
        ' Drops the unfilled slots; with j = 0 this leaves an empty array.
        ReDim Preserve EData(j - 1)
        RecSet = Nothing

        If IsSumaryRep Then
            If Not sql = "" Then
                sql = " Where " & sql
            End If
            ' Lists every employee that matches the original criterion, including employees never
            ' absent, who get Totaldays 0.
            u = "Select Emp_id, Employees.Name_a, Employees.Name_e ,Firms.Name_a,Firms.Name_e " & _
                "From ( Employees " & _
                "Inner join Firms ON (Employees.Firm_id=Firms.Firm_id) ) " & sql

            RecSet = OpenRecordSet(u)
            If RecSet Is Nothing Then Exit Sub
            ReDim TAbs(RecSet.Rows.Count - 1)
            i = -1
            iCount = 0
            If Not sender Is Nothing Then e.UpdateProgress(0, "Running...")
            For Each EmpRec In RecSet.Rows
                i += 1
                iCount += 1
                If Not sender Is Nothing Then
                    If iCount >= sender.Maximum Then iCount = 0
                    e.UpdateProgress(iCount, "operating ....")
                End If


                TAbs(i).TheEmp = AscurrencyF(EmpRec(0))
                TAbs(i).Totaldays = 0
                If IsArabic() Then
                    TAbs(i).TheName = Asstring(EmpRec(1))
                    TAbs(i).TheFirm = Asstring(EmpRec(3))
                Else
                    TAbs(i).TheName = Asstring(EmpRec(2))
                    TAbs(i).TheFirm = Asstring(EmpRec(4))
                End If


                ' Reuses j and scans all of EData for each employee. An employee found on three
                ' absent dates gets 3.
                For j = 0 To EData.Count - 1
                    If TAbs(i).TheEmp = EData(j).TheEmp Then TAbs(i).Totaldays += 1
                Next

            Next
            If Not sender Is Nothing Then e.UpdateProgress(sender.Maximum, "The task is done!")
            RecSet.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Adds only the missing columns, except Totaldays, which is added on every call.
    ''' </summary>
    Public Sub initEmpRecDB(ByRef DsEmpList As DataTable)
        ' The new table reaches the caller only through this ByRef parameter. FillEmpDb passes its
        ' own ByVal copy, so FillEmpDb's callers must pass an existing table to see the rows.
        If DsEmpList Is Nothing Then
            DsEmpList = New DataTable

        End If
        If Not ColumnExist_in_Datatable(DsEmpList, "Emp_id") Then AddCalulatedField(DsEmpList, "Emp_id", "System.Double")
        If Not ColumnExist_in_Datatable(DsEmpList, "EmpName") Then AddCalulatedField(DsEmpList, "EmpName", "System.String")
        If Not ColumnExist_in_Datatable(DsEmpList, "FirmName") Then AddCalulatedField(DsEmpList, "FirmName", "System.String")
        If Not ColumnExist_in_Datatable(DsEmpList, "DateName") Then AddCalulatedField(DsEmpList, "DateName", "System.String")
        AddCalulatedField(DsEmpList, "Totaldays", "System.Int32")
    End Sub

    ''' <summary>
    ''' Reads the arrays left by GenData, which must run first with the same IsSumaryRep.
    ''' </summary>
    Public Sub FillEmpDb(ByVal DsEmpList As DataTable, ByRef sender As EO.Web.ProgressBar, ByRef e As EO.Web.ProgressTaskEventArgs)
        Dim Cnt As Integer, i As Integer
        Dim CurrentRow As DataRow = Nothing
        initEmpRecDB(DsEmpList)
        If IsSumaryRep Then
            Cnt = 0
            If Not sender Is Nothing Then e.UpdateProgress(0, "Running...")
            For j = 0 To (TAbs.Count - 1)

                Cnt += 1
                If Not sender Is Nothing Then
                    If Cnt >= sender.Maximum Then Cnt = 0
                    e.UpdateProgress(Cnt, "operating ....")
                End If
                ' Employees with no absent days are left out of the summary.
                If TAbs(j).Totaldays < 1 Then GoTo NXT
                CurrentRow = DsEmpList.NewRow
                CurrentRow("Emp_id") = TAbs(j).TheEmp
                CurrentRow("EmpName") = TAbs(j).TheName
                CurrentRow("FirmName") = TAbs(j).TheFirm
                CurrentRow("Totaldays") = TAbs(j).Totaldays
                DsEmpList.Rows.Add(CurrentRow)
NXT:
            Next
            If Not sender Is Nothing Then e.UpdateProgress(sender.Maximum, "The task is done!")
        Else

            ' Initialize variables
            Cnt = 0
            If Not sender Is Nothing Then e.UpdateProgress(0, "Running...")

            For j = 0 To (EData.Count - 1)
                Cnt += 1
                If Not sender Is Nothing Then
                    If Cnt >= sender.Maximum Then Cnt = 0
                    e.UpdateProgress(Cnt, "operating ....")
                End If
                CurrentRow = DsEmpList.NewRow
                CurrentRow("Emp_id") = EData(j).TheEmp
                CurrentRow("EmpName") = EData(j).TheName
                CurrentRow("FirmName") = EData(j).TheFirm
                ' Hijri setups show the date as dd/mm/yyyy; otherwise it is written with weekday
                ' and month names in the current language.
                CurrentRow("DateName") = BiMsg("الموظفين المتغيبين في", "Employees absent in") + " " + IIf(SetupData.UseHijri, DateToString(EData(j).TheDate), DateToWords(EData(j).TheDate))
                ' Detail rows carry one absent date each, so Totaldays is set to 0 there.
                CurrentRow("Totaldays") = 0
                DsEmpList.Rows.Add(CurrentRow)
            Next
            If Not sender Is Nothing Then e.UpdateProgress(sender.Maximum, "The task is done!")

        End If
        ' Sent after either branch, so this text replaces the "task is done" message.
        If Not sender Is Nothing Then e.UpdateProgress(sender.Maximum, "Complete preparing calculation data")

    End Sub

End Class
