' Stand-in for Windows and its XAML host (Windows.UI.Xaml): Application.Start launches the app,
' reads typed commands and prints the screen; LoadComponent reads a page's XAML.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Windows.ApplicationModel.Activation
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

    ' What the screen shows of the element.
    Friend Overridable Function Describe() As String
        Return ""
    End Function
End Class

Public Class Window
    Public Shared Property Current As Window
    Public Property Content As UIElement
    ' The UI thread's queue, run in order of time.
    Friend ReadOnly Work As New List(Of (Due As DateTime, Run As Action))

    Public Sub Activate()
    End Sub

    Friend Sub Later(seconds As Double, run As Action)
        Work.Add((DateTime.Now.AddSeconds(seconds), run))
    End Sub
End Class

' What the app posts to the UI thread, an Async Sub's error among it, joins the queue.
Friend Class UIThread
    Inherits SynchronizationContext

    Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
        Window.Current.Later(0, Sub() d(state))
    End Sub
End Class

Public Class Application
    Public Shared Property Current As Application

    Public Sub New()
        Current = Me
    End Sub

    Protected Overridable Sub OnLaunched(args As LaunchActivatedEventArgs)
    End Sub

    ' Launches the app and runs each typed command; after each, runs the queue and prints the screen.
    Public Shared Sub Start(callback As Action(Of Object))
        Directory.SetCurrentDirectory(AppContext.BaseDirectory)
        Window.Current = New Window
        SynchronizationContext.SetSynchronizationContext(New UIThread)
        callback(Nothing)
        Current.OnLaunched(New LaunchActivatedEventArgs)
        Dim line = ""
        Do
            Dim words = line.Split(" "c, StringSplitOptions.RemoveEmptyEntries)
            If words.Length > 0 Then Command(words, Shown().FirstOrDefault(Function(pair) pair.Key = words(0)).Value)
            Do While Window.Current.Work.Count > 0
                Dim first = Window.Current.Work.OrderBy(Function(work) work.Due).First()
                Window.Current.Work.Remove(first)
                Thread.Sleep(TimeSpan.FromTicks(Math.Max(0, (first.Due - DateTime.Now).Ticks)))
                first.Run()
            Loop
            Console.WriteLine("-- " & Root().GetType().Name)
            For Each pair In Shown()
                Console.WriteLine(pair.Key & ": " & pair.Value.Describe())
            Next
            line = Console.ReadLine()
        Loop Until line Is Nothing
    End Sub

    ' "shutterButton" clicks that button if it is enabled, "GridView1 2" chooses item 2.
    Private Shared Sub Command(words As String(), element As Object)
        If element Is Nothing Then
            Console.WriteLine(words(0) & " is not on the screen")
        ElseIf words.Length = 1 AndAlso element.IsEnabled Then
            CType(element, Button).OnClick()
        ElseIf words.Length = 2 AndAlso words(1) < element.Items.Count Then
            CType(element, GridView).Choose(words(1))
        End If
    End Sub

    Private Shared Function Root() As Page
        Return CType(Window.Current.Content, Frame).Content
    End Function

    ' The page's visible named elements.
    Private Shared Function Shown() As IEnumerable(Of KeyValuePair(Of String, UIElement))
        Return Root().Named.Where(Function(pair) pair.Value.Visibility = Visibility.Visible)
    End Function

    ' Makes each element that has an x:Name, sets its plain attributes and the page's member of that name.
    Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
        Dim x As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"
        Dim xaml = XDocument.Load(resourceLocator.AbsolutePath.TrimStart("/"c))
        Dim keys = XDocument.Load("App.xaml").Descendants().Select(Function(e) CStr(e.Attribute(x + "Key"))).Append("ApplicationPageBackgroundThemeBrush")
        For Each resource In xaml.Descendants().Attributes().Select(Function(a) Regex.Match(a.Value, "^\{StaticResource (\w+)\}$").Groups(1).Value)
            If resource <> "" AndAlso Not keys.Contains(resource) Then Throw New Exception("Cannot find a Resource with the Name/Key " & resource)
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
    ' The elements that LoadComponent made for the page's x:Name attributes, in the file's order.
    Friend ReadOnly Named As New Dictionary(Of String, UIElement)

    Protected Friend Overridable Sub OnNavigatedTo(e As NavigationEventArgs)
    End Sub
End Class

Public Class Frame
    Inherits UIElement
    Friend Content As Page

    Public Function Navigate(sourcePageType As Type, Optional parameter As Object = Nothing) As Boolean
        Content = Activator.CreateInstance(sourcePageType)
        Content.OnNavigatedTo(New NavigationEventArgs With {.Parameter = parameter})
        Return True
    End Function

    ' The page that the frame shows, and its named elements.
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
        Return $"{Content} {If(IsEnabled, "enabled", "disabled")} {Tag}".Trim()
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

    Public Sub New()
        ' Emptying the items clears the selection.
        AddHandler Items.CollectionChanged, Sub() If Items.Count = 0 Then SelectedIndex = -1
    End Sub

    Friend Sub Choose(index As Integer)
        SelectedIndex = index
        RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs)
    End Sub

    Friend Overrides Function Describe() As String
        Return $"{Items.Count} items, selected {SelectedIndex}" & String.Concat(Items.Select(Function(item, i) $"{vbLf}    {i}: {CType(item, UIElement).Describe()}"))
    End Function
End Class

Public Class MediaElement
    Inherits UIElement
    Public Property Source As Uri
    Public Property Position As TimeSpan
    Public Event MediaEnded(sender As Object, e As RoutedEventArgs)

    ' The video ends at once when its file is in the app folder.
    Public Sub Play()
        If File.Exists(Source?.OriginalString) Then Window.Current.Later(0, Sub() RaiseEvent MediaEnded(Me, New RoutedEventArgs))
    End Sub
End Class

Public Class CaptureElement
    Inherits UIElement
End Class

End Namespace

Namespace Windows.UI.Xaml.Media.Imaging

Public Class BitmapImage
    Friend File As String

    ' Reads the photo and remembers which file it came from.
    Public Sub SetSource(streamSource As FileStream)
        Using streamSource
            streamSource.CopyTo(Stream.Null)
            File = Path.GetFileName(streamSource.Name)
        End Using
    End Sub
End Class

End Namespace
