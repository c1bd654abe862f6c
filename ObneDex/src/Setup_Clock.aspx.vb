' Manages the clock records in the Clocks table: a grid lists them, selecting a row loads one
' clock into the edit fields, and the Add, Update and Delete buttons write SQL built from those
' fields before reloading the grid through getdata. Each clock's connection details travel as a
' single Settings text built by getConnection and split back into the serial, modem or TCP/IP text
' boxes by setConnection, so the two must agree on line order. Every handler first checks the
' user's right for its operation. DBconnection is a per-request field that each handler opens on
' demand when it is still Nothing.
Imports System.Data.SqlClient
Public Class ClockSetup
    Inherits BasForm
    Dim inif As New ObneDex.Ini.IniFile
    Dim strConn As String = inif.IniReadValue("DBconnection", "strConn")
    ''' <summary>
    ''' Page instances are created anew for each request, so this is Nothing on every postback until
    ''' getdata or a handler's "Is Nothing" check opens it.
    ''' </summary>
    Dim DBconnection As SqlConnection
    Dim formname As String = "Setup_Clock"

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. it's
    ''' becomes it''s.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Reloads the clock type list and the clock grid. Add, Update and Delete call it after
    ''' writing, because Page_Load only calls it on the first request.
    ''' </summary>
    Sub getdata()
        Dim ConnStr As String
        ConnStr = GetConnectionStr()
        InitConnection_2(DBconnection, GetConnectionStr())
        ' The type list is filled through its own connection string, separate from DBconnection.
        FillDropDownList(ddlClocktype, "Select * from Clock_Types Order By Type_id", "Type_id", "Type_name", ConnStr)
        ' The grid shows Clock_ID in cell 1, which the delete and selection handlers read back as
        ' the key, so the column layout must keep it there.
        Dim ds As DataSet = FillDatasetOneTable(DBconnection, "Select Clock_ID, Clock_name from Clocks", "Clocks")
        Try
            gvClocks.DataSource = ds
            gvClocks.DataBind()
            DBconnection.Close()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If UserSec.CanUserDoOperation(formname, "Open") = False Then
            Show_msg(BiMsg(MSG0001A, MSG0001E), "")
            ' Redirect ends the request, so the lines below are not reached for a user without the
            ' Open right.
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        ' This runs on every request, postbacks included, and shows the panel of the selected
        ' connection type. The connection-type and grid handlers run after Load and override it.
        PSerial.Visible = True
        PModem.Visible = False
        PTCPIP.Visible = False
        DropDownList3_SelectedIndexChanged(sender, e)
        ' On postbacks the grid keeps its rows from view state, so the data is not requeried here.
        If Not IsPostBack Then
            getdata()
        End If
    End Sub

    Protected Sub DropDownList3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlConnType.SelectedIndexChanged
        If ddlConnType.SelectedValue = "Serial" Then
            PSerial.Visible = True
            PModem.Visible = False
            PTCPIP.Visible = False
        ElseIf ddlConnType.SelectedValue = "Modem" Then
            PSerial.Visible = False
            PModem.Visible = True
            PTCPIP.Visible = False
        ElseIf ddlConnType.SelectedValue = "TCP/IP" Then
            PSerial.Visible = False
            PModem.Visible = False
            PTCPIP.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Writes both ByRef outputs only when the selected connection type matches one of the three
    ''' branches; otherwise the callers' defaults (0 and "") are kept. Example: Serial with COM 3
    ''' and baud 9600 gives ConnType Direct and "COM=3", CRLF, " Baude=9600", CRLF. Each later line
    ''' starts with a space, which setConnection ignores because it keeps only the text after "=".
    ''' </summary>
    Sub getConnection(ByRef ConnType As Integer, ByRef ClockSetting As String)
        If ddlConnType.SelectedValue = "Serial" Then
            ConnType = Conn_LinkType.Direct
            ClockSetting = "COM=" & txtSerialCOM.Text & vbCrLf
            ClockSetting = ClockSetting & " Baude=" & txtSerialBaud.Text & vbCrLf
        ElseIf ddlConnType.SelectedValue = "Modem" Then
            ConnType = Conn_LinkType.Modem
            ClockSetting = "COM=" & txtModemCOM.Text & vbCrLf
            ClockSetting = ClockSetting & " Baude=" & txtModemBaud.Text & vbCrLf
            ClockSetting = ClockSetting & " WAIT=" & txtModemWAIT.Text & vbCrLf
            ClockSetting = ClockSetting & " Init Str=" & txtModemInitStr.Text & vbCrLf
            ClockSetting = ClockSetting & " Dial Mode=" & txtModemDialMode.Text & vbCrLf
            ClockSetting = ClockSetting & " Phone No=" & txtModemPhone.Text & vbCrLf
        ElseIf ddlConnType.SelectedValue = "TCP/IP" Then
            ConnType = Conn_LinkType.TCPIP
            ClockSetting = "IP Address =" & txtTCPIPAddress.Text & vbCrLf
            ClockSetting = ClockSetting & " TCP Port =" & txtTCPPort.Text & vbCrLf
            ClockSetting = ClockSetting & " User name=" & txtTCPUserName.Text & vbCrLf
            ClockSetting = ClockSetting & " Password = " & txtTCPPassword.Text & vbCrLf
        End If

    End Sub
    ''' <summary>
    ''' Reverses getConnection. It reads one CRLF-separated line per field in the same order it was
    ''' written. Each GetToken(line, "=") call is made for its effect on line, which is then stored
    ''' as that field's value.
    ''' </summary>
    Sub setConnection(ByVal ConnType As Integer, ByVal ClockSetting As String)
        Dim sClockSetting As String = ClockSetting
        Dim line As String
        line = GetToken(sClockSetting, vbCrLf)
        ' Stops without touching any field when nothing follows the first line. The text boxes are
        ' then left as the grid handler cleared them.
        If sClockSetting = "" Then Exit Sub
        If ConnType = Conn_LinkType.Direct Then
            ddlConnType.SelectedValue = "Serial"
            GetToken(line, "=")
            txtSerialCOM.Text = line
            line = GetToken(sClockSetting, vbCrLf)
            GetToken(line, "=")
            txtSerialBaud.Text = line
        ElseIf ConnType = Conn_LinkType.Modem Then
            ddlConnType.SelectedValue = "Modem"
            GetToken(line, "=")
            txtModemCOM.Text = line
            line = GetToken(sClockSetting, vbCrLf)
            GetToken(line, "=")
            txtModemBaud.Text = line
            line = GetToken(sClockSetting, vbCrLf)
            GetToken(line, "=")
            txtModemWAIT.Text = line
            line = GetToken(sClockSetting, vbCrLf)
            GetToken(line, "=")
            txtModemInitStr.Text = line
            line = GetToken(sClockSetting, vbCrLf)
            GetToken(line, "=")
            txtModemDialMode.Text = line
            line = GetToken(sClockSetting, vbCrLf)
            GetToken(line, "=")
            txtModemPhone.Text = line
        ElseIf ConnType = Conn_LinkType.TCPIP Then
            ddlConnType.SelectedValue = "TCP/IP"
            GetToken(line, "=")
            txtTCPIPAddress.Text = line
            line = GetToken(sClockSetting, vbCrLf)
            GetToken(line, "=")
            txtTCPPort.Text = line
            line = GetToken(sClockSetting, vbCrLf)
            GetToken(line, "=")
            txtTCPUserName.Text = line
            line = GetToken(sClockSetting, vbCrLf)
            GetToken(line, "=")
            txtTCPPassword.Text = line
        End If

    End Sub
    Protected Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            Dim SQL As String
            Dim ClockSetting As String = ""
            Dim ConnType As Integer
            If UserSec.CanUserDoOperation(formname, "Add") = False Then
                RaiseError(BiMsg(MSG0001A, MSG0001E))
                Exit Sub
            End If
            getConnection(ConnType, ClockSetting)
            ' Config_ID is always written as '0'. Autopoll is stored as the Boolean's text, which
            ' the grid handler later reads back with CBool.
            SQL = "INSERT INTO [Clocks] " & _
            "([Clock_ID],[Terminal_ID], [Clock_Name],[Clock_Type],[Connection_Type],[Config_ID], [Settings], [Autopoll]) " & _
            "VALUES ('" & _
            SqlText(txtClockID.Text) & "','" & _
            SqlText(txtTerminalID.Text) & "','" & _
            SqlText(txtClockname.Text) & "','" & _
            SqlText(ddlClocktype.SelectedValue) & "','" & _
            ConnType.ToString & "','0','" & _
            SqlText(ClockSetting) & "','" & _
             cbAutoPoll.Checked.ToString & " ')"
            ' DBconnection is Nothing on a postback, because getdata runs in Load only on the
            ' first request.
            If DBconnection Is Nothing Then
                InitConnection_2(DBconnection, GetConnectionStr())
            End If
            AdapterOperation(DBconnection, SQL, "Insert")
            getdata()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")

        End Try

    End Sub

    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If UserSec.CanUserDoOperation(formname, "Delete") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        If True Then ' asked in the browser, by btnDelete's OnClientClick
            Try
                Dim SQL As String
                ' The key comes from the selected grid row, so a row must have been selected
                ' first. Otherwise SelectedRow is Nothing and the exception is logged and shown by
                ' the Catch below.
                SQL = "Delete From Clocks Where (Clock_ID='" & SqlText(gvClocks.SelectedRow.Cells(1).Text) & "')"
                If DBconnection Is Nothing Then
                    InitConnection_2(DBconnection, GetConnectionStr())
                End If
                AdapterOperation(DBconnection, SQL, "Delete")
                getdata()
            Catch ex As Exception
                AddToLog(formname & ":" & ex.Message, 0)
                Show_msg(ex.Message, "")
            End Try
        End If
    End Sub

    Protected Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        If UserSec.CanUserDoOperation(formname, "Edit") = False Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If
        Try
            Dim ConnType As Integer
            Dim ClockSetting As String = ""
            Dim SQL As String
            getConnection(ConnType, ClockSetting)
            ' The row is found by the ID typed in txtClockID, not by the grid selection, and the
            ' same value is written back to Clock_ID. Editing the ID therefore targets a different
            ' row rather than renaming the selected one.
            SQL = "UPDATE Clocks " & _
            "SET [Clock_ID] = '" & SqlText(txtClockID.Text) & "'," & _
            "Terminal_ID = '" & SqlText(txtTerminalID.Text) & "', " & _
            "Clock_Name = '" & SqlText(txtClockname.Text) & "', " & _
            "Clock_Type = '" & SqlText(ddlClocktype.SelectedValue) & "'," & _
            "Connection_Type = '" & ConnType.ToString & "', " & _
            "Settings = '" & SqlText(ClockSetting) & "', " & _
            "Autopoll = '" & cbAutoPoll.Checked.ToString & "' " & _
            "Where [Clock_ID] = '" & SqlText(txtClockID.Text) & "'"
            If DBconnection Is Nothing Then
                InitConnection_2(DBconnection, GetConnectionStr())
            End If
            AdapterOperation(DBconnection, SQL, "Update")
            getdata()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")

        End Try


    End Sub

    ''' <summary>
    ''' Clears every connection field first, so values from a previously selected clock of another
    ''' type do not remain in the hidden panels.
    ''' </summary>
    Protected Sub gvClocks_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvClocks.SelectedIndexChanged
        txtSerialCOM.Text = ""
        txtSerialBaud.Text = ""
        txtModemCOM.Text = ""
        txtModemBaud.Text = ""
        txtModemDialMode.Text = ""
        txtModemInitStr.Text = ""
        txtModemPhone.Text = ""
        txtModemWAIT.Text = ""
        txtTCPIPAddress.Text = ""
        txtTCPPassword.Text = ""
        txtTCPPort.Text = ""
        txtTCPUserName.Text = ""
        If DBconnection Is Nothing Then
            InitConnection_2(DBconnection, GetConnectionStr())
        End If
        ' Columns are read by position, assuming the table's order matches the INSERT column list:
        ' 0 ID, 1 terminal, 2 name, 3 type, 4 connection type, 6 settings, 7 autopoll. If no row
        ' matches, Rows(0) throws, and that exception leaves the handler.
        Dim ds As DataSet = FillDatasetOneTable(DBconnection, "SELECT * FROM Clocks where Clock_id='" & SqlText(gvClocks.SelectedRow.Cells(1).Text) & "'", "Clocks")
        txtClockID.Text = ds.Tables(0).Rows(0).Item(0).ToString()
        txtTerminalID.Text = ds.Tables(0).Rows(0).Item(1).ToString()
        txtClockname.Text = ds.Tables(0).Rows(0).Item(2).ToString()
        ddlClocktype.SelectedValue = ds.Tables(0).Rows(0).Item(3).ToString()
        ' The panels are set here because Page_Load ran before this handler and showed the panel
        ' of the previously selected connection type.
        If ds.Tables(0).Rows(0).Item(4) = 0 Then
            ddlConnType.SelectedValue = "Serial"
            PSerial.Visible = True
            PModem.Visible = False
            PTCPIP.Visible = False
        ElseIf ds.Tables(0).Rows(0).Item(4) = 1 Then
            ddlConnType.SelectedValue = "Modem"
            PSerial.Visible = False
            PModem.Visible = True
            PTCPIP.Visible = False

        ElseIf ds.Tables(0).Rows(0).Item(4) = 2 Then
            ddlConnType.SelectedValue = "TCP/IP"
            PSerial.Visible = False
            PModem.Visible = False
            PTCPIP.Visible = True
        End If
        ' setConnection sets ddlConnType again from the same value, so the list and the panels
        ' stay consistent even when it exits early.
        setConnection(CInt(ds.Tables(0).Rows(0).Item(4)), ds.Tables(0).Rows(0).Item(6).ToString())
        cbAutoPoll.Checked = CBool(ds.Tables(0).Rows(0).Item(7))
    End Sub

    Protected Sub cbAutoPoll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAutoPoll.CheckedChanged
    End Sub
End Class
