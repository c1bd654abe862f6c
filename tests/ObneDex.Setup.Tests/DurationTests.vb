Imports Xunit

Partial Public Class SetupPagesTests

    <Fact>
    Public Sub DurationGroupsShowsAWeeksDutyPast24Hours()
        Site.Exec("INSERT INTO Times_a (Dur_id, Name_a, Name_e, Shift_Type, Total_duty) VALUES (@p0, @p1, @p2, 1, 2880)", 64, "أسبوعي", "Weekly")
        ' 2880 minutes, two days, shows as 48:00 rather than wrapping at 24 hours; the grid's
        ' first cell is the text of its Select link.
        Assert.Contains(Rows(Open("SetupForms/DurationGroups"), "gvDurGroups"), Function(r) r.StartsWith("Select|64|أسبوعي|Weekly|Fixed shift|48:00|"))
    End Sub
End Class
