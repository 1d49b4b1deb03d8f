' Stand-in for the camera (Windows.Media.Capture) and the GPS (Windows.Devices.Geolocation).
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

' The camera sees nothing here: each photo is a black frame, encoded as the properties say.
Public Class MediaCapture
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
    Public Event PositionChanged(sender As Geolocator, args As PositionChangedEventArgs)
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
