' Declares the security records GenTypes carries for a signed-in person: an employee scope with a
' manager flag, a managed group id and department filter text, a user record with expiry and
' feature text, and per-screen operate, add, edit and delete rights. These structures are value
' types, so copying secEmp or one ScreenSec element copies its fields. The ScreenSec arrays stay
' Nothing until allocated.
Imports System.Data.SqlClient
Imports System
Imports System.Web
Partial Public Class GenTypes
    Public secEmp As TSecEmp
    Public SetupData As TSetupDataRec

    Structure TSecEmp
        Dim ISManager As Boolean
        Dim ManagedGroupID As Integer
        Dim Manage_Dept_ID As Double
        Dim Emp_ID As Double
        Dim DeptCRI As String
    End Structure

    Structure TzSecUserInfo
        Dim User_id As Integer
        Dim User_name As String
        Dim Parent_ID As Integer
        Dim Features As String
        Dim Expires As Boolean
        Dim Expire_date As Integer
        Dim Expired As Boolean
        Dim secUser As TzSecUsersPreviliges
        Dim ScreenSec As TzSecUsersFormPreviliges()

    End Structure
    Structure TzSecUsersPreviliges
        Dim CanAddGroup As Boolean
        Dim CanDelGroup As Boolean
        Dim CanAddUser As Boolean
        Dim CanDelUser As Boolean
        Dim CanEditPerm As Boolean
        Dim CanViewUserLog As Boolean
    End Structure
    Structure TzSecUsersFormPreviliges
        Dim ScreenKey As String
        Dim ScreenNameA As String
        Dim ScreenNameE As String
        Dim CanOperate As Boolean
        Dim CanAdd As Boolean
        Dim CanEdit As Boolean
        Dim CanDel As Boolean
    End Structure
    Public ScreenSec As TzSecUsersFormPreviliges()
End Class
