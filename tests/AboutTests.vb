''' <summary>
''' Opens the About page against a service that reports a given newest version, checks the page's
''' captions, then presses button 3 ("Check for Update") and expects one message saying either up to
''' date or newer available.
''' </summary>
Public Class AboutTests

    <Theory>
    <InlineData("3.0.2", "telveTro is up to date (version 3.0.2).")>
    <InlineData("3.1.0", "telveTro version 3.1.0 is available; this is version 3.0.2.")>
    Public Sub CheckForUpdateTellsWhetherThisIsTheNewestVersion(ByVal newest As String, ByVal told As String)
        Using world As New Harness(False, newest, {"Bracket.xml"})
            world.Sw.RunMenuItem("About@telveTro")
            Assert.Equal({"Version", "telveTro for SolidWORKS v3.0.2", "version 3.0.2", "Check for Update"}, world.Sw.ActivePage.Captions())
            world.Sw.ActivePage.PressButton(3)
            Assert.Equal({told}, world.Sw.Messages)
        End Using
    End Sub

End Class
