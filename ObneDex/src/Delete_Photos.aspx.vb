' Deletes the photo files recorded on Emp_Trans rows in a date range, then blanks the photo names
' on those rows. BuildCriteria builds a WHERE clause limited to rows with a non-empty Photo_in or
' Photo_out. DeletePhotos reads those rows and removes each matching .jpg under
' Setupdata.PhotosPath, and Button1_Click then clears the names using the same clause.
Imports System.Data
Imports System.Data.SqlClient
Public Class Delete_Photos
    Inherits BasForm

    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Date_From_TO1 As Global.ObneDex.Date_From_TO
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    Dim Formname As String = "Group_Sec"
    Dim conn As SqlConnection
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not (UserSec.CanUserDoOperation(Formname, "Open")) Then
            Show_msg(BiMsg(MSG0001A, MSG0001E), "")
            Response.Redirect(DefaultPage)
            Response.Flush()
            Return
        End If
    End Sub

    Public Function BuildCriteria() As String
        Dim cri2 = "((Photo_in <> '') Or (Photo_out <> ''))"
        ' Returns empty only when both dates are empty, which both callers treat as nothing to do.
        If IsEmpty(Date_From_TO1.DateFrom) And IsEmpty(Date_From_TO1.DateTo) Then
            Return ""
        End If


        AddTo("Trans_date Between " + Asstring(DateToInt(StrToDate(Date_From_TO1.DateFrom))) + " And " + Asstring(DateToInt(StrToDate(Date_From_TO1.DateTo))), cri2, True)

        cri2 = " Where " & cri2 & " "

        Return cri2
    End Function

    Public Sub DeletePhotos()
        Dim Cri2 = BuildCriteria()

        If IsEmpty(Cri2) Then
            Return
        End If

        Dim Str = ""
        Dim Str2 = ""

        If Setupdata.PhotosPath = "" Then
            Return
        End If


        Dim TransTable = T11_AdoDB.OpenRecordSet("Select Photo_in, Photo_out From Emp_Trans " & Cri2)

        Dim Row As DataRow = Nothing


        ' Names are stored without an extension and appended straight to PhotosPath, so a path of
        ' C:\P\ and a Photo_in of A1 give C:\P\A1.jpg.
        For Each Row In TransTable.Rows
            If Row(0) <> "" Then
                Str = Setupdata.PhotosPath + Row(0) + ".jpg"
            End If
            If FileExists(Str) Then
                Delete_File_(Str)
            End If

            If Row(1) <> "" Then
                Str2 = Setupdata.PhotosPath + Row(1) + ".jpg"
            End If
            If FileExists(Str2) Then
                Delete_File_(Str2)
            End If
        Next


    End Sub
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Cri2 = BuildCriteria()

        If IsEmpty(Cri2) Then
            Return
        End If

        ' Files must be removed before the update, because DeletePhotos reads the names the update
        ' blanks, and blanked rows no longer match the photo filter.
        DeletePhotos()

        T11_AdoDB.Excute_SQL(Nothing, "Update Emp_Trans Set Photo_in='', Photo_Out = '' " & Cri2)

        Show_msg(BiMsg("تمت عملية حذف الصور بنجاح", "Photos deleted successfully"), "")
    End Sub
End Class
