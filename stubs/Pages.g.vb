' Stand-in for what the XAML compiler generates: members for x:Name, InitializeComponent, App's Main.
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

Partial Class App
    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///App.xaml"))
    End Sub

    Public Shared Sub Main()
        Application.Start(Function(p) New App())
    End Sub
End Class

Partial Class MainPage
    Friend WithEvents myFrame As Frame, shutterButton, positionButton, backButton As Button, CaptureElement1 As CaptureElement,
        CountdownControl1 As WinRTXamlToolkit.Controls.CountdownControl, messageTextBlock As TextBlock, Image1 As Image,
        MediaElement1 As MediaElement, GridView1 As GridView

    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///MainPage.xaml"))
    End Sub
End Class

Partial Class privacyPolicyPage
    Friend WithEvents titleTextBlock, privacyPolicyTextBlock As TextBlock

    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///privacyPolicyPage.xaml"))
    End Sub
End Class

Partial Class BingMapsShowPage
    Friend WithEvents myMap As Bing.Maps.Map

    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///BingMapsShowPage.xaml"))
    End Sub
End Class
