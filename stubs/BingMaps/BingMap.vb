' Stands in for BingMaps.BingMaps.BingMap: keeps the centre, zoom, layers and pushpins frmGIS gives it and renders them as a plain table.
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace BingMaps.BingMaps

    Public Class BingMap
        Inherits WebControl

        Public Enum MapTypeEnum
            Road
            AerialHD
            Terrain
            Hybrid
        End Enum

        Public Enum LayerType
            Pushpin
        End Enum

        <Serializable>
        Public Class PushPin
            Public Property ID As String
            Public Property IconURL As String
            Public Property Draggable As Boolean
            Public Property Lat As Double
            Public Property Lng As Double
            Public Property Visible As Boolean
            Public Property ShowText As Boolean
            Public Property ToolTip As String
            Public Property Text As String
            Public Property Title As String

            Public Sub SetToolTip(ByVal text As String)
                ToolTip = text
            End Sub
        End Class

        <Serializable>
        Public Class Layer
            Public Property ID As String
            Public Property Description As String
            Public Property SetToBounds As Boolean
            Public Property Visible As Boolean
            Public Property OfType As LayerType
            Public ReadOnly Property Pushpins As New List(Of PushPin)

            Public Sub AddPushpin(ByVal pin As PushPin)
                Pushpins.Add(pin)
            End Sub
        End Class

        Public Shared Property UseGoogle As Boolean
        Public Shared Property UseNewLine As Boolean

        Public Property BingMapKey As String
        Public Property ShowCurrentPosition As Boolean
        Public Property MapType As MapTypeEnum

        ' Centre, zoom and layers are kept in view state so a postback shows the same map.
        Public Property Lat As Double
            Get
                Return If(ViewState("Lat"), 0.0)
            End Get
            Set(value As Double)
                ViewState("Lat") = value
            End Set
        End Property

        Public Property Lng As Double
            Get
                Return If(ViewState("Lng"), 0.0)
            End Get
            Set(value As Double)
                ViewState("Lng") = value
            End Set
        End Property

        Public Property Zoom As Integer
            Get
                Return If(ViewState("Zoom"), 0)
            End Get
            Set(value As Integer)
                ViewState("Zoom") = value
            End Set
        End Property

        Public ReadOnly Property Layers As List(Of Layer)
            Get
                If ViewState("Layers") Is Nothing Then ViewState("Layers") = New List(Of Layer)
                Return CType(ViewState("Layers"), List(Of Layer))
            End Get
        End Property

        Public Sub AddMapType(ByVal type As MapTypeEnum)
        End Sub

        Public Sub AddLayer(ByVal layer As Layer)
            Layers.Add(layer)
        End Sub

        Public Sub Reset()
            Layers.Clear()
        End Sub

        Protected Overrides Sub Render(ByVal w As HtmlTextWriter)
            w.Write("<div id=""" & ClientID & """ class=""bingmap"">")
            w.Write("<div>Centre " & Lat & ", " & Lng & " zoom " & Zoom & "</div>")
            w.Write("<table><tr><th>Layer</th><th>Pushpin</th><th>Title</th><th>Lat</th><th>Lng</th></tr>")
            For Each l In Layers
                w.Write("<tr class=""layer""><td>" & HttpUtility.HtmlEncode(l.Description) & "</td><td></td><td></td><td></td><td></td></tr>")
                For Each p In l.Pushpins
                    w.Write("<tr class=""pushpin""><td></td><td>" & HttpUtility.HtmlEncode(p.Text) & "</td><td>" & HttpUtility.HtmlEncode(p.Title) &
                            "</td><td>" & p.Lat & "</td><td>" & p.Lng & "</td></tr>")
                Next
            Next
            w.Write("</table></div>")
        End Sub
    End Class

End Namespace
