' Stands in for FineUI: the Tree, its nodes and its events.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Web
Imports System.Web.UI

Public Class TreeNode
    Public Property NodeID As String
    Public Property Text As String
    Public Property IconUrl As String
    Public Property NavigateUrl As String
    Public Property Target As String
    Public Property Expanded As Boolean
    Public Property Checked As Boolean
    Public Property EnableCheckBox As Boolean
    Public Property EnablePostBack As Boolean
    Public Property AutoPostBack As Boolean
    ' Set by the pages but not drawn (only IconUrl is shown; Enabled is only ever set True).
    Public Property Icon As Icon
    Public Property SingleClickExpand As Boolean
    Public Property Enabled As Boolean = True
    Public Property CommandName As String
    Public Property CommandArgument As String
    Public ReadOnly Property Nodes As New TreeNodeCollection

    Friend Function Save() As Object()
        Dim children As New List(Of Object)
        For Each n In Nodes
            children.Add(n.Save())
        Next
        Return New Object() {NodeID, Text, IconUrl, NavigateUrl, Target, Expanded, Checked, EnableCheckBox,
            EnablePostBack, AutoPostBack, CommandName, CommandArgument, children.ToArray()}
    End Function

    Friend Shared Function Load(s As Object()) As TreeNode
        Dim n As New TreeNode With {.NodeID = CStr(s(0)), .Text = CStr(s(1)), .IconUrl = CStr(s(2)),
            .NavigateUrl = CStr(s(3)), .Target = CStr(s(4)), .Expanded = CBool(s(5)), .Checked = CBool(s(6)),
            .EnableCheckBox = CBool(s(7)), .EnablePostBack = CBool(s(8)), .AutoPostBack = CBool(s(9)),
            .CommandName = CStr(s(10)), .CommandArgument = CStr(s(11))}
        For Each c As Object() In CType(s(12), Object())
            n.Nodes.Add(Load(c))
        Next
        Return n
    End Function
End Class

Public Class TreeNodeCollection
    Inherits Collection(Of TreeNode)
End Class

Public Class TreeCommandEventArgs
    Inherits EventArgs
    Public Property Node As TreeNode
    Public Property NodeID As String
    Public Property CommandName As String
    Public Property CommandArgument As String
End Class

Public Class TreeCheckEventArgs
    Inherits EventArgs
    Public Property Node As TreeNode
    Public Property Checked As Boolean
End Class

' Nested lists of nodes (kept in control state): links open NavigateUrl in Target, postback nodes
' raise NodeCommand, check boxes are posted back and raise NodeCheck where AutoPostBack.
Public Class Tree
    Inherits ControlBase
    Implements IPostBackEventHandler, IPostBackDataHandler

    Public ReadOnly Property Nodes As New TreeNodeCollection
    Public Property Title As String
    Public Property ShowHeader As Boolean = True

    Public Event NodeCommand As EventHandler(Of TreeCommandEventArgs)
    Public Event NodeCheck As EventHandler(Of TreeCheckEventArgs)

    Protected Overrides Sub OnInit(e As EventArgs)
        MyBase.OnInit(e)
        Page.RegisterRequiresControlState(Me)
    End Sub

    Protected Overrides Function SaveControlState() As Object
        Dim list As New List(Of Object)
        For Each n In Nodes
            list.Add(n.Save())
        Next
        Return list.ToArray()
    End Function

    Protected Overrides Sub LoadControlState(savedState As Object)
        Dim s = TryCast(savedState, Object())
        If s Is Nothing Then Return
        Nodes.Clear()
        For Each c As Object() In s
            Nodes.Add(TreeNode.Load(c))
        Next
    End Sub

    ' The node at a path of indexes such as "0_2_1".
    Private Function NodeAt(path As String) As TreeNode
        Dim list = Nodes
        Dim n As TreeNode = Nothing
        For Each part In path.Split("_"c)
            Dim i = CInt(part)
            If i >= list.Count Then Return Nothing
            n = list(i)
            list = n.Nodes
        Next
        Return n
    End Function

    ''' <summary>
    ''' Draws the tree on the server as nested lists with HTML details elements, whereas FineUI's
    ''' Tree is drawn in the browser by ExtJS.
    ''' </summary>
    Protected Overrides Sub Render(w As HtmlTextWriter)
        AddCommon(w, "f-tree")
        w.RenderBeginTag("div")
        w.Write("<input type=""hidden"" name=""" & UniqueID & """ value=""1"">")
        If ShowHeader AndAlso Not String.IsNullOrEmpty(Title) Then w.Write("<div class=""f-header"">" & Title & "</div>")
        RenderNodes(w, Nodes, "")
        w.RenderEndTag()
    End Sub

    Private Sub RenderNodes(w As HtmlTextWriter, list As TreeNodeCollection, prefix As String)
        w.RenderBeginTag("ul")
        For i = 0 To list.Count - 1
            Dim n = list(i)
            Dim path = prefix & i
            w.RenderBeginTag("li")
            If n.Nodes.Count > 0 Then
                If n.Expanded Then w.AddAttribute("open", "open")
                w.RenderBeginTag("details")
                w.RenderBeginTag("summary")
                RenderNode(w, n, path)
                w.RenderEndTag()
                RenderNodes(w, n.Nodes, path & "_")
                w.RenderEndTag()
            Else
                RenderNode(w, n, path)
            End If
            w.RenderEndTag()
        Next
        w.RenderEndTag()
    End Sub

    Private Sub RenderNode(w As HtmlTextWriter, n As TreeNode, path As String)
        If n.EnableCheckBox Then
            w.AddAttribute("type", "checkbox")
            w.AddAttribute("name", UniqueID & "_chk")
            w.AddAttribute("value", path)
            If n.Checked Then w.AddAttribute("checked", "checked")
            If n.AutoPostBack Then w.AddAttribute("onclick", Page.ClientScript.GetPostBackEventReference(Me, "chk$" & path))
            w.RenderBeginTag("input")
            w.RenderEndTag()
        End If
        RenderIcon(w, n.IconUrl)
        Dim tag = "a"
        If Not String.IsNullOrEmpty(n.NavigateUrl) Then
            w.AddAttribute("href", Url(n.NavigateUrl))
            If Not String.IsNullOrEmpty(n.Target) Then w.AddAttribute("target", n.Target)
        ElseIf n.EnablePostBack OrElse n.AutoPostBack Then
            w.AddAttribute("href", "#")
            w.AddAttribute("onclick", PostBackJs("cmd$" & path))
        Else
            tag = "span"
        End If
        w.RenderBeginTag(tag)
        w.Write(n.Text)
        w.RenderEndTag()
    End Sub

    Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        SetChecks(Nodes, "", "," & postCollection(UniqueID & "_chk") & ",")
        Return False
    End Function

    Private Shared Sub SetChecks(list As TreeNodeCollection, prefix As String, posted As String)
        For i = 0 To list.Count - 1
            Dim n = list(i)
            If n.EnableCheckBox Then n.Checked = posted.Contains("," & prefix & i & ",")
            SetChecks(n.Nodes, prefix & i & "_", posted)
        Next
    End Sub

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        Dim a = eventArgument.Split("$"c)
        Dim n = NodeAt(a(1))
        If n Is Nothing Then Return
        If a(0) = "chk" Then
            RaiseEvent NodeCheck(Me, New TreeCheckEventArgs With {.Node = n, .Checked = n.Checked})
        Else
            RaiseEvent NodeCommand(Me, New TreeCommandEventArgs With {.Node = n, .NodeID = n.NodeID, .CommandName = n.CommandName, .CommandArgument = n.CommandArgument})
        End If
    End Sub
End Class
