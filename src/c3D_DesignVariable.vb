Public Class c3D_DesignVariable

    ''' <summary>
    ''' One numeric equation variable that can be stepped from ValueMin to ValueMax. Step 0 means
    ''' the default value, and steps 1 to QtySteps map to min plus (step − 1) × StepSize.
    ''' </summary>
    Private tname As String
    Private tdesc As String
    Private tid As String
    Private tunits As e_Units
    Private teqnum As Integer
    Private tactivated As Boolean
    Private tproject As c3D_Project = Nothing
    Private teqmgr As SldWorks.EquationMgr = Nothing

    Private tvalmin As Double
    Private tvalmax As Double
    Private tval As Double
    Private tvaldefault As Double
    Private tvalstepsize As Double
    Private tcurstepnum As Integer
    Private tvarnum As Integer


    Sub New(ByRef wwproject As c3D_Project, ByRef equation_manager As SldWorks.EquationMgr, ByVal varnum As Integer)
        MyBase.New()
        tproject = wwproject
        teqmgr = equation_manager
        tvarnum = varnum
    End Sub

    Public Sub SetPropertyToDefault()
        tcurstepnum = 0
        tval = tvaldefault
        SubmitValueToModel()
    End Sub

    Public Sub SetPropertyToMin()
        tcurstepnum = 1
        tval = tvalmin
        SubmitValueToModel()
    End Sub

    ''' <summary>
    ''' Writes the value back into its equation, as "Width" = 40.
    ''' </summary>
    Public Sub SubmitValueToModel()
        teqmgr.Equation(teqnum) = Chr(34) & Trim(tname) & Chr(34) & " = " & tval
    End Sub

    Public Sub SaveToSWFile()
        tproject.SaveDataToSWFile()
    End Sub


    ''' <summary>
    ''' With min 10, step size 2.5 and max 20 there are 5 steps, giving 10, 12.5, 15, 17.5 and 20.
    ''' Once step 5 is reached, further calls change nothing.
    ''' </summary>
    Public Sub GotoNext()
        If EndOfList = False Then
            tcurstepnum += 1
            tval = tvalmin + (tcurstepnum - 1) * tvalstepsize
            SubmitValueToModel()
        End If
    End Sub

    ''' <summary>
    ''' True from the last step on; a maximum below the minimum gives no steps past the first.
    ''' </summary>
    Public ReadOnly Property EndOfList As Boolean
        Get
            If tcurstepnum >= QtySteps Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Property Name() As String
        Get
            Return tname
        End Get
        Set(ByVal value As String)
            tname = value
        End Set
    End Property

    Public ReadOnly Property VarNum() As Integer
        Get
            Return tvarnum
        End Get
    End Property

    Public Property PropertyID() As String
        Get
            Return tid
        End Get
        Set(ByVal value As String)
            tid = value
        End Set
    End Property

    ''' <summary>
    ''' A step size of 0 means a single step. A last step that would pass the maximum is dropped, so
    ''' (20 − 10) / 3 + 1 = 4.33 gives 4 and (20 − 10) / 4 + 1 = 3.5 gives 3; the quotient is
    ''' rounded to 6 places first, so a step of 0.1 still reaches the maximum.
    ''' </summary>
    Public ReadOnly Property QtySteps() As String
        Get
            If tvalstepsize = 0 Then
                Return 1
            Else
                Return Math.Floor(Math.Round((tvalmax - tvalmin) / tvalstepsize, 6)) + 1
            End If

        End Get
    End Property

    ''' <summary>
    ''' The String properties convert to and from the Double fields. Setting text that is not
    ''' numeric throws InvalidCastException.
    ''' </summary>
    Public Property ValueMin() As String
        Get
            Return tvalmin
        End Get
        Set(ByVal value As String)
            tvalmin = value
        End Set
    End Property

    Public Property ValueMax() As String
        Get
            Return tvalmax
        End Get
        Set(ByVal value As String)
            tvalmax = value
        End Set
    End Property

    Public Property StepSize() As String
        Get
            Return tvalstepsize
        End Get
        Set(ByVal value As String)
            tvalstepsize = value
        End Set
    End Property

    Public Property ValueDefault() As String
        Get
            Return tvaldefault
        End Get
        Set(ByVal value As String)
            tvaldefault = value
        End Set
    End Property

    Public ReadOnly Property CurValue() As String
        Get
            Return tval
        End Get
    End Property

    Public ReadOnly Property EquationNumber() As String
        Get
            Return teqnum
        End Get
    End Property

    Public Property Activated() As String
        Get
            Return tactivated
        End Get
        Set(ByVal value As String)
            tactivated = value
        End Set
    End Property


    ''' <summary>
    ''' The name is the left side of "=" with double quotes removed and spaces kept, so "Width" =
    ''' 40' gives the name "Width " and the value 40. On the right side, quotes and spaces are
    ''' dropped and each apostrophe stores the text before it as the value; text left at the end is
    ''' the value too, so "Width" = 40 gives 40.
    ''' </summary>
    Public Sub BuildPropertyFromEquationString(ByVal equationstring As String, ByVal equationmanager_number As Integer)
        Dim eqstring As String
        Dim parts() As String
        Dim eqchar As String

        parts = Split(equationstring, "=")
        For k As Integer = 1 To parts(0).Length
            eqchar = Mid(parts(0), k, 1)
            If eqchar = Chr(34) Then Continue For ' Chr(34) is the double quotes sign (")

            tname += eqchar
        Next

        eqstring = ""
        For k As Integer = 1 To parts(1).Length
            eqchar = Mid(parts(1), k, 1)
            If eqchar = Chr(34) Then Continue For ' Chr(34) is the double quotes sign (")
            If eqchar = " " Then Continue For
            If eqchar = "'" Then
                tval = eqstring
                eqstring = ""
                Continue For
            Else
                eqstring += eqchar
            End If
        Next
        If eqstring <> "" Then tval = eqstring
        teqnum = equationmanager_number
    End Sub

    Public Sub BuildProjectInfoModelTree(ByRef group As SldWorks.PropertyManagerPageGroup)
        Dim controlType As Integer
        Dim alignment As Integer
        Dim swpmlabel As SldWorks.PropertyManagerPageLabel

        '======================================================================================================
        'Create a label with the 3DP Part Name.
        controlType = swPropertyManagerPageControlType_e.swControlType_Label
        alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        Dim options As Integer
        options = swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled
        swpmlabel = group.AddControl(103, controlType, tname, alignment, options, "Gets or sets the 3DPart's Name")

        '======================================================================================================
        'Create a label with the 3DP Part MPN.
        options = swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled
        controlType = swPropertyManagerPageControlType_e.swControlType_Label
        alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        swpmlabel = group.AddControl(103, controlType, tdesc, alignment, options, "Gets or sets the 3DPart's MPN.")

        controlType = swPropertyManagerPageControlType_e.swControlType_Label
        alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled
        swpmlabel = group.AddControl(103, controlType, tname, alignment, options, "Variable Name:")

        controlType = swPropertyManagerPageControlType_e.swControlType_Label
        alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled
        swpmlabel = group.AddControl(103, controlType, tdesc, alignment, options, "Variable Description:")


    End Sub

End Class
