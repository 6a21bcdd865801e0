' Builds a PropertyManager page titled "Reconcile Materials" that holds one button in one group.
' Init stores the application and add-in, then CreatePage creates the page with a
' phReconcileMaterials handler and AddControls adds the group and the button. Show only displays
' the page, so Init must run first.
Imports SldWorks
Imports SwConst

Public Class pmReconcileMaterialsPage

    Private iSwApp As SldWorks.SldWorks
    Private userAddin As SwAddin
    Private handler As phReconcileMaterials

    Private ppage As SldWorks.PropertyManagerPage2
    Private group1 As PropertyManagerPageGroup

    Private group1ID As Integer = 0

    Private btnReconcile As PropertyManagerPageButton
    Private btnReconcileID As Integer = 1

    Public Sub New()
    End Sub
    Public Sub Init(ByVal sw As SldWorks.SldWorks, addin As SwAddin)
        iSwApp = sw
        userAddin = addin

        ' AddControls adds its group to the page stored in ppage, so CreatePage has to run first.
        Call CreatePage()
        Call AddControls()

    End Sub

    Public Sub Show()
        ppage.Show()
    End Sub

    Public Sub CreatePage()
        handler = New phReconcileMaterials
        handler.Init(iSwApp, userAddin)

        Dim options As Integer = swPropertyManagerPageOptions_e.swPropertyManagerOptions_OkayButton Or
                                 swPropertyManagerPageOptions_e.swPropertyManagerOptions_CancelButton
        Dim errors As Integer
        ' The handler passed here receives the page's events, so it is created and initialized
        ' before the page.
        ppage = iSwApp.CreatePropertyManagerPage("Reconcile Materials", options, handler, errors)
    End Sub

    Public Sub AddControls()
        Dim opts As Integer

        Dim controlType As Integer
        Dim align As Integer
        Dim options As Integer

        opts = swAddGroupBoxOptions_e.swGroupBoxOptions_Visible Or swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded
        'Added a group box
        group1 = ppage.AddGroupBox(group1ID, "Reconcile Materials", opts)

        controlType = swPropertyManagerPageControlType_e.swControlType_Button
        align = swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
        options = swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled

        ' The last argument is the button's tooltip text.
        btnReconcile = group1.AddControl(btnReconcileID, controlType, "Reconcile Materials", align, options,
                                        "reconcile materials with telveTro")

    End Sub

End Class
