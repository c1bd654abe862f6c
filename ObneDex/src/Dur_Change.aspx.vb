' Sets Dur_id for every employee in one group, chosen from Table_02, to a schedule chosen from
' Times_a. Page_Load checks the Open right and fills both lists on first load. Button1 checks the
' Add right, then runs one parameterized update on DBconnection, which is opened on demand and
' closed afterwards.
Imports System.Data
Imports System.Data.SqlClient
Public Class Dur_Change
    Inherits BasForm


    Dim DBconnection As SqlConnection
    Dim formname As String = "Dur_Change"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not (UserSec.CanUserDoOperation(formname, "Open")) _
           Then RaiseError(BiMsg(MSG0001A, MSG0001E)) : Response.Redirect(DefaultPage) : Response.Flush() : Exit Sub
        If Not IsPostBack Then
            Dim constr As String = GetConnectionStr()
            FillDropDownList(ddlEmpGroup, "Select Group_id,Name_a , Name_e  From Table_02 Order By Group_id ", "Group_id", "Name_a", constr)
            FillDropDownList(ddlScheduleGroup, "Select  Dur_id,Name_a ,Name_e  From Times_a Order By Dur_id", "Dur_id", "Name_a", constr)
        End If
    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Not (UserSec.CanUserDoOperation(formname, "Add")) _
            Then RaiseError(BiMsg(MSG0001A, MSG0001E)) : Exit Sub

        Dim RS As Boolean = True ' asked in the browser, by Button1's OnClientClick
        If RS Then
            Dim SqlString As String = "Update Employees Set Dur_id=@DurId Where Group_id=@GroupId"
            ' The connection is created only once per page instance and reopened if closed.
            If DBconnection Is Nothing Then InitConnection_2(DBconnection, GetConnectionStr)
            If DBconnection.State <> ConnectionState.Open Then DBconnection.Open()
            Using cmd As New SqlCommand(SqlString, DBconnection)
                cmd.Parameters.AddWithValue("@DurId", ddlScheduleGroup.SelectedValue)
                cmd.Parameters.AddWithValue("@GroupId", ddlEmpGroup.SelectedValue)
                ' This updates every Employees row with that Group_id. A group with no employees
                ' updates zero rows without error.
                cmd.ExecuteNonQuery()
            End Using
            DBconnection.Close()
        End If
    End Sub
End Class
