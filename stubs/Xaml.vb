' Stand-in for Windows' XAML host and controls: Application.Start runs typed commands and prints the screen.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Windows.Devices.Geolocation
Imports Windows.ApplicationModel.Activation
Imports Windows.Media.Capture
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Media.Imaging
Imports Windows.UI.Xaml.Navigation

Namespace Windows.ApplicationModel.Activation

Public Class LaunchActivatedEventArgs
End Class

End Namespace

Namespace Windows.UI.Xaml

Public Enum Visibility
    Visible
    Collapsed
End Enum

Public Class RoutedEventArgs
End Class

Public Class UIElement
    Public Property Visibility As Visibility

    Friend Overridable Function Describe() As String
        Return ""
    End Function
End Class

Public Class Window
    Public Shared Property Current As Window
    Public Property Content As UIElement
    Friend ReadOnly SettingsPane As New ApplicationSettings.SettingsPane
    ' The UI thread's queue.
    Friend ReadOnly Work As New List(Of (Due As DateTime, Run As Action))

    ''' <summary>
    ''' Empty here; in Windows, Activate shows the window and brings it to the foreground.
    ''' </summary>
    Public Sub Activate()
    End Sub

    Friend Sub Later(seconds As Double, run As Action)
        Work.Add((DateTime.Now.AddSeconds(seconds), run))
    End Sub
End Class

Public Class Application
    Public Shared Property Current As Application

    Public Sub New()
        Current = Me
    End Sub

    Protected Overridable Sub OnLaunched(args As LaunchActivatedEventArgs)
    End Sub

    ''' <summary>
    ''' The callback receives Nothing rather than initialization parameters, and the stub calls
    ''' OnLaunched itself with empty launch arguments, which Windows fills with launch details.
    ''' </summary>
    Public Shared Sub Start(callback As Action(Of Object))
        Directory.SetCurrentDirectory(AppContext.BaseDirectory)
        Window.Current = New Window
        Geolocator.All.Clear()
        callback(Nothing)
        Current.OnLaunched(New LaunchActivatedEventArgs)
        Dim line = ""
        Do
            Dim words = line.Split(" "c, StringSplitOptions.RemoveEmptyEntries)
            If words.Length > 0 Then Command(words, Shown.FirstOrDefault(Function(pair) pair.Key = words(0)).Value)
            Dim queue = Window.Current.Work
            Do While queue.Count > 0
                Dim first = queue.OrderBy(Function(work) work.Due).First()
                queue.Remove(first)
                Thread.Sleep(Math.Max(0, (first.Due - DateTime.Now).TotalMilliseconds))
                first.Run()
            Loop
            Console.WriteLine("-- " & Root.GetType().Name)
            For Each pair In Shown
                Console.WriteLine(pair.Key & ": " & pair.Value.Describe())
            Next
            line = Console.ReadLine()
        Loop Until line Is Nothing
    End Sub

    Private Shared Sub Command(words As String(), element As Object)
        If words(0) = "location" Then
            Geolocator.All.ForEach(Sub(locator) locator.Report(Val(words(1)), Val(words(2))))
        ElseIf words(0) = "settings" Then
            Window.Current.SettingsPane.Open(words(1))
        ElseIf element Is Nothing Then
            Console.WriteLine(words(0) & " is not on the screen")
        ElseIf words.Length = 1 AndAlso element.IsEnabled Then
            CType(element, Button).OnClick()
        ElseIf words.Length = 2 AndAlso words(1) < element.Items.Count Then
            CType(element, GridView).Choose(words(1))
        ElseIf words.Length = 3 Then
            CType(element.Items(CInt(words(1))), StackPanel).Children.OfType(Of Button).First(Function(b) b.Content = words(2)).OnClick()
        End If
    End Sub

    Private Shared Function Root() As Page
        Return CType(Window.Current.Content, Frame).Content
    End Function

    Private Shared Function Shown() As IEnumerable(Of KeyValuePair(Of String, UIElement))
        Return Root.Named.Where(Function(pair) pair.Value.Visibility = Visibility.Visible)
    End Function

    ' Makes the elements that have an x:Name, with their plain attributes.
    Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
        Dim x As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"
        Dim xaml = XDocument.Load(resourceLocator.AbsolutePath.TrimStart("/"c))
        For Each key In Regex.Matches(xaml.ToString(), "\{StaticResource (\w+)\}").Select(Function(m) m.Groups(1).Value).Except({"ApplicationPageBackgroundThemeBrush"})
            If Not File.ReadAllText("App.xaml").Contains($"x:Key=""{key}""") Then Throw New Exception("Cannot find a Resource with the Name/Key " & key)
        Next
        For Each element In xaml.Descendants().Where(Function(e) e.Attribute(x + "Name") IsNot Nothing)
            Dim space = element.Name.NamespaceName
            Dim type = System.Type.GetType(If(space.StartsWith("using:"), space.Substring(6), "Windows.UI.Xaml.Controls") & "." & element.Name.LocalName & ", Stubs")
            Dim control As UIElement = Activator.CreateInstance(type)
            For Each attribute In element.Attributes().Where(Function(a) a.Name.Namespace = XNamespace.None AndAlso Not a.Value.StartsWith("{"))
                Dim [property] = type.GetProperty(attribute.Name.LocalName)
                [property]?.SetValue(control, TypeDescriptor.GetConverter([property].PropertyType).ConvertFromInvariantString(attribute.Value))
            Next
            CType(component, Page).Named(element.Attribute(x + "Name").Value) = control
            component.GetType().GetProperty(element.Attribute(x + "Name").Value, BindingFlags.Instance Or BindingFlags.NonPublic)?.SetValue(component, control)
        Next
    End Sub
End Class

End Namespace

Namespace Windows.UI.Xaml.Navigation

Public Class NavigationEventArgs
    Public Property Parameter As Object
End Class

End Namespace

Namespace Windows.UI.Xaml.Controls

Public Class SelectionChangedEventArgs
    Inherits RoutedEventArgs
End Class

Public Class Page
    Inherits UIElement
    Friend ReadOnly Named As New Dictionary(Of String, UIElement)

    Protected Friend Overridable Sub OnNavigatedTo(e As NavigationEventArgs)
    End Sub
End Class

Public Class Frame
    Inherits UIElement
    Friend Content As Page

    Public Sub Navigate(sourcePageType As Type, Optional parameter As Object = Nothing)
        Content = Activator.CreateInstance(sourcePageType)
        ' Unlike Windows, no back stack is kept and no result is returned; each call builds a new
        ' page and calls its OnNavigatedTo at once.
        Content.OnNavigatedTo(New NavigationEventArgs With {.Parameter = parameter})
    End Sub

    Friend Overrides Function Describe() As String
        Return Content.GetType().Name & String.Concat(Content.Named.Select(Function(pair) $"{vbLf}    {pair.Key}: {pair.Value.Describe()}"))
    End Function
End Class

Public Class Button
    Inherits UIElement
    Public Property Content As Object
    Public Property Tag As Object
    Public Property IsEnabled As Boolean = True
    Public Event Click(sender As Object, e As RoutedEventArgs)

    Friend Sub OnClick()
        RaiseEvent Click(Me, New RoutedEventArgs)
    End Sub

    Friend Overrides Function Describe() As String
        Return If(IsEnabled, "enabled", "disabled")
    End Function
End Class

Public Class TextBlock
    Inherits UIElement
    Public Property Text As String

    Friend Overrides Function Describe() As String
        Return Text
    End Function
End Class

Public Class Image
    Inherits UIElement
    Public Property Source As BitmapImage

    Friend Overrides Function Describe() As String
        Return Source?.File
    End Function
End Class

Public Class GridView
    Inherits UIElement
    Public ReadOnly Property Items As New ObservableCollection(Of Object)
    Public Property SelectedIndex As Integer = -1
    Public Event SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

    ' Clearing the items clears the selection.
    Public Sub New()
        AddHandler Items.CollectionChanged, Sub() If Items.Count = 0 AndAlso SelectedIndex >= 0 Then Choose(-1)
    End Sub

    Friend Sub Choose(index As Integer)
        ' The event is raised even when the index is unchanged, and its arguments carry no added
        ' or removed items, both unlike Windows.
        SelectedIndex = index
        RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs)
    End Sub

    Friend Overrides Function Describe() As String
        Return $"{Items.Count} items, selected {SelectedIndex}"
    End Function
End Class

Public Class MediaElement
    Inherits UIElement
    Public Property Source As Uri
    Public Property Position As TimeSpan
    Public Event MediaEnded(sender As Object, e As RoutedEventArgs)

    ' Ends at once if the file is there.
    Public Sub Play()
        If File.Exists(Source?.OriginalString) Then Window.Current.Later(0, Sub() RaiseEvent MediaEnded(Me, New RoutedEventArgs))
    End Sub
End Class

Public Class CaptureElement
    Inherits UIElement
    Public Property Source As MediaCapture

    Friend Overrides Function Describe() As String
        Return If(Source?.Previewing, "preview running", "no preview")
    End Function
End Class

Public Class StackPanel
    Inherits UIElement
    Public ReadOnly Property Children As New List(Of UIElement)
End Class

End Namespace

Namespace Windows.UI.Xaml.Media.Imaging

Public Class BitmapImage
    Friend File As String

    Public Sub SetSource(streamSource As FileStream)
        ' The bytes are read to the end but never decoded; only the file's name is kept, where
        ' Windows decodes the image.
        streamSource.CopyTo(Stream.Null)
        File = Path.GetFileName(streamSource.Name)
    End Sub
End Class

End Namespace
