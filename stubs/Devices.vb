' Stand-in for the camera, whose photos are black frames, and the GPS.
Imports SkiaSharp
Imports Windows.Media.MediaProperties
Imports Windows.Storage

Namespace Windows.Media.MediaProperties

Public Class ImageEncodingProperties
    Public Property Subtype As String
    Public Property Width As Integer
    Public Property Height As Integer
End Class

End Namespace

Namespace Windows.Media.Capture

Public Class MediaCapture
    Private initialized As Boolean
    Friend Previewing As Boolean

    ''' <summary>
    ''' Unlike Windows, where initialization can fail when no camera is present or access is
    ''' refused, this never fails.
    ''' </summary>
    Public Function InitializeAsync() As Task
        initialized = True
        Return Task.CompletedTask
    End Function

    Public Function StartPreviewAsync() As Task
        Previewing = initialized
        Return Task.CompletedTask
    End Function

    ''' <summary>
    ''' The file is written and encoded before the task is returned, where Windows captures
    ''' asynchronously.
    ''' </summary>
    Public Function CapturePhotoToStorageFileAsync(type As ImageEncodingProperties, file As StorageFile) As Task
        Using bitmap As New SKBitmap(type.Width, type.Height), stream = IO.File.Create(file.Path)
            bitmap.Erase(SKColors.Black)
            bitmap.Encode(stream, [Enum].Parse(Of SKEncodedImageFormat)(type.Subtype, True), 90)
        End Using
        Return Task.CompletedTask
    End Function
End Class

End Namespace

Namespace Windows.Devices.Geolocation

Public Class Geolocator
    Friend Shared ReadOnly All As New List(Of Geolocator)
    Public Event PositionChanged(sender As Geolocator, args As PositionChangedEventArgs)

    Public Sub New()
        All.Add(Me)
    End Sub

    Friend Sub Report(latitude As Double, longitude As Double)
        Dim coordinate As New Geocoordinate With {.Latitude = latitude, .Longitude = longitude}
        RaiseEvent PositionChanged(Me, New PositionChangedEventArgs With {.Position = New Geoposition With {.Coordinate = coordinate}})
    End Sub
End Class

Public Class PositionChangedEventArgs
    Public Property Position As Geoposition
End Class

Public Class Geoposition
    Public Property Coordinate As Geocoordinate
End Class

Public Class Geocoordinate
    Public Property Latitude As Double
    Public Property Longitude As Double
End Class

End Namespace
