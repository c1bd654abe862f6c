' Lets a user edit the weekly timetable of one duration group, one day row at a time, in table
' Times_b, and keep that group's total duty in Times_a current. The group id and the selected day
' id travel between requests in Session, and the day buttons and OpenData load the matching row
' into the form. Button8 saves the form to the current day, and btnRepeat copies it to every other
' day. Insertrecord always deletes the day's row before inserting it and then rewrites the group
' total.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Public Class Schedules
    Inherits BasForm
    ''' <summary>
    ''' Each postback builds a new page instance, so this connection is opened on demand by OpenData
    ''' or Insertrecord and closed again in the same method.
    ''' </summary>
    Dim DBconnection As SqlConnection
    ''' <summary>
    ''' Copies of Session DurID and DayID, refreshed on each load because page fields do not survive
    ''' between requests.
    ''' </summary>
    Dim DurID, DayID As Integer
    ''' <summary>
    ''' Key used both for the permission checks and as the prefix of every log entry from this page.
    ''' </summary>
    Private formname As String = "Dur_Groups"


    ''' <summary>
    ''' Without "Open" permission the user is sent to the default page. Otherwise the ids are
    ''' reloaded from Session, and on the first request the stored row is shown with the Saturday
    ''' label.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '------------------CanUserDoOperation------------------------------------
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
        Else
            DurID = Session!DurID
            DayID = Session!DayID
            If Not IsPostBack Then
                DurID = Session!DurID
                OpenData()
                LbDayName.Text = BiMsg("السبت", "Sat")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the Times_b row for the current group and the day held in Session into the form, and
    ''' logs and shows any error.
    ''' </summary>
    Sub OpenData()
        Dim Dataset As DataSet = Nothing
        DayID = Session!DayID
        Try
            InitConnection_2(DBconnection, GetConnectionStr)
            ' A group id of 0 loads nothing and leaves the form as it is.
            If DurID = 0 Then

            Else
                ' Times_b holds at most one row per Dur_id and Day_id pair, because Insertrecord
                ' deletes before it inserts, so ReadrowData reads only the first row.
                Dataset = FillDatasetOneTable(DBconnection, "SELECT * FROM Times_b Where (Day_id=" & DayID.ToString & ") and (Dur_id=" & DurID.ToString & ")", "Times1b")
                ReadrowData(Dataset)
            End If
            DBconnection.Close()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds one Times_b row from the form for the given day, replaces any existing row for that
    ''' day, and then rewrites the group's Total_duty in Times_a. Every time box is sent through
    ''' TimestrToMinIndexStr, so times are stored as minute indexes.
    ''' </summary>
    Sub Insertrecord(ByVal Day_ID As Integer)
        Dim SQL As String
        Dim totalduty, BeginOpenShift, nEndOpenShift As Integer
        ' For an overlapping shift the total duty and the next-day end come straight from their
        ' own boxes. Otherwise the total is the sum of MinBetween over the four In/Out pairs.
        If overlapshift.Checked = True Then
            totalduty = TimeToMinIndex(TimeToInt(STrToTime(OpenShiftTotalduty.Text)))
            nEndOpenShift = TimeToMinIndex(TimeToInt(STrToTime(FOpenShiftEndDay.Text)))
        Else
            totalduty = MinBetween(STrToTime(txtIN_1.Text), STrToTime(txtOut_1.Text))
            totalduty = totalduty + MinBetween(STrToTime(txtIN_2.Text), STrToTime(txtOut_2.Text))
            totalduty = totalduty + MinBetween(STrToTime(txtIN_3.Text), STrToTime(txtOut_3.Text))
            totalduty = totalduty + MinBetween(STrToTime(txtIN_4.Text), STrToTime(txtOut_4.Text))
            ' A shift that does not overlap stores 0 in Next_Day_nEnd.
            nEndOpenShift = 0
        End If
        ' The column list and the value list must stay in the same order, four slots per column
        ' group, because values are appended by position only.
        SQL = " Insert Into [Times_b]([Dur_id] , [Day_id] , [Is_Vac] , [Is_OverLap] , [Next_Day_nEnd] , [Total_duty] , " &
        "[BeginIn_1] , [BeginIn_2] , [BeginIn_3] , [BeginIn_4] ," &
        "[nStart_1] , [nStart_2] , [nStart_3] , [nStart_4] , " &
        "     [EndIn_1] , [EndIn_2] , [EndIn_3] , [EndIn_4] ," &
        "   [BeginOut_1] , [BeginOut_2] , [BeginOut_3] , [BeginOut_4] ," &
        "[nEnd_1] , [nEnd_2] , [nEnd_3] , [nEnd_4] ," &
        "[EndOut_1] , [EndOut_2] , [EndOut_3] , [EndOut_4]   ," &
        "[Late_1] , [Late_2] , [Late_3] , [Late_4] ," &
        "[Early_1] , [Early_2] , [Early_3] , [Early_4] )" &
        "Values (" & DurID.ToString & "," & Day_ID.ToString & "," & IIf(cbHliday.Checked, "1", "0") & ","
        ' Each check box is written as 1 or 0, which is what ReadrowData compares Is_OverLap
        ' against.
        SQL = SQL & IIf(overlapshift.Checked, "1", "0") & "," & IntToStr(nEndOpenShift) & "," & IntToStr(totalduty) & ","
        ' The txtStartIN, txtIN and txtEndIn boxes map to the BeginIn, nStart and EndIn columns.
        ' ReadrowData uses the same mapping in reverse.
        SQL = SQL & TimestrToMinIndexStr(txtStartIN_1.Text) & "," & TimestrToMinIndexStr(txtStartIN_2.Text) & "," & TimestrToMinIndexStr(txtStartIN_3.Text) & "," & TimestrToMinIndexStr(txtStartIN_4.Text) & ","
        SQL = SQL & TimestrToMinIndexStr(txtIN_1.Text) & "," & TimestrToMinIndexStr(txtIN_2.Text) & "," & TimestrToMinIndexStr(txtIN_3.Text) & "," & TimestrToMinIndexStr(txtIN_4.Text) & ","
        SQL = SQL & TimestrToMinIndexStr(txtEndIn_1.Text) & "," & TimestrToMinIndexStr(txtEndIN_2.Text) & "," & TimestrToMinIndexStr(txtEndIN_3.Text) & "," & TimestrToMinIndexStr(txtEndIN_4.Text) & ","
        SQL = SQL & TimestrToMinIndexStr(txtStartOut_1.Text) & "," & TimestrToMinIndexStr(txtStartOut_2.Text) & "," & TimestrToMinIndexStr(txtStartOut_3.Text) & "," & TimestrToMinIndexStr(txtStartOut_4.Text) & ","
        SQL = SQL & TimestrToMinIndexStr(txtOut_1.Text) & "," & TimestrToMinIndexStr(txtOut_2.Text) & "," & TimestrToMinIndexStr(txtOut_3.Text) & "," & TimestrToMinIndexStr(txtOut_4.Text) & ","
        SQL = SQL & TimestrToMinIndexStr(txtEndOut_1.Text) & "," & TimestrToMinIndexStr(txtEndOut_2.Text) & "," & TimestrToMinIndexStr(txtEndOut_3.Text) & "," & TimestrToMinIndexStr(txtEndOut_4.Text) & ","
        ' Late and Early minutes are stored as plain numbers through IntStrtoSQLstr, not as minute
        ' indexes.
        SQL = SQL & IntStrtoSQLstr(txtLate_1.Text) & "," & IntStrtoSQLstr(txtLate_2.Text) & "," & IntStrtoSQLstr(txtLate_3.Text) & "," & IntStrtoSQLstr(txtLate_4.Text) & ","
        SQL = SQL & IntStrtoSQLstr(txtEarly_1.Text) & "," & IntStrtoSQLstr(txtEarly_2.Text) & "," & IntStrtoSQLstr(txtEarly_3.Text) & "," & IntStrtoSQLstr(txtEarly_4.Text) & ")"
        Try
            ' The field is only set again here when it is Nothing, so a connection left over from
            ' an earlier call is reused.
            If DBconnection Is Nothing Then
                InitConnection_2(DBconnection, GetConnectionStr)
            End If
            ' Deleting first makes the save a replace, so saving the same day twice leaves one
            ' row.
            Dim cmdString As String = " Delete from Times_b where (Dur_id=" & DurID.ToString & ")and (Day_id=" & Day_ID.ToString & ")"
            AdapterOperation(DBconnection, cmdString, "Delete")
            AdapterOperation(DBconnection, SQL, "Insert")
            ' The duty of every day row of this group is summed, and the sum is written to the
            ' group's Times_a row, so this must run after the insert.
            Dim SumDuty As Double = DSum("Times_b", "Total_duty", "Dur_id=" & DurID.ToString)
            '------------------Update Times_a Total-Duty ---------------------------------------------
            Excute_SQL(DBconnection, "Update Times_a Set Total_duty = " & currAsStrF(SumDuty) & " Where Dur_id=" & DurID.ToString)

        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        Finally
            ' The connection is closed whether the save worked or failed.
            If DBconnection IsNot Nothing Then DBconnection.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Fills the form from the first row of the dataset. Stored minute indexes are turned back into
    ''' time strings, and an empty result clears the form.
    ''' </summary>
    Sub ReadrowData(ByVal ds As DataSet)
        Dim rw As DataRow
        If ds.Tables(0).Rows.Count = 0 Then
            ClearTxtdata()
            Return
        End If
        rw = ds.Tables(0).Rows(0)
        If rw Is Nothing Then Return
        ' Boxes receive the columns in the same pairing that Insertrecord writes, which keeps a
        ' load and then a save lossless.
        txtStartIN_1.Text = MinIndexStrToTimestr(rw("BeginIn_1").ToString)
        txtStartIN_2.Text = MinIndexStrToTimestr(rw("BeginIn_2").ToString)
        txtStartIN_3.Text = MinIndexStrToTimestr(rw("BeginIn_3").ToString)
        txtStartIN_4.Text = MinIndexStrToTimestr(rw("BeginIn_4").ToString)

        txtIN_1.Text = MinIndexStrToTimestr(rw("nStart_1").ToString)
        txtIN_2.Text = MinIndexStrToTimestr(rw("nStart_2").ToString)
        txtIN_3.Text = MinIndexStrToTimestr(rw("nStart_3").ToString)
        txtIN_4.Text = MinIndexStrToTimestr(rw("nStart_4").ToString)

        txtEndIn_1.Text = MinIndexStrToTimestr(rw("EndIn_1").ToString)
        txtEndIN_2.Text = MinIndexStrToTimestr(rw("EndIn_2").ToString)
        txtEndIN_3.Text = MinIndexStrToTimestr(rw("EndIn_3").ToString)
        txtEndIN_4.Text = MinIndexStrToTimestr(rw("EndIn_4").ToString)

        '-----------------------Time Out -------------------------------------


        txtStartOut_1.Text = MinIndexStrToTimestr(rw("BeginOut_1").ToString)
        txtStartOut_2.Text = MinIndexStrToTimestr(rw("BeginOut_2").ToString)
        txtStartOut_3.Text = MinIndexStrToTimestr(rw("BeginOut_3").ToString)
        txtStartOut_4.Text = MinIndexStrToTimestr(rw("BeginOut_4").ToString)

        txtOut_1.Text = MinIndexStrToTimestr(rw("nEnd_1").ToString)
        txtOut_2.Text = MinIndexStrToTimestr(rw("nEnd_2").ToString)
        txtOut_3.Text = MinIndexStrToTimestr(rw("nEnd_3").ToString)
        txtOut_4.Text = MinIndexStrToTimestr(rw("nEnd_4").ToString)

        txtEndOut_1.Text = MinIndexStrToTimestr(rw("EndOut_1").ToString)
        txtEndOut_2.Text = MinIndexStrToTimestr(rw("EndOut_2").ToString)
        txtEndOut_3.Text = MinIndexStrToTimestr(rw("EndOut_3").ToString)
        txtEndOut_4.Text = MinIndexStrToTimestr(rw("EndOut_4").ToString)

        ' Late and Early go back into their boxes unchanged because they were stored as plain
        ' numbers.
        txtLate_1.Text = rw("Late_1").ToString
        txtLate_2.Text = rw("Late_2").ToString
        txtLate_3.Text = rw("Late_3").ToString
        txtLate_4.Text = rw("Late_4").ToString

        txtEarly_1.Text = rw("Early_1").ToString
        txtEarly_2.Text = rw("Early_2").ToString
        txtEarly_3.Text = rw("Early_3").ToString
        txtEarly_4.Text = rw("Early_4").ToString
        ' Only a stored 1 checks the overlap box, and the next-day end field and HyperLink1 are
        ' shown only when it is checked.
        overlapshift.Checked = IIf(AsIntegerF(rw("Is_OverLap")) = 1, True, False)
        HyperLink1.Visible = overlapshift.Checked
        FOpenShiftEndDay.Visible = overlapshift.Checked
        FOpenShiftEndDay.Text = MinIndexStrToTimestr(rw("Next_Day_nEnd").ToString)
        ' Total_duty is shown in the open-shift box whether or not the shift overlaps.
        OpenShiftTotalduty.Text = MinIndexStrToTimestr(rw("Total_duty").ToString)
        ' The text of Is_Vac is converted implicitly to the Boolean state of the holiday box.
        cbHliday.Checked = rw("Is_Vac").ToString

    End Sub
    Protected Sub btnDurrations_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDurrations.Click
        Response.Redirect("~/Main/SetupForms/DurationGroups.aspx")
    End Sub
    ''' <summary>
    ''' Empties every slot box and also unchecks the holiday box, unlike ClearData. It is used when
    ''' the selected day has no row.
    ''' </summary>
    Sub ClearTxtdata()
        txtStartIN_1.Text = ""
        txtStartIN_2.Text = ""
        txtStartIN_3.Text = ""
        txtStartIN_4.Text = ""

        txtIN_1.Text = ""
        txtIN_2.Text = ""
        txtIN_3.Text = ""
        txtIN_4.Text = ""

        txtEndIn_1.Text = ""
        txtEndIN_2.Text = ""
        txtEndIN_3.Text = ""
        txtEndIN_4.Text = ""
        '------------------------Time out --------------------------------

        txtStartOut_1.Text = ""
        txtStartOut_2.Text = ""
        txtStartOut_3.Text = ""
        txtStartOut_4.Text = ""

        txtOut_1.Text = ""
        txtOut_2.Text = ""
        txtOut_3.Text = ""
        txtOut_4.Text = ""

        txtEndOut_1.Text = ""
        txtEndOut_2.Text = ""
        txtEndOut_3.Text = ""
        txtEndOut_4.Text = ""

        txtLate_1.Text = ""
        txtLate_2.Text = ""
        txtLate_3.Text = ""
        txtLate_4.Text = ""

        txtEarly_1.Text = ""
        txtEarly_2.Text = ""
        txtEarly_3.Text = ""
        txtEarly_4.Text = ""
        cbHliday.Checked = False
    End Sub
    ''' <summary>
    ''' Shared handler for the seven day buttons. Day ids run from Saturday as 1 to Friday as 7, and
    ''' the id is stored in Session before OpenData reads it.
    ''' </summary>
    Protected Sub btn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
                                                btnsat.Click, btnSun.Click, Btnmon.Click, Btntue.Click, _
                                                Btnwed.Click, Btnthr.Click, Btnfri.Click
        If sender Is btnsat Then
            Session!DayID = 1
            OpenData()
            LbDayName.Text = BiMsg("السبت", "Sat")
        ElseIf sender Is btnSun Then
            Session!DayID = 2
            OpenData()
            LbDayName.Text = BiMsg("الاحد", "Sun")
        ElseIf sender Is Btnmon Then
            Session!DayID = 3
            OpenData()
            LbDayName.Text = BiMsg("الاثنين", "Mon")
        ElseIf sender Is Btntue Then
            Session!DayID = 4
            OpenData()
            LbDayName.Text = BiMsg("الثلاثاء", "Tue")
        ElseIf sender Is Btnwed Then
            Session!DayID = 5
            OpenData()
            LbDayName.Text = BiMsg("الاربعاء", "Wend")
        ElseIf sender Is Btnthr Then
            Session!DayID = 6
            OpenData()
            LbDayName.Text = BiMsg("الخمبس", "Thr")
        ElseIf sender Is Btnfri Then
            Session!DayID = 7
            OpenData()
            LbDayName.Text = BiMsg("الجمعة", "Fri")
        End If
    End Sub
    ''' <summary>
    ''' Saves the form to the current day after checking "Add" permission. When the holiday box is
    ''' checked, all slot boxes are emptied first, so the saved row carries only the holiday flag.
    ''' </summary>
    Protected Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        '------------------CanUserDoOperation------------------------------------
        If Not UserSec.CanUserDoOperation(formname, "Add") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        DayID = Session!DayID
        '---------------- ClearData -------------------------
        If cbHliday.Checked Then ClearData()
        Insertrecord(DayID)
    End Sub

    ''' <summary>
    ''' Copies the current form to each other day of the week. With DayID 3 it writes days 1, 2, 4,
    ''' 5, 6 and 7, six saves, and each replaces that day's row and recomputes the group total.
    ''' </summary>
    Protected Sub btnRepeat_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRepeat.Click
        Dim I As Integer
        '------------------CanUserDoOperation------------------------------------
        If Not UserSec.CanUserDoOperation(formname, "Add") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        DayID = Session!DayID
        For I = 1 To 7
            If I <> DayID Then
                Insertrecord(I)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Shows or hides the next-day end field and its link to match the overlap box.
    ''' </summary>
    Protected Sub overlapshift_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles overlapshift.CheckedChanged
        HyperLink1.Visible = overlapshift.Checked
        FOpenShiftEndDay.Visible = overlapshift.Checked
    End Sub

    Protected Sub OpenShiftTotalduty_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OpenShiftTotalduty.TextChanged

    End Sub
    ''' <summary>
    ''' Empties all four slots but leaves the holiday box checked, so that a holiday save keeps
    ''' Is_Vac set to 1.
    ''' </summary>
    Sub ClearData()

        txtStartIN_1.Text = ""
        txtIN_1.Text = ""
        txtEndIn_1.Text = ""

        txtStartOut_1.Text = ""
        txtOut_1.Text = ""
        txtEndOut_1.Text = ""
        txtLate_1.Text = ""
        txtEarly_1.Text = ""
        txtStartIN_2.Text = ""
        txtIN_2.Text = ""
        txtEndIN_2.Text = ""

        txtStartOut_2.Text = ""
        txtOut_2.Text = ""
        txtEndOut_2.Text = ""
        txtLate_2.Text = ""
        txtEarly_2.Text = ""
        txtStartIN_3.Text = ""
        txtIN_3.Text = ""
        txtEndIN_3.Text = ""

        txtStartOut_3.Text = ""
        txtOut_3.Text = ""
        txtEndOut_3.Text = ""
        txtLate_3.Text = ""
        txtEarly_3.Text = ""
        txtStartIN_4.Text = ""
        txtIN_4.Text = ""
        txtEndIN_4.Text = ""

        txtStartOut_4.Text = ""
        txtOut_4.Text = ""
        txtEndOut_4.Text = ""
        txtLate_4.Text = ""
        txtEarly_4.Text = ""

    End Sub

    ''' <summary>
    ''' Checking the holiday box clears the slot boxes straight away, and unchecking it leaves them
    ''' empty.
    ''' </summary>
    Protected Sub cbHliday_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbHliday.CheckedChanged
        If cbHliday.Checked Then ClearData()
    End Sub
End Class
