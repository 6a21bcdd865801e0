' Shows two three-level trees side by side, database then group then material: the left one is
' built from swmats, loaded from the SolidWorks material databases, and the right one from
' c3dmats, loaded from a local file or fetched from the server. swmats.Reconcile runs against
' c3dmats before the trees are built, and any entry whose c3d_match is True is drawn in dark blue.
' Checking materials on the left enables uploading them to the server or deleting them locally;
' checking on the right enables downloading them into the local databases or deleting them on the
' server. Every action ends by rebuilding both trees, through LoadMaterials (reload both sides) or
' UpdateFromServer (refetch only the server side), and tree nodes are matched back to data objects
' by their display text. With mirror select on, selecting, expanding or collapsing a node repeats
' the action on the node at the same path in the other tree and bolds that path.
Imports System.Windows.Forms

Public Class frmReconcileMaterials

    ''' <summary>
    ''' Supplies the SolidWorks access, the status bar and the server connection wwconn used by
    ''' every load, upload and delete below.
    ''' </summary>
    Dim userAddin As SwAddin
    ''' <summary>
    ''' The local side; LoadMaterials replaces it with a fresh collection each time, so changes must
    ''' be saved to disk before a reload or they are lost.
    ''' </summary>
    Dim swmats As c3D_MaterialsDatabaseCollection
    ''' <summary>
    ''' The server side; it stays Nothing until LoadMaterials or UpdateFromServer runs, and
    ''' Build_c3DTree reads it without a check.
    ''' </summary>
    Dim c3dmats As c3D_MaterialsDatabaseCollection
    ' True while MirrorSelect moves the other tree, so that tree's handlers do not mirror back.
    Dim mirroring As Boolean = False

    ''' <summary>
    ''' The swmats passed in is stored, but Load calls LoadMaterials, which replaces it, so the
    ''' argument only matters before the form loads.
    ''' </summary>
    Public Sub New(ByRef useraddin As SwAddin, ByRef swmats As c3D_MaterialsDatabaseCollection)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.userAddin = useraddin
        Me.swmats = swmats
        ' The loading label is stretched over the whole client area so it hides both trees until
        ' LoadMaterials sets it invisible at the end.
        Me.lblLoading.Top = 0
        Me.lblLoading.Left = 0
        Me.lblLoading.Height = Me.ClientSize.Height
        Me.lblLoading.Width = Me.ClientSize.Width
        Me.lblLoading.Visible = True
    End Sub

    Private Sub frmReconcileMaterials_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        LoadMaterials()

        ' No node is checked yet, so all four action buttons start disabled; the two AfterCheck
        ' handlers enable them once a material is checked.
        Me.cmdDeleteSW.Enabled = False
        Me.cmdUpload.Enabled = False
        Me.cmdDeleteC3D.Enabled = False
        Me.cmdDownload.Enabled = False

    End Sub

    Public Sub LoadMaterials()

        ' Lets the form paint the loading label before the loads below block the UI thread.
        Application.DoEvents()

        Me.swmats = New c3D_MaterialsDatabaseCollection
        Me.swmats.LoadFromSW(Me.userAddin)

        Me.c3dmats = New c3D_MaterialsDatabaseCollection
        ' On load the server side comes from a local file; only UpdateFromServer fetches it over
        ' the connection.
        Me.c3dmats.LoadFromC3DFile()

        ' Reconcile runs before either tree is built, so whatever it records is already in place
        ' when the builders read c3d_match and c3d_id.
        Me.swmats.Reconcile(Me.userAddin, Me.c3dmats)

        Build_SWTree()
        Build_c3DTree()

        Me.lblLoading.Visible = False
    End Sub

    ''' <summary>
    ''' Wired to Button1 and also called with Nothing arguments after uploads and server deletes.
    ''' Only c3dmats is replaced; swmats keeps its in-memory state and is reconciled again against
    ''' the fresh list.
    ''' </summary>
    Private Sub UpdateFromServer(sender As Object, e As EventArgs) Handles Button1.Click

        userAddin.SetStatusBarText("telveTro | retrieving material list from server...")
        Me.Cursor = Cursors.WaitCursor

        Me.c3dmats = New c3D_MaterialsDatabaseCollection
        Me.c3dmats.LoadFromC3D(Me.userAddin.wwconn)

        Me.swmats.Reconcile(Me.userAddin, Me.c3dmats)

        Build_SWTree()
        Build_c3DTree()

        userAddin.SetStatusBarText("CLEAR")
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Rebuilds the left tree from swmats; each level gets one shared font, and a node is dark blue
    ''' only when its c3d_match is True. Database and group tags hold c3d_id or an empty string, and
    ''' material nodes get no tag.
    ''' </summary>
    Public Sub Build_SWTree()

        Me.trvSW.Nodes.Clear()

        Dim dbase_font As New Font("Microsoft Sans Serif", 10, FontStyle.Underline)
        Dim groups_font As New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        Dim materials_font As New Font("Microsoft Sans Serif", 8, FontStyle.Regular)

        ' A Nothing list at any level just leaves that level without child nodes.
        If IsNothing(Me.swmats.MaterialsDatabases) = False Then
            For Each swdbase As c3D_MaterialsDatabase In Me.swmats.MaterialsDatabases
                Dim dbase_node As TreeNode = Me.trvSW.Nodes.Add(swdbase.Name)
                dbase_node.NodeFont = dbase_font
                If swdbase.c3d_match = True Then
                    dbase_node.ForeColor = Color.DarkBlue
                End If
                ' Comparing with Nothing means the default value of c3d_id's type, so an unset id
                ' is stored as an empty tag.
                If swdbase.c3d_id = Nothing Then
                    dbase_node.Tag = ""
                Else
                    dbase_node.Tag = swdbase.c3d_id
                End If

                If IsNothing(swdbase.MaterialsGroups) = False Then
                    For Each swgroup As c3D_MaterialsGroup In swdbase.MaterialsGroups
                        Dim group_node As TreeNode = dbase_node.Nodes.Add(swgroup.GroupName)
                        group_node.NodeFont = groups_font
                        If swgroup.c3d_match = True Then
                            group_node.ForeColor = Color.DarkBlue
                        End If

                        ' Groups treat an id of 0 as unset and tag the node with an empty string.
                        If swgroup.c3d_id = 0 Then
                            group_node.Tag = ""
                        Else
                            group_node.Tag = swgroup.c3d_id
                        End If

                        If IsNothing(swgroup.Materials) = False Then
                            For Each swmat As c3D_Material In swgroup.Materials
                                Dim mat_node As TreeNode = group_node.Nodes.Add(swmat.Name)
                                mat_node.NodeFont = materials_font
                                If swmat.c3d_match = True Then
                                    mat_node.ForeColor = Color.DarkBlue
                                End If
                            Next
                        End If

                    Next
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the right tree from c3dmats. Database and group tags hold c3d_id as is, and
    ''' material tags hold the GUID that cmdDeleteC3D sends to the server.
    ''' </summary>
    Public Sub Build_c3DTree()

        Me.trvC3D.Nodes.Clear()
        ' Needs c3dmats to be set, so this must only run after LoadMaterials or UpdateFromServer.
        Me.lblUpdated.Text = "Last Updated: " & Me.c3dmats.LastUpdated

        Dim dbase_font As New Font("Microsoft Sans Serif", 10, FontStyle.Underline)
        Dim groups_font As New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        Dim materials_font As New Font("Microsoft Sans Serif", 8, FontStyle.Regular)

        If IsNothing(Me.c3dmats.MaterialsDatabases) = False Then
            For Each c3ddbase As c3D_MaterialsDatabase In Me.c3dmats.MaterialsDatabases
                Dim dbase_node As TreeNode = Me.trvC3D.Nodes.Add(c3ddbase.Name)
                dbase_node.NodeFont = dbase_font
                dbase_node.Tag = c3ddbase.c3d_id
                If c3ddbase.c3d_match = True Then
                    dbase_node.ForeColor = Color.DarkBlue
                End If

                If IsNothing(c3ddbase.MaterialsGroups) = False Then
                    For Each c3dgroup As c3D_MaterialsGroup In c3ddbase.MaterialsGroups
                        Dim group_node As TreeNode = dbase_node.Nodes.Add(c3dgroup.GroupName)
                        group_node.NodeFont = groups_font
                        group_node.Tag = c3dgroup.c3d_id
                        If c3dgroup.c3d_match = True Then
                            group_node.ForeColor = Color.DarkBlue
                        End If

                        If IsNothing(c3dgroup.Materials) = False Then
                            For Each c3dmat As c3D_Material In c3dgroup.Materials
                                Dim mat_node As TreeNode = group_node.Nodes.Add(c3dmat.Name)
                                mat_node.NodeFont = materials_font
                                mat_node.Tag = c3dmat.GUID
                                If c3dmat.c3d_match = True Then
                                    mat_node.ForeColor = Color.DarkBlue
                                End If

                                ' Adds a fourth level under a material: a "Physical Properties"
                                ' node with ten "NAME = value" leaves. Materials without
                                ' properties get no subtree, and the check handlers' button scan
                                ' stops at the third level, so these nodes never enable buttons.
                                If IsNothing(c3dmat.physicalproperties) = False Then
                                    Dim pp_node As TreeNode = mat_node.Nodes.Add("Physical Properties")

                                    pp_node.Nodes.Add("EX = " & c3dmat.physicalproperties.EX.value)
                                    pp_node.Nodes.Add("NUXY = " & c3dmat.physicalproperties.NUXY.value)
                                    pp_node.Nodes.Add("GXY = " & c3dmat.physicalproperties.GXY.value)
                                    pp_node.Nodes.Add("ALPX = " & c3dmat.physicalproperties.ALPX.value)
                                    pp_node.Nodes.Add("DENS = " & c3dmat.physicalproperties.DENS.value)
                                    pp_node.Nodes.Add("KX = " & c3dmat.physicalproperties.KX.value)
                                    pp_node.Nodes.Add("C = " & c3dmat.physicalproperties.C.value)
                                    pp_node.Nodes.Add("SIGXT = " & c3dmat.physicalproperties.SIGXT.value)
                                    pp_node.Nodes.Add("SIGYLD = " & c3dmat.physicalproperties.SIGYLD.value)
                                    pp_node.Nodes.Add("RK = " & c3dmat.physicalproperties.RK.value)
                                End If
                            Next
                        End If

                    Next
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' The server list is refetched after the upload, so the right tree and the dark-blue match
    ''' marks show what was just sent.
    ''' </summary>
    Private Sub cmdUpload_Click(sender As Object, e As EventArgs) Handles cmdUpload.Click

        userAddin.SetStatusBarText("telveTro | uploading materials to server...")
        Me.Cursor = Cursors.WaitCursor
        Upload_SelectedMaterials()
        UpdateFromServer(Nothing, Nothing)
        Me.Cursor = Cursors.Default
        userAddin.SetStatusBarText("")
    End Sub

    ''' <summary>
    ''' Only checked top-level nodes are followed, and each deeper level also needs its node
    ''' checked. This relies on trvSW_AfterCheck checking a node's parent and grandparent whenever
    ''' the user checks it.
    ''' </summary>
    Private Sub Upload_SelectedMaterials()

        For Each dbase_node As TreeNode In Me.trvSW.Nodes
            If dbase_node.Checked = True Then
                Me.Upload_SelectedMaterials_Database(dbase_node)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Finds the first local database with the node's text and sends it to the server only when
    ''' c3d_match is False. It then handles that database's checked groups, and Exit For stops at
    ''' the first name match.
    ''' </summary>
    Private Sub Upload_SelectedMaterials_Database(ByRef dbasenode As TreeNode)

        If IsNothing(Me.swmats.MaterialsDatabases) = False Then
            For Each swdbase As c3D_MaterialsDatabase In Me.swmats.MaterialsDatabases
                If swdbase.Name = dbasenode.Text Then
                    If swdbase.c3d_match = False Then
                        swdbase.SaveToC3D(Me.userAddin.wwconn, Me.userAddin)
                    End If
                    For Each groupnode As TreeNode In dbasenode.Nodes
                        If groupnode.Checked = True Then
                            Me.Upload_SelectedMaterials_Group(groupnode, swdbase)
                        End If
                    Next
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same pattern one level down: the first group with the node's text is saved to the server if
    ''' unmatched, then its checked materials are handled.
    ''' </summary>
    Private Sub Upload_SelectedMaterials_Group(ByRef groupnode As TreeNode, ByRef swdbase As c3D_MaterialsDatabase)

        If IsNothing(swdbase.MaterialsGroups) = False Then
            For Each swgroup As c3D_MaterialsGroup In swdbase.MaterialsGroups
                If swgroup.GroupName = groupnode.Text Then
                    If swgroup.c3d_match = False Then
                        swgroup.SaveToC3D(Me.userAddin.wwconn, Me.userAddin)
                    End If

                    For Each matnode As TreeNode In groupnode.Nodes
                        If matnode.Checked = True Then
                            Me.Upload_SelectedMaterials_Material(swgroup, matnode)
                        End If
                    Next

                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Saves the first local material with the node's text to the server, skipping it when
    ''' c3d_match shows it is already there.
    ''' </summary>
    Private Sub Upload_SelectedMaterials_Material(ByRef swgroup As c3D_MaterialsGroup, ByRef matnode As TreeNode)

        If IsNothing(swgroup.Materials) = False Then
            For Each swmat As c3D_Material In swgroup.Materials
                If swmat.Name = matnode.Text Then
                    If swmat.c3d_match = False Then
                        swmat.SaveToC3D(Me.userAddin.wwconn, Me.userAddin)
                    End If
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Always creates and saves a new database named after the node, without checking c3d_match or
    ''' adding it to swmats.
    ''' </summary>
    Private Function Upload_MaterialsDatabase(ByRef dbase_node As TreeNode) As c3D_MaterialsDatabase

        Me.userAddin.SetStatusBarText("telveTro | creating Materials Database on server...")
        Dim new_dbase As New c3D_MaterialsDatabase
        new_dbase.Name = dbase_node.Text
        new_dbase.SaveToC3D(Me.userAddin.wwconn, Me.userAddin)

        Return new_dbase

    End Function

    ''' <summary>
    ''' Always creates a new group, even if curdbase already holds one of that name, attaches it to
    ''' curdbase, then saves it to the server.
    ''' </summary>
    Private Function Upload_MaterialsGroup(ByRef curdbase As c3D_MaterialsDatabase, ByRef group_node As TreeNode) As c3D_MaterialsGroup

        Me.userAddin.SetStatusBarText("telveTro | creating Materials Group on server...")
        Dim new_group As New c3D_MaterialsGroup
        new_group.GroupName = group_node.Text
        curdbase.AddMaterialsGroup(new_group)
        new_group.SaveToC3D(Me.userAddin.wwconn, Me.userAddin)

        Return new_group

    End Function

    ''' <summary>
    ''' Unlike Upload_SelectedMaterials_Material, this saves the first material of that name without
    ''' checking c3d_match. The status text is cleared even when no name matched.
    ''' </summary>
    Private Sub Upload_Material(ByRef curgroup As c3D_MaterialsGroup, ByRef mat_node As TreeNode)

        Me.userAddin.SetStatusBarText("telveTro | uploading Material to server...")
        If IsNothing(curgroup.Materials) = False Then
            For Each cmaterial As c3D_Material In curgroup.Materials
                If cmaterial.Name = mat_node.Text Then
                    cmaterial.SaveToC3D(Me.userAddin.wwconn, Me.userAddin)
                    Exit For
                End If
            Next
        End If
        Me.userAddin.SetStatusBarText("")

    End Sub

    ''' <summary>
    ''' Each checked telveTro material goes into the SolidWorks database and group of the same
    ''' names, replacing a material of its name; the databases touched are saved.
    ''' </summary>
    Private Sub cmdDownload_Click(sender As Object, e As EventArgs) Handles cmdDownload.Click

        ' Collects each local database changed by the loop, so each one is written to disk once in
        ' SaveAndReload.
        Dim touched As New List(Of c3D_MaterialsDatabase)
        For Each dbase_node As TreeNode In Me.trvC3D.Nodes
            For Each group_node As TreeNode In dbase_node.Nodes
                For Each mat_node As TreeNode In group_node.Nodes
                    If mat_node.Checked = True Then
                        ' The names come from the right tree, so FindGroup on c3dmats finds an
                        ' existing group here; ReturnByName picks the material by its node text.
                        Dim c3dmat As c3D_Material = FindGroup(Me.c3dmats, dbase_node.Text, group_node.Text).ReturnByName(mat_node.Text)
                        ' RemoveFromSW first drops any local material of the same name, so a
                        ' download replaces rather than duplicates, then the server material is
                        ' added to the returned group. If the local database or group is missing,
                        ' FindGroup creates it. Checking a property leaf checks only its parents
                        ' up to the material, but this loop reads each material's own Checked
                        ' flag, so that material is still downloaded.
                        RemoveFromSW(dbase_node.Text, group_node.Text, mat_node.Text, touched).AddMaterial(c3dmat)
                    End If
                Next
            Next
        Next
        ' Saving has to come before the reload, because LoadMaterials rebuilds swmats from the
        ' files on disk.
        SaveAndReload(touched)

    End Sub

    ''' <summary>
    ''' Checked materials leave their SolidWorks group and the databases touched are saved.
    ''' </summary>
    Private Sub cmdDeleteSW_Click(sender As Object, e As EventArgs) Handles cmdDeleteSW.Click

        Dim touched As New List(Of c3D_MaterialsDatabase)
        For Each dbase_node As TreeNode In Me.trvSW.Nodes
            For Each group_node As TreeNode In dbase_node.Nodes
                For Each mat_node As TreeNode In group_node.Nodes
                    ' Every level is walked regardless of the parents' check state; each checked
                    ' material is removed from the group of the same names in swmats.
                    If mat_node.Checked = True Then RemoveFromSW(dbase_node.Text, group_node.Text, mat_node.Text, touched)
                Next
            Next
        Next
        SaveAndReload(touched)

    End Sub

    ''' <summary>
    ''' The server deletes each checked material (a material node's tag is its GUID), then the list
    ''' updates from the server.
    ''' </summary>
    Private Sub cmdDeleteC3D_Click(sender As Object, e As EventArgs) Handles cmdDeleteC3D.Click

        For Each dbase_node As TreeNode In Me.trvC3D.Nodes
            For Each group_node As TreeNode In dbase_node.Nodes
                For Each mat_node As TreeNode In group_node.Nodes
                    If mat_node.Checked = True Then
                        ' One request goes out per checked material, carrying the user id and the
                        ' URL-encoded GUID from the node's tag; local data is not touched.
                        Me.userAddin.wwconn.DownloadURL("https://api.telvetro.com/SolidWorks/4_2/material/delete_material.php?userid=" &
                            Me.userAddin.wwconn.UserID & "&g=" & System.Web.HttpUtility.UrlEncode(mat_node.Tag))
                    End If
                Next
            Next
        Next
        ' A single refresh after all requests, so the right tree and the match marks show the
        ' server's new state.
        UpdateFromServer(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Takes the material of that name out of its SolidWorks group, whose database joins the ones
    ''' touched; returns the group.
    ''' </summary>
    Private Function RemoveFromSW(ByVal dbasename As String, ByVal groupname As String, ByVal materialname As String, ByVal touched As List(Of c3D_MaterialsDatabase)) As c3D_MaterialsGroup
        ' Goes through FindGroup, so a database or group that does not exist locally is created
        ' before the removal.
        Dim swgroup As c3D_MaterialsGroup = FindGroup(Me.swmats, dbasename, groupname)
        swgroup.RemoveMaterial(materialname)
        ' The Contains check keeps each database in the list once, so SaveAndReload writes it only
        ' once.
        If Not touched.Contains(swgroup.ParentDatabase) Then touched.Add(swgroup.ParentDatabase)
        Return swgroup
    End Function

    ''' <summary>
    ''' Saves the SolidWorks databases touched and reloads both trees.
    ''' </summary>
    Private Sub SaveAndReload(ByVal touched As List(Of c3D_MaterialsDatabase))
        ' Writes each changed database back to its file before the reload reads the files again.
        For Each swdbase As c3D_MaterialsDatabase In touched
            swdbase.SaveToDesktop(Me.userAddin)
        Next
        LoadMaterials()
    End Sub

    ''' <summary>
    ''' The group of those names in the collection; a missing database (saved beside the first one)
    ''' or group is added.
    ''' </summary>
    Private Function FindGroup(ByVal mats As c3D_MaterialsDatabaseCollection, ByVal dbasename As String, ByVal groupname As String) As c3D_MaterialsGroup
        Dim mdbase As c3D_MaterialsDatabase = Nothing
        ' FirstOrDefault returns the first database whose name equals dbasename exactly, or
        ' Nothing.
        If mats.MaterialsDatabases IsNot Nothing Then mdbase = mats.MaterialsDatabases.FirstOrDefault(Function(d) d.Name = dbasename)
        If mdbase Is Nothing Then
            mdbase = New c3D_MaterialsDatabase With {.Name = dbasename}
            If mats.MaterialsDatabases IsNot Nothing Then
                ' The new file goes into the folder of the first database: Mid up to InStrRev
                ' keeps everything through the last backslash. For example, "C:\mats\x.sldmat"
                ' with dbasename "A" gives "C:\mats\A.sldmat". If there is no backslash, InStrRev
                ' gives 0, Mid returns an empty string, and the result is just "A.sldmat". When
                ' the list is Nothing, fullfilename is left unset.
                Dim first As String = mats.MaterialsDatabases(0).fullfilename
                mdbase.fullfilename = Mid(first, 1, InStrRev(first, "\")) & dbasename & ".sldmat"
            End If
            mats.AddDatabase(mdbase)
        End If
        Dim mgroup As c3D_MaterialsGroup = Nothing
        ' Groups are looked up in the same way, by exact name inside the chosen database, and a
        ' missing one is added to it.
        If mdbase.MaterialsGroups IsNot Nothing Then mgroup = mdbase.MaterialsGroups.FirstOrDefault(Function(g) g.GroupName = groupname)
        If mgroup Is Nothing Then
            mgroup = New c3D_MaterialsGroup With {.GroupName = groupname}
            mdbase.AddMaterialsGroup(mgroup)
        End If
        Return mgroup
    End Function

    Private Sub trvSW_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles trvSW.AfterCheck

        ' Checked values set from code raise AfterCheck with Action Unknown, so the cascading
        ' assignments below do not cascade again. Checking expands the node, checks its children
        ' and grandchildren, and checks its parent and grandparent. Unchecking clears only the
        ' descendants, so ancestors stay checked.
        If e.Action <> TreeViewAction.Unknown Then
            If e.Node.Checked = True Then
                e.Node.Expand()
                For Each child As TreeNode In e.Node.Nodes
                    child.Checked = True
                    For Each child2 As TreeNode In child.Nodes
                        child2.Checked = True
                    Next
                Next
                If IsNothing(e.Node.Parent) = False Then
                    e.Node.Parent.Checked = True
                    If IsNothing(e.Node.Parent.Parent) = False Then
                        e.Node.Parent.Parent.Checked = True
                    End If
                End If
            Else
                For Each child As TreeNode In e.Node.Nodes
                    child.Checked = False
                    For Each child2 As TreeNode In child.Nodes
                        child2.Checked = False
                    Next
                Next
            End If

            ' The buttons depend only on third-level nodes. For example, checking a database that
            ' has groups but no materials leaves Delete and Upload disabled.
            Dim dbase_enabled As Boolean = False
            For Each dbase_node As TreeNode In Me.trvSW.Nodes
                For Each group_node As TreeNode In dbase_node.Nodes
                    For Each mat_node As TreeNode In group_node.Nodes
                        If mat_node.Checked = True Then
                            dbase_enabled = True
                        End If
                    Next
                Next
            Next

            Me.cmdDeleteSW.Enabled = dbase_enabled
            Me.cmdUpload.Enabled = dbase_enabled

        End If

    End Sub

    ''' <summary>
    ''' The three left-tree handlers below pass the event on to MirrorSelect only while the mirror
    ''' box is checked.
    ''' </summary>
    Private Sub trvSW_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles trvSW.AfterSelect

        If Me.chkMirrorSelect.Checked = True Then
            MirrorSelect(e.Node, "sw", "select")
        End If

    End Sub

    Private Sub trvSW_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles trvSW.AfterExpand

        If Me.chkMirrorSelect.Checked = True Then
            MirrorSelect(e.Node, "sw", "expand")
        End If

    End Sub

    Private Sub trvSW_AfterCollapse(sender As Object, e As TreeViewEventArgs) Handles trvSW.AfterCollapse

        If Me.chkMirrorSelect.Checked = True Then
            MirrorSelect(e.Node, "sw", "collapse")
        End If

    End Sub

    Private Sub trvC3D_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles trvC3D.AfterCheck

        ' Same cascade as the left tree, but here a checked material enables server delete and
        ' download. Checking a property leaf checks "Physical Properties" and the material, but
        ' not the group or database.
        If e.Action <> TreeViewAction.Unknown Then
            If e.Node.Checked = True Then
                e.Node.Expand()
                For Each child As TreeNode In e.Node.Nodes
                    child.Checked = True
                    For Each child2 As TreeNode In child.Nodes
                        child2.Checked = True
                    Next
                Next
                If IsNothing(e.Node.Parent) = False Then
                    e.Node.Parent.Checked = True
                    If IsNothing(e.Node.Parent.Parent) = False Then
                        e.Node.Parent.Parent.Checked = True
                    End If
                End If
            Else
                For Each child As TreeNode In e.Node.Nodes
                    child.Checked = False
                    For Each child2 As TreeNode In child.Nodes
                        child2.Checked = False
                    Next
                Next
            End If

            Dim dbase_enabled As Boolean = False
            For Each dbase_node As TreeNode In Me.trvC3D.Nodes
                For Each group_node As TreeNode In dbase_node.Nodes
                    For Each mat_node As TreeNode In group_node.Nodes
                        If mat_node.Checked = True Then
                            dbase_enabled = True
                        End If
                    Next
                Next
            Next

            Me.cmdDeleteC3D.Enabled = dbase_enabled
            Me.cmdDownload.Enabled = dbase_enabled

        End If

    End Sub

    ''' <summary>
    ''' The three right-tree handlers below pass the event on to MirrorSelect only while the mirror
    ''' box is checked.
    ''' </summary>
    Private Sub trvC3D_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles trvC3D.AfterSelect

        If Me.chkMirrorSelect.Checked = True Then
            MirrorSelect(e.Node, "c3d", "select")
        End If

    End Sub

    Private Sub trvC3D_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles trvC3D.AfterExpand

        If Me.chkMirrorSelect.Checked = True Then
            MirrorSelect(e.Node, "c3d", "expand")
        End If

    End Sub

    Private Sub trvC3D_AfterCollapse(sender As Object, e As TreeViewEventArgs) Handles trvC3D.AfterCollapse

        If Me.chkMirrorSelect.Checked = True Then
            MirrorSelect(e.Node, "c3d", "collapse")
        End If

    End Sub

    ''' <summary>
    ''' Finds the node in the other tree whose database, group and material names match the source
    ''' node's path, bolds each level found, and applies the action to the deepest match.
    ''' </summary>
    Private Sub MirrorSelect(ByRef sourcenode As TreeNode, ByRef source As String, ByRef action As String)
        If mirroring Then Exit Sub

        ' FullPath joins node texts with the tree's path separator, and the split below uses a
        ' backslash. For example, material Steel in group Metals of database A gives
        ' "A\Metals\Steel", which splits into three parts.
        Dim path As String = sourcenode.FullPath
        Dim path_splits() As String = Split(path, "\")

        Dim source_tree As TreeView = Nothing
        Dim target_tree As TreeView = Nothing

        If source = "sw" Then
            source_tree = Me.trvSW
            target_tree = Me.trvC3D
        ElseIf source = "c3d" Then
            source_tree = Me.trvC3D
            target_tree = Me.trvSW
        End If

        Dim target_dbnode As TreeNode = Nothing
        Dim target_grpnode As TreeNode = Nothing
        Dim target_matnode As TreeNode = Nothing

        'Find traget Materials Database
        If path_splits.Length > 0 Then
            ' Each database node is reset to regular before the comparison; if several share the
            ' name, the last one becomes the target.
            For Each dbase_node As TreeNode In target_tree.Nodes
                dbase_node.NodeFont = New Font(dbase_node.NodeFont, FontStyle.Regular)
                If dbase_node.Text = path_splits(0) Then
                    target_dbnode = dbase_node
                    target_dbnode.NodeFont = New Font(target_dbnode.NodeFont, FontStyle.Bold)
                End If
            Next
        End If

        ' With no matching database, every level of the target tree is unbolded so no stale path
        ' stays highlighted.
        If IsNothing(target_dbnode) Then
            'set all dbases to unbold (this could probably be smarter to increase performance)
            For Each dbase_node As TreeNode In target_tree.Nodes
                dbase_node.NodeFont = New Font(dbase_node.NodeFont, FontStyle.Regular)
                For Each group_node As TreeNode In dbase_node.Nodes
                    group_node.NodeFont = New Font(group_node.NodeFont, FontStyle.Regular)
                    For Each mat_node As TreeNode In group_node.Nodes
                        mat_node.NodeFont = New Font(mat_node.NodeFont, FontStyle.Regular)
                    Next
                Next
            Next
        End If

        'Find target Materials Group
        If IsNothing(target_dbnode) = False Then
            ' Groups are searched only inside the matched database, using the second path part.
            If path_splits.Length > 1 Then
                For Each grp_node As TreeNode In target_dbnode.Nodes
                    grp_node.NodeFont = New Font(grp_node.NodeFont, FontStyle.Regular)
                    If grp_node.Text = path_splits(1) Then
                        target_grpnode = grp_node
                        target_grpnode.NodeFont = New Font(target_grpnode.NodeFont, FontStyle.Bold)
                    End If
                Next
            End If

            ' This also runs when the path has only one part, such as a selected database, so
            ' bolding below the database level is cleared across the tree.
            If IsNothing(target_grpnode) Then
                'set all groups and materials to unbold
                For Each dbase_node As TreeNode In target_tree.Nodes

                    For Each group_node As TreeNode In dbase_node.Nodes
                        group_node.NodeFont = New Font(group_node.NodeFont, FontStyle.Regular)
                        For Each mat_node As TreeNode In group_node.Nodes
                            mat_node.NodeFont = New Font(mat_node.NodeFont, FontStyle.Regular)
                        Next
                    Next
                Next
            End If
        End If

        'Find target Material
        If IsNothing(target_grpnode) = False Then
            ' A path from a property node has four parts; only the first three are used, so the
            ' material node is the deepest match.
            If path_splits.Length > 2 Then
                For Each mat_node As TreeNode In target_grpnode.Nodes
                    mat_node.NodeFont = New Font(mat_node.NodeFont, FontStyle.Regular)
                    If mat_node.Text = path_splits(2) Then
                        target_matnode = mat_node
                        target_matnode.NodeFont = New Font(target_matnode.NodeFont, FontStyle.Bold)
                    End If
                Next
            End If

            If IsNothing(target_matnode) Then
                'set all materials to unbold
                For Each dbase_node As TreeNode In target_tree.Nodes
                    For Each group_node As TreeNode In dbase_node.Nodes
                        For Each mat_node As TreeNode In group_node.Nodes
                            mat_node.NodeFont = New Font(mat_node.NodeFont, FontStyle.Regular)
                        Next
                    Next
                Next
            End If
        End If

        ' Set before the target tree is changed and cleared after, around the whole Select Case.
        mirroring = True
        Select Case action
            ' Falls back level by level: for example, if Steel is missing from the target but
            ' Metals exists, the group node is selected.
            Case "select"
                'try select the deepest matching node (material, then group, then dbase)
                If IsNothing(target_matnode) = False Then
                    ' Selecting, expanding or collapsing the target raises that tree's own After
                    ' handlers; mirroring keeps them from mirroring the change back to this tree.
                    target_tree.SelectedNode = target_matnode
                ElseIf IsNothing(target_grpnode) = False Then
                    target_tree.SelectedNode = target_grpnode
                ElseIf IsNothing(target_dbnode) = False Then
                    target_tree.SelectedNode = target_dbnode
                End If
            ' Expand and collapse use the same fallback from material to group to database.
            Case "expand"
                'try expand the deepest matching node (material, then group, then dbase)
                If IsNothing(target_matnode) = False Then
                    target_matnode.Expand()
                ElseIf IsNothing(target_grpnode) = False Then
                    target_grpnode.Expand()
                ElseIf IsNothing(target_dbnode) = False Then
                    target_dbnode.Expand()
                End If
            Case "collapse"
                'try collapse the deepest matching node (material, then group, then dbase)
                If IsNothing(target_matnode) = False Then
                    target_matnode.Collapse()
                ElseIf IsNothing(target_grpnode) = False Then
                    target_grpnode.Collapse()
                ElseIf IsNothing(target_dbnode) = False Then
                    target_dbnode.Collapse()
                End If
            Case Else
                'probably shouldn't do anything by actually, can't think of other cases other than select, expand, and collapse... 
        End Select
        mirroring = False

    End Sub

    Private Sub chkMirrorSelect_CheckedChanged(sender As Object, e As EventArgs) Handles chkMirrorSelect.CheckedChanged

        ' Unchecking the box resets all three named levels of both trees to regular, removing
        ' bolding left from earlier mirroring; property nodes are not touched.
        If Me.chkMirrorSelect.Checked = False Then
            'deselect bolding that might exist from before the select mirror check box was unchecked (maybe a cleaner/more simple way to do this... most of the time we won't need to unbold all tree nodes)
            'reset all bolding on both treeviews
            For Each dbase_node As TreeNode In Me.trvSW.Nodes
                dbase_node.NodeFont = New Font(dbase_node.NodeFont, FontStyle.Regular)
                For Each group_node As TreeNode In dbase_node.Nodes
                    group_node.NodeFont = New Font(group_node.NodeFont, FontStyle.Regular)
                    For Each mat_node As TreeNode In group_node.Nodes
                        mat_node.NodeFont = New Font(mat_node.NodeFont, FontStyle.Regular)
                    Next
                Next
            Next
            For Each dbase_node As TreeNode In Me.trvC3D.Nodes
                dbase_node.NodeFont = New Font(dbase_node.NodeFont, FontStyle.Regular)
                For Each group_node As TreeNode In dbase_node.Nodes
                    group_node.NodeFont = New Font(group_node.NodeFont, FontStyle.Regular)
                    For Each mat_node As TreeNode In group_node.Nodes
                        mat_node.NodeFont = New Font(mat_node.NodeFont, FontStyle.Regular)
                    Next
                Next
            Next
        End If

    End Sub

End Class
