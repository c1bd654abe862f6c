Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Web.UI
''' <summary>
''' Two-step setup wizard: the first step checks the server login, creates the database, saves the
''' connection settings and runs the table script. The final step inserts the first group and its
''' admin user, then redirects to the home page.
''' </summary>
Public Class SetupDatabase
    Inherits ObneDex.BasForm

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents Wizard1 As Global.System.Web.UI.WebControls.Wizard
    Protected WithEvents WizardStep1 As Global.System.Web.UI.WebControls.WizardStep
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtServer As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtDBName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator2 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlAuthenticationMode As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtUserID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator3 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtPassword As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator4 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents WizardStep2 As Global.System.Web.UI.WebControls.WizardStep
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtUserName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtUserPassword As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtGroupName As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Prefix written before parser error messages in the log.
    ''' </summary>
    Dim formname As String = "SetupDatabase"
    Dim objDBCreate As DatabaseCreator
    ''' <summary>
    ''' Built by TestConnection on each request, without a Database key and always ending in ';', so
    ''' callers can append "Database=...;" directly.
    ''' </summary>
    Dim ConnStr As String = ""
    Dim IsDBCreated As Boolean = False
    Protected Sub Wizard1_FinishButtonClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.WizardNavigationEventArgs) Handles Wizard1.FinishButtonClick
        ' ActiveStep.Name is the step's Title, or its ID when no title is set, so this string must
        ' match the markup.
        If Wizard1.ActiveStep.Name = "Add User And Main Group" Then
            AddUSerAndGroup()
            CreateMessageAlert(Page, "SQL Script Execute Successfully..", "Run")
            Response.Redirect("~/Default.aspx")
        End If
    End Sub

    Protected Sub Wizard1_NextButtonClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.WizardNavigationEventArgs) Handles Wizard1.NextButtonClick
        ' Runs only when leaving the configuration step; creation and script execution happen
        ' within this single postback.
        If Wizard1.ActiveStep.Name = "Database Configuration" Then
            ' Parameters are the raw text box values; CheckAndCreateDatabase rebuilds ConnStr from
            ' them through TestConnection.
            If CheckAndCreateDatabase(txtServer.Text, txtUserID.Text, txtPassword.Text, txtDBName.Text) Then
                IsDBCreated = True
                CreateMessageAlert(Page, "Database Created Successfully.", "Created")

                'creating the tables
                Dim path As String = GlobalModule.DBScriptpath
                objDBCreate = New DatabaseCreator
                Dim connstrings As String = ""
                ' CheckAndCreateDatabase has just stored ConStr, so it is readable in this same
                ' request. For example, "Persist Security Info=False;Integrated Security=SSPI;Data
                ' Source=srv;" becomes "...Data Source=srv;Database=Intime;". Without that entry,
                ' an empty string goes to ExecuteSQLScript.
                If Me.ViewState("ConStr") IsNot Nothing Then
                    connstrings = Me.ViewState("ConStr") & "Database=" & txtDBName.Text & ";"
                End If
                SaveconnectionString()
                ' Closing brackets are doubled so the name stays one bracket-quoted identifier:
                ' "my]db" becomes "[my]]db]".
                Excute_SQL(Nothing, "ALTER DATABASE [" & txtDBName.Text.Replace("]", "]]") & "] COLLATE Arabic_CI_AI;")

                ' The collation change and saved settings come before the table script, which runs
                ' against the new database through connstrings.
                If objDBCreate.ExecuteSQLScript(path, connstrings) Then
                    CreateMessageAlert(Page, "SQL Script Execute Successfully..", "Run")
                Else
                    CreateMessageAlert(Page, "There is an error into script file", "notrun")
                End If
            Else
                'Do nothing
            End If
        End If
    End Sub
    Private Function CheckAndCreateDatabase(ByVal servername As String, ByVal userid As String, ByVal password As String, ByVal database As String) As Boolean
        ' When the test fails, no branch returns a value, so the function yields Boolean's
        ' default, False.
        If TestConnection(servername, userid, password, database) Then
            If Not servername = "" And Not database = "" Then
                'Check if SQL server instance exists
                Dim server As New Server
                Dim srvConn As New ServerConnection(servername)
                ' Uses the server-level ConnStr, so the catalog query runs without a target
                ' database.
                srvConn.ConnectionString = ConnStr
                ' Connect sits outside the Try, so the Finally's Disconnect runs only after a
                ' connection has opened.
                srvConn.Connect()
                Try
                server = New Server(srvConn)

                Dim dbase As New Database
                For Each dbase In server.Databases
                    ' A match stops creation. The Return inside the Try still passes through the
                    ' Finally, closing the connection.
                    If database = dbase.Name Then
                        CreateMessageAlert(Page, "The database already exist, try with another name..", "Database")
                        Return False
                    End If
                Next
                Finally
                    srvConn.Disconnect()
                End Try

                objDBCreate = New DatabaseCreator
                If objDBCreate.CreateSQLDb(txtServer.Text, txtDBName.Text, txtUserID.Text, txtPassword.Text) Then

                    ' Keeps the server connection string in ViewState for the caller in this
                    ' request and for later postbacks, since page fields reset on each request.
                    Me.ViewState.Add("ConStr", ConnStr)

                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            'no need to do
        End If
    End Function
    Private Function TestConnection(ByVal servername As String, ByVal userid As String, ByVal password As String, ByVal databasename As String) As Boolean
        ' SelectedValue is a string compared with an integer through VB conversion: "1" selects
        ' Windows authentication, "0" selects a SQL login. Any other value leaves ConnStr as it
        ' was.
        If ddlAuthenticationMode.SelectedValue = 1 Then
            ConnStr = "Persist Security Info=False;Integrated Security=SSPI;Data Source=" & servername & ";"
        End If
        If ddlAuthenticationMode.SelectedValue = 0 Then
            ConnStr = "Persist Security Info=False;" & "User ID=" & userid & ";pwd=" & password & ";Data Source=" & servername & ";"
        End If
        Dim tempStr As String = ConnStr

        Dim ObjConnection As New SqlClient.SqlConnection()
        ObjConnection.ConnectionString = ConnStr
        If ObjConnection.State = ConnectionState.Closed Then
            Try
                ' Opening the connection is the whole test. Only SqlException is caught and turned
                ' into an alert with False, and the Finally disposes the connection either way.
                ObjConnection.Open()
                Return True
            Catch ex As SqlClient.SqlException
                CreateMessageAlert(Page, "Test connection failed for Server : " & txtServer.Text, "Database")
                Return False
            Finally
                ObjConnection.Dispose()
            End Try
        Else
            CreateMessageAlert(Page, "Test connection failed for Server : " & txtServer.Text, "Database")
            Return False
        End If
    End Function

    Protected Sub ddlAuthenticationMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlAuthenticationMode.SelectedIndexChanged
        ' Windows authentication needs no user or password, so their validators and boxes are
        ' turned off. Otherwise page validation would block Next on empty fields.
        If ddlAuthenticationMode.SelectedValue = 0 Then
            RequiredFieldValidator3.Enabled = True
            RequiredFieldValidator4.Enabled = True
            txtUserID.Enabled = True
            txtPassword.Enabled = True
        Else
            RequiredFieldValidator3.Enabled = False
            RequiredFieldValidator4.Enabled = False
            txtUserID.Enabled = False
            txtPassword.Enabled = False
        End If
    End Sub
    Public Shared Sub CreateMessageAlert(ByRef aspxPage As System.Web.UI.Page, _
                                  ByVal strMessage As String, _
                                  ByVal strKey As String)

        ' The message is placed inside single quotes in the script, so an apostrophe in strMessage
        ' would end the JavaScript string early.
        Dim sbScript As String = "<script language=JavaScript>alert('" & strMessage & "')</script>"

        ' The key removes duplicates within one response. A second alert using the same key is
        ' dropped, while "Created" and "Run" in the Next handler both appear.
        If Not aspxPage.ClientScript.IsStartupScriptRegistered(strKey) Then

            aspxPage.ClientScript.RegisterStartupScript(GetType(String), _
                                                        strKey, _
                                                        sbScript)

        End If

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Defaults are filled only on the first GET, so postbacks keep what the user typed.
        If Not Page.IsPostBack Then
            txtDBName.Text = "Intime"
            txtGroupName.Text = "Administrators الإدارة"
            txtUserName.Text = "admin"
            txtUserPassword.Text = "123"
        End If
    End Sub
    Sub ExcuteFileScriptDelim(ByVal Fname As String, conn As SqlClient.SqlConnection)

        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(Fname)
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            ' Every ';' in the file splits a field, so each statement fragment is handed to
            ' Show_msg separately, including any ';' that falls inside SQL text.
            MyReader.SetDelimiters(";")
            Dim currentRow As String() = Nothing
            Dim strsql As String
            'Loop through all fields in the file. 
            'If any lines are corrupt, report an error and continue parsing. 
            While Not MyReader.EndOfData
                Try
                    currentRow = MyReader.ReadFields()
                    For Each strsql In currentRow
                        Show_msg(strsql, "")
                    Next
                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    T11.AddToLog(formname & ":" & ex.Message, 0)
                    Show_msg("Line " & ex.Message & "is not valid and will be skipped.", "")

                End Try
            End While
            FileClose()
        End Using

    End Sub
    Sub SaveconnectionString(Optional ByVal IntegratedSecurity As Boolean = False)
        Dim serverName As String
        Dim DBName As String
        Dim UserID As String
        Dim password As String
        Dim AuthMode As String

        serverName = txtServer.Text
        UserID = txtUserID.Text
        password = txtPassword.Text
        DBName = txtDBName.Text
        AuthMode = ""

        ' IIf yields True only when the selected authentication value is "1". AuthMode goes
        ' through as an empty string.
        SaveConnectionToINI(AuthMode, serverName, UserID, password, DBName, IIf(ddlAuthenticationMode.SelectedValue = 1, True, False))
    End Sub
    Sub AddUSerAndGroup()
        Dim strinsert As String
        ' The group is row 1 with Parent_id 0 and a Null password. Single quotes are doubled, so
        ' "O'Neil" is stored as "O''Neil".
        strinsert = "Insert into [secUsers] ([User_id],[Parent_id],[User_name],[User_pass],[Features],[Expires],[Expire_date],[Expired]) values (1 , 0 , '" & txtGroupName.Text.Replace("'", "''") & "'  ,Null, 4095 , 0 , 0 , 0 )"
        Excute_SQL(Nothing, strinsert)
        ' The user is row 2 with Parent_id 1, placing it under the group inserted just before. The
        ' group insert must therefore run first. The password goes through EncryptStr before
        ' insertion.
        strinsert = "Insert into [secUsers] ([User_id],[Parent_id],[User_name],[User_pass],[Features],[Expires],[Expire_date],[Expired],[Phone],[Email]) values( 2 , 1 , '" & txtUserName.Text.Replace("'", "''") & "' , '" & EncryptStr(txtUserPassword.Text) & "' , 4095 , 0 , 0 , 0 ,Null,Null)"
        Excute_SQL(Nothing, strinsert)
    End Sub


End Class
