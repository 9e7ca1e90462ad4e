' Stand-in for Telerik's RadGrid: template columns over NeedDataSource's DataTable, paged, sorted and filtered.

<ParseChildren(True)>
Public Class RadGrid
    Inherits Table
    Implements INamingContainer, IPostBackEventHandler

    Public Event NeedDataSource As EventHandler(Of GridNeedDataSourceEventArgs)
    Public Event ItemCommand As EventHandler(Of GridCommandEventArgs)

    Public Property DataSource As Object
    Public Property AllowSorting As Boolean
    Public Property AllowFilteringByColumn As Boolean
    ''' <summary>
    ''' AllowColumnResize, EnableLinqExpressions, ShowStatusBar and Skin are stored but never read,
    ''' so they change nothing here, while Telerik's grid acts on each.
    ''' </summary>
    Public Property AllowColumnResize As Boolean
    ''' <summary>
    ''' Never read: columns come only from MasterTableView.Columns, whereas Telerik's grid generates
    ''' a column for each field when this is True, which is its default.
    ''' </summary>
    Public Property AutoGenerateColumns As Boolean
    Public Property EnableLinqExpressions As Boolean
    Public Property ShowStatusBar As Boolean
    Public Property Skin As String
    Public ReadOnly Property MasterTableView As New GridTableView
    Public ReadOnly Property GroupingSettings As New GridGroupingSettings
    Public ReadOnly Property ClientSettings As New GridClientSettings
    Public ReadOnly Property FilterMenu As New GridFilterMenu
    Public Property AllowPaging As Boolean
    Public Property PageSize As Integer = 10
    Public Property CurrentPageIndex As Integer
    Private pageCount As Integer

    Protected Overrides Function SaveViewState() As Object
        Return New Object() {MyBase.SaveViewState(), AllowPaging, PageSize, CurrentPageIndex}
    End Function

    Protected Overrides Sub LoadViewState(state As Object)
        MyBase.LoadViewState(state(0))
        AllowPaging = state(1)
        PageSize = state(2)
        CurrentPageIndex = state(3)
    End Sub

    Public Sub Rebind()
        ChildControlsCreated = False
    End Sub

    ' Asks for the data, then makes a row for each item of the current page.
    Protected Overrides Sub CreateChildControls()
        RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs())
        Dim view As New DataView(DataSource, "", If(ViewState("Sort"), ""), DataViewRowState.CurrentRows)
        Dim items = view.Cast(Of DataRowView)().Where(AddressOf PassesFilters).ToList()
        If AllowPaging Then
            pageCount = Math.Max(1, Math.Ceiling(items.Count / PageSize))
            CurrentPageIndex = Math.Min(CurrentPageIndex, pageCount - 1)
            items = items.Skip(CurrentPageIndex * PageSize).Take(PageSize).ToList()
        End If
        For Each item In items
            Dim row As New GridDataItem With {.DataItem = item, .ItemIndex = Controls.Count}
            For Each column In MasterTableView.Columns.Where(Function(c) c.Visible)
                Dim cell As New TableCell()
                cell.MergeStyle(column.ItemStyle)
                column.ItemTemplate.InstantiateIn(cell)
                row.Cells.Add(cell)
            Next
            Controls.Add(row)
            row.DataBind()
        Next
    End Sub

    Private Function FilterFunction(index As Integer) As String
        Return If(ViewState("Function" & index), MasterTableView.Columns(index).CurrentFilterFunction)
    End Function

    Private Function PassesFilters(row As DataRowView) As Boolean
        Dim comparison = If(GroupingSettings.CaseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
        For i = 0 To MasterTableView.Columns.Count - 1
            Dim value As String = ViewState("Filter" & i)
            If value Is Nothing Then Continue For
            Dim cell As String = row(MasterTableView.Columns(i).DataField).ToString()
            Dim order = String.Compare(cell, value, comparison)
            ' Cell and filter are compared as text whatever the column's DataType, and any
            ' function without a case here, such as NoFilter or Between, keeps the row; Telerik's
            ' grid compares by the column's data type and applies Between and the null and empty
            ' checks.
            Select Case FilterFunction(i)
                Case "Contains" : If cell.IndexOf(value, comparison) < 0 Then Return False
                Case "DoesNotContain" : If cell.IndexOf(value, comparison) >= 0 Then Return False
                Case "StartsWith" : If Not cell.StartsWith(value, comparison) Then Return False
                Case "EndsWith" : If Not cell.EndsWith(value, comparison) Then Return False
                Case "EqualTo" : If order <> 0 Then Return False
                Case "NotEqualTo" : If order = 0 Then Return False
                Case "GreaterThan" : If order <= 0 Then Return False
                Case "LessThan" : If order >= 0 Then Return False
                Case "GreaterThanOrEqualTo" : If order < 0 Then Return False
                Case "LessThanOrEqualTo" : If order > 0 Then Return False
            End Select
        Next
        Return True
    End Function

    ' Header links send "Sort$column", pager links "Page$index", filter boxes "Filter".
    Public Sub RaisePostBackEvent(argument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        Dim parts = argument.Split("$"c)
        Select Case parts(0)
            Case "Sort"
                Dim expression = MasterTableView.Columns(parts(1)).SortExpression
                ViewState("Sort") = If(ViewState("Sort") = expression, expression & " DESC", expression)
            Case "Page"
                CurrentPageIndex = parts(1)
            Case "Filter"
                For i = 0 To MasterTableView.Columns.Count - 1
                    ViewState("Filter" & i) = Page.Request.Form(UniqueID & "$Filter" & i)
                    ViewState("Function" & i) = Page.Request.Form(UniqueID & "$Function" & i)
                Next
                CurrentPageIndex = 0
        End Select
        Rebind()
    End Sub

    Protected Overrides Function OnBubbleEvent(source As Object, args As EventArgs) As Boolean
        If TypeOf args Is CommandEventArgs Then RaiseEvent ItemCommand(Me, New GridCommandEventArgs(args))
        Return True
    End Function

    ' Hands each row's client data key values to the browser, where $find(row.id) reads them.
    Protected Overrides Sub OnPreRender(e As EventArgs)
        EnsureChildControls()
        MyBase.OnPreRender(e)
        Dim keys = MasterTableView.ClientDataKeyNames.Split(","c)
        Dim rows = Controls.OfType(Of GridDataItem)().ToDictionary(Function(r) r.ClientID,
            Function(r) keys.ToDictionary(Function(k) k, Function(k) DataBinder.Eval(r.DataItem, k).ToString()))
        Dim json As New Script.Serialization.JavaScriptSerializer()
        Page.ClientScript.RegisterStartupScript(GetType(RadGrid), ClientID,
            String.Format("radGridRows({0}, {1});", json.Serialize(keys), json.Serialize(rows)), True)
    End Sub

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        Dim columns = MasterTableView.Columns
        Dim shown = Enumerable.Range(0, columns.Count).Where(Function(i) columns(i).Visible).ToList()
        Dim link = Function(argument As String) Page.ClientScript.GetPostBackEventReference(Me, argument)
        writer.Write("<tr>")
        For Each i In shown
            columns(i).HeaderStyle.AddAttributesToRender(writer)
            writer.RenderBeginTag(HtmlTextWriterTag.Th)
            writer.Write(If(AllowSorting AndAlso columns(i).SortExpression <> "", "<a href=""javascript:{0}"">{1}</a>", "{1}"), link("Sort$" & i), columns(i).HeaderText)
            writer.RenderEndTag()
        Next
        writer.Write("</tr>")
        If AllowFilteringByColumn Then
            writer.Write("<tr>")
            For Each i In shown
                writer.Write("<td>")
                If columns(i).AllowFiltering Then
                    writer.Write("<input name=""{0}$Filter{1}"" value=""{2}"" style=""width:{3}"" onchange=""{4}"" /><select name=""{0}$Function{1}"" onchange=""{4}"">",
                        UniqueID, i, HttpUtility.HtmlAttributeEncode(ViewState("Filter" & i)), columns(i).FilterControlWidth, link("Filter"))
                    For Each item In FilterMenu.Items
                        writer.Write("<option{0}>{1}</option>", If(item.Text = FilterFunction(i), " selected", ""), item.Text)
                    Next
                    writer.Write("</select>")
                End If
                writer.Write("</td>")
            Next
            writer.Write("</tr>")
        End If
        RenderChildren(writer)
        If AllowPaging Then
            writer.Write("<tr><td colspan=""{0}"">", shown.Count)
            For p = 0 To pageCount - 1
                writer.Write(If(p = CurrentPageIndex, "<b>{1}</b> ", "<a href=""javascript:{0}"">{1}</a> "), link("Page$" & p), p + 1)
            Next
            writer.Write("</td></tr>")
        End If
    End Sub
End Class

' A grid row, and the container of its templates: Container.DataItem is its data item.
Public Class GridDataItem
    Inherits TableRow
    Implements IDataItemContainer

    Public Property DataItem As Object Implements IDataItemContainer.DataItem
    Public Property ItemIndex As Integer Implements IDataItemContainer.DataItemIndex, IDataItemContainer.DisplayIndex
End Class

<ParseChildren(True)>
Public Class GridTableView
    ''' <summary>
    ''' DataKeyNames is never read, so the grid exposes no server-side key values, as Telerik's grid
    ''' does through DataKeyValues.
    ''' </summary>
    Public Property DataKeyNames As String
    Public Property ClientDataKeyNames As String
    Public ReadOnly Property PagerStyle As New LooksSettings
    Public ReadOnly Property Columns As New List(Of GridTemplateColumn)
End Class

<ParseChildren(True)>
Public Class GridTemplateColumn
    Public Property DataField As String
    Public Property DataType As String
    Public Property UniqueName As String
    Public Property HeaderText As String
    Public Property SortExpression As String
    Public Property Visible As Boolean = True
    Public Property Reorderable As Boolean = True
    Public Property AllowFiltering As Boolean = True
    ''' <summary>
    ''' Never read: every filter box posts back on change, whereas Telerik's grid does so only when
    ''' this is True and otherwise waits for a choice from the filter menu.
    ''' </summary>
    Public Property AutoPostBackOnFilter As Boolean
    Public Property CurrentFilterFunction As String = "NoFilter"
    Public Property FilterControlWidth As Unit
    Public ReadOnly Property ItemStyle As New TableItemStyle
    Public ReadOnly Property HeaderStyle As New TableItemStyle
    <TemplateContainer(GetType(GridDataItem))>
    Public Property ItemTemplate As ITemplate
End Class

' The filter functions that the grid's filter boxes offer, one item for each.
Public Class GridFilterMenu
    Inherits RadMenu

    Public Sub New()
        For Each name In ("NoFilter Contains DoesNotContain StartsWith EndsWith EqualTo NotEqualTo GreaterThan LessThan " &
                          "GreaterThanOrEqualTo LessThanOrEqualTo Between NotBetween IsEmpty NotIsEmpty IsNull NotIsNull").Split(" "c)
            Items.Add(New RadMenuItem With {.Text = name})
        Next
    End Sub
End Class

Public Class GridGroupingSettings
    Public Property CaseSensitive As Boolean = True
End Class

' Settings that only set looks or client behaviour: every attribute parses and does nothing.
Public Class LooksSettings
    Implements IAttributeAccessor

    Public Function GetAttribute(key As String) As String Implements IAttributeAccessor.GetAttribute
        Return Nothing
    End Function

    Public Sub SetAttribute(key As String, value As String) Implements IAttributeAccessor.SetAttribute
    End Sub
End Class

Public Class GridClientSettings
    Inherits LooksSettings
    Public ReadOnly Property Selecting As New LooksSettings
    Public ReadOnly Property Resizing As New LooksSettings
End Class

Public Class GridNeedDataSourceEventArgs
    Inherits EventArgs
End Class

Public Class GridCommandEventArgs
    Inherits CommandEventArgs

    Public Sub New(e As CommandEventArgs)
        MyBase.New(e)
    End Sub
End Class

