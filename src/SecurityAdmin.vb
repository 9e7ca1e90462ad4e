Namespace Passwordstate

    Public Class SecurityAdmin

        ''' <summary>True when the session's user holds the role.</summary>
        Public Shared Function QueryIfSecurityAdminRole(ByVal role As String) As Boolean
            ' Both user and role must match exactly; only whether a row exists matters, not what
            ' it holds.
            Return Database.Query("SELECT 1 FROM SecurityAdminRoles WHERE UserID = @p0 AND Role = @p1",
                                  HttpContext.Current.Session("UserID"), role).Rows.Count > 0
        End Function
    End Class
End Namespace
