Imports Windows.UI.Xaml.Navigation
Imports Windows.UI.Xaml.Controls

Partial Public NotInheritable Class privacyPolicyPage
    Inherits Page

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnNavigatedTo(e As NavigationEventArgs)
        Dim xelemGotten As XElement = XElement.Load("PrivacyPolicy.xml")

        ' Value reads only the first Title element found.
        titleTextBlock.Text = (From e1 In xelemGotten.Descendants("Title")
                                      Select e1).Value

        Dim xElemsGotten = From e1 In xelemGotten.Descendants("Contents") Select e1

        For Each contentsElem In xElemsGotten
            ' Each pass overwrites the text, so only the last Contents element stays shown.
            privacyPolicyTextBlock.Text = contentsElem.Value
        Next
    End Sub

End Class
