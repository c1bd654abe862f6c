' Collects punch records from time clocks and turns them into attendance rows. Each Poll_ method
' either drives an external program or COM component, or parses an export file the clock produced,
' and writes every punch with AddToTransFile as one comma-separated line of a common trans file;
' PollData chooses the method by Machine_Type. ConvertTransactions reads such a file back through
' StrToTEmp_Trans_Rec and hands each record to ConvertTransaction, which finds or creates the
' employee, picks the duty for the date, drops duplicates and writes Emp_ACTrans and Emp_Trans
' rows through SqlClient. The class keeps cached DataTables of employees, shift times and the
' current day's transactions, which the Reset methods replace. IntializeGenralVar must therefore
' run first to open DBConn and load them, and CopyClock must fill Clock_Setting before a device
' poll.
Imports System.Data
Imports System.IO
Imports System.Data.SqlClient

Public Class TClockTransRead
    Inherits GenTypes
    ''' <summary>
    ''' Set by IntializeGenralVar. PollData dispatches on it, and StrToTEmp_Trans_Rec and
    ''' ConvertTransaction parse and pad badges differently for BioStar, and for AMano when serial
    ''' ids are in use.
    ''' </summary>
    Private Machine_Type As TMachineType
    ''' <summary>
    ''' Setup record copied in by IntializeGenralVar. It supplies BadgeDigits, TimeGap, ClockReset,
    ''' UseBeginEndShifts and the other switches read here; some methods read SetupData instead,
    ''' which is a separate object.
    ''' </summary>
    Private SetupOptions As TSetupDataRec
    ''' <summary>
    ''' When False, ConvertTransactions returns without reading its file once Emp_Trans already
    ''' holds more than RegRecordCount rows.
    ''' </summary>
    Private Registered As Boolean
    ''' <summary>
    ''' Cached tables: QTimes_b holds all of Times_b, DsEmp all Employees, DSEmp_Trans the Emp_Trans
    ''' rows of one date or filter, and DSEmp_ACTrans the Emp_ACTrans rows of one date. Each Reset
    ''' method replaces its table outright, so a DataRow taken from an older table does not belong
    ''' to the current one.
    ''' </summary>
    Private QTimes_b, DSEmp_ACTrans, DsEmp, DSEmp_Trans As DataTable
    ''' <summary>
    ''' Each adapter is handed to OpenRecordSet_ together with its table. TransAdapter.Update is
    ''' what writes new or edited DSEmp_Trans rows back, and it is passed along again on each
    ''' ResetEmpTransDataset.
    ''' </summary>
    Private QTimesadapter, EmpAdapter, ActransAdapter, TransAdapter As SqlDataAdapter
    ''' <summary>
    ''' Opened by InitConnection_2 inside IntializeGenralVar. Every query, adapter and
    ''' AdapterOperation call here goes through it.
    ''' </summary>
    Private DBConn As SqlConnection
    Private CurGridRow As Integer
    Private AlwaysShowGrid As Boolean
    Private Trec As TransRec
    ''' <summary>
    ''' Cleared together with Opened by ResetControls(True).
    ''' </summary>
    Private ActiveFile As String
    Private Opened As Boolean
    ''' <summary>
    ''' Connection settings of the clock being polled, filled by CopyClock. The Poll_ methods read
    ''' the link fields, and the parsers stamp Clock_id onto each record.
    ''' </summary>
    Public Clock_Setting As TClock_Setting
    ''' <summary>
    ''' Run counters. They are cleared by IntializeGenralVar, and by ConvertTransactions when
    ''' ResetCounters is True. ConvertTransaction adds one to cProcesedTrans per record, and one to
    ''' cDayCount whenever the record date differs from the previous one.
    ''' </summary>
    Public cDayCount, cProcesedTrans, cErrorRecord As Integer
    ''' <summary>
    ''' When True, Poll_AMano sends one photo per downloaded line back to the device after fetching
    ''' the log.
    ''' </summary>
    Public LoadAmanoEmpPhotos As Boolean = False
    Private mChnl As Integer

#Region "Poll from machine"

    Sub ProcessEvent(ByVal ToFile As String)

    End Sub

    ''' <summary>
    ''' Writes the clock settings as key=value lines under a [ClockSetting] header into
    ''' RefLibrary\HandPunsh.ini, then runs the program at HandPunshPath with no arguments and waits
    ''' for it to exit. The program gets the target path only through the ToFile key in that ini.
    ''' </summary>
    Public Function Poll_HandPunsh(ByRef ToFile As String, ByVal AutoMode As Boolean) As Boolean
        Dim IniFileName As String = ProgPath & "RefLibrary\HandPunsh.ini"
        AddLineToFile(IniFileName, "[ClockSetting]")
        AddLineToFile(IniFileName, "LinkType=" & AsstringF(Clock_Setting.LinkType))
        AddLineToFile(IniFileName, "CommPort=" & AsstringF(Clock_Setting.CommPort))
        AddLineToFile(IniFileName, "BaudRate=" & AsstringF(Clock_Setting.BaudRate))
        AddLineToFile(IniFileName, "ModemInitStr=" & Asstring(Clock_Setting.ModemInitStr))
        AddLineToFile(IniFileName, "Terminal=" & Asstring(Clock_Setting.Terminal))
        AddLineToFile(IniFileName, "DialMode=" & AsstringF(Clock_Setting.DialMode))
        AddLineToFile(IniFileName, "Phone=" & Asstring(Clock_Setting.Phone))
        AddLineToFile(IniFileName, "TimeOut=" & AsstringF(Clock_Setting.TimeOut))
        AddLineToFile(IniFileName, "TcpAddress=" & Asstring(Clock_Setting.TcpAddress))
        AddLineToFile(IniFileName, "TcpPort=" & AsstringF(Clock_Setting.TcpPort))
        AddLineToFile(IniFileName, "UserName=" & Asstring(Clock_Setting.UserName))
        AddLineToFile(IniFileName, "Password=" & Asstring(Clock_Setting.Password))
        AddLineToFile(IniFileName, "Clock_id=" & AsstringF(Clock_Setting.Clock_id))

        AddLineToFile(IniFileName, "UseSerialAmano=" & AsBooleanF(SetupOptions.UseSerialAmano).ToString)
        AddLineToFile(IniFileName, "ClockReset=" & AsBooleanF(SetupOptions.ClockReset).ToString)
        ' The output path travels in the ini, since the command line passed on the next call is
        ' empty.
        AddLineToFile(IniFileName, "ToFile=" & ToFile)
        Dim ExitCode As Long
        ExitCode = ExecuteandWait(HandPunshPath, "")
        ' A nonzero exit code returns False here; exit code 0 falls through and sets the result to
        ' True.
        Select Case ExitCode
            Case 0

            Case Else
                Return False
        End Select
        Poll_HandPunsh = (ExitCode = 0)
        If AutoMode = False Then
            If ExitCode <> 0 Then
                Poll_HandPunsh = False
            End If
        End If

    End Function
    ''' <summary>
    ''' Writes the same keys to the same RefLibrary\HandPunsh.ini as Poll_HandPunsh, then runs the
    ''' program at IGuardPath. A nonzero exit code returns False at once.
    ''' </summary>
    Public Function Poll_IGuard(ByRef ToFile As String, ByVal AutoMode As Boolean) As Boolean
        Dim IniFileName As String = ProgPath & "RefLibrary\HandPunsh.ini"

        AddLineToFile(IniFileName, "[ClockSetting]")
        AddLineToFile(IniFileName, "LinkType=" & AsstringF(Clock_Setting.LinkType))
        AddLineToFile(IniFileName, "CommPort=" & AsstringF(Clock_Setting.CommPort))
        AddLineToFile(IniFileName, "BaudRate=" & AsstringF(Clock_Setting.BaudRate))
        AddLineToFile(IniFileName, "ModemInitStr=" & Asstring(Clock_Setting.ModemInitStr))
        AddLineToFile(IniFileName, "Terminal=" & Asstring(Clock_Setting.Terminal))
        AddLineToFile(IniFileName, "DialMode=" & AsstringF(Clock_Setting.DialMode))
        AddLineToFile(IniFileName, "Phone=" & Asstring(Clock_Setting.Phone))
        AddLineToFile(IniFileName, "TimeOut=" & AsstringF(Clock_Setting.TimeOut))
        AddLineToFile(IniFileName, "TcpAddress=" & Asstring(Clock_Setting.TcpAddress))
        AddLineToFile(IniFileName, "TcpPort=" & AsstringF(Clock_Setting.TcpPort))
        AddLineToFile(IniFileName, "UserName=" & Asstring(Clock_Setting.UserName))
        AddLineToFile(IniFileName, "Password=" & Asstring(Clock_Setting.Password))
        AddLineToFile(IniFileName, "Clock_id=" & AsstringF(Clock_Setting.Clock_id))

        AddLineToFile(IniFileName, "UseSerialAmano=" & AsBooleanF(SetupOptions.UseSerialAmano).ToString)
        AddLineToFile(IniFileName, "ClockReset=" & AsBooleanF(SetupOptions.ClockReset).ToString)
        AddLineToFile(IniFileName, "ToFile=" & ToFile)
        Dim ExitCode As Long
        ExitCode = ExecuteandWait(IGuardPath, "")

        Select Case ExitCode
            Case 0

            Case Else
                Return False
        End Select
        Poll_IGuard = (ExitCode = 0)
        Poll_IGuard = False
    End Function
    ''' <summary>
    ''' Writes the same ini keys to the same path as Poll_HandPunsh, with ClockReset written before
    ''' UseSerialAmano, then runs the program at VP_II_SPath. A nonzero exit code returns False at
    ''' once.
    ''' </summary>
    Public Function Poll_VP_II_S(ByRef ToFile As String, ByVal AutoMode As Boolean) As Boolean
        Dim IniFileName As String = ProgPath & "RefLibrary\HandPunsh.ini"

        AddLineToFile(IniFileName, "[ClockSetting]")
        AddLineToFile(IniFileName, "LinkType=" & AsstringF(Clock_Setting.LinkType))
        AddLineToFile(IniFileName, "CommPort=" & AsstringF(Clock_Setting.CommPort))
        AddLineToFile(IniFileName, "BaudRate=" & AsstringF(Clock_Setting.BaudRate))
        AddLineToFile(IniFileName, "ModemInitStr=" & Asstring(Clock_Setting.ModemInitStr))
        AddLineToFile(IniFileName, "Terminal=" & Asstring(Clock_Setting.Terminal))
        AddLineToFile(IniFileName, "DialMode=" & AsstringF(Clock_Setting.DialMode))
        AddLineToFile(IniFileName, "Phone=" & Asstring(Clock_Setting.Phone))
        AddLineToFile(IniFileName, "TimeOut=" & AsstringF(Clock_Setting.TimeOut))
        AddLineToFile(IniFileName, "TcpAddress=" & Asstring(Clock_Setting.TcpAddress))
        AddLineToFile(IniFileName, "TcpPort=" & AsstringF(Clock_Setting.TcpPort))
        AddLineToFile(IniFileName, "UserName=" & Asstring(Clock_Setting.UserName))
        AddLineToFile(IniFileName, "Password=" & Asstring(Clock_Setting.Password))
        AddLineToFile(IniFileName, "Clock_id=" & AsstringF(Clock_Setting.Clock_id))

        AddLineToFile(IniFileName, "ClockReset=" & AsBooleanF(SetupOptions.ClockReset).ToString)
        AddLineToFile(IniFileName, "UseSerialAmano=" & AsBooleanF(SetupOptions.UseSerialAmano).ToString)
        AddLineToFile(IniFileName, "ToFile=" & ToFile)
        Dim ExitCode As Long
        ExitCode = ExecuteandWait(VP_II_SPath, "")

        Select Case ExitCode
            Case 0

            Case Else
                Return False
        End Select
        Poll_VP_II_S = (ExitCode = 0)
        Poll_VP_II_S = False
    End Function
    ''' <summary>
    ''' Runs BioStar.EXE from ProgPath to dump the clock's records into ToFile, then hands that file
    ''' to Poll_BioStar_File.
    ''' </summary>
    Public Function Poll_BioStar(ByRef ToFile As String, ByVal AutoMode As Boolean) As Boolean
        Dim AMsg As String
        Dim ExitCode As Long
        Dim Args As String
        Poll_BioStar = False
        ' A leftover file from an earlier poll is removed first, so what is read afterwards comes
        ' only from this run.
        If FileExists(ToFile) Then DeleteFile(ToFile)
        ' Five space-separated arguments: TcpAddress, an empty field, TcpPort, another empty field
        ' and ToFile. The empty fields give doubled spaces; for example, address A, port 5005 and
        ' file F give "A  5005  F".
        Args = Clock_Setting.TcpAddress & " " & "" & " " & IntToStr(Clock_Setting.TcpPort) & " " & "" & " " & ToFile
        ExitCode = ExecuteandWait(ProgPath & "BioStar.EXE", Args)
        If ExitCode <> 0 Then
            Poll_BioStar = True
        End If
        AMsg = ToFile
        If Poll_BioStar_File(AMsg, AutoMode, ToFile) = True Then
            ToFile = AMsg
        End If
        Poll_BioStar = True
    End Function
    ''' <summary>
    ''' Connects to the clock through the zkemkeeper COM component and reads its whole general log.
    ''' Each record is appended with AddToTransFile to a fresh .Tmp file in Files\OrgFiles, whose
    ''' name is returned through ToFile. Returns False when no connect call succeeds.
    ''' </summary>
    Public Function Poll_CZKem(ByRef ToFile As String, ByVal AutoMode As Boolean) As Boolean
        Dim objCZKEM As zkemkeeper.CZKEM
        Dim idwHour As Integer, idwMinute As Integer, idwSecond As Integer
        Dim vRetn As Boolean, idwTMachineNumber As Integer, idwEMachineNumber As Integer, idwStatus As Integer
        Dim idwBadgeNumber As Integer, idwVerifyMode As Integer
        Dim idwInOutMode As Integer, idwWorkCode As Integer
        Dim idwYeartmp As Integer, idwMonthtmp As Integer, idwDaytmp As Integer
        Dim Chnl As Integer
        Dim EmpRec As TEmp_Trans_Rec
        EmpRec = New TEmp_Trans_Rec
        Dim strEmpId As String = ""
        Dim IsOpen As Boolean = False
        Dim ComClassId = New Guid("00853A19-BD51-419B-9269-2DABE57EB61F")
        ' The component is created late-bound from its CLSID and cast to the interop type. If the
        ' class cannot be created, the exception leaves this method.
        objCZKEM = CType(Activator.CreateInstance(Type.GetTypeFromCLSID(ComClassId)), zkemkeeper.CZKEM)
        ' The comm password is set only when one is configured, converted with StrToInt.
        If Not Clock_Setting.Password = "" Then objCZKEM.SetCommPassword(StrToInt(Clock_Setting.Password))
        ' Chnl is the machine number passed to the connect call: the comm port for modem and
        ' direct links, and the TCP port for network links. vRetn stays False when LinkType
        ' matches none of the three branches, so the method returns False.
        If Clock_Setting.LinkType = Conn_LinkType.Modem Then
            Clock_Setting.CommPort = Clock_Setting.CommPort
            Chnl = Clock_Setting.CommPort
            vRetn = objCZKEM.Connect_Modem(Clock_Setting.CommPort, Chnl, Clock_Setting.BaudRate, Clock_Setting.Phone)
        End If
        If Clock_Setting.LinkType = Conn_LinkType.Direct Then
            objCZKEM.CommPort = Clock_Setting.CommPort
            Chnl = Clock_Setting.CommPort
            vRetn = objCZKEM.Connect_Com(Clock_Setting.CommPort, Chnl, Clock_Setting.BaudRate)
        End If

        If Clock_Setting.LinkType = Conn_LinkType.TCPIP Then
            Chnl = Clock_Setting.TcpPort
            vRetn = objCZKEM.Connect_Net(Clock_Setting.TcpAddress, Chnl)
            Chnl = Chnl + 1
        End If
        ' A failed connect returns False before ToFile is changed.
        If Not vRetn Then
            IsOpen = False
            Return False
        End If
        objCZKEM.GetDeviceStatus(Clock_Setting.CommPort, 6, idwStatus)
        ' ToFile is replaced here, so the caller's path is not used; the caller receives this new
        ' name through ByRef.
        ToFile = ProgPath & "Files\OrgFiles\" & GenFilename() & ".Tmp"

        ' TFT devices report string user ids through SSR_GetGeneralLogData, and other devices
        ' report numeric badges through GetGeneralLogData. Both loops stop when the read call
        ' returns False.
        If objCZKEM.IsTFTMachine(Clock_Setting.CommPort) Then
            If objCZKEM.ReadGeneralLogData(Clock_Setting.CommPort) = True Then
                While objCZKEM.SSR_GetGeneralLogData(idwEMachineNumber, strEmpId, idwVerifyMode, idwInOutMode, idwYeartmp, idwMonthtmp, idwDaytmp, idwHour, idwMinute, idwSecond, idwWorkCode) = True
                    ' Trans_Date is yyyymmdd as an integer; for example, year 2013, month 7, day 4
                    ' gives 20130704.
                    EmpRec.Trans_Date = ((idwYeartmp * 10000) + (idwMonthtmp * 100) + idwDaytmp)
                    EmpRec.Badge = strEmpId
                    ' With SecondTransCheckOut the device's in/out mode is dropped and
                    ' ConvertTransaction decides later. Otherwise mode 0 is CheckIn, 1 is CheckOut
                    ' and any other value is UnknownType.
                    If SetupData.SecondTransCheckOut Then
                        EmpRec.Trans_type = TTrans_Type.UnknownType
                    Else

                        If idwInOutMode = 0 Then EmpRec.Trans_type = TTrans_Type.CheckIn Else If idwInOutMode = 1 Then EmpRec.Trans_type = TTrans_Type.CheckOut Else EmpRec.Trans_type = TTrans_Type.UnknownType
                    End If
                    ' Time is stored here as hour*100+minute, so 14:35 gives 1435. The file
                    ' parsers below store minutes since midnight instead, where 14:35 gives 875.
                    EmpRec.Trans_Time = idwHour * 100 + idwMinute
                    EmpRec.Clock_id = Clock_Setting.Clock_id
                    ' EmpRec is created once and reused, so fields this loop never sets keep
                    ' whatever value they already hold.
                    AddToTransFile(ToFile, EmpRec)
                End While
            End If

        Else 'if not TFT Machine
            If objCZKEM.ReadAllGLogData(Clock_Setting.CommPort) = True Then
                While objCZKEM.GetGeneralLogData(1, idwTMachineNumber, idwBadgeNumber, idwEMachineNumber, idwVerifyMode, idwInOutMode, idwYeartmp, idwMonthtmp, idwDaytmp, idwHour, idwMinute) = True
                    EmpRec.Trans_Date = ((idwYeartmp * 10000) + (idwMonthtmp * 100) + idwDaytmp)
                    EmpRec.Badge = Int2Str(idwBadgeNumber, 0)
                    If idwInOutMode = 0 Then EmpRec.Trans_type = TTrans_Type.CheckIn Else If idwInOutMode = 1 Then EmpRec.Trans_type = TTrans_Type.CheckOut Else EmpRec.Trans_type = TTrans_Type.UnknownType
                    EmpRec.Trans_Time = idwHour * 100 + idwMinute
                    EmpRec.Clock_id = Clock_Setting.Clock_id
                    AddToTransFile(ToFile, EmpRec)
                End While
            End If
        End If

        ' The device log is cleared only when ClockReset is set, and only after all records were
        ' written to the file.
        If SetupOptions.ClockReset = True Then objCZKEM.ClearGLog(Chnl)
        objCZKEM.Disconnect()
        ' Reaching here means a connect succeeded, so True is returned regardless of how many
        ' records were read.
        IsOpen = True
        Return IsOpen
    End Function
    ''' <summary>
    ''' Drives the program at AcrocommPath. It writes a command script to Acrocomm.ini, builds a
    ''' command line and runs it into a dated .Tmp under Trans. It then copies that file to ToFile
    ''' and converts it with Poll_Acroprint_File into a date_time file that becomes the new ToFile.
    ''' </summary>
    Public Function Poll_Acroprint(ByRef ToFile As String, ByVal AutoMode As Boolean, ByVal Eoffset As String) As Boolean
        Dim DevName As String = "$CLOCK$.CFG"
        Dim IniFileName As String = ProgPath & "Acrocomm.ini"
        ' Modem links get a MODEM line and then share the BAUDS and PORT lines with direct links.
        ' TCP links get CONNECTION, TCPADDRESS and TCPPORT lines instead.
        If Clock_Setting.LinkType = Conn_LinkType.Modem Then AddLineToFile(IniFileName, "MODEM")
        If Clock_Setting.LinkType = Conn_LinkType.Direct Or Clock_Setting.LinkType = Conn_LinkType.Modem Then
            AddLineToFile(IniFileName, "BAUDS " & IntToStr(Clock_Setting.BaudRate))
            AddLineToFile(IniFileName, "PORT " & IntToStr(Clock_Setting.CommPort))
        End If
        If Clock_Setting.LinkType = Conn_LinkType.TCPIP Then
            AddLineToFile(IniFileName, "CONNECTION TCP")
            AddLineToFile(IniFileName, "TCPADDRESS " & Clock_Setting.TcpAddress)
            AddLineToFile(IniFileName, "TCPPORT " & IntToStr(Clock_Setting.TcpPort))
        End If
        AddLineToFile(IniFileName, "WAIT " & IntToStr(Clock_Setting.TimeOut))
        Dim i, c As Integer, S, TmpFile, CommandStr As String
        Dim Res As Boolean
        Dim ExitCode As Long
        ' Terminal is a list split on space, comma, NUL, dash or slash. One terminal writes S and
        ' several write R, followed by one #terminal line each; for example, "1,2-3" gives R, #1,
        ' #2, #3. Each GetToken_ call takes the next token from S.
        c = TokenCount(Clock_Setting.Terminal, New Char() {" "c, ","c, ChrW(0), "-"c, "/"c})
        If c = 1 Then
            AddLineToFile(IniFileName, "S")
        Else
            AddLineToFile(IniFileName, "R")
        End If
        S = Clock_Setting.Terminal
        For i = 1 To c
            AddLineToFile(IniFileName, "#" & GetToken_(S, New Char() {" "c, ","c, ChrW(0), "-"c, "/"c}))
        Next
        ' The command line is built from these pieces in order: -P-; for modems, -M with T for
        ' DialMode 1 or P for DialMode 2, followed by the phone number; -U with Eoffset, only in
        ' manual mode; -A with the temp file; and -r when ClockReset is set.
        CommandStr = "-P- "
        If Clock_Setting.LinkType = Conn_LinkType.Modem Then
            CommandStr = CommandStr & "-M"
            Select Case Clock_Setting.DialMode
                Case 1
                    CommandStr = CommandStr & "T"
                Case 2
                    CommandStr = CommandStr & "P"
            End Select
            CommandStr = CommandStr & Clock_Setting.Phone & " "
        End If
        If AutoMode = False Then
            If Eoffset <> "" Then CommandStr = CommandStr & "-U" & Eoffset & " "
        End If
        ' The temp name is the date integer only, so a second poll on the same day deletes and
        ' reuses the same file.
        TmpFile = ProgPath & "Trans\" & IntToStr(DateToInt(Date.Now)) & ".Tmp"
        If FileExists(ToFile) Then ToFile = GetNextTransFileUnique(ToFile)
        If FileExists(TmpFile) Then DeleteFile(TmpFile)
        ' The folder part is shortened with ExtractShortPathName and the file name is appended
        ' unchanged, forming the -A argument.
        CommandStr = CommandStr & "-A" & ExtractShortPathName(ExtractFilePath(TmpFile)) & ExtractFileName(TmpFile)
        If SetupOptions.ClockReset = True Then CommandStr = CommandStr & " -r"
        ExitCode = ExecuteandWait(AcrocommPath, CommandStr)
        ' Maps the program's exit code to a readable message held in CommandStr. Code 0 leaves the
        ' command line text unchanged.
        Select Case ExitCode
            Case 0

            Case 1
                CommandStr = "[1] Instruction not executed."
            Case 2
                CommandStr = "[2] Transmission cancelled."
            Case 3
                CommandStr = "[3] Communication error."
            Case 4
                CommandStr = "[4] Transmission aborted."
            Case 5
                CommandStr = "[5] Didn""t receive response."
            Case 6
                CommandStr = "[6] Connection unsuccessful."
            Case 8
                CommandStr = "[8] Invalid format on commands."
            Case 9
                CommandStr = "[9] Invalid instruction."
            Case 10
                CommandStr = "[10] Not configured for modem."
            Case 11
                CommandStr = "[11] Can not open file."
            Case 13
                CommandStr = "[13] Execution aborted."
            Case Else
                CommandStr = "[" & Asstring(ExitCode) & "] Unknown error."
        End Select
        ' Only exit code 0 copies the temp file and converts it. A failed copy is swallowed, and
        ' conversion still runs against ToFile.
        Res = (ExitCode = 0)
        If Res = True Then
            Try
                CopyFile(TmpFile, ToFile)
            Catch ex As Exception
            End Try
            Dim FN As String
            ' Converted records go to Trans\<date>_<time>00.Tmp. On success ToFile points there,
            ' so the caller sees the converted file rather than the raw copy.
            FN = ProgPath & "Trans\" & IntToStr(DateToInt(Date.Now)) & "_" & IntToStr(TimeToInt(Date.Now)) & "00.Tmp"
            If Poll_Acroprint_File(FN, AutoMode, ToFile) Then
                ToFile = FN
            Else
                Res = False
            End If
        End If
        If AutoMode = False Then
            If Res = False Then
                Res = False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Deletes ToFile, runs the program at IDTIPath with the clock settings on the command line,
    ''' and converts its output with Poll_IDTI_File.
    ''' </summary>
    Public Function Poll_IDTI(ByRef ToFile As String, ByVal AutoMode As Boolean) As Boolean
        Dim Res As Boolean = False
        Dim Str As String
        Dim AnExitCode As Long
        DeleteFile(ToFile)
        ' Arguments in order: Terminal, LinkType plus one, CommPort, BaudRate, TcpAddress, TcpPort
        ' and ToFile, so a LinkType of 0 is passed as 1. With ClockReset an R is appended to the
        ' end of the argument string.
        Str = Clock_Setting.Terminal & " " & IntToStr(Clock_Setting.LinkType + 1) & " " & IntToStr(Clock_Setting.CommPort) & " " & IntToStr(Clock_Setting.BaudRate) & " " & Clock_Setting.TcpAddress & " " & IntToStr(Clock_Setting.TcpPort) & " " & ToFile
        If SetupOptions.ClockReset = True Then Str = Str & "R"
        AnExitCode = ExecuteandWait(IDTIPath, Str)
        Res = (AnExitCode <> 0)
        Dim TmpFile As String
        TmpFile = GetNextTransFileUnique("")
        If Res = True Then
            Res = Poll_IDTI_File(TmpFile, AutoMode, ToFile)
        End If
        If Res = True Then
            ToFile = TmpFile
        End If
        Return Res
    End Function
    Public Function Poll_AMano(ByRef ToFile As String, ByVal AutoMode As Boolean) As Boolean
        Try
            Dim ZDFile As String
            Dim StrCmd As String
            Poll_AMano = False
            Dim ComClassId = New Guid("BA934F54-6C2A-4550-8983-F1B317B3EA95")
            Dim CS As WEDS4_CommSV.W4commsv = CType(Activator.CreateInstance(Type.GetTypeFromCLSID(ComClassId)), WEDS4_CommSV.W4commsv)
            ' Port, an OverTime of 0 and ProgPath as the local path are set before LineZd opens
            ' the link.
            CS.NetPort = Clock_Setting.TcpPort
            CS.OverTime = 0
            CS.LPath = ProgPath
            ' The link command carries empty Line, id, card and password entries, each ending with
            ' CRLF.
            StrCmd = "Line =" & vbCrLf & "id =" & vbCrLf & "card =" & vbCrLf & "password=" & vbCrLf
            CS.LineZd(Clock_Setting.TcpAddress, StrCmd)
            ' Each component step is awaited by spinning on RunEvent until it compares equal to
            ' "ok", ignoring case. An "error" event closes the link, frees the object and returns
            ' False. The same wait follows the link, the file transfer and the assignment of
            ' ToFile.
            Do
                If CS.RunEvent = "error" Then
                    CS.CloseZd()
                    ' Free is invoked late-bound through CObj.
                    CObj(CS).Free()
                    Return False
                End If
            Loop Until (CompareText(CS.RunEvent, "ok") = 0)
            ZDFile = ProgPath & "Files\OrgFiles\" & GenFilename()
            CS.UploadFile(ZDFile & ".dat", "\\updata\wdjl.wds")
            Do
                If CS.RunEvent = "error" Then
                    CS.CloseZd()
                    CObj(CS).Free()
                    Return False
                End If
            Loop Until (CompareText(CS.RunEvent, "ok") = 0)
            ToFile = ZDFile & ".dat"
            Do
                If CS.RunEvent = "error" Then
                    CS.CloseZd()
                    CObj(CS).Free()
                    Return False
                End If
            Loop Until (CompareText(CS.RunEvent, "ok") = 0)
            If LoadAmanoEmpPhotos Then
                Dim objReader As New StreamReader(ToFile)
                Dim S, Guihao2 As String
                Do While objReader.Peek() <> -1
                    S = objReader.ReadLine()
                    GetToken(S, ",")
                    Guihao2 = GetToken(S, ",")
                    Guihao2 = GetToken(Guihao2, " ")
                    GetToken(S, ",")
                    GetToken(S, ",")
                    GetToken(S, ",")
                    GetToken(S, ",")
                    S = GetToken(S, ",")
                    CS.UploadFile(SetupData.PhotosPath & S & ".jpg", "\\updata\" & Guihao2 & "\" & S & ".jpg")
                Loop
                objReader.Dispose()
            End If
            ' The device-side log file is deleted only after it has been fetched and, if
            ' requested, the photos have been sent.
            CS.DeleteFile("\\updata\wdjl.wds")
            CS.CloseZd()
            Poll_AMano = True
        Catch ex As Exception
            AddToLog(ex.Message, 0)
            Poll_AMano = False
        End Try
    End Function
    ''' <summary>
    ''' Runs the DUOPASSLib COM component as a TCP server on TcpPort and registers device number
    ''' Terminal at TcpAddress. It asks the device for its time and log count, copies the
    ''' transaction file the component wrote to ToFile, and converts that copy with
    ''' Poll_DuoPass_File.
    ''' </summary>
    Public Function Poll_DuoPass(ByRef ToFile As String, ByVal AutoMode As Boolean) As Boolean
        Dim duoPassObj As DUOPASSLib.DuoPass
        Dim result As Integer
        Dim LogFile, TransFile, LocalPC As String
        Dim mDevNo, mPort As Integer
        Dim res As Boolean
        Dim ComClassId = New Guid("AD717DFF-1D41-475E-961C-A0F6EFA541B5")
        duoPassObj = CType(Activator.CreateInstance(Type.GetTypeFromCLSID(ComClassId)), DUOPASSLib.DuoPass)
        mPort = Clock_Setting.TcpPort
        ' CInt throws on a non-numeric Terminal. This line runs before the Try, so that exception
        ' reaches the caller instead of becoming a False result.
        mDevNo = CInt(Clock_Setting.Terminal)
        LocalPC = Clock_Setting.TcpAddress
        ' The log and transaction files are named by date and time under DBScript. They are
        ' deleted before SetLogFiles, so the component starts with empty files.
        TransFile = ProgPath & "DBScript\Trans" & IntToStr(DateToInt(Date.Now)) & "_" & IntToStr(TimeToInt(Date.Now)) & ".txt"
        LogFile = ProgPath & "DBScript\Log" & IntToStr(DateToInt(Date.Now)) & "_" & IntToStr(TimeToInt(Date.Now)) & ".txt"
        Try
            DeleteFile(TransFile)
            DeleteFile(LogFile)
            duoPassObj.SetLogFiles(LogFile, TransFile)
            result = duoPassObj.InitialDuoPass()

            result = duoPassObj.StartTCPServer(mPort)

            ' The component's Visible property is set late-bound through CObj.
            CObj(duoPassObj).Visible = True
            result = duoPassObj.AddDuoPass(mDevNo, 2, 0, 0, LocalPC, mPort, mPort, 0, 0, "", "", 0)
            ' IsAddDuoPass returning 1 means the device was registered. Only then are the time and
            ' log count requested, followed by a 500 ms wait.
            If duoPassObj.IsAddDuoPass(mDevNo) = 1 Then
                result = duoPassObj.GetDuoPassTime(mDevNo)
                result = duoPassObj.GetRegLogNum(mDevNo)
                System.Threading.Thread.Sleep(500)
            End If
            ' The copy below runs after these fixed waits: one second in total when the device
            ' registered, half a second otherwise.
            System.Threading.Thread.Sleep(500)


            ' File.Copy without overwrite throws if ToFile already exists, and the bare Catch
            ' below then returns False.
            File.Copy(TransFile, ToFile)

            Dim ACopy As String = ProgPath & "Files\OrgFiles\" & IntToStr(DateToInt(Date.Now)) & "_" & IntToStr(TimeToInt(Date.Now)) & ".tmp"
            ' The converted copy goes to a date_time .tmp in Files\OrgFiles and replaces ToFile
            ' when conversion succeeds. Once the copy has worked, True is returned either way.
            res = Poll_DuoPass_File(ACopy, AutoMode, ToFile)
            If res Then ToFile = ACopy

            Poll_DuoPass = True

        Catch
            Poll_DuoPass = False
        End Try

    End Function
#End Region


#Region "Poll from Files"

    ''' <summary>
    ''' Parses a text export where each line is comma- or space-separated into up to five fields:
    ''' badge, date, time, an unused field and the in/out mode. Lines whose date field is shorter
    ''' than eight characters are dropped, as are badges containing non-digits. Returns False only
    ''' when SourceFile is missing.
    ''' </summary>
    Public Function Poll_CZKem_File(ByRef ToFile As String, ByVal AutoMode As Boolean, ByVal SourceFile As String) As Boolean
        Dim EmpRec As New TEmp_Trans_Rec
        Dim idx As Integer
        Dim Components(5) As String
        Dim S, S1, Tok As String
        Dim c As Char
        If File.Exists(SourceFile) Then
            Dim objReader As New StreamReader(SourceFile)
            While objReader.Peek() <> -1
                S = objReader.ReadLine
                ' Components is reset for each line, so fields missing from a short line stay
                ' empty instead of keeping the previous line's values.
                For idx = 1 To 5
                    Components(idx) = ""
                Next
                For idx = 1 To 5
                    ' The separator is re-chosen for each field: comma while what remains of S
                    ' still contains a comma, otherwise space. c therefore ends holding the choice
                    ' made for field five, and the swap and time handling below use that value.
                    S1 = StringReplace_(S, ",", "")
                    If S1 <> S Then
                        c = ","
                    Else
                        c = " "
                    End If
                    ' Tokens are pulled until a non-blank one arrives, skipping empty tokens left
                    ' by repeated separators. A token over 18 characters is split at its first
                    ' space into this field and the next; for example, "2013/07/04 08:15:00" gives
                    ' "2013/07/04" and "08:15:00", and the next field then reads nothing.
                    While (Trim(Components(idx)) = "" And Not Trim(S) = "")
                        Tok = Trim(GetToken(S, c))
                        If Tok.Length > 18 Then
                            Components(idx) = Trim(GetToken(Tok, " "))
                            Components(idx + 1) = Trim(Tok)
                        Else
                            Components(idx) = Tok
                        End If
                    End While
                Next idx
                ' Comma lines list the two leading fields in the other order, so they are swapped
                ' to put the badge first.
                If c = "," Then
                    S1 = Components(2) : Components(2) = Components(1) : Components(1) = S1 : S1 = ""
                End If
                '0.63,0.90,43,1,20110221,247,4,0,20110221
                '2550,605901,16/01/2011,1350,0,0,


                If Components(2).Length < 8 Then    ' To Remove One Line Of info

                Else
                    Components(1) = Str2leftStr(Components(1), SetupOptions.BadgeDigits - Components(1).Length)
                    S1 = StringReplace_(Components(2), "/", "")
                    ' A date with slashes is read by position as yyyy/mm/dd; for example,
                    ' "2013/07/04" gives 2013*10000+7*100+4 = 20130704. A date without slashes is
                    ' taken as the yyyymmdd integer itself.
                    If S1 <> Components(2) Then
                        EmpRec.Trans_Date = (AsInteger(copy(Components(2), 1, 4)) * 10000) + (AsInteger(copy(Components(2), 6, 2)) * 100) + (AsInteger(copy(Components(2), 9, 2)))
                    Else
                        EmpRec.Trans_Date = AsInteger(Components(2))
                    End If
                    ' Same rule as the device poll: with SecondTransCheckOut the type is left to
                    ' ConvertTransaction. Otherwise 0 is CheckIn, 1 is CheckOut and anything else
                    ' is UnknownType.
                    If SetupData.SecondTransCheckOut Then
                        EmpRec.Trans_type = TTrans_Type.UnknownType
                    Else
                        If StrToInt(Components(5)) = 0 Then
                            EmpRec.Trans_type = TTrans_Type.CheckIn
                        Else
                            If StrToInt(Components(5)) = 1 Then EmpRec.Trans_type = TTrans_Type.CheckOut Else EmpRec.Trans_type = TTrans_Type.UnknownType
                        End If
                    End If
                    ' A badge with any non-digit character skips the record; label 1000 is the end
                    ' of the read loop.
                    If Not BadgeOk(Components(1)) Then GoTo 1000
                    EmpRec.Badge = Components(1)
                    ' Comma lines hold the time as HHMM digits, padded to four when only three
                    ' long: "815" becomes "0815", giving 8*60+15 = 495 minutes. Space lines are
                    ' first normalised through StrToInt and Int2Str with width 4, then split the
                    ' same way.
                    If c = "," Then
                        If Components(3).Length = 3 Then Components(3) = "0" & Components(3)
                        EmpRec.Trans_Time = (AsInteger(copy(Components(3), 1, 2)) * 60) + (AsInteger(copy(Components(3), 3, 2)))
                    Else
                        Components(3) = Int2Str(StrToInt(Components(3)), 4)
                        Components(3) = Int2Str(CInt(Components(3)), 4)
                        EmpRec.Trans_Time = (AsInteger(copy(Components(3), 1, 2)) * 60) + (AsInteger(copy(Components(3), 3, 2)))
                    End If
                    EmpRec.Clock_id = Clock_Setting.Clock_id
                    AddToTransFile(ToFile, EmpRec)
                End If
1000:
            End While
            objReader.Dispose()
            Return True
        Else
            Return False
        End If
    End Function
    Public Function Poll_HandPunsh_File(ByRef ToFile As String, ByVal AutoMode As Boolean, ByVal SourceFile As String) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Parses a comma-separated export with at least four fields per line: time as HHMM, an unused
    ''' field, the badge, and a marker whose second character gives the record kind. Returns False
    ''' only when SourceFile is missing.
    ''' </summary>
    Public Function Poll_Acroprint_File(ByRef ToFile As String, ByVal AutoMode As Boolean, ByVal SourceFile As String) As Boolean
        Dim Components(5) As String
        Dim S As String = ""
        Dim tmp As Integer
        Dim EmpRec As New TEmp_Trans_Rec
        If File.Exists(SourceFile) Then
            Dim objReader As New StreamReader(SourceFile)
            While objReader.Peek() <> -1
                S = objReader.ReadLine()
                ' Lines with fewer than four comma-separated tokens are skipped without touching
                ' EmpRec.
                If TokenCount(S, ",") < 4 Then
                Else
                    Components(1) = GetToken(S, ",")
                    Components(2) = GetToken(S, ",")
                    Components(3) = GetToken(S, ",")
                    Components(4) = GetToken(S, ",")
                    If Not BadgeOk(Components(3)) Then GoTo 1000
                    EmpRec.Badge = Components(3)
                    ' Three-digit times get a leading zero: "815" becomes "0815", giving 8*60+15 =
                    ' 495 minutes.
                    If Components(1).Length = 3 Then Components(1) = "0" & Components(1)
                    tmp = (AsInteger(copy(Components(1), 1, 2)) * 60) + (AsInteger(copy(Components(1), 3, 2)))
                    EmpRec.Trans_Time = tmp
                    ' Indexing is zero-based, so the second character of field four decides the
                    ' kind: '&' marks a date line whose field three is yyyymmdd, '?' UnknownType,
                    ' '#' CheckIn and '*' CheckOut. A field four shorter than two characters
                    ' throws here.
                    Select Case Components(4)(1)
                        Case "&"C
                            ' A date line sets Trans_Date from field three; for example,
                            ' "20130704" gives 20130704. EmpRec is reused, so that date stays on
                            ' every following punch line until the next date line.
                            tmp = (AsInteger(copy(Components(3), 1, 4)) * 10000) + (AsInteger(copy(Components(3), 5, 2)) * 100) + (AsInteger(copy(Components(3), 7, 2)))
                            EmpRec.Trans_Date = tmp
                        Case "?"C
                            EmpRec.Trans_type = TTrans_Type.UnknownType
                        Case "#"C
                            EmpRec.Trans_type = TTrans_Type.CheckIn
                        Case "*"C
                            EmpRec.Trans_type = TTrans_Type.CheckOut
                    End Select
                    EmpRec.Clock_id = Clock_Setting.Clock_id
                    ' On a date line, the badge and the date both come from field three, so for an
                    ' eight-digit date they match as text and the line is not written.
                    If IntToStr(EmpRec.Trans_Date) = EmpRec.Badge Then GoTo 1000 'to eliminate reader activation record
                    AddToTransFile(ToFile, EmpRec)
                End If
1000:
            End While
            objReader.Dispose()
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Parses fixed-column lines: year at positions 1-4, month at 5-6, day at 7-8, hour at 10-11,
    ''' minute at 12-13, and a 16-character badge from position 17. Every line is taken as a punch
    ''' of UnknownType, with no header skip. Returns False only when SourceFile is missing.
    ''' </summary>
    Public Function Poll_IDTI_File(ByRef ToFile As String, ByVal AutoMode As Boolean, ByVal SourceFile As String) As Boolean
        Dim S As String
        Dim Components(5) As String
        Dim EmpRec As New TEmp_Trans_Rec
        If File.Exists(SourceFile) Then
            Dim objReader As New StreamReader(SourceFile)
            While objReader.Peek() <> -1
                S = objReader.ReadLine

                EmpRec.Trans_Date = DateToInt(EncodeDate(AsInteger(copy(S, 1, 4)), AsInteger(copy(S, 5, 2)), AsInteger(copy(S, 7, 2))))
                ' Time is minutes since midnight; for example, hour 08 and minute 15 give 495.
                EmpRec.Trans_Time = (AsInteger(copy(S, 10, 2)) * 60) + (AsInteger(copy(S, 12, 2)))
                ' No Trim is applied, so the badge keeps any padding inside its 16 columns.
                EmpRec.Badge = copy(S, 17, 16)
                EmpRec.Trans_type = TTrans_Type.UnknownType
                EmpRec.Clock_id = Clock_Setting.Clock_id

                AddToTransFile(ToFile, EmpRec)
            End While
            objReader.Dispose()
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Parses delimited lines of nine fields. Commas become #, the first and last characters of the
    ''' line are dropped, and nine #-separated fields are then read. Lines whose first field is not
    ''' an integer are skipped. Returns False only when SourceFile is missing.
    ''' </summary>
    Public Function Poll_IGuard_File(ByRef ToFile As String, ByVal AutoMode As Boolean, ByVal SourceFile As String) As Boolean
        Dim S As String = ""
        Dim Components(9) As String
        Dim s1 As String
        Dim EmpRec As New TEmp_Trans_Rec
        Dim idx As Integer
        If File.Exists(SourceFile) Then
            Dim objReader As New StreamReader(SourceFile)
            While objReader.Peek() <> -1
                S = objReader.ReadLine
                S = StringReplace_(S, ",", "#")
                S = copy(S, 2, S.Length - 2)
                Components(1) = GetToken(S, "#")
                For idx = 2 To 9
                    Components(idx) = GetToken(S, "#")
                Next
                If Not IsInteger(Components(1)) Then GoTo 1000
                EmpRec.Badge = Components(2)
                s1 = Components(6)
                ' Field six is a date read by position as mm/dd/yyyy: "07/04/2013" gives month 07,
                ' day 04, year 2013.
                EmpRec.Trans_Date = DateToInt(EncodeDate(AsInteger(copy(s1, 7, 4)), AsInteger(copy(s1, 1, 2)), AsInteger(copy(s1, 4, 2))))
                s1 = Components(7)
                ' Field seven is hh:mm, so "08:15" gives 8*60+15 = 495 minutes.
                EmpRec.Trans_Time = (AsInteger(copy(s1, 1, 2)) * 60) + (AsInteger(copy(s1, 4, 2)))
                'Result:Succeed,Id:1
                s1 = Components(9)
                If copy(s1, 1, 1) = "I" Or copy(s1, 1, 1) = "i" Then
                    EmpRec.Trans_type = TTrans_Type.CheckIn
                Else
                    If copy(s1, 1, 1) = "O" Or copy(s1, 1, 1) = "o" Then
                        EmpRec.Trans_type = TTrans_Type.CheckOut
                    Else
                        EmpRec.Trans_type = TTrans_Type.UnknownType
                    End If
                End If
                AddToTransFile(ToFile, EmpRec)
1000:
            End While
            objReader.Dispose()
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Uses the same fixed-column layout as Poll_IDTI_File: yyyymmdd at positions 1-8, hour at
    ''' 10-11, minute at 12-13, and a 16-character badge from 17. Every line is written as
    ''' UnknownType.
    ''' </summary>
    Public Function Poll_VP_II_S_File(ByRef ToFile As String, ByVal AutoMode As Boolean, ByVal SourceFile As String) As Boolean
        Dim S As String
        Dim Components(5) As String
        Dim EmpRec As New TEmp_Trans_Rec
        If File.Exists(SourceFile) Then
            Dim objReader As New StreamReader(SourceFile)
            While objReader.Peek() <> -1
                S = objReader.ReadLine

                EmpRec.Trans_Date = DateToInt(EncodeDate(AsInteger(copy(S, 1, 4)), AsInteger(copy(S, 5, 2)), AsInteger(copy(S, 7, 2))))
                EmpRec.Trans_Time = (AsInteger(copy(S, 10, 2)) * 60) + (AsInteger(copy(S, 12, 2)))
                EmpRec.Badge = copy(S, 17, 16)
                EmpRec.Clock_id = Clock_Setting.Clock_id
                EmpRec.Trans_type = TTrans_Type.UnknownType

                AddToTransFile(ToFile, EmpRec)
            End While
            objReader.Dispose()
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes a decoded copy of SourceFile beside it, with ".dat" replaced by ".Tmp" in the path.
    ''' Each line passes through the COM component's OptStr and is ended with CRLF. Returns False
    ''' only when SourceFile is missing; other exceptions are logged and True is still returned,
    ''' leaving the File.Exists check in Poll_Amano_File to decide.
    ''' </summary>
    Public Function DecryptAmano_File(ByVal SourceFile As String) As Boolean
        Dim ToFile As String
        Try
            ToFile = StringReplace_(SourceFile, ".dat", ".Tmp")
            If Not File.Exists(SourceFile) Then Return False
            ' StreamWriter without append overwrites an existing .Tmp of the same name.
            Dim objWriter As New StreamWriter(ToFile)
            Dim ComClassId = New Guid("BA934F54-6C2A-4550-8983-F1B317B3EA95")
            Dim CS As WEDS4_CommSV.W4commsv = CType(Activator.CreateInstance(Type.GetTypeFromCLSID(ComClassId)), WEDS4_CommSV.W4commsv)
            Dim objReader As New StreamReader(SourceFile)
            Dim S As String
            While objReader.Peek() <> -1
                S = objReader.ReadLine
                S = CS.OptStr(S)
                S = S & vbCrLf
                objWriter.Write(S)
            End While
            objReader.Dispose()
            objWriter.Close()
        Catch ex As Exception
            AddToLog(ex.Message, 0)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Parses comma-separated lines, decoding a .dat first. Field one is the badge, or the serial
    ''' id with UseSerialAmano; field two is a date-time string; fields three to six are skipped;
    ''' field seven names the photo. Blank lines are skipped, and the method returns False when the
    ''' file to read is missing.
    ''' </summary>
    Public Function Poll_Amano_File(ByRef ToFile As String, ByVal AutoMode As Boolean, ByVal SourceFile As String, ByVal Code_In As String, ByVal Code_Out As String) As Boolean
        Dim S As String
        Dim Components(5) As String
        Dim EmpRec As New TEmp_Trans_Rec
        Dim strDate As String
        Dim AId As String
        If System.IO.Path.GetExtension(SourceFile) = ".dat" Then
            ' The .Tmp name is used only when DecryptAmano_File returns True.
            If DecryptAmano_File(SourceFile) Then SourceFile = StringReplace_(SourceFile, ".dat", ".Tmp")
        End If
        If File.Exists(SourceFile) Then
            Dim objReader As New StreamReader(SourceFile)
            While objReader.Peek() <> -1
                S = objReader.ReadLine

                If Trim(S).Length = 0 Then GoTo 1000
                ' In serial mode only SerialAmano_id is set and Badge keeps its previous value.
                ' AddToTransFile writes the serial id in that case anyway, since it tests
                ' SetupData.UseSerialAmano.
                If SetupData.UseSerialAmano Then
                    AId = GetToken(S, ",")
                    EmpRec.SerialAmano_id = AsFloat(AId)
                Else
                    EmpRec.Badge = GetToken(S, ",")
                End If
                strDate = GetToken(S, ",")
                ' The date-time field is read by position as yyyy-mm-dd hh:mm; for example,
                ' "2013-07-04 08:15" gives EncodeDate(2013, 7, 4) and 8*60+15 = 495 minutes.
                EmpRec.Trans_Date = DateToInt(EncodeDate(AsInteger(copy(strDate, 1, 4)), AsInteger(copy(strDate, 6, 2)), AsInteger(copy(strDate, 9, 2))))
                EmpRec.Trans_Time = (AsInteger(copy(strDate, 12, 2)) * 60) + (AsInteger(copy(strDate, 15, 2)))
                GetToken(S, ",")
                GetToken(S, ",")
                GetToken(S, ",")
                GetToken(S, ",")
                EmpRec.EmpPhoto = GetToken(S, ",")
                EmpRec.Trans_type = TTrans_Type.UnknownType
                EmpRec.Clock_id = Clock_Setting.Clock_id
                AddToTransFile(ToFile, EmpRec)

1000:
            End While
            objReader.Dispose()
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Parses fixed-column lines whose first two characters are 31 and whose trimmed length is at
    ''' least 31; all other lines are ignored. There is no existence check, so a missing SourceFile
    ''' throws from StreamReader; otherwise the method returns True.
    ''' </summary>
    Public Function Poll_Amano_Multimedia_File(ByRef ToFile As String, ByVal AutoMode As Boolean, ByVal SourceFile As String, ByVal Code_In As String, ByVal Code_Out As String) As Boolean
        Dim Components(5) As String
        Dim EmpRec As New TEmp_Trans_Rec
        'Handle the file from amano
        Dim objReader As New StreamReader(SourceFile)
        Dim S, Temp, AId As String
        While objReader.Peek() <> -1
            S = objReader.ReadLine
            If Trim(S).Length < 31 Then GoTo 1000
            If Trim(copy(S, 1, 2)) = Trim("31 ") Then
                Temp = S
                '31  2008 07 15 1146 SERIAL N &IN           01
                EmpRec.Trans_Date = DateEncode(AsInteger(copy(S, 3, 4)), AsInteger(copy(S, 7, 2)), AsInteger(copy(S, 9, 2)))
                EmpRec.Trans_Time = (AsInteger(copy(S, 11, 2)) * 60) + (AsInteger(copy(S, 13, 2)))
                If SetupData.UseSerialAmano Then
                    AId = copy(S, 19, 10)
                    EmpRec.SerialAmano_id = AsFloat(copy(S, 19, 10))
                Else
                    EmpRec.Badge = copy(S, 19, 10)
                End If
                EmpRec.Clock_id = Clock_Setting.Clock_id
                ' The code at positions 17-18 is compared as is with Code_In and Code_Out; a code
                ' matching neither gives UnknownType.
                If copy(S, 17, 2) = Code_In Then
                    EmpRec.Trans_type = TTrans_Type.CheckIn
                Else
                    If copy(S, 17, 2) = Code_Out Then
                        EmpRec.Trans_type = TTrans_Type.CheckOut
                    Else
                        EmpRec.Trans_type = TTrans_Type.UnknownType
                    End If
                End If
                AddToTransFile(ToFile, EmpRec)
            End If
1000:
        End While
        objReader.Dispose()
        Return True
    End Function
    ''' <summary>
    ''' Parses space-separated lines: badge, one skipped field, the date as an integer, then the
    ''' time. Lines with badge "0" are skipped. Returns False only when SourceFile is missing.
    ''' </summary>
    Public Function Poll_BioStar_File(ByRef ToFile As String, ByVal AutoMode As Boolean, ByVal SourceFile As String) As Boolean
        Dim S As String
        Dim TTime As String
        Dim Components(5) As String
        Dim EmpRec As New TEmp_Trans_Rec
        Dim strDate As Date
        If File.Exists(SourceFile) Then
            Dim objReader As New StreamReader(SourceFile)
            While objReader.Peek() <> -1
                S = objReader.ReadLine
                '0        Special        93  09
                '223     1 7/4/2013    MON        15:55:49    
                EmpRec.Badge = GetToken(S, " ")

                If EmpRec.Badge = "0" Then GoTo 1000
                GetToken(S, " ")
                EmpRec.Trans_Date = StrToInt(GetToken(S, " "))
                TTime = GetToken(S, " ")
                ' With UseHijri, the date goes through ConvertDate and then back through IntToDate
                ' and DateToInt before it is stored.
                If SetupData.UseHijri Then
                    strDate = IntToDate(ConvertDate(EmpRec.Trans_Date))
                    EmpRec.Trans_Date = DateToInt(strDate)
                End If
                ' The time field is read by position, with hours at 1-2 and minutes at 3-4; for
                ' example, "0815" gives 495.
                EmpRec.Trans_Time = (AsInteger(copy(TTime, 1, 2)) * 60) + (AsInteger(copy(TTime, 3, 2)))
                EmpRec.Trans_type = TTrans_Type.UnknownType
                EmpRec.Clock_id = Clock_Setting.Clock_id
                AddToTransFile(ToFile, EmpRec)
1000:
            End While
            objReader.Dispose()
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Parses comma-separated lines as in the sample above: record number, m/d/y date, h:m:s time,
    ''' badge, and three trailing fields that are read and dropped. BadgeId doubles as a scratch
    ''' variable for each field. Blank lines are skipped; returns False only when SourceFile is
    ''' missing.
    ''' </summary>
    Public Function Poll_DuoPass_File(ByRef ToFile As String, ByVal AutoMode As Boolean, ByVal SourceFile As String) As Boolean
        Dim BadgeId As String
        Dim S As String
        Dim TTime As String
        Dim Components(5) As String
        Dim EmpRec As New TEmp_Trans_Rec
        Dim strDate As String
        ' duopass file pattern
        ' 38,12/26/2011,10:02:36,                  ,         ,4,     V,    1,
        If File.Exists(SourceFile) Then
            Dim objReader As New StreamReader(SourceFile)
            While objReader.Peek() <> -1
                S = objReader.ReadLine
                If Trim(S) = "" Then GoTo 1000
                BadgeId = Trim(GetToken(S, ","))
                EmpRec.Clock_id = Clock_Setting.Clock_id
                BadgeId = Trim(GetToken(S, ","))
                ' The three slash-separated date parts are joined in the order they appear and
                ' read as one integer.
                strDate = GetToken(BadgeId, "/")
                strDate = strDate & GetToken(BadgeId, "/")
                strDate = strDate & GetToken(BadgeId, "/")
                EmpRec.Trans_Date = StrToInt(strDate)
                BadgeId = Trim(GetToken(S, ","))
                ' Only hours and minutes are kept: "10:02:36" gives "1002" and 602 minutes, and
                ' "9:05" gives "905", padded to "0905", and 545 minutes.
                TTime = GetToken(BadgeId, ":")
                TTime = TTime & GetToken(BadgeId, ":")
                If TTime.Length = 3 Then TTime = "0" & TTime
                EmpRec.Trans_Time = (AsInteger(copy(TTime, 1, 2)) * 60) + (AsInteger(copy(TTime, 3, 2)))
                BadgeId = Trim(GetToken(S, ","))
                EmpRec.Badge = BadgeId
                BadgeId = Trim(GetToken(S, ","))
                BadgeId = Trim(GetToken(S, ","))
                BadgeId = Trim(GetToken(S, ","))
                EmpRec.Trans_type = TTrans_Type.UnknownType
                AddToTransFile(ToFile, EmpRec)
1000:
            End While
            objReader.Dispose()
            Return True
        Else
            Return False
        End If
    End Function
#End Region
    ''' <summary>
    ''' Decides whether a punch at Out_Time on TheDay is the check-out of a shift begun the day
    ''' before. If it is, the method closes that previous-day Emp_Trans row in place and returns
    ''' True, and ConvertTransaction then stops processing the punch. All times are minutes since
    ''' midnight.
    ''' </summary>
    Public Function IsNextDay(ByVal Emp_Id As Double, ByVal Out_Time As Integer, ByVal TheDay As Integer, ByVal Dur_id As Integer) As Boolean
        Dim cmd As SqlDataAdapter
        Dim dtSet As DataSet
        Dim DR As Object
        Dim Times() As DataRow
        Dim ip_next_day As Boolean
        Dim ExpectedTimeArr(4) As Integer
        Dim Day As Integer
        Dim t1, t4, t2, t5, t3, t6, t7, t8, t9 As Object
        Dim Shift_Covered As Boolean
        Dim Dr_E As DataRow
        Dim DTT As DataTable
        ' Checks for a previous-day unposted row already marked OverLap whose Time_out lies within
        ' TimeGap of this punch (for example, TimeGap 5, stored 125, punch 128). Such a row means
        ' the overnight check-out is already recorded, so True is returned and the punch is not
        ' stored again.
        If CBool(DLookup("Emp_Trans", "OverLap", "Trans_Date=" & IntToStr(DateToInt(IncDay(IntToDate(TheDay), -1))) & " And Emp_Id=" & Asstring(Emp_Id) & " And Posted=0")) Then
            If Math.Abs(Out_Time - DLookup("Emp_Trans", "Time_Out", "Trans_Date=" & IntToStr(DateToInt(IncDay(IntToDate(TheDay), -1))) & " And Emp_Id=" & Asstring(Emp_Id) & " And Posted=0")) <= SetupOptions.TimeGap Then
                Return True
            End If

        End If
        cmd = Nothing
        ' Candidates are unposted previous-day rows with a check-in but no check-out. They are
        ' loaded with their own adapter so one can be updated below; with no candidates the answer
        ' is False.
        dtSet = OpenRecordSet_("Select * From Emp_Trans Where (Posted=0) And (Check_out=0) And (Check_in=1) And (Emp_id=" & Asstring(Emp_Id) & ") And Trans_Date=" & IntToStr(DateToInt(IncDay(IntToDate(TheDay), -1))), cmd, DBConn, "IsNextDay")
        DTT = dtSet.Tables(0)
        If DTT.Rows.Count = 0 Then
            DTT.Dispose()
            cmd.Dispose()
            Return False
        End If

        Times = Nothing
        Day = nDay_of_Week(TheDay)
        ' The shift definition used is the one for TheDay's weekday, not the previous day's. With
        ' no Times_b row the answer is False.
        If Not LocateDatatable(QTimes_b, "(Dur_id=" & Asstring(Dur_id) & ")and (Day_id=" & Asstring(Day) & ")", Times) Then
            Return False
        End If
        Dr_E = Times(0)
        t7 = Dr_E("Total_duty")
        ' t4/t1, t5/t2, t6/t3 and t9/t8 are the start and end of the four periods; t7 is the total
        ' duty.
        t1 = Dr_E("nEnd_1") : t4 = Dr_E("nStart_1")
        t2 = Dr_E("nEnd_2") : t5 = Dr_E("nStart_2")
        t3 = Dr_E("nEnd_3") : t6 = Dr_E("nStart_3")
        t8 = Dr_E("nEnd_4") : t9 = Dr_E("nStart_4")
        ' This repeats the lookup that already succeeded above, so Shift_Covered is True whenever
        ' this line is reached.
        Shift_Covered = LocateDatatable(QTimes_b, "(Dur_id=" & Asstring(Dur_id) & ")and (Day_id=" & Asstring(Day) & ")", Times)
        Dr_E = Times(0)
        Dim OpenShift As Boolean
        ' Shift_Type 2 in Times_a is the open-shift case, which skips the period analysis and uses
        ' its own limit below.
        OpenShift = (DLookup("Times_a", "Shift_Type", "Dur_id=" & Asstring(Dur_id)) = 2)
        'Indicates that Time OUT is conected to next day because of early departure
        Dim Limit As Integer = 2000 ' we have 3 hours and 30 min at most cases
        Dim EarlyDepart As Boolean = False
        Dim MaxOvertime As Integer = 0
        If Shift_Covered And Not OpenShift Then
            If t7 > 0 Then ''we can ignore all check only for total duty >0
                ' A period whose end is earlier than its start crosses midnight (for example,
                ' start 1320 and end 360), and any such period sets ip_next_day. Periods with both
                ' ends zero are ignored.
                If (t1 + t4) <> 0 Then ip_next_day = ip_next_day Or t1 < t4
                If (t2 + t5) <> 0 Then ip_next_day = ip_next_day Or t2 < t5
                If (t3 + t6) <> 0 Then ip_next_day = ip_next_day Or t3 < t6
                If (t8 + t9) <> 0 Then ip_next_day = ip_next_day Or t8 < t9
                ' With no period crossing midnight, a punch at or after the first start returns
                ' False at once. A punch more than 300 minutes before the first start marks
                ' EarlyDepart; for example, start 480 and punch 120.
                If (Not ip_next_day) Then
                    If Out_Time < t4 Then
                        If ((t4 - 300) > Out_Time) Then
                            EarlyDepart = True
                        End If
                    Else
                        Return ip_next_day
                    End If
                End If
                ' Limit becomes the earliest nonzero period start; for example, starts 480 and
                ' 1200 give 480, which the next step turns into Round(288) = 288.
                If t4 > 0 Then Limit = Math.Min(Limit, t4)
                If t5 > 0 Then Limit = Math.Min(Limit, t5)
                If t6 > 0 Then Limit = Math.Min(Limit, t6)
                If t9 > 0 Then Limit = Math.Min(Limit, t9)
                ' MaxOvertime is the latest period end. A previous-day check-in must be later than
                ' it unless EarlyDepart is set.
                MaxOvertime = MaxIntValue(AsInteger(t1), AsInteger(t2), AsInteger(t3), AsInteger(t8))
            End If
        End If
        If Limit = 2000 Then Limit = 300 Else Limit = Math.Round(Limit * 0.6)
        ' For open shifts the limit is the first candidate's Time_in minus 720 (for example, 1260
        ' gives 540), or 300 when that result is not positive.
        If OpenShift Then
            Limit = AsIntegerF(DTT.Rows(0)("Time_In")) - (12 * 60)
            If Limit <= 0 Then Limit = 300
        End If
        For Each DR In DTT.Rows
            ' A candidate qualifies when its Time_in is after the punch, its Time_in is after
            ' MaxOvertime or EarlyDepart holds, and the punch is before Limit. For example,
            ' check-in 1320, latest end 1020, punch 120 and Limit 288 give True.
            ip_next_day = AsIntegerF(DR("Time_In")) > Out_Time And (AsIntegerF(DR("Time_In")) > MaxOvertime Or EarlyDepart) And Out_Time < Limit
            If ip_next_day Then
                ' Only the first qualifying row is closed: Time_out, Check_out and OverLap are set
                ' and written through the adapter loaded above.
                DR("Time_out") = Out_Time
                DR("Check_out") = True
                DR("OverLap") = True
                cmd.Update(dtSet, "IsNextDay")
                cmd.Dispose()
                Return ip_next_day
            End If

        Next
        Return ip_next_day

    End Function
    ''' <summary>
    ''' Makes sure a DsEmp row exists for BadgeID. When none exists, it inserts a placeholder
    ''' employee both into Employees by SQL and into the cached table: next Emp_id, a nonzero
    ''' Firm_id found by DLookup, fixed Arabic-script and English names, Dur_id 0, and overtime,
    ''' holiday and late flags off. It then calls itself to confirm the row is found.
    ''' </summary>
    Public Sub FindEmployee(ByVal BadgeID As String)
        Dim NameA As String = "موظف جديد"
        Dim NameE As String = "New Employee"
        Dim TEMPS() As DataRow = Nothing
        Dim TheDataRow As DataRow
        If LocateDatatable(DsEmp, "(Badge=" & BadgeID & ")", TEMPS) Then
            Exit Sub
        End If
        Dim SqlStr As String = "Insert Into [Employees](Emp_id,Firm_id,Name_a,Name_e,Badge,Dur_id,UseOverTime,UseHoliday,FixLate) Values( "
        TheDataRow = DsEmp.NewRow
        TheDataRow("Emp_id") = GetNextID("Employees", "Emp_id", "")
        SqlStr = SqlStr & AsStringSQL(TheDataRow("Emp_id"))
        TheDataRow("Firm_id") = DLookup("Firms", "Firm_id", "Firm_id<>0")
        SqlStr = SqlStr & "," & AsStringSQL(TheDataRow("Firm_id"))
        TheDataRow("Name_a") = NameA
        SqlStr = SqlStr & "," & AsStringSQL(NameA)
        TheDataRow("Name_e") = NameE
        SqlStr = SqlStr & "," & AsStringSQL(NameE)
        TheDataRow("Badge") = BadgeID
        SqlStr = SqlStr & "," & AsStringSQL(BadgeID)
        TheDataRow("Dur_id") = 0
        SqlStr = SqlStr & ",0"

        TheDataRow("UseOverTime") = False
        SqlStr = SqlStr & ",0"
        TheDataRow("UseHoliday") = False
        SqlStr = SqlStr & ",0"

        TheDataRow("FixLate") = False
        SqlStr = SqlStr & ",0)"
        ' The database insert runs before the cached row is added. If Rows.Add throws, the error
        ' is logged and the recursive check is skipped, leaving the database row without a cached
        ' copy.
        AdapterOperation(DBConn, SqlStr, "Insert")
        Try
            DsEmp.Rows.Add(TheDataRow)
            ' After a successful add, the recursive call finds the row and exits at once, so the
            ' recursion goes only one level deep.
            FindEmployee(BadgeID)
        Catch ex As Exception
            AddToLog(ex.Message, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the employee's cached DSEmp_Trans rows hold a check-in at exactly ATime.
    ''' While scanning, a checked-out row whose Time_out is later than ATime is rewritten to end at
    ''' ATime, in the cache and by SQL, and the displaced Time_out is handed back in ATime. For
    ''' example, with stored out 1020 and punch 900, the row ends at 900 and ATime becomes 1020.
    ''' </summary>
    Public Function CheckInExists(ByVal EmpID As Double, ByRef ATime As Integer) As Boolean
        Dim TheRows() As DataRow = Nothing
        Dim DR As DataRow
        Dim TmpStr As String
        Dim CheckIn As Boolean
        Dim Temp As Integer
        ' An employee missing from DsEmp returns False without scanning.
        If Not LocateDatatable(DsEmp, "(Emp_id=" & CurrToStr(EmpID) & ")", TheRows) Then Return False
        For Each DR In DSEmp_Trans.Rows
            If DR("Emp_id") = EmpID Then
                TmpStr = ""
                CheckIn = (AsIntegerF(DR("Check_in")) = 1) And (ATime = AsIntegerF(DR("Time_in")))
                ' The scan stops at the first exact check-in match, so rows before it may already
                ' have been rewritten.
                If CheckIn Then Exit For
                If AsIntegerF(DR("Check_out")) = 1 Then
                    If ATime < AsIntegerF(DR("Time_out")) Then
                        Temp = DR("Time_out")
                        DR("Time_out") = ATime
                        TmpStr = " Update [Emp_Trans]  Set Time_out=" & AsstringF(ATime) & "  where( [Emp_id]=" & CurrToStr(EmpID) & "  ) and ([Trans_id]=" & AsstringF(DR("Trans_id")) & ") and ([Trans_date]=" & AsstringF(DR("Trans_date")) & " )"
                        AdapterOperation(DBConn, TmpStr, "Update")
                        ATime = Temp
                    End If
                End If

            End If
        Next
        Return CheckIn
    End Function
    ''' <summary>
    ''' Same scan as CheckInExists, except the duplicate test is a checked-out row with Time_out
    ''' equal to ATime. A checked-out row ending later than ATime is shortened to ATime, and the old
    ''' end is returned through ATime.
    ''' </summary>
    Public Function CheckOutExists(ByVal EmpID As Double, ByRef ATime As Integer) As Boolean
        Dim TheRows() As DataRow = Nothing
        Dim DR As DataRow
        Dim TmpStr As String
        Dim CheckOut As Boolean
        Dim Temp As Integer
        If Not LocateDatatable(DsEmp, "(Emp_id=" & CurrToStr(EmpID) & ")", TheRows) Then Return False
        For Each DR In DSEmp_Trans.Rows
            If DR("Emp_id") = EmpID Then
                TmpStr = ""
                CheckOut = DR("Check_out") And (ATime = DR("Time_out"))
                If CheckOut Then Exit For
                If DR("Check_out") Then
                    If ATime < DR("Time_out") Then
                        Temp = AsIntegerF(DR("Time_out"))
                        DR("Time_out") = ATime
                        TmpStr = " Update [Emp_Trans]  Set Time_out=" & Asstring(ATime) & "  where( [Emp_id]=" & CurrToStr(EmpID) & "  ) and ([Trans_id]=" & AsstringF(DR("Trans_id")) & ") and ([Trans_date]=" & AsstringF(DR("Trans_date")) & " )"
                        AdapterOperation(DBConn, TmpStr, "Update")
                        ATime = Temp
                    End If
                End If
            End If
        Next
        Return CheckOut
    End Function
    ''' <summary>
    ''' Computes the automatic check-out time for a check-in at TimeIn: the end of the period TimeIn
    ''' falls in, judged by period ends only. Returns 0 when the duty has no Times_b row for that
    ''' weekday.
    ''' </summary>
    Public Function DoCheckOut(ByVal ADate As Date, ByVal Dur_ID As Integer, ByVal TimeIn As Integer) As Integer
        Dim Day As Integer
        Dim Times() As DataRow = Nothing
        DoCheckOut = 0
        Day = nDay_of_Week(DateToInt(ADate))
        If Not LocateDatatable(QTimes_b, "(Dur_id=" & Asstring(Dur_ID) & ")and (Day_id=" & Asstring(Day) & ")", Times) Then Exit Function
        Dim TmpTime As Integer
        Dim dr As DataRow
        dr = Times(0)
        TmpTime = AsIntegerF(dr("nEnd_1"))
        ' Starts from nEnd_1 and moves to a later end only when TimeIn lies between two
        ' consecutive ends. For example, with ends 720 and 1020, TimeIn 480 gives 720 and TimeIn
        ' 800 gives 1020.
        If TimeIn >= AsIntegerF(dr("nEnd_1")) And TimeIn <= AsIntegerF(dr("nEnd_2")) Then TmpTime = IIf(dr("nEnd_2") Is Nothing, 0, dr("nEnd_2")) Else If TimeIn >= AsIntegerF(dr("nEnd_2")) And TimeIn <= AsIntegerF(dr("nEnd_3")) Then TmpTime = AsIntegerF(dr("nEnd_3")) Else If TimeIn >= AsIntegerF(dr("nEnd_3")) And TimeIn <= AsIntegerF(dr("nEnd_4")) Then TmpTime = AsIntegerF(dr("nEnd_4"))
        Return TmpTime
    End Function
    ''' <summary>
    ''' Finds the employee's first cached DSEmp_Trans row whose check_out is false and returns it in
    ''' dR. dR first receives the Employees row and keeps it when no open row exists and False is
    ''' returned; callers use dR only on True.
    ''' </summary>
    Public Function FindForCheckOut(ByVal EmpID As Double, ByRef dR As Data.DataRow) As Boolean
        Dim DR1 As DataRow
        If Not LocateDatatableRow(DsEmp, "(Emp_id=" & CurrToStr(EmpID) & ")", dR) Then Return False
        FindForCheckOut = False
        For Each DR1 In DSEmp_Trans.Rows
            If AsFloat_(DR1("Emp_id")) = EmpID Then
                FindForCheckOut = Not AsBooleanF(DR1("check_out"))
                If FindForCheckOut Then
                    dR = DR1 : Exit For
                End If
            End If
        Next
        Return FindForCheckOut
    End Function
    ''' <summary>
    ''' Picks or creates the Emp_Trans row that an unassigned punch should fill when begin/end
    ''' shifts are off. True hands back trrow to be filled. False means the punch was absorbed: a
    ''' duplicate, within TimeGap of an existing time, or used to rewrite an existing row here.
    ''' </summary>
    Public Function FindTrans(ByVal EmpID As Double, ByRef ADate As Integer, ByRef ATime As Integer, ByVal Dur_ID As Integer, ByRef trrow As DataRow) As Boolean
        Dim DaysB As TTimes_B
        Dim TheTrans() As DataRow = Nothing
        Dim OKToStoreTransAfterCheckOut As Boolean
        Dim PrevDay As Integer
        Dim tmpdate As Date
        Dim Exist As Boolean
        Dim DR As DataRow
        Dim TransID As Integer
        Dim AMsg As String = "FindTrans"
        Exist = LocateDatatable(DSEmp_Trans, "(Emp_id=" & CurrToStr(EmpID) & ")and (Trans_Date=" & Asstring(ADate) & ")", TheTrans)
        ' trrow may be set here even when the function later returns False; callers read it only
        ' on True.
        If Exist Then trrow = TheTrans(0)
        LocateTimes_b(EmpID, ADate, Dur_ID, DaysB)
        OKToStoreTransAfterCheckOut = DaysB.OpenShift
        ' A punch at or before Next_Day_nEnd belongs to the previous day. ADate is ByRef, so the
        ' caller's date moves back as well, and the cache is reloaded for that employee and date.
        If ATime <= DaysB.Next_Day_nEnd Then
            tmpdate = IntToDate(ADate)
            tmpdate = IncDay(tmpdate, -1)
            PrevDay = DateToInt(tmpdate)
            ADate = PrevDay
            ResetEmpTransDataset(0, " (Emp_id=" & CurrToStr(EmpID) & ") And (Trans_Date=" & IntToStr(ADate) & ")")
            Exist = LocateDatatable(DSEmp_Trans, "(Emp_id=" & CurrToStr(EmpID) & ")and (Trans_Date=" & Asstring(ADate) & ")", TheTrans)
            If Exist Then trrow = TheTrans(0)
        End If
        ' When there is no row yet, a first row with Trans_id 1 and cleared flags is added, saved
        ' through TransAdapter, and located again so trrow is the saved row.
        If Not Exist Then
            DR = DSEmp_Trans.NewRow
            DR("Emp_id") = EmpID
            DR("Trans_date") = ADate
            DR("Trans_id") = 1
            DR("Check_in") = False
            DR("Check_out") = False
            DR("Posted") = False
            DR("Time_in") = 0
            DR("Time_out") = 0
            DR("OverLap") = False
            DR("ManualEdit") = False
            DR("in_deviceId") = 0
            DR("out_deviceId") = 0
            DR("Photo_in") = ""
            DR("Photo_out") = ""

            DR("Dur_id") = DLookup("Employees", "Dur_id", "Emp_id=" & CurrToStr(EmpID))
            DSEmp_Trans.Rows.Add(DR)
            TransAdapter.Update(DSEmp_Trans)
            TransID = 1
            Exist = LocateDatatable(DSEmp_Trans, "(Emp_id=" & CurrToStr(EmpID) & ")and (Trans_Date=" & Asstring(ADate) & ")and (Trans_ID=" & IntToStr(TransID) & ")", TheTrans)
            If Exist Then trrow = TheTrans(0)
            FindTrans = True
            Exit Function
        End If
        ' MaxTransID comes from the database through DMax and only matters for open shifts below.
        Dim MaxTransID As Integer = DMax("Emp_Trans", "Trans_id", "(Emp_id=" & CurrToStr(EmpID) & ") And (Trans_Date=" & Asstring(ADate) & ")")
        For Each DR In DSEmp_Trans.Rows
            If DR("Emp_id") = EmpID Then
                ' The rules apply per row in this order, and the first that fires ends the call.
                ' An exact match with Time_in or Time_out returns False.
                If ATime = AsIntegerF(DR("Time_in")) Or ATime = AsIntegerF(DR("Time_out")) Then
                    FindTrans = False
                    Exit Function
                End If
                If AsIntegerF(DR("Check_in")) = 1 Then
                    ' A punch within TimeGap of a check-in is a repeat and is dropped; for
                    ' example, TimeGap 5, in 480, punch 483.
                    If Math.Abs(ATime - AsIntegerF(DR("Time_in"))) <= SetupOptions.TimeGap Then
                        FindTrans = False
                        Exit Function
                    End If
                End If
                ' For employees with IgnorTransInShift, a punch before the check-in becomes the
                ' new check-in and the old check-in becomes the check-out. A punch after the
                ' check-out becomes the new check-out, with the old out returned in ATime. A punch
                ' near the check-out is dropped.
                If (AsIntegerF(DR("Check_in")) = 1) And DLookup("Employees", "IgnorTransInShift", "Emp_Id=" & CurrToStr(EmpID)) Then
                    If ATime < AsIntegerF(DR("Time_in")) Then
                        TransID = AsIntegerF(DR("Time_in"))
                        DR("Time_in") = ATime 'يتم استبدال الوقت الاولى  كجديد لل check_in
                        DR("Time_out") = TransID
                        DR("Check_out") = True
                        TransAdapter.Update(DSEmp_Trans)
                        FindTrans = False
                        Exit Function
                    ElseIf ATime > AsIntegerF(DR("Time_out")) Then
                        TransID = AsIntegerF(DR("Time_out"))
                        DR("Time_out") = ATime
                        DR("Check_out") = True
                        ATime = TransID
                        TransAdapter.Update(DSEmp_Trans)
                        FindTrans = False
                        Exit Function
                    ElseIf Math.Abs(ATime - AsIntegerF(DR("Time_out"))) <= SetupData.TimeGap Then
                        FindTrans = False
                        Exit Function
                    End If
                End If
                ' For checked-out rows with IgnorTransInShift outside open shifts, an earlier
                ' punch replaces Time_out and the old value returns in ATime. For open shifts both
                ' branches are empty, so the punch falls through to the TimeGap check.
                If (AsIntegerF(DR("Check_out")) = 1) And DLookup("Employees", "IgnorTransInShift", "Emp_Id=" & CurrToStr(EmpID)) Then
                    If ATime < AsIntegerF(DR("Time_out")) Then
                        If OKToStoreTransAfterCheckOut And AsIntegerF(DR("Trans_Id")) < MaxTransID Then
                        ElseIf OKToStoreTransAfterCheckOut And AsIntegerF(DR("Trans_Id")) = MaxTransID Then
                        ElseIf Not OKToStoreTransAfterCheckOut Then
                            TransID = AsIntegerF(DR("Time_out"))
                            DR("Time_out") = ATime
                            DR("Check_out") = True
                            ATime = TransID
                            TransAdapter.Update(DSEmp_Trans)
                            FindTrans = False
                            Exit Function
                        End If
                    End If
                    If Math.Abs(ATime - AsIntegerF(DR("Time_out"))) <= SetupOptions.TimeGap Then
                        FindTrans = False
                        Exit Function
                    End If
                End If
                ' The first row still missing a check-in or a check-out is the one to fill; Exist
                ' is True at this point.
                If (AsIntegerF(DR("Check_in")) <> 1) Or (AsIntegerF(DR("Check_out")) <> 1) Then
                    trrow = DR
                    Return Exist
                End If
            End If
        Next

        ' Every row is complete, so a new row is added with the next Trans_id for the employee and
        ' date, saved, and returned in trrow.
        DR = DSEmp_Trans.NewRow
        DR("Emp_id") = EmpID
        DR("Trans_date") = ADate
        DR("Trans_id") = GetNextID("Emp_Trans", "Trans_id", "(Emp_id=" & CurrToStr(EmpID) & ") And (Trans_Date=" & Asstring(ADate) & ")")
        DR("Check_in") = False
        DR("Check_out") = False
        DR("Dur_id") = AsIntegerF(DLookup("Employees", "Dur_id", "Emp_id=" & CurrToStr(EmpID)))
        DSEmp_Trans.Rows.Add(DR)
        TransAdapter.Update(DSEmp_Trans)
        TransID = DR("Trans_id")
        Exist = LocateDatatable(DSEmp_Trans, "(Emp_id=" & CurrToStr(EmpID) & ")and (Trans_Date=" & Asstring(ADate) & ")and (Trans_ID=" & IntToStr(TransID) & ")", TheTrans)
        If Exist Then trrow = TheTrans(0)
        Return True
    End Function
    Public Function TotalLines(ByVal Filename As String) As Integer
        TotalLines = FileTotalLines(Filename)
    End Function
    ''' <summary>
    ''' Fills Time_b from the Times_b row for DurID and the weekday of ADate. Returns False and
    ''' leaves Time_b untouched when there is no such row.
    ''' </summary>
    Public Function LocateTimes_b(ByVal Emp_Id As Double, ByVal ADate As Integer, ByVal DurID As Integer, ByRef Time_b As TTimes_B) As Boolean
        Dim Day As Integer
        Dim TimesArr() As DataRow = Nothing
        Dim Exist As Boolean
        Dim dr As DataRow
        Day = nDay_of_Week(ADate)
        Exist = LocateDatatable(QTimes_b, "(Dur_id=" & Asstring(DurID) & ")and (Day_id=" & Asstring(Day) & ")", TimesArr)
        If Not Exist Then
            Return False
        End If
        dr = TimesArr(0)
        ' Shift_Type 2 in Times_a marks the duty as an open shift.
        Time_b.OpenShift = DLookup("Times_a", "Shift_Type", "Dur_id=" & IntToStr(DurID)) = 2
        Time_b.nStart_1 = IIf(AsIntegerF(dr("nStart_1")) = 0, 0, AsIntegerF(dr("nStart_1")))
        ' A zero window bound falls back to the nominal time: nStart_1 480 with BeginIn_1 0 gives
        ' BeginIn_1 480, while a BeginIn_1 of 420 is kept. Nominal times and the Late/Early values
        ' are copied as they are.
        Time_b.BeginIn_1 = IIf(AsIntegerF(dr("BeginIn_1")) = 0, Time_b.nStart_1, AsIntegerF(dr("BeginIn_1")))
        Time_b.EndIn_1 = IIf(AsIntegerF(dr("EndIn_1")) = 0, Time_b.nStart_1, AsIntegerF(dr("EndIn_1")))
        Time_b.nEnd_1 = IIf(AsIntegerF(dr("nEnd_1")) = 0, 0, AsIntegerF(dr("nEnd_1")))
        Time_b.BeginOut_1 = IIf(AsIntegerF(dr("BeginOut_1")) = 0, Time_b.nEnd_1, AsIntegerF(dr("BeginOut_1")))
        Time_b.EndOut_1 = IIf(AsIntegerF(dr("EndOut_1")) = 0, Time_b.nEnd_1, AsIntegerF(dr("EndOut_1")))
        Time_b.Late_1 = IIf(AsIntegerF(dr("Late_1")) = 0, 0, AsIntegerF(dr("Late_1")))
        Time_b.Early_1 = IIf(AsIntegerF(dr("Early_1")) = 0, 0, AsIntegerF(dr("Early_1")))
        Time_b.nStart_2 = IIf(AsIntegerF(dr("nStart_2")) = 0, 0, AsIntegerF(dr("nStart_2")))
        Time_b.BeginIn_2 = IIf(AsIntegerF(dr("BeginIn_2")) = 0, Time_b.nStart_2, AsIntegerF(dr("BeginIn_2")))
        Time_b.EndIn_2 = IIf(AsIntegerF(dr("EndIn_2")) = 0, Time_b.nStart_2, AsIntegerF(dr("EndIn_2")))
        Time_b.nEnd_2 = IIf(AsIntegerF(dr("nEnd_2")) = 0, 0, AsIntegerF(dr("nEnd_2")))
        Time_b.BeginOut_2 = IIf(AsIntegerF(dr("BeginOut_2")) = 0, Time_b.nEnd_2, AsIntegerF(dr("BeginOut_2")))
        Time_b.EndOut_2 = IIf(AsIntegerF(dr("EndOut_2")) = 0, Time_b.nEnd_2, AsIntegerF(dr("EndOut_2")))
        Time_b.Late_2 = IIf(AsIntegerF(dr("Late_2")) = 0, 0, AsIntegerF(dr("Late_2")))
        Time_b.Early_2 = IIf(AsIntegerF(dr("Early_2")) = 0, 0, AsIntegerF(dr("Early_2")))
        Time_b.nStart_3 = IIf(AsIntegerF(dr("nStart_3")) = 0, 0, AsIntegerF(dr("nStart_3")))
        Time_b.BeginIn_3 = IIf(AsIntegerF(dr("BeginIn_3")) = 0, Time_b.nStart_3, AsIntegerF(dr("BeginIn_3")))
        Time_b.EndIn_3 = IIf(AsIntegerF(dr("EndIn_3")) = 0, Time_b.nStart_3, AsIntegerF(dr("EndIn_3")))
        Time_b.nEnd_3 = IIf(AsIntegerF(dr("nEnd_3")) = 0, 0, AsIntegerF(dr("nEnd_3")))
        Time_b.BeginOut_3 = IIf(AsIntegerF(dr("BeginOut_3")) = 0, Time_b.nEnd_3, AsIntegerF(dr("BeginOut_3")))
        Time_b.EndOut_3 = IIf(AsIntegerF(dr("EndOut_3")) = 0, Time_b.nEnd_3, AsIntegerF(dr("EndOut_3")))
        Time_b.Late_3 = IIf(AsIntegerF(dr("Late_3")) = 0, 0, AsIntegerF(dr("Late_3")))
        Time_b.Early_3 = IIf(AsIntegerF(dr("Early_3")) = 0, 0, AsIntegerF(dr("Early_3")))
        Time_b.nStart_4 = IIf(AsIntegerF(dr("nStart_4")) = 0, 0, AsIntegerF(dr("nStart_4")))
        Time_b.BeginIn_4 = IIf(AsIntegerF(dr("BeginIn_4")) = 0, Time_b.nStart_4, AsIntegerF(dr("BeginIn_4")))
        Time_b.EndIn_4 = IIf(AsIntegerF(dr("EndIn_4")) = 0, Time_b.nStart_4, AsIntegerF(dr("EndIn_4")))
        Time_b.nEnd_4 = IIf(AsIntegerF(dr("nEnd_4")) = 0, 0, AsIntegerF(dr("nEnd_4")))
        Time_b.BeginOut_4 = IIf(AsIntegerF(dr("BeginOut_4")) = 0, Time_b.nEnd_4, AsIntegerF(dr("BeginOut_4")))
        Time_b.EndOut_4 = IIf(AsIntegerF(dr("EndOut_4")) = 0, Time_b.nEnd_4, AsIntegerF(dr("EndOut_4")))
        Time_b.Late_4 = IIf(AsIntegerF(dr("Late_4")) = 0, 0, AsIntegerF(dr("Late_4")))
        Time_b.Early_4 = IIf(AsIntegerF(dr("Early_4")) = 0, 0, AsIntegerF(dr("Early_4")))
        Time_b.Next_Day_nEnd = AsIntegerF(dr("Next_Day_nEnd"))
        Time_b.Dur_ID = DurID
        Time_b.Day_id = Day
        Time_b.Is_Vac = AsBooleanF(dr("Is_Vac"))
        Time_b.IS_OverLap = AsBooleanF(dr("IS_OverLap"))
        ' An overlapping day without its own Next_Day_nEnd takes the value from the row whose
        ' Day_id is one lower, the week's last day for its first.
        If Time_b.IS_OverLap And Time_b.Next_Day_nEnd = 0 Then
            If LocateDatatable(QTimes_b, "(Dur_id=" & Asstring(DurID) & ")and (Day_id=" & Asstring(If(Day = 1, 7, Day - 1)) & ")", TimesArr) Then
                dr = TimesArr(0)
                Time_b.Next_Day_nEnd = AsIntegerF(dr("Next_Day_nEnd"))
            End If
            LocateDatatable(QTimes_b, "(Dur_id=" & Asstring(DurID) & ")and (Day_id=" & Asstring(Day) & ")", TimesArr)
            dr = TimesArr(0)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Row lookup used with UseBeginEndShifts, where FindShiftNum's shift number serves as
    ''' Trans_id. ADate is ByVal, so a move back one day is not passed to the caller. A new row is
    ''' added to DSEmp_Trans and saved at once, so the caller's SQL update finds it.
    ''' </summary>
    Public Function FindTransX(ByVal EmpID As Double, ByVal ADate As Integer, ByRef ATime As Integer, ByVal Dur_Id As Integer, ByRef drrow As System.Data.DataRow) As Boolean

        Dim TheTrans() As DataRow = Nothing
        Dim PrevDay As Integer
        Dim tmpdate As Date
        Dim Exist As Boolean
        Dim DR As DataRow
        Dim Times_Rec As TTimes_B
        LocateTimes_b(EmpID, ADate, Dur_Id, Times_Rec)
        ' A time at or before Next_Day_nEnd is filed under the previous day, as in FindTrans.
        If ATime <= Times_Rec.Next_Day_nEnd Then
            tmpdate = IntToDate(ADate)
            tmpdate = IncDay(tmpdate, -1)
            PrevDay = DateToInt(tmpdate)
            ADate = PrevDay
            Exist = LocateDatatable(DSEmp_Trans, "(Emp_id=" & CurrToStr(EmpID) & ")and (Trans_Date=" & Asstring(ADate) & ")", TheTrans)
            If Exist Then drrow = TheTrans(0)
        End If
        Dim Shift_Num As Integer
        ' The shift number chosen by the time windows becomes the Trans_id. A time outside every
        ' window returns False, and the punch is left unassigned.
        Shift_Num = FindShiftNum(EmpID, ADate, ATime, Dur_Id)
        If Shift_Num = 0 Then Return False
        ' The lookup matches Emp_id and shift number only; the date is fixed by DSEmp_Trans
        ' holding the rows ConvertTransaction loaded for one date.
        Exist = LocateDatatable(DSEmp_Trans, "(Emp_id=" & CurrToStr(EmpID) & ")and (Trans_id=" & Asstring(Shift_Num) & ")", TheTrans)
        If Exist Then drrow = TheTrans(0)
        If Not Exist Then
            DR = DSEmp_Trans.NewRow
            DR("Emp_id") = EmpID
            DR("Trans_date") = ADate
            DR("Trans_id") = Shift_Num
            DR("Check_in") = False
            DR("Check_out") = False
            DR("Posted") = False
            DR("Time_in") = 0
            DR("Time_out") = 0
            DR("OverLap") = False
            DR("ManualEdit") = False
            DR("in_deviceId") = 0
            DR("out_deviceId") = 0
            DR("Photo_in") = ""
            DR("Photo_out") = ""
            DR("Dur_id") = DLookup("Employees", "Dur_id", "Emp_id=" & CurrToStr(EmpID))
            DSEmp_Trans.Rows.Add(DR)
            TransAdapter.Update(DSEmp_Trans)
            drrow = DR
            Return True
        Else
            Return Exist
        End If
    End Function
    ''' <summary>
    ''' Returns the first period, 1 to 4, whose window from BeginIn_n to EndOut_n contains ATime,
    ''' bounds included, or 0 if none does. A window with BeginIn after EndOut wraps midnight: when
    ''' periods 1 and 2 do not match, BeginIn_3 1260 with EndOut_3 420 matches 1350 and 300 but not
    ''' 600.
    ''' </summary>
    Public Function FindShiftNum(ByVal EmpID As Double, ByVal ADate As Integer, ByVal ATime As Integer, ByVal Dur_id As Integer) As Integer
        Dim Day As Integer
        Dim Times() As DataRow
        Dim Exist As Boolean
        FindShiftNum = 0
        Day = nDay_of_Week(ADate)
        Times = Nothing
        Exist = LocateDatatable(QTimes_b, "(Dur_id=" & Asstring(Dur_id) & ")and (Day_id=" & Asstring(Day) & ")", Times)
        If Exist Then
            ' Each period is tried first as a wrapping window, then as a plain one, before moving
            ' on to the next period.
            If (AsIntegerF(Times(0)("BeginIn_1")) > AsIntegerF(Times(0)("EndOut_1"))) And (ATime <= AsIntegerF(Times(0)("EndOut_1")) Or ATime >= AsIntegerF(Times(0)("BeginIn_1"))) Then
                FindShiftNum = 1
            Else
                If ATime >= AsIntegerF(Times(0)("BeginIn_1")) And ATime <= AsIntegerF(Times(0)("EndOut_1")) Then
                    FindShiftNum = 1
                Else
                    If (AsIntegerF(Times(0)("BeginIn_2")) > AsIntegerF(Times(0)("EndOut_2"))) And (ATime <= AsIntegerF(Times(0)("EndOut_2")) Or ATime >= AsIntegerF(Times(0)("BeginIn_2"))) Then
                        FindShiftNum = 2
                    Else
                        If ATime >= AsIntegerF(Times(0)("BeginIn_2")) And ATime <= AsIntegerF(Times(0)("EndOut_2")) Then
                            FindShiftNum = 2
                        Else
                            If (AsIntegerF(Times(0)("BeginIn_3")) > AsIntegerF(Times(0)("EndOut_3"))) And (ATime <= AsIntegerF(Times(0)("EndOut_3")) Or ATime >= AsIntegerF(Times(0)("BeginIn_3"))) Then
                                FindShiftNum = 3
                            Else
                                If ATime >= AsIntegerF(Times(0)("BeginIn_3")) And ATime <= AsIntegerF(Times(0)("EndOut_3")) Then
                                    FindShiftNum = 3
                                Else
                                    If (AsIntegerF(Times(0)("BeginIn_4")) > AsIntegerF(Times(0)("EndOut_4"))) And (ATime <= AsIntegerF(Times(0)("EndOut_4")) Or ATime >= AsIntegerF(Times(0)("BeginIn_4"))) Then
                                        FindShiftNum = 4
                                    Else
                                        If ATime >= AsIntegerF(Times(0)("BeginIn_4")) And ATime <= AsIntegerF(Times(0)("EndOut_4")) Then
                                            FindShiftNum = 4
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' True when ATime lies strictly inside any period's check-in window, BeginIn_n to EndIn_n. The
    ''' bounds themselves do not count: a window of 420 to 540 accepts 480 but not 420.
    ''' </summary>
    Public Function ISCheckIN(ByVal EmpID As Double, ByVal ADate As Integer, ByVal ATime As Integer, ByVal dur_Id As Integer) As Boolean
        Dim Day As Integer
        Dim Times() As DataRow
        Dim Exist As Boolean
        ISCheckIN = False
        Times = Nothing
        Day = nDay_of_Week(ADate)
        Exist = LocateDatatable(QTimes_b, "(Dur_id=" & Asstring(dur_Id) & ")and (Day_id=" & Asstring(Day) & ")", Times)

        If Exist Then
            If ((ATime > AsIntegerF(Times(0)("BeginIn_1"))) And (ATime < AsIntegerF(Times(0)("EndIn_1")))) Or
                    ((ATime > AsIntegerF(Times(0)("BeginIn_2"))) And (ATime < AsIntegerF(Times(0)("EndIn_2")))) Or
                    ((ATime > AsIntegerF(Times(0)("BeginIn_3"))) And (ATime < AsIntegerF(Times(0)("EndIn_3")))) Or
                    ((ATime > AsIntegerF(Times(0)("BeginIn_4"))) And (ATime < AsIntegerF(Times(0)("EndIn_4")))) Then
                ISCheckIN = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Same test against the check-out windows BeginOut_n to EndOut_n, with the bounds excluded.
    ''' </summary>
    Public Function ISCheckOUT(ByVal EmpID As Double, ByVal ADate As Integer, ByVal ATime As Integer, ByVal Dur_id As Integer) As Boolean
        Dim Day As Integer
        Dim Times() As DataRow
        Dim Exist As Boolean
        ISCheckOUT = False
        Day = nDay_of_Week(ADate)
        Times = Nothing
        Exist = LocateDatatable(QTimes_b, "(Dur_id=" & Asstring(Dur_id) & ")and (Day_id=" & Asstring(Day) & ")", Times)
        If Exist Then
            If ((ATime > AsIntegerF(Times(0)("BeginOut_1"))) And (ATime < AsIntegerF(Times(0)("EndOut_1")))) Or
                  ((ATime > AsIntegerF(Times(0)("BeginOut_2"))) And (ATime < AsIntegerF(Times(0)("EndOut_2")))) Or
                  ((ATime > AsIntegerF(Times(0)("BeginOut_3"))) And (ATime < AsIntegerF(Times(0)("EndOut_3")))) Or
                  ((ATime > AsIntegerF(Times(0)("BeginOut_4"))) And (ATime < AsIntegerF(Times(0)("EndOut_4")))) Then
                ISCheckOUT = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Records one raw punch in Emp_ACTrans with the next Trans_id for the employee and date.
    ''' ConvertTransaction passes Check_in True for an in, Check_out True for an out, and both False
    ''' for a punch it did not assign.
    ''' </summary>
    Public Sub SaveEmpAcTrans(ByVal Emp_Id As Double, ByVal Trans_Date As Integer, ByVal TransTime As Integer, ByVal Check_in As Boolean, ByVal Check_out As Boolean, ByVal Photo_ As String, ByVal deviceId As Integer, ByVal Dur_Id As Integer)
        Dim strsql As String
        strsql = "Insert into [Emp_ACTrans](Emp_id,Trans_date,Trans_id,TransTime,Check_out,Check_in,Photo_,deviceId,Dur_id) Values  ( "
        strsql = strsql & AsStringSQL(Emp_Id)
        strsql = strsql & "," & AsStringSQL(Trans_Date)
        ' GetNextID is queried for each insert, so consecutive calls for the same employee and
        ' date get increasing ids as long as each insert lands before the next call.
        strsql = strsql & "," & AsStringSQL(GetNextID("Emp_ACTrans", "Trans_id", "(Emp_id=" & CurrToStr(Emp_Id) & ") And (Trans_Date=" & Asstring(Trans_Date) & ")"))
        strsql = strsql & "," & AsStringSQL(TransTime)
        strsql = strsql & "," & AsStringSQL(Check_out)
        strsql = strsql & "," & AsStringSQL(Check_in)
        strsql = strsql & "," & AsStringSQL(Photo_)
        strsql = strsql & "," & AsStringSQL(deviceId)
        strsql = strsql & "," & AsStringSQL(Dur_Id)
        strsql = strsql & ")"
        AdapterOperation(DBConn, strsql, "Insert")
    End Sub
    ''' <summary>
    ''' True when any Emp_Trans row of the employee on trDate has Time_in or Time_out within TimeGap
    ''' of ATime, counted in the database. For example, TimeGap 3 with ATime 500 matches a Time_in
    ''' of 498. A row with Time_out 0 also matches any ATime up to TimeGap.
    ''' </summary>
    Public Function IgnoreTimeGapCheck(ByVal ATime As Integer, ByVal trDate As Integer, ByVal Emp_Id As Double) As Boolean
        Dim CrStr As String
        CrStr = " ((abs( Time_in -" & IntToStr(ATime) & ")<=" & IntToStr(SetupData.TimeGap) & ") " &
                "or   (abs( Time_out-" & IntToStr(ATime) & ")<=" & IntToStr(SetupData.TimeGap) & ")) and ( trans_date =" & IntToStr(trDate) & ")" &
                "and(Emp_Id=" & CurrToStr(Emp_Id) & ")"
        IgnoreTimeGapCheck = (AsIntegerF(DCount("Emp_Trans", CrStr)) > 0)
    End Function
    ''' <summary>
    ''' Builds the same criteria as IgnoreTimeGapCheck and so returns the same answer.
    ''' </summary>
    Public Function IgnoreTimeWithinShiftCheck(ByVal ATime As Integer, ByVal trDate As Integer, ByVal Emp_Id As Double) As Boolean
        Dim CrStr As String
        CrStr = " ((abs( Time_in -" & IntToStr(ATime) & ")<=" & IntToStr(SetupData.TimeGap) & ") " &
                "or   (abs( Time_out-" & IntToStr(ATime) & ")<=" & IntToStr(SetupData.TimeGap) & ")) and ( trans_date =" & IntToStr(trDate) & ")" &
                "and(Emp_Id=" & CurrToStr(Emp_Id) & ")"
        IgnoreTimeWithinShiftCheck = (AsIntegerF(DCount("Emp_Trans", CrStr)) > 0)
    End Function
    ''' <summary>
    ''' Replaces DSEmp_Trans with the Emp_Trans rows of one date, or of the WHERE text in Cri,
    ''' ordered by Emp_id and Trans_id. Passing 0 without Cri loads only rows dated 0. Cri is placed
    ''' into the SQL exactly as given.
    ''' </summary>
    Public Sub ResetEmpTransDataset(ByVal Trans_date As Integer, Optional ByVal Cri As String = "")
        Dim AStr As String
        If Cri = "" Then
            AStr = " Select * From Emp_Trans Where  (Trans_date = " & AsstringF(Trans_date) & " ) Order By Emp_id, Trans_id "
        Else
            AStr = " Select * From Emp_Trans Where " & Cri & " Order By Emp_id, Trans_id "
        End If
        DSEmp_Trans = OpenRecordSet_(AStr, TransAdapter, DBConn, "EmpTrans").Tables(0)
    End Sub
    Public Sub ResetEmpDB()
        Dim AStr As String
        AStr = "Select * From [Employees] "
        DsEmp = OpenRecordSet_(AStr, EmpAdapter, DBConn, "Employees").Tables(0)
    End Sub
    ''' <summary>
    ''' Loads the whole Times_b table. Lookups then filter it in memory by Dur_id and Day_id and
    ''' take the first match.
    ''' </summary>
    Public Sub ResetTimes_b()
        Dim AStr As String
        AStr = "Select * From Times_b Order By Dur_id, Day_id"
        QTimes_b = OpenRecordSet_(AStr, QTimesadapter, DBConn, "QTimes_b").Tables(0)
    End Sub
    ''' <summary>
    ''' With True, reloads the employee, shift and transaction caches and clears the active file;
    ''' with False it does nothing.
    ''' </summary>
    Public Sub ResetControls(ByVal ResetCounters As Boolean)
        If ResetCounters = True Then
            ResetEmpDB()
            ResetTimes_b()
            ResetEmpTransDataset(0)
            ResetEmpACTransDataset(0)
            ActiveFile = "" : Opened = False
        End If
    End Sub
    ''' <summary>
    ''' Replaces DSEmp_ACTrans with the Emp_ACTrans rows of one date.
    ''' </summary>
    Public Sub ResetEmpACTransDataset(ByVal TransDate As Integer)
        Dim AStr As String
        AStr = " Select * From Emp_ACTrans Where (Trans_date = " & AsstringF(TransDate) & " ) Order By Emp_id, Trans_id "
        DSEmp_ACTrans = OpenRecordSet_(AStr, ActransAdapter, DBConn, "DSEmp_ACTrans").Tables(0)
    End Sub
    ''' <summary>
    ''' Handles employees with AutoCheckOut set. Every Emp_Trans row of theirs still lacking a
    ''' Time_out gets the DoCheckOut time for its Time_in and the duty id in effect on its date, and
    ''' is marked checked out and unposted. DSEmp_Trans is replaced by these rows, so callers reload
    ''' it afterwards, as ProcessAll does.
    ''' </summary>
    Public Sub FixPrevAutocheckoutErrors()
        Dim s1, s As String
        Dim TheDay, Dur_id As Integer
        Dim dr As DataRow
        Dim dR0() As DataRow = Nothing
        'Solve the error case(9)
        s1 = "  select * from  emp_trans " &
        "where ( Emp_Id in ( Select Emp_Id from [Employees]   where [Employees].[AutoCheckOut]<>0) ) " &
        "and  (Time_out=0)"
        s = "autochekout"
        DSEmp_Trans = OpenRecordset(s1)
        If DSEmp_Trans.Rows.Count = 0 Then Exit Sub
        dr = Nothing
        For Each dr In DSEmp_Trans.Rows
            ' Rows of employees missing from the cached DsEmp are skipped.
            If Not LocateDatatable(DsEmp, "(Emp_ID=" & Asstring(dr("Emp_Id")) & ")", dR0) Then GoTo 1000
            TheDay = AsIntegerF(dr("Trans_date"))
            ' The duty id is the Times_c assignment whose Start_Date to End_Date range covers the
            ' day. A zero result falls back to the employee's own Dur_id.
            Dur_id = AsIntegerF(DLookup("Times_c", "Dur_ID", "(Start_Date<=" & IntToStr(TheDay) &
                                        ")and(End_Date>=" & IntToStr(TheDay) & ")and(Emp_ID=" & currAsStrF(dr("Emp_id")) & ")"))
            If Dur_id = 0 Then Dur_id = DLookup("Employees", "Dur_id", "(Emp_id=" & currAsStrF(dr("Emp_id")) & ")")
            s1 = "update emp_trans set Time_out= "
            s1 = s1 & AsstringF(DoCheckOut(IntToDate(AsIntegerF(dr("Trans_date"))), Dur_id, AsIntegerF(dr("Time_in"))))
            s1 = s1 & ",Check_out=1,Posted=0,Dur_id="
            s1 = s1 & AsstringF(Dur_id)
            s1 = s1 & " where (Emp_id=" & CurrToStr(dr("Emp_Id")) & ")and (Trans_ID=" & AsstringF(dr("Trans_ID")) & ") "
            s1 = s1 & " and (Trans_date=" & AsstringF(dr("Trans_date")) & ")"
            AdapterOperation(DBConn, s1, "Update")
1000:
        Next
    End Sub
    ''' <summary>
    ''' Resizes orgin to leng+1 elements while keeping its leading records, by copying into a
    ''' temporary array and back. orgin must already hold at least leng+1 elements, so this only
    ''' shrinks or keeps the size; for example, 7 elements with leng 3 keep the first 4.
    ''' </summary>
    Public Sub RedimEmpTransRec(ByRef orgin() As TEmp_Trans_Rec, ByVal leng As Integer)
        Dim ArrDes(leng) As TEmp_Trans_Rec
        For i As Integer = 0 To ArrDes.Length - 1
            CopyEmp_Trans_Rec(orgin(i), ArrDes(i))
        Next
        ReDim orgin(leng)
        For i As Integer = 0 To ArrDes.Length - 1
            CopyEmp_Trans_Rec(ArrDes(i), orgin(i))
        Next
        ReDim ArrDes(0)
    End Sub
    ''' <summary>
    ''' Copies each field of orgin into dest one by one. The swaps in CorrectTransTimeOrder go
    ''' through it.
    ''' </summary>
    Public Sub CopyEmp_Trans_Rec(ByVal orgin As TEmp_Trans_Rec, ByRef dest As TEmp_Trans_Rec)
        dest.Emp_id = orgin.Emp_id
        dest.Badge = orgin.Badge
        dest.SerialAmano_id = orgin.SerialAmano_id
        dest.Emp_name = orgin.Emp_name
        dest.Trans_Date = orgin.Trans_Date
        dest.pDatetime = orgin.pDatetime
        dest.Trans_Time = orgin.Trans_Time
        dest.Trans_type = orgin.Trans_type
        dest.EmpPhoto = orgin.EmpPhoto
        dest.Clock_id = orgin.Clock_id

        dest.Firm_Id = orgin.Firm_Id
        dest.OverLap = orgin.OverLap
        dest.Permission = orgin.Permission

        dest.FirmName = orgin.FirmName
        dest.ClockName = orgin.ClockName

        dest.strTrans_Date = orgin.strTrans_Date
        dest.strTrans_Time = orgin.strTrans_Time
        dest.Edited = orgin.Edited
        dest.Device_Id = orgin.Device_Id
        dest.Dur_ID = orgin.Dur_ID
        dest.Rem_ = orgin.Rem_
    End Sub
    ''' <summary>
    ''' Rebuilds one employee's day. Every check-in and check-out time of the day's rows goes into
    ''' one list, which is sorted and de-duplicated. If anything changed, the day's rows are deleted
    ''' and re-inserted, with consecutive times paired as in and out. Times before Next_Day_nEnd are
    ''' shifted forward by OneDayMIns so after-midnight punches sort last, then shifted back and
    ''' marked OverLap when written.
    ''' </summary>
    Public Sub CorrectTransTimeOrder(ByVal EmpID As Double, ByVal ADate As Integer, ByVal AutoCheckOut As Boolean, ByVal Dur_ID As Integer)
        Dim dr As DataRow
        Dim TheTrans() As DataRow = Nothing
        Dim chin, chout, ovlp As Boolean
        Dim TimeArr() As TEmp_Trans_Rec = Nothing
        Dim TimeArrNew() As TEmp_Trans_Rec = Nothing
        Dim exist As Boolean
        Dim Times_b As TTimes_B
        Dim EmptySlots, Tmp2 As Integer
        Dim i, j, e As Integer
        Dim tmpEMP As New TEmp_Trans_Rec
        Dim SaveEmp As Boolean
        Dim strsql As String

        Dim s As String = ""
        TheTrans = Nothing
        ' The cache is narrowed to this employee and date; with no rows there is nothing to
        ' reorder.
        ResetEmpTransDataset(0, "(Emp_Id=" & CurrToStr(EmpID) & ")and (trans_date=" & IntToStr(ADate) & ")")
        If DSEmp_Trans.Rows.Count = 0 Then
            Exit Sub
        End If
        exist = LocateTimes_b(EmpID, ADate, Dur_ID, Times_b)
        ' Each row contributes at most two times, so 2n+1 slots suffice for n rows; unused slots
        ' keep Trans_Time 0.
        ReDim TimeArr(DSEmp_Trans.Rows.Count * 2)

        i = -1
        EmptySlots = -1
        dr = Nothing
        For Each dr In DSEmp_Trans.Rows
            chin = If(dr("check_in") Is Nothing, False, dr("check_in"))
            chout = If(dr("check_out") Is Nothing, False, AsBooleanF(dr("check_out")))
            ovlp = If(dr("OverLap") Is Nothing, False, AsBooleanF(dr("OverLap")))
            ' A row with Time_in above zero takes a slot, but its time is copied only when
            ' Check_in is set.
            If dr("Time_in") > 0 Then
                i = i + 1
                TimeArr(i).Emp_id = AscurrencyF(dr("Emp_ID"))
                TimeArr(i).Trans_Date = AsIntegerF(dr("Trans_Date"))
                TimeArr(i).OverLap = ovlp
                TimeArr(i).Permission = AsBooleanF(dr("Permission"))
                TimeArr(i).Edited = AsBooleanF(dr("ManualEdit"))
                TimeArr(i).Device_Id = AsIntegerF(dr("in_deviceId"))
                TimeArr(i).EmpPhoto = AsstringF(dr("Photo_in"))
                TimeArr(i).Dur_ID = AsIntegerF(dr("Dur_ID"))
                TimeArr(i).Rem_ = AsstringF(dr("Remarks"))
                If chin Then
                    TimeArr(i).Trans_Time = AsIntegerF(dr("Time_in"))
                    ' For example, with Next_Day_nEnd 360 and Time_in 120, the entry becomes 120 +
                    ' OneDayMIns and its OverLap flag is cleared.
                    If TimeArr(i).Trans_Time < Times_b.Next_Day_nEnd Then
                        TimeArr(i).Trans_Time = TimeArr(i).Trans_Time + OneDayMIns
                        TimeArr(i).OverLap = False
                    End If
                End If
            End If
            If chout = True And AsIntegerF(dr("Time_out")) > 0 Then

                ' With AutoCheckOut, a Time_out equal to a nominal period end is left out of the
                ' list; the insert loop recomputes such times through DoCheckOut.
                If (AsIntegerF(dr("Time_out")) = Times_b.nEnd_1 And AutoCheckOut) Or
                    (AsIntegerF(dr("Time_out")) = Times_b.nEnd_2 And AutoCheckOut) Or
                    (AsIntegerF(dr("Time_out")) = Times_b.nEnd_3 And AutoCheckOut) Or
                    (AsIntegerF(dr("Time_out")) = Times_b.nEnd_4 And AutoCheckOut) Then
                    Continue For
                End If

                i = i + 1
                TimeArr(i).Emp_id = AscurrencyF(dr("Emp_ID"))
                TimeArr(i).Trans_Date = AsIntegerF(dr("Trans_Date"))
                TimeArr(i).Trans_Time = AsIntegerF(dr("Time_out"))
                TimeArr(i).OverLap = ovlp
                TimeArr(i).Permission = AsBooleanF(dr("Permission"))
                TimeArr(i).Edited = AsBooleanF(dr("ManualEdit"))
                TimeArr(i).Device_Id = AsIntegerF(dr("out_deviceId"))
                TimeArr(i).EmpPhoto = AsstringF(dr("Photo_out"))
                TimeArr(i).Dur_ID = AsIntegerF(dr("Dur_ID"))
                TimeArr(i).Rem_ = AsstringF(dr("Remarks"))

                If TimeArr(i).Trans_Time < Times_b.Next_Day_nEnd Then
                    TimeArr(i).Trans_Time = TimeArr(i).Trans_Time + OneDayMIns
                    TimeArr(i).OverLap = False
                End If
            End If

        Next
        ' Zero entries are counted starting from -1, so the resize keeps exactly the non-zero
        ' count. For example, 3 rows give 7 slots; with 4 filled, EmptySlots is 2, and
        ' RedimEmpTransRec(7-2-2) keeps 4.
        EmptySlots = -1
        For j = 0 To (TimeArr.Length - 1)
            If TimeArr(j).Trans_Time = 0 Then
                EmptySlots = EmptySlots + 1
            End If
        Next j
        RedimEmpTransRec(TimeArr, TimeArr.Length - EmptySlots - 2)
        EmptySlots = -1
        SaveEmp = False
        ' Bubble sort in ascending time, except that an element marked OverLap is never swapped
        ' with its right neighbour. Any swap sets SaveEmp.
        If TimeArr.Length > 1 Then
            For j = TimeArr.Length - 1 To 0 Step -1
                For i = 1 To j Step 1
                    e = i - 1
                    If TimeArr(e).Trans_Time > TimeArr(i).Trans_Time And Not TimeArr(e).OverLap Then
                        ' Swap these records
                        SaveEmp = True
                        CopyEmp_Trans_Rec(TimeArr(e), tmpEMP)
                        CopyEmp_Trans_Rec(TimeArr(i), TimeArr(e))
                        CopyEmp_Trans_Rec(tmpEMP, TimeArr(i))
                    End If
                Next i
            Next j
            ' Now cut the orphan records
            j = 0
            ' Where two neighbours hold the same time, the first is kept and the second skipped;
            ' for example, 480, 480, 1020 gives 480, 1020.
            i = -1
            ReDim TimeArrNew(TimeArr.Length - 1)
            While j <= TimeArr.Length - 1
                i = i + 1
                CopyEmp_Trans_Rec(TimeArr(j), TimeArrNew(i))
                If Not j = TimeArr.Length - 1 Then
                    If TimeArr(j).Trans_Time = TimeArr(j + 1).Trans_Time Then
                        j = j + 2
                        Continue While
                    End If
                End If
                j = j + 1
            End While

            dr = Nothing
            If Not TimeArr.Length = TimeArrNew.Length Then SaveEmp = True
            TimeArr = TimeArrNew
            If SaveEmp Then
                ' Rows are rewritten only when SaveEmp is set. The day's rows are deleted in the
                ' database and the cache is reloaded, so TransAdapter works against the emptied
                ' set.
                Excute_SQL(DBConn, "Delete From Emp_trans where (Emp_Id=" & CurrToStr(EmpID) & ")and (trans_date=" & IntToStr(ADate) & ")")
                ResetEmpTransDataset(0, "(Emp_Id=" & CurrToStr(EmpID) & ")and (trans_date=" & IntToStr(ADate) & ")")
                i = 0
                While i <= TimeArr.Length - 1
                    ' A time already present as a Time_in in the reloaded table is skipped.
                    strsql = "(Time_in=" & AsstringF(TimeArr(i).Trans_Time) & ")and (Emp_ID=" & AsstringF(EmpID) & ") and (Trans_date=" & AsstringF(ADate) & ")"
                    exist = LocateDatatable(DSEmp_Trans, strsql, TheTrans)

                    If exist Then
                        i = i + 1 : Continue While
                    End If
                    strsql = "(Time_in=" & AsstringF(TimeArr(i).Trans_Time) & ")and (Emp_ID=" & AsstringF(EmpID) & ") and (Trans_date=" & AsstringF(ADate) & ")"
                    exist = LocateDatatable(DSEmp_Trans, strsql, TheTrans)
                    If exist Then
                        i = i + 1 : Continue While
                    End If
                    dr = DSEmp_Trans.NewRow
                    dr("Posted") = 0
                    If TimeArr(i).Permission Then dr("Permission") = 1 Else dr("Permission") = 0
                    If TimeArr(i).Edited Then dr("ManualEdit") = 1 Else dr("ManualEdit") = 0
                    dr("Emp_id") = EmpID
                    dr("Dur_ID") = TimeArr(i).Dur_ID
                    dr("Trans_date") = ADate
                    ' Each insert is saved through TransAdapter before the next GetNextID call, so
                    ' Trans_id numbers run on without clashing.
                    dr("Trans_id") = GetNextID("Emp_Trans", "Trans_id", "(Emp_id=" & CurrToStr(EmpID) & ") And (Trans_Date=" & IntToStr(ADate) & ")")
                    dr("Check_in") = 1
                    dr("Time_in") = TimeArr(i).Trans_Time

                    dr("in_deviceId") = TimeArr(i).Device_Id
                    dr("Photo_in") = TimeArr(i).EmpPhoto
                    dr("Remarks") = TimeArr(i).Rem_
                    If TimeArr(i).OverLap Then dr("OverLap") = 1 Else dr("OverLap") = 0
                    ' Times less than TimeGap after the current one are absorbed: i moves past
                    ' them while Time_in keeps the first. For example, TimeGap 5 with times 480,
                    ' 482, 1020 pairs 480 with 1020.
                    If SetupOptions.TimeGap > 0 Then
                        While Not i = TimeArr.Length - 1 AndAlso Math.Abs(TimeArr(i + 1).Trans_Time - TimeArr(i).Trans_Time) < SetupOptions.TimeGap
                            i = i + 1
                        End While
                    End If
                    ' With AutoCheckOut, each remaining time becomes its own check-in with the
                    ' DoCheckOut end as its check-out. Otherwise the next time in the list becomes
                    ' the check-out.
                    If AutoCheckOut Then
                        dr("Time_out") = DoCheckOut(IntToDate(ADate), Dur_ID, AsIntegerF(dr("Time_in")))
                        dr("in_deviceId") = 0
                        dr("Check_out") = 1
                    Else
                        If Not i = TimeArr.Length - 1 Then
                            dr("Check_out") = 1
                            dr("Time_out") = TimeArr(i + 1).Trans_Time
                            dr("out_deviceId") = TimeArr(i + 1).Device_Id
                            dr("Photo_out") = TimeArr(i + 1).EmpPhoto
                            dr("Remarks") = TimeArr(i).Rem_
                            If Not TimeArr(i).OverLap Then
                                If TimeArr(i + 1).OverLap Then dr("OverLap") = 1 Else dr("OverLap") = 0
                            End If
                            ' A check-out shifted past one day is moved back by OneDayMIns, and
                            ' the row is marked OverLap.
                            If TimeArr(i + 1).Trans_Time > OneDayMIns Then
                                dr("OverLap") = 1
                                TimeArr(i + 1).Trans_Time = TimeArr(i + 1).Trans_Time - OneDayMIns
                                dr("Time_out") = TimeArr(i + 1).Trans_Time
                            End If
                            ' i now points at the consumed check-out. Clustered times after it are
                            ' skipped, and the increment below moves on to the next unpaired time.
                            i = i + 1
                            If i < TimeArr.Length - 1 Then
                                While Not i = TimeArr.Length - 1 AndAlso Math.Abs(TimeArr(i + 1).Trans_Time - TimeArr(i).Trans_Time) < SetupOptions.TimeGap
                                    i = i + 1
                                End While
                            End If

                        End If
                    End If

                    DSEmp_Trans.Rows.Add(dr)

                    TransAdapter.Update(DSEmp_Trans)
                    i = i + 1
                End While
            End If
        Else
            ' With a single time, the existing row is kept and only rearranged: in/out flags,
            ' device ids and photos are swapped under the condition below.
            If TimeArr.Length = 1 Then
                dr = DSEmp_Trans.Rows(0)
                If (AsIntegerF(dr("check_out")) < AsIntegerF(dr("check_in")) And (Not AsIntegerF(dr("check_out")) = 0)) And dr("OverLap") = False Then
                    Tmp2 = AsIntegerF(dr("check_out"))
                    dr("check_out") = dr("check_in")
                    dr("check_in") = Tmp2
                    Tmp2 = AsIntegerF(dr("in_deviceId"))
                    dr("in_deviceId") = dr("out_deviceId")
                    dr("out_deviceId") = Tmp2
                    Dim tmpPHOTO As String
                    tmpPHOTO = AsstringF(dr("Photo_in"))
                    dr("Photo_in") = dr("Photo_out")
                    dr("Photo_out") = tmpPHOTO
                    dr("Dur_ID") = TimeArr(0).Dur_ID
                    dr("Remarks") = TimeArr(0).Rem_
                    dr("Posted") = 0
                    TransAdapter.Update(DSEmp_Trans)
                End If

                ' A single time past midnight is moved back by OneDayMIns and the row is marked
                ' OverLap. The time is written into whichever of check-in or check-out is still
                ' empty.
                If TimeArr(0).Trans_Time > OneDayMIns Then
                    TimeArr(0).Trans_Time = TimeArr(0).Trans_Time - OneDayMIns
                    dr("OverLap") = 1
                    If AsIntegerF(dr("check_In")) = 0 Then
                        dr("Time_in") = TimeArr(0).Trans_Time
                        dr("check_in") = 1
                    End If
                    If AsIntegerF(dr("check_Out")) = 0 Then
                        dr("Time_Out") = TimeArr(0).Trans_Time
                        dr("check_Out") = 1
                    End If
                    TransAdapter.Update(DSEmp_Trans)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' True when IgnoreTransbef is on and The_Time is earlier than the IgnoreTransbefTime setting
    ''' converted through STrToTime, TimeToInt and TimeToMinIndex. A setting of Nothing or "0"
    ''' disables the cutoff.
    ''' </summary>
    Public Function IgnoreTrans(ByVal The_Time As Integer) As Boolean
        Dim BeforeCutoff As Boolean

        If SetupOptions.IgnoreTransbefTime Is Nothing Then Return False
        If SetupOptions.IgnoreTransbefTime = "0" Then Return False
        BeforeCutoff = TimeToMinIndex(TimeToInt(STrToTime(SetupOptions.IgnoreTransbefTime))) > The_Time
        Return SetupOptions.IgnoreTransbef And BeforeCutoff
    End Function
    ''' <summary>
    ''' Finishes pending automatic check-outs, then reloads the transaction, raw-punch and shift
    ''' caches. The reload matters because FixPrevAutocheckoutErrors leaves DSEmp_Trans holding its
    ''' own query result.
    ''' </summary>
    Public Sub ProcessAll()
        FixPrevAutocheckoutErrors()
        ResetEmpTransDataset(0, "")
        ResetEmpACTransDataset(0)
        ResetTimes_b()
    End Sub
    ''' <summary>
    ''' Parses one line of the common trans file. The fields follow AddToTransFile: date, badge or
    ''' serial, time, type 0/1/2, clock id, photo (BioStar reads the first three). Changing either
    ''' side means changing the other.
    ''' </summary>
    Public Sub StrToTEmp_Trans_Rec(ByRef EmpRec As TEmp_Trans_Rec, ByVal strLine As String)
        Dim TypeCode As String
        Dim Tmp As String
        Dim xxDate As Date
        If Machine_Type = TMachineType.BioStar Then
            EmpRec.Trans_Date = StrToInt(GetToken(strLine, ","))
            EmpRec.Badge = GetToken(strLine, ",")
            ' A "0" badge stops parsing here, leaving the rest of EmpRec from the previous line;
            ' ConvertTransactions then skips the record because CDbl of the badge is 0.
            If EmpRec.Badge = "0" Then Exit Sub
            ' BioStar badges are padded to BadgeDigits; other badges are padded with BadgeDigits
            ' minus the badge's current length.
            EmpRec.Badge = Int2Str(StrToInt(EmpRec.Badge), SetupOptions.BadgeDigits)
            Tmp = GetToken(strLine, ",")
            If SetupData.UseHijri Then
                EmpRec.Trans_Date = ConvertDate(EmpRec.Trans_Date)
                xxDate = IntToDate(EmpRec.Trans_Date)
            End If
            ' For BioStar lines the third field is already in minutes, as Poll_BioStar_File wrote
            ' it, and is stored as is.
            EmpRec.Trans_Time = AsInteger(Tmp)
            EmpRec.Trans_type = TTrans_Type.UnknownType
            EmpRec.Clock_id = Clock_Setting.Clock_id
        Else
            EmpRec.Trans_Date = StrToInt(GetToken(strLine, ","))
            If SetupData.UseSerialAmano And Machine_Type = TMachineType.AMano Then
                EmpRec.SerialAmano_id = AsFloat(GetToken(strLine, ","))
                ' A serial id is mapped to a badge through Employees.SerialAmano_id. When no
                ' employee matches, the serial id itself serves as the badge.
                EmpRec.Badge = DLookup("Employees", "Badge", "SerialAmano_id=" & Asstring(EmpRec.SerialAmano_id))
                If EmpRec.Badge = "" Or EmpRec.Badge = "0" Then EmpRec.Badge = Asstring(EmpRec.SerialAmano_id)
            Else
                EmpRec.Badge = GetToken(strLine, ",")
            End If
            EmpRec.Badge = Int2Str(StrToInt(EmpRec.Badge), SetupOptions.BadgeDigits - EmpRec.Badge.Length)
            EmpRec.Trans_Time = StrToInt(GetToken(strLine, ","))
            TypeCode = GetToken(strLine, ",")
            If TypeCode = "0" Then EmpRec.Trans_type = TTrans_Type.CheckIn Else If TypeCode = "1" Then EmpRec.Trans_type = TTrans_Type.CheckOut Else EmpRec.Trans_type = TTrans_Type.UnknownType
            ' For non-BioStar lines the clock id comes from the file, so records converted later
            ' keep the clock that produced them.
            EmpRec.Clock_id = StrToInt(GetToken(strLine, ","))
            EmpRec.EmpPhoto = GetToken(strLine, ",")

        End If
    End Sub

    ''' <summary>
    ''' Reads the common trans file line by line and parses each line into one reused EmpRec. Every
    ''' record with a nonzero badge goes to ConvertTransaction; a missing file does nothing.
    ''' </summary>
    Public Sub ConvertTransactions(ByVal ResetCounters As Boolean, ByVal SourceFile As String, Optional ByVal ShowTransctionGrid As Boolean = False)
        Dim AMsg As String = "هذه النسخة غير مرخصة"
        Dim EAMsg As String = "This is Unregistered Copy,for show only."
        Dim SaveCheckOut As Boolean = False
        Dim EmpRec As TEmp_Trans_Rec
        Dim CurrentDate As Integer = 0
        ' Counters are cleared only on request, so several files can add to the same totals.
        If ResetCounters = True Then
            cDayCount = 0
            cProcesedTrans = 0
            cErrorRecord = 0
        End If
        If Registered = False Then
            ' Unregistered copies stop before reading anything once Emp_Trans holds more than
            ' RegRecordCount rows.
            If DCount("Emp_Trans") > RegRecordCount Then Exit Sub
        End If
        EmpRec = New TEmp_Trans_Rec
        If File.Exists(SourceFile) Then
            Dim objReader As New StreamReader(SourceFile)
            Dim S As String
            While objReader.Peek() <> -1
                S = objReader.ReadLine
                StrToTEmp_Trans_Rec(EmpRec, S)
                ' CDbl throws on a badge that is not numeric, which ends the run; zero badges are
                ' skipped.
                If CDbl(EmpRec.Badge) = 0 Then GoTo 1000
                ConvertTransaction(EmpRec)
1000:
            End While
            objReader.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Applies one punch to the database. It finds or creates the employee, picks the duty id for
    ''' the date and drops duplicates. It then logs the raw punch in Emp_ACTrans and stores it in
    ''' Emp_Trans as a check-in, a check-out, or by rules for punches of unknown type. Finally it
    ''' normalises the day with CorrectTransTimeOrder unless begin/end shifts are used.
    ''' </summary>
    Public Sub ConvertTransaction(ByVal EmpRec As TEmp_Trans_Rec)
        ' CurrentDate and tmpdate are Static, so they persist across calls. cDayCount rises only
        ' when a record's date differs from the last one; for example, 20130704, 20130704,
        ' 20130705 add 2.
        Static CurrentDate As Integer
        Static tmpdate As Date
        Dim AMsg As String = "هذه النسخة غير مرخصة"
        Dim EAMsg As String = "This is Unregistered Copy,for show only."
        Dim dr As DataRow
        Dim EmpDataRows() As DataRow = Nothing
        Dim drn As DataRow = Nothing
        Dim Emp_Id As String = ""
        Dim Stmp, Ststr, PaddedBadge As String
        Dim Dur_ID, tmptrans_time As Integer
        Dim xxDate As Date
        Dim Times() As DataRow = Nothing
        Dim NextDay As Boolean
        ' With UseHijri the record date is converted first, before any lookup uses it.
        If SetupData.UseHijri Then
            EmpRec.Trans_Date = ConvertDate(EmpRec.Trans_Date)
            xxDate = IntToDate(EmpRec.Trans_Date)
        End If
        If Machine_Type = TMachineType.BioStar Then
            EmpRec.Badge = Int2Str(StrToInt(EmpRec.Badge), SetupOptions.BadgeDigits)
            EmpRec.Trans_type = TTrans_Type.UnknownType
            EmpRec.Clock_id = Clock_Setting.Clock_id
        Else
            If SetupData.UseSerialAmano And Machine_Type = TMachineType.AMano Then
                EmpRec.Badge = DLookup("Employees", "Badge", "SerialAmano_id=" & Asstring(EmpRec.SerialAmano_id))
                If EmpRec.Badge = "" Or EmpRec.Badge = "0" Then EmpRec.Badge = Asstring(EmpRec.SerialAmano_id)
            End If
            EmpRec.Badge = Int2Str(StrToInt(EmpRec.Badge), SetupOptions.BadgeDigits - EmpRec.Badge.Length)
        End If
        cProcesedTrans = cProcesedTrans + 1
        If Not CurrentDate = EmpRec.Trans_Date Then
            cDayCount = cDayCount + 1           ' To Count Days
            CurrentDate = EmpRec.Trans_Date
            If SetupOptions.UseHijri Then
                CurrentDate = ConvertDate(CurrentDate)
                tmpdate = IntToDate(CurrentDate)
            Else
                tmpdate = IntToDate(CurrentDate)
            End If
        End If
        ' Before each record, the date's Emp_Trans and Emp_ACTrans rows and the Employees table
        ' are reloaded, so rows written for earlier records are visible here.
        If DsEmp.Rows.Count = 0 Then ResetEmpDB()
        ResetEmpTransDataset(CurrentDate)
        ResetEmpACTransDataset(CurrentDate)
        ResetEmpDB()

        ' CInt throws an OverflowException on a badge beyond the Integer range.
        PaddedBadge = Int2Str(CInt(EmpRec.Badge), SetupOptions.BadgeDigits - EmpRec.Badge.Length)
        FindEmployee(PaddedBadge)
        ' FindEmployee has just ensured a row with this badge, so the lookup is expected to return
        ' at least one row.
        LocateDatatable(DsEmp, "(Badge=" & PaddedBadge & ")", EmpDataRows)

        dr = EmpDataRows(0)
        EmpRec.Emp_id = dr("Emp_id")
        Emp_Id = AsstringF(dr("Emp_id"))
        tmptrans_time = EmpRec.Trans_Time

        ' A Times_c assignment covering the date overrides the employee's default Dur_id.
        Dur_ID = CInt(DLookup("Times_c", "Dur_ID", "(Start_Date<=" & IntToStr(CurrentDate) & ")and(End_Date>=" &
                                    IntToStr(CurrentDate) & ")and(emp_ID=" & CurrToStr(EmpRec.Emp_id) & ")"))
        If Dur_ID = 0 Then
            Dur_ID = CInt(DLookup("Employees", "Dur_id", "(Emp_id=" & CurrToStr(EmpRec.Emp_id) & ")"))
        End If
        Dim PhotoImg As String
        PhotoImg = EmpRec.EmpPhoto
        ' Type rules apply in this order: AutoCheckOut=1 forces CheckIn, SecondTransCheckOut
        ' forces UnknownType, and after the duplicate checks a set AutoCheckOut forces UnknownType
        ' again.
        If AsIntegerF(dr("AutoCheckOut")) = 1 Then EmpRec.Trans_type = TTrans_Type.CheckIn
        If SetupOptions.SecondTransCheckOut Then EmpRec.Trans_type = TTrans_Type.UnknownType
        ' Duplicate checks run only when the day already has rows. An exact Time_out or Time_in
        ' match, or a time within TimeGap of either, drops the punch without logging it in
        ' Emp_ACTrans.
        If DSEmp_Trans.Rows.Count > 0 Then

            If LocateDatatable(DSEmp_Trans, "(Time_out=" & AsstringF(EmpRec.Trans_Time) &
                               ")and (Emp_ID=" & AsstringF(dr("Emp_Id")) & ")and(Trans_date=" & AsstringF(CurrentDate) & ")",
                               Times) Then
                Exit Sub
            End If
            If LocateDatatable(DSEmp_Trans, "(Time_in=" & AsstringF(EmpRec.Trans_Time) & ")and (Emp_ID=" &
                               AsstringF(dr("Emp_Id")) & ")and(Trans_date=" & AsstringF(CurrentDate) & ")", Times) Then
                Exit Sub
            End If
            If IgnoreTimeGapCheck(EmpRec.Trans_Time, CurrentDate, EmpRec.Emp_id) Then
                Exit Sub
            End If
        End If

        If AsBooleanF(dr("AutoCheckOut")) Then EmpRec.Trans_type = TTrans_Type.UnknownType
        ' Check-in: the punch is logged raw first and then subject to the IgnoreTrans cutoff. It
        ' is inserted as a new row unless CheckInExists finds the same check-in.
        If EmpRec.Trans_type = TTrans_Type.CheckIn Then
            SaveEmpAcTrans(AsFloat(Emp_Id), CurrentDate, tmptrans_time, True, False, PhotoImg, EmpRec.Clock_id, Dur_ID)

            If IgnoreTrans(tmptrans_time) Then Exit Sub
            Emp_Id = AsstringF(dr("Emp_id"))
            ' CheckInExists takes tmptrans_time ByRef. If it shortened a later check-out, the
            ' displaced time is what gets inserted as Time_in.
            If Not CheckInExists(AsFloat(Emp_Id), tmptrans_time) Then
                Stmp = "Insert Into [Emp_Trans]("
                Ststr = " Values ("
                Stmp = Stmp & "Emp_id"
                Ststr = Ststr & Emp_Id
                Stmp = Stmp & ",Trans_date"
                Ststr = Ststr & "," & AsstringF(CurrentDate)
                Stmp = Stmp & ",Trans_id"
                Ststr = Ststr & "," & AsstringF(GetNextID("Emp_Trans", "Trans_id", "(Emp_id=" & AsstringF(dr("Emp_id")) & ") And (Trans_Date=" & AsstringF(CurrentDate) & ")"))
                Stmp = Stmp & ",Time_in"
                Ststr = Ststr & "," & AsstringF(tmptrans_time)
                Stmp = Stmp & ",Check_in"
                Ststr = Ststr & ",1"
                Stmp = Stmp & ",Photo_in"
                ' Single quotes in the photo name are doubled for the SQL literal.
                Ststr = Ststr & ",'" & AsstringF(PhotoImg).Replace("'", "''") & "'"
                ' AutoCheckOut rows receive their check-out at insert time from DoCheckOut.
                If AsIntegerF(dr("AutoCheckOut")) = 1 Then
                    Stmp = Stmp & ",Time_out"
                    Ststr = Ststr & "," & AsstringF(DoCheckOut(tmpdate, Dur_ID, tmptrans_time))
                    Stmp = Stmp & ",Check_out"
                    Ststr = Ststr & ",1"
                End If
                Stmp = Stmp & ",Dur_id"
                Ststr = Ststr & "," & AsstringF(Dur_ID)
                AdapterOperation(DBConn, Stmp & ")" & Ststr & ")", "Insert")

            End If


        End If

        ' Check-out: the punch is logged raw, subject to the cutoff, and IsNextDay may close a
        ' previous-day row with it. Otherwise, unless CheckOutExists finds it, the first open row
        ' is closed or an out-only row is inserted.
        If EmpRec.Trans_type = TTrans_Type.CheckOut Then
            SaveEmpAcTrans(AsFloat(Emp_Id), CurrentDate, tmptrans_time, False, True, PhotoImg, EmpRec.Clock_id, Dur_ID)
            If IgnoreTrans(tmptrans_time) Then Exit Sub
            Emp_Id = AsstringF(dr("Emp_id"))
            If IsNextDay(AscurrencyF(dr("Emp_id")), tmptrans_time, CurrentDate, Dur_ID) Then Exit Sub
            If Not CheckOutExists(AsFloat(Emp_Id), tmptrans_time) Then
                If FindForCheckOut(AsFloat(Emp_Id), drn) Then
                    Ststr = " update emp_trans set Time_out= " & AsstringF(tmptrans_time)
                    Ststr = Ststr & ",Check_out=1"
                    Ststr = Ststr & ",Photo_out='" & AsstringF(PhotoImg).Replace("'", "''") & "'"
                    Ststr = Ststr & " where (Emp_id=" & CurrToStr(drn("Emp_Id")) & ")and (Trans_ID=" & Asstring(drn("Trans_ID")) & ") "
                    Ststr = Ststr & " and (Trans_date=" & Asstring(drn("Trans_date")) & ")"
                    AdapterOperation(DBConn, Ststr, "Update")

                Else
                    Stmp = "Insert Into [Emp_Trans]("
                    Ststr = " Values ("
                    Stmp = Stmp & "Emp_id"
                    Ststr = Ststr & Emp_Id
                    Stmp = Stmp & ",Trans_date"
                    Ststr = Ststr & "," & AsstringF(CurrentDate)
                    Stmp = Stmp & ",Trans_id"
                    Ststr = Ststr & "," & AsstringF(GetNextID("Emp_Trans", "Trans_id", "(Emp_id=" & AsstringF(dr("Emp_id")) & ") And (Trans_Date=" &
                                                     AsstringF(CurrentDate) & ")"))
                    Stmp = Stmp & ",Time_out"
                    Ststr = Ststr & "," & AsstringF(tmptrans_time)
                    Stmp = Stmp & ",Check_out"
                    Ststr = Ststr & ",1"
                    Stmp = Stmp & ",Photo_out"
                    Ststr = Ststr & ",'" & AsstringF(PhotoImg).Replace("'", "''") & "'"
                    Stmp = Stmp & ",Dur_id"
                    Ststr = Ststr & "," & AsstringF(Dur_ID)


                    AdapterOperation(DBConn, Stmp & ")" & Ststr & ")", "Insert")
                End If
            End If

        End If


        ' Unknown type: the punch is treated as a check-in for the checks below, and a punch
        ' before the cutoff is logged as unassigned and dropped. For non-admin employees on closed
        ' shifts, IsNextDay may consume it. For admins and open shifts the type goes back to
        ' UnknownType, so the later type assignments leave it alone and the FindTrans branch does
        ' not save the cached row.
        If EmpRec.Trans_type = TTrans_Type.UnknownType Then
            EmpRec.Trans_type = TTrans_Type.CheckIn
            If IgnoreTrans(tmptrans_time) Then SaveEmpAcTrans(AsFloat(Emp_Id), CurrentDate, tmptrans_time, False, False, PhotoImg, EmpRec.Clock_id, Dur_ID) : Exit Sub

            Emp_Id = AsstringF(dr("Emp_id"))
            If Machine_Type = TMachineType.AMano Then
            End If
            ' Shift_Type 2 in Times_a is the open-shift case.
            NextDay = (DLookup("Times_a", "Shift_Type", "Dur_id=" & AsstringF(Dur_ID)) = 2)
            If Not AsBooleanF(dr("Admin")) And Not NextDay Then ' NOT FOR ADMIN EMPLOYEES
                If IsNextDay(AscurrencyF(dr("Emp_id")), tmptrans_time, CurrentDate, Dur_ID) Then SaveEmpAcTrans(AsFloat(Emp_Id), CurrentDate, tmptrans_time, False, False, PhotoImg, EmpRec.Clock_id, Dur_ID) : Exit Sub
            Else
                EmpRec.Trans_type = TTrans_Type.UnknownType
            End If

            ' With begin/end shifts, and not for open shifts, the punch goes to the row for its
            ' shift number. It is stored as in or out according to which window holds it; a time
            ' in neither window is only logged.
            If SetupOptions.UseBeginEndShifts And Not NextDay Then

                If FindTransX(AsFloat(Emp_Id), CurrentDate, tmptrans_time, Dur_ID, drn) Then
                    ' The row is fetched again from the cache by date and Trans_id, so drn refers
                    ' to the row as loaded.
                    If LocateDatatable(DSEmp_Trans, "(Emp_id=" & CurrToStr(EmpRec.Emp_id) & ")and (Trans_Date=" & IntToStr(CurrentDate) & ")and (Trans_id=" & Asstring(drn("Trans_id")) & ")", Times) Then
                        drn = Times(0)
                    End If
                    If ISCheckIN(AsFloat(Emp_Id), CurrentDate, tmptrans_time, Dur_ID) Then
                        SaveEmpAcTrans(AsFloat(Emp_Id), CurrentDate, tmptrans_time, True, False, PhotoImg, EmpRec.Clock_id, Dur_ID)
                        Ststr = " update emp_trans set Time_in= " & AsstringF(tmptrans_time)
                        Ststr = Ststr & ",Check_in=1"
                        Ststr = Ststr & ",Photo_in='" & AsstringF(PhotoImg).Replace("'", "''") & "'"
                        If Not EmpRec.Trans_type = TTrans_Type.UnknownType Then EmpRec.Trans_type = TTrans_Type.CheckIn
                        ' Negating a VB Boolean True gives 1, so this tests that AutoCheckOut is
                        ' set.
                        If -(AsBooleanF(dr("AutoCheckOut"))) = 1 Then
                            Ststr = Ststr & ",Time_out= " & AsstringF(DoCheckOut(tmpdate, Dur_ID, AsIntegerF(drn("Time_in"))))
                            Ststr = Ststr & ",Check_out=1"
                        End If
                        Ststr = Ststr & " where (Emp_id=" & CurrToStr(drn("Emp_Id")) & ")and (Trans_ID=" & Asstring(drn("Trans_ID")) & ") "
                        Ststr = Ststr & " and (Trans_date=" & Asstring(drn("Trans_date")) & ")"
                        AdapterOperation(DBConn, Ststr, "Update")
                    Else

                        If ISCheckOUT(AsFloat(Emp_Id), CurrentDate, tmptrans_time, Dur_ID) Then

                            SaveEmpAcTrans(AsFloat(Emp_Id), CurrentDate, tmptrans_time, False, True, PhotoImg, EmpRec.Clock_id, Dur_ID)
                            Ststr = " update emp_trans set Time_out= " & AsstringF(tmptrans_time)
                            Ststr = Ststr & ",Check_out=1"
                            Ststr = Ststr & ",Photo_out='" & AsstringF(PhotoImg).Replace("'", "''") & "'"
                            If Not EmpRec.Trans_type = TTrans_Type.UnknownType Then EmpRec.Trans_type = TTrans_Type.CheckOut
                            Ststr = Ststr & " where (Emp_id=" & CurrToStr(drn("Emp_Id")) & ")and (Trans_ID=" & Asstring(drn("Trans_ID")) & ") "
                            Ststr = Ststr & " and (Trans_date=" & Asstring(drn("Trans_date")) & ")"
                            AdapterOperation(DBConn, Ststr, "Update")
                        Else
                            SaveEmpAcTrans(AsFloat(Emp_Id), CurrentDate, tmptrans_time, False, False, PhotoImg, EmpRec.Clock_id, Dur_ID)

                        End If
                    End If
                End If
            Else
                ' Without begin/end shifts, FindTrans chooses the row. Its ADate and ATime are
                ' ByRef, so it can move the Static CurrentDate back a day, and that change then
                ' also applies to later records and to CorrectTransTimeOrder.
                If FindTrans(AsFloat(Emp_Id), CurrentDate, tmptrans_time, Dur_ID, drn) Then
                    ' A row lacking a check-in gets this punch as Time_in, plus the DoCheckOut end
                    ' for AutoCheckOut employees.
                    If Not (AsIntegerF(drn("Check_in")) = 1) Or AsIntegerF(drn("Time_in")) = 0 Then
                        SaveEmpAcTrans(AsFloat(Emp_Id), CurrentDate, tmptrans_time, True, False, PhotoImg, EmpRec.Clock_id, Dur_ID)
                        Ststr = " update emp_trans set Time_in= " & AsstringF(tmptrans_time)
                        Ststr = Ststr & ",Check_in=1"
                        Ststr = Ststr & ",Photo_in='" & AsstringF(PhotoImg).Replace("'", "''") & "'"

                        If Not EmpRec.Trans_type = TTrans_Type.UnknownType Then EmpRec.Trans_type = TTrans_Type.CheckIn
                        If AsIntegerF(dr("AutoCheckOut")) = 1 Then
                            Ststr = Ststr & " ,Time_out= " & AsstringF(DoCheckOut(tmpdate, Dur_ID, AsIntegerF(drn("Time_in"))))
                            Ststr = Ststr & ",Check_out=1"
                        End If

                        Ststr = Ststr & " where (Emp_id=" & CurrToStr(drn("Emp_Id")) & ")and (Trans_ID=" & Asstring(drn("Trans_ID")) & ") "
                        Ststr = Ststr & " and (Trans_date=" & Asstring(drn("Trans_date")) & ")"
                        AdapterOperation(DBConn, Ststr, "Update")
                    Else
                        ' Otherwise a row lacking a check-out gets the punch as Time_out in the
                        ' cache. The row is saved through TransAdapter only when the type is not
                        ' UnknownType.
                        If Not (AsIntegerF(drn("Check_out")) = 1) Or AsIntegerF(drn("Time_out")) = 0 Then
                            SaveEmpAcTrans(AsFloat(Emp_Id), CurrentDate, tmptrans_time, False, True, PhotoImg, EmpRec.Clock_id, Dur_ID)

                            drn("Time_out") = tmptrans_time
                            drn("Check_out") = 1
                            drn("Photo_out") = PhotoImg
                            If Not EmpRec.Trans_type = TTrans_Type.UnknownType Then
                                EmpRec.Trans_type = TTrans_Type.CheckOut
                                ' A check-out earlier than the check-in swaps the two; for
                                ' example, in 1020 and punch 480 store in 480 and out 1020.
                                If AsIntegerF(drn("Time_out")) < AsIntegerF(drn("Time_in")) Then
                                    If NextDay And tmptrans_time < 300 Then
                                        drn("OverLap") = 1
                                    Else
                                        drn("Time_out") = drn("Time_in")
                                        drn("Time_in") = tmptrans_time
                                    End If
                                End If


                                TransAdapter.Update(DSEmp_Trans)


                            End If
                        End If
                    End If
                Else
                    ' FindTrans returned False, so the punch is only logged as unassigned.
                    SaveEmpAcTrans(AsFloat(Emp_Id), CurrentDate, tmptrans_time, False, False, PhotoImg, EmpRec.Clock_id, Dur_ID)

                End If
            End If
        End If

        ' Without begin/end shifts, the employee's day is normalised after every punch, and the
        ' AutoCheckOut flag decides how check-outs are rebuilt.
        If Not SetupOptions.UseBeginEndShifts Then
            If dr("AutoCheckOut") Is Nothing Then
                CorrectTransTimeOrder(AsFloat_(dr("Emp_id")), CurrentDate, False, Dur_ID)
            Else
                CorrectTransTimeOrder(AsIntegerF(dr("Emp_id")), CurrentDate, AsIntegerF(dr("AutoCheckOut")) <> 0, Dur_ID)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends one line to Filename: date, badge (or the serial id when SetupData.UseSerialAmano is
    ''' set), time, type code, clock id and photo. For example, 20130704, badge 000123, time 495,
    ''' CheckIn, clock 2 and no photo give "20130704,000123,495,0,2,". Returns False and logs when
    ''' the write fails.
    ''' </summary>
    Public Function AddToTransFile(ByVal Filename As String, ByVal EmpRec As TEmp_Trans_Rec) As Boolean
        Dim ALine As String = IntToStr(EmpRec.Trans_Date) + "," + IIf(SetupData.UseSerialAmano, CurrToStr(EmpRec.SerialAmano_id), EmpRec.Badge) + "," + IntToStr(EmpRec.Trans_Time) + ","
        ' Type codes are 0 for CheckIn, 1 for CheckOut and 2 for UnknownType; StrToTEmp_Trans_Rec
        ' reads them back with the same meaning.
        If EmpRec.Trans_type = TTrans_Type.CheckIn Then
            ALine = ALine & "0"
        Else
            If EmpRec.Trans_type = TTrans_Type.CheckOut Then
                ALine = ALine & "1"
            Else
                If EmpRec.Trans_type = TTrans_Type.UnknownType Then ALine = ALine & "2"
            End If
        End If
        ALine = ALine & "," & IntToStr(EmpRec.Clock_id)
        ALine = ALine & "," & EmpRec.EmpPhoto
        Dim objWriter As StreamWriter
        Try

            ' StreamWriter with append True creates the file when missing and otherwise adds to
            ' its end. It is opened and closed once per line.
            objWriter = New StreamWriter(Filename, True)
            objWriter.WriteLine(ALine)
            objWriter.Close()
            Return True
        Catch ex As Exception
            AddToLog(ex.Message, 0) : Return False
        End Try
    End Function
    ''' <summary>
    ''' True only when the badge is non-blank and every character is a digit 0-9. "00123" passes,
    ''' "12A" fails, and "12 " fails because only the blank test trims.
    ''' </summary>
    Public Function BadgeOk(ByVal Badge As String) As Boolean
        Dim OK As String
        Dim i As Integer
        BadgeOk = False : OK = False
        If Trim(Badge) = "" Then Exit Function
        For i = 0 To Badge.Length - 1
            If Badge.Chars(i) = "0" Then Continue For
            If Badge.Chars(i) = "0" Then Continue For
            If Badge.Chars(i) = "1" Then Continue For
            If Badge.Chars(i) = "2" Then Continue For
            If Badge.Chars(i) = "3" Then Continue For
            If Badge.Chars(i) = "4" Then Continue For
            If Badge.Chars(i) = "5" Then Continue For
            If Badge.Chars(i) = "6" Then Continue For
            If Badge.Chars(i) = "7" Then Continue For
            If Badge.Chars(i) = "8" Then Continue For
            If Badge.Chars(i) = "9" Then Continue For
            Return False
        Next i
        Return True
    End Function
    ''' <summary>
    ''' Must run before any polling or conversion. It stores the machine type, setup record and
    ''' registration flag, opens DBConn, clears Clock_id, loads every cache through
    ''' ResetControls(True) and zeros the counters.
    ''' </summary>
    Public Sub IntializeGenralVar(ByVal Setup_Options As TSetupDataRec, ByVal RegisteredCopy As Boolean, ByVal Mach_Type As TMachineType, Optional ByVal ShowGrid As Boolean = False, Optional ByVal IsHiiden As Boolean = False)
        Machine_Type = Mach_Type
        InitConnection_2(DBConn, GetConnectionString())
        Clock_Setting.Clock_id = 0
        SetupOptions = Setup_Options
        Registered = RegisteredCopy
        ResetControls(True)
        cDayCount = 0
        cProcesedTrans = 0
        cErrorRecord = 0
    End Sub
    ''' <summary>
    ''' Fills Clock_Setting from Settings, whose CRLF-separated lines are read in a fixed order per
    ''' link type, using the text after the first "=" and ignoring the key. Direct reads port and
    ''' baud (1 and 115200 when empty). Modem reads port, timeout (2), init string, dial mode (1,
    ''' forced into 1..2) and phone. TCPIP reads address, port (4370), user name ("Admin") and
    ''' password.
    ''' </summary>
    Public Sub CopyClock(ByVal Settings As String, ByVal Terminal As String, ByVal Conn_Type As Integer, ByVal Clock_id As Integer)

        Dim StrTmp As String
        Dim S As String
        S = Settings
        StrTmp = GetToken(S, vbCrLf)
        ' A single-line Settings value leaves nothing after the first token, so nothing is
        ' changed.
        If S = "" Then Exit Sub
        Clock_Setting.LinkType = Conn_Type
        Clock_Setting.Clock_id = Clock_id
        If Conn_Type = Conn_LinkType.Direct Then
            GetToken(StrTmp, "=")
            ' Values are assigned to numeric fields by implicit conversion; for example, "Port=3"
            ' gives CommPort 3, and a non-numeric value throws.
            If StrTmp = "" Then Clock_Setting.CommPort = 1 Else Clock_Setting.CommPort = StrTmp
            StrTmp = GetToken(S, vbCrLf)
            GetToken(StrTmp, "=")
            If StrTmp = "" Then Clock_Setting.BaudRate = 115200 Else Clock_Setting.BaudRate = StrTmp
        Else
            If Conn_Type = Conn_LinkType.Modem Then
                Clock_Setting.Terminal = Terminal
                GetToken(StrTmp, "=")
                Clock_Setting.CommPort = StrTmp
                StrTmp = GetToken(S, vbCrLf)
                GetToken(StrTmp, "=")
                If StrTmp = "" Then Clock_Setting.TimeOut = 2 Else Clock_Setting.TimeOut = StrTmp
                StrTmp = GetToken(S, vbCrLf)
                GetToken(StrTmp, "=")
                Clock_Setting.ModemInitStr = StrTmp
                StrTmp = GetToken(S, vbCrLf)
                GetToken(StrTmp, "=")
                If StrTmp = "" Then Clock_Setting.DialMode = 1 Else Clock_Setting.DialMode = StrTmp
                ' Dial modes outside 1 and 2 become 1, matching the two dial letters
                ' Poll_Acroprint handles.
                If Clock_Setting.DialMode > 2 Or Clock_Setting.DialMode < 1 Then Clock_Setting.DialMode = 1
                StrTmp = GetToken(S, vbCrLf)
                GetToken(StrTmp, "=")
                Clock_Setting.Phone = StrTmp
            Else
                If Conn_Type = Conn_LinkType.TCPIP Then
                    GetToken(StrTmp, "=")
                    Clock_Setting.TcpAddress = StrTmp
                    StrTmp = GetToken(S, vbCrLf)
                    GetToken(StrTmp, "=")
                    If StrTmp = "" Then Clock_Setting.TcpPort = 4370 Else Clock_Setting.TcpPort = StrTmp
                    StrTmp = GetToken(S, vbCrLf)
                    GetToken(StrTmp, "=")
                    If StrTmp = "" Then Clock_Setting.UserName = "Admin" Else Clock_Setting.UserName = StrTmp
                    StrTmp = GetToken(S, vbCrLf)
                    GetToken(StrTmp, "=")
                    Clock_Setting.Password = StrTmp
                End If
            End If
        End If

    End Sub
    Public Function GetNextTransFileUnique(ByVal Filename As String) As String
        Return ""
    End Function
    ''' <summary>
    ''' Routes by Machine_Type: without SourceFile it polls the device, and with SourceFile it
    ''' converts that file into ToFile. AMano files use the multimedia parser when ISMultimediafile
    ''' is set. Eoffset reaches only Poll_Acroprint, and Code_In/Code_Out reach only the AMano
    ''' parsers; a machine type with no branch returns False.
    ''' </summary>
    Public Function PollData(ByRef ToFile As String, ByVal AutoMode As Boolean, ByVal ISMultimediafile As Boolean, Optional ByVal SourceFile As String = "", Optional ByVal Eoffset As String = "", Optional ByVal Code_In As String = "", Optional ByVal Code_Out As String = "") As Boolean
        PollData = False
        If SourceFile = "" Then
            ' The single-line If chain tests the types one after another and calls at most one
            ' poll method.
            If Machine_Type = TMachineType.Acroprint Then PollData = Poll_Acroprint(ToFile, AutoMode, Eoffset) Else If Machine_Type = TMachineType.HandPunsh Then PollData = Poll_HandPunsh(ToFile, AutoMode) Else If Machine_Type = TMachineType.IGuard_ Then PollData = Poll_IGuard(ToFile, AutoMode) Else If Machine_Type = TMachineType.IDTI Then PollData = Poll_IDTI(ToFile, AutoMode) Else If Machine_Type = TMachineType.VP_II_S Then PollData = Poll_VP_II_S(ToFile, AutoMode) Else If Machine_Type = TMachineType.CZKem Then PollData = Poll_CZKem(ToFile, AutoMode) Else If Machine_Type = TMachineType.AMano Then PollData = Poll_AMano(ToFile, AutoMode) Else If Machine_Type = TMachineType.BioStar Then PollData = Poll_BioStar(ToFile, AutoMode) Else If Machine_Type = TMachineType.DuoPassM Then PollData = Poll_DuoPass(ToFile, AutoMode)
        Else
            If Machine_Type = TMachineType.Acroprint Then
                PollData = Poll_Acroprint_File(ToFile, AutoMode, SourceFile)
            ElseIf Machine_Type = TMachineType.HandPunsh Then
                PollData = Poll_HandPunsh_File(ToFile, AutoMode, SourceFile)
            ElseIf Machine_Type = TMachineType.IGuard_ Then
                PollData = Poll_IGuard_File(ToFile, AutoMode, SourceFile)
            ElseIf Machine_Type = TMachineType.IDTI Then
                PollData = Poll_IDTI_File(ToFile, AutoMode, SourceFile)
            ElseIf Machine_Type = TMachineType.VP_II_S Then
                PollData = Poll_VP_II_S_File(ToFile, AutoMode, SourceFile)
            ElseIf Machine_Type = TMachineType.CZKem Then
                PollData = Poll_CZKem_File(ToFile, AutoMode, SourceFile)
            ElseIf Machine_Type = TMachineType.AMano Then
                If ISMultimediafile = True Then
                    PollData = Poll_Amano_Multimedia_File(ToFile, AutoMode, SourceFile, Code_In, Code_Out)
                Else
                    PollData = Poll_Amano_File(ToFile, AutoMode, SourceFile, Code_In, Code_Out)
                End If

            ElseIf Machine_Type = TMachineType.BioStar Then
                PollData = Poll_BioStar_File(ToFile, AutoMode, SourceFile)
            ElseIf Machine_Type = TMachineType.DuoPassM Then
                PollData = Poll_DuoPass_File(ToFile, AutoMode, SourceFile)
            End If
        End If
    End Function
End Class
