Namespace Passwordstate

    ''' <summary>The page size that each user saved for a grid at a screen resolution; "0" is every row.</summary>
    Public Class GridSetting

        Public Shared Sub LoadGridSettings(ByVal gridName As String, ByVal screenResolution As String, ByVal grid As RadGrid)
            ' A Nothing resolution is stored and looked up as the empty string, so saves and loads
            ' without a resolution share one row per user and grid.
            Dim rows As DataRowCollection = Database.Query("SELECT PageSize FROM GridSettings WHERE UserID = @p0 AND GridName = @p1 AND ScreenResolution = @p2",
                                                           HttpContext.Current.Session("UserID"), gridName, If(screenResolution, "")).Rows
            If rows.Count > 0 Then
                ' A stored 0 turns paging off, so every row shows; any other value turns paging on
                ' and sets the page size, so 20 gives pages of 20 rows. Without a saved row the
                ' grid keeps its own settings.
                grid.AllowPaging = rows(0)("PageSize") <> 0
                If grid.AllowPaging Then grid.PageSize = rows(0)("PageSize")
            End If
        End Sub

        Public Shared Sub SaveGridSettings(ByVal gridName As String, ByVal screenResolution As String, ByVal grid As RadGrid, ByVal pageSize As String)
            Database.Query("INSERT OR REPLACE INTO GridSettings (UserID, GridName, ScreenResolution, PageSize) VALUES (@p0, @p1, @p2, @p3)",
                           HttpContext.Current.Session("UserID"), gridName, If(screenResolution, ""), CInt(pageSize))
        End Sub
    End Class
End Namespace
