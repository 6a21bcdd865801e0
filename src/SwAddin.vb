''' <summary>
''' The add-in that SolidWorks starts. It keeps the application, the connection to telveTro, the
''' config file, the project of the active document and the SolidWorks materials, adds the telveTro
''' menu and task pane, and runs the menu's commands.
''' </summary>
Public Class SwAddin
    Implements SwPublished.SwAddin

    Public SwApp As SldWorks.SldWorks
    Public wwconn As c3D_Connection
    Public wwproject As c3D_Project
    Public configfile As c3D_ConfigFile
    Public swmaterials As c3D_MaterialsDatabaseCollection
    ''' <summary>Each open part's model document, keyed to its event handler.</summary>
    Public openDocs As New Hashtable

    ' the pages whose handlers reach them through the add-in
    Public ProjectInfoPage As pmProjectInfoPage
    Public LoginPage As pmLoginPage
    Public UserProfilePage As pmUserProfilePage
    Public PublishSuccess As frmPublishSuccess

    Private projectdoc As SldWorks.ModelDoc2
    Private taskpane As SldWorks.TaskpaneView

    ' menu item and the method it calls; the last one is offered for assemblies only
    Private ReadOnly commands(,) As String = {{"Project Info", "ShowProjectInfo"}, {"Publish Model", "ShowPublishModel"},
        {"Reconcile Materials", "ShowReconcileMaterials"}, {"Login", "ShowLogin"}, {"Account", "ShowAccount"},
        {"User Profile", "ShowUserProfile"}, {"About", "ShowAbout"}, {"Publish Configurations", "ShowConfigurator"}}

    Public Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean Implements SwPublished.SwAddin.ConnectToSW
        SwApp = ThisSW
        SwApp.SetAddinCallbackInfo(Me, Cookie)

        configfile = New c3D_ConfigFile
        wwconn = New c3D_Connection With {.BaseURL = configfile.ServiceURL}
        wwproject = New c3D_Project
        swmaterials = New c3D_MaterialsDatabaseCollection
        swmaterials.LoadFromSW(Me)
        If configfile.Email <> "" AndAlso wwconn.Login(configfile.Email, configfile.Password) Then ReloadAfterLogin()

        For i As Integer = 0 To commands.GetUpperBound(0)
            If i < commands.GetUpperBound(0) Then SwApp.AddMenuItem2(swDocumentTypes_e.swDocPART, Cookie, commands(i, 0) & "@telveTro", commands(i, 1))
            SwApp.AddMenuItem2(swDocumentTypes_e.swDocASSEMBLY, Cookie, commands(i, 0) & "@telveTro", commands(i, 1))
        Next

        taskpane = SwApp.CreateTaskpaneView2("", "telveTro")
        Dim control As UserControl1 = taskpane.AddControl("Javelin.SWTaskPane_SwAddin", "")
        control.getSwApp(SwApp)

        For Each doc As SldWorks.ModelDoc2 In SwApp.GetDocuments()
            If doc.GetType = swDocumentTypes_e.swDocPART Then
                Dim handler As New PartEventHandler
                handler.Init(SwApp, Me, doc)
                openDocs.Add(doc, handler)
            End If
        Next
        Return True
    End Function

    Public Function DisconnectFromSW() As Boolean Implements SwPublished.SwAddin.DisconnectFromSW
        SwApp.RemoveMenu(swDocumentTypes_e.swDocPART, "telveTro")
        SwApp.RemoveMenu(swDocumentTypes_e.swDocASSEMBLY, "telveTro")
        taskpane.DeleteView()
        For Each handler As DocumentEventHandler In New ArrayList(openDocs.Values)
            handler.DetachEventHandlers()
        Next
        Return True
    End Function

    ''' <summary>Loads the project again only when the active document is not the one it came from.</summary>
    Private Sub LoadProject()
        If SwApp.ActiveDoc Is projectdoc Then Exit Sub
        projectdoc = SwApp.ActiveDoc
        wwproject = New c3D_Project
        wwproject.LoadFromSWModel(projectdoc, swmaterials)
    End Sub

    Public Sub ShowProjectInfo()
        LoadProject()
        ProjectInfoPage = New pmProjectInfoPage
        ProjectInfoPage.Init(SwApp, Me)
        ProjectInfoPage.Show()
    End Sub

    Public Sub ShowPublishModel()
        LoadProject()
        Dim page As New pmPublishSinglePage
        page.Init(SwApp, Me)
        page.Show()
    End Sub

    Public Sub ShowConfigurator()
        LoadProject()
        Dim page As New pmConfiguratorPage
        page.Init(SwApp, Me)
        page.Show()
    End Sub

    Public Sub ShowReconcileMaterials()
        Dim page As New pmReconcileMaterialsPage
        page.Init(SwApp, Me)
        page.Show()
    End Sub

    Public Sub ShowLogin()
        LoginPage = New pmLoginPage With {.wwconn = wwconn}
        LoginPage.Init(SwApp, Me)
        LoginPage.Show()
    End Sub

    Public Sub ShowAccount()
        UserProfilePage = New pmUserProfilePage With {.wwconn = wwconn}
        UserProfilePage.Init(SwApp, Me)
        UserProfilePage.Show()
    End Sub

    Public Sub ShowUserProfile()
        Dim form As New frmUserProfile(Me) With {.c3Dconn = wwconn}
        form.Show()
    End Sub

    Public Sub ShowAbout()
        Dim page As New pmAboutPage
        page.Init(SwApp, Me)
        page.Show()
    End Sub

    ''' <summary>
    ''' Publishes the project as a new model with its STL. With configurations, each design step
    ''' from the variables' minimum on becomes a submodel with its own STL, and the model returns to
    ''' its values afterwards.
    ''' </summary>
    Public Sub Publish(ByVal configurations As Boolean)
        If Not wwconn.LoggedIn Then
            SwApp.SendMsgToUser("telveTro | please login before publishing.")
            Exit Sub
        End If
        SetStatusBarText("telveTro | publishing " & wwproject.Name & "...")
        Dim rv As String = wwconn.DownloadURL("https://api.telvetro.com/SolidWorks/4_2/model/build_new_model.php?userid=" & wwconn.UserID &
            "&name=" & System.Web.HttpUtility.UrlEncode(wwproject.Name) & "&description=" & System.Web.HttpUtility.UrlEncode(wwproject.Description) &
            "&units=" & wwproject.ProjectUnits)
        wwproject.ProjectModelID = Split(Split(rv, "<div id='newmodelid'>")(1), "</div>")(0)
        Dim link As String = wwconn.UploadSTL(wwproject.ProjectModelID, wwproject.SaveModelToSTL(wwproject.ProjectModelID))

        If configurations Then
            wwproject.SetModelToMin()
            PublishDesign()
            Do Until wwproject.EndOfDesignList
                wwproject.SetModelToNext()
                PublishDesign()
            Loop
            wwproject.SetModelToDefault()
        End If
        wwconn.Update_ExistingProjects()
        SetStatusBarText("")

        PublishSuccess = New frmPublishSuccess(Me)
        PublishSuccess.LoadLink(link)
        PublishSuccess.Show()
    End Sub

    ''' <summary>The current design as a new submodel of the project, with its STL.</summary>
    Private Sub PublishDesign()
        wwproject.RootAssembly.webWORKS_modelid = Nothing
        Dim modelid As String = wwproject.RootAssembly.BuildwebWORKSAssembly(wwconn)
        wwconn.UploadSTL(modelid, wwproject.SaveModelToSTL(modelid))
    End Sub

    Public Sub Close_Publisher()
        PublishSuccess.Close()
    End Sub

    ''' <summary>
    ''' Reloads what belongs to the signed-in account: its materials into the local cache (its
    ''' projects came with the sign-in).
    ''' </summary>
    Public Sub ReloadAfterLogin()
        Dim c3dmats As New c3D_MaterialsDatabaseCollection
        c3dmats.LoadFromC3D(wwconn)
    End Sub

    Public Sub SetStatusBarText(ByVal text As String)
        SwApp.Frame().SetStatusBarText(If(text = "CLEAR", "", text))
    End Sub

    ''' <summary>Opens a link in the default browser; Mono's shell opens no addresses, so there xdg-open does.</summary>
    Public Sub OpenLink(ByVal url As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", url)
        Else
            System.Diagnostics.Process.Start(url)
        End If
    End Sub

    ''' <summary>Asks whether the telveTro value should replace the SolidWorks one.</summary>
    Public Function QueryMaterialDifference(ByVal dbasename As String, ByVal groupname As String, ByVal materialname As String,
                                            ByVal field As String, ByVal swvalue As String, ByVal c3dvalue As String) As MsgBoxResult
        Return MsgBox(dbasename & " \ " & groupname & " \ " & materialname & vbNewLine & field & vbNewLine &
                      "SolidWorks: " & swvalue & vbNewLine & "telveTro: " & c3dvalue & vbNewLine & vbNewLine &
                      "Use the telveTro value?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "telveTro")
    End Function

End Class
