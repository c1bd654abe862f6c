''' <summary>
''' Date-range picker control: each end has a text box filled from a calendar, plus a second text
''' box that is read instead when Setupdata.UseHijri is set. Image buttons reveal the calendars;
''' picking a date formats it into the text box, hides the calendar and stores its integer form in
''' Session under "DateFrom" or "DateTo". The string properties return the box text, and the integer
''' properties convert it with StrToDate and DateToInt.
''' </summary>
Public Class Date_From_TO
    Inherits System.Web.UI.UserControl
    Dim dates_ As New Dates

    Public Property DateFrom() As String
        Get
            Return IIf(Setupdata.UseHijri, txtDate0.Text, txtDate.Text)
        End Get
        Set(ByVal value As String)
            ' Writes only txtDate, whatever UseHijri is, so with UseHijri set the getter reads a
            ' different box.
            txtDate.Text = value
        End Set
    End Property

    Public Property DateTo() As String
        Get
            Return IIf(Setupdata.UseHijri, txtTo0.Text, txtTo.Text)
        End Get
        Set(ByVal value As String)
            txtTo.Text = value
        End Set
    End Property

    Public ReadOnly Property DateFromi() As Integer
        Get
            ' IIf evaluates both conversions before choosing, so both text boxes are parsed on
            ' every read.
            Return IIf(Setupdata.UseHijri, DateToInt(StrToDate(txtDate0.Text)), DateToInt(StrToDate(txtDate.Text)))
        End Get
    End Property

    Public ReadOnly Property DateToi() As Integer
        Get
            Return IIf(Setupdata.UseHijri, DateToInt(StrToDate(txtTo0.Text)), DateToInt(StrToDate(txtTo.Text)))
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsPostBack Then
        End If
    End Sub

    Protected Sub Calendar1_VisibleMonthChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MonthChangedEventArgs) Handles Calendar1.VisibleMonthChanged
    End Sub
    Protected Sub Calendar2_VisibleMonthChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MonthChangedEventArgs) Handles Calendar2.VisibleMonthChanged
    End Sub

    Protected Sub Calendar1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calendar1.SelectionChanged
        txtDate.Text = DateToString(DateToInt(Calendar1.SelectedDate))
        Calendar1.Visible = False
        ' Reparsing the formatted text keeps the Session value in step with what the box shows.
        Dim nn As Integer = DateToInt(StrToDate(txtDate.Text))
        Session("DateFrom") = nn
    End Sub

    Protected Sub Calendar2_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calendar2.SelectionChanged
        txtTo.Text = DateToString(DateToInt(Calendar2.SelectedDate))
        Calendar2.Visible = False
        Dim nn As Integer = DateToInt(StrToDate(txtTo.Text))
        Session("DateTo") = nn
    End Sub

    Protected Sub imgPopup_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgPopup.Click
        ' The calendar stays visible until a date is selected.
        Calendar1.Visible = True

    End Sub

    Protected Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        Calendar2.Visible = True
    End Sub

 End Class
