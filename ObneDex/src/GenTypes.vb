' Declares the plain data records shared by the time-clock code: day timetables, employee and
' transaction rows, mail and clock-device settings, and the setup record that nests the mail
' record and five clock records. No logic runs here; other code fills these records and passes
' them around. They are structures, so assigning one copies every field, including nested
' structures, while List and array fields still point at the same object.
Partial Public Class GenTypes

    Structure TScreen_List
        Dim Key As String
        Dim ScreenNameE As String
        Dim ScreenNameA As String

    End Structure


    ''' <summary>
    ''' Numbering starts at 1, so a TTrans_Type variable left at its default of 0 matches no member,
    ''' and UnknownType is 3 rather than 0; TransRec keeps the same value as a raw Integer.
    ''' </summary>
    Public Enum TTrans_Type
        CheckIn = 1
        CheckOut = 2
        UnknownType = 3
    End Enum

    ''' <summary>
    ''' Members run from 1 to 9 with no zero member, so an unset TMachineType reads as 0 and matches
    ''' no named device.
    ''' </summary>
    Enum TMachineType
        Acroprint = 1
        HandPunsh = 2
        IGuard_ = 3
        IDTI = 4
        VP_II_S = 5
        CZKem = 6
        BioStar = 7
        AMano = 8
        DuoPassM = 9
    End Enum


    ''' <summary>
    ''' One day's timetable as flat fields: four numbered shift slots with the same eight fields
    ''' each, then totals and flags; TDays_Dur has arrays named after the same per-shift values
    ''' instead.
    ''' </summary>
    Structure TTimes_B
        Dim Dur_ID As Integer
        Dim Day_id As Integer
        Dim Is_Vac As Boolean

        ' This is to add 4 shift times 
        Dim BeginIn_1 As Integer
        Dim nStart_1 As Integer
        Dim EndIn_1 As Integer
        Dim BeginOut_1 As Integer
        Dim nEnd_1 As Integer
        Dim EndOut_1 As Integer
        Dim Late_1 As Integer
        Dim Early_1 As Integer

        Dim BeginIn_2 As Integer
        Dim nStart_2 As Integer
        Dim EndIn_2 As Integer
        Dim BeginOut_2 As Integer
        Dim nEnd_2 As Integer
        Dim EndOut_2 As Integer
        Dim Late_2 As Integer
        Dim Early_2 As Integer

        Dim BeginIn_3 As Integer
        Dim nStart_3 As Integer
        Dim EndIn_3 As Integer
        Dim BeginOut_3 As Integer
        Dim nEnd_3 As Integer
        Dim EndOut_3 As Integer
        Dim Late_3 As Integer
        Dim Early_3 As Integer

        Dim BeginIn_4 As Integer
        Dim nStart_4 As Integer
        Dim EndIn_4 As Integer
        Dim BeginOut_4 As Integer
        Dim nEnd_4 As Integer
        Dim EndOut_4 As Integer
        Dim Late_4 As Integer
        Dim Early_4 As Integer

        Dim Total_duty As Integer

        Dim OpenShift As Boolean
        Dim IS_OverLap As Boolean
        Dim Next_Day_nEnd As Integer

    End Structure

    ''' <summary>
    ''' Both lists are Nothing in a fresh TVarRec, because reference-type structure fields start
    ''' unset; create them with New List(Of String) before calling Add.
    ''' </summary>
    Structure TVarRec
        Dim NameLisT As List(Of String)
        Dim VarLisT As List(Of String)
    End Structure

    '============================================================
    Structure TDays_Dur
        ''' <summary>
        ''' The arrays start as Nothing with no fixed length and must be allocated before indexing,
        ''' for example ReDim TStart(3) gives indexes 0 to 3, four slots.
        ''' </summary>
        Dim Dur_ID As Integer
        Dim Is_Vac As Boolean
        Dim Total_duty As Integer
        Dim TStart As Integer()
        Dim TEnd As Integer()
        Dim TLate As Integer()
        Dim TEarly As Integer()
        Dim BeginIn As Integer()
        Dim EndIn As Integer()
        Dim BeginOut As Integer()
        Dim EndOut As Integer()

    End Structure

    '============================================================
    Structure TEmp_Rec
        ''' <summary>
        ''' Dates here such as StopDate and Cont_Start_Date are Integers rather than Date values,
        ''' like the result of convert_Date_ in GlobalModule; Emp_id is a Double as in TSecEmp and
        ''' the transaction records.
        ''' </summary>
        Dim Emp_id As Double
        Dim EmpName As String
        Dim FirmID As Integer
        Dim FirmName As String
        Dim Status As String
        Dim StatusID As Integer
        Dim Salary_id As Integer
        Dim Salary As Integer
        Dim Hour_Rate As Double
        Dim StopDate As Integer
        Dim Start_Year As Integer
        Dim Start_Month As Integer
        Dim Cont_Start_Date As Integer
        Dim Vac_days As Integer
        Dim Vac_taken As Integer
        Dim Vac_total As Integer
        Dim Months_Count As Integer
        Dim Days_Count As Integer
        Dim Form_id As Integer
        Dim Job_id As Integer
        Dim Period As Integer
        Dim Auto_Renew As Boolean
        Dim Severance_id As Integer
        Dim Month_inc As Boolean
        Dim Vac_strict As Boolean
        Dim Vac_stack As Boolean
    End Structure
    ''' <summary>
    ''' compressed strucure to hold transactions details and minimize transfer bytes
    ''' </summary>
    Structure TransRec
        Dim pDatetime As Date
        Dim Emp_ID As Double
        Dim Emp_name As String
        Dim Firm_id As Integer
        Dim Trans_type As Integer
        Dim Device_id As Integer
    End Structure
    '=================================================================================
    Structure TEmp_Trans_Rec
        ''' <summary>
        ''' The transaction time is kept three ways: as Integer Trans_Date and Trans_Time, as
        ''' pDatetime, and as text in strTrans_Date and strTrans_Time; these are separate fields, so
        ''' code that edits one must update the others itself.
        ''' </summary>
        Dim Emp_id As Double
        Dim Badge As String
        Dim SerialAmano_id As Double
        Dim Emp_name As String
        Dim Trans_Date As Integer
        Dim pDatetime As Date
        Dim Trans_Time As Integer
        ''' <summary>
        ''' Typed as TTrans_Type, unlike the Integer Trans_type in TransRec; moving a value between
        ''' them relies on the enum values 1 to 3.
        ''' </summary>
        Dim Trans_type As TTrans_Type
        Dim EmpPhoto As String
        Dim Clock_id As Integer
        Dim Firm_Id As Integer
        Dim OverLap As Boolean
        Dim Permission As Boolean
        Dim FirmName As String
        Dim ClockName As String
        Dim strTrans_Date As String
        Dim strTrans_Time As String
        Dim Edited As Boolean
        Dim Device_Id As Integer
        Dim Dur_ID As Integer
        Dim Rem_ As String
    End Structure

    ''' <summary>
    ''' Nested in TSetupDataRec.Mail; sendTime is a String while AbsenceDay and DayNumber are
    ''' Integers, so any parsing happens in the code that reads them.
    ''' </summary>
    Structure TMail
        Dim SenderAdress As String
        Dim SenderPassword As String
        Dim Host As String
        Dim Port As Integer
        Dim BCC As String
        Dim AbsenceDay As Integer
        Dim CC As String
        Dim Automatic As Boolean
        Dim sendTime As String
        Dim SendAutoToManager As Boolean
        Dim DayNumber As Integer
        Dim SendPrevMonthReport As Boolean
        Dim IsSentEmail As Boolean
    End Structure

    ''' <summary>
    ''' Pairs a number with two message texts, following the A and E suffix pattern of the
    ''' GlobalModule message fields.
    ''' </summary>
    Structure TMessage_
        Dim value As Integer
        Dim MsgA As String
        Dim MsgE As String
    End Structure
    '=========================================================
    Structure TSetupDataRec
        ''' <summary>
        ''' GlobalModule.Setupdata and GenTypes.SetupData are two separate instances of this record.
        ''' Because Mail and Clock1 to Clock5 are nested structures, copying Setupdata.Mail into a
        ''' variable and changing it leaves Setupdata unchanged until the copy is assigned back.
        ''' </summary>
        Dim FirmInfo_Name As String
        Dim FirmInfo_Address As String
        Dim FirmInfo_Phone As String
        Dim FirmInfo_Fax As String

        Dim DepartmantName As String

        Dim PhotosPath As String

        Dim LogoPath As String
        Dim FooterText As String
        Dim BadgeDigits As Integer
        Dim MaxBadgeDigits As Integer
        Dim BadgeOffset As Integer
        Dim BadgeSeq As Integer
        Dim BadgeSeqStart As String
        Dim AlphaNumericBabge As Boolean
        Dim IgnoreTransbef As Boolean
        Dim IgnoreTransbefTime As String
        Dim LeaveEarly As Boolean
        Dim OverTimeUnit As Integer
        Dim OverTimeScale As Double
        Dim HOverTimeScale As Double
        Dim DateFormat As String
        Dim DateSeparator As String
        Dim TimeAM_PM As Boolean
        Dim GRowCount As Integer
        Dim AutoPoll As Boolean
        Dim AutPDays As String ' day numbers relative to month (range of DayNumbers valid from 1 to 31)
        Dim AutoPExecT As String
        Dim AutoPExecM As Integer '[1=daily,2= weekly, 3= monthly]
        ''' <summary>
        ''' AutoPollLastDate and AutoMailSendLastDate are Doubles, unlike the Integer dates in the
        ''' employee and transaction records.
        ''' </summary>
        Dim AutoPollLastDate As Double
        Dim IgnoreEarlyTime As Boolean
        Dim ClockReset As Boolean
        Dim UseSerialAmano As Boolean
        Dim UseBeginEndShifts As Boolean
        Dim TimeGap As Integer
        Dim SecondTransCheckOut As Boolean


        Dim AllowMailSender As Boolean
        Dim AutoMailSendLastDate As Double
        Dim Mail As TMail

        Dim Clock1 As TClock1
        Dim Clock2 As TClock2
        Dim Clock3 As TClock3
        Dim Clock4 As TClock4
        Dim Clock5 As TClock5

        Dim LinkToPayroll As Boolean
        Dim PayrollPath As String
        Dim Trans_10_id As String
        Dim Trans_11_id As String
        Dim ExcludeWeekEndFromEmpVac As Boolean
        Dim CalcAfterPermitionTime As Boolean
        Dim UseHijri As Boolean
        Dim KeepTransFile As Boolean
        Dim HDiscINAM As Integer ' Hour discounted in shifts of type (IN  and AM) 
        Dim HDiscOUTAM As Integer ' Hour discounted in shifts of type (OUT  and AM) 
        Dim HDiscINPM As Integer ' Hour discounted in shifts of type (IN  and PM) 
        Dim HDiscOUTPM As Integer ' Hour discounted in shifts of type (OUT  and PM) 
    End Structure
   
    ''' <summary>
    ''' TClock1 and TClock4 share the same first ten fields, and TClock4 also carries the UserName
    ''' and Password that TClock3 holds alone; TClock2 and TClock5 have the same shape.
    ''' </summary>
    Structure TClock1
        Dim LinkType As Integer
        Dim CommPort As Integer
        Dim BaudRate As Integer
        Dim Terminal As String
        Dim DialMode As Integer
        Dim Phone As String
        Dim ModemInitStr As String
        Dim TimeOut As Integer
        Dim TcpAddress As String
        Dim TcpPort As Integer
    End Structure

    Structure TClock2
        Dim Code_in As String
        Dim Code_out As String
    End Structure

    Structure TClock3
        Dim UserName As String
        Dim Password As String
    End Structure

    Structure TClock4
        Dim LinkType As Integer
        Dim CommPort As Integer
        Dim BaudRate As Integer
        Dim Terminal As String
        Dim DialMode As Integer
        Dim Phone As String
        Dim ModemInitStr As String
        Dim TimeOut As Integer
        Dim TcpAddress As String
        Dim TcpPort As Integer
        Dim UserName As String
        Dim Password As String

    End Structure

    Structure TClock5

        Dim Code_in As String
        Dim Code_out As String

    End Structure
    ''' <summary>
    ''' Repeats every TClock4 field and adds Clock_id.
    ''' </summary>
    Structure TClock_Setting
        Dim LinkType As Integer
        Dim CommPort As Integer
        Dim BaudRate As Integer
        Dim Terminal As String
        Dim DialMode As Integer
        Dim Phone As String
        Dim ModemInitStr As String
        Dim TimeOut As Integer
        Dim TcpAddress As String
        Dim TcpPort As Integer
        Dim UserName As String
        Dim Password As String
        Dim Clock_id As Integer
    End Structure

End Class
