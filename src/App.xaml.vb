Imports Windows.ApplicationModel.Activation
Imports Windows.UI.ApplicationSettings
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

NotInheritable Class App
    Inherits Application

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    'ルートフレームを作成してMainPageに移動
    Protected Overrides Sub OnLaunched(e As LaunchActivatedEventArgs)
        Dim rootFrame As New Frame()
        Window.Current.Content = rootFrame
        rootFrame.Navigate(GetType(MainPage))
        '設定チャームにプライバシーポリシーを追加
        AddHandler SettingsPane.GetForCurrentView().CommandsRequested, Sub(sender, args) args.Request.ApplicationCommands.Add(
            New SettingsCommand("privacyPolicy", "プライバシーポリシー", Sub(command) rootFrame.Navigate(GetType(privacyPolicyPage))))
        ' The handler adds the command to the request that each CommandsRequested raise carries,
        ' so it is offered whenever the pane asks; invoking it navigates the same rootFrame that
        ' holds MainPage.
        Window.Current.Activate()
    End Sub
End Class
