' Fills the page's title and body from PrivacyPolicy.xml on each navigation.
Imports Windows.UI.Xaml.Navigation
Imports Windows.UI.Xaml.Controls

Partial Public NotInheritable Class privacyPolicyPage
    Inherits Page

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnNavigatedTo(e As NavigationEventArgs)
        Dim policyElement As XElement = XElement.Load("PrivacyPolicy.xml")

        ' Takes the text of the first Title descendant.
        titleTextBlock.Text = policyElement.Descendants("Title").Value

        For Each contentsElem In policyElement.Descendants("Contents")
            ' Each Contents match overwrites the previous one, so the final one is shown.
            privacyPolicyTextBlock.Text = contentsElem.Value
        Next
    End Sub

End Class
