Namespace Passwordstate

    Public Class Report

        ''' <summary>Every user's scheduled reports when owner is "", else that owner's.</summary>
        Public Shared Function QueryScheduledReports_Admin(ByVal owner As String) As DataTable
            Return Database.Query("SELECT r.ReportID, r.ReportType, r.Enabled, r.ReportName, r.Owner, r.Description, " &
                                  "t.Description AS ReportTypeDescription, r.ReportTime, r.ScheduleType " &
                                  "FROM ScheduledReports r LEFT JOIN ReportTypes t ON t.ReportTypeID = r.ReportType " &
                                  "WHERE @p0 = '' OR r.Owner = @p0", owner)
        End Function

        ''' <summary>Sets Enabled to the opposite of the status passed in ("True" or "False").</summary>
        Public Shared Sub ToggleReportStatus(ByVal reportID As String, ByVal enabled As String)
            Database.Query("UPDATE ScheduledReports SET Enabled = @p1 WHERE ReportID = @p0", reportID, Not CBool(enabled))
        End Sub

        Public Shared Sub DeleteReport(ByVal reportID As String)
            Database.Query("DELETE FROM ScheduledReports WHERE ReportID = @p0", reportID)
        End Sub
    End Class
End Namespace
