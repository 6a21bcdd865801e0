' Builds and shows the publishing PropertyManager page for the add-in's project. Init has to run
' first: CreatePage makes the page with a phConfigurator handler that is handed this page, and
' AddControls then fills that page, so each step depends on the one before. Group 2 keeps one row
' per design variable across parallel arrays, where index i of every control array, every ID array
' and tdesignvars belongs to the same variable. LoadConfigurableSettings walks those arrays by the
' same index to copy the edited text boxes back into the variables.
Imports SldWorks
Imports SwConst

''' <summary>
''' Builds the "Publish to telveTro" page: a project info group, then one row of controls per design
''' variable, or a warning label when there are none.
''' </summary>
Public Class pmConfiguratorPage

    Private iSwApp As SldWorks.SldWorks
    Private userAddin As SwAddin
    ''' <summary>
    ''' Created in CreatePage, which passes it this page instance and registers it as the page's
    ''' event handler.
    ''' </summary>
    Private handler As phConfigurator

    Private ppage As SldWorks.PropertyManagerPage2

    ''' <summary>
    ''' Holds the design variable shown in each row and is filled in AddControls; row i of every
    ''' control array below refers to tdesignvars(i).
    ''' </summary>
    Public tdesignvars() As c3D_DesignVariable

#Region "Group1 Property Manager Controls"

    Private group1 As PropertyManagerPageGroup

    ''' <summary>
    ''' Fixed IDs 0 to 5 cover both groups and their single controls, row controls use blocks from
    ''' 200 upward, and the warning label uses 999.
    ''' </summary>
    Private group1ID As Integer = 0

    Public lblProjectName As PropertyManagerPageLabel
    Private lblProjectNameID As Integer = 1

    Public lblProjectDesc As PropertyManagerPageLabel
    Private lblProjectDescID As Integer = 2

    Public btnCheckName As PropertyManagerPageButton
    Private btnCheckNameID As Integer = 3

    Public btnPublish As PropertyManagerPageButton
    ''' <summary>
    ''' Although it is declared with the group 1 IDs, the Publish button is added to group 2 in
    ''' AddControls.
    ''' </summary>
    Private btnPublishID As Integer = 4

#End Region

#Region "Group2 Property Manager Controls"

    Public group2 As PropertyManagerPageGroup
    Private group2ID As Integer = 5

    'Property Names
    Public lblPropName() As PropertyManagerPageLabel
    ''' <summary>
    ''' Each ID array stays Nothing until the first design variable is seen; AddControls tests
    ''' lblPropNameID for Nothing to tell the first row from later ones.
    ''' </summary>
    Private lblPropNameID() As Integer

    'Property Current Values
    Public lblPropCurVal() As PropertyManagerPageLabel
    Private lblPropCurValID() As Integer

    'Property Min Values
    Public txtPropMin() As PropertyManagerPageTextbox
    Private txtPropMinID() As Integer

    'Property Max Values
    Public txtPropMax() As PropertyManagerPageTextbox
    Private txtPropMaxID() As Integer

    'Property Step Values
    Public txtPropStep() As PropertyManagerPageTextbox
    Private txtPropStepID() As Integer

    'Property qty Designs
    Public lblQtyDesigns() As PropertyManagerPageLabel
    Private lblQtyDesignsID() As Integer

    Public lblCurvalLabel() As PropertyManagerPageLabel
    Private lblCurvalLabelID() As Integer

    Public lblMinvalLabel() As PropertyManagerPageLabel
    Private lblMinvalLabelID() As Integer

    Public lblMaxvalLabel() As PropertyManagerPageLabel
    Private lblMaxvalLabelID() As Integer

    Public lblStepSizeLabel() As PropertyManagerPageLabel
    Private lblStepSizeLabelID() As Integer

    Public lblError As PropertyManagerPageLabel

#End Region

    Public Sub New()

    End Sub

    ''' <summary>
    ''' CreatePage must come before AddControls, since AddControls adds its groups to the page that
    ''' CreatePage stores in ppage.
    ''' </summary>
    Public Sub Init(ByVal sw As SldWorks.SldWorks, ByVal addin As SwAddin)
        iSwApp = sw
        userAddin = addin

        Call CreatePage()
        Call AddControls()

    End Sub

    ''' <summary>
    ''' Captions are reset from the project's current name and description on every Show, because
    ''' the labels otherwise keep the text they had when AddControls built them.
    ''' </summary>
    Public Sub Show()
        lblProjectName.Caption = userAddin.wwproject.Name
        lblProjectDesc.Caption = userAddin.wwproject.Description
        ppage.Show()
    End Sub

    Public Sub CreatePage()
        handler = New phConfigurator
        handler.Init(iSwApp, userAddin, Me)

        ' The flags are bit values, so Or combines them to give the page both an OK and a Cancel
        ' button.
        Dim options As Integer = swPropertyManagerPageOptions_e.swPropertyManagerOptions_OkayButton Or
                                 swPropertyManagerPageOptions_e.swPropertyManagerOptions_CancelButton
        Dim errors As Integer
        ' The handler passed here receives the page's events, which is why it is initialized
        ' before this call.
        ppage = iSwApp.CreatePropertyManagerPage("Publish to telveTro", options, handler, errors)
    End Sub

    Public Sub AddControls()
        Dim opts As Integer

        Dim controlType As Integer
        Dim align As Integer
        Dim options As Integer

        '''''''''''''''''''''''''''''''''''''''''''''Group 1'''''''''''''''''''''''''''''''''''''

        opts = swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded

        group1 = ppage.AddGroupBox(group1ID, "Project Info", opts)

        ' These label, alignment and option settings are set once and reused for group 2; the text
        ' boxes and the button pass their own control type instead.
        controlType = swPropertyManagerPageControlType_e.swControlType_Label
        align = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled
        lblProjectName = group1.AddControl(lblProjectNameID, controlType, userAddin.wwproject.Name, align, options, "")

        lblProjectDesc = group1.AddControl(lblProjectDescID, controlType, userAddin.wwproject.Description, align,
                                            options, "")

        ''''''''''''''''''''''''''Group 2'''''''''''''''''''''''''''''''''''''''''''
        opts = swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded

        group2 = ppage.AddGroupBox(group2ID, "Configuration Settings", opts)

        Dim i As Integer = 0
        If userAddin.wwproject.DesignVariables(True) IsNot Nothing Then ' there are design variables
            For Each designvar As c3D_DesignVariable In userAddin.wwproject.DesignVariables(True)
                ' increment collections to hold design variable settings
                If lblPropNameID Is Nothing Then
                    ReDim lblPropName(0), lblPropCurVal(0), txtPropMin(0), txtPropMax(0), txtPropStep(0),
                        lblQtyDesigns(0)
                    ReDim Preserve lblCurvalLabel(0), lblMinvalLabel(0), lblMaxvalLabel(0), lblStepSizeLabel(0)

                    ReDim lblPropNameID(0), lblPropCurValID(0), txtPropMinID(0), txtPropMaxID(0), txtPropStepID(0),
                        lblQtyDesignsID(0)
                    ReDim Preserve lblCurvalLabelID(0), lblMinvalLabelID(0), lblMaxvalLabelID(0),
                        lblStepSizeLabelID(0)
                    ReDim tdesignvars(0)
                Else
                    ReDim Preserve lblPropName(i), lblPropCurVal(i), txtPropMin(i), txtPropMax(i), txtPropStep(i),
                        lblQtyDesigns(i), lblCurvalLabel(i), lblMinvalLabel(i), lblMaxvalLabel(i),
                        lblStepSizeLabel(i)
                    ReDim Preserve lblPropNameID(i), lblPropCurValID(i), txtPropMinID(i), txtPropMaxID(i),
                        txtPropStepID(i),
                        lblQtyDesignsID(i), lblCurvalLabelID(i), lblMinvalLabelID(i), lblMaxvalLabelID(i),
                        lblStepSizeLabelID(i)
                    ReDim Preserve tdesignvars(i)
                End If

                ' Each kind of control gets its own block of 100 IDs. For example, row 3 gets 203,
                ' 303, 403, 503, 603, 703, 803, 903, 1003 and 1103. More than 100 rows would make the
                ' blocks overlap.
                lblPropNameID(i) = 200 + i
                lblPropCurValID(i) = 300 + i
                txtPropMinID(i) = 400 + i
                txtPropMaxID(i) = 500 + i
                txtPropStepID(i) = 600 + i
                lblQtyDesignsID(i) = 700 + i
                lblCurvalLabelID(i) = 800 + i
                lblMinvalLabelID(i) = 900 + i
                lblMaxvalLabelID(i) = 1000 + i
                lblStepSizeLabelID(i) = 1100 + i
                tdesignvars(i) = designvar

                ' Controls appear on the page in the order they are added, so each row reads:
                ' name, the current value label and value, a label and text box each for minimum,
                ' maximum and step size, then the QtySteps value.
                lblPropName(i) = group2.AddControl(lblPropNameID(i), controlType, designvar.Name, align, options, "")

                lblCurvalLabel(i) = group2.AddControl(lblCurvalLabelID(i), controlType, "Current Value", align, options, "")
                lblPropCurVal(i) = group2.AddControl(lblPropCurValID(i), controlType, designvar.CurValue, align, options, "")
                lblMinvalLabel(i) = group2.AddControl(lblMinvalLabelID(i), controlType, "Minimum Value", align, options, "")
                ' The text boxes open with the variable's values as they were when the page was
                ' built. Edits on the page reach designvar through LoadConfigurableSettings.
                txtPropMin(i) = group2.AddControl(txtPropMinID(i), swPropertyManagerPageControlType_e.swControlType_Textbox, designvar.ValueMin, align, options, "")
                lblMaxvalLabel(i) = group2.AddControl(lblMaxvalLabelID(i), controlType, "Maximum Value", align, options, "")
                txtPropMax(i) = group2.AddControl(txtPropMaxID(i), swPropertyManagerPageControlType_e.swControlType_Textbox, designvar.ValueMax, align, options, "")
                lblStepSizeLabel(i) = group2.AddControl(lblStepSizeLabelID(i), controlType, "Step Size", align, options, "")
                txtPropStep(i) = group2.AddControl(txtPropStepID(i), swPropertyManagerPageControlType_e.swControlType_Textbox, designvar.StepSize, align, options, "")
                ' QtySteps is shown only as a label, so it cannot be edited on the page and
                ' LoadConfigurableSettings does not read it back.
                lblQtyDesigns(i) = group2.AddControl(lblQtyDesignsID(i), controlType, designvar.QtySteps, align, options, "")
                ' i counts the rows so far; it is both the array index and the offset added to
                ' each ID base.
                i += 1
            Next
            ' The Publish button is added only when at least one design variable exists, and it
            ' comes after the last row.
            btnPublish = group2.AddControl(btnPublishID, swPropertyManagerPageControlType_e.swControlType_Button, "Publish", align, options, "")
        Else ' no design variables, warn user.
            ' Fixed ID 999 is used only in this branch, where no row IDs exist.
            lblError = group2.AddControl(999, controlType, "(create Design Variables before Publishing)", align, options, "")

        End If
    End Sub

    ''' <summary>
    ''' Takes each row's min, max and step boxes into its design variable; the value in the model
    ''' becomes the default to return to after publishing.
    ''' </summary>
    Public Sub LoadConfigurableSettings()
        ' UBound of tdesignvars sets the loop range; the control arrays share that length because
        ' AddControls grows them all together.
        For i As Integer = 0 To UBound(tdesignvars)
            tdesignvars(i).ValueMin = txtPropMin(i).Text
            tdesignvars(i).ValueMax = txtPropMax(i).Text
            tdesignvars(i).StepSize = txtPropStep(i).Text
            tdesignvars(i).ValueDefault = tdesignvars(i).CurValue
        Next
    End Sub


End Class
