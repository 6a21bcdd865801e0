''' <summary>
''' Property page for editing the open project's name, description and units, with model counts
''' shown below; edits reach the project only through SaveChanges.
''' </summary>
Public Class pmProjectInfoPage

    Private iSwApp As SldWorks.SldWorks
    Private userAddin As SwAddin
    Private handler As phProjectInfo
    Private ppage As SldWorks.PropertyManagerPage2

    ' group and control IDs
    Private group1 As SldWorks.PropertyManagerPageGroup
    Private group1ID As Integer = 0
    Private group2 As SldWorks.PropertyManagerPageGroup
    Private group2ID As Integer = 1
    Private group3 As SldWorks.PropertyManagerPageGroup
    Private group3ID As Integer = 2
    Private lbl1 As SldWorks.PropertyManagerPageLabel
    Private lbl1ID As Integer = 3
    Private txtProjectName As SldWorks.PropertyManagerPageTextbox
    Private txtProjectNameID As Integer = 4
    Private lbl2 As SldWorks.PropertyManagerPageLabel
    Private lbl2ID As Integer = 5
    Private txtProjectDesc As SldWorks.PropertyManagerPageTextbox
    Private txtProjectDescID As Integer = 6
    Public chkM As SldWorks.PropertyManagerPageCheckbox
    Private chkMID As Integer = 7
    Public chkMM As SldWorks.PropertyManagerPageCheckbox
    Private chkMMID As Integer = 8
    Public chkFT As SldWorks.PropertyManagerPageCheckbox
    Private chkFTID As Integer = 9
    Public chkIN As SldWorks.PropertyManagerPageCheckbox
    Private chkINID As Integer = 10
    Private btnSave As SldWorks.PropertyManagerPageButton
    Private btnSaveID As Integer = 99

    ' bom group
    Private lblTotalAssys As SldWorks.PropertyManagerPageLabel
    Private lblTotalParts As SldWorks.PropertyManagerPageLabel
    Private lblAvgParts As SldWorks.PropertyManagerPageLabel
    Private lblTotalDesignVars As SldWorks.PropertyManagerPageLabel
    Private lblTotalMaterials As SldWorks.PropertyManagerPageLabel
    Private lblnumberedparts As SldWorks.PropertyManagerPageLabel
    Private lblmeasurementcols As SldWorks.PropertyManagerPageLabel


    ''' <summary>
    ''' CreatePage must run before AddControls, because AddControls adds its groups to the page that
    ''' CreatePage creates.
    ''' </summary>
    Public Sub Init(ByVal sw As SldWorks.SldWorks, addin As SwAddin)
        ' initialize local variables
        iSwApp = sw
        userAddin = addin
        CreatePage()
        AddControls()
    End Sub

    Public Sub Show()
        ' update textbox values from the currently opened project's propertes
        Me.txtProjectName.Text = userAddin.wwproject.Name
        Me.txtProjectDesc.Text = userAddin.wwproject.Description

        ' This only ever sets a box to checked; units other than m, mm, ft or in leave all four
        ' boxes as they were.
        Select Case userAddin.wwproject.ProjectUnits
            Case "m"
                Me.chkM.Checked = True
            Case "mm"
                Me.chkMM.Checked = True
            Case "ft"
                Me.chkFT.Checked = True
            Case "in"
                Me.chkIN.Checked = True
        End Select


        ' model structure and bom
        Dim p1style As Integer
        Dim p1col As Integer
        Dim p1span As Integer
        p1style = SwConst.swControlType_e.swControlType_Label
        p1col = 1
        p1span = 3
        ' Counts are joined into the caption as text when the page is shown and are not updated
        ' while it stays open.
        Me.lblTotalAssys = Me.group2.AddControl(101, p1style, "Total Assemblies: " & userAddin.wwproject.QtyAssemblies(), p1col, p1span, "")

        p1style = SwConst.swControlType_e.swControlType_Label
        p1col = 1
        p1span = 3
        Me.lblTotalParts = Me.group2.AddControl(102, p1style, "Total Parts: " & userAddin.wwproject.QtyParts(), p1col, p1span, "")

        p1style = SwConst.swControlType_e.swControlType_Label
        p1col = 1
        p1span = 3
        Me.lblAvgParts = Me.group2.AddControl(104, p1style, "Avg Parts / Assembly: " & userAddin.wwproject.AvgPartsPerAssembly(), p1col, p1span, "")


        p1style = SwConst.swControlType_e.swControlType_Label
        p1col = 1
        p1span = 3
        Me.lblTotalDesignVars = Me.group2.AddControl(103, p1style, "Total Configurable Variables: " & userAddin.wwproject.QtyVariables(True), p1col, p1span, "")

        p1style = SwConst.swControlType_e.swControlType_Label
        p1col = 1
        p1span = 3
        Me.lblnumberedparts = Me.group3.AddControl(301, p1style, "Numbered Parts: -", p1col, p1span, "")

        p1style = SwConst.swControlType_e.swControlType_Label
        p1col = 1
        p1span = 3
        Me.lblmeasurementcols = Me.group3.AddControl(302, p1style, "Measurement Cols: -", p1col, p1span, "")

        ' finally, show ppage
        ppage.Show()

    End Sub

    ''' <summary>
    ''' The handler is set up before the page is created because the page is given that handler to
    ''' receive its events.
    ''' </summary>
    Public Sub CreatePage()
        ' instantiate handler
        handler = New phProjectInfo
        handler.Init(iSwApp, userAddin)
        Dim iOptions As Integer
        ' Combining both flags gives the page both an OK and a Cancel button.
        iOptions = SwConst.swPropertyManagerPageOptions_e.swPropertyManagerOptions_OkayButton _
            Or SwConst.swPropertyManagerPageOptions_e.swPropertyManagerOptions_CancelButton

        Dim errors As Integer
        ' Any failure code is written into errors, which is not read here, so the page may be
        ' Nothing after this call.
        ppage = iSwApp.CreatePropertyManagerPage("telveTro Project Properties", iOptions, handler, errors)

    End Sub

    Public Sub AddControls()

        Dim p1style As Integer
        Dim p1col As Integer
        Dim p1span As Integer

        ' create groups
        group1 = ppage.AddGroupBox(group1ID, "Project Info", Options:=SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)
        group2 = ppage.AddGroupBox(group2ID, "Model Structure", Options:=SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)
        group3 = ppage.AddGroupBox(group3ID, "Bill Of Materials", Options:=SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)

        ' create label and textbox for project name
        p1style = SwConst.swControlType_e.swControlType_Label
        ' p1col is the alignment argument, and p1span 3 combines the visible (1) and enabled (2)
        ' control options.
        p1col = 1
        p1span = 3
        lbl1 = group1.AddControl(lbl1ID, p1style, "Project Name", p1col, p1span, "")
        p1style = SwConst.swControlType_e.swControlType_Textbox
        p1col = 1
        p1span = 3
        ' The initial text comes from the project as it is while the page is built; Show refreshes
        ' it later.
        txtProjectName = group1.AddControl(txtProjectNameID, p1style, userAddin.wwproject.Name, p1col, p1span, "unique name of project")

        ' create label and textbox for project descriptor
        p1style = SwConst.swControlType_e.swControlType_Label
        p1col = 1
        p1span = 3
        lbl2 = group1.AddControl(lbl2ID, p1style, "Description", p1col, p1span, "")

        p1style = SwConst.swControlType_e.swControlType_Textbox
        p1col = 1
        p1span = 3
        txtProjectDesc = group1.AddControl(txtProjectDescID, p1style, userAddin.wwproject.Description, p1col, p1span, "project descriptor / summary")

        ' checkboxes for project units
        p1style = SwConst.swControlType_e.swControlType_Checkbox
        p1col = 1
        p1span = 3
        chkM = group1.AddControl(chkMID, p1style, "meters (m)", p1col, p1span, "upload model in meters")
        p1style = SwConst.swControlType_e.swControlType_Checkbox
        p1col = 1
        p1span = 3
        chkMM = group1.AddControl(chkMMID, p1style, "millimeters (mm)", p1col, p1span, "upload model in millimeters")
        p1style = SwConst.swControlType_e.swControlType_Checkbox
        p1col = 1
        p1span = 3
        chkFT = group1.AddControl(chkFTID, p1style, "feet (ft)", p1col, p1span, "upload model in feet")
        p1style = SwConst.swControlType_e.swControlType_Checkbox
        p1col = 1
        p1span = 3
        chkIN = group1.AddControl(chkINID, p1style, "inches (in)", p1col, p1span, "upload model in inches")

        ' save changes button
        p1style = SwConst.swControlType_e.swControlType_Button
        ' An alignment of 2 indents the button instead of placing it against the left edge.
        p1col = 2
        p1span = 3
        btnSave = group1.AddControl(btnSaveID, p1style, "Save Changes", p1col, p1span, "save changes to project info")

    End Sub

    ''' <summary>
    ''' Copies the page's values into the project. The boxes are checked in the order m, mm, ft, in,
    ''' so if several are checked the last one wins ("in" over "m"). If none is checked,
    ''' ProjectUnits keeps its old value.
    ''' </summary>
    Public Sub SaveChanges()
        userAddin.wwproject.Name = Me.txtProjectName.Text
        userAddin.wwproject.Description = Me.txtProjectDesc.Text
        If Me.chkM.Checked = True Then userAddin.wwproject.ProjectUnits = "m"
        If Me.chkMM.Checked = True Then userAddin.wwproject.ProjectUnits = "mm"
        If Me.chkFT.Checked = True Then userAddin.wwproject.ProjectUnits = "ft"
        If Me.chkIN.Checked = True Then userAddin.wwproject.ProjectUnits = "in"
    End Sub


End Class


''' <summary>
''' Property page that shows which project will be published, with a button to publish it.
''' </summary>
Public Class pmPublishSinglePage

    Private iSwApp As SldWorks.SldWorks
    Private userAddin As SwAddin
    Private handler As phPublishSingle
    Private ppage As SldWorks.PropertyManagerPage2

    ' group and control IDs
    Private group1 As SldWorks.PropertyManagerPageGroup
    Private group1ID As Integer = 0
    Private lblProjectName As SldWorks.PropertyManagerPageLabel
    Private lblProjectNameID As Integer = 1
    Private lblProjectDesc As SldWorks.PropertyManagerPageLabel
    Private lblProjectDescID As Integer = 2
    Private btnPublish As SldWorks.PropertyManagerPageButton
    Private btnPublishID As Integer = 4

    Public Sub Init(ByVal sw As SldWorks.SldWorks, addin As SwAddin)
        ' initialize local variables
        iSwApp = sw
        userAddin = addin
        CreatePage()
        AddControls()
    End Sub

    Public Sub Show()
        ' update textbox values from the currently opened project's propertes
        Me.lblProjectName.Caption = userAddin.wwproject.Name
        Me.lblProjectDesc.Caption = userAddin.wwproject.Description

        ' finally, show ppage
        ppage.Show()

    End Sub

    Public Sub CreatePage()
        ' instantiate handler
        handler = New phPublishSingle
        handler.Init(iSwApp, userAddin)
        Dim iOptions As Integer
        iOptions = SwConst.swPropertyManagerPageOptions_e.swPropertyManagerOptions_OkayButton _
            Or SwConst.swPropertyManagerPageOptions_e.swPropertyManagerOptions_CancelButton

        Dim errors As Integer
        ppage = iSwApp.CreatePropertyManagerPage("Publish Model to telveTro", iOptions, handler, errors)

    End Sub

    Public Sub AddControls()

        Dim p1style As Integer
        Dim p1col As Integer
        Dim p1span As Integer

        ' create GROUP 1
        group1 = ppage.AddGroupBox(group1ID, "Publishing Summary", Options:=SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)

        ' create label for project name
        p1style = SwConst.swControlType_e.swControlType_Label
        p1col = 1
        p1span = 3
        ' The caption is the project name when the page is built; an empty name gives an empty
        ' label until Show resets it.
        lblProjectName = group1.AddControl(lblProjectNameID, p1style, userAddin.wwproject.Name, p1col, p1span, "")

        ' create label for project descriptor
        p1style = SwConst.swControlType_e.swControlType_Label
        p1col = 1
        p1span = 3
        lblProjectDesc = group1.AddControl(lblProjectDescID, p1style, userAddin.wwproject.Description, p1col, p1span, "")

        ' publish button
        p1style = SwConst.swControlType_e.swControlType_Button
        p1col = 2
        p1span = 3
        btnPublish = group1.AddControl(btnPublishID, p1style, "Publish Model", p1col, p1span, "publish model to telveTro")

    End Sub


End Class

''' <summary>
''' Property page for signing in; credentials are written to the config file only after a sign-in
''' succeeds.
''' </summary>
Public Class pmLoginPage

    Private iSwApp As SldWorks.SldWorks
    Private userAddin As SwAddin
    Private handler As phLogin
    Private ppage As SldWorks.PropertyManagerPage2

    Public wwconn As c3D_Connection

    ' group and control IDs
    Private group1 As SldWorks.PropertyManagerPageGroup
    Private group1ID As Integer = 0
    Private lbl1 As SldWorks.PropertyManagerPageLabel
    Private lbl1ID As Integer = 1
    Private txtEmail As SldWorks.PropertyManagerPageTextbox
    Private txtEmailID As Integer = 2
    Private lbl2 As SldWorks.PropertyManagerPageLabel
    Private lbl2ID As Integer = 4
    Private txtPassword As SldWorks.PropertyManagerPageTextbox
    Private txtPasswordID As Integer = 5
    Private btnLogin As SldWorks.PropertyManagerPageButton
    Private btnLoginID As Integer = 4


    Public Sub Init(ByVal sw As SldWorks.SldWorks, addin As SwAddin)
        ' initialize local variables
        iSwApp = sw
        userAddin = addin
        CreatePage()
        AddControls()
    End Sub

    ''' <summary>
    ''' Unlike the other pages, nothing is refreshed here, so the boxes keep whatever the user last
    ''' typed.
    ''' </summary>
    Public Sub Show()
        ' finally, show ppage
        ppage.Show()

    End Sub

    Public Sub CreatePage()
        ' instantiate handler
        handler = New phLogin
        handler.Init(iSwApp, userAddin)
        Dim iOptions As Integer
        iOptions = SwConst.swPropertyManagerPageOptions_e.swPropertyManagerOptions_OkayButton _
            Or SwConst.swPropertyManagerPageOptions_e.swPropertyManagerOptions_CancelButton

        Dim errors As Integer
        ppage = iSwApp.CreatePropertyManagerPage("telveTro Login", iOptions, handler, errors)

    End Sub

    Public Sub AddControls()

        Dim p1style As Integer
        Dim p1col As Integer
        Dim p1span As Integer


        ' create GROUP 1
        group1 = ppage.AddGroupBox(group1ID, "Credentials", Options:=SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)

        ' create textbox for email
        p1style = SwConst.swControlType_e.swControlType_Textbox
        p1col = 2
        p1span = 3
        ' "email" and "psd" are just the starting text of the boxes; Login sends whatever the
        ' boxes hold.
        txtEmail = group1.AddControl(txtEmailID, p1style, "email", p1col, p1span, "")

        ' create textbox for password
        p1style = SwConst.swControlType_e.swControlType_Textbox
        p1col = 2
        p1span = 3
        txtPassword = group1.AddControl(txtPasswordID, p1style, "psd", p1col, p1span, "")

        ' login button
        p1style = SwConst.swControlType_e.swControlType_Button
        p1col = 2
        p1span = 3
        btnLogin = group1.AddControl(btnLoginID, p1style, "Login", p1col, p1span, "login to telveTro")

    End Sub

    ''' <summary>
    ''' Signs in through the add-in's connection, not through this page's wwconn field. A failed
    ''' sign-in changes nothing.
    ''' </summary>
    Public Sub Login()

        Dim success As Boolean
        success = userAddin.wwconn.Login(txtEmail.Text, txtPassword.Text)

        If success = True Then
            ' Credentials are saved before the reload so that ReloadAfterLogin runs with the
            ' config file already updated.
            userAddin.configfile.UpdateCredentials(txtEmail.Text, txtPassword.Text)
            Call userAddin.ReloadAfterLogin()

        End If

    End Sub

End Class
