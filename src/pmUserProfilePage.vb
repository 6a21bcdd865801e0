''' <summary>
''' Builds a user profile PropertyManager page whose controls depend on whether the add-in's
''' connection reports a login. When signed in, it shows the account email with a Sign Out button,
''' the registration level and activation state, and the project and configuration quotas. When
''' signed out, it shows email and password textboxes with a Login button. The public wwconn field
''' must be set before Init, because CreatePage takes the page title from it; Init then creates the
''' page and adds the controls, in that order. Login sends the typed credentials to wwconn and saves
''' them only when the login succeeds.
''' </summary>
Public Class pmUserProfilePage

    Dim iSwApp As SldWorks.SldWorks
    Dim userAddin As SwAddin
    Dim handler As phUserProfile
    Dim ppage As SldWorks.PropertyManagerPage2
    ''' <summary>
    ''' Read for the title, the email, the account labels and Login; nothing in this class assigns
    ''' it.
    ''' </summary>
    Public wwconn As c3D_Connection


    Dim group1 As SldWorks.PropertyManagerPageGroup
    Dim group1ID As Integer = 0

    Dim lbl1 As SldWorks.PropertyManagerPageLabel
    Dim lbl1ID As Integer = 1

    ''' <summary>
    ''' Control IDs are distinct integers across the page: 1, 2 and 5 to 9 for the signed-in layout,
    ''' and 20 to 22 for the signed-out one.
    ''' </summary>
    Dim lblEmail As SldWorks.PropertyManagerPageLabel
    Dim lblEmailID As Integer = 2

    Dim btnSignout As SldWorks.PropertyManagerPageButton
    Dim btnSignoutID As Integer = 5

    Dim lblAcctRegLevel As SldWorks.PropertyManagerPageLabel
    Dim lblAcctRegLevelID As Integer = 6

    Dim lblQuotasProjects As SldWorks.PropertyManagerPageLabel
    Dim lblQuotasProjectsID As Integer = 7

    Dim lblQuotasConfigurations As SldWorks.PropertyManagerPageLabel
    Dim lblQuotasConfigurationsID As Integer = 8

    Dim lblActivation As SldWorks.PropertyManagerPageLabel
    Dim lblActivationID As Integer = 9

    Dim txtEmail As SldWorks.PropertyManagerPageTextbox
    Dim txtEmailID As Integer = 20

    Dim txtPassword As SldWorks.PropertyManagerPageTextbox
    Dim txtPasswordID As Integer = 21

    Dim btnLogin As SldWorks.PropertyManagerPageButton
    Dim btnLoginID As Integer = 22

    Public Sub Init(ByVal sw As SldWorks.SldWorks, ByVal addin As SwAddin)
        iSwApp = sw
        userAddin = addin

        CreatePage()
        AddControls()
    End Sub

    Public Sub Show()
        ppage.Show()
    End Sub

    Public Sub CreatePage()
        handler = New phUserProfile
        ' The handler receives the application and the add-in but no reference to this page.
        handler.Init(iSwApp, userAddin)
        Dim pageOptions As Integer = (swPropertyManagerPageOptions_e.swPropertyManagerOptions_OkayButton Or swPropertyManagerPageOptions_e.swPropertyManagerOptions_CancelButton)
        Dim errors As Integer
        ' The title is wwconn.NameTag, so a null wwconn throws here before any control is added.
        ppage = iSwApp.CreatePropertyManagerPage(wwconn.NameTag, pageOptions, handler, errors)
    End Sub

    Public Sub AddControls()
        Dim options As Integer

        Dim alignment As Integer


        ' The branch tests the add-in's wwconn, while the labels below read this page's own wwconn
        ' field instead.
        If userAddin.wwconn.LoggedIn Then


            options = (swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)
            ' Each of the three group boxes is assigned to group1 in turn, so after this branch
            ' group1 refers to the Quotas group.
            group1 = ppage.AddGroupBox(group1ID, "Credentials", options)
            Dim controlType As Integer = swPropertyManagerPageControlType_e.swControlType_Label
            alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
            options = (swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled)
            ' A label, so the email shows as read-only text.
            lblEmail = group1.AddControl(lblEmailID, controlType, wwconn.Email, alignment, options, "")
            controlType = swPropertyManagerPageControlType_e.swControlType_Button
            alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
            options = (swAddControlOptions_e.swControlOptions_Enabled Or swAddControlOptions_e.swControlOptions_Visible)
            btnSignout = group1.AddControl(btnSignoutID, controlType, "Sign Out", alignment, options, "telveTro | sign out...")

            options = (swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)
            group1 = ppage.AddGroupBox(group1ID, "Account", options)
            controlType = swPropertyManagerPageControlType_e.swControlType_Label
            alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
            options = (swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled)
            ' Uses the Account group's left-edge alignment; the activation label below reuses the
            ' same control type, alignment and options.
            lblAcctRegLevel = group1.AddControl(lblAcctRegLevelID, controlType, "Registration Level: " & wwconn.RegistrationLevel, alignment, options, "")

            ' Activation picks one of two fixed captions for the same control ID, 9.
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
            ' Shows used against allowed counts: with 2 used of 5, the caption reads "Projects
            ' Used - [ 2 of 5 ]".
            lblQuotasProjects = group1.AddControl(lblQuotasProjectsID, controlType, "Projects Used - [ " & wwconn.QuotaProjectsUsed & " of " & wwconn.QuotaProjects & " ]", alignment, options, "")
            lblQuotasConfigurations = group1.AddControl(lblQuotasConfigurationsID, controlType, "Configurations Used - [ " & wwconn.QuotaConfigurationsUsed & " of " & wwconn.QuotaConfigurations & " ]", alignment, options, "")


        Else
            options = (swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded)
            group1 = ppage.AddGroupBox(group1ID, "Credentials", options)
            ' Textboxes, so email and password can be typed here.
            Dim controlType As Integer = swPropertyManagerPageControlType_e.swControlType_Textbox
            alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
            options = (swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled)
            ' Login reads back the Text of this textbox and the password one, so they exist only
            ' when the page was built signed out.
            txtEmail = group1.AddControl(txtEmailID, controlType, "email", alignment, options, "")
            controlType = swPropertyManagerPageControlType_e.swControlType_Textbox
            alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
            options = (swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled)
            txtPassword = group1.AddControl(txtPasswordID, controlType, "psd", alignment, options, "")
            controlType = swPropertyManagerPageControlType_e.swControlType_Button
            alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
            options = (swAddControlOptions_e.swControlOptions_Enabled Or swAddControlOptions_e.swControlOptions_Visible)
            ' The last argument is the button's tooltip.
            btnLogin = group1.AddControl(btnLoginID, controlType, "Login", alignment, options, "login to telveTro")

        End If

    End Sub

    Public Sub Login()

        ' txtEmail and txtPassword are assigned only in the signed-out branch of AddControls, so
        ' Login needs a page that was built while logged out.
        Dim retval As Boolean = wwconn.Login(txtEmail.Text, txtPassword.Text)
        If retval = True Then
            ' Credentials go to the add-in's config file only after wwconn.Login returns True; a
            ' failed login leaves the stored values unchanged.
            userAddin.configfile.UpdateCredentials(txtEmail.Text, txtPassword.Text)
        End If

    End Sub

End Class
