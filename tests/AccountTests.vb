''' <summary>
''' Drives the three sign-in surfaces (the Login page, the Account page and the User Profile form)
''' through a harness. Each test types into controls found by id or name and presses a button. It
''' then reads back both the connection's login flag and the config file the add-in writes, so a
''' rejected sign-in must leave both untouched while an accepted one updates both.
''' </summary>
Public Class AccountTests

    ''' <summary>
    ''' Sets a page textbox's text by control id; the cast fails if that id belongs to another kind
    ''' of control.
    ''' </summary>
    Private Shared Sub Type(ByVal page As SldWorks.PropertyManagerPage2, ByVal id As Integer, ByVal text As String)
        CType(page.Control(id), SldWorks.PropertyManagerPageTextbox).Text = text
    End Sub

    ''' <summary>
    ''' Reads the config file in the test's own data folder, where the harness wrote the service
    ''' address and the add-in saves credentials.
    ''' </summary>
    Private Shared Function Stored(ByVal world As Harness) As String
        Return IO.File.ReadAllText(world.Folder & "/telveTro/SolidWorks/telveTro.cfg")
    End Function

    <Fact>
    Public Sub LoginPageSignsInStoresCredentialsAndReloadsTheAccount()
        Using world As New Harness(False, "Bracket.xml")
            world.Sw.RunMenuItem("Login@telveTro")
            Dim page As SldWorks.PropertyManagerPage2 = world.Sw.ActivePage
            Type(page, 2, "ada@example.com")
            ' A wrong password comes first, so the test can confirm a rejected sign-in neither
            ' logs in nor writes the email into the config.
            Type(page, 5, "wrong")
            page.PressButton(4)
            Assert.False(world.Addin.wwconn.LoggedIn)
            Assert.DoesNotContain("ada@example.com", Stored(world))

            ' Retrying on the same page with the right password must sign in, store the email,
            ' create the materials cache file and load an empty project list.
            Type(page, 5, "lovelace")
            page.PressButton(4)
            Assert.True(world.Addin.wwconn.LoggedIn)
            Assert.Equal("Ada", world.Addin.wwconn.Firstname)
            Assert.Contains("Email=ada@example.com", Stored(world))
            Assert.True(IO.File.Exists(world.Folder & "/telveTro/SolidWorks/c3D_materials.txt"))
            Assert.Empty(world.Addin.wwconn.ExistingProjects)
        End Using
    End Sub

    <Fact>
    Public Sub AccountPageShowsTheAccountAndSignsOutOrIn()
        ' Started signed in, the config already holds credentials, so the Account page opens on
        ' the account view with quota captions.
        Using world As New Harness(True, "Bracket.xml")
            world.Sw.RunMenuItem("Account@telveTro")
            Dim captions As String() = world.Sw.ActivePage.Captions()
            Assert.Contains("ada@example.com", captions)
            Assert.Contains("Registration Level: Professional", captions)
            Assert.Contains("telveTro: Active", captions)
            Assert.Contains("Projects Used - [ 0 of 5 ]", captions)
            Assert.Contains("Configurations Used - [ 0 of 50 ]", captions)
            ' Button 5 signs out; the stored Email line is then empty, checked after turning CRLF
            ' into LF so either line ending passes.
            world.Sw.ActivePage.PressButton(5)
            Assert.False(world.Addin.wwconn.LoggedIn)
            Assert.Contains("Email=" & vbLf, Stored(world).Replace(vbCrLf, vbLf))

            ' Reopened while signed out, the page offers sign-in controls with ids 20 to 22
            ' instead.
            world.Sw.RunMenuItem("Account@telveTro")
            Dim page As SldWorks.PropertyManagerPage2 = world.Sw.ActivePage
            Type(page, 20, "ada@example.com")
            Type(page, 21, "lovelace")
            page.PressButton(22)
            Assert.True(world.Addin.wwconn.LoggedIn)
            Assert.Contains("Password=lovelace", Stored(world))
        End Using
    End Sub

    <Fact>
    Public Sub UserProfileFormShowsTheAccountLogsOutAndLogsIn()
        Using world As New Harness(True, "Bracket.xml")
            ' Publishing first gives the account one project, so the profile grid has a row to
            ' check.
            world.Sw.RunMenuItem("Publish Model@telveTro")
            world.Sw.ActivePage.PressButton(4)
            world.Sw.RunMenuItem("User Profile@telveTro")
            Dim form As frmUserProfile = world.OpenForm(Of frmUserProfile)()
            Dim grid As DataGridView = Harness.Find(Of DataGridView)(form, "grdProjects")
            Assert.True(Harness.Find(Of Panel)(form, "panAccount").Visible)
            Assert.Equal("Lovelace", Harness.Find(Of Label)(form, "lblLastname").Text)
            Assert.Equal("2019-09-13", Harness.Find(Of Label)(form, "lblMembersince").Text)
            Assert.Equal("Bracket.SLDPRT", grid.Rows(0).Cells(0).Value)

            Harness.Find(Of Button)(form, "cmdLogout").PerformClick()
            Assert.False(world.Addin.wwconn.LoggedIn)
            Assert.True(Harness.Find(Of Panel)(form, "panLogin").Visible)

            Harness.Find(Of TextBox)(form, "txtEmail").Text = "ada@example.com"
            Harness.Find(Of TextBox)(form, "txtPassword").Text = "wrong"
            Harness.Find(Of Button)(form, "cmdLogin").PerformClick()
            ' After a rejected sign-in the account panel stays hidden.
            Assert.False(Harness.Find(Of Panel)(form, "panAccount").Visible)
            Harness.Find(Of TextBox)(form, "txtPassword").Text = "lovelace"
            Harness.Find(Of Button)(form, "cmdLogin").PerformClick()
            Assert.True(world.Addin.wwconn.LoggedIn)
            Assert.True(Harness.Find(Of Panel)(form, "panAccount").Visible)
        End Using
    End Sub

End Class
