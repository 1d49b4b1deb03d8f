' Stand-in for Windows.UI.Popups and the settings charm: a dialog prints its text.
Imports Windows.UI.Popups

Namespace Windows.UI.Popups

Public Delegate Sub UICommandInvokedHandler(command As IUICommand)

Public Interface IUICommand
End Interface

Public Class MessageDialog
    Private ReadOnly content As String

    Public Sub New(content As String)
        Me.content = content
    End Sub

    ''' <summary>
    ''' The task is already complete on return, where Windows completes it only once the user
    ''' dismisses the dialog.
    ''' </summary>
    Public Function ShowAsync() As Task
        Console.WriteLine("dialog: " & content)
        Return Task.CompletedTask
    End Function
End Class

End Namespace

Namespace Windows.UI.ApplicationSettings

Public Class SettingsPane
    Public Event CommandsRequested(sender As SettingsPane, args As SettingsPaneCommandsRequestedEventArgs)

    Public Shared Function GetForCurrentView() As SettingsPane
        Return Xaml.Window.Current.SettingsPane
    End Function

    Friend Sub Open(label As String)
        Dim args As New SettingsPaneCommandsRequestedEventArgs
        RaiseEvent CommandsRequested(Me, args)
        For Each settingsCommand In args.Request.ApplicationCommands.Where(Function(c) c.Label = label)
            settingsCommand.Invoked(settingsCommand)
        Next
    End Sub
End Class

Public Class SettingsPaneCommandsRequestedEventArgs
    Public ReadOnly Property Request As New SettingsPaneCommandsRequest
End Class

Public Class SettingsPaneCommandsRequest
    Public ReadOnly Property ApplicationCommands As New List(Of SettingsCommand)
End Class

Public Class SettingsCommand
    Implements IUICommand
    Friend ReadOnly Label As String, Invoked As UICommandInvokedHandler

    ''' <summary>
    ''' settingsCommandId is ignored here; Windows keeps it as the command's Id.
    ''' </summary>
    Public Sub New(settingsCommandId As Object, label As String, handler As UICommandInvokedHandler)
        Me.Label = label
        Invoked = handler
    End Sub
End Class

End Namespace
