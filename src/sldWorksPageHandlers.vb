''' <summary>
''' Builds and drives a property page for viewing and editing the current project's name,
''' description and unit choice, and for showing model statistics. Init must run first: CreatePage
''' builds the page with a phProjectInfo handler, then AddControls fills the first group and creates
''' the empty second and third groups. Show copies the project values into the controls, adds
''' statistic labels to the second and third groups, and opens the page. SaveChanges reads the
''' controls back into the project object. The public unit checkboxes can be read from outside this
''' class, and each control is identified by the integer ID it was created with.
''' </summary>
Public Class pmProjectInfoPage

    Private iSwApp As SldWorks.SldWorks
    Private userAddin As SwAddin
    Private handler As phProjectInfo
    ''' <summary>
    ''' Created by CreatePage and needed by AddControls and Show, so neither can run before
    ''' CreatePage.
    ''' </summary>
    Private ppage As SldWorks.PropertyManagerPage2

    ' group and control IDs
    Private group1 As SldWorks.PropertyManagerPageGroup
    ''' <summary>
    ''' Each ID is passed to AddGroupBox or AddControl and identifies that group or control on the
    ''' page.
    ''' </summary>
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
    ''' <summary>
    ''' This ID stands apart from the 0–10 range of the other controls.
    ''' </summary>
    Private btnSaveID As Integer = 99

    ' bom group
    Private lblTotalAssys As SldWorks.PropertyManagerPageLabel
    Private lblTotalParts As SldWorks.PropertyManagerPageLabel
    Private lblAvgParts As SldWorks.PropertyManagerPageLabel
    Private lblTotalDesignVars As SldWorks.PropertyManagerPageLabel
    Private lblTotalMaterials As SldWorks.PropertyManagerPageLabel
    ''' <summary>
    ''' These two labels only ever show a "-" placeholder value.
    ''' </summary>
    Private lblnumberedparts As SldWorks.PropertyManagerPageLabel
    Private lblmeasurementcols As SldWorks.PropertyManagerPageLabel


    ''' <summary>
    ''' Both the application and the add-in are stored before CreatePage runs, because the handler
    ''' and the page are built from them.
    ''' </summary>
    Public Sub Init(ByVal sw As SldWorks.SldWorks, addin As SwAddin)
        ' initialize local variables
        iSwApp = sw
        userAddin = addin
        ' The page must exist before AddControls adds groups to it, so this order is required.
        CreatePage()
        AddControls()
    End Sub

    ''' <summary>
    ''' Refreshes the controls from the add-in's current project and then opens the page, so edits
    ''' made by SaveChanges appear the next time the page is shown.
    ''' </summary>
    Public Sub Show()
        ' update textbox values from the currently opened project's propertes
        Me.txtProjectName.Text = userAddin.wwproject.Name
        Me.txtProjectDesc.Text = userAddin.wwproject.Description

        ' Only the box matching the stored unit string is set to checked, and no box is cleared
        ' here. A value other than "m", "mm", "ft" or "in" leaves every box as it was.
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
        Dim controlType As Integer
        Dim alignment As Integer
        Dim options As Integer
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Label
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        ' The count is joined onto the caption with &, so a count of 3 gives "Total Assemblies:
        ' 3". These labels are created on each call to Show rather than in AddControls, so they
        ' show the values current when the page opens.
        Me.lblTotalAssys = Me.group2.AddControl(101, controlType, "Total Assemblies: " & userAddin.wwproject.QtyAssemblies(), alignment, options, "")

        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Label
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        Me.lblTotalParts = Me.group2.AddControl(102, controlType, "Total Parts: " & userAddin.wwproject.QtyParts(), alignment, options, "")

        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Label
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        ' The IDs are 101, 102, 104 and 103 in that order. The IDs only identify controls, and the
        ' labels are added in the order the calls appear.
        Me.lblAvgParts = Me.group2.AddControl(104, controlType, "Avg Parts / Assembly: " & userAddin.wwproject.AvgPartsPerAssembly(), alignment, options, "")


        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Label
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        ' Whatever QtyVariables(True) returns is turned into text in the same way as the counts
        ' above.
        Me.lblTotalDesignVars = Me.group2.AddControl(103, controlType, "Total Configurable Variables: " & userAddin.wwproject.QtyVariables(True), alignment, options, "")

        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Label
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        ' The Bill Of Materials group uses IDs in the 300s, separate from the 100s used in the
        ' Model Structure group.
        Me.lblnumberedparts = Me.group3.AddControl(301, controlType, "Numbered Parts: -", alignment, options, "")

        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Label
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        Me.lblmeasurementcols = Me.group3.AddControl(302, controlType, "Measurement Cols: -", alignment, options, "")

        ' finally, show ppage
        ppage.Show()

    End Sub

    ''' <summary>
    ''' Creates the event handler first, because it is passed to CreatePropertyManagerPage and
    ''' receives the page's events.
    ''' </summary>
    Public Sub CreatePage()
        ' instantiate handler
        handler = New phProjectInfo
        ' The handler gets the same application and add-in references as this page.
        handler.Init(iSwApp, userAddin)
        Dim iOptions As Integer
        iOptions = SwConst.swPropertyManagerPageOptions_e.swPropertyManagerOptions_OkayButton _
            Or SwConst.swPropertyManagerPageOptions_e.swPropertyManagerOptions_CancelButton

        Dim errors As Integer
        ' The page shows OK and Cancel buttons, which come from the combined option flags. The
        ' errors variable receives the creation status, which is not inspected here.
        ppage = iSwApp.CreatePropertyManagerPage("telveTro Project Properties", iOptions, handler, errors)

    End Sub

    ''' <summary>
    ''' Adds the three groups and the first group's controls to the page created by CreatePage. All
    ''' controls are visible and enabled, using the bitwise Or of the two option flags.
    ''' </summary>
    Public Sub AddControls()

        Dim controlType As Integer
        Dim alignment As Integer
        Dim options As Integer

        ' create groups
        group1 = ppage.AddGroupBox(group1ID, "Project Info", Options:=SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)
        ' Only group 1 gets controls here, while groups 2 and 3 stay empty until Show adds labels
        ' to them.
        group2 = ppage.AddGroupBox(group2ID, "Model Structure", Options:=SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)
        group3 = ppage.AddGroupBox(group3ID, "Bill Of Materials", Options:=SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)

        ' create label and textbox for project name
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Label
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        lbl1 = group1.AddControl(lbl1ID, controlType, "Project Name", alignment, options, "")
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Textbox
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        ' The textbox starts with the project name, and the last argument is the tooltip text.
        txtProjectName = group1.AddControl(txtProjectNameID, controlType, userAddin.wwproject.Name, alignment, options, "unique name of project")

        ' create label and textbox for project descriptor
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Label
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        lbl2 = group1.AddControl(lbl2ID, controlType, "Description", alignment, options, "")

        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Textbox
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        txtProjectDesc = group1.AddControl(txtProjectDescID, controlType, userAddin.wwproject.Description, alignment, options, "project descriptor / summary")

        ' checkboxes for project units
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Checkbox
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        ' These are four independent checkboxes, so more than one can be checked at the same time.
        chkM = group1.AddControl(chkMID, controlType, "meters (m)", alignment, options, "upload model in meters")
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Checkbox
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        chkMM = group1.AddControl(chkMMID, controlType, "millimeters (mm)", alignment, options, "upload model in millimeters")
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Checkbox
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        chkFT = group1.AddControl(chkFTID, controlType, "feet (ft)", alignment, options, "upload model in feet")
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Checkbox
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        chkIN = group1.AddControl(chkINID, controlType, "inches (in)", alignment, options, "upload model in inches")

        ' save changes button
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Button
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        ' Unlike the controls above it, the button uses indent alignment.
        btnSave = group1.AddControl(btnSaveID, controlType, "Save Changes", alignment, options, "save changes to project info")

    End Sub

    ''' <summary>
    ''' Writes the control values back to the add-in's project object. The name and description are
    ''' always overwritten, even when the text is empty.
    ''' </summary>
    Public Sub SaveChanges()
        userAddin.wwproject.Name = Me.txtProjectName.Text
        userAddin.wwproject.Description = Me.txtProjectDesc.Text
        ' The four checks run in order and each one can overwrite the last. If "mm" and "in" are
        ' both checked, the stored unit ends as "in". If no box is checked, the previous unit is
        ' kept.
        If Me.chkM.Checked = True Then userAddin.wwproject.ProjectUnits = "m"
        If Me.chkMM.Checked = True Then userAddin.wwproject.ProjectUnits = "mm"
        If Me.chkFT.Checked = True Then userAddin.wwproject.ProjectUnits = "ft"
        If Me.chkIN.Checked = True Then userAddin.wwproject.ProjectUnits = "in"
    End Sub


End Class


''' <summary>
''' Shows a read-only summary of the current project and a publish button, using a phPublishSingle
''' handler for the page's events. It follows the same order as the project info page: Init builds
''' the page and its single group, then Show refreshes the label captions from the project and opens
''' the page. The labels hold the project name and description at the time Show is called.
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

    ''' <summary>
    ''' CreatePage must run before AddControls, because AddControls adds the group to the page it
    ''' created.
    ''' </summary>
    Public Sub Init(ByVal sw As SldWorks.SldWorks, addin As SwAddin)
        ' initialize local variables
        iSwApp = sw
        userAddin = addin
        CreatePage()
        AddControls()
    End Sub

    ''' <summary>
    ''' Updates the label captions rather than textboxes, so that a project renamed after Init shows
    ''' its current name.
    ''' </summary>
    Public Sub Show()
        ' update textbox values from the currently opened project's propertes
        Me.lblProjectName.Caption = userAddin.wwproject.Name
        Me.lblProjectDesc.Caption = userAddin.wwproject.Description

        ' finally, show ppage
        ppage.Show()

    End Sub

    ''' <summary>
    ''' Builds the handler first, because CreatePropertyManagerPage takes it as the receiver of the
    ''' page's events.
    ''' </summary>
    Public Sub CreatePage()
        ' instantiate handler
        handler = New phPublishSingle
        handler.Init(iSwApp, userAddin)
        Dim iOptions As Integer
        iOptions = SwConst.swPropertyManagerPageOptions_e.swPropertyManagerOptions_OkayButton _
            Or SwConst.swPropertyManagerPageOptions_e.swPropertyManagerOptions_CancelButton

        Dim errors As Integer
        ' The errors value from page creation is not checked.
        ppage = iSwApp.CreatePropertyManagerPage("Publish Model to telveTro", iOptions, handler, errors)

    End Sub

    ''' <summary>
    ''' Creates one group holding two labels and the publish button. The label captions start as the
    ''' project values, and Show replaces them later.
    ''' </summary>
    Public Sub AddControls()

        Dim controlType As Integer
        Dim alignment As Integer
        Dim options As Integer

        ' create GROUP 1
        group1 = ppage.AddGroupBox(group1ID, "Publishing Summary", Options:=SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)

        ' create label for project name
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Label
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        ' The label caption is the project name itself, with no prefix text.
        lblProjectName = group1.AddControl(lblProjectNameID, controlType, userAddin.wwproject.Name, alignment, options, "")

        ' create label for project descriptor
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Label
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        lblProjectDesc = group1.AddControl(lblProjectDescID, controlType, userAddin.wwproject.Description, alignment, options, "")

        ' publish button
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Button
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        ' Button ID 4 is the value this page's handler would see for this button.
        btnPublish = group1.AddControl(btnPublishID, controlType, "Publish Model", alignment, options, "publish model to telveTro")

    End Sub


End Class

''' <summary>
''' Collects an email and password on a property page and passes them to the add-in's connection to
''' sign in. Init builds the page with a phLogin handler and then its controls, and Show only opens
''' the page without changing any field. Login sends the typed values to the connection. Only on
''' success does it store them through the add-in's config file and ask the add-in to reload.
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


    ''' <summary>
    ''' Sets the references before CreatePage, because the phLogin handler is initialised from them.
    ''' </summary>
    Public Sub Init(ByVal sw As SldWorks.SldWorks, addin As SwAddin)
        ' initialize local variables
        iSwApp = sw
        userAddin = addin
        CreatePage()
        AddControls()
    End Sub

    ''' <summary>
    ''' No fields are refreshed here, so the textboxes keep whatever they held the last time the
    ''' page was shown.
    ''' </summary>
    Public Sub Show()
        ' finally, show ppage
        ppage.Show()

    End Sub

    ''' <summary>
    ''' The handler is created first because it is passed into CreatePropertyManagerPage.
    ''' </summary>
    Public Sub CreatePage()
        ' instantiate handler
        handler = New phLogin
        handler.Init(iSwApp, userAddin)
        Dim iOptions As Integer
        iOptions = SwConst.swPropertyManagerPageOptions_e.swPropertyManagerOptions_OkayButton _
            Or SwConst.swPropertyManagerPageOptions_e.swPropertyManagerOptions_CancelButton

        Dim errors As Integer
        ' The page has OK and Cancel buttons from the combined flags, and the creation status in
        ' errors is not read.
        ppage = iSwApp.CreatePropertyManagerPage("telveTro Login", iOptions, handler, errors)

    End Sub

    Public Sub AddControls()

        Dim controlType As Integer
        Dim alignment As Integer
        Dim options As Integer


        ' create GROUP 1
        group1 = ppage.AddGroupBox(group1ID, "Credentials", Options:=SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or SwConst.swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)

        ' create textbox for email
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Textbox
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        ' "email" is the textbox's starting text, so it is what Login sends if the user does not
        ' replace it.
        txtEmail = group1.AddControl(txtEmailID, controlType, "email", alignment, options, "")

        ' create textbox for password
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Textbox
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        ' The starting text "psd" is likewise sent as the password if the field is left unchanged.
        txtPassword = group1.AddControl(txtPasswordID, controlType, "psd", alignment, options, "")

        ' login button
        controlType = SwConst.swPropertyManagerPageControlType_e.swControlType_Button
        alignment = SwConst.swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
        options = SwConst.swAddControlOptions_e.swControlOptions_Visible Or SwConst.swAddControlOptions_e.swControlOptions_Enabled
        btnLogin = group1.AddControl(btnLoginID, controlType, "Login", alignment, options, "login to telveTro")

    End Sub

    ''' <summary>
    ''' Reads both textboxes at the time of the call, and does nothing further if the sign-in fails.
    ''' </summary>
    Public Sub Login()

        Dim success As Boolean
        ' Uses the add-in's own connection object rather than the public wwconn field of this
        ' class.
        success = userAddin.wwconn.Login(txtEmail.Text, txtPassword.Text)

        ' Credentials are saved only after a successful login, so a failed attempt leaves the
        ' stored values as they were.
        If success = True Then
            userAddin.configfile.UpdateCredentials(txtEmail.Text, txtPassword.Text)
            ' Runs after the credentials are saved, so the reload happens with the new values
            ' already in the config file.
            Call userAddin.ReloadAfterLogin()

        End If

    End Sub

End Class
