' Holds the web application's shared state and helpers: paired A and E message texts, file paths
' resolved through FnPath, permission bit values, the module-level Setupdata record, and routines
' for badge checks, file checksums, query filters and hardware details. Field initializers run in
' declaration order when the module is first used, so FnPath exists before the path fields call
' it, and Registered is computed once at that point. SetEmpCRI reads EmployeeLogin and UserSec to
' narrow SQL where-text. FillTimeandDateParameters reads Setupdata, and IniFile falls back to
' Defaultinipath when it has no path.
Imports System.DirectoryServices
Imports System.Data.SqlClient
Imports System.IO
Imports System.Management

Imports System.Web
Imports System.Web.Mail
Module GlobalModule

    ''' <summary>
    ''' Each message is a pair of fields sharing a number, with A and E suffixes; the E text is
    ''' English.
    ''' </summary>
    Public MSG0001A As String = "ليس لديك الصلاحية للقيام بهذة الوظيفة"
    Public MSG0001E As String = "You have no premission to do this task"

    Public Msg0003A As String = "ليس لديك الصلاحية للقيام بهذة الوظيفة"
    Public Msg0003E As String = "You do not have permission to do this task"

    Public Msg0004A As String = "هذه النسخة غير مرخصة من فضلك قم بالترخيص "
    Public Msg0004E As String = "This application not registered, please Register this application"

    Public Msg0005A As String = "البيانات مستخمة بواسطة سجلات اخرى لا يمكن حذف هذا السجل "
    Public Msg0005E As String = "Data Already used.It will not be deleted"


    Public EmployeeLogin As Boolean = False
    Public UserSec As New Security_()
    Public SLGen As New SoftwareLockKeyGen()
    Public Const LibdllPath = "~/DBScript/RefLibrary/DelphiDLL.dll"
    ''' <summary>
    ''' Must stay above the path fields below, whose initializers call FnPath.GetFilePath; if FnPath
    ''' were still Nothing at that point, module initialization would throw.
    ''' </summary>
    Public FnPath As New T11_AdoDB._File()
    Public Defaultinipath As String = FnPath.GetFilePath("~/DBScript/ObneDex.ini")
    Public DBScriptpath As String = FnPath.GetFilePath("~/Template/Scr.SQL")
    Public IDTIPath As String = FnPath.GetFilePath("~/RefLibrary/IDTI.EXE")
    Public AcrocommPath As String = FnPath.GetFilePath("~/RefLibrary/Acrocomm.exe")
    Public HandPunshPath As String = FnPath.GetFilePath("~/RefLibrary/HandPunsh.exe")
    Public IGuardPath As String = FnPath.GetFilePath("~/RefLibrary/I_Guards.exe")
    Public VP_II_SPath As String = FnPath.GetFilePath("~/RefLibrary/VP_II_S.exe")
    Public BioStarPath As String = FnPath.GetFilePath("~/RefLibrary/BioStar.EXE")
    Public ClockDataPath As String = FnPath.GetFilePath("~/Files/Clock-Data")
    Public ReportDataPath As String = FnPath.GetFilePath("~/Files/Reports/")
    Public LocalConnectDB As String = "Data Source=(LocalDB)\v11.0;" & _
                             "AttachDbFilename='C:\Mywork\ObneDex Web\ObneDex\AppData\Intime.mdf';" & _
                             "Integrated Security=True;Connect Timeout=30"
    Public DefaultPage As String = "~/Default.aspx"
    ''' <summary>
    ''' Evaluated once when the module initializes; a later change in registration is not seen
    ''' unless this field is assigned again.
    ''' </summary>
    Public Registered As Boolean = IsRegistered()
    Public Setupdata As GenTypes.TSetupDataRec
    Public TRUE_VALUE = 1
    Public FALSE_VALUE = 0
    Public RegRecordCount As Integer = 20
    Public ProgPath As String = FnPath.GetFilePath("~/")

    ''' <summary>
    ''' The values are distinct powers of two, so they combine with Or and test with And:
    ''' Add_edit_user Or Delete_user is 12, and 12 And Delete_user is 8, which is nonzero. No value
    ''' here uses 32 or 64.
    ''' </summary>
    Public Add_edit_group As Integer = 1
    Public Delete_group As Integer = 2
    Public Add_edit_user As Integer = 4
    Public Delete_user As Integer = 8
    Public Edit_permissions As Integer = 16
    Public Log_in_user As Integer = 128

    Public AppVer As String = "4.0.35"
    Public AppNameA As String = "نظام الحضور والانصراف"
    Public AppNameE As String = "ObneDex System"
    Public Registration_count As Integer = 120

    Public Sub UpdateLogUserActivity(ByVal pUser_id As Integer, ByVal op_Security As Integer, ByVal pRemarks As String)

    End Sub

    ''' <summary>
    ''' Returns True only for a non-blank string whose every character is a digit. "00123" passes
    ''' with its leading zeros kept, "12A" fails at the third character, and " 12" fails because a
    ''' lone space does not parse. No length limit is checked here.
    ''' </summary>
    Public Function BadgeOk(ByVal Badge As String) As Boolean
        Dim n As Integer, I As Integer
        If Trim(Badge) = "" Then
            BadgeOk = False
            Exit Function
        End If
        For I = 0 To Badge.Length - 1
            ' The Char is widened to a one-character String for TryParse; the parsed n is not
            ' used.
            If Not Integer.TryParse(Badge.Chars(I), n) Then
                BadgeOk = False
                Exit Function
            End If
        Next
        BadgeOk = True
    End Function

    ''' <summary>
    ''' Returns the Integer date unchanged; convert_Date_ below takes a Date instead and gets its
    ''' Integer through T11.DateToInt.
    ''' </summary>
    Function convert_Date(ByVal pDate As Integer) As Integer
        Return pDate

    End Function

    Function convert_Date_(ByVal pDate As Date) As Integer
        Return T11.DateToInt(pDate)

    End Function
    ''' <summary>
    ''' Computes the standard reflected CRC-32 of a file (polynomial &amp;HEDB88320, start value all
    ''' ones, final bitwise Not) in 4096-byte reads. The result comes back as uppercase hex from
    ''' Hex, which drops leading zeros, so a checksum of &amp;H00AB12CD returns "AB12CD". The check
    ''' input "123456789" gives "CBF43926". Any failure, such as a missing or locked file, returns
    ''' "" instead of throwing.
    ''' </summary>
    Public Function GetCRC32(ByVal sFileName As String) As String

        Try
            Using fs As New System.IO.FileStream(sFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, 8192)
            ' &HFFFFFFFF is -1 as an Integer, so every bit starts set.
            Dim CRC32Result As Integer = &HFFFFFFFF
            ' VB array bounds give the upper index, so Buffer has 4097 slots and CRC32Table has
            ' 257; only the first 4096 and 256 are used.
            Dim Buffer(4096) As Byte
            Dim ReadSize As Integer = 4096
            Dim Count As Integer = fs.Read(Buffer, 0, ReadSize)
            Dim CRC32Table(256) As Integer
            Dim DWPolynomial As Integer = &HEDB88320
            Dim DWCRC As Integer
            Dim I, J, n As Integer

            'Create CRC32 Table
            For I = 0 To 255
                DWCRC = I
                For J = 8 To 1 Step -1
                    If (DWCRC And 1) <> 0 Then
                        ' \ on a signed Integer keeps the sign, so the low bit is cleared first to
                        ' make the division exact and the sign bit is masked off afterwards, which
                        ' together form a logical shift right by one: -2 \ 2 is -1, and -1 And
                        ' &H7FFFFFFF is &H7FFFFFFF.
                        DWCRC = ((DWCRC And &HFFFFFFFE) \ 2) And &H7FFFFFFF
                        DWCRC = DWCRC Xor DWPolynomial
                    Else
                        DWCRC = ((DWCRC And &HFFFFFFFE) \ 2) And &H7FFFFFFF
                    End If
                Next

                CRC32Table(I) = DWCRC
            Next

            'Calculate CRC32 Hash
            Do While (Count > 0)
                For I = 0 To Count - 1

                    ' The low byte of the running CRC XORed with the next data byte, so the table
                    ' index is always 0 to 255.
                    n = ((CRC32Result And &HFF) Xor Buffer(I))
                    ' &HFFFFFF00 is -256 as an Integer, and the final &HFFFFFF mask clears the top
                    ' byte that the signed division fills with the sign.
                    CRC32Result = ((CRC32Result And &HFFFFFF00) \ &H100) And &HFFFFFF       ' nasty shr 8 with vb :/
                    CRC32Result = CRC32Result Xor CRC32Table(n)
                Next
                ' Only Count bytes are hashed on each pass, so a short final read mixes in no
                ' stale bytes. A Count of 0 at end of file ends the loop, and an empty file
                ' returns Hex(Not -1), which is "0".
                Count = fs.Read(Buffer, 0, ReadSize)
            Loop
            Return Hex(Not (CRC32Result))
            End Using
        Catch ex As Exception
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' Changes StrWhere only when an employee is logged in. A non-manager is limited to their own
    ''' Emp_id, with EMpTable and a dot in front when EMpTable is non-empty, as in "E.Emp_id = "
    ''' followed by the id text. A manager gets a group filter when ManagedGroupID is above 0, and
    ''' otherwise a Firm_id list from DeptCRI. Both manager forms name the Employees table directly,
    ''' so the query must expose it under that name.
    ''' </summary>
    Public Sub SetEmpCRI(ByRef StrWhere As String, ByVal EMpTable As String)
        If EmployeeLogin Then
            If Not UserSec.secEmp_.ISManager Then
                AddTo(IIf(EMpTable <> "", EMpTable & ".", "") + "Emp_id = " + CurrToStr(UserSec.secEmp_.Emp_ID), StrWhere, True)
            ElseIf EmployeeLogin And (UserSec.secEmp_.ISManager) Then
                If UserSec.secEmp_.ManagedGroupID > 0 Then
                    AddTo("Employees.Group_id = " & IntToStr(UserSec.secEmp_.ManagedGroupID), StrWhere, True)
                Else
                    ' DeptCRI is placed as-is between the parentheses, so it must already be a
                    ' comma-separated list of ids.
                    AddTo("Employees.Firm_id in  (" & UserSec.secEmp_.DeptCRI & ")", StrWhere, True)
                End If

            End If
        End If
    End Sub
    Public Sub FillTimeandDateParameters(ByRef STR As String)

        STR = StringReplace_(STR, "@2", "0")
        If Setupdata.UseHijri Then
            STR = StringReplace_(STR, "@9", "1")
        Else
            STR = StringReplace_(STR, "@9", "0")
        End If
        If IsArabic() Then
            STR = StringReplace_(STR, "@1", "1")
        Else
            STR = StringReplace_(STR, "@1", "0")
        End If

    End Sub

    ''' <summary>
    ''' Collects hardware and OS details through WMI once, in the constructor, and the properties
    ''' return the stored strings typed as Object. Each query loop keeps the last instance it sees,
    ''' so on a machine with two disks m_DiskDriveID holds the second disk's caption. A class with
    ''' no instances leaves its field Nothing.
    ''' </summary>
    Public Class clsWMI

        Private objOS As ManagementObjectSearcher
        Private objCS As ManagementObjectSearcher
        Private objMgmt As ManagementObject

        Private m_strComputerName As String
        Private m_strManufacturer As String
        Private m_StrModel As String
        Private m_strOSName As String
        Private m_strOSVersion As String
        Private m_strSystemType As String
        Private m_strTPM As String
        Private m_strWindowsDir As String
     
        Private m_serialnumber As String
        Private m_boisVersion As String
        Private m_boisCaption As String
        Private m_ProcessorID As String
        Private m_DiskDriveID As String
        Private m_BaseBoardserialnumber As String
        Private Serial As String
        Public Sub New()
            'BoisSerial
            Dim query As New SelectQuery("Win32_bios")
            Dim scope As New ManagementObjectSearcher(query)
            Dim managementObject As New ManagementObject
            Dim managementObjects As ManagementObjectCollection = scope.Get
            For Each managementObject In managementObjects
                'Return data property.
                m_serialnumber = CStr(managementObject.Item("serialnumber").ToString())
                m_boisVersion = CStr(managementObject.Item("version").ToString())
                m_boisCaption = CStr(managementObject.Item("Caption").ToString())
            Next

            'ProcessorID
            query = New SelectQuery("Win32_Processor")
            scope = New ManagementObjectSearcher(query)
            managementObject = New ManagementObject
            managementObjects = scope.Get
            For Each managementObject In managementObjects
                'Return data property.
                m_ProcessorID = CStr(managementObject.Item("ProcessorID").ToString())

            Next

            'Disk Drive
            query = New SelectQuery("Win32_DiskDrive")
            scope = New ManagementObjectSearcher(query)
            managementObject = New ManagementObject
            managementObjects = scope.Get
            For Each managementObject In managementObjects
                'Return data property.
                m_DiskDriveID = CStr(managementObject.Item("Caption").ToString())

            Next
            ' Baseboard
            query = New SelectQuery("Win32_BaseBoard")
            scope = New ManagementObjectSearcher(query)
            managementObject = New ManagementObject
            managementObjects = scope.Get
            For Each managementObject In managementObjects
                'Return data property.
                m_BaseBoardserialnumber = CStr(managementObject.Item("SerialNumber").ToString())

            Next


            ' Joins four collected values in a fixed order: BIOS caption, processor id, disk
            ' caption, then baseboard serial.
            Serial = m_boisCaption + m_ProcessorID + m_DiskDriveID + m_BaseBoardserialnumber
            objOS = New ManagementObjectSearcher( _
                "SELECT * FROM Win32_OperatingSystem")
            objCS = New ManagementObjectSearcher( _
                "SELECT * FROM Win32_ComputerSystem")

            For Each objMgmt In objOS.Get
                m_strOSName = objMgmt.Item("name").ToString()
                m_strOSVersion = objMgmt.Item("version").ToString()
                m_strComputerName = objMgmt.Item("csname").ToString()
                m_strWindowsDir = objMgmt.Item("windowsdirectory").ToString()
            Next

            For Each objMgmt In objCS.Get
                m_strManufacturer = objMgmt.Item("manufacturer").ToString()
                m_StrModel = objMgmt.Item("model").ToString()
                m_strSystemType = objMgmt.Item("systemtype").ToString()
                m_strTPM = objMgmt.Item("totalphysicalmemory").ToString()
            Next

        End Sub

        Public ReadOnly Property ComputerName() As Object
            Get
                Return m_strComputerName
            End Get
        End Property
        Public ReadOnly Property BoisSerial() As Object
            Get
                Return m_serialnumber
            End Get
        End Property
        Public ReadOnly Property BoisVersion() As Object
            Get
                Return m_boisVersion
            End Get
        End Property

        Public ReadOnly Property Manufacturer() As Object
            Get
                Return m_strManufacturer
            End Get
        End Property

        Public ReadOnly Property Model() As Object
            Get
                Return m_StrModel
            End Get
        End Property

        Public ReadOnly Property OsName() As Object
            Get
                Return m_strOSName
            End Get
        End Property

        Public ReadOnly Property OSVersion() As Object
            Get
                Return m_strOSVersion
            End Get
        End Property

        Public ReadOnly Property SystemType() As Object
            Get
                Return m_strSystemType
            End Get
        End Property

        Public ReadOnly Property TotalPhysicalMemory() As Object
            Get
                Return m_strTPM
            End Get
        End Property

        Public ReadOnly Property WindowsDirectory() As Object
            Get
                Return m_strWindowsDir
            End Get
        End Property
    End Class

    ''' <summary>The text of a grid cell as typed: decoded, and "" for an empty cell (&amp;nbsp;).</summary>
    Public Function CellText(ByVal cell As System.Web.UI.WebControls.TableCell) As String
        ' The Replace runs before HtmlDecode because decoding first would turn the entity into a
        ' non-breaking space character that Replace no longer matches.
        Return HttpUtility.HtmlDecode(cell.Text.Replace("&nbsp;", ""))
    End Function

End Module
