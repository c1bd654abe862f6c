' Reads attendance transactions from time clocks and moves employee and fingerprint data to and
' from Amano clocks. btnRead_Click leads to ReadTransFiles, which polls an uploaded file, one
' clock, or every clock of the chosen type. It does this through TClockTransRead.PollData, and
' ConvertTransactions then turns each line of the result into transaction records. Button_Click
' handles the Amano buttons, which share the WM connection field: amConnect must open it before
' any file is sent or fetched. The Amano files wdda.wts and wdgl.txt live under Files\Clock-Data,
' and later steps read the files that earlier steps wrote.
Imports System.IO
Imports System.Net.Sockets

Imports ShLib4_NET
Imports WEDS4_CommSv
Imports System.Data.SqlClient

Public Class GenTransRead
    Inherits BasForm

    ''' <summary>
    ''' Key passed to UserSec.CanUserDoOperation, so it must match the name the permission rows use.
    ''' </summary>
    Dim formname As String = "General_Trans_Read"
    ''' <summary>
    ''' Set on every request in Page_Load before any handler runs, because event handlers fire after
    ''' Load and need it for FillDropDownList.
    ''' </summary>
    Dim constr As String
    Dim DBconnection As SqlConnection

    ''' <summary>
    ''' Shared by all the am* methods and the Amano routines. DownloadDataToAmano,
    ''' DownloadFingersToAmano and GetFingersFromAmano each create a new instance before amConnect
    ''' uses it.
    ''' </summary>
    Private WM As WEDS4_CommSV.W4commsv


    ''' <summary>
    ''' Makes a SQL string literal by doubling single quotes. For example O'Neil becomes 'O''Neil',
    ''' and Nothing becomes an empty literal ''.
    ''' </summary>
    Private Shared Function SqlStr(ByVal Value As String) As String
        If Value Is Nothing Then
            Return "''"
        End If
        Return "'" & Value.Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Fills the type list first, so its SelectedValue is set when the clock list is filtered by
    ''' type in the next call.
    ''' </summary>
    Sub getdata()
        FillDropDownList(ddlClockType, "Select * from Clock_Types Order By Type_id", "Type_id", "Type_name", constr)
        FillDropDownList(ddlClockid, "Select * from [Clocks] " & " where Clock_Type=" & SqlStr(ddlClockType.SelectedValue), "Clock_ID", "Clock_Name", constr)
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Users without the Open right get an error message and a redirect, and the rest of the
        ' page setup is skipped.
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
        Else
            constr = GetConnectionStr()
            ' The lists are filled only on the first request; postbacks keep the user's
            ' selections.
            If Not IsPostBack Then
                getdata()
            End If
        End If
    End Sub


    Protected Sub ddlClockType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlClockType.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Reloads the clock list so that it only shows clocks of the newly chosen type.
    ''' </summary>
    Protected Sub ddlClockType_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlClockType.TextChanged
        FillDropDownList(ddlClockid, "Select * from [Clocks] " & " where Clock_Type=" & SqlStr(ddlClockType.SelectedValue), "Clock_ID", "Clock_Name", constr)
    End Sub


    ''' <summary>
    ''' Stores an uploaded file under SavePath. It returns True on success and False after logging
    ''' and showing the error; fileName is an output parameter.
    ''' </summary>
    Public Function SaveUploadFile(ByVal uploadedFile As System.Web.HttpPostedFile, _
                                     ByVal SavePath As String, ByRef fileName As String) As Boolean
        fileName = Path.GetFileName(uploadedFile.FileName)

        Dim nfileName = Path.GetFileNameWithoutExtension(fileName)
        Dim Extension = Path.GetExtension(fileName)

        'Loop while this file exists and append a number to the filename
        Dim i As Integer = 0
        ' Adds a counter in brackets until the name is free. For example, a.txt becomes a[1].txt
        ' and then a[2].txt.
        While IO.File.Exists(Path.Combine(SavePath, fileName))
            i += 1
            fileName = String.Concat(nfileName, "[", i, "]", Extension)
        End While

        Try
            'Save that file using the new filename to disk
            ' On success fileName is a full path under SavePath, which callers use as the source
            ' file.
            fileName = Path.Combine(SavePath, GenFilename(Extension))
            uploadedFile.SaveAs(fileName)
            Return True
        Catch ex As Exception
            AddToLog(ex.Message, 0)
            Call Show_msg("ERROR: " & ex.Message & "<br />", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Turns a polled file into transactions through ReadTrans, one line at a time. The page
    ''' counters and the ReadTrans counters are reset to zero first.
    ''' </summary>
    Public Sub ConvertTransactions(ByVal ReadTrans As TClockTransRead, ByVal SourceFile As String, Optional ByVal ShowTransctionGrid As Boolean = False)

        Dim Rec As GenTypes.TEmp_Trans_Rec

        Dim TmpStr As String
        Dim reader As StreamReader

        Dim Mesg_Begin_Lable As String = "هذه النسخة غير مرخصة"
        Dim Mesg_END_Lable As String = "This is Unregistered Copy,for show only."

        cDayCount.Text = "0"
        cProcesedTrans.Text = "0"
        cErrorRecord.Text = "0"

        ReadTrans.cDayCount = 0
        ReadTrans.cProcesedTrans = 0
        ReadTrans.cErrorRecord = 0

        ' On an unregistered copy, no lines are read once Emp_Trans already holds more than
        ' RegRecordCount rows.
        If Not IsRegistered() Then
            If T11_AdoDB.DCount("Emp_Trans") > RegRecordCount Then
                Exit Sub
            End If

        End If

        ' One record object is reused for every line; StrToTEmp_Trans_Rec fills it from each line
        ' in turn.
        Rec = New GenTypes.TEmp_Trans_Rec

        If IO.File.Exists(SourceFile) Then
            reader = New StreamReader(SourceFile)
            Do While reader.Peek() <> -1

                TmpStr = reader.ReadLine()
                ' Shows the processed count so far while the loop runs; ReadTransFiles overwrites
                ' it when it finishes.
                cDayCount.Text = IntToStr(ReadTrans.cProcesedTrans)
                ReadTrans.StrToTEmp_Trans_Rec(Rec, TmpStr)
                ' A line that parses to badge 0 is skipped without conversion, for example a blank
                ' or header line.
                If Rec.Badge = 0 Then
                    Continue Do
                Else
                    ReadTrans.ConvertTransaction(Rec)
                End If
            Loop
            reader.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Polls transactions in one of three modes. It reads an uploaded file, reads the selected
    ''' clock, or reads every clock of the chosen type when Read All is checked. Each mode writes to
    ''' temporary .Tmp files and then calls ConvertTransactions.
    ''' </summary>
    Private Sub ReadTransFiles()

        Dim ClockType As GenTypes.TMachineType

        Dim MFilename As String = ""

        Dim DT As DataTable
        Dim CUsrRow As DataRow
        Dim RowsArray() As DataRow = Nothing

        Dim MasterFile As String
        Dim result As Boolean

        Dim ClockTrans As New TClockTransRead
        Dim ClockSetup As Security_
        Dim SetupData As GenTypes.TSetupDataRec
        Dim PollFile As String



        ' Maps the type id values 1 to 9 to machine types. Any other value leaves ClockType at its
        ' default.
        If ddlClockType.SelectedValue = "1" Then
            ClockType = GenTypes.TMachineType.Acroprint
        ElseIf ddlClockType.SelectedValue = "2" Then
            ClockType = GenTypes.TMachineType.HandPunsh
        ElseIf ddlClockType.SelectedValue = "3" Then
            ClockType = GenTypes.TMachineType.IGuard_
        ElseIf ddlClockType.SelectedValue = "4" Then
            ClockType = GenTypes.TMachineType.IDTI
        ElseIf ddlClockType.SelectedValue = "5" Then
            ClockType = GenTypes.TMachineType.VP_II_S
        ElseIf ddlClockType.SelectedValue = "6" Then
            ClockType = GenTypes.TMachineType.CZKem
        ElseIf ddlClockType.SelectedValue = "7" Then
            ClockType = GenTypes.TMachineType.AMano
        ElseIf ddlClockType.SelectedValue = "8" Then
            ClockType = GenTypes.TMachineType.BioStar
        ElseIf ddlClockType.SelectedValue = "9" Then
            ClockType = GenTypes.TMachineType.DuoPassM
        End If
        result = True
        MasterFile = ""

        ClockSetup = New Security_
        ' Loads the setup options into SetupData, which every IntializeGenralVar call below
        ' receives.
        Call ClockSetup.ReadOptions(0, 0)
        SetupData = ClockSetup.SetupData

        RowsArray = Nothing

        CUsrRow = Nothing

        cDayCount.Text = "0"
        cProcesedTrans.Text = "0"
        cErrorRecord.Text = "0"

        ClockTrans.cDayCount = 0
        ClockTrans.cProcesedTrans = 0
        ClockTrans.cErrorRecord = 0

        ' In file mode the uploaded file is the master file for one PollData call, and no clock is
        ' contacted.
        If cbReadFromFile.Checked Then

            If Not UploadFileTOServer(MFilename) Then
                Exit Sub
            End If

            PollFile = Server.MapPath("~/Files/Trans/") + GenFilename(".Tmp")
            MasterFile = MFilename
            ' Time gap 0 is used only for uploaded files; clock reads keep the configured gap.
            SetupData.TimeGap = 0

            Call ClockTrans.IntializeGenralVar(SetupData, IsRegistered(), ClockType, False, False)
            Call ClockTrans.ProcessAll()

            result = ClockTrans.PollData(PollFile, False, cbIsmultimediafile.Checked, MasterFile, "", "", "")
            If result Then
                Call ConvertTransactions(ClockTrans, PollFile)
                Call Show_msg(BiMsg("تمت العملية بنجاح", "Process complete "), "")
            End If
        Else
            ' Single-clock mode needs a selected clock, and returns quietly when none is chosen.
            If Not cbReadAll.Checked Then
                If IsEmpty(ddlClockid.SelectedValue) Then
                    Exit Sub
                End If

                DT = OpenRecordSet("Select * from [Clocks] " & " where Clock_Type=" & SqlStr(ddlClockType.SelectedValue))
                LocateDatatable(DT, "(Clock_ID=" & ddlClockid.SelectedValue & ")", RowsArray)
                ' If no row matches the selected Clock_ID, indexing here throws. btnRead_Click
                ' catches that, logs it and shows the message.
                CUsrRow = RowsArray(0)
                PollFile = Server.MapPath("~/Files/Trans/") + GenFilename(".Tmp")

                Call ClockTrans.IntializeGenralVar(SetupData, IsRegistered(), ClockType, False, False)

                Call ClockTrans.CopyClock(AsstringF(CUsrRow("Settings")), AsIntegerF(CUsrRow("Terminal_ID")), AsIntegerF(CUsrRow("Connection_Type")), AsIntegerF(CUsrRow("Clock_ID")))
                ' The first pass pulls the clock's raw records into PollFile. For types 2, 6 and 7
                ' that file is the master for the second pass, type 9 uses the fixed
                ' TransFile.Txt, and other types pass an empty master.
                result = ClockTrans.PollData(PollFile, False, False, "", "", "", "")
                If result Then

                    If ddlClockType.SelectedValue = "2" Or ddlClockType.SelectedValue = "6" Or ddlClockType.SelectedValue = "7" Then
                        MasterFile = PollFile
                    ElseIf ddlClockType.SelectedValue = "9" Then
                        MasterFile = Server.MapPath("~/Files/Trans/") & "TransFile.Txt"
                    End If

                    ' The second pass writes into Files/OrgFiles, and its output is the file that
                    ' gets converted.
                    PollFile = Server.MapPath("~/Files/OrgFiles/") + GenFilename(".Tmp")
                    result = ClockTrans.PollData(PollFile, False, cbIsmultimediafile.Checked, MasterFile, "", "", "")

                    If result Then
                        Call ConvertTransactions(ClockTrans, PollFile)
                        Call Show_msg(BiMsg("تمت العملية بنجاح", "Process complete "), "")
                    End If
                End If
            Else
                ' Read All mode: each clock of the type gets the two passes. The first pass's file
                ' is the master of the second, and a failed pass moves on to the next clock.
                DT = OpenRecordSet("Select * from [Clocks] " & " where Clock_Type=" & SqlStr(ddlClockType.SelectedValue))
                Call ClockTrans.IntializeGenralVar(SetupData, IsRegistered(), ClockType, False, False)

                For Each ClockRow As DataRow In DT.Rows
                    PollFile = Server.MapPath("~/Files/Trans/") + GenFilename(".Tmp")

                    Call ClockTrans.CopyClock(AsstringF(ClockRow("Settings")), AsIntegerF(ClockRow("Terminal_ID")), AsIntegerF(ClockRow("Connection_Type")), AsIntegerF(ClockRow("Clock_ID")))
                    result = ClockTrans.PollData(PollFile, False, cbIsmultimediafile.Checked, "", "", "", "")
                    If Not result Then
                        Continue For
                    End If

                    Dim FilePth2 As String = Server.MapPath("~/Files/Trans/") + GenFilename(".Tmp")

                    result = ClockTrans.PollData(FilePth2, False, cbIsmultimediafile.Checked, PollFile, "", "", "")
                    If Not result Then
                        Continue For
                    End If

                    Call ConvertTransactions(ClockTrans, FilePth2)
                    Call Show_msg(BiMsg("تمت العملية بنجاح", "Process complete "), "")
                Next
            End If
        End If

        ' Copies the counters that TClockTransRead has gathered to the page. This runs after every
        ' mode except an early exit.
        cDayCount.Text = CStr(ClockTrans.cDayCount)
        cProcesedTrans.Text = CStr(ClockTrans.cProcesedTrans)
        cErrorRecord.Text = CStr(ClockTrans.cErrorRecord)

    End Sub

    ''' <summary>
    ''' Saves the posted file into Files/OrgFiles. On success filename holds its full saved path,
    ''' which ReadTransFiles uses as the master file.
    ''' </summary>
    Public Function UploadFileTOServer(ByRef filename As String) As Boolean

        Dim SourceDir As String
        Dim uploadedFile As System.Web.HttpPostedFile

        If Not FileUploader.HasFile Then

            Show_msg("NO FILE SELECTED", "")
            Return False
        Else
            SourceDir = Server.MapPath("~/Files/OrgFiles/")
            uploadedFile = FileUploader.PostedFile

            If SaveUploadFile(uploadedFile, SourceDir, filename) Then
                Return True
            Else
                Show_msg(BiMsg("ERROR: FILE UPLOADING FAILED", "ERROR: FILE UPLOADING FAILED"), "")
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Any exception from the read is logged and shown as a message instead of reaching the page.
    ''' </summary>
    Protected Sub btnRead_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRead.Click
        Try
            Call ReadTransFiles()
        Catch ex As Exception
            AddToLog(ex.Message, 0)
            Show_msg(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Handles all three Amano buttons. It loads the selected clock's settings into ClockTrans and
    ''' then picks the action from the button that raised the event.
    ''' </summary>
    Protected Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btndownloadFingers.Click, btnDwnloadAmano.Click, btnGetFingersFromAmano.Click
        Dim SourceDir As String = ""
        Dim DT As DataTable
        Dim result As Boolean
        Dim ClockType As GenTypes.TMachineType

        Dim ClockTrans As New TClockTransRead
        Dim ClockSetup As Security_
        Dim SetupData As GenTypes.TSetupDataRec
        Dim ProgPath As String
        Dim CUsrRow As DataRow


        ' Only clock type 7 is handled; any other type returns without doing anything.
        If ddlClockType.SelectedValue = "7" Then
            ClockType = GenTypes.TMachineType.AMano
        Else
            Return
        End If


        result = True
        ProgPath = ""

        ClockSetup = New Security_
        Call ClockSetup.ReadOptions(0, 0)
        SetupData = ClockSetup.SetupData


        ' A clock must be selected, because its row supplies the connection settings.
        If IsEmpty(ddlClockid.Text) Then

            Exit Sub
        End If

        If result Then
            Call ClockTrans.IntializeGenralVar(SetupData, IsRegistered(), ClockType, False, False)


            DT = OpenRecordSet("Select * from [Clocks] " & " where Clock_Type=" & SqlStr(ddlClockType.SelectedValue))


            Call ClockTrans.IntializeGenralVar(SetupData, IsRegistered(), ClockType, False, False)
            ' The selected clock's row is used.
            CUsrRow = DT.Select("Clock_ID=" & ddlClockid.SelectedValue)(0)

            Call ClockTrans.CopyClock(AsstringF(CUsrRow("Settings")), AsIntegerF(CUsrRow("Terminal_ID")), AsIntegerF(CUsrRow("Connection_Type")), AsIntegerF(CUsrRow("Clock_ID")))

            ' The identity of sender decides the action, so each button must stay wired to this
            ' handler.
            If sender Is btnDwnloadAmano Then
                Call DownloadDataToAmano(ClockTrans.Clock_Setting)
            ElseIf sender Is btndownloadFingers Then
                Call DownloadFingersToAmano(ClockTrans.Clock_Setting)
            ElseIf sender Is btnGetFingersFromAmano Then
                Call GetFingersFromAmano(ClockTrans.Clock_Setting)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Builds a WHERE body from the search criteria. Each criterion is added only when its check
    ''' box is set and its value is not empty, and the parts are joined through AddTo. It returns ""
    ''' when nothing applies.
    ''' </summary>
    Public Function EmpFilter() As String
        Dim result As String = ""
        If Search_CRI1.Ch_dur_ID And Not IsEmpty(Search_CRI1.Duration_Id) Then
            result = " Dur_id = " & SqlStr(Search_CRI1.Duration_Id)
        End If
        If Search_CRI1.Ch_Firm_ID And Not IsEmpty(Search_CRI1.Firm_ID) Then
            AddTo("Firm_id = " & SqlStr(Search_CRI1.Firm_ID) & " ", result, True)
        End If
        If Search_CRI1.Ch_Group_ID And Not IsEmpty(Search_CRI1.Group_ID) Then
            AddTo("Group_id = " & SqlStr(Search_CRI1.Group_ID) & "", result, True)
        End If

        If Search_CRI1.Ch_EmpId And Not IsEmpty(Search_CRI1.EmpId_From) Then
            ' The range uses both ends, EmpId_From and EmpId_To, but only the From value is
            ' checked for emptiness.
            AddTo(" Emp_id Between " & SqlStr(Search_CRI1.EmpId_From) & " And " & SqlStr(Search_CRI1.EmpId_To), result, True)
        End If

        If Search_CRI1.Ch_nationalID And Not IsEmpty(Search_CRI1.national_ID) Then
            AddTo("National_id = " & SqlStr(Search_CRI1.national_ID) & "", result, True)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Opens the WM link to the clock and sends a header with empty line, id, card and password
    ''' fields. It then waits for the link's reply.
    ''' </summary>
    Public Sub amConnect(ByVal TcpAddress As String, ByVal TCPPort As Integer)

        Dim StrHead As String
        WM.NetPort = TCPPort
        ' The existing note gives OverTime 0 as no action. Local files for the link go under
        ' Files\ of the program path.
        WM.OverTime = 0 'no Action
        WM.LPath = GlobalModule.ProgPath & "Files\"

        StrHead = "Line =" & vbNewLine & "id =" & vbNewLine _
                    & "card =" & vbNewLine _
                    & "password=" & vbNewLine
        WM.LineZd(TcpAddress, StrHead)

        ' The wait ends on an ok reply; an Error reply, or none in 30 seconds, stops with a message.
        Dim Deadline As Date = Now.AddSeconds(30)
        Do
            ' Polls RunEvent every 100 ms.
            System.Threading.Thread.Sleep(100)
        Loop While T11.CompareText(WM.RunEvent, "ok") <> 0 AndAlso Not T11_AdoDB.SameText(WM.RunEvent, "Error") AndAlso Now < Deadline
        ' A failed connection both raises the page error and throws. The callers' Catch blocks
        ' then free WM.
        If T11.CompareText(WM.RunEvent, "ok") <> 0 Then RaiseError(BiMsg("تعذر الاتصال بالآلة.", "Could not connect to the clock.")) : Throw New Exception("The clock did not answer.")

    End Sub

    ''' <summary>
    ''' Sends one file from Files\Clock-Data to the clock's \dwdata folder under the same name. It
    ''' keeps reading RunEvent while it reads ok, and stops on Error or any other value.
    ''' </summary>
    Public Sub amSendDataFile(ByVal SourceFile As String)
        Dim EventState As String

        WM.DwloadFile(GlobalModule.ProgPath & "Files\Clock-Data\" & SourceFile, "\\dwdata\" & SourceFile)
        Do
            EventState = WM.RunEvent
            If T11_AdoDB.SameText(EventState, "Error") Then
                Exit Do
            End If
        Loop While T11_AdoDB.SameText(EventState, "ok")

    End Sub

    ''' <summary>
    ''' Sends every .s10 file in the top level of Clock-Data, one after another, through
    ''' amSendDataFile.
    ''' </summary>
    Public Sub SendFingerPrints()
        Dim files2 = From nm In System.IO.Directory.GetFiles(GlobalModule.ProgPath & "\files\Clock-Data\", "*.s10", System.IO.SearchOption.TopDirectoryOnly)
                     Select IO.Path.GetFileName(nm)

        For Each newFile In files2
            Call amSendDataFile(newFile)
        Next
    End Sub

    ''' <summary>
    ''' Writes wdda.wts with one line per employee matching EmpFilter, then connects and sends the
    ''' file to the clock. With no matching employees it returns before touching the file or the
    ''' clock.
    ''' </summary>
    Public Sub DownloadDataToAmano(ByVal clocksetting As GenTypes.TClock_Setting)

        Dim SourceFile As String
        Dim Filterclause As String
        Dim FilterCri As String
        Dim FirmName As String
        Dim wddaStr As String
        Dim DT_Emp As DataTable = Nothing
        Dim EMP_Row As DataRow
        Dim TcpAddress As String
        Dim TCPPort As Integer

        SourceFile = GlobalModule.ProgPath & "Files\Clock-Data\wdda.wts"

        FilterCri = EmpFilter()
        If Not FilterCri = "" Then
            Filterclause = "Where " & FilterCri
        Else
            Filterclause = ""
        End If
        DT_Emp = OpenRecordSet("Select Emp_id, Name_e, Firm_id, Dur_id, Group_id From Employees " & Filterclause & " Order By Emp_id")
        If DT_Emp.Rows.Count = 0 Then
            Exit Sub
        End If

        ' The file is deleted first because AddLineToFile appends, and old lines would otherwise
        ' stay in the file.
        If FileExists(SourceFile) Then
            DeleteFile(SourceFile)
        End If

        AddLineToFile(SourceFile, "#WDDA$,xh,bh-NO,xm-Name,mm,gl,sr,zp,kh,zw,mj-1")
        For Each EMP_Row In DT_Emp.Rows
            FirmName = DLookup("Firms", "Name_e", "Firm_id=" & EMP_Row(2).ToString)
            ' Each line has ten fields: the id twice, the name, an empty field, then fixed values.
            ' The fixed values include a code made from AAA and the id, and a ten-digit 0000000000
            ' flag field. AdjustEmpPasswords fills the empty field and AdjustFingerFlag rewrites
            ' the flag field.
            wddaStr = EMP_Row(0).ToString & "," & EMP_Row(0).ToString & "," & EMP_Row(1).ToString & ",,0,1980-10-31,0,AAA" & EMP_Row(0).ToString & ",0000000000,0"
            Call AddLineToFile(SourceFile, wddaStr)
        Next

        DT_Emp.Dispose()

        Try
            WM = New WEDS4_CommSV.W4commsv

            TcpAddress = clocksetting.TcpAddress
            ' Without an IP address no connection is tried; the user is asked to set up the clock.
            If (TcpAddress = "") Then
                RaiseError(BiMsg("برجاء ضبط إعدادات الأله.", "Please, enter the clock setting (IP address and TCP Port)."))
                Return
            End If

            TcpPort = clocksetting.TcpPort

            Call amConnect(TcpAddress, TcpPort)

            WM.DwloadFile(SourceFile, "\\dwdata\wdda.wts")
            ' Keeps reading RunEvent for as long as it compares equal to ok.
            Do
            Loop While T11.CompareText(WM.RunEvent, "ok") = 0

            WM.CloseZd()
            'Unload our W4commsv
            WM.Free()
            Call Show_msg(BiMsg("تم تحميل بيانات الموظفين لآلة أمانو بنجاح.", "Download employees data to Amano is succeded."), "")
        Catch ex As Exception
            ' On failure the error is logged and WM is freed.
            AddToLog(ex.Message, 0)
            WM.Free()

        End Try
    End Sub

    ''' <summary>
    ''' Sends the existing wdda.wts and all local .s10 fingerprint files to the clock. It does not
    ''' rebuild wdda.wts, so the file must already exist.
    ''' </summary>
    Public Sub DownloadFingersToAmano(ByVal clocksetting As GenTypes.TClock_Setting)
        Dim SourceFile As String
        Dim TcpAddress As String
        Dim TCPPort As Integer

        SourceFile = GlobalModule.ProgPath & "Files\Clock-Data\wdda.wts"


        Try
            WM = New WEDS4_CommSV.W4commsv

            TcpAddress = clocksetting.TcpAddress
            If (TcpAddress = "") Then
                RaiseError(BiMsg("برجاء ضبط إعدادات الأله.", "Please, enter the clock setting (IP address and TCP Port)."))
                Return
            End If

            TcpPort = clocksetting.TcpPort
            WM.NetPort = TcpPort

            Call amConnect(TcpAddress, TcpPort)

            ' The pauses of 1.5 seconds after connecting and before closing give the link time
            ' between steps.
            System.Threading.Thread.Sleep(1500)


            Call amSendDataFile("wdda.wts")
            Call SendFingerPrints()
            System.Threading.Thread.Sleep(1500)
            WM.CloseZd()
            Call Show_msg(BiMsg("تم تحميل بيانات الموظفين لآلة أمانو بنجاح.", "Download employees data to Amano is succeded."), "")
        Catch ex As Exception
            WM.Free()
        End Try

    End Sub


    Public Function GetEmpPassword(ByVal Emp_id As String) As String
        Dim FNm As String
        Dim Line As String
        Dim StrArray As List(Of String)
        Dim reader As StreamReader

        FNm = GlobalModule.ProgPath & "Files\Clock-Data\wdgl.txt"
        reader = New StreamReader(FNm)
        GetEmpPassword = ""
        Do While reader.Peek() <> -1
            Line = reader.ReadLine()
            StrArray = GetTokens(Line, ","c)

            If Emp_id = StrArray.Item(0) Then
                If T11_AdoDB.SameText("um", StrArray.Item(2)) Then
                    GetEmpPassword = StrArray.Item(3)
                End If
            End If


        Loop
        reader.Dispose()
    End Function
    ''' <summary>
    ''' Rewrites wdda.wts with each employee's password from wdgl.txt placed into the empty field
    ''' after the name. The header line is copied unchanged. wdgl.txt is read again for each
    ''' employee.
    ''' </summary>
    Public Sub AdjustEmpPasswords()
        Dim Line As String
        Dim Password As String
        Dim FNm As String
        Dim StrArray As List(Of String)
        Dim NewList As New List(Of String)
        Dim reader As StreamReader

        FNm = GlobalModule.ProgPath & "Files\Clock-Data\wdda.wts"
        reader = New StreamReader(FNm)
        Line = reader.ReadLine
        Call NewList.Add(Line)
        Do While reader.Peek() <> -1
            Line = reader.ReadLine()
            StrArray = GetTokens(Line, ","c)
            Password = GetEmpPassword(StrArray.Item(0))
            ' Replaces ,, with the password between commas. When no password is found, "" goes in
            ' and the line stays as it was.
            Line = StringReplace_(Line, ",,", "," & Password & ",")
            Call NewList.Add(Line)
        Loop
        reader.Dispose()

        WriteToFile(GlobalModule.ProgPath & "Files\Clock-Data\wdda.wts", NewList)

    End Sub

    ''' <summary>
    ''' Sets the ten-character flag field of every wdda.wts line. Position i becomes 1 when a local
    ''' file &lt;id&gt;_&lt;i&gt;.s10 exists and 0 when it does not. For example, id 15 with
    ''' 15_0.s10 and 15_3.s10 gives 1001000000.
    ''' </summary>
    Public Sub AdjustFingerFlag()
        Dim Line As String
        Dim CardNO As String
        Dim Flags() As Char
        Dim i As Integer
        Dim FNm As String
        Dim StrArray As New List(Of String)
        Dim NewList As New List(Of String)
        Dim reader As StreamReader

        FNm = GlobalModule.ProgPath & "Files\Clock-Data\wdda.wts"
        reader = New StreamReader(FNm)
        Line = reader.ReadLine
        Call NewList.Add(Line)
        Do While reader.Peek() <> -1
            Line = reader.ReadLine()

            ' The empty field is marked with | before tokenizing, and the mark is removed after
            ' the line is rebuilt, so the rebuilt line keeps the empty field.
            Line = StringReplace_(Line, ",,", ",|,")


            StrArray = GetTokens(Line, ","c)
            ' Item 8 is the flag field. It must hold at least ten characters, because positions 0
            ' to 9 are written below.
            Flags = StrArray.Item(8).ToCharArray
            i = 0

            For i = 0 To 9
                CardNO = StrArray.Item(0) & "_" & Asstring(i) & ".s10"
                If FileExists(GlobalModule.ProgPath & "Files\Clock-Data\" & CardNO) Then
                    Flags(i) = "1"c
                Else
                    Flags(i) = "0"c
                End If

            Next


            StrArray.Item(8) = ArrayofcharTostring(Flags)

            Line = ""
            ' Rebuilds the line from tokens 0 to 9 only; anything after the tenth field is
            ' dropped.
            For i = 0 To 9
                If Line <> "" Then
                    Line = Line & "," & StrArray.Item(i)
                Else
                    Line = Line & StrArray.Item(i)
                End If
            Next

            Line = StringReplace_(Line, "|", "")


            Call NewList.Add(Line)
        Loop
        reader.Dispose()

        WriteToFile(FNm, NewList)

    End Sub

    ''' <summary>
    ''' Passes each line of a fetched file through WM.OptStr and writes the result to the same name
    ''' with a .Txt extension. Files already ending in .Txt or .s10 are left as they are, as are
    ''' missing files.
    ''' </summary>
    Public Sub amDecrypt(ByVal pFilename As String)
        Dim s1 As String
        Dim reader As StreamReader
        Dim writer As StreamWriter

        If T11_AdoDB.SameText(ExtractFileExt(pFilename), ".Txt") Then
            Exit Sub
        End If

        If T11_AdoDB.SameText(ExtractFileExt(pFilename), ".s10") Then
            Exit Sub
        End If

        If Not FileExists(pFilename) Then
            Exit Sub
        End If

        reader = New StreamReader(pFilename)
        ' The .Txt writer opens in append mode, so a .Txt file already present keeps its earlier
        ' lines.
        writer = New StreamWriter(ChangeFileExt(pFilename, ".Txt"), True)
        Do While reader.Peek() <> -1
            s1 = reader.ReadLine
            s1 = WM.OptStr(s1)
            writer.WriteLine(s1)
        Loop
        writer.Close()
        reader.Close()
    End Sub

    ''' <summary>
    ''' Fetches a file from the clock into Files\Clock-Data under its file name. It waits until
    ''' RunEvent reads ok or Error, then converts the file with amDecrypt only on ok.
    ''' </summary>
    Public Sub amGetDataFile(ByVal SourceFile As String)
        Dim EventState As String
        Dim DestDir As String

        DestDir = ExtractFileName(SourceFile)

        WM.UploadFile(GlobalModule.ProgPath & "Files\" & "Clock-Data\" & DestDir, SourceFile)

        Do
            EventState = WM.RunEvent
            If T11_AdoDB.SameText(EventState, "Error") Then
                Exit Do
            End If
        Loop While Not T11_AdoDB.SameText(EventState, "ok")


        If T11_AdoDB.SameText(EventState, "Ok") Then
            Call amDecrypt(GlobalModule.ProgPath & "Files\Clock-Data\" & DestDir)
        End If

    End Sub

    Public Sub GetFingerPrints()
        Dim FNm As String
        Dim Line As String
        Dim StrArray As List(Of String)
        Dim reader As StreamReader

        FNm = GlobalModule.ProgPath & "Files\Clock-Data\wdgl.txt"
        reader = New StreamReader(FNm)
        Do While reader.Peek() <> -1
            Line = reader.ReadLine()
            StrArray = GetTokens(Line, ","c)

            If T11_AdoDB.SameText("af", StrArray.Item(2)) Then
                Call amGetDataFile("\\updata\" & StrArray.Item(0) & "_" & StrArray.Item(3) & ".s10")

            End If


        Loop
        reader.Dispose()
    End Sub

    ''' <summary>
    ''' Pulls data from the clock in a fixed order. It fetches wdgl.wds, which amDecrypt turns into
    ''' wdgl.txt, and then fetches the fingerprint files listed there. After that it sets the flags
    ''' and passwords in the existing wdda.wts.
    ''' </summary>
    Public Sub GetFingersFromAmano(ByVal clocksetting As GenTypes.TClock_Setting)

        Dim SourceFile As String
        Dim TcpAddress As String
        Dim TCPPort As Integer

        SourceFile = GlobalModule.ProgPath & "Files\Clock-Data\wdda.wts"


        Try
            WM = New WEDS4_CommSV.W4commsv

            TcpAddress = clocksetting.TcpAddress
            If (TcpAddress = "") Then
                RaiseError(BiMsg("برجاء ضبط إعدادات الأله.", "Please, enter the clock setting (IP address and TCP Port)."))
                Return
            End If

            TcpPort = clocksetting.TcpPort

            Call amConnect(TcpAddress, TcpPort)
            Call amGetDataFile("\\updata\wdgl.wds")
            Call GetFingerPrints()

            ' These steps run after the fetches because they read wdgl.txt and the downloaded .s10
            ' files.
            Call AdjustFingerFlag()
            Call AdjustEmpPasswords()

            System.Threading.Thread.Sleep(1500)
            WM.CloseZd()
            'Unload our W4commsv
            WM.Free()
        Catch ex As Exception
            WM.Free()

        End Try
    End Sub


    ''' <summary>
    ''' Hides the employee criteria panel; Button3 shows it again.
    ''' </summary>
    Protected Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        pnlEmpCri.Visible = False
    End Sub

    Protected Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        pnlEmpCri.Visible = True
    End Sub

    Protected Sub btnGetFingersFromAmano_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub


    ''' <summary>
    ''' The upload control is visible only while Read From File is checked, which is the mode that
    ''' uses it.
    ''' </summary>
    Protected Sub cbReadFromFile_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbReadFromFile.CheckedChanged
        FileUploader.Visible = cbReadFromFile.Checked
    End Sub
End Class
