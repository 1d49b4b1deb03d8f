' Stand-in for Windows.UI.Popups: a dialog prints its text.
Namespace Windows.UI.Popups

Public Class MessageDialog
    Private ReadOnly content As String

    Public Sub New(content As String)
        Me.content = content
    End Sub

    Public Function ShowAsync() As Task
        Console.WriteLine("dialog: " & content)
        Return Task.CompletedTask
    End Function
End Class

End Namespace
