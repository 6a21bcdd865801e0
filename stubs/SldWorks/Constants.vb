' Stand-in for the CAD system's constants and add-in interfaces, not the CAD system itself:
' only the names and values the add-in uses, with the numbers the add-in's own code passes.

Namespace SwConst

    Public Enum swDocumentTypes_e
        swDocPART = 1
        swDocASSEMBLY = 2
    End Enum

    Public Enum swPropertyManagerPageOptions_e
        swPropertyManagerOptions_OkayButton = 1
        swPropertyManagerOptions_CancelButton = 2
    End Enum

    Public Enum swAddGroupBoxOptions_e
        swGroupBoxOptions_Visible = 1
        swGroupBoxOptions_Expanded = 2
    End Enum

    Public Enum swPropertyManagerPageControlType_e
        swControlType_Label = 1
        swControlType_Checkbox = 2
        swControlType_Button = 3
        swControlType_Textbox = 5
    End Enum

    Public Enum swPropertyManagerPageControlLeftAlign_e
        swControlAlign_LeftEdge = 1
        swControlAlign_Indent = 2
    End Enum

    Public Enum swAddControlOptions_e
        swControlOptions_Visible = 1
        swControlOptions_Enabled = 2
    End Enum

End Namespace

Namespace SwPublished

    ''' <summary>What the stand-in calls on an add-in: start and stop.</summary>
    Public Interface SwAddin
        Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean
        Function DisconnectFromSW() As Boolean
    End Interface

    ''' <summary>The callbacks a property page raises: a button press and the page closing.</summary>
    Public Interface PropertyManagerPage2Handler
        Sub OnButtonPress(ByVal Id As Integer)
        Sub OnClose(ByVal Reason As Integer)
    End Interface

End Namespace
