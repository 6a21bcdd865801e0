''' <summary>
''' Checks that starting the add-in registers menus, a task pane and sign-in, that stopping removes
''' all of them, and that closing a part drops its entry from the add-in's open-document map.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartAddsMenuTaskPaneSignInAndPartHandlersAndStopRemovesThem()
        Using world As New Harness(True, "Bracket.xml", "Frame.xml")
            ' Menu 1 (parts) gets seven items; Publish Configurations appears only in menu 2
            ' (assemblies).
            Assert.Equal(7, world.Sw.MenuItems(1).Length)
            Assert.Contains("Publish Configurations@telveTro", world.Sw.MenuItems(2))
            Assert.DoesNotContain("Publish Configurations@telveTro", world.Sw.MenuItems(1))
            Assert.IsType(Of UserControl1)(world.Sw.TaskpaneControls().Single())
            Assert.True(world.Addin.wwconn.LoggedIn)
            ' Only the part gets an entry, though two models are open.
            Assert.Equal(1, world.Addin.openDocs.Count)

            world.Addin.DisconnectFromSW()

            Assert.Empty(world.Sw.MenuItems(1))
            Assert.Empty(world.Sw.MenuItems(2))
            Assert.Empty(world.Sw.TaskpaneControls())
            Assert.Equal(0, world.Addin.openDocs.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingAPartDetachesItsHandler()
        Using world As New Harness(False, "Bracket.xml", "Frame.xml")
            ' The first open document is the part, which is keyed in openDocs.
            Dim part As SldWorks.ModelDoc2 = CType(world.Sw.GetDocuments(), Object())(0)
            Assert.True(world.Addin.openDocs.ContainsKey(part))

            world.Sw.CloseDoc(part)

            Assert.False(world.Addin.openDocs.ContainsKey(part))
        End Using
    End Sub

End Class
