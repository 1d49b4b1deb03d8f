' Stand-in for WinRTXamlToolkit's CountdownControl: setting Seconds starts it, in real seconds.
Imports Windows.UI.Xaml

Namespace WinRTXamlToolkit.Controls

Public Class CountdownControl
    Inherits UIElement
    Public Event CountdownComplete(sender As Object, e As RoutedEventArgs)

    Public WriteOnly Property Seconds As Integer
        Set(value As Integer)
            Window.Current.Later(value, Sub() RaiseEvent CountdownComplete(Me, New RoutedEventArgs))
        End Set
    End Property
End Class

End Namespace
