''' <summary>
''' Builds a user profile PropertyManager page that always shows the signed-in layout. It has a
''' Credentials group with the connection's email as a label and a Sign Out button, an Account group
''' with the registration level and activation state, and a Quotas group with project and
''' configuration usage. The public wwconn field must be set before Init, since CreatePage takes the
''' page title from it and AddControls reads every value shown from it. Init creates the page with a
''' new phUserProfile handler and then adds the controls.
''' </summary>
Public Class pmUserProfilePageXX

    Dim iSwApp As SldWorks.SldWorks
    Dim userAddin As SwAddin
    Dim handler As phUserProfile
    Dim ppage As SldWorks.PropertyManagerPage2
    ''' <summary>
    ''' Never assigned in this class; whoever creates the page sets it.
    ''' </summary>
    Public wwconn As c3D_Connection


    Dim group1 As SldWorks.PropertyManagerPageGroup
    Dim group1ID As Integer = 0

    Dim lbl1 As SldWorks.PropertyManagerPageLabel
    Dim lbl1ID As Integer = 1

    ''' <summary>
    ''' Declared and added as a label, so the email shows as fixed text.
    ''' </summary>
    Dim txtEmail As SldWorks.PropertyManagerPageLabel
    Dim txtEmailID As Integer = 2

    Dim lbl2 As SldWorks.PropertyManagerPageLabel
    Dim lbl2ID As Integer = 3

    Dim txtPassword As SldWorks.PropertyManagerPageTextbox
    Dim txtPasswordID As Integer = 4

    Dim btnUpdateCredentials As SldWorks.PropertyManagerPageButton
    ''' <summary>
    ''' The button stored here is captioned "Sign Out", and the handler's callbacks identify it by
    ''' ID 5.
    ''' </summary>
    Dim btnUpdateCredentialsID As Integer = 5

    Dim lblAcctRegLevel As SldWorks.PropertyManagerPageLabel
    Dim lblAcctRegLevelID As Integer = 6

    Dim lblQuotasProjects As SldWorks.PropertyManagerPageLabel
    Dim lblQuotasProjectsID As Integer = 7

    Dim lblQuotasConfigurations As SldWorks.PropertyManagerPageLabel
    Dim lblQuotasConfigurationsID As Integer = 8

    Dim lblActivation As SldWorks.PropertyManagerPageLabel
    Dim lblActivationID As Integer = 9

    Public Sub Init(ByVal sw As SldWorks.SldWorks, ByVal addin As SwAddin)
        iSwApp = sw
        userAddin = addin

        ' The order matters: AddControls adds its group boxes to the page that CreatePage assigns
        ' to ppage.
        CreatePage()
        AddControls()
    End Sub

    Public Sub Show()
        ppage.Show()
    End Sub

    Public Sub CreatePage()
        handler = New phUserProfile
        handler.Init(iSwApp, userAddin)
        Dim pageOptions As Integer = (swPropertyManagerPageOptions_e.swPropertyManagerOptions_OkayButton Or swPropertyManagerPageOptions_e.swPropertyManagerOptions_CancelButton)
        Dim errors As Integer
        ' A null wwconn throws here, before any control exists.
        ppage = iSwApp.CreatePropertyManagerPage(wwconn.NameTag, pageOptions, handler, errors)
    End Sub

    Public Sub AddControls()
        Dim options As Integer

        Dim alignment As Integer

        options = (swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)
        ' Each group box in turn is assigned to group1, so once AddControls ends the field refers
        ' to the Quotas group.
        group1 = ppage.AddGroupBox(group1ID, "Credentials", options)
        Dim controlType As Integer = swPropertyManagerPageControlType_e.swControlType_Label
        alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
        options = (swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled)
        ' The email becomes the label's caption, read from wwconn when the page is built, so a
        ' later change to wwconn.Email does not alter it.
        txtEmail = group1.AddControl(txtEmailID, controlType, wwconn.Email, alignment, options, "")
        controlType = swPropertyManagerPageControlType_e.swControlType_Button
        alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
        options = (swAddControlOptions_e.swControlOptions_Enabled Or swAddControlOptions_e.swControlOptions_Visible)
        ' The final argument is the button's tooltip.
        btnUpdateCredentials = group1.AddControl(btnUpdateCredentialsID, controlType, "Sign Out", alignment, options, "telveTro | sign out...")

        options = (swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)
        group1 = ppage.AddGroupBox(group1ID, "Account", options)
        controlType = swPropertyManagerPageControlType_e.swControlType_Label
        alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = (swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled)
        ' The caption joins the text and wwconn.RegistrationLevel with &, which turns a numeric
        ' level into text.
        lblAcctRegLevel = group1.AddControl(lblAcctRegLevelID, controlType, "Registration Level: " & wwconn.RegistrationLevel, alignment, options, "")

        ' Both captions go to control ID 9; only the text changes with Activation.
        If wwconn.Activation Then
            lblActivation = group1.AddControl(lblActivationID, controlType, "telveTro: Active", alignment, options, "")
        Else
            lblActivation = group1.AddControl(lblActivationID, controlType, "telveTro: DISABLED", alignment, options, "")
        End If

        options = (swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)
        group1 = ppage.AddGroupBox(group1ID, "Quotas", options)
        controlType = swPropertyManagerPageControlType_e.swControlType_Label
        alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = (swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled)
        ' Each quota label shows used against allowed: with 3 used of 10 configurations, the
        ' second label reads "Configurations Used - [ 3 of 10 ]".
        lblQuotasProjects = group1.AddControl(lblQuotasProjectsID, controlType, "Projects Used - [ " & wwconn.QuotaProjectsUsed & " of " & wwconn.QuotaProjects & " ]", alignment, options, "")
        lblQuotasConfigurations = group1.AddControl(lblQuotasConfigurationsID, controlType, "Configurations Used - [ " & wwconn.QuotaConfigurationsUsed & " of " & wwconn.QuotaConfigurations & " ]", alignment, options, "")

    End Sub

End Class
