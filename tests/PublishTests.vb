''' <summary>
''' Checks publishing a single model and publishing every configuration, reading the results back
''' from the service's model page and the account quotas. Publishing needs a signed-in account. On
''' success the add-in opens a form whose link points at the listing, and configuration publishing
''' must leave the model's equations set afterwards.
''' </summary>
Public Class PublishTests

    <Fact>
    Public Sub PublishModelUploadsTheStlAndShowsTheLinkUntilContinue()
        Using world As New Harness(True, "Bracket.xml")
            world.Sw.RunMenuItem("Publish Model@telveTro")
            world.Sw.ActivePage.PressButton(4)

            Dim success As frmPublishSuccess = world.OpenForm(Of frmPublishSuccess)()
            Dim link As String = Harness.Find(Of LinkLabel)(success, "lblLink").Text
            ' The listing names the upload by the project's model id and shows the solid's
            ' equation values, proving the current model was sent.
            Assert.Contains("<li>" & world.Addin.wwproject.ProjectModelID & ".stl: solid Bracket.SLDPRT ""Thickness"" = 5;", world.ModelPage(link))
            Assert.Equal(1, world.Addin.wwconn.QuotaProjectsUsed)

            ' The success form's button closes and disposes it.
            Harness.Find(Of Button)(success, "Button1").PerformClick()
            Assert.True(success.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub PublishSignedOutTellsTheUserAndSendsNothing()
        Using world As New Harness(False, "Bracket.xml")
            world.Sw.RunMenuItem("Publish Model@telveTro")
            world.Sw.ActivePage.PressButton(4)

            ' Signed out, publishing only shows a message; signing in afterwards finds no
            ' projects, so nothing was uploaded.
            Assert.Contains("telveTro | please login before publishing.", world.Sw.Messages)
            Assert.Null(world.OpenForm(Of frmPublishSuccess)())
            Assert.True(world.Addin.wwconn.Login("ada@example.com", "lovelace"))
            Assert.Empty(world.Addin.wwconn.ExistingProjects)
        End Using
    End Sub

    <Fact>
    Public Sub PublishConfigurationsUploadsEveryDesignStepAndRestoresTheModel()
        Using world As New Harness(True, "Frame.xml")
            world.Sw.RunMenuItem("Publish Configurations@telveTro")
            Dim page As SldWorks.PropertyManagerPage2 = world.Sw.ActivePage
            ' After the first four captions come the Width variable's block: its current value 40,
            ' and minimum, maximum and step all starting at 0.
            Assert.Equal({"Width ", "Current Value", "40", "Minimum Value", "0", "Maximum Value", "0", "Step Size", "0", "1"},
                         page.Captions().Skip(4).Take(10))
            Assert.Equal(page.Ids().Distinct(), page.Ids())
            ' Ids 400, 500 and 600 set Width to run 30 to 50 by 10; 401, 501 and 601 set Height to
            ' run 10 to 20 by 10.
            For Each box As Integer() In {({400, 30}), ({500, 50}), ({600, 10}), ({401, 10}), ({501, 20}), ({601, 10})}
                CType(page.Control(box(0)), SldWorks.PropertyManagerPageTextbox).Text = box(1)
            Next
            page.PressButton(4)

            Dim link As String = Harness.Find(Of LinkLabel)(world.OpenForm(Of frmPublishSuccess)(), "lblLink").Text
            Dim listed As String = world.ModelPage(link)
            ' Width is stepped with Height at 10, then Height is stepped with Width left at 50,
            ' giving four designs rather than a full six-design grid, which matches the quota of
            ' 4.
            For Each design As String In {"""Width"" = 30; ""Height"" = 10;", """Width"" = 40; ""Height"" = 10;",
                                          """Width"" = 50; ""Height"" = 10;", """Width"" = 50; ""Height"" = 20;"}
                Assert.Contains("solid Frame.SLDASM " & design, listed)
            Next
            Assert.Equal(4, world.Addin.wwconn.QuotaConfigurationsUsed)
            Dim equations As SldWorks.EquationMgr = world.Sw.ActiveDoc.GetEquationMgr()
            ' Afterwards the equations must read Width 40, its value before publishing, and Height
            ' 20.
            Assert.Equal({"""Width"" = 40", """Height"" = 20"}, {equations.Equation(0), equations.Equation(1)})
        End Using
    End Sub

    <Fact>
    Public Sub PublishConfigurationsWithoutVariablesWarns()
        Using world As New Harness(False, "Bracket.xml", "Frame.xml")
            ' A third model is opened and made active; it has no design variables, so the page
            ' shows the prompt.
            world.Sw.ActivateDoc(world.Sw.OpenDoc(Harness.Samples & "/models/Hinge.xml"))
            world.Sw.RunMenuItem("Publish Configurations@telveTro")
            Assert.Contains("(create Design Variables before Publishing)", world.Sw.ActivePage.Captions())
        End Using
    End Sub

End Class
