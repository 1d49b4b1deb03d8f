Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests run one at a time because each swaps Console input, output and HOME, which the whole
''' process shares.
''' </summary>
Public Class AppTests
    Private ReadOnly home As String = Directory.CreateTempSubdirectory().FullName
    Private ReadOnly folder As String = Path.Combine(home, "Pictures", "MemoryImage")
    Private printed As String

    ' Returns the last screen; printed holds all that was printed.
    Private Function Run(commands As String, ParamArray photos As String()) As String
        Directory.CreateDirectory(folder)
        For Each photo In photos
            File.Create(Path.Combine(folder, photo)).Dispose()
        Next
        ' Where .NET takes the Pictures folder from HOME, this points the stubbed Pictures library
        ' at home/Pictures, the parent of folder.
        Environment.SetEnvironmentVariable("HOME", home)
        Dim output As New StringWriter
        ' Each ';' becomes a line for Console.ReadLine; Start prints the first screen before
        ' reading, and the end of input makes ReadLine return Nothing, which ends its loop.
        Console.SetIn(New StringReader(commands.Replace(";", vbLf)))
        Console.SetOut(output)
        Memories.App.Main()
        printed = output.ToString()
        ' Start prints '-- ' and the page name before every screen, so the last such mark begins
        ' the final screen.
        Return printed.Substring(printed.LastIndexOf("-- "))
    End Function

    <Fact>
    Public Sub StartShowsMainPageWithFrameAndCountdownHidden()
        Dim screen = Run("")
        Assert.StartsWith("-- MainPage", screen)
        Assert.DoesNotContain("myFrame", screen)
        Assert.DoesNotContain("CountdownControl1", screen)
    End Sub

    <Fact>
    Public Sub OpenShowsThumbnailsTheLaterPhotoAndThePreview()
        ' The photos are listed in ordinal order, a.jpg then b.jpg, so b.jpg, the last, is the one
        ' Image1 is expected to show.
        Dim screen = Run("", "b.jpg", "a.jpg")
        Assert.Contains("CaptureElement1: preview running", screen)
        Assert.Contains("Image1: b.jpg", screen)
        Assert.Contains("GridView1: 2 items", screen)
    End Sub

    <Fact>
    Public Sub ShutterSavesAPhotoNamedWithThePosition()
        ' After the photo, item 0's delete button deletes file 0.
        Dim screen = Run("location 35.68 139.76;shutterButton;GridView1 0 削除", "1.jpg")
        ' Only the new photo remains, so 1.jpg held index 0 before the delete.
        Dim photo = Path.GetFileName(Directory.GetFiles(folder).Single())
        Assert.EndsWith("-35.68-139.76.jpg", photo)
        Assert.Contains("GridView1: 2 items", printed)
        Assert.Contains("messageTextBlock: ピクチャライブラリのMemoryImageフォルダに保存しました。", screen)
        Assert.Contains("Image1: " & photo, screen)
    End Sub

    <Fact>
    Public Sub ChooseShowsThatPhoto()
        Assert.Contains("Image1: a.jpg", Run("GridView1 0", "a.jpg", "b.jpg"))
    End Sub

    <Theory>
    <InlineData("0秒--33.86--70.6.jpg", "centre -33.86, -70.6 zoom 15")>
    <InlineData("0秒--.jpg", "no centre")>
    Public Sub PositionShowsWhereThePhotoWasTaken(photo As String, map As String)
        ' The first click, with no photo chosen, does nothing.
        Assert.Contains("myFrame: BingMapsShowPage" & vbLf & "    myMap: " & map, Run("positionButton;GridView1 0;positionButton", photo))
    End Sub

    <Fact>
    Public Sub BackHidesTheMap()
        Dim screen = Run("GridView1 0;positionButton;backButton", "a.jpg")
        Assert.DoesNotContain("myFrame", screen)
        Assert.Contains("GridView1: 1 items", screen)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheFileAndRenumbersTheThumbnails()
        ' Each delete button's Tag matches its file.
        Assert.Contains("GridView1: 1 items", Run("GridView1 1 削除;GridView1 1 削除", "a.jpg", "b.jpg", "c.jpg"))
        Assert.Contains("dialog: 削除しました。", printed)
        Assert.Equal({"a.jpg"}, Directory.GetFiles(folder).Select(AddressOf Path.GetFileName))
    End Sub

    <Fact>
    Public Sub SettingsOpensThePrivacyPolicy()
        Dim screen = Run("settings プライバシーポリシー")
        Dim policy = XElement.Load("PrivacyPolicy.xml")
        Assert.Equal($"-- privacyPolicyPage{vbLf}titleTextBlock: {policy.<Title>.Value}{vbLf}privacyPolicyTextBlock: {policy.<Contents>.Value}{vbLf}", screen)
    End Sub
End Class
