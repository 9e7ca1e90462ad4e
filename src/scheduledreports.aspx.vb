' Admin page code-behind that lists scheduled reports in a Telerik grid and lets reporting
' administrators toggle, delete or open each report. On first load it checks session status,
' applies saved grid settings and sends users without the "PS Reporting" security admin role to an
' error page. The grid fetches its rows in NeedDataSource, so every action that calls Rebind
' reloads them from Report.QueryScheduledReports_Admin.
Imports System.Text
Imports Telerik.Web.UI
Imports Passwordstate

Partial Public Class admin_reporting_scheduledreports
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Page.IsPostBack = False Then
            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

            litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()

            GridSetting.LoadGridSettings("AdminReports", Session("ScreenResolution"), RadGrid1)

            If SecurityAdmin.QueryIfSecurityAdminRole("PS Reporting") = False Then
                ' Passing True ends the response here, so the rest of the load does not run for a
                ' refused user.
                Response.Redirect("/error/nonsecurityadmin.aspx", True)
            End If

            ' On a passive node the layout actions box is disabled, so grid settings cannot be
            ' saved from there.
            If Session("PassiveNode") = True Then
                GridActionsComboBox.Enabled = False
            End If
        End If
    End Sub

    Protected Sub RadMenu1_ItemClick(ByVal sender As Object, ByVal e As RadMenuEventArgs)
        Dim values As String = e.Item.Value.ToString()
        ' The item value holds fields joined by "¿". The first field goes to every call as the
        ' report identifier, and toggling also needs a third field, so that value must have at
        ' least three parts.
        Dim valueArray() As String = values.Split(New Char() {"¿"c})

        Select Case e.Item.Text

            Case "Toggle Status - Enabled or Disabled"
                Report.ToggleReportStatus(valueArray(0), valueArray(2))
                RadGrid1.Rebind()

            Case "Delete"
                Report.DeleteReport(valueArray(0))
                RadGrid1.Rebind()

        End Select
    End Sub

    Protected Sub RadGrid1_ItemCommand(ByVal source As Object, ByVal e As GridCommandEventArgs) Handles RadGrid1.ItemCommand
        If e.CommandName = "ViewReport" Then
            Dim values As String = e.CommandArgument.ToString()
            Dim valueArray() As String = values.Split(New Char() {"¿"c})

            Response.Redirect("edit.aspx?reportid=" & valueArray(0))
        End If
    End Sub

    Protected Sub RadGrid1_NeedDataSource(ByVal source As Object, ByVal e As GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource
        RadGrid1.DataSource = Report.QueryScheduledReports_Admin("")
    End Sub

    Private Sub RadGrid1_Init(ByVal sender As Object, ByVal e As EventArgs) Handles RadGrid1.Init
        Dim fmnu As GridFilterMenu = RadGrid1.FilterMenu
        Dim i As Integer = 0

        ' The index moves on only when an item is kept. RemoveAt shifts later items down, so the
        ' same index is checked again. For example, with NoFilter, Between, Contains, index 1
        ' drops Between and then keeps Contains at index 1.
        While i < fmnu.Items.Count
            If fmnu.Items(i).Text = "NoFilter" Or _
               fmnu.Items(i).Text = "Contains" Or _
               fmnu.Items(i).Text = "DoesNotContain" Or _
               fmnu.Items(i).Text = "StartsWith" Or _
               fmnu.Items(i).Text = "EndsWith" Or _
               fmnu.Items(i).Text = "EqualTo" Or _
               fmnu.Items(i).Text = "NotEqualTo" Or _
               fmnu.Items(i).Text = "GreaterThan" Or _
               fmnu.Items(i).Text = "LessThan" Or _
               fmnu.Items(i).Text = "GreaterThanOrEqualTo" Or _
               fmnu.Items(i).Text = "LessThanOrEqualTo" Then
                i = i + 1
            Else
                fmnu.Items.RemoveAt(i)
            End If
        End While
    End Sub

    Protected Sub GridActionsComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As RadComboBoxSelectedIndexChangedEventArgs) Handles GridActionsComboBox.SelectedIndexChanged
        Dim pageSizeToSave As String = GridActionsComboBox.SelectedValue

        ' "0" turns paging off and saves "0". "Save" keeps the current page size and saves it. Any
        ' other value is converted to a number and used as the page size, so "50" sets and saves
        ' 50.
        If pageSizeToSave = "0" Then
            RadGrid1.AllowPaging = False
        Else
            If pageSizeToSave <> "Save" Then
                RadGrid1.AllowPaging = True
                RadGrid1.PageSize = pageSizeToSave
            Else
                pageSizeToSave = RadGrid1.PageSize
            End If
        End If

        GridSetting.SaveGridSettings("AdminReports", Session("ScreenResolution"), RadGrid1, pageSizeToSave)
        ' Going back to the first page keeps the grid from pointing past the last page after the
        ' page size changes.
        RadGrid1.CurrentPageIndex = 0
        RadGrid1.Rebind()
        GridActionsComboBox.SelectedValue = "Grid Layout Actions..."

        Dim ShowPopup As New StringBuilder
        ShowPopup.Append("displayPopupMessage('Grid Settings Successfully Saved.');")
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "runJavaScript", ShowPopup.ToString(), True)
    End Sub
End Class
