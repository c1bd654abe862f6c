Imports System.Web
Imports System.Data.SqlClient

''' <summary>
''' Builds per-employee attendance totals for a date range. The Fill* loaders read holidays, weekly
''' rest days, vacations, vacation types and schedules into the arrays declared below.
''' FillEmpTotalData then walks each employee day by day against those arrays, and FillDsEmpList
''' copies the results into a DataTable. SetEmptyDays separately inserts zero Emp_Days rows for
''' dates that have none.
''' </summary>
Public Class Emp_Calculations
    Inherits GenTypes

    ''' <summary>
    ''' One work schedule. Dur_id identifies it, and Days holds its per-weekday timings, indexed by
    ''' the number GetDayNo returns; ResetTDays_Dur sizes Days to indexes 0 to 7.
    ''' </summary>
    Public Structure  TTimeList
        Dim Dur_id As Integer
        Dim Days() As GenTypes.TDays_Dur
    End Structure

    ''' <summary>
    ''' Schedule table filled by FillGroupsTimes, with one entry per distinct Dur_id.
    ''' FillEmpTotalData reads duty hours from it through FindEmpDurInTimeList, so FillGroupsTimes
    ''' must run first.
    ''' </summary>
    Public TimeList() As TTimeList

    ''' <summary>
    ''' A vacation type with its per-employee tallies. IsEmpVacation increments VacCount for each
    ''' day covered, and ShowVac decides whether FillDsEmpList writes the type into the VacList
    ''' text.
    ''' </summary>
    Public Structure TvacList_
        Dim vacId As Integer
        Dim vacName As String
        Dim VacCount As Integer
        Dim VacAssumed As Integer
        Dim ShowVac As Boolean
    End Structure

    ''' <summary>
    ''' Master list of vacation types loaded by Fill_VacationTypes. FillempVacList copies it into
    ''' each employee's own list, so it has to be loaded before that copy.
    ''' </summary>
    Public vacList() As TvacList_
    ''' <summary>
    ''' A fixed-date holiday given by month and day only, so IsHoliday matches it in every year.
    ''' </summary>
    Public Structure THDays_
        Dim Month_id As Byte
        Dim Day_id As Byte
    End Structure

    ''' <summary>
    ''' A weekly rest day: the weekday number Day_id on which schedule Dur_id is off, as read from
    ''' Times_b rows with Is_Vac true.
    ''' </summary>
    Public Structure TWDays_
        Dim Dur_id As Integer
        Dim Day_id As Byte
    End Structure

    ''' <summary>
    ''' One vacation record. It covers Days consecutive days starting at the integer date nDate, and
    ''' VType is matched against vacId. VTrans_type 1 marks training and 2 marks a business trip.
    ''' </summary>
    Public Structure TVdays_
        Dim Emp_id As Double
        Dim nDate As Integer
        Dim Days As Integer
        Dim VType As Integer
        Dim VDesc As String
        Dim VTrans_type As Integer
    End Structure

    ''' <summary>
    ''' Per-employee totals accumulated by FillEmpTotalData over the requested range and written out
    ''' by FillDsEmpList. VacList holds this employee's own copy of the vacation types with their
    ''' day counts.
    ''' </summary>
    Public Structure TEmpTotalData_
        Dim Emp_id As Double
        Dim Dur_id As Integer
        Dim Emp_NameA As String
        Dim EmpNameE As String
        Dim Badge As String
        Dim countAssumedDay As Integer
        Dim countExactDays As Integer
        Dim CountAbsentDay As Integer
        Dim CountVacDay As Integer
        Dim count_IncompleteDay As Integer
        Dim CountUPVacDay As Integer
        Dim CountAnnualDays As Integer
        Dim TotalPermisionsCount As Integer
        Dim Total_Late As Integer
        Dim ToTal_Over As Integer
        Dim Total_duty As Integer
        Dim Total_HolidayOver As Integer
        Dim Total_Assumed_Vac_Hours As Integer
        Dim Total_Assumed_H_Hours As Integer
        Dim Total_Assumed_Hours As Integer
        Dim Total_DayHoliday As Integer
        Dim Total_DayVac As Integer
        Dim Total_DayTraining As Integer
        Dim Total_DayBusinessTrip As Integer
        Dim Total_DayEarlyExit As Integer
        Dim Total_DayLate As Integer
        Dim VacList As TvacList_()
    End Structure

    ''' <summary>
    ''' Copies field by field. VacList is an array, so dest ends up referring to the same array as
    ''' orgin rather than a separate one; a count changed through one shows in the other.
    ''' </summary>
    Public Sub CopyTEmpTotalData_Rec(ByVal orgin As TEmpTotalData_, ByRef dest As TEmpTotalData_)
        dest.Emp_id = orgin.Emp_id
        dest.Dur_id = orgin.Dur_id
        dest.Emp_NameA = orgin.Emp_NameA
        dest.EmpNameE = orgin.EmpNameE
        dest.Badge = orgin.Badge
        dest.countAssumedDay = orgin.countAssumedDay
        dest.countExactDays = orgin.countExactDays
        dest.CountAbsentDay = orgin.CountAbsentDay
        dest.CountVacDay = orgin.CountVacDay
        dest.count_IncompleteDay = orgin.count_IncompleteDay
        dest.CountUPVacDay = orgin.CountUPVacDay
        dest.CountAnnualDays = orgin.CountAnnualDays
        dest.TotalPermisionsCount = orgin.TotalPermisionsCount
        dest.Total_Late = orgin.Total_Late
        dest.ToTal_Over = orgin.ToTal_Over
        dest.Total_duty = orgin.Total_duty
        dest.Total_HolidayOver = orgin.Total_HolidayOver
        dest.Total_Assumed_Vac_Hours = orgin.Total_Assumed_Vac_Hours
        dest.Total_Assumed_H_Hours = orgin.Total_Assumed_H_Hours
        dest.Total_Assumed_Hours = orgin.Total_Assumed_Hours
        dest.Total_DayHoliday = orgin.Total_DayHoliday
        dest.Total_DayVac = orgin.Total_DayVac
        dest.Total_DayTraining = orgin.Total_DayTraining
        dest.Total_DayBusinessTrip = orgin.Total_DayBusinessTrip
        dest.Total_DayEarlyExit = orgin.Total_DayEarlyExit
        dest.Total_DayLate = orgin.Total_DayLate
        dest.VacList = orgin.VacList
    End Sub

    ''' <summary>
    ''' Resizes to leng elements while keeping existing entries. When orgin is Nothing or leng is 1,
    ''' the array is recreated with default entries and anything it held is dropped. Otherwise
    ''' entries are copied out to temp, the array is reallocated, and they are copied back. Because
    ''' temp must hold every old entry, leng may not be smaller than the current length.
    ''' </summary>
    Public Sub Redim_TEmpTotalData_Rec(ByRef orgin() As TEmpTotalData_, ByVal leng As Integer)
        If orgin Is Nothing Or leng = 1 Then
            ReDim orgin(leng - 1)
        Else
            Dim temp(leng - 1) As TEmpTotalData_
            Dim i, i1 As Integer
            For i = 0 To orgin.Length - 1
                CopyTEmpTotalData_Rec(orgin(i), temp(i))
            Next
            ReDim orgin(leng - 1)
            For i1 = 0 To temp.Length - 1
                CopyTEmpTotalData_Rec(temp(i1), orgin(i1))
            Next
            ReDim temp(-1)
        End If
    End Sub

    ''' <summary>
    ''' Replaces Days with 8 entries (indexes 0 to 7), so weekday numbers up to 7 index it directly.
    ''' Each entry gets eight timing arrays of five slots (indexes 0 to 4), all set to 0.
    ''' FillGroupsTimes fills only slots 1 to 4.
    ''' </summary>
    Public Sub ResetTDays_Dur(ByRef Days() As GenTypes.TDays_Dur)
        ReDim Days(0 To 7)
        Dim DayWeek As Integer
        For DayWeek = 0 To 7
            ReDim Days(DayWeek).TStart(0 To 4)
            ReDim Days(DayWeek).TEnd(0 To 4)
            ReDim Days(DayWeek).TLate(0 To 4)
            ReDim Days(DayWeek).TEarly(0 To 4)
            ReDim Days(DayWeek).BeginIn(0 To 4)
            ReDim Days(DayWeek).EndIn(0 To 4)
            ReDim Days(DayWeek).BeginOut(0 To 4)
            ReDim Days(DayWeek).EndOut(0 To 4)
            Dim i As Integer
            For i = 0 To 4
                Days(DayWeek).TStart(i) = 0
            Next
            For i = 0 To 4
                Days(DayWeek).TEnd(i) = 0
            Next
            For i = 0 To 4
                Days(DayWeek).TLate(i) = 0
            Next
            For i = 0 To 4
                Days(DayWeek).TEarly(i) = 0
            Next
            For i = 0 To 4
                Days(DayWeek).BeginIn(i) = 0
            Next
            For i = 0 To 4
                Days(DayWeek).EndIn(i) = 0
            Next
            For i = 0 To 4
                Days(DayWeek).BeginOut(i) = 0
            Next
            For i = 0 To 4
                Days(DayWeek).EndOut(i) = 0
            Next
        Next
    End Sub

    ''' <summary>
    ''' Deep copy: dest.Days is rebuilt by ResetTDays_Dur and then each timing value is copied
    ''' across, so dest shares no arrays with orgin. orgin.Days must have at least the 8 entries
    ''' dest gets, each with five-slot timing arrays, or the indexing fails.
    ''' </summary>
    Public Sub CopyTTimeListData_Rec(ByVal orgin As TTimeList, ByRef dest As TTimeList)
        dest.Dur_id = orgin.Dur_id
        ResetTDays_Dur(dest.Days)
        Dim i, DayWeek As Integer
        For DayWeek = 0 To dest.Days.Length - 1
            dest.Days(DayWeek).Total_duty = orgin.Days(DayWeek).Total_duty
            dest.Days(DayWeek).Is_Vac = orgin.Days(DayWeek).Is_Vac
            dest.Days(DayWeek).Dur_ID = orgin.Days(DayWeek).Dur_ID
            For i = 0 To 4
                dest.Days(DayWeek).TStart(i) = AsIntegerF(orgin.Days(DayWeek).TStart(i))
            Next
            For i = 0 To 4
                dest.Days(DayWeek).TEnd(i) = AsIntegerF(orgin.Days(DayWeek).TEnd(i))
            Next
            For i = 0 To 4
                dest.Days(DayWeek).TLate(i) = AsIntegerF(orgin.Days(DayWeek).TLate(i))
            Next
            For i = 0 To 4
                dest.Days(DayWeek).TEarly(i) = AsIntegerF(orgin.Days(DayWeek).TEarly(i))
            Next
            For i = 0 To 4
                dest.Days(DayWeek).BeginIn(i) = AsIntegerF(orgin.Days(DayWeek).BeginIn(i))
            Next
            For i = 0 To 4
                dest.Days(DayWeek).EndIn(i) = AsIntegerF(orgin.Days(DayWeek).EndIn(i))
            Next
            For i = 0 To 4
                dest.Days(DayWeek).BeginOut(i) = AsIntegerF(orgin.Days(DayWeek).BeginOut(i))
            Next
            For i = 0 To 4
                dest.Days(DayWeek).EndOut(i) = AsIntegerF(orgin.Days(DayWeek).EndOut(i))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Grows the schedule list to leng entries. With orgin Nothing or leng 1, the list is recreated
    ''' and only its last entry gets a zeroed schedule. Otherwise old entries are deep-copied to
    ''' temp. The new trailing entries in temp have no Days yet, so they are reset before the copy
    ''' back. That leaves each new entry with an 8-day zeroed schedule ready for FillGroupsTimes to
    ''' fill.
    ''' </summary>
    Public Sub Redim_TimeListData_Rec(ByRef orgin() As TTimeList, ByVal leng As Integer)
        If orgin Is Nothing Or leng = 1 Then
            ReDim orgin(leng - 1)
            ResetTDays_Dur(orgin(leng - 1).Days)
        Else
            Dim temp(leng - 1) As TTimeList
            Dim i As Integer
            For i = 0 To orgin.Length - 1
                CopyTTimeListData_Rec(orgin(i), temp(i))
            Next
            ReDim orgin(leng - 1)
            Dim i1 As Integer
            For i1 = 0 To temp.Length - 1
                If temp(i1).Days Is Nothing Then
                    ResetTDays_Dur(temp(i1).Days)
                End If

                CopyTTimeListData_Rec(temp(i1), orgin(i1))
            Next
            ReDim temp(0)
        End If
    End Sub

    Public Sub CopyTVacListData_Rec(ByVal orgin As TvacList_, ByRef dest As TvacList_)
        dest.vacId = orgin.vacId
        dest.vacName = orgin.vacName
        dest.VacCount = orgin.VacCount
        dest.VacAssumed = orgin.VacAssumed
        dest.ShowVac = orgin.ShowVac
    End Sub

    ''' <summary>
    ''' Resizes a vacation-type array by copying entries out to temp and back after reallocation.
    ''' With orgin Nothing or leng 1, the array is recreated with default entries instead.
    ''' </summary>
    Public Sub Redim_TVacListData_Rec(ByRef orgin() As TvacList_, ByVal leng As Integer)
        If orgin Is Nothing Or leng = 1 Then
            ReDim orgin(leng - 1)
        Else
            Dim temp(leng) As TvacList_
            Dim i As Integer

            For i = 0 To orgin.Length - 1
                CopyTVacListData_Rec(orgin(i), temp(i))
            Next
            ReDim orgin(leng)
            Dim i1 As Integer
            For i1 = 0 To temp.Length - 1
                CopyTVacListData_Rec(temp(i1), orgin(i1))
            Next
            ReDim temp(0)
        End If
    End Sub
    ''' <summary>
    ''' Linear search returning the index of the first entry whose vacId equals vactype, or -1 when
    ''' none does (including for an empty list). List must not be Nothing. IsEmpVacation uses this
    ''' to pick the counter to increment.
    ''' </summary>
    Function FindInList(ByVal List() As TvacList_, ByVal vactype As Integer) As Integer
        Dim i As Integer
        FindInList = -1
        For i = 0 To List.Count - 1
            If vactype = List(i).vacId Then
                FindInList = i
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Loads every schedule row from Times_b into TimeList. The ORDER BY Dur_id keeps each
    ''' schedule's rows together, so a new entry is appended only when Dur_id changes from the
    ''' previous row. Without that ordering, one schedule could be split over several entries and
    ''' FindEmpDurInTimeList would see only the first. If the query returns Nothing, TimeList keeps
    ''' its previous content.
    ''' </summary>
    Public Sub FillGroupsTimes()
        Dim dt_ As DataTable
        Dim dr As DataRow
        Dim DayWeek As Integer
        Dim DurID As Integer
        dt_ = OpenRecordSet("Select Day_id, Is_Vac, nStart_1, nStart_2, nStart_3, nStart_4, nEnd_1, nEnd_2, nEnd_3, nEnd_4, Late_1, Late_2, Late_3, Late_4, Early_1, Early_2, Early_3, Early_4, Total_duty ,Dur_id From Times_b  Order By Dur_id, Day_id")
        If dt_ Is Nothing Then Exit Sub
        Dim i, id, id1 As Integer
        Dim code, DurCode As Integer
        code = 0
        ' TimeList is emptied before reloading, so repeated calls replace rather than append.
        TimeList = Nothing
        ReDim TimeList(-1)
        For Each dr In dt_.Rows
            ' code holds the previous row's Dur_id; dr(19) is the Dur_id column, the 20th in the
            ' select list.
            If code <> dr(19) Then
                Redim_TimeListData_Rec(TimeList, TimeList.Count() + 1)
                code = dr(19)
            End If
            id = TimeList.Length - 1
            TimeList(id).Dur_id = AsIntegerF(dr(19))
            ' Day_id is used directly as the index into Days, which has entries 0 to 7.
            DayWeek = AsIntegerF(dr(0))
                TimeList(id).Days(DayWeek).Is_Vac = dr(1)
                TimeList(id).Days(DayWeek).Total_duty = AsIntegerF(dr(18))
                ' Column offsets follow the select list. For i = 1, dr(2) is nStart_1, dr(6) is
                ' nEnd_1, dr(10) is Late_1 and dr(14) is Early_1; for i = 4 they are nStart_4,
                ' nEnd_4, Late_4 and Early_4. Slot 0 and the BeginIn, EndIn, BeginOut and EndOut
                ' arrays stay at 0.
                For i = 1 To 4
                    TimeList(id).Days(DayWeek).TStart(i) = AsIntegerF(dr(i + 1))
                Next
                For i = 1 To 4
                    TimeList(id).Days(DayWeek).TEnd(i) = AsIntegerF(dr(i + 5))
                Next
                For i = 1 To 4
                    TimeList(id).Days(DayWeek).TLate(i) = AsIntegerF(dr(i + 9))
                Next
                For i = 1 To 4
                    TimeList(id).Days(DayWeek).TEarly(i) = AsIntegerF(dr(i + 13))
                Next
                TimeList(id).Days(DayWeek).Dur_ID = AsIntegerF(dr(19))
        Next
    End Sub

    ''' <summary>
    ''' Clears the two counters of each vacation type while keeping ids, names and ShowVac, so a
    ''' list can be reused for another employee.
    ''' </summary>
    Public Sub ResetVacList(ByRef List() As TvacList_)
        Dim i As Integer
        For i = 0 To List.Count - 1
            List(i).VacCount = 0
            List(i).VacAssumed = 0
        Next
    End Sub

    ''' <summary>
    ''' Builds a fresh per-employee vacation list from the shared vacList, copying id, name and
    ''' ShowVac with zero counts. Each employee needs a separate array because IsEmpVacation
    ''' increments the counts in place. Entries are written at the last index after each growth.
    ''' </summary>
    Public Sub FillempVacList(ByRef List() As TvacList_)
        List = Nothing
        ReDim List(0)
        Dim i As Integer
        For i = 0 To vacList.Count - 1
            Redim_TVacListData_Rec(List, List.Count + 1)
            List(List.Length - 1).vacId = vacList(i).vacId
            List(List.Length - 1).vacName = vacList(i).vacName
            List(List.Length - 1).VacCount = 0
            List(List.Length - 1).VacAssumed = 0
            List(List.Length - 1).ShowVac = vacList(i).ShowVac
        Next
    End Sub

    ''' <summary>
    ''' Returns the first index whose Emp_id equals EmpId, or -1.
    ''' </summary>
    Function FindEmpInList(ByVal List() As TEmpTotalData_, ByVal EmpId As Double) As Integer
        Dim i As Integer
        FindEmpInList = -1
        For i = 0 To List.Count - 1
            If EmpId = List(i).Emp_id Then
                FindEmpInList = i
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the index of the first TimeList entry for schedule Dur_id, or -1 when
    ''' FillGroupsTimes loaded no rows for it. On -1, FillEmpTotalData skips duty-hour accounting
    ''' for that employee's working day.
    ''' </summary>
    Public Function FindEmpDurInTimeList(Dur_id As Integer) As Integer

        Dim i As Integer
        FindEmpDurInTimeList = -1
        For i = 0 To TimeList.Count - 1
            If Dur_id = TimeList(i).Dur_id Then
                FindEmpDurInTimeList = i
                Exit For
            End If
        Next
    End Function


    ''' <summary>
    ''' Returns True when a vacation record of this employee covers EDate. In that case it adds one
    ''' to the matching type's VacCount in vacL and sets the two flags from VTrans_type. Only the
    ''' first covering record counts, so overlapping records still add just one day. When nothing
    ''' matches, the flags are left as they were, which is why the caller clears them before each
    ''' day.
    ''' </summary>
    Function IsEmpVacation(ByVal Emp_id As Double, ByVal EDate As Date, ByVal Vdays() As TVdays_, ByRef vacL() As TvacList_, ByRef ISbusinessTrip As Boolean, ByRef ISTraning As Boolean) As Boolean
        Dim i, X, id As Integer
        X = Vdays.Count
        X = Vdays.Count
        If X > 0 Then
            For i = 0 To X - 1
                If (Vdays(i).Emp_id = Emp_id) Then
                    ' The covered span runs from nDate through nDate plus Days minus 1. A record
                    ' with Days = 3 covers its start date and the next two; with Days = 0 the end
                    ' falls before the start and nothing matches.
                    If (EDate >= IntToDate(Vdays(i).nDate)) And (EDate <= (IncDay(IntToDate(Vdays(i).nDate), Vdays(i).Days - 1))) Then
                        id = FindInList(vacL, Vdays(i).VType)
                        ' A record whose VType is not in vacL still makes the day a vacation day
                        ' but adds to no type counter.
                        If id > -1 Then vacL(id).VacCount = vacL(id).VacCount + 1
                        IsEmpVacation = True
                        If Vdays(i).VTrans_type = 1 Then
                            ISTraning = True
                            ISbusinessTrip = False
                        ElseIf Vdays(i).VTrans_type = 2 Then
                            ISTraning = False
                            ISbusinessTrip = True
                        Else
                            ISTraning = False
                            ISbusinessTrip = False
                        End If
                        Exit Function
                    End If
                End If
            Next
        End If
        IsEmpVacation = False
    End Function

    ''' <summary>
    ''' True when an entry has this month and day. The result is set to True first, so the Exit
    ''' Function on a match returns True; falling off the loop sets False. Year is not compared, so
    ''' a holiday repeats every year.
    ''' </summary>
    Function IsHoliday(ByVal MonthID As Integer, ByVal DayID As Integer, ByVal HDays() As THDays_) As Boolean
        Dim X, i As Integer
        IsHoliday = True
        X = HDays.Count
        If X > 0 Then
            For i = 0 To X - 1
                If (HDays(i).Month_id = MonthID) And (HDays(i).Day_id = DayID) Then Exit Function
            Next
        End If
        IsHoliday = False
    End Function

    ''' <summary>
    ''' Same pattern as IsHoliday, matching schedule and weekday number. A day is a weekly rest day
    ''' only for employees whose Dur_id has a Times_b row for that weekday marked Is_Vac.
    ''' </summary>
    Function IsWeeklyHoliday(ByVal Durid As Integer, ByVal DayID As Integer, ByVal WDays() As TWDays_) As Boolean
        Dim X, i As Integer
        IsWeeklyHoliday = True
        X = WDays.Count
        If X > 0 Then
            For i = 0 To X - 1
                If (WDays(i).Dur_id = Durid) And (WDays(i).Day_id = DayID) Then Exit Function
            Next
        End If
        IsWeeklyHoliday = False
    End Function

    ''' <summary>
    ''' Replaces HDays with one entry per row of Table_01; zero rows give an empty array. If the
    ''' query returns Nothing, HDays is left as passed in.
    ''' </summary>
    Public Sub Fill_Holiday(ByRef HDays() As THDays_)
        Dim dt_ As DataTable
        Dim dr As DataRow
        Dim ID As Integer
        dt_ = OpenRecordSet("Select Month_id, Day_id From Table_01 Order By Vac_id")
        If dt_ Is Nothing Then Exit Sub
        ReDim HDays(0 To dt_.Rows.Count - 1)
        ID = -1
        For Each dr In dt_.Rows
            ID = ID + 1
            HDays(ID).Month_id = AsIntegerF(dr(0))
            HDays(ID).Day_id = AsIntegerF(dr(1))
        Next
        dt_.Dispose()
    End Sub
    ''' <summary>
    ''' Cri, when given, is added after an AND inside the WHERE, so it must be a bare condition
    ''' without its own Where.
    ''' </summary>
    Public Sub FillWeeklyHoliday(ByRef WDays() As TWDays_, Optional ByVal Cri As String = "")

        Dim dt_ As DataTable
        Dim dr As DataRow
        Dim ID As Integer
        If Cri = "" Then
            dt_ = OpenRecordSet("Select Dur_id, Day_id From Times_b Where Is_Vac=" & Asstring(TRUE_VALUE))
        Else
            dt_ = OpenRecordSet("Select Dur_id, Day_id From Times_b Where (Is_Vac=" & Asstring(TRUE_VALUE) & ") and " & Cri)

        End If
        If dt_ Is Nothing Then Exit Sub
        ReDim WDays(0 To dt_.Rows.Count - 1)
        ID = -1
        For Each dr In dt_.Rows
            ID = ID + 1
            WDays(ID).Dur_id = AsIntegerF(dr(0))
            WDays(ID).Day_id = AsIntegerF(dr(1))
        Next
        dt_.Dispose()
    End Sub
    ''' <summary>
    ''' Loads vacation types from the Lists entries with List_id 10, taking the Arabic or English
    ''' name according to IsArabic. Each type starts with zero counts and ShowVac True.
    ''' </summary>
    Public Sub Fill_VacationTypes(ByRef vcList() As TvacList_)

        Dim dt_ As DataTable
        Dim dr As DataRow
        Dim ID As Integer
        dt_ = OpenRecordSet("Select [Item_id] ,[Name_a],[Name_e] From [Lists] where [List_id]=10")
        If dt_ Is Nothing Then Exit Sub
        ReDim vcList(0 To dt_.Rows.Count - 1)
        ID = -1
        For Each dr In dt_.Rows
            ID = ID + 1
            vcList(ID).vacId = AsIntegerF(dr(0))
            If IsArabic() Then
                vcList(ID).vacName = Asstring(dr(1))
            Else
                vcList(ID).vacName = Asstring(dr(2))

            End If
            vcList(ID).VacCount = 0
            vcList(ID).VacAssumed = 0
            vcList(ID).ShowVac = True

        Next
        dt_.Dispose()
    End Sub

    ''' <summary>
    ''' Loads vacation records, optionally filtered by Cri, which must be a condition without the
    ''' Where keyword. The first three columns are read by position, so the select list must keep
    ''' the order emp_id, ndate, Days.
    ''' </summary>
    Public Sub Fill_EmpVacation(ByRef Vdays() As TVdays_, Optional ByVal Cri As String = "")

        Dim dt_ As DataTable
        Dim dr As DataRow
        Dim ID As Integer
        If Cri = "" Then
            dt_ = OpenRecordSet("Select emp_id,ndate,Days,Vac_Type,Trans_Type,Vac_Desc From Emp_Vac")
        Else
            dt_ = OpenRecordSet("Select emp_id,ndate,Days,Vac_Type ,Trans_Type,Vac_Desc  From Emp_Vac Where " & Cri)
        End If
        If dt_ Is Nothing Then Exit Sub
        ReDim Vdays(0 To dt_.Rows.Count - 1)
        ID = -1
        For Each dr In dt_.Rows
            ID = ID + 1
            Vdays(ID).Emp_id = AscurrencyF(dr(0))
            Vdays(ID).nDate = AsIntegerF(dr(1))
            Vdays(ID).Days = AsIntegerF(dr(2))
            Vdays(ID).VType = AsIntegerF(dr("Vac_Type"))
            Vdays(ID).VTrans_type = AsIntegerF(dr("Trans_Type"))
            Vdays(ID).VDesc = Asstring(dr("Vac_Desc"))
        Next
        dt_.Dispose()
    End Sub

    ''' <summary>
    ''' Converts a date to the weekday number used both as the index into TimeList Days and as
    ''' Day_id in Times_b. Both branches compute the same value: DayOfWeek plus 1, with 8 wrapped to
    ''' 1. A DayOfWeek result of 6 gives 7, and 7 gives 1.
    ''' </summary>
    Public Function GetDayNo(ByVal Trans_Date As Date) As Integer
        GetDayNo = 0
        If IsHijri(DateToInt(Trans_Date)) Then
            GetDayNo = DayOfWeek(Trans_Date)
            GetDayNo = GetDayNo + 1
        Else
            GetDayNo = DayOfWeek(Trans_Date)
            GetDayNo = GetDayNo + 1
        End If
        If GetDayNo > 7 Then GetDayNo = 1
    End Function
    ''' <summary>
    ''' Prepares a table to receive FillDsEmpList output. Identity columns plus Total_Late,
    ''' ToTal_Over and Total_duty are added only if missing, so a table that already carries them
    ''' from a query keeps its own. All other total and text columns are added without that check.
    ''' </summary>
    Public Sub initializedsEmp(ByRef DsEmpList As DataTable)
        If DsEmpList Is Nothing Then
            DsEmpList = New DataTable()
        End If
        If Not ColumnExist_in_Datatable(DsEmpList, "Emp_id") Then
            AddCalulatedField(DsEmpList, "Emp_id", "System.Double")
        End If
        If Not ColumnExist_in_Datatable(DsEmpList, "Dur_id") Then
            AddCalulatedField(DsEmpList, "Dur_id", "System.Int32")
        End If
        If Not ColumnExist_in_Datatable(DsEmpList, "Emp_NameA") Then
            AddCalulatedField(DsEmpList, "Emp_NameA", "System.String")
        End If
        If Not ColumnExist_in_Datatable(DsEmpList, "EmpNameE") Then
            AddCalulatedField(DsEmpList, "EmpNameE", "System.String")
        End If
        If Not ColumnExist_in_Datatable(DsEmpList, "Badge") Then
            AddCalulatedField(DsEmpList, "Badge", "System.String")
        End If
        AddCalulatedField(DsEmpList, "countAssumedDay", "System.Int32")
        AddCalulatedField(DsEmpList, "countExactDays", "System.Int32")
        AddCalulatedField(DsEmpList, "CountAbsentDay", "System.Int32")
        AddCalulatedField(DsEmpList, "CountVacDay", "System.Int32")
        AddCalulatedField(DsEmpList, "count_IncompleteDay", "System.Int32")
        AddCalulatedField(DsEmpList, "CountUPVacDay", "System.Int32")
        AddCalulatedField(DsEmpList, "CountAnnualDays", "System.Int32")
        AddCalulatedField(DsEmpList, "TotalPermisionsCount", "System.Int32")
        If Not ColumnExist_in_Datatable(DsEmpList, "Total_Late") Then
            AddCalulatedField(DsEmpList, "Total_Late", "System.Int32")
        End If
        If Not ColumnExist_in_Datatable(DsEmpList, "ToTal_Over") Then
            AddCalulatedField(DsEmpList, "ToTal_Over", "System.Int32")
        End If
        If Not ColumnExist_in_Datatable(DsEmpList, "Total_duty") Then
            AddCalulatedField(DsEmpList, "Total_duty", "System.Int32")
        End If
        AddCalulatedField(DsEmpList, "Total_HolidayOver", "System.Int32")
        AddCalulatedField(DsEmpList, "Total_Assumed_Vac_Hours", "System.Int32")
        AddCalulatedField(DsEmpList, "Total_Assumed_H_Hours", "System.Int32")
        AddCalulatedField(DsEmpList, "Total_Assumed_Hours", "System.Int32")
        AddCalulatedField(DsEmpList, "Total_DayTraining", "System.Int32")
        AddCalulatedField(DsEmpList, "Total_DayBusinessTrip", "System.Int32")
        AddCalulatedField(DsEmpList, "Total_DayLate", "System.Int32")
        AddCalulatedField(DsEmpList, "Total_DayEarlyExit", "System.Int32")
        AddCalulatedField(DsEmpList, "Total_DayHoliday", "System.Int32")
        AddCalulatedField(DsEmpList, "Total_DayVac", "System.Int32")
        AddCalulatedField(DsEmpList, "Total_Assumed_Net", "System.Int32")
        AddCalulatedField(DsEmpList, "VacList", "System.String")

        AddCalulatedField(DsEmpList, "Percentage", "System.String")
        AddCalulatedField(DsEmpList, "Total_Assumed_HoursStr", "System.String")
        AddCalulatedField(DsEmpList, "Total_Assumed_NetStr", "System.String")
    End Sub

    Function FindInTEmpTotalData_(ByVal List() As TEmpTotalData_, ByVal emp_ID As Double) As Integer
        Dim i As Integer
        FindInTEmpTotalData_ = -1
        For i = 0 To List.Count - 1
            If emp_ID = List(i).Emp_id Then
                FindInTEmpTotalData_ = i
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Writes EmpData into the table in one of two modes. An empty table gets one new row per
    ''' employee with every field filled. A table that already has rows is updated in place: each
    ''' row is matched by Emp_Id, rows with no match are skipped, and identity fields plus
    ''' Total_Late, ToTal_Over and Total_duty keep the values already in the row. No rows are added
    ''' in that mode.
    ''' </summary>
    Public Sub FillDsEmpList(ByRef DsEmpList As DataTable, ByVal EmpData() As TEmpTotalData_, ByRef sender As EO.Web.ProgressBar, ByRef e As EO.Web.ProgressTaskEventArgs)
        Dim dr As DataRow = Nothing
        Dim i, ID As Integer
        Dim X As Integer
        Dim j, k, cntVac As Integer
        Dim Vacstr As String
        X = EmpData.Count
        k = 0
        ' e is used whenever sender is set. The progress counter k wraps to 0 on reaching
        ' sender.Maximum, so the bar restarts instead of passing its limit.
        If Not e Is Nothing Then
            e.UpdateProgress(0, "Running...")
        End If
        If DsEmpList.Rows.Count = 0 Then

            For i = 0 To EmpData.Count - 1
                k = k + 1
                If Not sender Is Nothing Then
                    If k >= sender.Maximum Then k = 0
                    e.UpdateProgress(k, "operating ....")
                End If
                If i = -1 Then Continue For
                dr = DsEmpList.NewRow

                dr("Emp_id") = EmpData(i).Emp_id
                dr("Dur_id") = EmpData(i).Dur_id
                dr("Emp_NameA") = EmpData(i).Emp_NameA
                dr("EmpNameE") = EmpData(i).EmpNameE
                dr("Badge") = EmpData(i).Badge

                dr("countAssumedDay") = EmpData(i).countAssumedDay
                dr("countExactDays") = EmpData(i).countExactDays
                dr("CountAbsentDay") = EmpData(i).CountAbsentDay
                dr("CountVacDay") = EmpData(i).CountVacDay
                dr("count_IncompleteDay") = EmpData(i).count_IncompleteDay
                dr("CountUPVacDay") = EmpData(i).CountUPVacDay
                dr("CountAnnualDays") = EmpData(i).CountAnnualDays
                dr("TotalPermisionsCount") = EmpData(i).TotalPermisionsCount
                dr("Total_Late") = EmpData(i).Total_Late
                dr("ToTal_Over") = EmpData(i).ToTal_Over
                dr("Total_duty") = EmpData(i).Total_duty

                dr("Total_HolidayOver") = EmpData(i).Total_HolidayOver
                dr("Total_Assumed_Vac_Hours") = EmpData(i).Total_Assumed_Vac_Hours
                dr("Total_Assumed_H_Hours") = EmpData(i).Total_Assumed_H_Hours
                dr("Total_Assumed_Hours") = EmpData(i).Total_Assumed_Hours
                dr("Total_Assumed_HoursStr") = Time2Str(EmpData(i).Total_Assumed_Hours)
                dr("Total_DayHoliday") = EmpData(i).Total_DayHoliday
                dr("Total_DayVac") = EmpData(i).Total_DayVac
                dr("Total_DayTraining") = EmpData(i).Total_DayTraining
                dr("Total_DayBusinessTrip") = EmpData(i).Total_DayBusinessTrip
                dr("Total_DayEarlyExit") = EmpData(i).Total_DayEarlyExit
                dr("Total_DayLate") = EmpData(i).Total_DayLate
                ' Net assumed time is assumed duty minus the duty that fell on vacation days; for
                ' example, 9600 and 1920 give 7680. Time2Str formats the same difference for the
                ' Str column.
                dr("Total_Assumed_Net") = EmpData(i).Total_Assumed_Hours - EmpData(i).Total_Assumed_Vac_Hours
                dr("Total_Assumed_NetStr") = Time2Str(EmpData(i).Total_Assumed_Hours - EmpData(i).Total_Assumed_Vac_Hours)
                ' The text lists each shown type with a nonzero count, each prefixed by two
                ' spaces. Two types with 3 and 1 days give "  Name1:3  Name2:1"; with none the
                ' text stays empty.
                Vacstr = ""
                For j = 0 To EmpData(i).VacList.Count - 1
                    If (EmpData(i).VacList(j).VacCount > 0) And (EmpData(i).VacList(j).ShowVac) Then
                        Vacstr = Vacstr & "  " & EmpData(i).VacList(j).vacName & ":" & IntToStr(EmpData(i).VacList(j).VacCount)
                    End If
                Next
                dr("VacList") = Vacstr
                DsEmpList.Rows.Add(dr)
            Next
        Else

            For Each dr In DsEmpList.Rows
                ' Emp_Id is read with AscurrencyF so it compares as a Double against the stored
                ' Emp_id.
                ID = FindInTEmpTotalData_(EmpData, AscurrencyF(dr("Emp_Id")))
                k = k + 1
                If Not sender Is Nothing Then
                    If k >= sender.Maximum Then k = 0
                    e.UpdateProgress(k, "operating ....")
                End If
                If ID = -1 Then Continue For
                i = ID

                dr("countAssumedDay") = EmpData(i).countAssumedDay
                dr("countExactDays") = EmpData(i).countExactDays
                dr("CountAbsentDay") = EmpData(i).CountAbsentDay
                dr("CountVacDay") = EmpData(i).CountVacDay
                dr("count_IncompleteDay") = EmpData(i).count_IncompleteDay
                dr("CountUPVacDay") = EmpData(i).CountUPVacDay
                dr("CountAnnualDays") = EmpData(i).CountAnnualDays
                dr("TotalPermisionsCount") = EmpData(i).TotalPermisionsCount

                dr("Total_HolidayOver") = EmpData(i).Total_HolidayOver
                dr("Total_Assumed_Vac_Hours") = EmpData(i).Total_Assumed_Vac_Hours
                dr("Total_Assumed_H_Hours") = EmpData(i).Total_Assumed_H_Hours
                dr("Total_Assumed_Hours") = EmpData(i).Total_Assumed_Hours
                dr("Total_Assumed_HoursStr") = Time2Str(EmpData(i).Total_Assumed_Hours)
                dr("Total_DayHoliday") = EmpData(i).Total_DayHoliday
                dr("Total_DayVac") = EmpData(i).Total_DayVac
                dr("Total_DayTraining") = EmpData(i).Total_DayTraining
                dr("Total_DayBusinessTrip") = EmpData(i).Total_DayBusinessTrip
                dr("Total_DayEarlyExit") = EmpData(i).Total_DayEarlyExit
                dr("Total_DayLate") = EmpData(i).Total_DayLate
                dr("Total_Assumed_Net") = EmpData(i).Total_Assumed_Hours - EmpData(i).Total_Assumed_Vac_Hours
                dr("Total_Assumed_NetStr") = Time2Str(EmpData(i).Total_Assumed_Hours - EmpData(i).Total_Assumed_Vac_Hours)

                Vacstr = ""
                For j = 0 To EmpData(i).VacList.Count - 1
                    If (EmpData(i).VacList(j).VacCount > 0) And (EmpData(i).VacList(j).ShowVac) Then
                        Vacstr = Vacstr & "  " & EmpData(i).VacList(j).vacName & ":" & IntToStr(EmpData(i).VacList(j).VacCount)
                    End If
                Next
                dr("VacList") = Vacstr
            Next
        End If

        If Not sender Is Nothing Then e.UpdateProgress(sender.Maximum, "The task is done!")

    End Sub
    ''' <summary>
    ''' Computes the totals for every employee matching Cri between StrDate1 and strDate2, then
    ''' hands them to FillDsEmpList. Range-wide aggregates come from SQL per employee. The rest come
    ''' from walking each date and classifying it as a weekly rest day, fixed holiday, vacation,
    ''' worked day or absence, using the lookup arrays loaded before the loop.
    ''' </summary>
    Public Sub FillEmpTotalData(ByRef DsEmpList As DataTable, ByVal StrDate1 As String, ByVal strDate2 As String, ByVal Cri As String, ByRef sender As EO.Web.ProgressBar, ByRef e As EO.Web.ProgressTaskEventArgs)
        Dim totalDays, nDate2 As String
        Dim nDate1 As Integer
        Dim dt_, DtEmp, dtVac As DataTable
        Dim x, X1 As Integer
        Dim i As Integer
        Dim dr As DataRow
        Dim dayWeek As Integer
        Dim DurID As Integer
        Dim emp_ID As Double
        Dim DateYear, DateMonth, DateDay As Integer
        Dim HDays() As THDays_
        Dim WDays() As TWDays_
        Dim Vdays() As TVdays_
        WDays = Nothing
        Vdays = Nothing
        HDays = Nothing

        Dim drtime() As DataRow = Nothing
        dr = Nothing
        Dim drDayOver As DataRow = Nothing

        Dim strtmp, strtemp1, strtimevac As String
        Dim EmpData() As TEmpTotalData_
        EmpData = Nothing
        Dim sDate, eDate As Date
        Dim sqlstr As String
        Dim EmpDs As DataTable

        sDate = StrToDate(StrDate1)
        eDate = StrToDate(strDate2)

        ' Both ranges use the integer date form from DateToInt: totalDays filters Emp_Days on
        ' nDate, and nDate2 filters emp_trans on Trans_Date.
        totalDays = "(nDate Between " & IntToStr(DateToInt(sDate)) & " And " & IntToStr(DateToInt(eDate)) & ")"
        nDate2 = "(Trans_Date Between " & IntToStr(DateToInt(StrToDate(StrDate1))) & " And " & IntToStr(DateToInt(StrToDate(strDate2))) & ")"
        sqlstr = "select Employees.Emp_id,Employees.Badge,  Employees.Name_a,  Employees.Name_e, Employees.Dur_Id,Job_id  From Employees "
        ' The word Where is stripped so Cri can be inserted after " Where " here and after "where"
        ' in the subqueries below.
        Cri = Trim(StringReplace_(Cri, "Where", ""))
        If Cri <> "" Then
            sqlstr = sqlstr + " Where " + Cri
        End If
        EmpDs = OpenRecordSet(sqlstr)
        ' The transaction and Emp_Days tables are limited to the range and, when Cri is set, to
        ' employees matching it. Both are searched per date with LocateDtTable inside the loop.
        sqlstr = "Select * from emp_trans where " + nDate2 + T11.IIf(Cri = "", "", "  and (emp_trans.emp_Id in ( select Employees.emp_Id from Employees  where" + Cri + "))")
        dt_ = OpenRecordSet(sqlstr)
        sqlstr = "Select * from emp_Days  where " + totalDays + T11.IIf(Cri = "", "", "  and (emp_Days.emp_Id in ( select Employees.emp_Id from Employees  where" + Cri + "))")
        dtVac = OpenRecordSet(sqlstr)
        ' One slot per employee row; d indexes it in step with the row loop.
        ReDim EmpData(0 To EmpDs.Rows.Count - 1)

        Dim d As Integer
        d = 0
        ' Load order matters. Fill_VacationTypes must fill vacList before FillempVacList copies it
        ' for each employee, and FillGroupsTimes must fill TimeList before FindEmpDurInTimeList is
        ' called. Vacations are loaded for all employees without a range filter.
        Call Fill_Holiday(HDays)
        Call FillWeeklyHoliday(WDays)
        Call Fill_EmpVacation(Vdays)
        Call Fill_VacationTypes(vacList)
        Call FillGroupsTimes()

        Dim dStart, dend As Date
        Dim ISbusinessTrip As Boolean
        Dim ISTraning As Boolean
        Dim TrancID, TransID1, i1, idx As Integer
        Dim PrevDate As Date
        Dim idx2 As Integer


        X = 0
        ' Unlike the updates inside the loop, this call and the final one are not guarded, so e
        ' and sender must both be supplied.
        e.UpdateProgress(0, "Running...")

        For Each drEmp In EmpDs.Rows
            X = X + 1
            If Not sender Is Nothing Then
                If X >= sender.Maximum Then X = 0
                e.UpdateProgress(X, "operating ....")
            End If

            EmpData(d).Emp_id = AscurrencyF(drEmp("Emp_id"))
            EmpData(d).Dur_id = AsIntegerF(drEmp("Dur_Id"))
            EmpData(d).Emp_NameA = Asstring(drEmp("Name_a"))
            EmpData(d).EmpNameE = Asstring(drEmp("Name_E"))
            EmpData(d).Badge = Asstring(drEmp("Badge"))
            EmpData(d).countAssumedDay = 0
            EmpData(d).countExactDays = 0
            EmpData(d).CountAbsentDay = 0
            EmpData(d).CountVacDay = 0
            EmpData(d).TotalPermisionsCount = 0
            EmpData(d).Total_HolidayOver = 0
            EmpData(d).Total_Assumed_Vac_Hours = 0
            EmpData(d).Total_Assumed_Hours = 0
            EmpData(d).Total_Assumed_H_Hours = 0
            EmpData(d).Total_DayTraining = 0
            EmpData(d).Total_DayBusinessTrip = 0
            EmpData(d).Total_DayEarlyExit = 0
            EmpData(d).Total_DayLate = 0
            EmpData(d).Total_DayHoliday = 0
            EmpData(d).Total_DayVac = 0

            ' Each employee gets its own copy of the vacation types so per-type day counts stay
            ' separate.
            Call FillempVacList(EmpData(d).VacList)

            ' Classifies each transaction date of this employee. t1 lists dates with a row where
            ' Check_in differs from Check_out, t2 lists dates with a row where they are equal, and
            ' the full outer join merges the two. A date counts as exact only if it is in t2 and
            ' not in t1, so incompleted falls back to 0 and completed is 1.
            strtimevac = "( select ISNULL(t1.trans_date, t2.trans_date)  as a ,ISNULL(t2.trans_date, t1.trans_date)   as b ,  ISNULL(t1.incompleted, 0) as  incompleted , ISNULL(t2.completed, t2.trans_date) as completed   from   ( select distinct trans_date  ,1 as incompleted   " & _
                "from emp_trans where (Check_in<>Check_out) and   (emp_trans.Emp_ID=" & Asstring(EmpData(d).Emp_id) & ")and " & nDate2 & "  )   as t1  Full outer join   (select distinct trans_date  , 1 as completed  " & _
                "from emp_trans where (Check_in=Check_out) and  (emp_trans.Emp_ID=" & Asstring(EmpData(d).Emp_id) & ")and " & nDate2 & ")  as t2  on (t1.trans_date=t2.trans_date) ) as c"
            EmpData(d).countExactDays = DCount(strtimevac, " (c.incompleted =0)and ( c.completed =1)")

            ' Distinct unposted dates with a row where Check_in differs from Check_out; DCount
            ' counts those dates, not rows.
            strtemp1 = "( select distinct trans_date from emp_trans " & _
                "where (Posted=0) And (Check_in<>Check_out) and (Emp_ID=" & Asstring(EmpData(d).Emp_id) & ")and " & nDate2 & ") as AbcXyz"

            EmpData(d).count_IncompleteDay = DCount(strtemp1, "")
            ' Range sums from Emp_Days, passed through CurrToStr and StrToInt to get integers. The
            ' two DCount lines below count days with a positive Total_Late or Left_early.
            EmpData(d).Total_Late = StrToInt(CurrToStr(DSum("Emp_days", "Total_Late", totalDays & " and (Emp_ID=" & Asstring(EmpData(d).Emp_id) & ")")))
            EmpData(d).ToTal_Over = StrToInt(CurrToStr(DSum("Emp_days", "Total_Over", totalDays & " and (Emp_ID=" & Asstring(EmpData(d).Emp_id) & ")")))
            EmpData(d).Total_duty = StrToInt(CurrToStr(DSum("Emp_days", "Total_duty", totalDays & " and (Emp_ID=" & Asstring(EmpData(d).Emp_id) & ")")))
            EmpData(d).Total_DayLate = StrToInt(CurrToStr(DCount("Emp_days", totalDays & " and (Emp_ID=" & Asstring(EmpData(d).Emp_id) & ")" & "and (Total_Late > 0)")))
            EmpData(d).Total_DayEarlyExit = StrToInt(CurrToStr(DCount("Emp_days", totalDays & " and (Emp_ID=" & Asstring(EmpData(d).Emp_id) & ")" & "and (Left_early > 0)")))
            dStart = sDate
            X1 = 0
            ' Day-by-day walk. Each branch advances dStart by one day before looping again;
            ' without that, the loop would not end.
            While dStart <= eDate
                X1 = X1 + 1
                If Not sender Is Nothing Then
                    If X1 >= sender.Maximum Then X1 = 0
                    e.UpdateProgress(X1, "operating ....")
                End If

                emp_ID = EmpData(d).Emp_id
                ISbusinessTrip = False
                ISTraning = False
                nDate1 = DateToInt(dStart)
                DayWeek = GetDayNo(dStart)
                ' Permission days are counted before classification, so rest days and holidays
                ' with a permission are counted too.
                If LocateDtTable(dt_, "Emp_ID;Trans_date;Permission", New Object() {EmpData(d).Emp_id, nDate1, True}, drtime) Then
                    EmpData(d).TotalPermisionsCount = EmpData(d).TotalPermisionsCount + 1
                End If
                DecodeDate(dStart, DateYear, DateMonth, DateDay)
                ' Weekly rest days are checked first, so a fixed holiday on a rest day counts only
                ' as a rest day. Rest days add the overtime from that date's Emp_Days row to
                ' Total_HolidayOver but count as neither assumed nor absent.
                If IsWeeklyHoliday(EmpData(d).Dur_id, GetDayNo(dStart), WDays) Then
                    nDate1 = DateToInt(dStart)
                    If LocateDtTable(dtVac, "Emp_ID;nDate", New Object() {EmpData(d).Emp_id, nDate1}, drtime) Then
                        dr = drtime(0)
                        EmpData(d).Total_HolidayOver = EmpData(d).Total_HolidayOver + AsIntegerF(dr("Total_Over"))
                    End If
                    dStart = IncDay(dStart, 1)
                    nDate1 = DateToInt(dStart)
                Else
                    ' A fixed holiday on a working weekday is counted in Total_DayHoliday. Its
                    ' scheduled duty goes to Total_Assumed_H_Hours rather than
                    ' Total_Assumed_Hours, and any overtime worked goes to Total_HolidayOver.
                    If IsHoliday(DateMonth, DateDay, HDays) Then
                        nDate1 = DateToInt(dStart)
                        EmpData(d).Total_DayHoliday = EmpData(d).Total_DayHoliday + 1
                        idx = FindEmpDurInTimeList(EmpData(d).Dur_id)
                        If idx <> -1 Then
                            EmpData(d).Total_Assumed_H_Hours = EmpData(d).Total_Assumed_H_Hours + TimeList(idx).Days(DayWeek).Total_duty
                        End If
                        If LocateDtTable(dtVac, "Emp_ID;nDate", New Object() {EmpData(d).Emp_id, nDate1}, drtime) Then
                            dr = drtime(0)
                            EmpData(d).Total_HolidayOver = EmpData(d).Total_HolidayOver + AsIntegerF(dr("Total_Over"))
                        End If
                        dStart = IncDay(dStart, 1)
                        nDate1 = DateToInt(dStart)

                    Else

                        ' Ordinary working day. It is counted as assumed before the schedule
                        ' check, so an employee whose Dur_id has no TimeList entry still gets
                        ' assumed days but no assumed hours, vacations or absences.
                        EmpData(d).countAssumedDay = EmpData(d).countAssumedDay + 1
                        idx = FindEmpDurInTimeList(EmpData(d).Dur_id)
                        If idx = -1 Then
                            dStart = IncDay(dStart, 1)
                            nDate1 = DateToInt(dStart)
                            Continue While

                        End If
                        EmpData(d).Total_Assumed_Hours = EmpData(d).Total_Assumed_Hours + TimeList(idx).Days(DayWeek).Total_duty

                        ' Vacation days keep their assumed hours and also add them to
                        ' Total_Assumed_Vac_Hours, which FillDsEmpList subtracts for the net
                        ' figure. Each such day lands in exactly one of business trip, training or
                        ' plain vacation.
                        If IsEmpVacation(EmpData(d).Emp_id, dStart, Vdays, EmpData(d).VacList, ISbusinessTrip, ISTraning) Then
                            idx = FindEmpDurInTimeList(EmpData(d).Dur_id)
                            EmpData(d).Total_Assumed_Vac_Hours = EmpData(d).Total_Assumed_Vac_Hours + TimeList(idx).Days(DayWeek).Total_duty
                            EmpData(d).CountVacDay = EmpData(d).CountVacDay + 1
                            If ISbusinessTrip Then
                                EmpData(d).Total_DayBusinessTrip = EmpData(d).Total_DayBusinessTrip + 1
                            ElseIf ISTraning Then
                                EmpData(d).Total_DayTraining = EmpData(d).Total_DayTraining + 1
                            Else
                                EmpData(d).Total_DayVac = EmpData(d).Total_DayVac + 1
                            End If

                        ElseIf LocateDtTable(dt_, "Emp_ID;Trans_date", New Object() {EmpData(d).Emp_id, nDate1}, drtime) Then
                            ' For a day with a transaction, the Emp_Days Total_duty for the date
                            ' is read; it is 0 when no row exists.
                            i = 0
                            If LocateDtTable(dtVac, "Emp_ID;nDate", New Object() {EmpData(d).Emp_id, DateToInt(dStart)}, drtime) Then
                                dr = drtime(0)
                                i = AsIntegerF(dr("Total_duty"))
                            End If
                            If i = 0 Then
                                If Not LocateDtTable(dt_, "Emp_ID;Trans_date", New Object() {EmpData(d).Emp_id, DateToInt(dStart)}, drtime) Then
                                    EmpData(d).CountAbsentDay = EmpData(d).CountAbsentDay + 1
                                End If
                                dStart = IncDay(dStart, 1)
                                nDate1 = DateToInt(dStart)
                                Continue While
                            End If

                        ElseIf Not LocateDtTable(dt_, "Emp_ID;Trans_date", New Object() {EmpData(d).Emp_id, DateToInt(dStart)}, drtime) Then
                            ' A working day with no vacation and no transaction counts as absent.
                            EmpData(d).CountAbsentDay = EmpData(d).CountAbsentDay + 1
                            dStart = IncDay(dStart, 1)
                            nDate1 = DateToInt(dStart)
                            Continue While
                        End If

                        ' Advances the date on the paths that did not already continue.
                        dStart = IncDay(dStart, 1)
                        nDate1 = DateToInt(dStart)
                    End If

                End If
            End While
            ' d advances once per employee, keeping EmpData aligned with the employee rows.
            d = d + 1
        Next
        e.UpdateProgress(sender.Maximum, "The task is done!")
        ' The tables are released before FillDsEmpList, since EmpData already holds all results.
        EmpDs.Dispose()
        dtVac.Dispose()
        dt_.Dispose()
        EmpDs = Nothing
        Call FillDsEmpList(DsEmpList, EmpData, sender, e)
    End Sub


    ''' <summary>
    ''' Counts weekly rest days while spanning StrDate1 to strDate2 for every employee matching Cri,
    ''' adding the total to iDays. Each rest day found pushes the end date one day later, so the
    ''' walk covers as many non-rest days as the original span had days. For example, a 5-day span
    ''' with one rest day walks 6 days and adds 1, and two matching employees on that schedule add
    ''' 2.
    ''' </summary>
    Public Sub ExcludeWeekEndFromEmpVacDays(ByVal StrDate1 As Integer, ByVal strDate2 As Integer, ByVal Cri As String, ByRef iDays As Integer)
        Dim dStart As Date
        Dim dayWeek As Integer
        Dim DurID As Integer
        Dim HDays() As THDays_
        Dim WDays() As TWDays_
        Dim Vdays() As TVdays_
        WDays = Nothing
        Vdays = Nothing
        HDays = Nothing
        Dim totalDays, sqlstr As String
        Dim EmpDs As DataTable
        Dim EmpData() As TEmpTotalData_
        EmpData = Nothing
        ReDim EmpData(0)
        dStart = IntToDate(StrDate1)
        Dim dEnd As Date
        dEnd = IntToDate(strDate2)

        sqlstr = "select Employees.Emp_id,Employees.Badge,  Employees.Name_a,  Employees.Name_e, Employees.Dur_Id,Job_id  From Employees "
        ' Cri is used as given after " Where ", so unlike in FillEmpTotalData it must not contain
        ' the keyword itself.
        If Cri <> "" Then
            sqlstr = sqlstr + " Where " + Cri
        End If

        EmpDs = OpenRecordSet(sqlstr)
        Dim NDate, nDate1, i1, i, j As Integer
        ReDim EmpData(0 To EmpDs.Rows.Count)
        i = 0
        iDays = 0

        Call FillWeeklyHoliday(WDays)
        Call FillGroupsTimes()

        Dim dStart1, dend1 As Date
        Dim ISbusinessTrip As Boolean
        Dim ISTraning As Boolean
        Dim TrancID, TransID1, i2 As Integer
        Dim PrevDate As Date
        Dim idx2 As Integer
        i2 = 0
        For Each drEmp In EmpDs.Rows

            i2 = i2 + 1

            EmpData(i).Emp_id = AscurrencyF(drEmp("Emp_id"))
            EmpData(i).Dur_id = AsIntegerF(drEmp("Dur_Id"))
            EmpData(i).Emp_NameA = Asstring(drEmp("Name_a"))
            EmpData(i).EmpNameE = Asstring(drEmp("Name_E"))
            EmpData(i).Badge = AsstringF(drEmp("Badge"))
            ' dStart and dEnd are reset per employee because the walk moves both.
            dStart = IntToDate(StrDate1)
            dEnd = IntToDate(strDate2)
            While dStart <= dEnd
                ISbusinessTrip = False
                ISTraning = False
                NDate = DateToInt(dStart)
                DayWeek = GetDayNo(dStart)
                If IsWeeklyHoliday(EmpData(i).Dur_id, GetDayNo(dStart), WDays) Then
                    NDate = DateToInt(dStart)
                    dStart = IncDay(dStart, 1)
                    NDate = DateToInt(dStart)
                    dEnd = IncDay(dEnd, 1)
                    iDays = iDays + 1
                Else
                    dStart = IncDay(dStart, 1)
                    NDate = DateToInt(dStart)
                End If
            End While
            i = i + 1
        Next

        EmpDs.Dispose()
        EmpDs = Nothing
    End Sub

    ''' <summary>
    ''' Rewrites a filter value as plain numeric text before it is concatenated into SQL; empty text
    ''' is returned unchanged and means no filter. Otherwise Val reads the leading number, which is
    ''' formatted with the invariant culture to at most ten decimals without trailing zeros. "12abc"
    ''' gives "12", "3.50" gives "3.5", and text with no leading number gives "0".
    ''' </summary>
    Private Shared Function NumericSqlText(ByVal value As String) As String
        If value = "" Then Return value
        Return Val(value).ToString("0.##########", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Ensures each matching employee has an Emp_Days row for each valid date in the range,
    ''' inserting zero rows that carry the schedule in force on that date. Dates are integers whose
    ''' text is the year (4 digits), then month and day (2 each). Empty filter strings mean no
    ''' filter, and given filters are combined with AND.
    ''' </summary>
    Public Sub SetEmptyDays(ByVal pUser_ID As Integer, ByVal DateFrom As Integer, ByVal DateTo As Integer, ByVal Emp_Id1 As String, ByVal EmpId2 As String,
         ByVal Dept_ID As String, ByVal Dur_ID As String, ByVal Group_ID As String, ByRef sender As EO.Web.ProgressBar, ByRef e As EO.Web.ProgressTaskEventArgs)
        Dim i, j, i1, i3, i4 As Integer
        Dim dayM, mY, DayY, idx As Integer
        Dim Str_, Str_1, sqlstr, StrSql, str2, str3 As String

        str2 = ""
        StrSql = ""
        sqlstr = ""
        str3 = ""

        Dim drs() As DataRow = Nothing
        Dim rs As DataRow = Nothing
        Dim cn1 As SqlConnection = Nothing
        Dim q As Object
        Dim Dt_TimeData, dt2, Dt As DataTable
        Dim DurID As Integer
        Try
            ' The three cleanup deletes run over the whole tables regardless of filters. The
            ' second also removes earlier all-zero placeholder rows, including those this method
            ' inserts, so they are re-created below where still missing.
            Call T11_AdoDB.Excute_SQL(Nothing, "Delete From Emp_Days Where ((Total_Duty Is null) And (Total_Late Is null) And (Total_Over Is null))")

            Call T11_AdoDB.Excute_SQL(Nothing, "delete from emp_days where ( Total_duty=0)and (Total_Late=0)and (Total_Over=0)")
            Call T11_AdoDB.Excute_SQL(Nothing, "delete from Emp_Trans where (Time_in=0)and(Time_out=0)")
            Dim sqlCriteria As String

            Emp_Id1 = NumericSqlText(Emp_Id1)
            EmpId2 = NumericSqlText(EmpId2)
            Dept_ID = NumericSqlText(Dept_ID)
            Dur_ID = NumericSqlText(Dur_ID)
            Group_ID = NumericSqlText(Group_ID)

            ' Min and Max accept the two dates in either order.
            i1 = Math.Min(DateFrom, DateTo)
            i = i1
            i3 = Math.Max(DateFrom, DateTo)
            sqlCriteria = ""
            ' The same filter is built twice: sqlCriteria against Emp_Days for the existing-rows
            ' query, and Str_1 against Employees for the employee list.
            If Emp_Id1 <> "" Then
                sqlCriteria = "(Emp_Days.Emp_id Between " & Emp_Id1 & " And " & EmpId2 & ") "
                Str_1 = "(Employees.Emp_id Between " & Emp_Id1 & " And " & EmpId2 & ") "
            End If

            If Dept_ID <> "" Then
                sqlCriteria = IIf(sqlCriteria = "", "", sqlCriteria & " and   ") & "(Emp_Days.emp_Id in (" &
                  "select Employees.emp_Id from Employees where firm_Id=" & Dept_ID & ")) "
                Str_1 = IIf(Str_1 = "", "", Str_1 & " and   ") & "(Employees.Firm_ID=" & Dept_ID & ") "
            End If
            If Dur_ID <> "" Then
                sqlCriteria = IIf(sqlCriteria = "", "", sqlCriteria & " and   ") & "(Emp_Days.Dur_ID=" & Dur_ID & ") "
                Str_1 = IIf(Str_1 = "", "", Str_1 & " and   ") & "(Employees.Dur_ID=" & Dur_ID & ") "
            End If
            If Group_ID <> "" Then
                sqlCriteria = IIf(sqlCriteria = "", "", sqlCriteria & " and   ") & "(Emp_Days.emp_Id in (select Employees.emp_Id from Employees where Group_ID=" & Group_ID & ")) "

                Str_1 = IIf(Str_1 = "", "", Str_1 & " and   ") & "(Employees.Group_ID=" & Group_ID & ") "
            End If
            Dt = OpenRecordSet(" SELECT emp_id,Dur_ID  FROM Employees  " & IIf(Str_1 = "", "", " where   " & Str_1))
            ' Existing rows in the range are loaded once so the loop can check each date in memory
            ' instead of querying.
            Dt_TimeData = OpenRecordSet("Select Emp_id,nDate From Emp_Days where " + IIf(sqlCriteria = "", "", sqlCriteria + "and ") + "( nDate Between  " & IntToStr(i) & " And  " & IntToStr(i3) & ")")
            InitConnection_2(cn1, GetConnectionString)
            i4 = 0
            If Not sender Is Nothing Then e.UpdateProgress(0, "Running...")

            If Not sender Is Nothing Then sender.DataBind()
            For Each q In Dt.Rows
                If Not sender Is Nothing Then
                    ' Lets the user stop the run from the progress bar; rows already inserted
                    ' stay.
                    If e.IsStopped Then
                        Exit For
                    End If
                End If

                j = 0
                i4 = i4 + 1
                If Not sender Is Nothing Then
                    If i4 >= sender.Maximum Then i4 = 0
                    e.UpdateProgress(i4, "operating ....")
                End If

                ' The loop variable is recomputed as i1 plus j on each pass, stepping through
                ' integer dates one at a time. Values that are not real dates are skipped by the
                ' checks below: 20240131 is followed by 20240132 through 20240199 and then
                ' 20240200, all rejected by day number, before 20240201.
                For i = i1 To (i3)
                    i = j + i1
                    ' Day is characters 7 to 8 and month is characters 5 to 6 of the date's text,
                    ' so 20240315 gives day 15 and month 03.
                    dayM = StrToInt(T11.copy(IntToStr(i), 7, 2))
                    mY = StrToInt(T11.copy(IntToStr(i), 5, 2))
                    j = j + 1
                    ' A month past 12 means the year has ended. i jumps to January 1 of the next
                    ' year (for 2024, 20250101), and j is advanced by a large step to follow it.
                    If mY > 12 Then
                        DayY = StrToInt(T11.copy(IntToStr(i), 1, 4))
                        i = StrToInt(IntToStr(DayY + 1) & "0101")
                        dayM = 1
                        j = j + 8801
                    End If
                    ' With Hijri dates no day above 30 is used. Days 29 to 31 are checked with
                    ' IsDate_, so dates that do not exist in a shorter month are skipped.
                    If dayM > 30 And SetupData.UseHijri Then
                        Continue For
                    ElseIf (dayM > 31) Or (dayM = 0) Then
                        Continue For
                    ElseIf (dayM <= 31) And (dayM > 28) Then
                            If Not IsDate_(i) Then
                                Continue For
                            End If
                            If Not IsDate_(i) Then Continue For
                    End If

                    ' Only dates with no existing row for this employee get an insert.
                    If Not LocateDtTable(Dt_TimeData, "nDate;Emp_Id", New Object() {i, q("Emp_id")}, drs) Then
                        ' A failed lookup or insert is ignored, so the remaining dates and
                        ' employees are still processed.
                        Try
                            ' The schedule comes from the Times_C entry whose Start_Date to
                            ' End_Date range covers the date. When none is found the lookup gives
                            ' 0, and the employee's own Dur_id is used instead.
                            idx = AsIntegerF(DLookup("Times_C", "Dur_ID", "(Start_Date<=" & IntToStr(i) & ")and(End_Date>=" & IntToStr(i) & ")and (emp_ID=" & q("Emp_id").ToString() & ")"))
                            If idx = 0 Then
                                idx = AsIntegerF(DLookup("Employees", "Dur_id", "(Emp_id=" & q("Emp_id").ToString() & ")"))
                            End If
                            sqlstr = "Insert Into Emp_Days ([Emp_id] , [nDate] , [Total_duty] ,  [Total_Late] , [Total_Over] , [Left_early], [Posted],Dur_ID ) Values ( " & CurrToStr(AscurrencyF(q("Emp_id"))) & " , " & IntToStr(i) & " , 0, 0 , 0 , 0 , 0 ," & IntToStr(idx) & " )"
                            Call T11_AdoDB.Excute_SQL(cn1, sqlstr)
                        Catch
                        End Try
                    End If

                Next
            Next
            If Not sender Is Nothing Then e.UpdateProgress(sender.Maximum, "The task is done!")

            cn1.Close()
            cn1.Dispose()
        Catch ex As Exception
            ' Any error outside the per-insert Try ends the run and, when a progress bar is
            ' present, reports its message there.
            If Not sender Is Nothing Then e.UpdateProgress(sender.Maximum, "Error : " & ex.Message)
            cn1.Dispose()
        End Try
    End Sub

End Class
