Imports System.Text.RegularExpressions
Imports Windows.Storage
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Navigation
Imports Bing.Maps

''' <summary>
''' 写真を撮影した場所を地図に表示するページ。
''' </summary>
Public NotInheritable Class BingMapsShowPage
    Inherits Page

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    '選択された写真のファイル名から撮影場所を取得し、地図の中心にする
    Protected Overrides Sub OnNavigatedTo(e As NavigationEventArgs)
        Dim SelectPicture As StorageFile = e.Parameter
        ' The parameter must be a StorageFile whose name ends in 秒-latitude-longitude.jpg, each
        ' value allowing one leading minus, so 0秒--33.86--70.6.jpg gives -33.86 and -70.6.
        Dim position = Regex.Match(SelectPicture.Name, "秒-(-?[^-]+)-(-?[^-]+)\.jpg$")
        '位置情報なしの写真の場合、地図はそのまま
        If position.Success Then
            ' Both captured strings are converted to Double for Location.
            myMap.Center = New Location(position.Groups(1).Value, position.Groups(2).Value)
            myMap.ZoomLevel = 15
        End If
    End Sub
End Class
