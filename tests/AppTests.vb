Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Each test starts the app through its entry point, with a new home folder, and types commands at it.
Public Class AppTests
    Private ReadOnly home As String = Directory.CreateTempSubdirectory().FullName
    Private printed As String

    ' Returns the last screen; printed holds all that the app printed.
    Private Function Run(commands As String) As String
        Environment.SetEnvironmentVariable("HOME", home)
        Dim output As New StringWriter
        Console.SetIn(New StringReader(commands))
        Console.SetOut(output)
        App.Main()
        printed = output.ToString()
        Return printed.Substring(printed.LastIndexOf("-- "))
    End Function

    <Fact>
    Public Sub StartShowsMainPageWithFrameAndCountdownHidden()
        Dim screen = Run("")
        Assert.StartsWith("-- MainPage" & vbLf & "shutterButton: enabled" & vbLf, screen)
        Assert.DoesNotContain("myFrame", screen)
        Assert.DoesNotContain("CountdownControl1", screen)
    End Sub
End Class
