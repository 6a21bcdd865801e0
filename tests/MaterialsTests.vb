''' <summary>
''' Exercises the reconcile form, which shows the local material libraries in one tree and the
''' account's uploaded materials in another. Helpers find nodes by their text path, check them and
''' press buttons. The single test then uploads, deletes locally, downloads and deletes remotely in
''' that order, each step relying on the state the previous one left. It checks node colours, the
''' library file on disk and how selection is mirrored between trees.
''' </summary>
Public Class MaterialsTests

    ''' <summary>
    ''' Walks the tree one level per path element by node text, returning Nothing once a level has
    ''' no match; with duplicate texts the first match wins.
    ''' </summary>
    Private Shared Function Node(ByVal tree As TreeView, ByVal ParamArray path As String()) As TreeNode
        Dim found As TreeNode = tree.Nodes.Cast(Of TreeNode)().FirstOrDefault(Function(n) n.Text = path(0))
        For Each name As String In path.Skip(1)
            If found Is Nothing Then Return Nothing
            found = found.Nodes.Cast(Of TreeNode)().FirstOrDefault(Function(n) n.Text = name)
        Next
        Return found
    End Function

    ''' <summary>Checks the node with its group and database, as a click on its box does.</summary>
    Private Shared Sub Check(ByVal tree As TreeView, ByVal ParamArray path As String())
        ' Checks every prefix of the path: for a three-element path, the database, then its group,
        ' then the material.
        For i As Integer = 1 To path.Length
            Node(tree, path.Take(i).ToArray()).Checked = True
        Next
    End Sub

    Private Shared Sub Press(ByVal form As Form, ByVal name As String)
        Dim button As Button = Harness.Find(Of Button)(form, name)
        ' Enabled is forced on because PerformClick has no effect on a disabled button, so the
        ' test doesn't depend on the form's own enabling rules.
        button.Enabled = True
        button.PerformClick()
    End Sub

    <Fact>
    Public Sub ReconcileFormUploadsDeletesDownloadsAndMirrors()
        Using world As New Harness(True, "Bracket.xml")
            world.Sw.RunMenuItem("Reconcile Materials@telveTro")
            world.Sw.ActivePage.PressButton(1)
            Dim form As frmReconcileMaterials = world.OpenForm(Of frmReconcileMaterials)()
            Dim sw As TreeView = Harness.Find(Of TreeView)(form, "trvSW")
            Dim c3d As TreeView = Harness.Find(Of TreeView)(form, "trvC3D")
            Dim library As String = world.Folder & "/materials/custom materials.sldmat"
            Assert.Equal({"custom materials", "solidworks materials"}, sw.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.NotNull(Node(sw, "solidworks materials", "Steel", "AISI 1020"))
            ' The account starts with no uploaded materials, so the second tree is empty.
            Assert.Equal(0, c3d.Nodes.Count)

            Check(sw, "custom materials", "Plastics", "ABS")
            Check(sw, "custom materials", "Plastics", "Nylon 6/10")
            Press(form, "cmdUpload")
            ' Dark blue marks a material present on both sides; after upload both checked
            ' materials carry it in both trees, while the unchecked database doesn't.
            Assert.Equal(Color.DarkBlue, Node(sw, "custom materials", "Plastics", "ABS").ForeColor)
            Assert.Equal(Color.DarkBlue, Node(c3d, "custom materials", "Plastics", "Nylon 6/10").ForeColor)
            Assert.NotEqual(Color.DarkBlue, Node(sw, "solidworks materials").ForeColor)
            Assert.NotEqual("Last Updated: ", Harness.Find(Of Label)(form, "lblUpdated").Text)

            Check(sw, "custom materials", "Plastics", "ABS")
            ' Deleting ABS locally removes it from the tree and the library file. The quoted name
            ' in the file check keeps "PC & ABS", which must survive, from matching. The remote
            ' ABS then loses its dark-blue mark.
            Press(form, "cmdDeleteSW")
            Assert.Null(Node(sw, "custom materials", "Plastics", "ABS"))
            Assert.DoesNotContain("""ABS""", IO.File.ReadAllText(library))
            Assert.NotNull(Node(sw, "custom materials", "Blends & Fills", "PC & ABS"))
            Assert.NotEqual(Color.DarkBlue, Node(c3d, "custom materials", "Plastics", "ABS").ForeColor)

            ' Downloading ABS back writes its full entry, description and property values
            ' included, into the local library.
            Check(c3d, "custom materials", "Plastics", "ABS")
            Press(form, "cmdDownload")
            Assert.Contains("<material name=""ABS"" description=""acrylonitrile butadiene styrene""", IO.File.ReadAllText(library))
            Assert.Contains("<RK displayname=""Hardening factor"" value=""0.85"" />", IO.File.ReadAllText(library))
            Assert.Equal(Color.DarkBlue, Node(sw, "custom materials", "Plastics", "ABS").ForeColor)
            Assert.NotNull(Node(sw, "custom materials", "Plastics", "Nylon 6/10"))

            ' Deleting Nylon remotely must leave the remote ABS in place.
            Check(c3d, "custom materials", "Plastics", "Nylon 6/10")
            Press(form, "cmdDeleteC3D")
            Assert.Null(Node(c3d, "custom materials", "Plastics", "Nylon 6/10"))
            Assert.NotNull(Node(c3d, "custom materials", "Plastics", "ABS"))

            ' Selecting a node in one tree bolds the same material in the other.
            sw.SelectedNode = Node(sw, "custom materials", "Plastics", "ABS")
            Assert.True(Node(c3d, "custom materials", "Plastics", "ABS").NodeFont.Bold)
        End Using
    End Sub

End Class
