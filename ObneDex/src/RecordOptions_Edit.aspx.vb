''' <summary>
''' A settings page that lets a user with the right permissions view and change firm details, badge
''' numbering, time and clock rules, and mail sender settings. Page_Load checks the "Open"
''' permission and fills the controls from a Security_ object's SetupData on the first request only.
''' Menu1_MenuItemClick switches the MultiView tab that holds each group of controls. btnOk_Click
''' checks the separate "edit" permission, copies every control back into a new SetupData and saves
''' it. Load and save use the same field-to-control pairs, so adding a setting means changing both
''' methods.
''' </summary>
Public Class OptionsSetup
    Inherits BasForm
    Dim formname As String = "Options_Edit"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without "Open" rights, the user sees an error and is sent to DefaultPage. Nothing below
        ' runs, so no settings reach the controls.
        If Not UserSec.CanUserDoOperation(formname, "Open") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Response.Redirect(DefaultPage)
            Response.Flush()
            Exit Sub
        End If
        ' Controls are filled only on the first request. On a postback, such as a tab click or OK,
        ' refilling them here would overwrite the user's edits before btnOk_Click reads them.
        If Not (IsPostBack) Then

            Dim security As New Security_
            ' The same (0, 0) argument pair is passed to SaveSetupData in btnOk_Click, so this
            ' page reads and writes one settings record.
            security.ReadOptions(0, 0)
            txtFirmName.Text = security.SetupData.FirmInfo_Name
            txtAddress.Text = security.SetupData.FirmInfo_Address
            txtPhone.Text = security.SetupData.FirmInfo_Phone
            txtFax.Text = security.SetupData.FirmInfo_Fax
            txtFooter.Text = security.SetupData.FooterText

            txtBadgeDigits.Text = security.SetupData.BadgeDigits
            txtMaxBadgeDigits.Text = security.SetupData.MaxBadgeDigits
            txtBadgeOffset.Text = security.SetupData.BadgeOffset
            cbAlphaNumericBabge.Checked = security.SetupData.AlphaNumericBabge
            txtBabgeseqStart.Text = security.SetupData.BadgeSeqStart
            ' BadgeSeq is used as a position in the radio list, and btnOk_Click stores
            ' SelectedIndex back. Reordering the list items would change which stored value each
            ' choice means.
            rblBadgeNumber.SelectedIndex = security.SetupData.BadgeSeq

            ' Integer settings go through IntToStr for display, and btnOk_Click parses them back
            ' with StrToInt.
            txtGrowCount.Text = IntToStr(security.SetupData.GRowCount)
            txtHDiscINAM.Text = IntToStr(security.SetupData.HDiscINAM)
            txtHDiscINPM.Text = IntToStr(security.SetupData.HDiscINPM)
            txtHDiscOUTAM.Text = IntToStr(security.SetupData.HDiscOUTAM)
            txtHDiscOUTPM.Text = IntToStr(security.SetupData.HDiscOUTPM)
            cbExcludeWeekEndFromEmpVac.Checked = security.SetupData.ExcludeWeekEndFromEmpVac

            cbCalcAfterPermitionTime.Checked = security.SetupData.CalcAfterPermitionTime
            cbKeepTransFile.Checked = security.SetupData.KeepTransFile
            txtOverTimeUnit.Text = security.SetupData.OverTimeUnit
            txtOverTimeScale.Text = security.SetupData.OverTimeScale
            txtHOverTimeScale.Text = security.SetupData.HOverTimeScale
            cbIgnoreEarlyTime.Checked = security.SetupData.IgnoreEarlyTime
            cbClockReset.Checked = security.SetupData.ClockReset
            cbUseSerialAmano.Checked = security.SetupData.UseSerialAmano
            cbUseBeginEndShifts.Checked = security.SetupData.UseBeginEndShifts
            txtTimeGap.Text = security.SetupData.TimeGap
            cbUseHijri.Checked = security.SetupData.UseHijri
            cbTimeAM_PM.Checked = security.SetupData.TimeAM_PM
            cbIgnoreInBefore.Checked = security.SetupData.IgnoreTransbef
            txtIgnoreTransbefTime.Text = security.SetupData.IgnoreTransbefTime
            cbLeaveEarly.Checked = security.SetupData.LeaveEarly
            cbSecondCheckOut.Checked = security.SetupData.SecondTransCheckOut


            cbAllowMailSender.Checked = security.SetupData.AllowMailSender
            cbAllowAutomaticMail.Checked = security.SetupData.Mail.Automatic
            txtFrom.Text = security.SetupData.Mail.SenderAdress
            txtPassword.Text = security.SetupData.Mail.SenderPassword
            txtBcc.Text = security.SetupData.Mail.BCC
            txtCC.Text = security.SetupData.Mail.CC
            txtHost.Text = security.SetupData.Mail.Host
            txtPort.Text = IntToStr(security.SetupData.Mail.Port)
            txtAbsenceDays.Text = IntToStr(security.SetupData.Mail.AbsenceDay)
            cbAllowAutomaticMail.Checked = security.SetupData.Mail.SendAutoToManager
            ' The stored day number becomes the selected item's value. It must match one of the
            ' list's item values, for example "5" for a list holding "1" to "28".
            ddlDayNumber.SelectedValue = IntToStr(security.SetupData.Mail.DayNumber)
            cbAllowAttachPrevMonthReport.Checked = security.SetupData.Mail.SendPrevMonthReport

        End If
    End Sub

    Protected Sub Menu1_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles Menu1.MenuItemClick
        ' Each menu item's Value must be the integer index of its view. For example, Value "3"
        ' parses to 3 and shows the fourth view. A non-numeric value makes Integer.Parse throw.
        MultiView1.ActiveViewIndex = Integer.Parse(e.Item.Value)
        ' All five tab captions are set back to their fixed texts after every click.
        Menu1.Items(0).Text = "Firm setup"
        Menu1.Items(1).Text = "General options"
        Menu1.Items(2).Text = "Clock options"
        Menu1.Items(3).Text = "Badge options"
        Menu1.Items(4).Text = "Mail sender"
        ' e.Item.Value is a string here, compared against integer cases through Visual Basic's
        ' implicit conversion.
        Select Case e.Item.Value
            Case 0 : Menu1.Items(0).Text = "Firm setup"
            Case 1 : Menu1.Items(1).Text = "General options"
            Case 2 : Menu1.Items(2).Text = "Clock options"
            Case 3 : Menu1.Items(3).Text = "Badge options"
            Case 4 : Menu1.Items(4).Text = "Mail sender"
        End Select
    End Sub

    Protected Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' Saving needs the "edit" right, separate from the "Open" right checked on load. A user
        ' who can view the page may still be refused here, and nothing is saved.
        If Not UserSec.CanUserDoOperation(formname, "edit") Then
            RaiseError(BiMsg(MSG0001A, MSG0001E))
            Exit Sub
        End If

        ' A fresh Security_ is used and ReadOptions is not called. The SetupData sent to
        ' SaveSetupData holds the values assigned below, plus whatever the constructor sets.
        Dim security As New Security_
        security.SetupData.FirmInfo_Name = txtFirmName.Text
        security.SetupData.FirmInfo_Address = txtAddress.Text
        security.SetupData.FirmInfo_Phone = txtPhone.Text
        security.SetupData.FirmInfo_Fax = txtFax.Text
        security.SetupData.FooterText = txtFooter.Text

        ' Badge fields are converted with StrToInt, like the other numeric fields.
        security.SetupData.BadgeDigits = StrToInt(txtBadgeDigits.Text)
        security.SetupData.MaxBadgeDigits = StrToInt(txtMaxBadgeDigits.Text)
        security.SetupData.BadgeOffset = StrToInt(txtBadgeOffset.Text)
        security.SetupData.AlphaNumericBabge = cbAlphaNumericBabge.Checked
        ' BadgeSeqStart is assigned the raw text, while the fields above it are converted.
        security.SetupData.BadgeSeqStart = txtBabgeseqStart.Text
        ' The position of the chosen radio item is stored, the reverse of the load in Page_Load.
        security.SetupData.BadgeSeq = rblBadgeNumber.SelectedIndex

        security.SetupData.GRowCount = StrToInt(txtGrowCount.Text)
        security.SetupData.HDiscINAM = StrToInt(txtHDiscINAM.Text)
        security.SetupData.HDiscINPM = StrToInt(txtHDiscINPM.Text)
        security.SetupData.HDiscOUTAM = StrToInt(txtHDiscOUTAM.Text)
        security.SetupData.HDiscOUTPM = StrToInt(txtHDiscOUTPM.Text)
        security.SetupData.ExcludeWeekEndFromEmpVac = cbExcludeWeekEndFromEmpVac.Checked

        security.SetupData.CalcAfterPermitionTime = cbCalcAfterPermitionTime.Checked
        security.SetupData.KeepTransFile = cbKeepTransFile.Checked
        security.SetupData.OverTimeUnit = StrToInt(txtOverTimeUnit.Text)
        security.SetupData.OverTimeScale = StrToInt(txtOverTimeScale.Text)
        security.SetupData.HOverTimeScale = StrToInt(txtHOverTimeScale.Text)
        security.SetupData.IgnoreEarlyTime = cbIgnoreEarlyTime.Checked
        security.SetupData.ClockReset = cbClockReset.Checked
        security.SetupData.UseSerialAmano = cbUseSerialAmano.Checked
        security.SetupData.UseBeginEndShifts = cbUseBeginEndShifts.Checked

        security.SetupData.TimeGap = StrToInt(txtTimeGap.Text)
        security.SetupData.UseHijri = cbUseHijri.Checked
        security.SetupData.TimeAM_PM = cbTimeAM_PM.Checked
        security.SetupData.IgnoreTransbef = cbIgnoreInBefore.Checked
        security.SetupData.IgnoreTransbefTime = txtIgnoreTransbefTime.Text
        security.SetupData.LeaveEarly = cbLeaveEarly.Checked
        security.SetupData.SecondTransCheckOut = cbSecondCheckOut.Checked

        security.SetupData.AllowMailSender = cbAllowMailSender.Checked
        security.SetupData.Mail.Automatic = cbAllowAutomaticMail.Checked
        security.SetupData.Mail.SenderAdress = txtFrom.Text
        security.SetupData.Mail.SenderPassword = txtPassword.Text
        security.SetupData.Mail.BCC = txtBcc.Text
        security.SetupData.Mail.CC = txtCC.Text
        security.SetupData.Mail.Host = txtHost.Text
        ' The port text goes through StrToInt, matching IntToStr when the page loads.
        security.SetupData.Mail.Port = StrToInt(txtPort.Text)
        security.SetupData.Mail.AbsenceDay = StrToInt(txtAbsenceDays.Text)
        security.SetupData.Mail.SendAutoToManager = cbAllowAutomaticMail.Checked
        ' The dropdown's selected value is stored as the day number, so item values must be
        ' numeric strings.
        security.SetupData.Mail.DayNumber = StrToInt(ddlDayNumber.SelectedValue)
        security.SetupData.Mail.SendPrevMonthReport = cbAllowAttachPrevMonthReport.Checked

        ' A failed save is reported through RaiseError instead of ending the request. On success,
        ' no message is raised here.
        Try
            security.SaveSetupData(0, 0)
        Catch ex As Exception
            RaiseError(ex.Message)
        End Try

    End Sub
End Class
