Imports System.IO
Imports System.Runtime.InteropServices.WindowsRuntime
Imports Windows.Foundation
Imports Windows.Foundation.Collections
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Controls.Primitives
Imports Windows.UI.Xaml.Data
Imports Windows.UI.Xaml.Input
Imports Windows.UI.Xaml.Media
Imports Windows.UI.Xaml.Media.Animation
Imports Windows.UI.Xaml.Navigation
Imports Windows.Devices.Geolocation
Imports Windows.Storage
Imports Windows.Storage.Streams
Imports Windows.Media.Capture
Imports Windows.Media.MediaProperties
Imports Windows.UI.Xaml.Media.Imaging
Imports WinRTXamlToolkit.Controls
Imports Windows.UI.Popups

' 空白ページの項目テンプレートについては、http://go.microsoft.com/fwlink/?LinkId=234238 を参照してください

''' <summary>
''' それ自体で使用できる空白ページまたはフレーム内に移動できる空白ページ。
''' </summary>
Public NotInheritable Class MainPage
    Inherits Page

    ''' <summary>
    ''' Index of the thumbnail currently selected in GridView1, copied from SelectedIndex; -1 means
    ''' nothing is selected.
    ''' </summary>
    Dim myIndex As Integer
    ''' <summary>
    ''' Latest listing of the MemoryImage folder; AddPhoto, PhotoSave and GridView1_SelectionChanged
    ''' each replace it, and DeleteButton_Click indexes into whichever listing was stored last.
    ''' </summary>
    Dim myPictureFiles As IReadOnlyList(Of IStorageFile)
    ''' <summary>
    ''' One capture object is created with the page and shared by the preview in OnNavigatedTo and
    ''' the still capture in PhotoSave, so it has to be initialized before any photo is taken.
    ''' </summary>
    Dim myMediaCapture As MediaCapture = New MediaCapture()
    Dim fileCount As Integer
    Dim saveBmp As BitmapImage
    Dim myGeolocator As Geolocator
    Dim myLatitude, myLongitude As String
    ''' <summary>
    ''' Running position used as each delete button's Tag while AddPhoto builds the grid; callers
    ''' reset it to 0 after clearing GridView1 so the tags start again at the first file.
    ''' </summary>
    Dim no As Integer = 0

    Public Sub New()
        Me.InitializeComponent()
    End Sub
    'カメラプレビュー、GPS、サムネール表示開始
    Protected Overrides Async Sub OnNavigatedTo(e As NavigationEventArgs)
        ' Initialization has to finish before the capture object is assigned to the preview
        ' element and before StartPreviewAsync or any capture call.
        Await myMediaCapture.InitializeAsync()
        CaptureElement1.Source = myMediaCapture
        Await myMediaCapture.StartPreviewAsync()
        myGeolocator = New Geolocator()
        ' Positions arrive only through this event; until it first fires, the latitude and
        ' longitude fields stay Nothing.
        AddHandler myGeolocator.PositionChanged, AddressOf myGeolocator_PositionChanged
        AddPhoto()
    End Sub
    'GPS情報取得
    Private Sub myGeolocator_PositionChanged(sender As Geolocator, args As PositionChangedEventArgs)
        Dim coordinate As Geocoordinate = args.Position.Coordinate
        ' Latitude and longitude are kept as text because they are only used in the file name.
        myLatitude = coordinate.Latitude
        myLongitude = coordinate.Longitude
    End Sub
    'シャッターボタンOnClick
    Private Sub shutterButton_Click(sender As Object, e As RoutedEventArgs) Handles shutterButton.Click
        'カウントダウンタイマースタート。
        CountdownControl1.Visibility = Visibility.Visible
        messageTextBlock.Text = String.Empty
        ' Five seconds on the countdown; when it reaches zero, CountdownComplete plays the sound
        ' and takes the photo.
        CountdownControl1.Seconds = 5
    End Sub
    'カウントダウンタイマイベント
    Private Sub CountdownControl1_CountdownComplete(sender As Object, e As RoutedEventArgs) Handles CountdownControl1.CountdownComplete
        'カウントダウンタイマーが０になったら、写真を取得する。
        MediaElement1.Play()
        messageTextBlock.Text = "ピクチャライブラリのMemoryImageフォルダに保存しました。"
        ' PhotoSave is not awaited, so the capture runs while the sound plays; the grid is rebuilt
        ' only when MediaEnded fires.
        CountdownControl1.Visibility = Visibility.Collapsed
        '取得した写真をピクチャーフォルダに保存
        PhotoSave()
    End Sub

    'ムービー開始、終了イベントにフックアップ
    Private Sub MediaElement1_MediaEnded(sender As Object, e As RoutedEventArgs) Handles MediaElement1.MediaEnded
        messageTextBlock.Text = "ピクチャライブラリのMemoryImageフォルダに保存しました。"
        ' IsLooping is False, so rewinding here makes the next Play start from the beginning.
        MediaElement1.Position = TimeSpan.Zero
        ' Clearing and reloading from the folder picks up the new photo, and resetting no makes
        ' the tags number the files from 0 again.
        GridView1.Items.Clear()
        no = 0
        AddPhoto()
    End Sub

    'バックボタンクリックイベント
    Private Sub backButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles backButton.Click
        ' Reverses positionButton_Click by hiding the map frame and showing the thumbnail grid
        ' again.
        GridView1.Visibility = Visibility.Visible
        myFrame.Visibility = Visibility.Collapsed
    End Sub

    '削除ボタンクリックイベント
    Private Async Sub DeleteButton_Click(delSender As Object, delArgs As RoutedEventArgs)
        ' Tag holds an index into myPictureFiles, so it only matches the right file while that
        ' list is unchanged since it was last loaded.
        Dim deleteIndex As Integer = CType(delSender, Button).Tag
        Await myPictureFiles(deleteIndex).DeleteAsync()
        Dim dialog As New MessageDialog("削除しました。")
        Await dialog.ShowAsync()
        ' After the delete, the grid is rebuilt so every remaining button's Tag matches the fresh
        ' listing.
        GridView1.Items.Clear()
        no = 0
        AddPhoto()
    End Sub

    'サムネール追加処理
    Private Async Sub AddPhoto()
        Dim photosFolder As StorageFolder = Windows.Storage.KnownFolders.PicturesLibrary
        ' OpenIfExists creates the folder on first use and reuses it after that.
        Dim outputFolder = Await photosFolder.CreateFolderAsync("MemoryImage", CreationCollisionOption.OpenIfExists)
        Dim photoFiles = Await outputFolder.GetFilesAsync()
        myPictureFiles = photoFiles
        ' Each file is fully loaded into one bitmap that serves as both the large preview and the
        ' thumbnail, so after the loop Image1 shows the last file listed.
        For Each photoFile In photoFiles
            Dim saveBmp As New BitmapImage
            Using photoStream = Await photoFile.OpenReadAsync()
                saveBmp.SetSource(photoStream)
            End Using
            Image1.Source = saveBmp
            'サムネールと削除ボタンを追加
            Dim deleteButton As New Button With {.Content = "削除", .Tag = no}
            AddHandler deleteButton.Click, AddressOf DeleteButton_Click
            Dim thumbnailPanel As New StackPanel
            thumbnailPanel.Children.Add(New Image With {.Source = saveBmp})
            thumbnailPanel.Children.Add(deleteButton)
            GridView1.Items.Add(thumbnailPanel)
            no += 1
        Next
        ' Enabling the position button here and in PhotoSave lets the map page be opened once
        ' photos exist, though the click handler still requires a selection.
        positionButton.IsEnabled = True
        'バックボタン表示
        backButton.Visibility = Visibility.Visible
    End Sub

    'ファイル保存
    Private Async Sub PhotoSave()
        'ピクチャーライブラリにMemoryImageフォルダがあるかチェック、ない場合は作成
        Dim photosFolder As StorageFolder = Windows.Storage.KnownFolders.PicturesLibrary
        ' The new file is named after the current local time plus the last reported latitude and
        ' longitude, joined by hyphens; before any position arrives, those parts are empty.
        Dim outputFolder = Await photosFolder.CreateFolderAsync("MemoryImage", CreationCollisionOption.OpenIfExists)
        ''ファイル名を作成
        'ファイル名に日時情報を入れる
        Dim file = Await outputFolder.CreateFileAsync(DateTime.Now.ToString("yyyy年MM月dd日HH時mm分ss秒") & "-" & myLatitude & "-" & myLongitude & ".jpg")
        'エンコードプロパティ設定
        Dim properties As ImageEncodingProperties = New ImageEncodingProperties()
        properties.Subtype = "jpeg"
        ' Requests a 640 by 480 JPEG from the capture.
        properties.Width = 640
        properties.Height = 480
        'キャプチャ要求
        Await myMediaCapture.CapturePhotoToStorageFileAsync(properties, file)
        '指定されたフォルダ内のファイル一覧を取得
        myPictureFiles = Await outputFolder.GetFilesAsync()
        ' With four files in the listing, fileCount is 4, and entry 3 is opened and shown in
        ' Image1.
        fileCount = myPictureFiles.Count
        saveBmp = New BitmapImage()
        ' Opens the last entry of the folder listing.
        Using photoStream = Await myPictureFiles(fileCount - 1).OpenReadAsync()
            saveBmp.SetSource(photoStream)
        End Using
        Image1.Source = saveBmp
        positionButton.IsEnabled = True
    End Sub
    'グリッドクリックイベント
    Private Async Sub GridView1_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles GridView1.SelectionChanged
        ' SelectedIndex is -1 when the selection is cleared.
        myIndex = GridView1.SelectedIndex
        If myIndex >= 0 Then
            Dim photosFolder As StorageFolder = Windows.Storage.KnownFolders.PicturesLibrary
            Dim outputFolder = Await photosFolder.CreateFolderAsync("MemoryImage", CreationCollisionOption.OpenIfExists)
            ' The folder is listed again so that the index refers to the current files.
            myPictureFiles = Await outputFolder.GetFilesAsync()
            saveBmp = New BitmapImage()
            ' myIndex lines up with this listing because AddPhoto added the grid items in the same
            ' listing order.
            Using photoStream = Await myPictureFiles(myIndex).OpenReadAsync()
                saveBmp.SetSource(photoStream)
            End Using
            Image1.Source = saveBmp
        End If
    End Sub

    'ポジションボタンOnClick
    Private Async Sub positionButton_Click(sender As Object, e As RoutedEventArgs) Handles positionButton.Click
        ' Without a selection there is no file to show on the map, so the grid stays visible.
        If GridView1.SelectedIndex < 0 Then Exit Sub
        myFrame.Visibility = Visibility.Visible
        GridView1.Visibility = Visibility.Collapsed
        Dim SelectPicture As StorageFile
        Dim photosFolder As StorageFolder = Windows.Storage.KnownFolders.PicturesLibrary
        Dim outputFolder = Await photosFolder.CreateFolderAsync("MemoryImage", CreationCollisionOption.OpenIfExists)
        ' The folder is listed afresh and the selected grid position picks the file, which relies
        ' on the same order AddPhoto used; backButton_Click later brings the grid back.
        Dim photoFiles = Await outputFolder.GetFilesAsync()
        'クリックされた写真のインデックスを取得し、選択された写真を渡す。
        SelectPicture = photoFiles(GridView1.SelectedIndex)
        ' The StorageFile itself is passed to the map page as the navigation parameter.
        myFrame.Navigate(GetType(BingMapsShowPage), SelectPicture)
    End Sub
End Class
