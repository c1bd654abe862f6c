Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports ObneDex.T11
Imports ObneDex.T11_AdoDB
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Access_Control
    Inherits BasForm

    ''' <summary>
    ''' Key passed to UserSec for the "Open" and "edit" permission checks, and the prefix written to
    ''' the log when closing the database connection fails.
    ''' </summary>
    Dim formname As String = "AccessControl"
    Dim inif As New ObneDex.Ini.IniFile
    ''' <summary>
    ''' Connection string read from the "strConn" key of the "DBconnection" section of the INI file
    ''' when the page object is created.
    ''' </summary>
    Dim strConn As String = inif.IniReadValue("DBconnection", "strConn")
    Dim DBconnection As SqlConnection
    ''' <summary>
    ''' Shared, so the DuoPass object made by OpenDuoPassConn outlives the request. The door buttons
    ''' on later postbacks reach it through this field, and until a DuoPass connect has run in the
    ''' application it is Nothing.
    ''' </summary>
    Shared DuoX1 As DUOPASSLib.DuoPass
    ''' <summary>
    ''' Shared like DuoX1. OpenZkemConn replaces it, and every ZKem button handler calls through it,
    ''' so those handlers need a connect through btnOk_Click first.
    ''' </summary>
    Shared CZKEM1 As zkemkeeper.CZKEM

    ''' <summary>
    ''' Parsed settings of the current clock. CopyClock fills them and the Open…Conn methods read
    ''' them right after. Being an instance field, they do not survive to the next postback.
    ''' </summary>
    Private Clock_Setting As GenTypes.TClock_Setting
    ''' <summary>
    ''' Seven day labels, indexes 0 to 6, placed before each line that cmdTzInfo0_Click lists.
    ''' </summary>
    Dim Week(6) As String

    ''' <summary>
    ''' Fills cmbType from Clock_Types in Type_id order, showing Type_name and keeping Type_id as
    ''' the value. That value picks the clock list in cmbType_TextChanged and the connect path in
    ''' btnOk_Click.
    ''' </summary>
    Public Sub getdata()

        Dim MyConn = GetConnectionStr()
        ' InitConnection_2 sets DBconnection, which is closed right after. A failure to close is
        ' logged and shown, not rethrown.
        Call InitConnection_2(DBconnection, GetConnectionStr())
        Call FillDropDownList(cmbType, "Select * from Clock_Types Order By Type_id", "Type_id", "Type_name", MyConn)
        Try
            DBconnection.Close()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, _
                         ByVal e As System.EventArgs) Handles Me.Load

        ' Runs on every request, postbacks included. A user without "Open" permission gets the
        ' error raised and is redirected before anything is loaded.
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(GlobalModule.MSG0001A, GlobalModule.MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
        Else
            ' The type list is loaded only on the first request; on postbacks view state keeps its
            ' items and the selection.
            If Not IsPostBack Then
                Call getdata()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Menu item values are view indexes held as text, so "0" shows the first view and "1" the
    ''' second. Int32.Parse throws on any non-numeric value.
    ''' </summary>
    Protected Sub Menu1_MenuItemClick(ByVal sender As Object, _
       ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles Menu1.MenuItemClick
        ' Display the appropriate View, based on the selected MenuItem.
        MultiView1.ActiveViewIndex = Int32.Parse(e.Item.Value)
        'set word
        Menu1.Items(0).Text = "DuoPass"
        ' Both captions are reset before the selected one is relabelled. Choosing item 0 makes its
        ' caption "Firm setup", while choosing item 1 leaves "ZKem".
        Menu1.Items(1).Text = "ZKem"

        Select Case e.Item.Value
            Case 0
                Menu1.Items(0).Text = "Firm setup"
            Case 1
                Menu1.Items(1).Text = "ZKem"
        End Select
    End Sub
    ''' <summary>
    ''' Turns the clock's Settings text, one "key=value" pair per line, into Clock_Setting. Each
    ''' line's meaning comes from its position for the given connection type, not from its key. As
    ''' used here, GetToken returns the text before the delimiter and leaves the rest in its first
    ''' argument.
    ''' </summary>
    Public Sub CopyClock(ByVal Settings As String, ByVal Terminal As String, ByVal Conn_Type As Integer, ByVal Clock_id As Integer)
        Dim Set_Item As String
        Dim c As String = Settings

        ' The first line is taken off here. If nothing remains after it, the whole value is
        ' skipped and Clock_Setting keeps what it held before.
        Set_Item = GetToken(c, vbCrLf)

        If c = "" Then
        Else
            Clock_Setting.LinkType = Conn_Type

            Clock_Setting.Clock_id = Clock_id
            If Conn_Type = Conn_LinkType.Direct Then
                GetToken(Set_Item, "=")
                If Set_Item = "" Then
                    Clock_Setting.CommPort = 1
                Else
                    Clock_Setting.CommPort = Set_Item
                End If
                Set_Item = GetToken(c, vbCrLf)
                GetToken(Set_Item, "=")
                If Set_Item = "" Then
                    Clock_Setting.BaudRate = 115200
                Else
                    Clock_Setting.BaudRate = Set_Item
                End If
            ElseIf Conn_Type = Conn_LinkType.Modem Then
                ' Modem link: port, timeout (default 2), init string, dial mode (default 1) and
                ' phone, in that order. The port and phone have no default.
                Clock_Setting.Terminal = Terminal
                GetToken(Set_Item, "=")
                Clock_Setting.CommPort = Set_Item
                Set_Item = GetToken(c, vbCrLf)

                GetToken(Set_Item, "=")
                If Set_Item = "" Then
                    Clock_Setting.TimeOut = 2
                Else
                    Clock_Setting.TimeOut = Set_Item
                End If

                Set_Item = GetToken(c, vbCrLf)
                GetToken(Set_Item, "=")
                Clock_Setting.ModemInitStr = Set_Item

                Set_Item = GetToken(c, vbCrLf)
                GetToken(Set_Item, "=")
                If Set_Item = "" Then
                    Clock_Setting.DialMode = 1
                Else
                    Clock_Setting.DialMode = Set_Item
                End If
                ' A dial mode outside 1..2 falls back to 1, so a stored 0 or 3 becomes 1.
                If (Clock_Setting.DialMode > 2) Or (Clock_Setting.DialMode < 1) Then Clock_Setting.DialMode = 1


                Set_Item = GetToken(c, vbCrLf)
                GetToken(Set_Item, "=")
                Clock_Setting.Phone = Set_Item
            ElseIf Conn_Type = Conn_LinkType.TCPIP Then
                ' TCP/IP link: address, port (default 4370), user name (default "Admin") and
                ' password, in that order. An empty password is kept empty.
                GetToken(Set_Item, "=")
                Clock_Setting.TcpAddress = Set_Item
                Set_Item = GetToken(c, vbCrLf)
                GetToken(Set_Item, "=")
                If Set_Item = "" Then
                    Clock_Setting.TcpPort = 4370
                Else
                    Clock_Setting.TcpPort = Set_Item
                End If
                Set_Item = GetToken(c, vbCrLf)
                GetToken(Set_Item, "=")
                If Set_Item = "" Then
                    Clock_Setting.UserName = "Admin"
                Else
                    Clock_Setting.UserName = Set_Item
                End If
                Set_Item = GetToken(c, vbCrLf)
                GetToken(Set_Item, "=")
                Clock_Setting.Password = Set_Item
            End If

        End If
    End Sub
    ''' <summary>
    ''' Connects to the ZKem clock chosen in CmbClocks. It loads the clocks of the selected type,
    ''' parses the chosen row's Settings through CopyClock, then calls the connect method that
    ''' matches the link type.
    ''' </summary>
    Public Sub OpenZkemConn()
        Dim Connected As Boolean
        Dim MyConn = GetConnectionStr()
        Call InitConnection_2(DBconnection, GetConnectionStr())
        ' The type value goes through Val, so the query always gets a number.
        Dim Trm_Ds = FillDatasetOneTable(DBconnection, "Select * from [Clocks]  where Clock_Type=" & Val(cmbType.SelectedValue), "Clocks")
        Dim Drow As DataRow
        Try
            DBconnection.Close()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try

        If Trm_Ds.Tables(0).Rows.Count = 0 Then Exit Sub

        CZKEM1 = New zkemkeeper.CZKEM
        ' CZKEM1 has already been replaced at this point, so an empty clock choice leaves a fresh,
        ' unconnected object for the other handlers.
        If IsEmpty(CmbClocks.Text) Then Exit Sub
        ' CmbClocks.Text returns the selected value, which is the Clock_ID. Indexing (0) throws if
        ' that id is not among the clocks of the selected type.
        Drow = Trm_Ds.Tables(0).Select("Clock_ID=" & Val(CmbClocks.Text))(0)

        CopyClock(Drow.Item("Settings").ToString, Drow.Item("Terminal_ID").ToString, AsIntegerF(Drow.Item("Connection_Type")), AsIntegerF(Drow.Item("Clock_ID")))
        ' The communication password is sent only when one is stored, converted to a number by
        ' StrToInt.
        If Clock_Setting.Password <> "" Then Call CZKEM1.SetCommPassword(StrToInt(Clock_Setting.Password)) 'if you no poassword ,don't write this line
        If Clock_Setting.LinkType = Conn_LinkType.Modem Then
            Clock_Setting.CommPort = Clock_Setting.CommPort
            Dim fg As Integer = Clock_Setting.CommPort
            ' Connect_Modem gets the port twice, as the port and as fg, along with the baud rate
            ' and phone held in Clock_Setting.
            Connected = CZKEM1.Connect_Modem(Clock_Setting.CommPort, fg, Clock_Setting.BaudRate, Clock_Setting.Phone)
        End If
        If Clock_Setting.LinkType = Conn_LinkType.Direct Then
            CZKEM1.CommPort = Clock_Setting.CommPort
            Dim fg As Integer = Clock_Setting.CommPort
            Connected = CZKEM1.Connect_Com(Clock_Setting.CommPort, fg, Clock_Setting.BaudRate)
        End If

        If Clock_Setting.LinkType = Conn_LinkType.TCPIP Then
            Dim fg As Integer = Clock_Setting.TcpPort
            Connected = CZKEM1.Connect_Net(Clock_Setting.TcpAddress, fg)
            fg = fg + 1
        End If

        ' A failed connect raises a two-language error but does not leave the method, so
        ' GetDeviceStatus is still called.
        If Not Connected Then
            RaiseErrr(BiMsg("áã íÊã ÇáÇÊÕÇá", "Device not connected"))

        End If

        Call CZKEM1.GetDeviceStatus(Clock_Setting.CommPort, 6, 0)

    End Sub

    ''' <summary>
    ''' Starts a DuoPass session. Unlike OpenZkemConn, it uses the first clock of the selected type
    ''' whatever CmbClocks shows, and the Terminal_ID of that row becomes the box number.
    ''' </summary>
    Public Sub OpenDuoPassConn()
        Dim MyConn = GetConnectionStr()
        Call InitConnection_2(DBconnection, GetConnectionStr())
        Dim Trm_Ds = FillDatasetOneTable(DBconnection, "Select * from [Clocks]  where Clock_Type=" & Val(cmbType.SelectedValue), "Clocks")
        Dim Drow As DataRow
        Try
            DBconnection.Close()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try

        If Trm_Ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Drow = Trm_Ds.Tables(0).Rows(0)

        CopyClock(Drow.Item("Settings").ToString, Drow.Item("Terminal_ID").ToString, AsIntegerF(Drow.Item("Connection_Type")), AsIntegerF(Drow.Item("Clock_ID")))

        Dim PassW As String = ""


        Try
            DuoX1 = New DUOPASSLib.DuoPass
            Dim Ret As Integer
            Dim i, k As Integer
            Dim BoxID As Integer = StrToInt(Clock_Setting.Terminal)
            Dim Trans_File, Log_File As String
            'Log Files Setup
            Trans_File = ProgPath & "DBScript\Trans" & IntToStr(DateToInt(Date.Now)) & "_" & IntToStr(TimeToInt(Date.Now)) & ".txt"
            ' Log and transaction file names are built from ProgPath's DBScript folder plus
            ' integer forms of the current date and time, so each connect writes new files. Any
            ' file already holding the same name is deleted first.
            Log_File = ProgPath & "DBScript\Log" & IntToStr(DateToInt(Date.Now)) & "_" & IntToStr(TimeToInt(Date.Now)) & ".txt"
            Call DeleteFile(Trans_File)
            Call DeleteFile(Log_File)
            DuoX1.SetLogFiles(Log_File, Trans_File)
            ' The order is: initialise the library, start the TCP server on the clock's port, show
            ' the control, then register the box with the clock's address and port. Ret receives
            ' each return code in turn.
            Ret = DuoX1.InitialDuoPass
            i = BoxID
            k = Clock_Setting.TcpPort
            Ret = DuoX1.StartTCPServer(Clock_Setting.TcpPort)
            DuoX1.Visible = True
            DuoX1.Repaint()
            Ret = DuoX1.AddDuoPass(i, 2, 0, 0, Clock_Setting.TcpAddress, k, k, 0, 0, "", "", 0)
            ' The clock time and log count are read only once IsAddDuoPass reports the box as
            ' added (returns 1).
            If DuoX1.IsAddDuoPass(i) = 1 Then
                Ret = DuoX1.GetDuoPassTime(i)
                Ret = DuoX1.GetRegLogNum(i)
            End If
        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Requires "edit" permission. A type value of "6" takes the ZKem path, and every other value
    ''' takes the DuoPass path.
    ''' </summary>
    Protected Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        If Not UserSec.CanUserDoOperation(formname, "edit") Then
            RaiseError(BiMsg(GlobalModule.MSG0001A, GlobalModule.MSG0001E))
            Exit Sub
        End If
        If cmbType.SelectedValue = "6" Then
            Call OpenZkemConn()
        Else
            Call OpenDuoPassConn()

        End If

    End Sub
    ''' <summary>
    ''' Each door button sends the chosen Clock_ID, as a number, to the shared DuoX1 created by the
    ''' last DuoPass connect.
    ''' </summary>
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        DuoX1.DoorOpen(StrToInt(CmbClocks.Text))

    End Sub
    Protected Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        DuoX1.ForceDoorClose(StrToInt(CmbClocks.Text))

    End Sub
    Protected Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        DuoX1.ForceDoorOpen(StrToInt(CmbClocks.Text))

    End Sub
    Protected Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        Dim Ret As Boolean
        ' CBool maps a returned zero to closed and any non-zero value to open.
        Ret = CBool(DuoX1.GetDoorStatus(StrToInt(CmbClocks.Text)))
        If Not Ret Then
            ShowMessage(BiMsg("", "Door is Close"))
        ElseIf Ret Then
            ShowMessage(BiMsg("", "Door is open"))
        End If

    End Sub
    Protected Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        ' Sets the daily door-open window from the start hour and minute to the end hour and
        ' minute typed in.
        DuoX1.SetDoorOpenTime(StrToInt(CmbClocks.Text), stH.Text, stM.Text, endH.Text, EndM.Text)

    End Sub

    ''' <summary>
    ''' Builds the time-zone string from fourteen boxes, a start and an end per day, beginning with
    ''' txt7 and txt77 and then days 1 to 6. cmdTzInfo0_Click reads 8 characters per day back, so
    ''' each box needs 4 characters, for example "0800" and "1700". A blank index does nothing.
    ''' </summary>
    Protected Sub cmdTzInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTzInfo.Click
        If txtTzIndex.Text = "" Then
            Exit Sub
        Else
            Dim tz As String = txt7.Text & txt77.Text & txt1.Text & txt11.Text & txt2.Text & txt22.Text & txt3.Text & txt33.Text & txt4.Text & txt44.Text
            tz = tz & txt5.Text & txt55.Text & txt6.Text & txt66.Text
            Dim bret As Boolean = CZKEM1.SetTZInfo(CLng(CmbClocks.Text), CLng(txtTzIndex.Text), tz)
            If bret Then
                Show_msg("set TZ info successful!", "")
            Else
                Show_msg("set TZ info fail!", "")
            End If
        End If


    End Sub

    Protected Sub cmbType_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbType.TextChanged
        ' Refills the clock list whenever the type changes, with Clock_ID as value and Clock_Name
        ' as text. The other handlers read that value through CmbClocks.Text.
        Call FillDropDownList(CmbClocks, "Select * from [Clocks]  where Clock_Type=" & Val(cmbType.SelectedValue), "Clock_ID", "Clock_Name", GetConnectionStr())
    End Sub

    Protected Sub cmdTzInfo0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTzInfo0.Click
        Dim tzStr As String = ""

        Dim bret As Boolean
        Dim ti As Integer
        Dim strTz As String = ""
        lstTz.Items.Clear()
        bret = CZKEM1.GetTZInfo(CLng(CmbClocks.Text), CLng(txtTzIndex.Text), tzStr)
        If (bret) Then

            For ti = 0 To 6
                ' Slices the returned string into seven 8-character days using 1-based positions.
                ' For ti = 2, the start is characters 17–20 and the end is characters 21–24.
                strTz = Week(ti) & copy(tzStr, (ti * 8 + 1), 4) & "-" & copy(tzStr, (ti * 8 + 5), 4)
                lstTz.Items.Add(strTz)
            Next
        End If

    End Sub

    Protected Sub cmdSetUserGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSetUserGroup.Click
        ' Puts the single user whose id is in txtSUGID into the selected group on the chosen
        ' clock.
        Dim ret As Boolean = CZKEM1.SetUserGroup(CLng(CmbClocks.Text), CLng(txtSUGID.Text), CLng(cmbGroupID.SelectedValue))
        If ret Then
            Show_msg("set user group successful", "")
        Else
            Show_msg("set user group fail", "")
        End If
    End Sub

    Protected Sub cdmGUGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cdmGUGroup.Click
        Dim Groupid As Long = 0
        Dim bret As Boolean = CZKEM1.GetUserGroup(StrToInt(CmbClocks.Text), StrToInt(txtSUGID.Text), Groupid)
        If bret Then
            lsUserGroup.Items.Add("user" & txtSUGID.Text & "'#39's group is " & Groupid)
        End If
    End Sub

    ''' <summary>
    ''' Puts every employee of the selected database group on the device into the same group, using
    ''' Badge as the user id. An empty group returns quietly, and a Badge that CLng cannot convert
    ''' throws part way through.
    ''' </summary>
    Protected Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim MyConn = GetConnectionStr()
        Call InitConnection_2(DBconnection, GetConnectionStr())
        Dim Emp_Ds As DataSet = FillDatasetOneTable(DBconnection, "select Badge  from [Employees] where  [Group_id]=" & Val(cmbGroupID.SelectedValue), "Clockssd")
        Dim Erow As DataRow
        Try
            DBconnection.Close()
        Catch ex As Exception
            AddToLog(formname & ":" & ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try

        If Emp_Ds.Tables(0).Rows.Count = 0 Then Exit Sub

        For Each Erow In Emp_Ds.Tables(0).Rows
            Dim ret As Boolean = CZKEM1.SetUserGroup(CLng(CmbClocks.Text), CLng(Erow.Item("Badge").ToString), CLng(cmbGroupID.SelectedValue))
            ' A message is shown for each employee, one per SetUserGroup call.
            If ret Then
                Show_msg("set user group successful", "")
            Else
                Show_msg("set user group fail", "")
            End If
        Next

    End Sub

    Protected Sub cmdOpenDoor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpenDoor.Click
        CZKEM1.ACUnlock(CLng(CmbClocks.Text), 100)
    End Sub

    Protected Sub cmdSeuUserTzInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSeuUserTzInfo.Click
        If txtUserID.Text = "" Then Exit Sub
        If IsNumeric(txtUserID.Text) Then
            ' The user's time zones are three indexes joined by colons, so boxes holding 1, 2 and
            ' 3 send "1:2:3".
            Dim tz As String = txtTZ1.Text & ":" & txtTZ2.Text & ":" & txtTZ3.Text
            Dim bret As Boolean = CZKEM1.SetUserTZStr(CLng(CmbClocks.Text), CLng(txtUserID.Text), tz)
            If bret Then
                Show_msg("set user tz successful", "")
            Else
                Show_msg("set user tz fail", "")
            End If
        End If

    End Sub

    Protected Sub cmdGetUserTzInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGetUserTzInfo.Click
        Dim strTZ As String = ""
        If IsNumeric(txtUserID.Text) Then
            Dim bret As Boolean = CZKEM1.GetUserTZStr(CLng(CmbClocks.Text), CLng(txtUserID.Text), strTZ)
            If bret Then
                lsUserTZ.Items.Add("User  " & txtUserID.Text & " - " & strTZ)

            End If
        End If

    End Sub

    Protected Sub cmdSetGroupStr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSetGroupStr.Click
        ' Same three-part format as the user string, applied to the group in cmbSGroupID. The
        ' matching get handler reads the same value through the list's Text.
        Dim tz As String = txtGrpTZ1.Text & ":" & txtGrpTZ2.Text & ":" & txtGrpTZ3.Text
        Dim bret As Boolean = CZKEM1.SetGroupTZStr(CLng(CmbClocks.Text), CLng(cmbSGroupID.SelectedValue), tz)
        If bret Then
            Show_msg("set group TZ successful", "")
        Else
            Show_msg("set group TZ fail", "")
        End If
    End Sub

    Protected Sub cmdGetGrpTZ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGetGrpTZ.Click
        Dim strTZ As String = ""
        Dim bret As Boolean = CZKEM1.GetGroupTZStr(CLng(CmbClocks.Text), CLng(cmbSGroupID.Text), strTZ)

        If bret Then
            lsGrpTZ.Items.Add("Group" & cmbSGroupID.Text & "TZs-" & strTZ)
        End If


    End Sub

    Protected Sub cmdSetUnlockGroups_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSetUnlockGroups.Click
        ' Ten unlock-group boxes joined by colons in box order; only the ninth passes through
        ' Asstring.
        Dim UnlockComb As String = txtGrp1.Text & ":" & txtGrp2.Text & ":" & txtGrp3.Text & ":" & txtGrp4.Text & ":" & txtGrp5.Text & ":" & txtGrp6.Text & ":" & txtGrp7.Text & ":" & txtGrp8.Text & ":" & Asstring(txtGrp9.Text) & ":" & txtGrp10.Text

        Dim bret As Boolean = CZKEM1.SetUnlockGroups(CLng(CmbClocks.Text), UnlockComb)
        If bret Then
            Show_msg("Set unlock groups successful", "")
        Else
            Show_msg("Set unlock groups fail", "")
        End If

    End Sub

    ''' <summary>
    ''' Splits the returned combination on ':' into entries labelled by position, reading one
    ''' character at a time.
    ''' </summary>
    Protected Sub cmdGetUnlockGrp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGetUnlockGrp.Click
        Dim UnlockComb As String = ""


        Dim i As Long
        Dim j As Long
        Dim strTemp As String = ""
        Dim oneValue As String = ""
        Dim bRet As Boolean = False

        bRet = CZKEM1.GetUnlockGroups(CLng(CmbClocks.Text), UnlockComb)

        If bRet Then
            j = 1
            For i = 1 To UnlockComb.Length

                oneValue = copy(UnlockComb, i, 1)
                If oneValue <> ":" Then
                    strTemp = strTemp & oneValue
                    ' A final segment without a trailing colon is listed only when it is the
                    ' tenth. For example, "a:b:c:d:e:f:g:h:i:j" ends with "Groups 10 - j", while
                    ' "1:2" lists only "Groups 1 - 1".
                    If (i = UnlockComb.Length) And (j = 10) Then

                        lsUnlockGrp.Items.Add("Groups 10 - " & strTemp)
                    End If

                Else
                    If oneValue = ":" Then
                        lsUnlockGrp.Items.Add("Groups " & IntToStr(j) & " - " & strTemp)
                        j = j + 1
                        strTemp = ""
                        ' A string ending in ':' adds an empty "Groups 10" entry, whatever count j
                        ' has reached.
                        If i = UnlockComb.Length Then
                            lsUnlockGrp.Items.Add("Groups 10 -   ")

                        End If
                    End If
                End If

            Next
        End If
    End Sub
End Class
