Imports System.IO
Imports System.Globalization

''' <summary>
''' General helpers shared by every page and class: conversions, dates kept as yyyymmdd integers
''' (Gregorian, or Hijri in Umm al-Qura reckoning when the year is 1300-1500), times kept as
''' minutes after midnight, tokens, files, bilingual text, the report loader and the
''' registration check.
''' </summary>
Module T11

    Public Enum errlog
        InfoLog = 1
    End Enum

    ''' <summary>Clock link types as stored in Clocks.LinkType.</summary>
    Public Enum Conn_LinkType
        Direct = 0
        Modem = 1
        TCPIP = 2
    End Enum

    Public Const OneDayMIns As Integer = 1440

    ' Delphi's day zero; IntToDate and StrToDate return it for a value that is not a date.
    Private ReadOnly ZeroDate As Date = New Date(1899, 12, 30)
    Private ReadOnly Hijri As New UmAlQuraCalendar()
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Const CryptKey As String = "ObneDex"

    '------------------------------------------------------------ conversions
    Public Function IIf(ByVal Expression As Boolean, ByVal TruePart As Object, ByVal FalsePart As Object) As Object
        Return Interaction.IIf(Expression, TruePart, FalsePart)
    End Function

    Public Function Asstring(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        Return Convert.ToString(Value, Inv)
    End Function

    Public Function AsstringF(ByVal Value As Object) As String
        Return Asstring(Value)
    End Function

    Public Function AsFloat(ByVal Value As Object) As Double
        If Value Is Nothing OrElse IsDBNull(Value) Then Return 0
        If TypeOf Value Is Boolean Then Return If(CBool(Value), 1, 0)
        Dim D As Double
        If Double.TryParse(Trim(Convert.ToString(Value, Inv)), NumberStyles.Float, Inv, D) Then Return D
        Return 0
    End Function

    Public Function AsFloat_(ByVal Value As Object) As Double
        Return AsFloat(Value)
    End Function

    Public Function AscurrencyF(ByVal Value As Object) As Double
        Return AsFloat(Value)
    End Function

    Public Function StrToCurr(ByVal S As String) As Double
        Return AsFloat(S)
    End Function

    ''' <summary>Nothing, DBNull and text that is not a number give 0; a fraction is cut off.</summary>
    Public Function AsIntegerF(ByVal Value As Object) As Integer
        Return CInt(Math.Truncate(AsFloat(Value)))
    End Function

    Public Function AsInteger(ByVal Value As Object) As Integer
        Return AsIntegerF(Value)
    End Function

    Public Function StrToInt(ByVal S As String) As Integer
        Return AsIntegerF(S)
    End Function

    Public Function IsInteger(ByVal S As String) As Boolean
        Dim I As Integer
        Return Integer.TryParse(Trim(S), NumberStyles.Integer, Inv, I)
    End Function

    Public Function AsBooleanF(ByVal Value As Object) As Boolean
        If Value Is Nothing OrElse IsDBNull(Value) Then Return False
        If TypeOf Value Is Boolean Then Return CBool(Value)
        Dim S As String = Trim(Convert.ToString(Value, Inv))
        If String.Compare(S, "True", True) = 0 Then Return True
        Return AsFloat(S) <> 0
    End Function

    Public Function IntToStr(ByVal Value As Long) As String
        Return Value.ToString(Inv)
    End Function

    Public Function IntAsStrF(ByVal Value As Object) As String
        Return IntToStr(AsIntegerF(Value))
    End Function

    Public Function CurrToStr(ByVal Value As Double) As String
        Return Value.ToString(Inv)
    End Function

    Public Function currAsStrF(ByVal Value As Object) As String
        Return CurrToStr(AscurrencyF(Value))
    End Function

    ''' <summary>The number padded with leading zeros to Digits characters.</summary>
    Public Function Int2Str(ByVal Value As Long, ByVal Digits As Integer) As String
        Return IntToStr(Value).PadLeft(Math.Max(Digits, 0), "0"c)
    End Function

    ''' <summary>S with Count zeros put before it.</summary>
    Public Function Str2leftStr(ByVal S As String, ByVal Count As Integer) As String
        Return New String("0"c, Math.Max(Count, 0)) & S
    End Function

    Public Function IsEmpty(ByVal Value As Object) As Boolean
        Return Trim(Asstring(Value)) = ""
    End Function

    Public Function QuotedStr(ByVal S As String) As String
        Return "'" & Replace(S & "", "'", "''") & "'"
    End Function

    Public Function AsStringSQL(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return "Null"
        Return QuotedStr(Asstring(Value))
    End Function

    Public Function BoolSQLStr(ByVal Value As Boolean) As String
        Return If(Value, "1", "0")
    End Function

    Public Function IntStrtoSQLstr(ByVal S As String) As String
        Return IntToStr(AsIntegerF(S))
    End Function

    Public Function MaxIntValue(ByVal ParamArray Values() As Integer) As Integer
        Return Values.Max()
    End Function

    Public Sub Inc(ByRef X As Integer, Optional ByVal N As Integer = 1)
        X += N
    End Sub

    Public Sub Dec(ByRef X As Integer, Optional ByVal N As Integer = 1)
        X -= N
    End Sub

    Public Sub FillChar(ByRef Arr() As Byte, ByVal Count As Integer, ByVal Value As Byte)
        For I As Integer = 0 To Count - 1
            Arr(I) = Value
        Next
    End Sub

    '------------------------------------------------------------ strings and tokens
    ''' <summary>Count characters from the 1-based Index; parts outside S are left out.</summary>
    Public Function copy(ByVal S As String, ByVal Index As Integer, ByVal Count As Integer) As String
        If S Is Nothing OrElse Count <= 0 Then Return ""
        If Index < 1 Then
            Count += Index - 1
            Index = 1
        End If
        If Index > S.Length OrElse Count <= 0 Then Return ""
        Return S.Substring(Index - 1, Math.Min(Count, S.Length - Index + 1))
    End Function

    Public Function StringReplace_(ByVal S As String, ByVal OldPattern As String, ByVal NewPattern As String) As String
        If String.IsNullOrEmpty(S) OrElse String.IsNullOrEmpty(OldPattern) Then Return S & ""
        Return S.Replace(OldPattern, NewPattern)
    End Function

    Public Function CompareText(ByVal S1 As String, ByVal S2 As String) As Integer
        Return String.Compare(S1, S2, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Returns the text before the first Separator and leaves in S what follows it; with no
    ''' Separator the whole of S is returned and S becomes empty.
    ''' </summary>
    Public Function GetToken(ByRef S As String, ByVal Separator As String) As String
        Dim P As Integer = If(S Is Nothing OrElse Separator = "", -1, S.IndexOf(Separator, StringComparison.Ordinal))
        If P < 0 Then
            GetToken = S & ""
            S = ""
        Else
            GetToken = S.Substring(0, P)
            S = S.Substring(P + Separator.Length)
        End If
    End Function

    ''' <summary>Like GetToken, on any of Separators, skipping separators before the token.</summary>
    Public Function GetToken_(ByRef S As String, ByVal Separators() As Char) As String
        S = (S & "").TrimStart(Separators)
        Dim P As Integer = S.IndexOfAny(Separators)
        If P < 0 Then
            GetToken_ = S
            S = ""
        Else
            GetToken_ = S.Substring(0, P)
            S = S.Substring(P + 1)
        End If
    End Function

    ''' <summary>How many non-empty tokens Separators split S into.</summary>
    Public Function TokenCount(ByVal S As String, ByVal Separators() As Char) As Integer
        Return (S & "").Split(Separators, StringSplitOptions.RemoveEmptyEntries).Length
    End Function

    ''' <summary>Every field between separators, empty ones included, so fields keep their position.</summary>
    Public Function GetTokens(ByVal S As String, ByVal Separator As Char) As List(Of String)
        Return New List(Of String)((S & "").Split(Separator))
    End Function

    Public Function ArrayofcharTostring(ByVal Chars() As Char) As String
        Return New String(Chars)
    End Function

    ''' <summary>Adds Text to Where as one more bracketed condition, joined by And or else by Or.</summary>
    Public Sub AddTo(ByVal Text As String, ByRef Where As String, ByVal AndJoin As Boolean)
        If Trim(Text) = "" Then Exit Sub
        If Trim(Where) <> "" Then Where = Where & If(AndJoin, " And ", " Or ")
        Where = Where & "(" & Text & ")"
    End Sub

    '------------------------------------------------------------ bilingual text
    Public Function BiMsg(ByVal ArabicText As String, ByVal EnglishText As String) As String
        Return If(IsArabic(), ArabicText, EnglishText)
    End Function

    Public Function BiStr(ByVal ArabicText As String, ByVal EnglishText As String) As String
        Return BiMsg(ArabicText, EnglishText)
    End Function

    ''' <summary>
    ''' Encrypted text is "~" and four hex digits per character, each character mixed with the
    ''' key. Text without that form is taken as plain and comes back unchanged, so typed entries
    ''' and plain stored values pass through DecryptStr as they are.
    ''' </summary>
    Public Function EncryptStr(ByVal S As String) As String
        If String.IsNullOrEmpty(S) Then Return ""
        Dim R As New StringBuilder("~")
        For I As Integer = 0 To S.Length - 1
            R.Append((AscW(S(I)) Xor AscW(CryptKey(I Mod CryptKey.Length)) Xor (I * 7 And &HFF)).ToString("X4"))
        Next
        Return R.ToString()
    End Function

    Public Function DecryptStr(ByVal S As String) As String
        If Not IsEncrypted(S) Then Return S & ""
        Dim R As New StringBuilder()
        For I As Integer = 0 To (S.Length - 1) \ 4 - 1
            Dim Code As Integer = Integer.Parse(S.Substring(1 + I * 4, 4), NumberStyles.HexNumber)
            R.Append(ChrW(Code Xor AscW(CryptKey(I Mod CryptKey.Length)) Xor (I * 7 And &HFF)))
        Next
        Return R.ToString()
    End Function

    Private Function IsEncrypted(ByVal S As String) As Boolean
        Dim I As Integer
        Return S IsNot Nothing AndAlso S.Length > 1 AndAlso S(0) = "~"c AndAlso (S.Length - 1) Mod 4 = 0 AndAlso
            Enumerable.Range(0, (S.Length - 1) \ 4).All(Function(K) Integer.TryParse(S.Substring(1 + K * 4, 4), NumberStyles.HexNumber, Inv, I))
    End Function

    '------------------------------------------------------------ dates (yyyymmdd integers)
    Public Function DateToInt(ByVal D As Date) As Integer
        Return D.Year * 10000 + D.Month * 100 + D.Day
    End Function

    Public Function DateToInteger(ByVal D As Date) As Integer
        Return DateToInt(D)
    End Function

    Public Function DateEncode(ByVal Year As Integer, ByVal Month As Integer, ByVal Day As Integer) As Integer
        Return Year * 10000 + Month * 100 + Day
    End Function

    ''' <summary>The date of a yyyymmdd integer; one that is no date gives 30/12/1899.</summary>
    Public Function IntToDate(ByVal ADate As Integer) As Date
        Dim Y As Integer = ADate \ 10000, M As Integer = (ADate \ 100) Mod 100, D As Integer = ADate Mod 100
        If Y < 1 OrElse Y > 9999 OrElse M < 1 OrElse M > 12 OrElse D < 1 OrElse D > Date.DaysInMonth(Y, M) Then Return ZeroDate
        Return New Date(Y, M, D)
    End Function

    Public Function EncodeDate(ByVal Year As Integer, ByVal Month As Integer, ByVal Day As Integer) As Date
        Return New Date(Year, Month, Day)
    End Function

    Public Sub DecodeDate(ByVal D As Date, ByRef Year As Integer, ByRef Month As Integer, ByRef Day As Integer)
        Year = D.Year
        Month = D.Month
        Day = D.Day
    End Sub

    Public Function IsHijri(ByVal ADate As Integer) As Boolean
        Dim Y As Integer = ADate \ 10000
        Return Y >= 1300 AndAlso Y <= 1500
    End Function

    ''' <summary>
    ''' Gregorian yyyymmdd to Hijri yyyymmdd and Hijri back to Gregorian; 0 where the date has no
    ''' counterpart in the calendar's range.
    ''' </summary>
    Public Function ConvertDate(ByVal ADate As Integer) As Integer
        Try
            If IsHijri(ADate) Then
                Return DateToInt(Hijri.ToDateTime(ADate \ 10000, (ADate \ 100) Mod 100, ADate Mod 100, 0, 0, 0, 0))
            End If
            Dim D As Date = IntToDate(ADate)
            Return DateEncode(Hijri.GetYear(D), Hijri.GetMonth(D), Hijri.GetDayOfMonth(D))
        Catch ex As ArgumentOutOfRangeException
            Return 0
        End Try
    End Function

    ''' <summary>"dd/mm/yyyy" of a yyyymmdd integer (Gregorian or Hijri alike); "" for 0. Also called as n.DateToString.</summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function DateToString(ByVal ADate As Integer) As String
        If ADate = 0 Then Return ""
        Return (ADate Mod 100).ToString("00") & "/" & ((ADate \ 100) Mod 100).ToString("00") & "/" & (ADate \ 10000).ToString("0000")
    End Function

    Public Function DateToDashString(ByVal ADate As Integer) As String
        Return DateToString(ADate).Replace("/", "-")
    End Function

    ''' <summary>
    ''' Reads "dd/mm/yyyy" or "yyyy/mm/dd" (also with "-" or "."), or a stored yyyymmdd. A Hijri year gives the
    ''' Gregorian date of that Hijri day. Text that is no date gives 30/12/1899.
    ''' </summary>
    Public Function StrToDate(ByVal S As String) As Date
        Dim Parts() As String = Trim(S & "").Split("/"c, "-"c, "."c)
        If Parts.Length = 1 AndAlso IsInteger(Parts(0)) Then Return IntToDate(CInt(Parts(0)))
        If Parts.Length <> 3 OrElse Not Parts.All(AddressOf IsInteger) Then Return ZeroDate
        Dim N As Integer = If(Parts(0).Length = 4, DateEncode(CInt(Parts(0)), CInt(Parts(1)), CInt(Parts(2))),
                                                   DateEncode(CInt(Parts(2)), CInt(Parts(1)), CInt(Parts(0))))
        If IsHijri(N) Then N = ConvertDate(N)
        Return IntToDate(N)
    End Function

    Public Function StringToDate(ByVal S As String) As Date
        Return StrToDate(S)
    End Function

    Public Function DateToWords(ByVal ADate As Integer) As String
        Return IntToDate(ADate).ToString("dddd dd MMMM yyyy", CultureInfo.GetCultureInfo(If(IsArabic(), "ar-EG", "en-GB")))
    End Function

    Public Function IncDay(ByVal D As Date, ByVal Days As Integer) As Date
        Return D.AddDays(Days)
    End Function

    Public Function YearOf(ByVal D As Date) As Integer
        Return D.Year
    End Function

    Public Function MonthOf(ByVal D As Date) As Integer
        Return D.Month
    End Function

    Public Function DaysInAMonth(ByVal Year As Integer, ByVal Month As Integer) As Integer
        Return Date.DaysInMonth(Year, Month)
    End Function

    Public Function DaysBetweeni(ByVal Date1 As Integer, ByVal Date2 As Integer) As Integer
        Return Math.Abs((IntToDate(Date2) - IntToDate(Date1)).Days)
    End Function

    ''' <summary>1 for Sunday to 7 for Saturday.</summary>
    Public Function DayOfWeek(ByVal D As Date) As Integer
        Return CInt(D.DayOfWeek) + 1
    End Function

    Public Function nDayofWeek(ByVal D As Date) As Integer
        Return DayOfWeek(D)
    End Function

    ''' <summary>The schedule day (Times_b.Day_id) of a yyyymmdd date: 1 for Saturday to 7 for Friday.</summary>
    Public Function nDay_of_Week(ByVal ADate As Integer) As Integer
        Return DayOfWeek(IntToDate(ADate)) Mod 7 + 1
    End Function

    '------------------------------------------------------------ times (minutes after midnight)
    ''' <summary>The time of "hh:mm" or "hh:mm:ss" on 30/12/1899; text that is no time gives midnight.</summary>
    Public Function STrToTime(ByVal S As String) As Date
        Dim Parts() As String = Trim(S & "").Split(":"c)
        If Parts.Length < 2 OrElse Parts.Length > 3 OrElse Not Parts.All(AddressOf IsInteger) Then Return ZeroDate
        Return ZeroDate.AddHours(CInt(Parts(0))).AddMinutes(CInt(Parts(1))).AddSeconds(If(Parts.Length = 3, CInt(Parts(2)), 0))
    End Function

    ''' <summary>The time of day as hhmm, 08:30 giving 830.</summary>
    Public Function TimeToInt(ByVal T As Date) As Integer
        Return T.Hour * 100 + T.Minute
    End Function

    ''' <summary>An hhmm time as minutes after midnight, 830 giving 510.</summary>
    Public Function TimeToMinIndex(ByVal T As Integer) As Integer
        Return (T \ 100) * 60 + T Mod 100
    End Function

    Public Function IncMinute(ByVal T As Date, ByVal Minutes As Integer) As Date
        Return T.AddMinutes(Minutes)
    End Function

    ''' <summary>Minutes from T1 on to T2; a T2 before T1 is taken as the next day.</summary>
    Public Function MinBetween(ByVal T1 As Date, ByVal T2 As Date) As Integer
        Dim M As Integer = (TimeToMinIndex(TimeToInt(T2)) - TimeToMinIndex(TimeToInt(T1)))
        Return If(M < 0, M + OneDayMIns, M)
    End Function

    ''' <summary>A number of minutes as "hh:mm"; hours go past 24 ("25:30" for 1530).</summary>
    Public Function Time2Str(ByVal Minutes As Integer) As String
        Return If(Minutes < 0, "-", "") & (Math.Abs(Minutes) \ 60).ToString("00") & ":" & (Math.Abs(Minutes) Mod 60).ToString("00")
    End Function

    ''' <summary>A number of minutes as "hh:mm"; durations go past 24 hours ("48:00" for 2880).</summary>
    Public Function IntToTimeString(ByVal Minutes As Integer) As String
        Return Time2Str(Minutes)
    End Function

    Public Function MinIndexStrToTimestr(ByVal S As String) As String
        If IsEmpty(S) Then Return ""
        Return IntToTimeString(AsIntegerF(S))
    End Function

    Public Function TimestrToMinIndexStr(ByVal S As String) As String
        Return IntToStr(TimeToMinIndex(TimeToInt(STrToTime(S))))
    End Function

    '------------------------------------------------------------ files
    Public Function FileExists(ByVal FileName As String) As Boolean
        Return File.Exists(FileName)
    End Function

    Public Function DeleteFile(ByVal FileName As String) As Boolean
        Try
            If Not File.Exists(FileName) Then Return False
            File.Delete(FileName)
            Return True
        Catch ex As Exception
            AddToLog("DeleteFile:" & ex.Message, errlog.InfoLog)
            Return False
        End Try
    End Function

    Public Function Delete_File_(ByVal FileName As String) As Boolean
        Return DeleteFile(FileName)
    End Function

    Public Sub CopyFile(ByVal FromFile As String, ByVal ToFile As String)
        File.Copy(FromFile, ToFile, True)
    End Sub

    Public Sub AddLineToFile(ByVal FileName As String, ByVal Line As String)
        File.AppendAllText(FileName, Line & vbCrLf, Encoding.Default)
    End Sub

    Public Sub WriteToFile(ByVal FileName As String, ByVal Lines As List(Of String))
        File.WriteAllLines(FileName, Lines, Encoding.Default)
    End Sub

    Public Function FileTotalLines(ByVal FileName As String) As Integer
        If Not File.Exists(FileName) Then Return 0
        Return File.ReadLines(FileName).Count()
    End Function

    ' Paths here are written with "\" and run with "/"; both end a folder name.
    Private Function NameStart(ByVal FileName As String) As Integer
        Return FileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1
    End Function

    Public Function ExtractFilePath(ByVal FileName As String) As String
        Return FileName.Substring(0, NameStart(FileName))
    End Function

    Public Function ExtractFileName(ByVal FileName As String) As String
        Return FileName.Substring(NameStart(FileName))
    End Function

    Public Function ExtractFileExt(ByVal FileName As String) As String
        Dim P As Integer = FileName.LastIndexOf("."c)
        Return If(P < NameStart(FileName), "", FileName.Substring(P))
    End Function

    Public Function ChangeFileExt(ByVal FileName As String, ByVal Extension As String) As String
        Return FileName.Substring(0, FileName.Length - ExtractFileExt(FileName).Length) & Extension
    End Function

    ''' <summary>Only Windows keeps 8.3 short names; elsewhere the path is its own short form.</summary>
    Public Function ExtractShortPathName(ByVal PathName As String) As String
        Return PathName
    End Function

    ''' <summary>A new file name, unique to this moment, with Extension added.</summary>
    Public Function GenFilename(Optional ByVal Extension As String = "") As String
        Return Date.Now.ToString("yyyyMMdd_HHmmss_", Inv) & Guid.NewGuid().ToString("N").Substring(0, 8) & Extension
    End Function

    ''' <summary>Runs the program, waits for it to end and returns its exit code; -1 when it cannot start.</summary>
    Public Function ExecuteandWait(ByVal FileName As String, ByVal Arguments As String) As Integer
        Try
            Using P As Process = Process.Start(FileName, Arguments)
                P.WaitForExit()
                Return P.ExitCode
            End Using
        Catch ex As Exception
            AddToLog("ExecuteandWait:" & FileName & ":" & ex.Message, errlog.InfoLog)
            Return -1
        End Try
    End Function

    ''' <summary>Appends a dated line to AppLog.txt beside the ini (DBScript); logging never raises an error itself.</summary>
    Public Sub AddToLog(ByVal Msg As String, Optional ByVal Level As Integer = 0)
        Try
            AddLineToFile(ExtractFilePath(Defaultinipath) & "AppLog.txt", Date.Now.ToString("yyyy-MM-dd HH:mm:ss", Inv) & " [" & IntToStr(Level) & "] " & Msg)
        Catch
        End Try
    End Sub

    '------------------------------------------------------------ session, reports, registration
    Public Function GetSessionVarDatatable(ByVal Name As String) As DataTable
        Return TryCast(HttpContext.Current.Session(Name), DataTable)
    End Function

    Public Function GetSessionVarVarLisT(ByVal Name As String) As GenTypes.TVarRec
        Dim V As Object = HttpContext.Current.Session(Name)
        If TypeOf V Is GenTypes.TVarRec Then Return CType(V, GenTypes.TVarRec)
        Return New GenTypes.TVarRec With {.NameLisT = New List(Of String), .VarLisT = New List(Of String)}
    End Function

    ''' <summary>
    ''' Loads Files/Reports/RepName.frx into Rep (a new report when Rep is Nothing) and gives it
    ''' each name of VarList with its value, plus IsArabic and Landscape. False, and a log line,
    ''' when the file is missing or cannot be loaded.
    ''' </summary>
    Public Function LoadRep_2(ByRef Rep As FastReport.Report, ByVal RepName As String, ByVal VarList As GenTypes.TVarRec, Optional ByVal Landscape As Boolean = False, Optional ByVal IsArabic As Boolean = False) As Boolean
        Dim FileName As String = ReportDataPath & RepName & ".frx"
        Try
            If Not File.Exists(FileName) Then
                AddToLog("LoadRep_2: no report " & FileName, errlog.InfoLog)
                Return False
            End If
            If Rep Is Nothing Then Rep = New FastReport.Report()
            Rep.Load(FileName)
            If VarList.NameLisT IsNot Nothing Then
                For I As Integer = 0 To VarList.NameLisT.Count - 1
                    Rep.SetParameterValue(VarList.NameLisT(I), VarList.VarLisT(I))
                Next
            End If
            Rep.SetParameterValue("IsArabic", IsArabic)
            Rep.SetParameterValue("Landscape", Landscape)
            Return True
        Catch ex As Exception
            AddToLog("LoadRep_2:" & RepName & ":" & ex.Message, errlog.InfoLog)
            Return False
        End Try
    End Function

    ''' <summary>This machine's identity as 8 hex digits in two groups, from its BIOS and name.</summary>
    Public Function GetAppSerial() As String
        Dim Id As String
        Try
            Dim W As New clsWMI()
            Id = Asstring(W.BoisSerial) & Asstring(W.ComputerName)
        Catch ex As Exception
            Id = Environment.MachineName
        End Try
        Dim H As UInteger = 2166136261UI
        For Each C As Char In Id
            H = CUInt((CULng(H Xor CUInt(AscW(C))) * 16777619UL) And &HFFFFFFFFUL)
        Next
        Dim S As String = H.ToString("X8")
        Return S.Substring(0, 4) & "-" & S.Substring(4)
    End Function

    ''' <summary>
    ''' True only when the access key saved in the ini is the one the key generator gives for this
    ''' machine's serial.
    ''' </summary>
    Public Function IsRegistered() As Boolean
        Dim AccessKey As String = "", OwnerName As String = ""
        GetKeyStr(AccessKey, OwnerName)
        If AccessKey = "" Then Return False
        Return AccessKey = SLGen.GetAccessKey(GetAppSerial(), 3755243355L)
    End Function

End Module
