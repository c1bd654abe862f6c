Imports System.Data.SqlClient
Partial Public Class UncompleteTrans
    Inherits BasForm
    ''' <summary>
    ''' Each request gets a new page instance, so these fields start from their initial values on
    ''' every postback. The chosen month and year, and the selected transaction's keys, are carried
    ''' between requests only through Session.
    ''' </summary>
    Dim DBconnection As SqlConnection
    Dim dsUnCompleteTrans As DataSet
    ''' <summary>
    ''' Button4_Click and Button5_Click give Tim an employee id and call FillTimes with a date
    ''' before they read its T1a, T1b, T2a and T2b values.
    ''' </summary>
    Dim Tim As New TTime_class
    Dim CurYear, CurMonth As Integer
    Dim CurDate As Integer
    Dim trdate As String = ""
    Dim Emp_ID As String = ""
    Dim Trans_ID As String = ""
    Dim TimeIn As String = ""
    Dim timeOut As String = ""
    Dim Checkin As Boolean
    Dim Checkout As Boolean
    ''' <summary>
    ''' Key passed to UserSec.CanUserDoOperation in every "Open" and "edit" permission check on this
    ''' page.
    ''' </summary>
    Dim formname As String = "Trans_List_2"

    ''' <summary>
    ''' A user without "Open" rights is sent to DefaultPage before any data loads. On the first
    ''' request only, the current month and year go into both the text boxes and Session. Every
    ''' later handler reads them back from Session before calling OpenData.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)

            Response.Flush()
            Exit Sub
        End If
        If Not IsPostBack Then
            CurDate = DateToInt(Date.Now)
            CurYear = YearOf(Date.Now)
            CurMonth = MonthOf(Date.Now)
            Session("CurDate") = CurDate
            Session("CurYear") = CurYear
            Session("CurMonth") = CurMonth
            txtMonth.Text = CurMonth.ToString
            txtYear.Text = CurYear.ToString
            OpenData()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for the month held in Session. It builds the query from the radio list
    ''' filter, loads it, adds display columns, binds the grid and closes the connection.
    ''' </summary>
    Sub OpenData()
        CurMonth = Session("CurMonth")
        CurYear = Session("CurYear")
        Dim sTemp As String
        ' FromDate is day 1 and ToDate takes its day from DaysInAMonth, so the inclusive Between
        ' covers the whole month. For example, month 2 of a leap year ends at day 29.
        Dim FromDate As Integer = DateEncode(CurYear, CurMonth, 1)
        Dim ToDate As Integer = DateEncode(CurYear, CurMonth, DaysInAMonth(CurYear, CurMonth))
        lDate.Text = "Date From : " & DateToDashString(FromDate) & " To : " & DateToDashString(ToDate)
        Dim sSql As String
        sSql = "SELECT [Emp_Trans].[Trans_id] , [Emp_Trans].[Emp_id] ," & _
            "[Emp_Trans].[Trans_date], Employees.Name_a As EmpNameA, Firms.Name_a As FirmNameA, Time_in,Time_out," & _
            " [Emp_Trans].[Check_in] ,[Emp_Trans].[Check_out] ," & _
            " [Emp_Trans].[Posted] ,[Emp_Trans].[Remarks] ," & _
            " [Emp_Trans].[Dur_id] , Employees.Name_e As EmpNameE, Firms.Name_e As FirmNameE " & _
                 " FROM ( Emp_Trans INNER JOIN Employees ON Emp_Trans.Emp_id = Employees.Emp_id   ) " & _
            "INNER JOIN Firms ON Employees.Firm_id = Firms.Firm_id "
        ' Each choice keeps rows where exactly one of the two flags is set. Indexes 0 and 1 take
        ' Trans_id 1 with only the check-in flag or only the check-out flag. Indexes 2 and 3 do
        ' the same for Trans_id 2. Any other index, including -1 when nothing is selected, takes
        ' every row whose flags differ.
        If rblInOut.SelectedIndex = 0 Then
            sTemp = "(Trans_id=1) AND (Check_in<>0) AND (Check_out = 0)"
        ElseIf rblInOut.SelectedIndex = 1 Then
            sTemp = "(Trans_id=1) AND (Check_in=0) AND (Check_out <> 0)"
        ElseIf rblInOut.SelectedIndex = 2 Then
            sTemp = "(Trans_id=2) AND (Check_in<>0) AND (Check_out = 0)"
        ElseIf rblInOut.SelectedIndex = 3 Then
            sTemp = "(Trans_id=2) AND (Check_in=0) AND (Check_out <> 0)"
        Else
            sTemp = "(Check_in <> Check_out)"
        End If
        ' Admin employees are excluded in every filter. Rows are ordered by date, then firm, then
        ' employee.
        sTemp = "   Where (Trans_date Between " + IntToStr(FromDate) + " And " + IntToStr(ToDate) + ") and ( Employees.Admin=0 )And " & sTemp & _
        " Order By   Emp_Trans.Trans_date, Employees.Firm_id, Emp_Trans.Emp_id"
        sSql = sSql & sTemp
        Try
            InitConnection_2(DBconnection, GetConnectionString())
            dsUnCompleteTrans = FillDatasetOneTable(DBconnection, sSql, "UnCompleteTrans")
            ' Three string columns are added to the loaded table and filled for each row. The grid
            ' can then show formatted times and dates while the raw Time_in, Time_out and
            ' Trans_date values stay in the row.
            AddCalulatedField(dsUnCompleteTrans.Tables(0), "TimeIn", "System.String")
            AddCalulatedField(dsUnCompleteTrans.Tables(0), "TimeOut", "System.String")
            AddCalulatedField(dsUnCompleteTrans.Tables(0), "TransDate", "System.String")
            For Each drow As DataRow In dsUnCompleteTrans.Tables(0).Rows
                drow.Item("TimeIn") = MinIndexStrToTimestr(drow.Item("Time_In").ToString)
                drow.Item("TimeOut") = MinIndexStrToTimestr(drow.Item("Time_out").ToString)
                drow.Item("TransDate") = DateToString(StrToInt(drow.Item("Trans_Date").ToString))
            Next drow

            gvUncompleteTrans.DataSource = dsUnCompleteTrans
            gvUncompleteTrans.DataBind()

            ' Any error while connecting, loading or binding is shown through Show_msg instead of
            ' propagating to the page.
            DBconnection.Close()
        Catch ex As Exception
            Show_msg(ex.Message, "")

        End Try

    End Sub
    ''' <summary>
    ''' Changing the filter reloads the same month under the new condition.
    ''' </summary>
    Protected Sub rblInOut_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rblInOut.SelectedIndexChanged
        CurMonth = Session("CurMonth")
        CurYear = Session("CurYear")
        OpenData()
    End Sub
    ''' <summary>
    ''' Steps back one month and wraps the year, so month 1 of year Y becomes month 12 of year Y-1.
    ''' Session and the text boxes are updated before OpenData, because OpenData reads the month
    ''' from Session.
    ''' </summary>
    Protected Sub btn_Prev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Prev.Click
        CurMonth = Session("CurMonth")
        CurYear = Session("CurYear")
        Dec(CurMonth, 1)
        If CurMonth < 1 Then
            CurMonth = 12
            Dec(CurYear, 1)
        End If
        Session("CurYear") = CurYear
        Session("CurMonth") = CurMonth
        txtMonth.Text = CurMonth.ToString
        txtYear.Text = CurYear.ToString
        OpenData()
    End Sub
    ''' <summary>
    ''' Mirror of btn_Prev_Click: month 12 of year Y becomes month 1 of year Y+1.
    ''' </summary>
    Protected Sub btn_Next_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Next.Click
        CurMonth = Session("CurMonth")
        CurYear = Session("CurYear")
        Inc(CurMonth, 1)
        If CurMonth > 12 Then
            CurMonth = 1
            Inc(CurYear, 1)
        End If
        Session("CurYear") = CurYear
        Session("CurMonth") = CurMonth
        txtMonth.Text = CurMonth.ToString
        txtYear.Text = CurYear.ToString
        OpenData()
    End Sub
    ''' <summary>
    ''' Out-of-range input is replaced before use. A month outside 1 to 12 becomes 1, and a year
    ''' outside 1300 to 3000 becomes 2015, so month "13" loads month 1. The corrected values are
    ''' stored in Session for later postbacks.
    ''' </summary>
    Protected Sub btnMonth_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMonth.Click
        If AsIntegerF(txtMonth.Text) > 12 Or AsIntegerF(txtMonth.Text) < 1 Then txtMonth.Text = "1"
        If AsIntegerF(txtYear.Text) > 3000 Or AsIntegerF(txtYear.Text) < 1300 Then txtYear.Text = "2015"
        CurMonth = StrToInt(txtMonth.Text)
        CurYear = StrToInt(txtYear.Text)
        Session("CurYear") = CurYear
        Session("CurMonth") = CurMonth
        OpenData()
    End Sub
    ''' <summary>
    ''' The new page index must be set before OpenData binds, or the grid would render the old page
    ''' again.
    ''' </summary>
    Protected Sub gvUncompleteTrans_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvUncompleteTrans.PageIndexChanging
        gvUncompleteTrans.PageIndex = e.NewPageIndex
        CurMonth = Session("CurMonth")
        CurYear = Session("CurYear")
        OpenData()
    End Sub
    ''' <summary>
    ''' Setting EditIndex to -1 before rebinding returns the row to its read-only template.
    ''' </summary>
    Protected Sub gvUncompleteTrans_RowCancelingEdit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCancelEditEventArgs) Handles gvUncompleteTrans.RowCancelingEdit
        Me.gvUncompleteTrans.EditIndex = -1
        CurMonth = Session("CurMonth")
        CurYear = Session("CurYear")
        OpenData()
    End Sub
    Protected Sub gvUncompleteTrans_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvUncompleteTrans.RowDataBound
    End Sub
    ''' <summary>
    ''' EditIndex is set before OpenData rebinds, so the chosen row renders with the edit template
    ''' whose text boxes RowUpdating reads.
    ''' </summary>
    Protected Sub gvUncompleteTrans_RowEditing(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewEditEventArgs) Handles gvUncompleteTrans.RowEditing
        gvUncompleteTrans.EditIndex = e.NewEditIndex
        CurMonth = Session("CurMonth")
        CurYear = Session("CurYear")
        OpenData()
    End Sub
    Protected Sub gvUncompleteTrans_RowUpdating(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdateEventArgs) Handles gvUncompleteTrans.RowUpdating
        Try
            ' Without "edit" rights the row leaves edit mode, the grid is reloaded and no update
            ' runs.
            If Not UserSec.CanUserDoOperation(formname, "edit") Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                gvUncompleteTrans.EditIndex = -1

                OpenData()

                Exit Sub
            End If

            Dim DateStr, EmpId, RemarksStr, TimeInStr, TimeOutStr, TransIdStr As String
            Dim SQL

            ' The values come from the edit template's text boxes. Employee, date and transaction
            ' id pick the single row to update.
            DateStr = CType(gvUncompleteTrans.Rows(e.RowIndex).FindControl("Trans_Date_"), TextBox).Text
            EmpId = (CType(gvUncompleteTrans.Rows(e.RowIndex).FindControl("EmP_ID_"), TextBox).Text)

            TransIdStr = CType(gvUncompleteTrans.Rows(e.RowIndex).FindControl("Trans_ID_"), TextBox).Text
            TimeInStr = CType(gvUncompleteTrans.Rows(e.RowIndex).FindControl("Txtime_IN_"), TextBox).Text
            TimeOutStr = CType(gvUncompleteTrans.Rows(e.RowIndex).FindControl("Txtime_Out_"), TextBox).Text
            RemarksStr = (CType(gvUncompleteTrans.Rows(e.RowIndex).FindControl("TxRemarks_"), TextBox).Text)
            ' Each check flag is set to 1 when its time box holds non-blank text, and to 0
            ' otherwise, so clearing a time also clears its flag. ManualEdit is forced to 1.
            ' Single quotes in the remarks are doubled so they stay inside the SQL string literal.
            SQL = "Update [Emp_Trans]" & "Set  [Time_in]=" & TimestrToMinIndexStr(TimeInStr) & "  ," & _
                "[Time_out]=" & TimestrToMinIndexStr(TimeOutStr) & "  , [Check_in]=" & IIf(Trim(TimeInStr) <> "", "1", "0") & _
                "  ," & "[Check_out]=" & IIf(Trim(TimeOutStr) <> "", "1", "0") & _
                "  , [ManualEdit]=1 ," & "Remarks = '" & RemarksStr.Replace("'", "''") & "' " & _
                " where (" & "[Emp_id]= " & CurrToStr(AscurrencyF(EmpId)) & ")and " & _
                "([Trans_date]=" & IntToStr(AsIntegerF(DateStr)) & "  )" & " and (" & "[Trans_id]= " & IntToStr(AsIntegerF(TransIdStr)) & " )"

            ' After the update the grid leaves edit mode and reloads. A row whose flags are now
            ' equal no longer matches the filter and drops out of the list.
            Excute_SQL(DBconnection, SQL)
            gvUncompleteTrans.EditIndex = -1
            OpenData()

        Catch ex As Exception

            ' The error message goes both to T11.AddToLog and to Show_msg.
            T11.AddToLog(ex.Message, 0)

            Show_msg(ex.Message, "")

        End Try
    End Sub
    ''' <summary>
    ''' Deletes the row whose keys come from the item template labels. The date label holds display
    ''' text, so StrToDate parses it and DateToInt turns it into the integer form stored in
    ''' Trans_date.
    ''' </summary>
    Protected Sub gvPerson_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles gvUncompleteTrans.RowDeleting
        If Not UserSec.CanUserDoOperation(formname, "edit") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If

        Dim SQL As String = ""
        Dim EmpIdstr As String = ""
        Dim TransDate As Integer
        Dim TransId As String = ""
        TransDate = DateToInt(StrToDate((CType(gvUncompleteTrans.Rows(e.RowIndex).FindControl("lbTrans_Date_"), Label).Text)))
        EmpIdstr = (CType(gvUncompleteTrans.Rows(e.RowIndex).FindControl("lbEmp_id_"), Label).Text)
        TransId = (CType(gvUncompleteTrans.Rows(e.RowIndex).FindControl("lbTrans_ID_"), Label).Text)
        SQL = " Delete From Emp_Trans" & _
              " Where (Emp_id=" & CurrToStr(AscurrencyF(EmpIdstr)) & _
                              ") And (Trans_date=" & AsstringF(TransDate) & _
                              ") And (Trans_id=" & IntToStr(AsIntegerF(TransId)) & ")"

        ' The grid is reloaded so the deleted row leaves the list.
        Excute_SQL(DBconnection, SQL)
        OpenData()
    End Sub
    Protected Sub gvPerson_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles gvUncompleteTrans.Sorting
    End Sub
    ''' <summary>
    ''' Runs before the grid marks a row as selected. It reads that row's stored values again by
    ''' employee, transaction id and date, then passes them to GetEmpData, which keeps them in
    ''' Session for Button4_Click.
    ''' </summary>
    Protected Sub gvUncompleteTrans_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles gvUncompleteTrans.SelectedIndexChanging
        InitConnection_2(DBconnection, GetConnectionStr())
        Dim EmpId, TransId As String
        Dim TransDate As Integer
        Dim dsCollOfEmpPayments As DataSet
        EmpId = (CType(gvUncompleteTrans.Rows(e.NewSelectedIndex).FindControl("lbEmp_id_"), Label).Text)
        TransId = (CType(gvUncompleteTrans.Rows(e.NewSelectedIndex).FindControl("lbTrans_ID_"), Label).Text)
        TransDate = DateToInt(StrToDate((CType(gvUncompleteTrans.Rows(e.NewSelectedIndex).FindControl("lbTrans_Date_"), Label).Text)))

        dsCollOfEmpPayments = FillDatasetOneTable(DBconnection, "SELECT trans_id,emp_id,trans_date,time_in,time_out,check_in,check_out" & _
        " FROM Emp_Trans where (Emp_id=" & CurrToStr(AscurrencyF(EmpId)) & ") AND (Trans_id=" & IntToStr(AsIntegerF(TransId)) & ") AND (Trans_date=" & Asstring(TransDate) & ")", "UnCompleteTrans")

        GetEmpData(EmpId, dsCollOfEmpPayments)
    End Sub
    Protected Sub gvUncompleteTrans_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvUncompleteTrans.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Copies the first returned row into the fields and Session. Column positions follow the
    ''' select list in gvUncompleteTrans_SelectedIndexChanging: 0 trans_id, 2 trans_date, 3 time_in,
    ''' 4 time_out, 5 check_in, 6 check_out. emp_id at position 1 is taken from the parameter
    ''' instead. The table needs at least one row, since Rows(0) throws on an empty table.
    ''' </summary>
    Sub GetEmpData(ByVal EmpID As String, ByVal ds As DataSet)
        Emp_ID = EmpID
        Trans_ID = ds.Tables(0).Rows(0).Item(0).ToString
        trdate = ds.Tables(0).Rows(0).Item(2).ToString
        TimeIn = ds.Tables(0).Rows(0).Item(3).ToString
        timeOut = ds.Tables(0).Rows(0).Item(4).ToString
        Checkin = ds.Tables(0).Rows(0).Item(5)
        Checkout = ds.Tables(0).Rows(0).Item(6)
        Session("Trans_ID") = Trans_ID
        Session("Emp_ID") = Emp_ID
        Session("trdate") = trdate

        Session("TimeIn") = TimeIn
        Session("timeOut") = timeOut
        Session("Checkin") = Checkin
        Session("Checkout") = Checkout

    End Sub
    ''' <summary>
    ''' Completes the transaction last chosen with the grid's select command, using the values
    ''' GetEmpData kept in Session. A row must therefore be selected earlier in the same session.
    ''' Tim gets the employee id before FillTimes is called with the date, and the missing time is
    ''' computed from Tim's values.
    ''' </summary>
    Protected Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Not UserSec.CanUserDoOperation(formname, "edit") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim SQL As String
        Trans_ID = Session("Trans_ID")
        Emp_ID = Session("Emp_ID")
        trdate = Session("trdate")

        TimeIn = Session("TimeIn")
        timeOut = Session("timeOut")
        Checkin = Session("Checkin")
        Checkout = Session("Checkout")
        Tim.Emp_id = Emp_ID
        Tim.FillTimes(trdate)
        ' Trans_id 1 with only check-in gets Time_out from T1b minus HDiscOUTAM. Trans_id 1 with
        ' only check-out gets Time_in from T1a plus HDiscINAM. Trans_id 2 does the same with T2b
        ' and HDiscOUTPM, or T2a and HDiscINPM. Each case sets both flags and ManualEdit to 1,
        ' plus one Complete_ column. Any other combination updates nothing.
        If Trans_ID = 1 And Checkin And Not Checkout Then
            timeOut = Tim.T1b - Setupdata.HDiscOUTAM

            SQL = "Update Emp_Trans Set Time_in = " + TimeIn + ", Time_out = " & timeOut & ", Check_in=1, Complete_INAM=1, Check_out=1 , ManualEdit=1 " & _
            "Where (Emp_id=" & Emp_ID & ") And (Trans_date=" & trdate & ") And (Trans_id=" & Trans_ID & ")"

            Excute_SQL(DBconnection, SQL)

        ElseIf Trans_ID = 1 And Not Checkin And Checkout Then
            TimeIn = Tim.T1a + Setupdata.HDiscINAM

            SQL = "Update Emp_Trans Set Time_in = " + Asstring(TimeIn) + ", Time_out = " & Asstring(timeOut) & ", Check_in=1, Complete_INAM=1, Check_out=1 , ManualEdit=1 " & _
            "Where (Emp_id=" & Asstring(Emp_ID) & ") And (Trans_date=" & Asstring(trdate) & ") And (Trans_id=" & Trans_ID & ")"
            Excute_SQL(DBconnection, SQL)

        ElseIf Trans_ID = 2 And Checkin And Not Checkout Then
            timeOut = Tim.T2b - Setupdata.HDiscOUTPM
            SQL = "Update Emp_Trans Set Time_in = " + TimeIn + ", Time_out = " & timeOut & ", Check_in=1, Complete_OUTPM=1, Check_out=1 , ManualEdit=1 " & _
            "Where (Emp_id=" & Emp_ID & ") And (Trans_date=" & trdate & ") And (Trans_id=" & Trans_ID & ")"
            Excute_SQL(DBconnection, SQL)

        ElseIf Trans_ID = 2 And Not Checkin And Checkout Then
            TimeIn = Tim.T2a + Setupdata.HDiscINPM

            SQL = "Update Emp_Trans Set Time_in = " + Asstring(TimeIn) + ", Time_out = " & Asstring(timeOut) & _
            ", Check_in=1, Complete_INPM=1, Check_out=1 , ManualEdit=1 " & _
            "Where (Emp_id=" & Asstring(Emp_ID) & ") And (Trans_date=" & Asstring(trdate) & ") And (Trans_id=" & Trans_ID & ")"
            Excute_SQL(DBconnection, SQL)

        End If
        ' The grid is refreshed in every case, so a completed row leaves the list.
        OpenData()
    End Sub

    ''' <summary>
    ''' Applies the same four-case completion as Button4_Click to every row in Emp_Trans whose check
    ''' flags differ. The shown month, the radio filter and the Admin setting play no part in which
    ''' rows are changed.
    ''' </summary>
    Protected Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Not UserSec.CanUserDoOperation(formname, "edit") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Dim dt As DataTable
        Dim sSql As String

        dt = (OpenRecordSet("Select trans_id,emp_id,trans_date,time_in,time_out,check_in,check_out" & _
    " FROM Emp_Trans where (Check_in <> Check_out)"))
        ' When OpenRecordSet yields Nothing, no row changes and only the grid is reloaded.
        If dt IsNot Nothing Then
            For Each drow As Object In dt.Rows
                Trans_ID = drow(0)
                Emp_ID = drow(1)
                trdate = drow(2)
                TimeIn = drow(3)
                timeOut = drow(4)
                Checkin = drow(5)
                Checkout = drow(6)

                ' Tim is set up again for each row because each row can belong to a different
                ' employee and date. Rows that fit none of the four cases, such as a Trans_id
                ' other than 1 or 2, are left unchanged.
                Tim.Emp_id = Emp_ID
                Tim.FillTimes(trdate)
                If Trans_ID = 1 And Checkin And Not Checkout Then
                    timeOut = Tim.T1b - Setupdata.HDiscOUTAM

                    sSql = "Update Emp_Trans Set Time_in = " + TimeIn + ", Time_out = " & timeOut & ", Check_in=1, Complete_INAM=1, Check_out=1 , ManualEdit=1 " & _
                    "Where (Emp_id=" & Emp_ID & ") And (Trans_date=" & trdate & ") And (Trans_id=" & Trans_ID & ")"

                    Excute_SQL(DBconnection, sSql)

                ElseIf Trans_ID = 1 And Not Checkin And Checkout Then
                    TimeIn = Tim.T1a + Setupdata.HDiscINAM

                    sSql = "Update Emp_Trans Set Time_in = " + Asstring(TimeIn) + ", Time_out = " & Asstring(timeOut) & ", Check_in=1, Complete_INAM=1, Check_out=1 , ManualEdit=1 " & _
                    "Where (Emp_id=" & Asstring(Emp_ID) & ") And (Trans_date=" & Asstring(trdate) & ") And (Trans_id=" & Trans_ID & ")"
                    Excute_SQL(DBconnection, sSql)

                ElseIf Trans_ID = 2 And Checkin And Not Checkout Then
                    timeOut = Tim.T2b - Setupdata.HDiscOUTPM
                    sSql = "Update Emp_Trans Set Time_in = " + TimeIn + ", Time_out = " & timeOut & ", Check_in=1, Complete_OUTPM=1, Check_out=1 , ManualEdit=1 " & _
                    "Where (Emp_id=" & Emp_ID & ") And (Trans_date=" & trdate & ") And (Trans_id=" & Trans_ID & ")"
                    Excute_SQL(DBconnection, sSql)

                ElseIf Trans_ID = 2 And Not Checkin And Checkout Then
                    TimeIn = Tim.T2a + Setupdata.HDiscINPM

                    sSql = "Update Emp_Trans Set Time_in = " + Asstring(TimeIn) + ", Time_out = " & Asstring(timeOut) & _
                    ", Check_in=1, Complete_INPM=1, Check_out=1 , ManualEdit=1 " & _
                    "Where (Emp_id=" & Asstring(Emp_ID) & ") And (Trans_date=" & Asstring(trdate) & ") And (Trans_id=" & Trans_ID & ")"
                    Excute_SQL(DBconnection, sSql)

                End If

            Next drow

        End If

        OpenData()
    End Sub

End Class
