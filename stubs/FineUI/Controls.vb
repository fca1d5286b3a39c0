' Stands in for FineUI: buttons, input fields, image and the small toolbar items.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Buttons, fields and toolbar items render ordinary HTML elements. A click or an AutoPostBack
''' change posts the whole form through the page's postback script, and values come back through
''' LoadPostData into ViewState. Before raising Click, Button checks the required fields of its
''' ValidateForms forms; when any are empty it shows an alert listing them instead. DropDownList
''' keeps its items across postbacks by flattening them into a text and value string array in
''' ViewState. DatePicker stores only text and parses a date from it each time SelectedDate is read.
''' </summary>
Public Class Button
    Inherits ControlBase
    Implements IPostBackEventHandler

    Public Property Text As String
    Public Property Icon As Icon
    Public Property IconUrl As String
    Public Property EnablePostBack As Boolean = True
    Public Property OnClientClick As String
    ' Set but not drawn: IconAlign and Size by Kimmo's toolbar helpers; DisableControlBeforePostBack only ever False.
    Public Property IconAlign As IconAlign
    Public Property Size As ButtonSize
    Public Property DisableControlBeforePostBack As Boolean
    Public Property ValidateForms As String()

    Public Property Enabled As Boolean
        Get
            Return VS("Enabled", True)
        End Get
        Set(value As Boolean)
            ViewState("Enabled") = value
        End Set
    End Property

    Public Event Click As EventHandler

    Protected Overrides Sub Render(w As HtmlTextWriter)
        RenderButton(w)
    End Sub

    Protected Sub RenderButton(w As HtmlTextWriter)
        AddCommon(w, "f-btn")
        w.AddAttribute("type", "button")
        If Not Enabled Then w.AddAttribute("disabled", "disabled")
        ' OnClientClick is only set together with EnablePostBack False.
        If EnablePostBack Then
            w.AddAttribute("onclick", PostBackJs(""))
        ElseIf Not String.IsNullOrEmpty(OnClientClick) Then
            w.AddAttribute("onclick", OnClientClick)
        End If
        w.RenderBeginTag("button")
        RenderIcon(w, IconUrl)
        If Not String.IsNullOrEmpty(Text) Then
            w.Write(Text)
        ElseIf String.IsNullOrEmpty(IconUrl) Then
            ' Icon only supplies fallback button text here and no image is drawn for it, unlike
            ' FineUI, where Icon picks a built-in icon image shown on the button.
            w.WriteEncodedText(If(String.IsNullOrEmpty(ToolTip), If(Icon = Icon.None, ID, Icon.ToString()), ToolTip))
        End If
        w.RenderEndTag()
    End Sub

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        If Not Enabled OrElse Not FormsAreValid() Then Return
        RaiseEvent Click(Me, EventArgs.Empty)
    End Sub

    ' The required fields of the ValidateForms forms must be filled in; otherwise the user is told which.
    Private Function FormsAreValid() As Boolean
        If ValidateForms Is Nothing Then Return True
        Dim missing As New List(Of String)
        For Each formId In ValidateForms
            Dim f = FindById(Page, formId)
            If f IsNot Nothing Then CollectMissing(f, missing)
        Next
        If missing.Count = 0 Then Return True
        Dim msg = "Please fill in: " & String.Join(", ", missing.ToArray())
        Page.ClientScript.RegisterStartupScript(GetType(Button), "required", "alert(" & JsString(msg) & ");", True)
        Return False
    End Function

    Private Shared Sub CollectMissing(c As Control, missing As List(Of String))
        Dim fld = TryCast(c, FieldBase)
        If fld IsNot Nothing AndAlso fld.Required AndAlso fld.IsEmpty() Then
            missing.Add(If(fld.Label = "", fld.ID, HttpUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Replace(fld.Label, "<[^>]*>", ""))))
        End If
        For Each child As Control In c.Controls
            CollectMissing(child, missing)
        Next
    End Sub
End Class

Public Class SplitButton
    Inherits Button

    Private menuControl As Menu

    ''' <summary>
    ''' ArrowAlign is stored but never read, so the arrow button always follows the main button.
    ''' </summary>
    Public Property ArrowAlign As ArrowAlign

    Public ReadOnly Property Menu As Menu
        Get
            If menuControl Is Nothing Then
                menuControl = New Menu()
                menuControl.ID = ID & "_menu"
                Controls.Add(menuControl)
            End If
            Return menuControl
        End Get
    End Property

    Protected Overrides Sub Render(w As HtmlTextWriter)
        w.AddAttribute("class", "f-split")
        w.RenderBeginTag("span")
        RenderButton(w)
        w.AddAttribute("type", "button")
        w.AddAttribute("class", "f-btn")
        w.AddAttribute("onclick", "fToggle('" & Menu.ClientID & "');return false;")
        w.RenderBeginTag("button")
        w.Write("&#9662;")
        w.RenderEndTag()
        Menu.RenderControl(w)
        w.RenderEndTag()
    End Sub
End Class

Public Class MenuButton
    Inherits Button
End Class

Public Class TextBox
    Inherits RealTextField

    Protected Overrides Sub RenderInput(w As HtmlTextWriter)
        AddInputAttributes(w)
        w.AddAttribute("type", "text")
        w.AddAttribute("value", Text)
        w.RenderBeginTag("input")
        w.RenderEndTag()
    End Sub
End Class

Public Class TextArea
    Inherits RealTextField

    Protected Overrides Sub RenderInput(w As HtmlTextWriter)
        AddInputAttributes(w)
        w.AddAttribute("rows", "4")
        w.RenderBeginTag("textarea")
        w.Write(HttpUtility.HtmlEncode(Text))
        w.RenderEndTag()
    End Sub
End Class

Public Class DatePicker
    Inherits TextFieldBase

    Private Shared ReadOnly Formats As String() = {"dd/MM/yyyy", "d/M/yyyy", "dd/MM/yy", "d/M/yy", "yyyy-MM-dd", "dd/MM/yyyy HH:mm:ss", "d/M/yyyy H:mm:ss"}

    ' A Date is shown as dd/MM/yyyy; text is kept as given.
    Public Property Text As Object
        Get
            Return TextValue
        End Get
        Set(value As Object)
            If TypeOf value Is Date Then
                TextValue = CDate(value).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
            Else
                TextValue = If(value Is Nothing, "", value.ToString())
            End If
        End Set
    End Property

    ' The text read day first (else as the server culture reads it); Nothing when empty or not a date.
    Public Property SelectedDate As Date?
        Get
            Dim d As Date
            If Date.TryParseExact(Trim(TextValue), Formats, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
            If Date.TryParse(Trim(TextValue), d) Then Return d
            Return Nothing
        End Get
        Set(value As Date?)
            TextValue = If(value.HasValue, value.Value.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), "")
        End Set
    End Property

    Protected Overrides Sub RenderInput(w As HtmlTextWriter)
        AddInputAttributes(w)
        w.AddAttribute("type", "text")
        w.AddAttribute("value", TextValue)
        If String.IsNullOrEmpty(EmptyText) Then w.AddAttribute("placeholder", "dd/mm/yyyy")
        w.AddAttribute("size", "10")
        w.RenderBeginTag("input")
        w.RenderEndTag()
    End Sub
End Class

Public Class TriggerBox
    Inherits RealTextField
    Implements IPostBackEventHandler

    Public Property TriggerIcon As TriggerIcon

    Public Event TriggerClick As EventHandler

    Protected Overrides Sub RenderInput(w As HtmlTextWriter)
        AddInputAttributes(w)
        w.AddAttribute("type", "text")
        w.AddAttribute("value", Text)
        w.AddAttribute("onkeydown", "if(event.keyCode==13){" & PostBackJs("") & "}")
        w.RenderBeginTag("input")
        w.RenderEndTag()
        w.AddAttribute("type", "button")
        w.AddAttribute("class", "f-btn")
        w.AddAttribute("onclick", PostBackJs(""))
        w.RenderBeginTag("button")
        ' The trigger is the same glyph whatever TriggerIcon is set to, unlike FineUI, where
        ' TriggerIcon chooses the trigger's image.
        w.Write("&#128269;")
        w.RenderEndTag()
    End Sub

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        RaiseEvent TriggerClick(Me, EventArgs.Empty)
    End Sub
End Class

Public Class CheckBox
    Inherits FieldBase
    Implements IPostBackDataHandler

    Public Property Text As String

    Public Property Checked As Boolean
        Get
            Return VS("Checked", False)
        End Get
        Set(value As Boolean)
            ViewState("Checked") = value
        End Set
    End Property

    Protected Overrides Sub RenderInput(w As HtmlTextWriter)
        ' The hidden field makes an unchecked box post back too.
        w.AddAttribute("type", "hidden")
        w.AddAttribute("name", UniqueID)
        w.AddAttribute("value", "1")
        w.RenderBeginTag("input")
        w.RenderEndTag()
        AddInputAttributes(w, UniqueID & "_cb")
        w.AddAttribute("type", "checkbox")
        w.AddAttribute("value", "on")
        If Checked Then w.AddAttribute("checked", "checked")
        w.RenderBeginTag("input")
        w.RenderEndTag()
        If Not String.IsNullOrEmpty(Text) Then w.Write(" " & Text)
    End Sub

    Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        If Not [Readonly] Then Checked = postCollection(UniqueID & "_cb") IsNot Nothing
        Return False
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub
End Class

Public Class ListItem
    Public Property Text As String
    Public Property Value As String

    Public Sub New(text As String, value As String)
        Me.Text = text
        Me.Value = value
    End Sub
End Class

Public Class ListItemCollection
    Inherits Collection(Of ListItem)
End Class

Public Class DropDownList
    Inherits FieldBase
    Implements IPostBackDataHandler

    Public ReadOnly Property Items As New ListItemCollection
    Public Property AutoPostBack As Boolean
    Public Property DataSource As Object

    Public Event SelectedIndexChanged As EventHandler

    Public Property SelectedValue As String
        Get
            Dim i = SelectedIndex
            If i >= 0 Then Return Items(i).Value
            Return VS("Value", "")
        End Get
        Set(value As String)
            ViewState("Value") = value
        End Set
    End Property

    ' The item holding SelectedValue; the first item when none does, as a browser shows it.
    Private Function SelectedIndex() As Integer
        Dim v = VS("Value", "")
        For i = 0 To Items.Count - 1
            If Items(i).Value = v Then Return i
        Next
        Return If(Items.Count > 0, 0, -1)
    End Function

    Public ReadOnly Property SelectedText As String
        Get
            Dim i = SelectedIndex
            Return If(i >= 0, Items(i).Text, "")
        End Get
    End Property

    Public ReadOnly Property Text As String
        Get
            Return SelectedText
        End Get
    End Property

    ' Binds the items from a list of values (each item's text and value are the same).
    Public Overrides Sub DataBind()
        OnDataBinding(EventArgs.Empty)
        Items.Clear()
        If DataSource Is Nothing Then Return
        For Each o In CType(DataSource, IEnumerable)
            Items.Add(New ListItem(CStr(o), CStr(o)))
        Next
    End Sub

    Protected Overrides Function SaveViewState() As Object
        Dim flat(Items.Count * 2 - 1) As String
        For i = 0 To Items.Count - 1
            flat(i * 2) = Items(i).Text
            flat(i * 2 + 1) = Items(i).Value
        Next
        ViewState("Items") = flat
        Return MyBase.SaveViewState()
    End Function

    Protected Overrides Sub LoadViewState(savedState As Object)
        MyBase.LoadViewState(savedState)
        Dim flat = TryCast(ViewState("Items"), String())
        If flat Is Nothing Then Return
        Items.Clear()
        For i = 0 To flat.Length - 2 Step 2
            Items.Add(New ListItem(flat(i), flat(i + 1)))
        Next
    End Sub

    Protected Overrides Sub RenderInput(w As HtmlTextWriter)
        AddInputAttributes(w)
        If AutoPostBack Then w.AddAttribute("onchange", Page.ClientScript.GetPostBackEventReference(Me, ""))
        w.RenderBeginTag("select")
        Dim sel = SelectedIndex
        For i = 0 To Items.Count - 1
            w.Write("<option value=""" & HttpUtility.HtmlAttributeEncode(Items(i).Value) & """" & If(i = sel, " selected=""selected""", "") &
                ">" & HttpUtility.HtmlEncode(Items(i).Text) & "</option>")
        Next
        w.RenderEndTag()
    End Sub

    Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim v = postCollection(UniqueID)
        If v Is Nothing OrElse v = SelectedValue Then Return False
        SelectedValue = v
        Return True
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
    End Sub

    Friend Overrides Function IsEmpty() As Boolean
        Return Trim(SelectedValue) = ""
    End Function
End Class

Public Class FileUpload
    Inherits FieldBase
    Implements IPostBackEventHandler

    Public Property ButtonText As String
    Public Property Text As String
    Public Property AutoPostBack As Boolean

    Public Event FileSelected As EventHandler

    Public ReadOnly Property PostedFile As HttpPostedFile
        Get
            Return Page.Request.Files(UniqueID)
        End Get
    End Property

    Public ReadOnly Property HasFile As Boolean
        Get
            Dim f = PostedFile
            Return f IsNot Nothing AndAlso f.FileName <> "" AndAlso f.ContentLength > 0
        End Get
    End Property

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        If Page.Form IsNot Nothing Then Page.Form.Enctype = "multipart/form-data"
    End Sub

    Protected Overrides Sub RenderInput(w As HtmlTextWriter)
        AddInputAttributes(w)
        w.AddAttribute("type", "file")
        If AutoPostBack Then w.AddAttribute("onchange", Page.ClientScript.GetPostBackEventReference(Me, ""))
        w.RenderBeginTag("input")
        w.RenderEndTag()
    End Sub

    Friend Overrides Function IsEmpty() As Boolean
        Return Not HasFile
    End Function

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        RaiseEvent FileSelected(Me, EventArgs.Empty)
    End Sub
End Class

Public Class Image
    Inherits ControlBase

    Public Property ImageUrl As String
        Get
            Return VS("ImageUrl", "")
        End Get
        Set(value As String)
            ViewState("ImageUrl") = value
        End Set
    End Property

    Protected Overrides Sub Render(w As HtmlTextWriter)
        AddCommon(w, "f-image")
        w.AddAttribute("src", Url(ImageUrl))
        w.AddAttribute("alt", "")
        w.RenderBeginTag("img")
        w.RenderEndTag()
    End Sub
End Class

Public Class ToolbarText
    Inherits ControlBase

    Public Property Text As String
        Get
            Return VS("Text", "")
        End Get
        Set(value As String)
            ViewState("Text") = value
        End Set
    End Property

    Protected Overrides Sub Render(w As HtmlTextWriter)
        AddCommon(w, "f-text")
        w.RenderBeginTag("span")
        w.Write(Text)
        w.RenderEndTag()
    End Sub
End Class

Public Class ToolbarFill
    Inherits ControlBase

    Protected Overrides Sub Render(w As HtmlTextWriter)
        AddCommon(w, "f-fill")
        w.RenderBeginTag("span")
        w.RenderEndTag()
    End Sub
End Class

Public Class ToolbarSeparator
    Inherits ControlBase

    Protected Overrides Sub Render(w As HtmlTextWriter)
        AddCommon(w, "f-sep")
        w.RenderBeginTag("span")
        w.Write("|")
        w.RenderEndTag()
    End Sub
End Class

' Needed once per page by real FineUI; here it renders nothing.
Public Class PageManager
    Inherits ControlBase

    Protected Overrides Sub Render(w As HtmlTextWriter)
    End Sub
End Class
