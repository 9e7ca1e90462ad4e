' Stand-in for Telerik's menu, combo box, script and AJAX controls, with their client calls.

Namespace Global.Telerik.Web
    Public Class SkinRegistrar
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, name As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, name)
        End Function
    End Class
End Namespace

Public Class ControlItem
    Inherits LooksSettings
    Private itemValue As String
    Public Property Text As String
    Public Property ImageUrl As String

    Public Property Value As String
        Get
            Return If(itemValue, Text)
        End Get
        Set(value As String)
            itemValue = value
        End Set
    End Property
End Class

<ParseChildren(True)>
Public Class RadMenuItem
    Inherits ControlItem
    Public Property Style As String
    Public Property PostBack As Boolean = True
    Public ReadOnly Property GroupSettings As New MenuItemGroupSettings
    Public ReadOnly Property Items As New List(Of RadMenuItem)
End Class

Public Class MenuItemGroupSettings
    Public Property OffsetX As Integer
    Public Property OffsetY As Integer
End Class

Public Class AnimationSettings
    Public Property Duration As Integer
    Public Property Type As String
End Class

Public Delegate Sub RadMenuEventHandler(sender As Object, e As RadMenuEventArgs)

Public Class RadMenuEventArgs
    Inherits EventArgs
    Public ReadOnly Property Item As RadMenuItem

    Public Sub New(item As RadMenuItem)
        Me.Item = item
    End Sub
End Class

' Nested lists of items: a click calls OnClientItemClicking, then posts "path|value" back.
<ParseChildren(True)>
Public Class RadMenu
    Inherits Panel
    Implements IPostBackEventHandler

    Public Event ItemClick As RadMenuEventHandler
    Public Property Skin As String
    ''' <summary>
    ''' Never read: submenus open on click whether or not this is set, while Telerik's menu opens
    ''' them on hover unless it is True.
    ''' </summary>
    Public Property ClickToOpen As Boolean
    Public Property OnClientItemClicking As String
    ''' <summary>
    ''' Both animation settings are parsed but never used, so groups show and hide at once instead
    ''' of animating as in Telerik's menu.
    ''' </summary>
    Public ReadOnly Property ExpandAnimation As New AnimationSettings
    Public ReadOnly Property CollapseAnimation As New AnimationSettings
    Public ReadOnly Property Items As New List(Of RadMenuItem)

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        RenderItems(writer, Items, "")
    End Sub

    Private Sub RenderItems(writer As HtmlTextWriter, items As List(Of RadMenuItem), path As String)
        writer.Write(If(path = "", "<ul style=""list-style:none"">", "<ul hidden style=""position:absolute;z-index:1;list-style:none;background:#fff"">"))
        For i = 0 To items.Count - 1
            Dim item = items(i)
            writer.Write("<li style=""{0}""><a href=""#"" data-value=""{1}"" onclick=""return radMenuClick(this, '{2}', '{3}', {4}, {5})"">",
                item.Style, HttpUtility.HtmlAttributeEncode(item.Value), UniqueID, path & i, If(OnClientItemClicking, "null"), If(item.PostBack, "true", "false"))
            If item.ImageUrl <> "" Then writer.Write("<img src=""{0}"" alt="""" /> ", ResolveUrl(item.ImageUrl))
            writer.Write(HttpUtility.HtmlEncode(item.Text) & "</a>")
            If item.Items.Count > 0 Then RenderItems(writer, item.Items, path & i & ":")
            writer.Write("</li>")
        Next
        writer.Write("</ul>")
    End Sub

    Public Sub RaisePostBackEvent(argument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        Dim parts = argument.Split(New Char() {"|"c}, 2)
        Dim item As RadMenuItem = Nothing
        Dim list = Items
        For Each index In parts(0).Split(":"c)
            item = list(index)
            list = item.Items
        Next
        item.Value = parts(1)
        RaiseEvent ItemClick(Me, New RadMenuEventArgs(item))
    End Sub
End Class

Public Class RadComboBoxItem
    Inherits ControlItem
    Public ReadOnly Property Font As FontInfo = New Style().Font
End Class

Public Class RadComboBoxSelectedIndexChangedEventArgs
    Inherits EventArgs
End Class

' A select box: a change calls OnClientSelectedIndexChanging, then posts back when AutoPostBack.
<ParseChildren(True)>
Public Class RadComboBox
    Inherits WebControl
    Implements IPostBackDataHandler

    Public Event SelectedIndexChanged As EventHandler(Of RadComboBoxSelectedIndexChangedEventArgs)
    Public Property Skin As String
    Public Property AutoPostBack As Boolean
    Public Property OnClientSelectedIndexChanging As String
    Public Property ZIndex As Integer
    Public ReadOnly Property Items As New List(Of RadComboBoxItem)

    Public Property SelectedValue As String
        Get
            Return If(ViewState("SelectedValue"), Items(0).Value)
        End Get
        Set(value As String)
            ViewState("SelectedValue") = value
        End Set
    End Property

    Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
        Get
            ' Renders a native select element, whereas Telerik's combo box builds its own input
            ' and drop-down markup; Skin and ZIndex are never read.
            Return HtmlTextWriterTag.Select
        End Get
    End Property

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        MyBase.AddAttributesToRender(writer)
        writer.AddAttribute("name", UniqueID)
        writer.AddAttribute("data-index", Items.FindIndex(Function(item) item.Value = SelectedValue).ToString())
        writer.AddAttribute("onchange", String.Format("radComboChange(this, {0}, {1})", If(OnClientSelectedIndexChanging, "null"), If(AutoPostBack, "true", "false")))
    End Sub

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        For Each item In Items
            writer.Write("<option value=""{0}""{1}{2}>{3}</option>", HttpUtility.HtmlAttributeEncode(item.Value),
                If(item.Value = SelectedValue, " selected", ""), If(item.Font.Italic, " style=""font-style:italic""", ""), HttpUtility.HtmlEncode(item.Text))
        Next
    End Sub

    Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        If postCollection(postDataKey) = SelectedValue Then Return False
        SelectedValue = postCollection(postDataKey)
        Return True
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs())
    End Sub
End Class

' Also renders the functions that the other controls call in the browser.
Public Class RadScriptManager
    Inherits ScriptManager

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        Page.ClientScript.GetPostBackEventReference(Me, "")
        Page.ClientScript.RegisterClientScriptBlock(GetType(RadScriptManager), "Telerik", Script, True)
    End Sub

    Private Const Script As String = "
function radArgs(item) {
  var args = { get_item: function () { return item; }, set_cancel: function (c) { args.cancel = c; } };
  return args;
}
function radMenuClick(link, id, path, handler, postBack) {
  var args = radArgs({ get_text: function () { return link.textContent.trim(); },
    get_value: function () { return link.dataset.value; }, set_value: function (v) { link.dataset.value = v; } });
  var group = link.nextElementSibling;
  if (handler) handler({ get_element: function () { return link.closest('div'); } }, args);
  if (group) group.hidden = !group.hidden;
  if (!args.cancel && postBack) __doPostBack(id, path + '|' + link.dataset.value);
  return false;
}
function radComboChange(select, handler, postBack) {
  var option = select.options[select.selectedIndex];
  var args = radArgs({ get_text: function () { return option.text; }, get_value: function () { return option.value; },
    get_index: function () { return select.selectedIndex; } });
  if (handler) handler(select, args);
  if (args.cancel) select.selectedIndex = select.dataset.index;
  else if (postBack) __doPostBack(select.name, '');
  else select.dataset.index = select.selectedIndex;
}
function radGridRows(keys, rows) {
  var owner = { get_clientDataKeyNames: function () { return keys; } };
  Object.keys(rows).forEach(function (id) {
    Sys.Application.addComponent({ get_id: function () { return id; }, get_owner: function () { return owner; },
      getDataKeyValue: function (name) { return rows[id][name]; } });
  });
}"
End Class

' Full postbacks stand in for the partial ones that these settings ask for.
<ParseChildren(True)>
Public Class RadAjaxManager
    Inherits Control
    Public Property AsyncPostBackTimeout As Integer
    Public ReadOnly Property AjaxSettings As New List(Of AjaxSetting)
End Class

<ParseChildren(True)>
Public Class AjaxSetting
    Public Property AjaxControlID As String
    Public ReadOnly Property UpdatedControls As New List(Of AjaxUpdatedControl)
End Class

Public Class AjaxUpdatedControl
    Public Property ControlID As String
End Class

''' <summary>
''' A plain panel: postbacks from inside it reload the whole page, while Telerik's panel turns them
''' into AJAX updates of its content.
''' </summary>
Public Class RadAjaxPanel
    Inherits Panel
End Class

Public Class RadCodeBlock
    Inherits Control
End Class
