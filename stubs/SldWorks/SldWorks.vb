' Stand-in for the CAD system's application and main window, not a CAD system. It opens the
' stand-in's model files, lists the .sldmat files of a materials folder, and shows a main window
' (the Frame) with the add-in's menu for the active document's type, a status bar, a task pane
' and the active document's features. Closing the main window closes the documents.

Namespace SldWorks

    Public Class SldWorks
        ''' <summary>The folder whose .sldmat files are the material databases.</summary>
        Public MaterialsFolder As String = ""
        ''' <summary>Messages to the user are kept here; when quiet, no message box is shown.</summary>
        Public ReadOnly Messages As New List(Of String)
        Public QuietMessages As Boolean
        Friend ReadOnly Documents As New List(Of ModelDoc2)
        Friend ReadOnly Menus As New List(Of String())
        Friend ReadOnly Panes As New List(Of TaskpaneView)
        Friend Callbacks As Object
        Private tactive As ModelDoc2
        Private tframe As Frame

        Public Function OpenDoc(ByVal FileName As String) As ModelDoc2
            Dim doc As ModelDoc2 = ModelDoc2.Load(IO.Path.GetFullPath(FileName))
            Documents.Add(doc)
            ActivateDoc(doc)
            Return doc
        End Function

        Public Sub ActivateDoc(ByVal Doc As ModelDoc2)
            tactive = Doc
            Redraw()
        End Sub

        ''' <summary>Closes the document; a part tells its handlers first.</summary>
        Public Sub CloseDoc(ByVal Doc As ModelDoc2)
            If TypeOf Doc Is PartDoc Then CType(Doc, PartDoc).Destroy()
            Documents.Remove(Doc)
            ActivateDoc(If(Documents.Count > 0, Documents(Documents.Count - 1), Nothing))
        End Sub

        Public ReadOnly Property ActiveDoc As ModelDoc2
            Get
                Return tactive
            End Get
        End Property

        Public Function GetDocuments() As Object
            Return Documents.ToArray()
        End Function

        ''' <summary>Paths written the way the CAD system writes them, with a backslash.</summary>
        Public Function GetMaterialDatabases() As String()
            If Not IO.Directory.Exists(MaterialsFolder) Then Return Nothing
            Dim files As String() = IO.Directory.GetFiles(MaterialsFolder, "*.sldmat")
            Array.Sort(files)
            Return files.Select(Function(f) IO.Path.GetFullPath(MaterialsFolder).TrimEnd("/"c) & "\" & IO.Path.GetFileName(f)).ToArray()
        End Function

        Public Function SetAddinCallbackInfo(ByVal AddinCallbacks As Object, ByVal Cookie As Integer) As Boolean
            Callbacks = AddinCallbacks
            Return True
        End Function

        ''' <summary>MenuItem is "Item@Menu"; the callback is a method of the add-in.</summary>
        Public Function AddMenuItem2(ByVal DocumentType As Integer, ByVal Cookie As Integer, ByVal MenuItem As String, ByVal CallbackFunction As String) As Boolean
            Menus.Add({CStr(DocumentType), MenuItem, CallbackFunction})
            Redraw()
            Return True
        End Function

        ''' <summary>Removes every item of the named menu for that document type.</summary>
        Public Function RemoveMenu(ByVal DocumentType As Integer, ByVal Menu As String) As Boolean
            Dim count As Integer = Menus.RemoveAll(Function(m) m(0) = CStr(DocumentType) AndAlso m(1).EndsWith("@" & Menu))
            Redraw()
            Return count > 0
        End Function

        ''' <summary>The menu items ("Item@Menu") offered for a document type.</summary>
        Public Function MenuItems(ByVal DocumentType As Integer) As String()
            Return Menus.Where(Function(m) m(0) = CStr(DocumentType)).Select(Function(m) m(1)).ToArray()
        End Function

        ''' <summary>Runs a menu item of the active document's type, as a click on it does.</summary>
        Public Sub RunMenuItem(ByVal MenuItem As String)
            Dim found = Menus.First(Function(m) m(0) = CStr(tactive.GetType()) AndAlso m(1) = MenuItem)
            CallByName(Callbacks, found(2), CallType.Method)
        End Sub

        Public Function CreateTaskpaneView2(ByVal Bitmap As String, ByVal ToolTip As String) As TaskpaneView
            Dim pane As New TaskpaneView(Me, ToolTip)
            Panes.Add(pane)
            Redraw()
            Return pane
        End Function

        ''' <summary>The controls shown in the task panes.</summary>
        Public Function TaskpaneControls() As Object()
            Return Panes.Where(Function(p) p.Content IsNot Nothing).Select(Function(p) p.Content).ToArray()
        End Function

        Friend Sub Redraw()
            If tframe IsNot Nothing AndAlso Not tframe.IsDisposed Then tframe.Refresh()
        End Sub

        Public Function Frame() As Frame
            If tframe Is Nothing Then tframe = New Frame(Me)
            Return tframe
        End Function

        Public Sub SendMsgToUser(ByVal Message As String)
            Messages.Add(Message)
            If Not QuietMessages Then MessageBox.Show(Message, "SolidWorks stand-in")
        End Sub

        Public Function CreatePropertyManagerPage(ByVal Title As String, ByVal Options As Integer, ByVal Handler As SwPublished.PropertyManagerPage2Handler, ByRef Errors As Integer) As PropertyManagerPage2
            Errors = 0
            Return New PropertyManagerPage2(Me, Title, Options, Handler)
        End Function

        ''' <summary>The page shown last, while it is open.</summary>
        Public Property ActivePage As PropertyManagerPage2
    End Class

    Public Class TaskpaneView
        Private ReadOnly app As SldWorks
        Friend ReadOnly Title As String
        Friend Content As Object

        Friend Sub New(ByVal owner As SldWorks, ByVal toolTip As String)
            app = owner
            Title = toolTip
        End Sub

        ''' <summary>Creates the control by its ProgId and shows it in the pane.</summary>
        Public Function AddControl(ByVal ID As String, ByVal LicenseKey As String) As Object
            Content = CreateObject(ID)
            app.Redraw()
            Return Content
        End Function

        Public Function DeleteView() As Boolean
            app.Panes.Remove(Me)
            app.Redraw()
            Return True
        End Function
    End Class

    ''' <summary>The main window.</summary>
    Public Class Frame
        Inherits Form
        Private ReadOnly app As SldWorks
        Private ReadOnly menus As New MenuStrip
        Private ReadOnly status As New ToolStripStatusLabel
        Private ReadOnly pane As New FlowLayoutPanel With {.Dock = DockStyle.Right, .Width = 300, .FlowDirection = FlowDirection.TopDown, .BorderStyle = BorderStyle.FixedSingle}
        Private ReadOnly tree As New ListBox With {.Dock = DockStyle.Fill}

        Friend Sub New(ByVal owner As SldWorks)
            app = owner
            Text = "SolidWorks stand-in"
            Size = New Size(1200, 640)
            Dim bar As New StatusStrip
            bar.Items.Add(status)
            Controls.Add(tree)
            Controls.Add(pane)
            Controls.Add(menus)
            Controls.Add(bar)
            MainMenuStrip = menus
            AddHandler tree.SelectedIndexChanged, Sub()
                                                      If TypeOf tree.SelectedItem Is Feature Then app.ActiveDoc.SelectionManager.SelectOnly(tree.SelectedItem)
                                                  End Sub
            Refresh()
        End Sub

        Public Sub SetStatusBarText(ByVal Text As String)
            status.Text = Text
        End Sub

        ''' <summary>Rebuilds the menus, the task pane and the feature list.</summary>
        Public Overrides Sub Refresh()
            menus.Items.Clear()
            Dim file As New ToolStripMenuItem("File")
            file.DropDownItems.Add("Close", Nothing, Sub() If app.ActiveDoc IsNot Nothing Then app.CloseDoc(app.ActiveDoc))
            menus.Items.Add(file)
            Dim window As New ToolStripMenuItem("Window")
            For Each doc As ModelDoc2 In app.Documents
                Dim shown As ModelDoc2 = doc
                window.DropDownItems.Add(doc.GetTitle(), Nothing, Sub() app.ActivateDoc(shown))
            Next
            menus.Items.Add(window)
            If app.ActiveDoc IsNot Nothing Then
                For Each item As String In app.MenuItems(app.ActiveDoc.GetType())
                    Dim parts As String() = item.Split("@"c)
                    Dim top = menus.Items.OfType(Of ToolStripMenuItem).FirstOrDefault(Function(m) m.Text = parts(1))
                    If top Is Nothing Then
                        top = New ToolStripMenuItem(parts(1))
                        menus.Items.Add(top)
                    End If
                    Dim name As String = item
                    top.DropDownItems.Add(parts(0), Nothing, Sub() app.RunMenuItem(name))
                Next
            End If
            pane.Controls.Clear()
            For Each view As TaskpaneView In app.Panes
                pane.Controls.Add(New Label With {.Text = view.Title, .AutoSize = True})
                If TypeOf view.Content Is Control Then
                    pane.Width = Math.Max(pane.Width, CType(view.Content, Control).Width + 10)
                    pane.Controls.Add(CType(view.Content, Control))
                End If
            Next
            tree.Items.Clear()
            If app.ActiveDoc IsNot Nothing Then
                Text = "SolidWorks stand-in - " & app.ActiveDoc.GetTitle()
                tree.Items.AddRange(app.ActiveDoc.Equations.Items.ToArray())
                tree.Items.AddRange(app.ActiveDoc.Features.ToArray())
            End If
            MyBase.Refresh()
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            For Each doc As ModelDoc2 In app.Documents.ToArray()
                app.CloseDoc(doc)
            Next
            MyBase.OnFormClosed(e)
        End Sub
    End Class

End Namespace
