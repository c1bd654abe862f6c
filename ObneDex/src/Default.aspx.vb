Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class WebForm1
    Inherits BasForm

    ''' <summary>
    ''' The call matters only for its side effect: an empty connection string queues the "No db
    ''' connection" alert.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If GetConnectionStr() = "" Then
        End If
    End Sub

    Protected Sub Menu1_MenuItemClick(sender As Object, e As MenuEventArgs) Handles Menu1.MenuItemClick

    End Sub
End Class
