' Stands in for Artem.Google.UI.GoogleMap: the map options frmGIS.InitialMapSetup sets, nothing drawn.
Namespace Artem.Google.UI

    Public Class OverviewMapControlOptions
        Public Property Opened As Boolean
    End Class

    Public Class ZoomControlOptions
        Public Property Style As Integer
    End Class

    Public Class MapTypeControlOptions
        Public Property Position As Integer
        Public Property ViewStyle As Integer
    End Class

    ''' <summary>
    ''' The class has no base type and draws nothing here, unlike the library's GoogleMap, which is
    ''' an ASP.NET web control that writes the map to the page.
    ''' </summary>
    Public Class GoogleMap
        Public Property DisableClear As Boolean
        Public Property DisableDefaultUI As Boolean
        Public Property DisableDoubleClickZoom As Boolean
        Public Property DisableKeyboardShortcuts As Boolean
        Public Property Draggable As Boolean
        Public Property EnableMapTypeControl As Boolean
        Public Property EnableOverviewMapControl As Boolean
        Public Property EnablePanControl As Boolean
        Public Property EnableReverseGeocoding As Boolean
        Public Property EnableRotateControl As Boolean
        Public Property EnableScaleControl As Boolean
        Public Property EnableScrollWheelZoom As Boolean
        Public Property EnableStreetViewControl As Boolean
        Public Property EnableZoomControl As Boolean
        Public Property IsSensor As Boolean
        Public Property ShowTraffic As Boolean
        Public Property Key As String
        Public Property Latitude As Double
        Public Property Longitude As Double
        Public Property Zoom As Integer
        Public Property ApiVersion As String
        Public Property MapType As Integer
        Public ReadOnly Property OverviewMapControlOptions As New OverviewMapControlOptions
        Public ReadOnly Property ZoomControlOptions As New ZoomControlOptions
        Public ReadOnly Property MapTypeControlOptions As New MapTypeControlOptions
    End Class

End Namespace
