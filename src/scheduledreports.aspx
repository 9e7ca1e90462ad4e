<%@ Page Language="vb" AutoEventWireup="false" Inherits="admin_reporting_scheduledreports" CodeBehind="scheduledreports.aspx.vb" EnableEventValidation="true" ViewStateEncryptionMode="Always" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server" id="Head1">
  
  <link rel="stylesheet" type="text/css" href="~/App_Themes/stylesheet-8000.css" />
  <link rel="stylesheet" type="text/css" href="~/App_Themes/Menu.Metro.css" />
<script type="text/javascript" src="/App_JScript/jquery-1.9.1.min.js"></script>
<script type="text/javascript" src="/App_JScript/cs_library-8136.min.js"></script>
<title></title>

  <asp:Literal ID="litHead" runat="server" />

  <telerik:RadCodeBlock runat="server">
  <link rel="stylesheet" type="text/css" href="<%= Telerik.Web.SkinRegistrar.GetWebResourceUrl(Me.Page, GetType(Telerik.Web.UI.RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png") %>" />
  </telerik:RadCodeBlock>

  <telerik:RadCodeBlock runat="server" ID="RadCodeBlock1">
  <style type="text/css">

    /* Top Level Menu Layout */
    DIV.RadMenu_Metro.Menu.rmGroup > UL li.rmItem { overflow: visible; }
    .RadMenu ul.rmVertical { min-width: 70px; }
    .RadMenu_Metro ul.rmVertical { z-index: 250; } 
    .RadGrid .menu-icon { background-repeat: no-repeat; transition: background-color 0s linear,background-position 0s linear; }

    /* Toggle Action Icon */
    .RadGrid TABLE.rgDetailTable TR TD.toggle-icon + TD INPUT, .RadGrid TABLE.rgDetailTable TR TD.toggle-icon + TD .rcbInput { position: static; }
    .RadGrid .toggle-icon { width: 20px; height: 20px; background-position: -25px -937px; } 
    .RadGrid .toggle-icon:hover { background-position: -75px -937px; }

    /* Delete Action Icon */
    .RadGrid .delete-icon { width: 20px; height: 20px; background-position: -150px -937px; } 
    .RadGrid .delete-icon:hover { background-position: -125px -937px; }

  </style>

</telerik:RadCodeBlock>

</head>
<body>
    <form id="form1" runat="server">
    <telerik:RadScriptManager runat="server" ID="RadScriptManager1" AsyncPostBackTimeout="3600"></telerik:RadScriptManager>
    <telerik:RadAjaxManager runat="server" ID="RadAjaxManager1" AsyncPostBackTimeout="3600">
      <AjaxSettings>
          <telerik:AjaxSetting AjaxControlID="RadGrid1">
            <UpdatedControls>
              <telerik:AjaxUpdatedControl ControlID="RadGrid1" />
            </UpdatedControls>
          </telerik:AjaxSetting>
      </AjaxSettings>
    </telerik:RadAjaxManager>
    <div id="outerPageContainer" class="outerPageContainer">
        <telerik:RadAjaxPanel runat="server" ID="MainPanel" Width="100%" Height="100%" CssClass="mainPanel">
        <div id="innerPageContainer" class="innerPageContainer" style="overflow: visible;">
        <div id="paddingContainer" class="paddingContainer">
    <div class="title"><asp:Image runat="server" ID="Image2" ImageUrl="~/images/black-history-16.png" ImageAlign="Baseline" />&nbsp;Scheduled Reports</div> 
    <div class="line" style="width: 220px;"></div> 
    Listed below are all the scheduled reports created by users.
    <br /><br /><br />
    <telerik:RadGrid runat="server" ID="RadGrid1" AllowPaging="True" AllowSorting="True" Skin="Metro" AutoGenerateColumns="False" AllowColumnResize="True" PageSize="10" ShowStatusBar="True" EnableLinqExpressions="False" AllowFilteringByColumn="True">
        <MasterTableView DataKeyNames="ReportID,ReportType,Enabled" ClientDataKeyNames="ReportID,ReportType,Enabled">
                <PagerStyle Mode="Advanced"></PagerStyle>
                <Columns>
            <telerik:GridTemplateColumn Visible="false" DataType="System.Int32" SortExpression="ReportID" HeaderText="ReportID" UniqueName="ReportID" DataField="ReportID">
              <ItemTemplate>
                <%# Eval("ReportID") %>
              </ItemTemplate>
              <ItemStyle></ItemStyle>
            </telerik:GridTemplateColumn>
      
      <telerik:GridTemplateColumn HeaderText="Actions" UniqueName="ActionsColumn" AllowFiltering="false">
        <ItemTemplate>
        <telerik:RadMenu runat="server" ID="RadMenu1" Skin="Metro" style="padding-left: 15px; z-index: 10;" OnClientItemClicking="onGridMenuClicked" BorderColor="Transparent" BackColor="Transparent" ForeColor="Transparent" ClickToOpen="true" ExpandAnimation-Duration="1" CollapseAnimation-Duration="1" OnItemClick="RadMenu1_ItemClick">
                  <Items>
                      <telerik:RadMenuItem ImageUrl="~/images/action3.png" HoveredImageUrl="~/images/action3_hover.png" ExpandedImageUrl="~/images/action3_expanded.png" Value="RootMenu" GroupSettings-OffsetY="2" GroupSettings-OffsetX="1" style="height:18px; margin-top: -2px; cursor: pointer;" runat="server" PostBack="false">
                          <Items>
                              <telerik:RadMenuItem runat="server" FocusedCssClass="BaseColor" Text="Toggle Status - Enabled or Disabled" ImageUrl="~/images/black-toggle-16.png" style="cursor: pointer;" />
                              <telerik:RadMenuItem runat="server" FocusedCssClass="BaseColor" Text="Delete" ImageUrl="~/images/black-delete-16.png" style="cursor: pointer;" />
                          </Items>
                      </telerik:RadMenuItem>
                  </Items>
              </telerik:RadMenu>
            </ItemTemplate>
            <ItemStyle Width="60px" HorizontalAlign="Left" />
            <HeaderStyle HorizontalAlign="Center" />
        </telerik:GridTemplateColumn>
        <telerik:GridTemplateColumn UniqueName="ReportName" DataField="ReportName" SortExpression="ReportName" HeaderText="Report Name" AutoPostBackOnFilter="true" CurrentFilterFunction="Contains" FilterControlWidth="300px">
          <ItemTemplate>
                <asp:LinkButton runat="server" ID="ReportLinkButton" CssClass="GridHyperlink" CommandArgument='<%# String.Format("{0}", Eval("ReportID")) %>' CommandName="ViewReport"><%# HttpUtility.HtmlEncode(Eval("ReportName").ToString())%></asp:LinkButton>
            </ItemTemplate>
          <ItemStyle HorizontalAlign="Left" />
            <HeaderStyle HorizontalAlign="Left" />
        </telerik:GridTemplateColumn>
        <telerik:GridTemplateColumn DataField="Owner" DataType="System.String" SortExpression="Owner" HeaderText="Owner" UniqueName="Owner" AutoPostBackOnFilter="true" CurrentFilterFunction="Contains">
          <ItemTemplate>
            <%# HttpUtility.HtmlEncode(Eval("Owner")) %>
          </ItemTemplate>
          <ItemStyle></ItemStyle>
        </telerik:GridTemplateColumn>
        <telerik:GridTemplateColumn DataField="Description" DataType="System.String" SortExpression="Description" HeaderText="Description" UniqueName="Description" AutoPostBackOnFilter="true" CurrentFilterFunction="Contains">
          <ItemTemplate>
            <%# HttpUtility.HtmlEncode(Eval("Description")) %>
          </ItemTemplate>
          <ItemStyle></ItemStyle>
        </telerik:GridTemplateColumn>
        <telerik:GridTemplateColumn DataField="ReportTypeDescription" DataType="System.String" SortExpression="ReportTypeDescription" HeaderText="Report Type" UniqueName="ReportTypeDescription" AutoPostBackOnFilter="true" CurrentFilterFunction="Contains">
          <ItemTemplate>
            <%# HttpUtility.HtmlEncode(Eval("ReportTypeDescription")) %>
          </ItemTemplate>
          <ItemStyle></ItemStyle>
        </telerik:GridTemplateColumn>
        <telerik:GridTemplateColumn DataField="ReportTime" DataType="System.String" SortExpression="ReportTime" HeaderText="Run Report At" UniqueName="ReportTime" AllowFiltering="false">
          <ItemTemplate>
            <%# HttpUtility.HtmlEncode(Eval("ReportTime")) %>
          </ItemTemplate>
          <ItemStyle></ItemStyle>
        </telerik:GridTemplateColumn>
      <telerik:GridTemplateColumn DataField="ScheduleType" DataType="System.String" SortExpression="ScheduleType" HeaderText="Schedule Type" UniqueName="ScheduleType" AutoPostBackOnFilter="true" CurrentFilterFunction="Contains">
          <ItemTemplate>
            <%# HttpUtility.HtmlEncode(Eval("ScheduleType")) %>
          </ItemTemplate>
          <ItemStyle></ItemStyle>
        </telerik:GridTemplateColumn>
        <telerik:GridTemplateColumn DataType="System.Boolean" DataField="Enabled" UniqueName="Enabled" SortExpression="Enabled" HeaderText="Enabled" Reorderable="False" AllowFiltering="False" ItemStyle-HorizontalAlign="Center">
          <ItemTemplate><asp:Image runat="server" ID="EnabledImage" BorderWidth="0" ImageUrl='<%# IIf(DataBinder.Eval(Container.DataItem, "Enabled").ToString() = "False", "/images/no.png", "/images/yes.png") %>' Style="vertical-align: middle;" />
        </ItemTemplate>
        <ItemStyle />
            <HeaderStyle HorizontalAlign="Center" Width="100px" />
        </telerik:GridTemplateColumn>
      </Columns>
      </MasterTableView>
        <GroupingSettings CaseSensitive="False"></GroupingSettings>
        <ClientSettings AllowColumnsReorder="True" ReorderColumnsOnClient="False" ColumnsReorderMethod="Reorder" EnableRowHoverStyle="True">
            <Selecting AllowRowSelect="False" />
            <Resizing AllowResizeToFit="True" AllowColumnResize="True" AllowRowResize="False" ResizeGridOnColumnResize="False" ClipCellContentOnResize="False" EnableRealTimeResize="False"></Resizing>
        </ClientSettings>
        <FilterMenu Skin="Metro" EnableTheming="True"><CollapseAnimation Duration="200" Type="OutQuint"></CollapseAnimation></FilterMenu>
    </telerik:RadGrid>
    <div style="margin-top: 8px;">
        <div id="GridActions" style="display:inline;" runat="server">
            <telerik:RadComboBox ID="GridActionsComboBox" runat="server" Skin="Metro" Width="160px" AutoPostBack="True" OnClientSelectedIndexChanging="GridActionsIndexChanging" ZIndex="10000">
              <Items>
                <telerik:RadComboBoxItem runat="server" Text="Grid Layout Actions..." Font-Italic="true" />
                <telerik:RadComboBoxItem runat="server" Text="Save Grid Layout" Value="Save" ImageUrl="/images/black-save-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 10 Records" Value="10" ImageUrl="/images/black-bars-10-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 20 Records" Value="20" ImageUrl="/images/black-bars-20-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 30 Records" Value="30" ImageUrl="/images/black-bars-30-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 40 Records" Value="40" ImageUrl="/images/black-bars-40-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 50 Records" Value="50" ImageUrl="/images/black-bars-50-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to All Records" Value="0" ImageUrl="/images/black-bars-all-16.png" />
              </Items>
            </telerik:RadComboBox>
        </div>
    </div>
    </div>
            </div>
    </telerik:RadAjaxPanel>
    </div>

    
    </form>
</body>
</html>
