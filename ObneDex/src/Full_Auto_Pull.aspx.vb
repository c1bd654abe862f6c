' A bare page deriving straight from System.Web.UI.Page, whose Load handler runs nothing.
Imports System.Data.SqlClient
Public Class Full_Auto_Pull
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
