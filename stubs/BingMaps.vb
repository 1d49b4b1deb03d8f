' Stand-in for the Bing Maps control: the map keeps its centre and zoom level.
Imports Windows.UI.Xaml

Namespace Bing.Maps

Public Class Location
    Friend ReadOnly Latitude, Longitude As Double

    Public Sub New(latitude As Double, longitude As Double)
        Me.Latitude = latitude
        Me.Longitude = longitude
    End Sub
End Class

Public Class Map
    Inherits UIElement
    Public Property Center As Location
    Public Property ZoomLevel As Double

    Friend Overrides Function Describe() As String
        Return If(Center Is Nothing, "no centre", $"centre {Center.Latitude}, {Center.Longitude}") & $" zoom {ZoomLevel}"
    End Function
End Class

End Namespace
