' Stands in for FineUI: the shared base classes (plain HTML server controls, full postbacks).
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Gives every control in these stubs a shared way to render plain HTML. ControlBase keeps values
''' such as Hidden in ViewState and writes the outer tag's id, class, style and title. On PreRender
''' it registers one shared style and script block, and the class names and onclick handlers in the
''' rendered markup depend on that block. ContainerBase renders its nested controls in markup order
''' inside a header div and a body div, with an iframe placed first when IFrameUrl or EnableIFrame
''' is set. FieldBase wraps a label around the input each subclass draws, and TextFieldBase copies
''' the posted text back into ViewState unless Readonly is set.
''' </summary>
Public MustInherit Class ControlBase
    Inherits Control
    Implements IAttributeAccessor

    ' Markup attributes with no property of their own are kept here (only "style" is rendered).
    Private ReadOnly attrs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Function GetAttribute(key As String) As String Implements IAttributeAccessor.GetAttribute
        Dim v As String = Nothing
        attrs.TryGetValue(key, v)
        Return v
    End Function

    Public Sub SetAttribute(key As String, value As String) Implements IAttributeAccessor.SetAttribute
        attrs(key) = value
    End Sub

    Protected Function VS(Of T)(key As String, def As T) As T
        Dim o = ViewState(key)
        If o Is Nothing Then Return def
        Return CType(o, T)
    End Function

    Public Property Hidden As Boolean
        Get
            Return VS("Hidden", False)
        End Get
        Set(value As Boolean)
            ViewState("Hidden") = value
        End Set
    End Property

    Public Property Width As Unit
    Public Property Height As Unit
    Public Property ToolTip As String

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        Page.ClientScript.GetPostBackEventReference(Me, "")
        Page.ClientScript.RegisterClientScriptBlock(GetType(ControlBase), "fineui", Resources, False)
    End Sub

    Protected Function SizeStyle() As String
        Dim s = ""
        If Not Width.IsEmpty Then s &= "width:" & Width.ToString() & ";"
        If Not Height.IsEmpty Then s &= "height:" & Height.ToString() & ";"
        Return s
    End Function

    ' id, class, style (size when sized, hidden, markup style) and title of the outer tag.
    Protected Sub AddCommon(w As HtmlTextWriter, css As String, Optional sized As Boolean = True, Optional extra As String = "")
        w.AddAttribute("id", ClientID)
        w.AddAttribute("class", css)
        Dim s = extra & If(sized, SizeStyle(), "")
        If Hidden Then s &= "display:none;"
        If attrs.ContainsKey("style") Then s &= attrs("style")
        If s <> "" Then w.AddAttribute("style", s)
        If Not String.IsNullOrEmpty(ToolTip) Then w.AddAttribute("title", ToolTip)
    End Sub

    Protected Function PostBackJs(arg As String) As String
        Return Page.ClientScript.GetPostBackEventReference(Me, arg) & ";return false;"
    End Function

    Protected Function Url(u As String) As String
        If String.IsNullOrEmpty(u) Then Return ""
        If u.StartsWith("~") Then Return ResolveUrl(u)
        Return u
    End Function

    Protected Shared Function JsString(s As String) As String
        Return "'" & HttpUtility.JavaScriptStringEncode(s) & "'"
    End Function

    Protected Sub RenderIcon(w As HtmlTextWriter, iconUrl As String)
        If String.IsNullOrEmpty(iconUrl) Then Return
        w.AddAttribute("src", Url(iconUrl))
        w.AddAttribute("alt", "")
        w.AddAttribute("class", "f-icon")
        w.RenderBeginTag("img")
        w.RenderEndTag()
    End Sub

    Friend Shared Function FindById(root As Control, id As String) As Control
        For Each c As Control In root.Controls
            If String.Equals(c.ID, id, StringComparison.OrdinalIgnoreCase) Then Return c
            Dim f = FindById(c, id)
            If f IsNot Nothing Then Return f
        Next
        Return Nothing
    End Function

    Private Const Resources As String = "<style type=""text/css"">
.f-regionpanel{font:13px Tahoma,Arial,sans-serif}
.f-regionpanel>.f-body{display:flex;flex-wrap:wrap;align-items:stretch;min-height:96vh;padding:0}
.f-region{box-sizing:border-box;border:1px solid #99bbe8;overflow:auto;order:2;flex:1 1 0;min-width:0}
.f-region-left{order:1;flex:0 0 auto}.f-region-right{order:3;flex:0 0 auto}
.f-region-top{order:0;flex:0 0 100%}.f-region-bottom{order:4;flex:0 0 100%}
.f-header{background:#dfe8f6;border-bottom:1px solid #99bbe8;padding:4px 6px;font-weight:bold}
.f-body{padding:2px}
.f-panel,.f-form,.f-tabstrip,.f-grid,.f-tree,.f-tab{margin:2px 0}
.f-toolbar{background:#f0f4fa;border-bottom:1px solid #c5d5ea}
.f-toolbar>.f-body{display:flex;flex-wrap:wrap;align-items:center;gap:3px}
.f-fill{flex:1}.f-sep{color:#99bbe8;padding:0 3px}
.f-row{margin:3px 4px}.f-formrow>.f-body{display:flex;gap:8px;flex-wrap:wrap;padding:0}
.f-field{display:inline-block;vertical-align:middle}
.f-form .f-field,.f-simpleform .f-field{display:flex;align-items:center}
.f-label{display:inline-block;min-width:110px;padding-right:4px}.f-star{color:red}
.f-btn{cursor:pointer}.f-icon{vertical-align:middle;margin-right:2px}
.f-split{position:relative;display:inline-block}
.f-menu{display:none;position:absolute;z-index:100;background:#fff;border:1px solid #99bbe8;min-width:140px}
.f-menu .f-btn{display:block;width:100%;text-align:left;border:0;background:none;padding:3px 6px}
.f-window{position:fixed;z-index:50;top:8%;left:50%;transform:translateX(-50%);background:#fff;border:2px solid #99bbe8;box-shadow:0 4px 16px #888;max-height:85vh;overflow:auto;min-width:320px}
.f-close{float:right;cursor:pointer}
.f-iframe{width:100%;height:85vh;border:0}
.f-grid table{border-collapse:collapse;width:100%}
.f-grid th,.f-grid td{border:1px solid #d0d0d0;padding:2px 4px}
.f-grid th{background:#eef3fa}.f-grid tbody tr:hover{background:#dfe8f6}
.f-pager{padding:3px}.f-pager a{margin:0 3px}
.f-tree ul{list-style:none;padding-left:14px;margin:0}.f-tree summary{cursor:pointer}
.f-tabbar span{display:inline-block;padding:3px 10px;border:1px solid #99bbe8;border-bottom:0;cursor:pointer;background:#eef3fa}
.f-tabbar span.f-on{background:#fff;font-weight:bold}
</style>
<script type=""text/javascript"">
function fToggle(id){var e=document.getElementById(id);e.style.display=e.style.display=='block'?'none':'block';}
function fAll(cb,name){var a=document.getElementsByName(name);for(var i=0;i<a.length;i++)a[i].checked=cb.checked;}
function fTab(id,i){var s=document.getElementById(id),c=s.children,k=0;document.getElementById(id+'_at').value=i;
for(var n=0;n<c.length;n++){if(c[n].className=='f-tabbar'){var b=c[n].children;for(var j=0;j<b.length;j++)b[j].className=(j==i?'f-on':'');}
else if(c[n].className=='f-tabpage'){c[n].style.display=(k==i?'':'none');k++;}}}
</script>
"
End Class

' A control holding other controls (nested directly in markup), shown under its title.
<ParseChildren(False), PersistChildren(True)>
Public MustInherit Class ContainerBase
    Inherits ControlBase

    Public ReadOnly Property Items As ControlCollection
        Get
            Return Controls
        End Get
    End Property

    Public Property Title As String
        Get
            Return VS("Title", "")
        End Get
        Set(value As String)
            ViewState("Title") = value
        End Set
    End Property

    Public Property IFrameUrl As String
        Get
            Return VS("IFrameUrl", "")
        End Get
        Set(value As String)
            ViewState("IFrameUrl") = value
        End Set
    End Property

    Public Property ShowHeader As Boolean = True
    Public Property IFrameName As String
    Public Property EnableIFrame As Boolean
    Public Property Layout As Layout

    Protected MustOverride ReadOnly Property CssName As String

    ''' <summary>
    ''' Layout is never read here, so nested controls are always stacked in markup order whatever
    ''' Layout is set to, unlike FineUI, where Layout arranges a container's items.
    ''' </summary>
    Protected Overrides Sub Render(w As HtmlTextWriter)
        AddCommon(w, CssName)
        w.RenderBeginTag("div")
        RenderHeader(w)
        w.AddAttribute("class", "f-body")
        w.RenderBeginTag("div")
        If IFrameUrl <> "" OrElse EnableIFrame Then
            w.AddAttribute("name", If(String.IsNullOrEmpty(IFrameName), ID, IFrameName))
            w.AddAttribute("src", If(IFrameUrl = "", "about:blank", Url(IFrameUrl)))
            w.AddAttribute("class", "f-iframe")
            If Not Height.IsEmpty Then w.AddAttribute("style", "height:" & Height.ToString())
            w.RenderBeginTag("iframe")
            w.RenderEndTag()
        End If
        For Each c As Control In Controls
            RenderItem(w, c)
        Next
        w.RenderEndTag()
        w.RenderEndTag()
    End Sub

    Protected Overridable Sub RenderHeader(w As HtmlTextWriter)
        If Not ShowHeader OrElse Title = "" Then Return
        w.AddAttribute("class", "f-header")
        w.RenderBeginTag("div")
        w.Write(Title)
        w.RenderEndTag()
    End Sub

    Protected Overridable Sub RenderItem(w As HtmlTextWriter, c As Control)
        c.RenderControl(w)
    End Sub
End Class

' A labelled input.
Public MustInherit Class FieldBase
    Inherits ControlBase

    Public Property Label As String
        Get
            Return VS("Label", "")
        End Get
        Set(value As String)
            ViewState("Label") = value
        End Set
    End Property

    Public Property ShowLabel As Boolean = True
    Public Property Required As Boolean
    Public Property ShowRedStar As Boolean
    Public Property EmptyText As String
    Public Property [Readonly] As Boolean

    Protected Overrides Sub Render(w As HtmlTextWriter)
        AddCommon(w, "f-field", False)
        w.RenderBeginTag("span")
        If ShowLabel AndAlso Label <> "" Then
            w.AddAttribute("class", "f-label")
            w.AddAttribute("for", ClientID & "_in")
            w.RenderBeginTag("label")
            w.Write(Label)
            If Required OrElse ShowRedStar Then w.Write("<span class=""f-star"">*</span>")
            w.RenderEndTag()
        End If
        RenderInput(w)
        w.RenderEndTag()
    End Sub

    ' name, id, size, placeholder and readonly of the input tag.
    Protected Sub AddInputAttributes(w As HtmlTextWriter, Optional name As String = Nothing)
        w.AddAttribute("name", If(name, UniqueID))
        w.AddAttribute("id", ClientID & "_in")
        If SizeStyle() <> "" Then w.AddAttribute("style", SizeStyle())
        If Not String.IsNullOrEmpty(EmptyText) Then w.AddAttribute("placeholder", EmptyText)
        If [Readonly] Then w.AddAttribute("readonly", "readonly")
    End Sub

    Protected MustOverride Sub RenderInput(w As HtmlTextWriter)

    Friend Overridable Function IsEmpty() As Boolean
        Return False
    End Function
End Class

' A field whose text the user posts back.
Public MustInherit Class TextFieldBase
    Inherits FieldBase
    Implements IPostBackDataHandler

    Protected Property TextValue As String
        Get
            Return VS("Text", "")
        End Get
        Set(value As String)
            ViewState("Text") = value
        End Set
    End Property

    Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim v = postCollection(UniqueID)
        If v IsNot Nothing AndAlso Not [Readonly] Then TextValue = v
        Return False
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub

    Friend Overrides Function IsEmpty() As Boolean
        Return Trim(TextValue) = ""
    End Function
End Class

' A text field whose Text is a string.
Public MustInherit Class RealTextField
    Inherits TextFieldBase

    Public Property Text As String
        Get
            Return TextValue
        End Get
        Set(value As String)
            TextValue = value
        End Set
    End Property
End Class
