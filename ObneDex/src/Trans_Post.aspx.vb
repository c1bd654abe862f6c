' Posts unposted employee attendance transactions. On first load the page checks the Open right,
' confirms that firms and work-time groups exist, and fills labels with counts of postable,
' incomplete, late and overtime records. Clicking OK checks the edit right and passes the work to
' TranactionsPost through PostTransActions, which writes the returned counts back into the labels.
' Exceptions raised during posting are written to the log and not shown to the user.
Imports System.Data.SqlClient
Public Class Trans_Post : Inherits BasForm
    Dim formname As String = "Trans_Post"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim TotalRecords As Integer
        ' Users without the Open right are sent to the default page before any data is read.
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
        Else
            ' Setup checks and counts run only on the first request, and postbacks leave the
            ' labels as they were.
            If Not IsPostBack Then
                Dim nemps As Integer
                nemps = DCount("Firms", "")
                If nemps < 1 Then
                    RaiseError(BiMsg("لا توجد بيانات للفروع و الادارات. من فضلك فم بإعداد شجرة الفروع و الادارات اولا.", "No records for departments. Please define departments first"))
                    Return
                End If
                If DCount("Times_a", "") < 1 Then
                    RaiseError(BiMsg("لا يوجد  مجموعات لاوقات العمل.", "There is no duration group."))
                    Return
                End If


                ' A record is postable when it is unposted, has equal Check_in and Check_out, a
                ' non-negative Time_out and a dur_ID above zero. If there are none, the page stops
                ' here with a message.
                TotalRecords = CInt(asstringF(DCount("Emp_Trans", "(Posted=0) And (Check_in=Check_out) And (Time_out>=0)and (dur_ID>0)")))
                Unpostedrecords.Text = asstringF((TotalRecords))
                ' Unposted rows whose Check_in and Check_out differ are counted separately as
                ' incomplete.
                Uncompletedrecords.Text = asstringF(DCount("Emp_Trans", "(Posted=0) And (Check_in<>Check_out)"))
                If TotalRecords < 1 Then
                    RaiseError(BiMsg("جميع السجلات تم ترحيلها.", "All records have been posted."))
                    Return
                Else
                    ' Employees with Dur_id 0 have no shift. Their count only raises a warning,
                    ' and loading continues.
                    Dim nrecords = DCount("Employees", "Dur_id=0")
                    If nrecords > 0 Then
                        RaiseError(asstringF(nrecords) & ":" & BiMsg("موظفين ليس لديهم دوام", "Employess has no shift "))
                    End If
                End If

                UnPostedDelayedRecords.Text = ""
                UnPostedOveRecords.Text = ""
                btn_Ok.Enabled = True
                btn2_Ok.Enabled = False
                btn2_Cancel.Enabled = False
                ' Late and overtime day counts are filled only when payroll linking is off;
                ' otherwise those labels stay empty.
                If Setupdata.LinkToPayroll = False Then
                    UnPostedDelayedRecords.Text = asstringF(DCount("Emp_days", "(Posted=0) and (Total_Late <>0)"))
                    UnPostedOveRecords.Text = asstringF(DCount("Emp_days", "(Posted=0) and (Total_Over <>0)"))
                End If

            End If
        End If


    End Sub
    Public Sub PostTransActions(ByVal isPayrollPost As Boolean)
        Dim Tpost As New TranactionsPost
        Try
            Try




                Dim ExitLoop As Boolean
                Dim TotalRecords As Integer
                Dim postedRecords As Integer
                Dim delayedRecords As Integer
                Dim OveRecords As Integer

                If Not isPayrollPost Then
                    ExitLoop = Tpost.PostTransActions(True, UserSec.UserData.User_id, IsRegistered(), delayedRecords, OveRecords, TotalRecords, postedRecords, IsArabic())
                    ' A False result shows the object's ErrorMessage, but the labels below are
                    ' still updated.
                    If Not ExitLoop Then
                        RaiseErrr(Tpost.ErrorMessage)
                    End If
                    Unpostedrecords.Text = asstringF(TotalRecords)
                    Uncompletedrecords.Text = asstringF(postedRecords)
                Else
                    ExitLoop = Tpost.PostTransActions(True, UserSec.UserData.User_id, IsRegistered(), delayedRecords, OveRecords, TotalRecords, postedRecords, IsArabic())
                    If Not ExitLoop Then
                        RaiseErrr(Tpost.ErrorMessage)
                    End If
                    UnPostedDelayedRecords.Text = asstringF(delayedRecords)
                    UnPostedOveRecords.Text = asstringF(OveRecords)

                End If
                ' This message appears even when posting reported an error, but an exception skips
                ' it and is only logged.
                ShowMessage(BiMsg("", "Process Finished "))
            Catch ex As Exception
                AddToLog(ex.Message, 0)
            End Try
        Catch ex As Exception
            AddToLog(ex.Message, 0)

        End Try
    End Sub
    Protected Sub btn_Ok_Click(sender As Object, e As EventArgs) Handles btn_Ok.Click
        ' Posting needs the edit right; without it only the permission message is raised.
        If Not UserSec.CanUserDoOperation(formname, "edit") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
        Else
            PostTransActions(False)
        End If
    End Sub


End Class
