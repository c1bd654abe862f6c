Imports System.Data.SqlClient
Imports System.Xml
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Collections.Generic
Imports System.Data.OleDb


''' <summary>
''' Shared data-access and settings helpers for an ASP.NET application backed by SQL Server.
''' Connection details, the per-user language and registration values are read from and written to
''' an INI file at Defaultinipath, and several query helpers fall back to the INI connection string
''' when no connection is supplied. Statements run either through Excute_SQL, which opens the
''' connection, runs one command and closes it again, or through adapter-based loaders that fill
''' DataSets, DataTables, views and web controls. The aggregate helpers DLookup, DCount, DMax, DMin,
''' DSum and DValid build a SELECT from table, field and criteria text and return the first cell of
''' the result. Most failures are logged through AddToLog and turned into Nothing, False or 0; two
''' loaders and AdapterOperation rethrow, and Excute_SQL and OpenRecordSet_ also put the message in
''' ErrorException.
''' </summary>
Module T11_AdoDB
    ''' <summary>
    ''' Holds the message of the most recent failure in Excute_SQL or OpenRecordSet_. Nothing resets
    ''' it on success, so callers should read it only right after one of those calls has failed.
    ''' </summary>
    Public ErrorException As String = ""
    Public Function GetConnectionString() As String
        Dim ini As New ObneDex.Ini.IniFile(Defaultinipath)
        Return ini.IniReadValue("DBconnection", "strConn")

    End Function
    ''' <summary>
    ''' The language is stored per user under a key built from the current user id, so user 7 reads
    ''' "Lang7" in the Language section. SaveLang writes the same key.
    ''' </summary>
    Public Function GetLang() As Integer
        Dim ini As New ObneDex.Ini.IniFile(Defaultinipath)
        Dim LangValue As String = ini.IniReadValue("Language", "Lang" & AsstringF(UserSec.UserData.User_id))
        Return AsIntegerF(LangValue)

    End Function
    ''' <summary>
    ''' Language code 1 means Arabic. A missing key yields whatever AsIntegerF makes of the empty
    ''' read.
    ''' </summary>
    Public Function IsArabic() As Boolean
        Return GetLang() = 1

    End Function
   
    ''' <summary>
    ''' Stores "1" for Arabic and "0" otherwise, which matches the test in IsArabic.
    ''' </summary>
    Public Sub SaveLang(ByVal isarabics As Boolean)
        Dim ini As New ObneDex.Ini.IniFile(Defaultinipath)
        ini.IniWriteValue("Language", "Lang" & AsstringF(UserSec.UserData.User_id), IIf(isarabics = True, "1", "0"))

    End Sub
   

    ''' <summary>
    ''' Reads the whole file into one string, then splits it on ';' and runs each piece as its own
    ''' command. It stops at the first empty piece or at the first statement that fails, and
    ''' statements already run are not undone. Because Excute_SQL closes the connection after each
    ''' statement, every statement reopens conn.
    ''' </summary>
    Public Sub ExcuteFileScript(ByVal Fname As String, ByVal conn As SqlConnection)


        Dim Filereader As System.IO.StreamReader
        Dim wrd As String = ""

        Filereader = My.Computer.FileSystem.OpenTextFileReader(Fname)
        Dim tmp As String = ""
        ' Each line is prefixed with a newline, so the text starts with a line break and keeps the
        ' original line breaks between statements.
        While Not Filereader.EndOfStream
            tmp = tmp & vbNewLine & Filereader.ReadLine
        End While
        Filereader.Close()
        Dim wrdtmp As String = ""
        Do
            wrd = GetToken(tmp, ";")
            If (wrd = "") Then Exit Do
            If ((Not Excute_SQL(conn, wrd))) Then Exit Sub

        Loop

    End Sub
    ''' <summary>
    ''' Builds an OLE DB connection string from the separate INI keys that SaveConnectionToINI
    ''' writes. It does not use strConn, so TableExists stays in step only while both forms are
    ''' saved together.
    ''' </summary>
    Public Function GetConnectionOleStr() As String
        Dim ServerName As String
        Dim UserName As String
        Dim UserPass As String
        Dim DBName As String

        Dim ini As New ObneDex.Ini.IniFile(Defaultinipath)
        ServerName = ini.IniReadValue("DBconnection", "ServerName")
        UserName = ini.IniReadValue("DBconnection", "UserName")
        UserPass = ini.IniReadValue("DBconnection", "UserPass")
        DBName = ini.IniReadValue("DBconnection", "DBName")

        Return "Provider=SQLOLEDB.1;User ID=" & UserName & ";Password=" & UserPass & ";Initial Catalog=" & DBName & ";" & "Data Source=" & ServerName & ";"

    End Function

    ''' <summary>
    ''' The strConn argument is always rebuilt from the other arguments before being stored. For
    ''' example, ServerName "srv", DBName "db" and IntegratedSecurity True give "data
    ''' source=srv;initial catalog=db;integrated security=SSPI;persist security info=True;packet
    ''' size=4096".
    ''' </summary>
    Public Sub SaveConnectionToINI(ByVal strConn As String, ByVal ServerName As String, ByVal UserName As String, ByVal UserPass As String, ByVal DBName As String, ByVal IntegratedSecurity As Boolean)
        Dim ini As New ObneDex.Ini.IniFile(Defaultinipath)
        If (IntegratedSecurity = False) Then
            strConn = "data source=" & ServerName & ";initial catalog=" & DBName & ";persist security info=False;Password=" & UserPass & ";User ID=" & UserName & ";packet size=4096"
        Else
            strConn = "data source=" & ServerName & ";initial catalog=" & DBName & ";integrated security=SSPI;persist security info=True;packet size=4096"

        End If
        ' The separate parts are saved as well, because GetConnectionOleStr builds its OLE DB
        ' string from them rather than from strConn.
        ini.IniWriteValue("DBconnection", "strConn", strConn)
        ini.IniWriteValue("DBconnection", "ServerName", ServerName)
        ini.IniWriteValue("DBconnection", "UserName", UserName)
        ini.IniWriteValue("DBconnection", "UserPass", UserPass)
        ini.IniWriteValue("DBconnection", "DBName", DBName)

    End Sub
   
    ''' <summary>
    ''' Both values pass through EncryptStr before they are written. GetKeyStr reads them back
    ''' through DecryptStr.
    ''' </summary>
    Public Sub SaveKeyINI(ByVal AccessKey As String, ByVal OwnerName As String)
        Dim ini As New ObneDex.Ini.IniFile(Defaultinipath)


        ini.IniWriteValue("Regteration", "AccessKey", EncryptStr(AccessKey))
        ini.IniWriteValue("Regteration", "OwnerName", EncryptStr(OwnerName))

    End Sub
    ''' <summary>
    ''' Returns both values through ByRef parameters, each decrypted after reading.
    ''' </summary>
    Public Sub GetKeyStr(ByRef AccessKey As String, ByRef OwnerName As String)
        Dim ini As New ObneDex.Ini.IniFile(Defaultinipath)
        AccessKey = ini.IniReadValue("Regteration", "AccessKey")
        AccessKey = DecryptStr(AccessKey)
        OwnerName = ini.IniReadValue("Regteration", "OwnerName")
        OwnerName = DecryptStr(OwnerName)

    End Sub
    Public Function GetConnectionStrLocaldb() As String

        Return LocalConnectDB
    End Function

    ''' <summary>
    ''' conn is passed ByVal, so a connection created here when conn is Nothing exists only inside
    ''' this call. The connection is opened if closed and, after a statement runs, it is closed
    ''' whether or not the statement succeeded. The result is True on success and False after the
    ''' error has been logged and copied to ErrorException.
    ''' </summary>
    Function Excute_SQL(ByVal conn As SqlConnection, ByVal SQL As String) As Boolean
        If (conn Is Nothing) Then
            InitConnection_2(conn, GetConnectionString())
        End If
        If (conn.State = ConnectionState.Closed) Then conn.Open()
        ' Text that is empty or only spaces counts as success and nothing is executed.
        If (Trim(SQL) = "") Then Return True
        Dim cmd As SqlCommand = conn.CreateCommand()
        cmd.CommandText = SQL
        Try
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            conn.Close()
            Return True
        Catch ex As Exception

            AddToLog("Excute_SQL:" & ex.Message & ":" & SQL, errlog.InfoLog)
            ErrorException = ex.Message
            cmd.Dispose()
            conn.Close()

            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs one statement on a new connection built from the INI connection string, since
    ''' Excute_SQL creates one when given Nothing.
    ''' </summary>
    Public Function Exec_S(ByVal SQL As String) As Boolean
        Return Excute_SQL(Nothing, SQL)

    End Function


    ''' <summary>
    ''' Replaces the caller's conn with a new, unopened SqlConnection. With IntegratedSecurity the
    ''' user name and password are ignored and Windows authentication is requested.
    ''' </summary>
    Sub InitConnection(ByRef conn As SqlConnection, ByVal ServerName As String, ByVal UserName As String, ByVal UserPass As String, _
                   ByVal DBName As String, Optional ByVal IntegratedSecurity As Boolean = False)

        Dim ConnectionStr As String
        If (IntegratedSecurity = False) Then
            ConnectionStr = "Persist Security Info=False;User ID=" & UserName & _
                       ";pwd=" & UserPass & _
                       ";Data Source=" & ServerName & _
                       ";Database=" & DBName & ";"

        Else
            ConnectionStr = "Persist Security Info=False;Integrated Security=SSPI;Data Source=" & ServerName & _
                      ";Database=" & DBName & ";"

        End If

        conn = New SqlConnection(ConnectionStr)

    End Sub

    ''' <summary>
    ''' Replaces conn with a new, unopened connection for the given string. Most helpers below use
    ''' it with GetConnectionString.
    ''' </summary>
    Public Sub InitConnection_2(ByRef conn As SqlConnection, ByVal strConn As String)

        conn = New SqlConnection(strConn)

    End Sub
    ''' <summary>
    ''' SqlDataAdapter.Fill opens a closed connection itself and closes it again, so conn need not
    ''' be open. Any failure is logged and Nothing is returned, so callers must check for Nothing
    ''' before reading Tables.
    ''' </summary>
    Public Function FillDatasetOneTable(ByVal conn As SqlConnection, ByVal SQL As String, ByVal strTable As String) As System.Data.DataSet
        Try


            If (conn Is Nothing) Then
                InitConnection_2(conn, GetConnectionString)
            End If

            Dim oda As New SqlDataAdapter(SQL, conn)
            Dim ds As New DataSet
            oda.Fill(ds, strTable)
            Return ds
        Catch ex As Exception
            AddToLog("FillDatasetOneTable:" & ex.Message, errlog.InfoLog)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' conn must not be Nothing. Each non-empty command text is attached to the adapter, which is
    ''' handed back ByRef so the caller can later call Update with the insert, update and delete
    ''' commands. Only the select command runs here; an empty select text makes Fill fail, which is
    ''' logged and gives Nothing.
    ''' </summary>
    Public Function FillOneTable(ByVal conn As SqlConnection, ByRef SqlDataAdapter1 As SqlDataAdapter, ByVal SelectCommand As String, ByVal InsertCommand As String, ByVal UpdateCommand As String, ByVal DeleteCommand As String, ByVal strTable As String) As System.Data.DataSet
        Try

            SqlDataAdapter1 = New System.Data.SqlClient.SqlDataAdapter()

            If (SelectCommand <> "") Then
                SqlDataAdapter1.SelectCommand = conn.CreateCommand()
                SqlDataAdapter1.SelectCommand.Connection = conn
                SqlDataAdapter1.SelectCommand.CommandText = SelectCommand
            End If
            If (UpdateCommand <> "") Then
                SqlDataAdapter1.UpdateCommand = conn.CreateCommand()
                SqlDataAdapter1.UpdateCommand.Connection = conn
                SqlDataAdapter1.UpdateCommand.CommandText = UpdateCommand
            End If
            If (InsertCommand <> "") Then
                SqlDataAdapter1.InsertCommand = conn.CreateCommand()
                SqlDataAdapter1.InsertCommand.Connection = conn
                SqlDataAdapter1.InsertCommand.CommandText = InsertCommand
            End If
            If (DeleteCommand <> "") Then
                SqlDataAdapter1.DeleteCommand = conn.CreateCommand()
                SqlDataAdapter1.DeleteCommand.Connection = conn
                SqlDataAdapter1.DeleteCommand.CommandText = DeleteCommand
            End If
            Dim ds As New DataSet
            SqlDataAdapter1.Fill(ds, strTable)
            Return ds
        Catch ex As Exception
            AddToLog("FillOneTable:" & ex.Message, errlog.InfoLog)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Only configures the data source control and runs no query. A control is created when none is
    ''' passed in, and the caller receives it through the ByRef parameter.
    ''' </summary>
    Public Sub FillSqlDataSourceTable(ByVal strConn As String, ByRef SqlDataSource1 As System.Web.UI.WebControls.SqlDataSource, ByVal SelectCommand As String, ByVal InsertCommand As String, ByVal UpdateCommand As String, ByVal DeleteCommand As String, ByVal strTable As String)
        Try
            Dim ds As DataSet = Nothing
            If SqlDataSource1 Is Nothing Then
                SqlDataSource1 = New System.Web.UI.WebControls.SqlDataSource()
            End If
            SqlDataSource1.ConnectionString = strConn
            SqlDataSource1.SelectCommand = SelectCommand
            SqlDataSource1.UpdateCommand = UpdateCommand
            SqlDataSource1.InsertCommand = InsertCommand
            SqlDataSource1.DeleteCommand = DeleteCommand


        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)

        End Try
    End Sub
    ''' <summary>
    ''' With AddtoDataSet False the caller's ds is replaced by a new DataSet. With True the table is
    ''' added to or merged into the existing ds, which must already exist. Errors are logged and
    ''' then rethrown.
    ''' </summary>
    Public Sub FillDatasetMultipleTable(ByVal conn As SqlConnection, ByRef ds As DataSet, ByVal SQL As String, ByVal strTable As String, _
                                            ByVal AddtoDataSet As Boolean)
        Try

            If (AddtoDataSet = False) Then
                Dim oda As New SqlDataAdapter(SQL, conn)
                ds = New DataSet
                oda.Fill(ds, strTable)
            Else
                Dim oda As New SqlDataAdapter(SQL, conn)
                oda.SelectCommand = New SqlCommand(SQL, conn)
                oda.Fill(ds, strTable)
            End If
        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same as FillDatasetMultipleTable, but a SqlCommandBuilder is attached to the adapter and
    ''' handed back. Its DataAdapter property gives access to the adapter, which can then generate
    ''' insert, update and delete commands from the select for a later Update.
    ''' </summary>
    Public Sub FillDatasetMultipleTableCommandBuilder(ByVal conn As SqlConnection, ByRef ds As DataSet, ByRef cmdBuilder As SqlCommandBuilder, ByVal SQL As String, ByVal strTable As String, _
                                           ByVal AddtoDataSet As Boolean)
        Try

            If (AddtoDataSet = False) Then
                Dim oda As New SqlDataAdapter(SQL, conn)
                cmdBuilder = New SqlCommandBuilder(oda)
                ds = New DataSet
                oda.Fill(ds, strTable)
            Else
                Dim oda As New SqlDataAdapter(SQL, conn)
                oda.SelectCommand = New SqlCommand(SQL, conn)
                cmdBuilder = New SqlCommandBuilder(oda)
                oda.Fill(ds, strTable)
            End If

        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Runs a query on a new INI-based connection and returns the first table. If
    ''' FillDatasetOneTable returns Nothing, reading Tables throws, and the exception is logged and
    ''' turned into Nothing.
    ''' </summary>
    Public Function OpenRecordSet(ByVal SQL As String) As System.Data.DataTable

        Try
            Dim conn As SqlConnection = Nothing, _
            ds As DataSet
            InitConnection_2(conn, GetConnectionString())
            ds = FillDatasetOneTable(conn, SQL, "tab0")
            Dim dt As DataTable = ds.Tables(0)
            conn.Close()
            Return dt
        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)
            Return Nothing

        End Try
    End Function
  

    ''' <summary>
    ''' conn is ByRef: one is created from the INI string when missing and is opened and left open
    ''' for the caller. The adapter is also handed back with a command builder attached, so the
    ''' caller can send changes to the filled table back with adapter.Update.
    ''' </summary>
    Public Function OpenRecordSet_(ByVal SQL As String, ByRef adapter As SqlDataAdapter, ByRef conn As SqlConnection, ByVal tblName As String) As DataSet
        Dim strconn As String = GetConnectionString()
        Dim ds As New DataSet
        Try
            If conn Is Nothing Then
                conn = New SqlConnection(strconn)
            End If
            If (conn.State = ConnectionState.Closed) Then conn.Open()
            adapter = New SqlDataAdapter(SQL, conn)
            Dim cmdB As New SqlCommandBuilder(adapter)
            ' AddWithKey loads primary key information with the data, which the command builder
            ' needs to generate update and delete commands. It also lets rows be found by key.
            adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adapter.Fill(ds, tblName)
            Return ds
        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)
            ErrorException = ex.Message
            Return Nothing

        End Try
    End Function
    ''' <summary>
    ''' An empty filter leaves every row of the table visible. Errors such as a bad filter
    ''' expression are logged, and dv may then be left unset.
    ''' </summary>
    Public Sub FillDataView(ByRef dv As DataView, ByVal ds As DataSet, ByVal strTable As String, ByVal Filter As String)
        Try
            dv = New DataView(ds.Tables(strTable))
            If (Not Filter = "") Then dv.RowFilter = Filter
        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)

        End Try
    End Sub

   
    ''' <summary>
    ''' OpType is matched without regard to case against "Insert", "Delete" and "Update". Any other
    ''' value opens the connection but runs nothing. A connection this method created is disposed in
    ''' Finally; one passed in by the caller is opened if needed and left open. Errors are logged
    ''' and rethrown.
    ''' </summary>
    Sub AdapterOperation(ByVal conn As SqlConnection, ByVal strSQL As String, ByVal OpType As String)
        Dim oda As New SqlDataAdapter
        Dim ownConn As Boolean = False
        Try
            If (conn Is Nothing) Then
                conn = New SqlConnection(GetConnectionString())
                ownConn = True
            End If
            If (conn.State = ConnectionState.Closed) Then conn.Open()

            If (OpType.ToUpper = "Insert".ToUpper) Then
                oda.InsertCommand = New SqlCommand(strSQL, conn)
                oda.InsertCommand.ExecuteNonQuery()
            Else
                If (OpType.ToUpper = "Delete".ToUpper) Then
                    oda.DeleteCommand = conn.CreateCommand
                    oda.DeleteCommand.CommandText = strSQL
                    oda.DeleteCommand.ExecuteNonQuery()
                Else
                    If (OpType.ToUpper = "Update".ToUpper) Then
                        oda.UpdateCommand = conn.CreateCommand
                        oda.UpdateCommand.CommandText = strSQL
                        oda.UpdateCommand.ExecuteNonQuery()
                    End If

                End If


            End If
        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)
            Throw
        Finally
            If ownConn Then conn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Function used to populate drop down list from SQL Statement and bind data to the drop down list to carry values from server to the DropDownList in ASP.NET
    ''' </summary>
    ''' <param name="ddl">drop down list object on the webform</param>
    ''' <param name="SQLStr">SQL statement which is important to say which values we need to retrieve from server database</param>
    ''' <param name="DataValue">dataValue AS id (hidden value) which can be used as where condition</param>
    ''' <param name="DataText">dataText AS name (view value in drop down list)</param>
    ''' <remarks></remarks>
    Public Sub FillDropDownList(ByRef ddl As DropDownList, ByVal SQLStr As String, ByVal DataValue As String, ByVal DataText As String, ByVal strConn As String)
        ' An empty strConn falls back to the INI connection string. The blank item with value "0"
        ' is added after binding, so it appears last in the list.
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        Try
            If (strConn = "") Then
                strConn = GetConnectionString()
            End If
            cmd = New SqlCommand(SQLStr, New SqlConnection(strConn))
            If cmd.Connection.State = ConnectionState.Closed Then
                cmd.Connection.Open()
            End If
            dr = cmd.ExecuteReader
            ddl.DataSource = dr
            ddl.DataValueField = DataValue
            ddl.DataTextField = DataText
            ddl.DataBind()
            Dim li As ListItem = New ListItem("", "0")
            ddl.Items.Add(li)
            cmd.Connection.Close()
            cmd.Connection.Dispose()
        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)
            ' On failure the reader is closed and the connection disposed. The list may already
            ' hold rows bound before the error.
            If dr IsNot Nothing Then dr.Close()
            If cmd IsNot Nothing Then cmd.Connection.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' A null or empty strConn falls back to the INI connection string. Fill opens and closes the
    ''' connection itself, and the objects are disposed only on the success path. Errors are logged
    ''' and Nothing is returned.
    ''' </summary>
    Public Function FillTablefromAdapter(ByVal strConn As String, ByVal SelectCommand As String) As DataTable
        Try
            Dim conn As SqlConnection = Nothing

            Dim table As New DataTable()

            InitConnection_2(conn, If(String.IsNullOrEmpty(strConn), GetConnectionString(), strConn))
            Dim com As New SqlCommand()
            com.CommandText = SelectCommand
            com.CommandType = CommandType.Text
            com.Connection = conn

            Dim datadapter As New SqlDataAdapter()
            datadapter.SelectCommand = com
            datadapter.Fill(table)
            datadapter.Dispose()
            com.Dispose()
            conn.Dispose()
            Return table
        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)
            Return Nothing

        End Try


    End Function
    ''' <summary>
    ''' Builds "Select FieldName From TableName" and adds " Where (Criteria)" when Criteria is not
    ''' blank. For example, ("Items", "Name", "Id=5") runs "Select Name From Items Where (Id=5)". It
    ''' returns the first column of the first row, or 0 when there are no rows or when any error is
    ''' logged, so 0 cannot be told apart from a real 0 value.
    ''' </summary>
    Function DLookup(ByVal TableName As String, ByVal FieldName As String, ByVal Criteria As String) As Object
        Dim sql As String = ""
        Dim conn As SqlConnection = Nothing

        Try
            sql = "Select " & FieldName & " From " & TableName
            If Not Criteria.Trim = "" Then
                sql = sql & " Where (" & Criteria & ")"
            End If

            InitConnection_2(conn, GetConnectionString())
            Dim ds As DataSet = FillDatasetOneTable(conn, sql, "tab0")
            Dim dt As DataTable = ds.Tables(0)
            If (dt.Rows.Count > 0) Then
                Return dt.Rows(0)(0)

            Else
                Return 0
            End If

        Catch ex As Exception
            AddToLog(ex.Message & ":" & sql, errlog.InfoLog)

        End Try

        Return 0
    End Function
    ''' <summary>
    ''' A COUNT query always returns one row, so the result is the number of matching rows. The
    ''' Object returned by DLookup is converted to Integer on return.
    ''' </summary>
    Public Function DCount(ByVal TableName As String, Optional ByVal Criteria As String = "") As Integer

        Return DLookup(TableName, "Count (*) As The_Total_Count", Criteria)

    End Function
    ''' <summary>
    ''' Returns every row matching the DataTable filter expression through dR. The result is True
    ''' when at least one row matches; it is False when none match or when the expression fails and
    ''' is logged.
    ''' </summary>
    Function LocateDatatable(ByVal dt As DataTable, ByVal Criteria As String, ByRef dR() As DataRow) As Boolean
        Try
            dR = dt.Select(Criteria)
            If (dR.Length > 0) Then

                Return True
            End If

            Return False


        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Builds an equality filter from field names separated by ';' and values with the same
    ''' positions, then delegates to LocateDatatable. values must hold at least as many items as
    ''' fields. For example, fields "Code;Name" with values {"A1", "O'Neil"} gives "(Code='A1' )and
    ''' (Name='O''Neil')", with single quotes doubled.
    ''' </summary>
    Function LocateDtTable(ByVal DtdProcessing As DataTable, ByVal fields As String, ByVal values() As Object, ByRef dR() As DataRow) As Boolean
        Try

            Dim [CSTR] As String = "", token As String = ""
            Dim i As Integer = -1
            ' The loop ends only when GetToken has left fields empty, and i tracks the position of
            ' the matching value.
            While Not fields = ""
                i = i + 1

                token = GetToken(fields, ";")

                If [CSTR] = "" Then
                    [CSTR] = "(" & token & "='" & AsstringF(values(i)).Replace("'", "''") & "' )"
                Else

                    [CSTR] = [CSTR] & "and  (" & token & "='" & AsstringF(values(i)).Replace("'", "''") & "')"
                End If

            End While

            Return LocateDatatable(DtdProcessing, [CSTR], dR)


        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Like LocateDatatable, but only the first matching row is handed back. dR is set to Nothing
    ''' when nothing matches.
    ''' </summary>
    Function LocateDatatableRow(ByVal dt As DataTable, ByVal Criteria As String, ByRef dR As DataRow) As Boolean
        Try
            Dim dr2() As DataRow = dt.Select(Criteria)
            If (dr2.Length > 0) Then
                dR = dr2(0)
            Else
                dR = Nothing
            End If


            Return dr2.Length > 0
        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)
            Return False
        End Try
    End Function
    ' Cellid counts from 0
    Function locateRow_InGridView(ByVal GridView1 As GridView, ByVal Cellid As Integer, ByVal CellValue As Object, Optional type_ As String = "") As GridViewRow
        For Each row As GridViewRow In GridView1.Rows
            If row.RowType = DataControlRowType.DataRow Then
                If type_.ToUpper = "".ToUpper Then
                    If row.Cells(Cellid).Text = CellValue Then Return row
                ElseIf type_.ToUpper = "integer".ToUpper Then
                    If AscurrencyF(row.Cells(Cellid).Text) = CellValue Then Return row
                ElseIf type_.ToUpper = "string".ToUpper Then
                    If row.Cells(Cellid).Text = CellValue Then Return row
                ElseIf type_.ToUpper = "currency".ToUpper Then
                    If AscurrencyF(row.Cells(Cellid).Text) = CellValue Then Return row
                ElseIf type_.ToUpper = "boolean".ToUpper Then
                    If AsBooleanF(row.Cells(Cellid).Text) = CellValue Then Return row
                End If

            End If

        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' MAX over no matching rows gives NULL, which comes back as DBNull and is mapped to 0 here.
    ''' That keeps GetNextID starting from 1 on an empty table.
    ''' </summary>
    Public Function DMax(ByVal TableName As String, ByVal FieldName As String, Optional ByVal Criteria As String = "")
        Dim l As Object = DLookup(TableName, " Max (" & FieldName & ") As The_Max_Value", Criteria)
        If IsDBNull(l) Then
            Return 0
        End If
        Return l
    End Function
    ''' <summary>
    ''' Unlike DMax, a NULL result is returned as DBNull, so callers must test for it.
    ''' </summary>
    Public Function DMin(ByVal TableName As String, ByVal FieldName As String, Optional ByVal Criteria As String = "") As Object

        Return DLookup(TableName, " Min (" & FieldName & ") As The_Max_Value", Criteria)
    End Function
    ''' <summary>
    ''' A NULL sum over no matching rows is returned as the string "0", not a number.
    ''' </summary>
    Public Function DSum(ByVal TableName As String, ByVal FieldName As String, Optional ByVal Criteria As String = "") As Object


        Dim l As Object = DLookup(TableName, "Sum (" & FieldName & ") As The_Sum_Amount", Criteria)
        If DBNull.Value.Equals(l) Then l = "0"
        Return l
    End Function
    ''' <summary>
    ''' TableName passes through DecryptStr before use, so callers pass the encrypted form of the
    ''' name. Criteria is required, since " where " is always appended.
    ''' </summary>
    Public Function DeleteRecord(ByVal TableName As String, ByVal Criteria As String) As Boolean
        Try
            Dim str As String = "Delete From " & DecryptStr(TableName) & " where " & Criteria, conn As SqlConnection = Nothing
            InitConnection_2(conn, GetConnectionString())
            Return Excute_SQL(conn, str)
        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Appends S to the criteria as a parenthesised clause, joined with " And " when CRI already
    ''' has text. For example, "" then "A=1" then "B=2" gives "(A=1) And (B=2)". S is ByRef but is
    ''' not changed.
    ''' </summary>
    Public Sub Add(ByRef S As String, ByRef CRI As String)
        If Trim(CRI) <> "" Then
            CRI = CRI & " And "
        End If
        CRI = CRI & "(" & S & ")"
    End Sub

    ''' <summary>
    ''' Returns True when at least one row matches every field = value pair. Values are inserted as
    ''' given, so text values must carry their own quotes: Fields {"Code"} and FieldValue {"'X'"}
    ''' build "(Code = 'X')". An empty Fields array returns False without any query, and FieldValue
    ''' must be at least as long as Fields.
    ''' </summary>
    Public Function DValid(ByVal TableName As String, ByVal Fields() As String, ByVal FieldValue() As String) As Boolean


        Dim i As Integer

        DValid = False
        If Fields.Length = 0 Then Exit Function
        Dim cST As String = ""

        For i = 0 To Fields.Length - 1
            Dim tmp As String = Fields(i) & " = " & FieldValue(i)
            Add(tmp, cST)
        Next
        DValid = DCount(TableName, cST) > 0

    End Function
    ''' <summary>
    ''' ISO-8859-1 maps U+0000 to U+00FF one-to-one onto bytes 0 to 255. Characters outside that
    ''' range are encoded with the encoder's '?' replacement.
    ''' </summary>
    Public Function Asc_(ByVal src As Char) As Byte

        Return System.Text.Encoding.GetEncoding("iso-8859-1").GetBytes(src & "")(0)

    End Function
   
    ''' <summary>
    ''' Reverse of Asc_: each byte value 0 to 255 maps to the character with the same code point.
    ''' </summary>
    Public Function Chr_(ByVal src As Byte) As Char
        Return System.Text.Encoding.GetEncoding("iso-8859-1").GetChars(New Byte() {src})(0)
    End Function
    ''' <summary>
    ''' The next id is MAX(FieldName) plus 1 under the given criteria. For example, a maximum of 41
    ''' gives 42, and an empty table gives DMax 0 and so 1. A maximum that does not parse as a
    ''' number leaves the result at 0.
    ''' </summary>
    Public Function GetNextID(ByVal TableName As String, ByVal FieldName As String, Optional ByVal Criteria As String = "")

        Dim lenk As Integer, tmp As String, MyField As String, nextstr As String
        MyField = "FtInteger"
        Dim i As Integer
        Dim nextNo As Object = 0

        Dim str As String = AsstringF(DMax(TableName, FieldName, Criteria))
        If str = "" Then
            str = "0"
        End If
        If MyField = "FtString" Then
            lenk = str.Length - 1
            tmp = str(lenk)

            If Integer.TryParse(tmp, i) Then
                If str(lenk) = "9" Then
                    str = str.Replace("9", "1")
                    str = str + "0"
                Else
                    nextstr = Chr(Asc_(str(lenk)) + 1)
                    str = str.Replace(str(lenk), nextstr)
                End If
            Else
                str = str & "1"
            End If
            nextNo = str
        Else
            Dim l As Integer
            ' l is an Integer passed to a Double ByRef parameter, so the parsed value is rounded
            ' back into an Integer when TryParse returns.
            If Double.TryParse(str, l) Then
                nextNo = l + 1

            End If
        End If
        Return nextNo


    End Function
    ''' <summary>
    ''' Uses the OLE DB schema rowset instead of SqlClient, which is why it needs the separate INI
    ''' parts through GetConnectionOleStr. The name is compared without regard to case.
    ''' </summary>
    Public Function TableExists(ByVal TableName As String) As Boolean
        Dim oconn As New OleDb.OleDbConnection
        Try
            Dim dt As DataTable = Nothing, i As Integer, _
        RestrictionArray As String()
            oconn.ConnectionString = GetConnectionOleStr()
            ReDim RestrictionArray(4)

            oconn.Open()

            ' The restrictions follow the order catalog, schema, table name and table type, so
            ' only objects of type "TABLE" are listed. Column 2 of each schema row is the table
            ' name.
            dt = oconn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

            oconn.Close()
            For i = 0 To dt.Rows.Count - 1
                If TableName.ToUpper = dt.Rows(i)(2).ToString.ToUpper Then
                    Return True

                End If
            Next
            Return False

        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)
            oconn.Close()
            Return False
        End Try
       
    End Function
    ''' <summary>
    ''' Runs "Select * From TableName" through OpenRecordSet, which reads every row just to get the
    ''' column list, then compares column names without regard to case. A missing table makes
    ''' OpenRecordSet return Nothing, and the exception that follows is logged and turned into
    ''' False.
    ''' </summary>
    Public Function FieldExists(ByVal TableName As String, ByVal FieldName As String) As Boolean
        Try
           

            Dim dt As DataTable = OpenRecordSet("Select * From  " & TableName)
            Dim Fields(dt.Columns.Count) As String, i As Integer = 0
            For Each column As DataColumn In dt.Columns

                Fields(i) = column.ColumnName
                If FieldName.ToUpper = column.ColumnName.ToUpper Then
                    Return True

                End If
                i = i + 1
            Next
            Return False
        Catch ex As Exception
            AddToLog(ex.Message, errlog.InfoLog)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Finds the add element with this name under connectionStrings in the XML file at path, or
    ''' creates one, then writes a connection string with the fixed values below and saves the file
    ''' in place. Any other settings already in the existing string are kept by the builder.
    ''' </summary>
    Public Sub AddUpdateConnectionStringWebConfig(ByVal name As String, ByVal path As String)
        'variables
        Dim found As Boolean = False
        Dim doc As New XmlDocument()
        ' With no resolver, loading does not fetch external entities or DTDs referenced by the
        ' file.
        doc.XmlResolver = Nothing
        'load xml
        doc.Load(path)
        Dim nodelist As XmlNodeList = doc.DocumentElement.SelectNodes(String.Format("connectionStrings/add[@name='{0}']", name))
        'check if exists
        found = nodelist.Count = 0
        Dim node As XmlNode
        Dim anAttribute As XmlAttribute
        If found Then
            'if connectionString does not exists
            node = doc.CreateNode(XmlNodeType.Element, "add", Nothing)
            anAttribute = doc.CreateAttribute("name")
            anAttribute.Value = name

            node.Attributes.Append(anAttribute)

            anAttribute = doc.CreateAttribute("connectionString")
            anAttribute.Value = ""
            node.Attributes.Append(anAttribute)

            anAttribute = doc.CreateAttribute("providerName")
            anAttribute.Value = "System.Data.SqlClient"
            node.Attributes.Append(anAttribute)

        Else
            'if connectionString does exists
            node = nodelist(0)
        End If
        'change connectionString value
        Dim connectionString As String = node.Attributes("connectionString").Value
        ' The builder parses the existing value, which is empty for a new element, and only the
        ' keys set below are overwritten.
        Dim builder As System.Data.SqlClient.SqlConnectionStringBuilder = New SqlClient.SqlConnectionStringBuilder(connectionString)
        builder.InitialCatalog = "TestDB"
        builder.DataSource = "myserver"
        builder.IntegratedSecurity = False 'always use false on the web -> use impersonation
        builder.UserID = "test"
        builder.Password = "YOUR_PASSWORD"
        node.Attributes("connectionString").Value = builder.ConnectionString
        'insert new element
        If found Then doc.DocumentElement.SelectNodes("connectionStrings")(0).AppendChild(node)
        'save
        doc.Save(path)
    End Sub

    ''' <summary>
    ''' Writes every cell to the console on its own line, table by table and row by row, with no
    ''' separators between rows or tables.
    ''' </summary>
    Public Sub PrintRows(ByVal dataSet As DataSet)
        For Each table As DataTable In dataSet.Tables
            For Each dataRow As DataRow In table.Rows
                For Each column As DataColumn In table.Columns
                    Console.WriteLine(dataRow(column))
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' The Using blocks dispose the adapter, command and connection. The filled DataTable does not
    ''' depend on the connection, so it is still usable after return. Exceptions are not caught
    ''' here.
    ''' </summary>
    Public Function GetData(ByVal query As String) As DataTable
        Dim dt As New DataTable()
        Dim constr As String
        constr = GetConnectionString()
        Using con As New SqlConnection(constr)
            Using cmd As New SqlCommand(query)
                Using sda As New SqlDataAdapter()
                    cmd.CommandType = CommandType.Text
                    cmd.Connection = con
                    sda.SelectCommand = cmd
                    sda.Fill(dt)
                End Using
            End Using
            Return dt
        End Using
    End Function
    ''' <summary>
    ''' Loads the rows whose Parent_ column equals parentId and passes 0 as the parentId to
    ''' PopulateTreeView, which makes those rows root nodes. Errors, including ones raised deep in
    ''' the recursion, are logged and leave a partly built tree.
    ''' </summary>
    Public Sub FillTreeView(ByRef TreeView1 As Web.UI.WebControls.TreeView, ByVal tableName As String, ByVal Parent_ As String, ByVal parentId As Integer, ByVal v_Field As String, ByVal ar_Field As String, ByVal En_Field As String)
        Try
            TreeView1.Nodes.Clear()
            Dim dtParent As DataTable
            dtParent = GetData("select * from " & tableName & " where  " & Parent_ & "= " & IntToStr(parentId))
            PopulateTreeView(TreeView1, dtParent, 0, Nothing, tableName, Parent_, v_Field, ar_Field, En_Field)

        Catch ex As Exception

            AddToLog(ex.Message, errlog.InfoLog)

        End Try
    End Sub
    ''' <summary>
    ''' Node text comes from En_Field and the value is the integer in v_Field. A parentId of 0 means
    ''' the rows are added at the top level; otherwise they go under treeNode. Each node issues its
    ''' own GetData query for its children and recurses only when rows come back, so the number of
    ''' queries equals the number of nodes.
    ''' </summary>
    Public Sub PopulateTreeView(ByRef TreeView1 As Web.UI.WebControls.TreeView, ByVal dtParent As DataTable, ByVal parentId As Integer, ByVal treeNode As TreeNode, ByVal tableName As String, ByVal Parent_ As String, ByVal v_Field As String, ByVal ar_Field As String, ByVal En_Field As String)
        For Each row As DataRow In dtParent.Rows
            Dim child As New TreeNode
            child.Text = row(En_Field).ToString()
            child.Value = AsstringF(AsIntegerF(row(v_Field)))
            Dim childNode As TreeNode = child
            If parentId = 0 Then
                TreeView1.Nodes.Add(childNode)
                Dim dtChild As DataTable = GetData("select * from " & tableName & " WHERE  " & Parent_ & "= " & AsstringF(childNode.Value))
                If dtChild.Rows.Count > 0 Then
                    PopulateTreeView(TreeView1, dtChild, AsIntegerF(childNode.Value), childNode, tableName, Parent_, v_Field, ar_Field, En_Field)
                End If
            Else
                treeNode.ChildNodes.Add(childNode)
                Dim dtChild As DataTable = GetData("select * from " & tableName & " WHERE  " & Parent_ & "= " & AsstringF(childNode.Value))
                If dtChild.Rows.Count > 0 Then
                    PopulateTreeView(TreeView1, dtChild, AsIntegerF(childNode.Value), childNode, tableName, Parent_, v_Field, ar_Field, En_Field)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' TypeName must be a name that Type.GetType can resolve, such as "System.Decimal". The column
    ''' is added with no expression, so its values are filled in by the caller.
    ''' </summary>
    Public Sub AddCalulatedField(ByRef dt As DataTable, ByVal FiledName As String, ByVal TypeName As String)
        Dim col As New DataColumn

        col.DataType = System.Type.GetType(TypeName)
        col.ColumnName = FiledName
        dt.Columns.Add(col)
    End Sub
    ''' <summary>
    ''' Case-insensitive comparison by upper-casing both strings. Either argument being Nothing
    ''' throws.
    ''' </summary>
    Public Function SameText(ByVal firststr As String, ByVal secondstr As String) As Boolean
        Return firststr.ToUpper = secondstr.ToUpper

    End Function
    ''' <summary>
    ''' pDate is a packed yyyymmdd number: 14450315 splits into year 1445, month 3, day 15. Zero or
    ''' negative values are never valid.
    ''' </summary>
    Public Function IsDate_(ByVal pDate As Integer) As Boolean

        Dim PDay As Integer, PMonth As Integer
        Dim l As Boolean = False
        Dim PYear As Integer

        If pDate <= 0 Then Return l
        If Setupdata.UseHijri Then
            PYear = pDate \ 10000
            PMonth = (pDate \ 100) Mod 100
            PDay = pDate Mod 100

            ' With the Hijri setting, both year ranges 1900 to 2099 and 1300 to 1499 are accepted.
            l = ((PYear <= 2099 And PYear >= 1900) Or (PYear <= 1499 And PYear >= 1300)) And (1 <= PMonth <= 12) And (1 <= PDay <= 29)

        Else

            ' Otherwise the number is converted to a date and back, and it counts as valid unless
            ' the round trip yields 18991230.
            l = Not DateToInt(IntToDate(pDate)) = 18991230


        End If
        Return l
    End Function
    ''' <summary>
    ''' Case-insensitive column name check. A Nothing table gives False instead of throwing.
    ''' </summary>
    Public Function ColumnExist_in_Datatable(ByVal dt As DataTable, ByVal colName As String) As Boolean
        If dt Is Nothing Then Return False

        Dim i As Integer = 0
        For i = 0 To dt.Columns.Count - 1

            If dt.Columns(i).ColumnName.ToUpper = colName.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Inherits Page so it can run as page code, but MapPath goes through HttpContext.Current. That
    ''' means GetFilePath works only while a web request is being handled, when a current context
    ''' exists.
    ''' </summary>
    Public Class _File
        Inherits Page

        Public Function GetFilePath(ByVal furlpath As String) As String

            Return Web.HttpContext.Current.Server.MapPath(furlpath)

        End Function


    End Class
End Module
