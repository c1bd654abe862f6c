Imports System.Data
Imports Xunit
Imports ObneDex

' The date, time, token and criteria rules the pages rest on (dates are yyyymmdd integers, times
' minutes after midnight).
Public Class T11Tests

    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    Public Sub PostingTurnsLateAndEarlyWindowsAtTheDaysEdgesIntoDuty(shiftType As Integer)
        ' A late window from minute 0 (an overnight shift wrapped past midnight) and an early-leave
        ' window up to minute 1439, each reached by a present minute.
        Dim shift As New DataTable()
        shift.Columns.Add("Shift_Type", GetType(Integer))
        shift.Rows.Add(shiftType)
        Dim minutes(1439) As Byte
        minutes(0) = 2 : minutes(1) = 2 : minutes(1438) = 3 : minutes(1439) = 3
        Call New TranactionsPost().StudyPeriod(shift.Rows(0), minutes, 1, 1439)
        Assert.Equal("6 6 6 6", String.Join(" ", minutes(0), minutes(1), minutes(1438), minutes(1439)))
    End Sub

    <Fact>
    Public Sub ATrainingDayIsToldApartFromAVacationDay()
        ' Two days of training (Trans_Type 1) from 11 March 2024.
        Dim days() As Emp_Calculations.TVdays_ = {New Emp_Calculations.TVdays_ With {.Emp_id = 7, .nDate = 20240311, .Days = 2, .VType = 1, .VTrans_type = 1}}
        Dim vacations(0) As Emp_Calculations.TvacList_
        Dim trip, training As Boolean
        Assert.True(New Emp_Calculations().IsEmpVacation(7, New Date(2024, 3, 12), days, vacations, trip, training))
        Assert.True(training)
        Assert.False(trip)
    End Sub

    <Fact>
    Public Sub DatesRoundTripAsYyyymmddAndText()
        Assert.Equal(20240315, T11.DateToInt(New Date(2024, 3, 15)))
        Assert.Equal(New Date(2024, 2, 29), T11.IntToDate(20240229))
        Assert.Equal("15/03/2024", T11.DateToString(20240315))
        Assert.Equal(New Date(2024, 3, 15), T11.StrToDate("15/03/2024"))
        Assert.Equal(New Date(2024, 3, 15), T11.StrToDate("2024-03-15"))
        ' What is no date gives Delphi's day zero.
        Assert.Equal(18991230, T11.DateToInt(T11.IntToDate(20230229)))
        Assert.Equal(18991230, T11.DateToInt(T11.StrToDate("")))
    End Sub

    <Fact>
    Public Sub HijriDatesConvertBothWays()
        ' 1 Ramadan 1445 is 11 March 2024 (Umm al-Qura).
        Assert.Equal(14450901, T11.ConvertDate(20240311))
        Assert.Equal(20240311, T11.ConvertDate(14450901))
        Assert.True(T11.IsHijri(14450901))
        Assert.False(T11.IsHijri(20240311))
        ' A Hijri date typed in the Hijri box is read as its Gregorian day.
        Assert.Equal(New Date(2024, 3, 11), T11.StrToDate("01/09/1445"))
        ' The report headers' form, as RepPermission_426 writes it.
        Assert.Equal("01/09/1445", T11.ConvertDate(T11.DateToInt(T11.StrToDate("11/03/2024"))).DateToString)
        Assert.Equal(0, T11.ConvertDate(18991230))
    End Sub

    <Fact>
    Public Sub ScheduleDaysRunSaturdayToFriday()
        Assert.Equal(1, T11.nDay_of_Week(20240316))
        Assert.Equal(7, T11.nDay_of_Week(20240315))
        ' GetDayNo (weekday + 1, wrapped) gives the same numbering.
        Assert.Equal(1, New Emp_Calculations().GetDayNo(New Date(2024, 3, 16)))
    End Sub

    <Fact>
    Public Sub TimesAreMinutesAfterMidnight()
        Assert.Equal(510, T11.TimeToMinIndex(T11.TimeToInt(T11.STrToTime("08:30"))))
        Assert.Equal("510", T11.TimestrToMinIndexStr("08:30"))
        Assert.Equal("08:30", T11.MinIndexStrToTimestr("510"))
        Assert.Equal("24:30", T11.IntToTimeString(1470))
        Assert.Equal("25:30", T11.Time2Str(1530))
        ' A shift ending before it starts runs past midnight (Schedules' total duty).
        Assert.Equal(480, T11.MinBetween(T11.STrToTime("22:00"), T11.STrToTime("06:00")))
    End Sub

    <Fact>
    Public Sub GetTokenConsumesItsString()
        Dim S As String = "Port=3" & vbCrLf & "Baud=9600"
        Dim Item As String = T11.GetToken(S, vbCrLf)
        Assert.Equal("Port=3", Item)
        Assert.Equal("Baud=9600", S)
        T11.GetToken(Item, "=")
        Assert.Equal("3", Item)
        Assert.Equal("Baud=9600", T11.GetToken(S, vbCrLf))
        Assert.Equal("", S)
        Dim Terminals As String = " 1,2-3"
        Dim Seps() As Char = {" "c, ","c, "-"c}
        Assert.Equal(3, T11.TokenCount(Terminals, Seps))
        Assert.Equal("1", T11.GetToken_(Terminals, Seps))
        Assert.Equal("2", T11.GetToken_(Terminals, Seps))
    End Sub

    <Fact>
    Public Sub AddToJoinsBracketedConditions()
        Dim Shifts As String = ""
        T11.AddTo("(A.Time_in>0)or(A.Time_out>0)", Shifts, False)
        T11.AddTo("B.Time_in>0", Shifts, False)
        Dim Cri As String = "x=1"
        T11.AddTo(Shifts, Cri, True)
        T11.AddTo("", Cri, True)
        Assert.Equal("x=1 And (((A.Time_in>0)or(A.Time_out>0)) Or (B.Time_in>0))", Cri)
    End Sub

    <Fact>
    Public Sub StoredSecretsDecryptAndPlainTextPassesThrough()
        Dim Stored As String = T11.EncryptStr("pa's 1")
        Assert.DoesNotContain("'", Stored)
        Assert.NotEqual("pa's 1", Stored)
        Assert.Equal("pa's 1", T11.DecryptStr(Stored))
        ' Login_Employee decrypts the typed id and password.
        Assert.Equal("15", T11.DecryptStr("15"))
    End Sub

End Class
