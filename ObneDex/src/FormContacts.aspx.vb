Imports System.Web.Services
Imports System.Web.UI.WebControls

Public Class FormContacts
    Inherits BasForm
    
    ''' <summary>
    ''' Nothing runs on load; the page relies on the culture setup inherited from BasForm.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

   
End Class
