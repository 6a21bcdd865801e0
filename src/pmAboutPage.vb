''' <summary>
''' Builds a PropertyManager page with OK and Cancel buttons that shows one expanded "Version" group
''' holding two text labels and a "Check for Update" button. Init must run before Show. It stores
''' the application and the add-in, creates the page with a new phAbout handler that receives this
''' page, and then adds the controls. The labels and the button are public fields, and each control
''' carries its own integer ID.
''' </summary>
Public Class pmAboutPage

    Dim iSwApp As SldWorks.SldWorks
    Dim userAddin As SwAddin
    Dim handler As phAbout
    Dim ppage As SldWorks.PropertyManagerPage2
    Dim group1 As SldWorks.PropertyManagerPageGroup
    Dim group1ID As Integer = 0

    Public lblTitle As SldWorks.PropertyManagerPageLabel
    Dim lblTitleID As Integer = 1

    Public lblVersion As SldWorks.PropertyManagerPageLabel
    Dim lblVersionID As Integer = 2

    Public btnUpdates As SldWorks.PropertyManagerPageButton
    Dim btnUpdatesID As Integer = 3

    Public Sub Init(ByVal sw As SldWorks.SldWorks, ByVal addin As SwAddin)
        iSwApp = sw
        userAddin = addin

        ' CreatePage must come first, because AddControls adds its group box to the page that
        ' CreatePage assigns.
        CreatePage()
        AddControls()
    End Sub

    Public Sub Show()
        ppage.Show()
    End Sub

    Public Sub CreatePage()
        handler = New phAbout
        ' The handler is set up before the page exists, because the page is created with it as the
        ' object that receives the page's events.
        handler.Init(iSwApp, userAddin, Me)
        Dim pageOptions As Integer = (swPropertyManagerPageOptions_e.swPropertyManagerOptions_OkayButton Or swPropertyManagerPageOptions_e.swPropertyManagerOptions_CancelButton)
        Dim errors As Integer
        ppage = iSwApp.CreatePropertyManagerPage("About telveTro v3.0.2", pageOptions, handler, errors)
    End Sub

    Public Sub AddControls()
        Dim options As Integer

        Dim alignment As Integer

        options = (swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)
        group1 = ppage.AddGroupBox(group1ID, "Version", options)
        Dim controlType As Integer = swPropertyManagerPageControlType_e.swControlType_Label
        alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = (swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled)
        ' All three controls go into group1 with left-edge alignment, are visible and enabled, and
        ' have an empty tooltip.
        lblTitle = group1.AddControl(lblTitleID, controlType, "telveTro for SolidWORKS v3.0.2", alignment, options, "")
        controlType = swPropertyManagerPageControlType_e.swControlType_Label
        alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = (swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled)
        lblVersion = group1.AddControl(lblVersionID, controlType, "version 3.0.2", alignment, options, "")
        controlType = swPropertyManagerPageControlType_e.swControlType_Button
        alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = (swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled)
        btnUpdates = group1.AddControl(btnUpdatesID, controlType, "Check for Update", alignment, options, "")
    End Sub

End Class
