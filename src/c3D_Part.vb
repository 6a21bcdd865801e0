' Wraps one part document. LoadFromModelDoc reads the document's title, path, equations, dimension
' sensors, cut-list folder and material into this object, and the other members report on what was
' read or act on it. Equations with a plain numeric right side become design variables that share
' this part's equation manager, so stepping a variable writes straight back into the same
' document. The design count is the product of those variables' step counts. The traverse methods
' only print the feature and component tree to the debug output and keep no state.
Imports SwConst

Public Class c3D_Part
    Private tproject As c3D_Project
    Private tpartmodeldoc As SldWorks.ModelDoc2

    Private tswEqMgr As SldWorks.EquationMgr
    Private tname As String = Nothing
    Private tdesc As String = Nothing
    ''' <summary>
    ''' Six hex digits for red, green and blue. Each read of DefaultColor replaces this value.
    ''' </summary>
    Private tdefaultcolor As String = "696969" 'color to make the part if no spec available in design file
    Public ComponentReferenceName As String = "" 'name refence in assmebly file
    Public ParentAssembly As c3D_Assembly
    Private tdesignvars() As c3D_DesignVariable
    Private tpartproperties() As c3D_PartProperty
    Public CutList As c3D_CutListEntry 'solidworks only, ID for cutlist
    Private tmaterial As c3D_Material
    Public Volume As String
    Public SurfaceArea As String

    Private tnewprop As Boolean = True
    Private tfilename As String

    Public Sub New(ByRef wwproject As c3D_Project, ByRef parent_assembly As c3D_Assembly)
        MyBase.New()
        tproject = wwproject
        ParentAssembly = parent_assembly
        tmaterial = New c3D_Material()
    End Sub

    ''' <summary>
    ''' Adds a label for the part name and one for its description, then lets each design variable
    ''' add its own labels below them. A part without design variables gets just the two labels.
    ''' Every control is given the id 103.
    ''' </summary>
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

        If Not tdesignvars Is Nothing Then
            For Each _dv As c3D_DesignVariable In tdesignvars
                _dv.BuildProjectInfoModelTree(group)
            Next
        End If


    End Sub

    ''' <summary>
    ''' Re-reads only the sensor properties, which also refreshes Volume and SurfaceArea. Design
    ''' variables, cut list and material stay as they were loaded.
    ''' </summary>
    Public Sub RefreshPart()
        tpartproperties = LoadPartPropertiesFromModelDoc()
    End Sub

    ''' <summary>
    ''' The document and its equation manager must be stored before the loaders run, because each
    ''' loader reads these fields instead of taking the document as an argument.
    ''' </summary>
    Public Sub LoadFromModelDoc(ByRef partmodeldoc As SldWorks.ModelDoc2, ByRef matdbs As c3D_MaterialsDatabaseCollection)
        tpartmodeldoc = partmodeldoc
        tswEqMgr = tpartmodeldoc.GetEquationMgr
        tfilename = tpartmodeldoc.GetPathName
        SetName(tpartmodeldoc.GetTitle)
        CutList = LoadCutListFromModelDoc()
        tdesignvars = LoadDesignVariablesFromModelDoc()
        tpartproperties = LoadPartPropertiesFromModelDoc()
        tmaterial = LoadMaterialFromModelDoc(matdbs)
    End Sub
    ''' <summary>
    ''' Asks the part for the material of its "Default" configuration. The database name comes back
    ''' through the ByRef argument, and the pair is looked up in the given database collection.
    ''' </summary>
    Public Function LoadMaterialFromModelDoc(ByRef matdbs As c3D_MaterialsDatabaseCollection) As c3D_Material


        Dim partdoc As SldWorks.PartDoc = tpartmodeldoc
        Dim materialname, databasename As String
        materialname = partdoc.GetMaterialPropertyName2("Default", databasename)

        Return matdbs.ReturnByName(materialname, databasename)
    End Function

    ''' <summary>
    ''' Walks every equation by index and keeps only those whose text after the first "=" is
    ''' numeric, so "Width" = 40 becomes a variable while "Depth" = "Width" * 2 does not. Each
    ''' variable gets its position in the returned array as its number, plus the equation index it
    ''' writes back to. Returns Nothing when no equation qualifies. Every equation is expected to
    ''' contain "=", since the split takes its second piece.
    ''' </summary>
    Public Function LoadDesignVariablesFromModelDoc(Optional ByRef swmodel As SldWorks.ModelDoc2 = Nothing) As c3D_DesignVariable()
        If swmodel Is Nothing Then swmodel = tpartmodeldoc
        Dim _dvs() As c3D_DesignVariable = Nothing
        Dim dv As c3D_DesignVariable
        Dim i As Integer
        Dim eqconcat As String

        tnewprop = True ' every load builds its array anew
        For i = 0 To tswEqMgr.GetCount - 1
            eqconcat = tswEqMgr.Equation(i)
            If IsNumeric(Split(eqconcat, "=")(1)) Then
                If tnewprop = True Then
                    ReDim _dvs(0)
                    tnewprop = False
                Else
                    ReDim Preserve _dvs(UBound(_dvs) + 1)
                End If
                ' After the resize, UBound is the slot this variable fills, so the first variable
                ' is numbered 0 and the third is numbered 2.
                dv = New c3D_DesignVariable(tproject, tswEqMgr, UBound(_dvs))
                dv.BuildPropertyFromEquationString(tswEqMgr.Equation(i), i)
                dv.Activated = True
                _dvs(UBound(_dvs)) = dv
            End If
        Next

        Return _dvs
    End Function

    Public Function LoadPartPropertiesFromModelDoc() As c3D_PartProperty()
        Dim lpropvals() As c3D_PartProperty = Nothing
        Dim lpropval As c3D_PartProperty
        With tpartmodeldoc
            ' GetMassProperties2 returns an array whose items 3 and 4 are volume and surface area.
            ' When there is no result, both are set to empty text.
            Dim a As Object = .GetMassProperties2(0)
            If Not a Is Nothing Then
                Volume = a(3)
                SurfaceArea = a(4)
            Else
                Volume = ""
                SurfaceArea = ""
            End If
        End With

        Dim swFeatMgr As SldWorks.FeatureManager = tpartmodeldoc.FeatureManager
        Dim eFeat As SldWorks.Feature
        Dim fname As String
        Dim ftype As String
        ' Only sensor features whose data is a dimension sensor become part properties; every
        ' other feature is passed over. The array grows by one per match and stays Nothing when
        ' there is no match.
        For Each eFeat In swFeatMgr.GetFeatures(False)
            fname = eFeat.Name
            ftype = eFeat.GetTypeName
            If ftype = "Sensor" Then
                Dim oSensor As SldWorks.Sensor
                oSensor = eFeat.GetSpecificFeature2
                ' The sensor is updated before its value is read, so the stored value is current.
                oSensor.UpdateSensor()
                If TypeOf (oSensor.GetSensorFeatureData) Is SldWorks.DimensionSensorData Then
                    Dim sensorValue As Double
                    With CType(oSensor.GetSensorFeatureData, SldWorks.DimensionSensorData)
                        sensorValue = .SensorValue
                    End With

                    lpropval = New c3D_PartProperty(Me)
                    lpropval.SetName(fname)
                    lpropval.SetSensor(oSensor)
                    lpropval.SetValue(sensorValue)
                    If lpropvals Is Nothing Then
                        ReDim lpropvals(0)
                    Else
                        ReDim Preserve lpropvals(UBound(lpropvals) + 1)
                    End If
                    lpropvals(UBound(lpropvals)) = lpropval
                End If
            End If

        Next

        Return lpropvals
    End Function

    ''' <summary>
    ''' Returns an entry for the first cut-list folder feature, with the folder's name as its
    ''' section shape, or Nothing if the part has none.
    ''' </summary>
    Public Function LoadCutListFromModelDoc() As c3D_CutListEntry
        ' part onlh
        Dim swFeatMgr As SldWorks.FeatureManager = tpartmodeldoc.FeatureManager
        Dim eFeat As SldWorks.Feature

        For Each eFeat In swFeatMgr.GetFeatures(False)
            If eFeat.GetTypeName = "CutListFolder" Then
                Debug.Print(eFeat.Name)

                Dim ltemp As New c3D_CutListEntry(Me)
                ltemp.SectionShape = eFeat.Name
                Return ltemp
            End If
        Next

        ''no cutlist feature found
        Return Nothing
    End Function

    ReadOnly Property Name() As String
        Get
            Return tname
        End Get
    End Property

    ''' <summary>
    ''' Keeps the text before the first "^", so the title "Bracket^Frame" gives "Bracket". A title
    ''' without "^" is kept whole.
    ''' </summary>
    Public Sub SetName(ByRef partname As String)
        Dim stemp() As String
        stemp = Split(partname, "^")
        If UBound(stemp) > 0 Then
            tname = stemp(0)
        Else
            tname = partname
        End If

    End Sub

    Public Property Description() As String
        Get
            Return tdesc
        End Get
        Set(ByVal value As String)
            tdesc = value
        End Set
    End Property

    ''' <summary>
    ''' Read live from the document, while Filepath works from the path stored at load time.
    ''' </summary>
    Public ReadOnly Property Filename() As String
        Get
            If tpartmodeldoc Is Nothing Then Return Nothing
            Return tpartmodeldoc.GetPathName
        End Get
    End Property

    ''' <summary>
    ''' Rejoins every piece of the stored path except the last, so "C:\Work\Bracket.SLDPRT" gives
    ''' "C:\Work". A path without "\" comes back unchanged.
    ''' </summary>
    Public ReadOnly Property Filepath() As String
        Get
            Dim stemp() As String
            stemp = Split(tfilename, "\")
            Dim pathname As String
            pathname = stemp(0)
            For i As Integer = 1 To UBound(stemp) - 1
                pathname += "\" & stemp(i)
            Next i
            Return pathname
        End Get

    End Property

    ReadOnly Property ModelDoc As SldWorks.ModelDoc2
        Get
            Return tpartmodeldoc
        End Get
    End Property

    ''' <summary>
    ''' The first three material values are red, green and blue between 0 and 1. Each is scaled to
    ''' 0–255, rounded by the Integer conversion and written as two lowercase hex digits. So 0.5,
    ''' 0.25 and 1 give 128, 64 and 255, which makes "8040ff".
    ''' </summary>
    ReadOnly Property DefaultColor As String
        Get
            Dim r As Integer = tpartmodeldoc.MaterialPropertyValues(0) * 255
            Dim g As Integer = tpartmodeldoc.MaterialPropertyValues(1) * 255
            Dim b As Integer = tpartmodeldoc.MaterialPropertyValues(2) * 255
            tdefaultcolor = r.ToString("x2") & g.ToString("x2") & b.ToString("x2")
            Return tdefaultcolor
        End Get
    End Property

    ReadOnly Property DesignVariables(Optional ByVal toplevelonly As Boolean = True) As c3D_DesignVariable()
        Get
            Return tdesignvars
        End Get
    End Property

    ''' <summary>
    ''' Zero-based, matching each variable's VarNum.
    ''' </summary>
    ReadOnly Property DesignVariable(ByVal item As Integer) As c3D_DesignVariable
        Get
            Return tdesignvars(item)
        End Get
    End Property

    ReadOnly Property QtyDesignVariables(Optional ByVal toplevelonly As Boolean = True) As Integer
        Get
            Dim tqty As Integer = 0
            ' The count of variables: three variables give 3, none gives 0.
            If Not tdesignvars Is Nothing Then tqty = UBound(tdesignvars) + 1
            Return tqty
        End Get
    End Property

    ''' <summary>
    ''' Multiplies the step counts of all design variables, so variables with 4 and 3 steps give 12
    ''' designs, and a part with none counts as 1 design. QtySteps is text and is converted to a
    ''' number for the product.
    ''' </summary>
    ReadOnly Property QtyDesigns As Integer
        Get
            Dim tqty As Integer = 1
            If Not tdesignvars Is Nothing Then

                For Each _dv In tdesignvars
                    tqty *= _dv.QtySteps
                Next

            End If
            Return tqty
        End Get
    End Property

    ReadOnly Property PartProperties() As c3D_PartProperty()
        Get
            Return tpartproperties
        End Get
    End Property

    ReadOnly Property QtyPartProperties(Optional ByVal toplevelonly As Boolean = True) As Integer
        Get
            Dim tqty As Integer = 0
            If Not tpartproperties Is Nothing Then tqty = UBound(tpartproperties)
            Return tqty
        End Get
    End Property

    ReadOnly Property Material As c3D_Material
        Get
            Return tmaterial
        End Get
    End Property

    ReadOnly Property QtyMaterials(Optional ByVal toplevelonly As Boolean = True) As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Gets the application object through CreateObject and works on its active document, not on
    ''' this part. It prints that document's feature tree and, for an assembly, its component tree
    ''' to the debug output, then prints the elapsed seconds.
    ''' </summary>
    Public Sub DebugModelDoc()

        Dim swApp As SldWorks.SldWorks
        Dim swModel As SldWorks.ModelDoc2
        Dim swConfigMgr As SldWorks.ConfigurationManager
        Dim swConfig As SldWorks.Configuration
        Dim swRootComp As SldWorks.Component2
        Dim nLevel As Long
        Dim nPartOrig As Double
        Dim nPartAfterInPlace As Double

        nLevel = 1

        swApp = CreateObject("SldWorks.Application")
        swModel = swApp.ActiveDoc

        swConfigMgr = swModel.ConfigurationManager
        swConfig = swConfigMgr.ActiveConfiguration
        swRootComp = swConfig.GetRootComponent3(True)

        nPartOrig = DateAndTime.Timer
        Debug.Print("File = " & swModel.GetPathName)

        '''''get info for the current configuration
        TraverseModelFeatures(swModel, nLevel)

        '''''get info for assys in the current configuration
        If swModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
            TraverseComponent(swRootComp, nLevel)
        End If

        nPartAfterInPlace = DateAndTime.Timer
        Dim dTimeToInplace As Double
        dTimeToInplace = nPartAfterInPlace - nPartOrig
        Debug.Print("Time = " & dTimeToInplace & " sec")

    End Sub

    Public Sub TraverseModelFeatures(ByVal swModel As SldWorks.ModelDoc2, ByVal nLevel As Long)
        Dim swFeat As SldWorks.Feature
        swFeat = swModel.FirstFeature

        TraverseFeatureFeatures(swFeat, nLevel)
    End Sub


    ''' <summary>
    ''' Prints each feature from swFeat onward together with up to three levels of sub-features,
    ''' indenting each level two more spaces. The base indent is nLevel + 1 pairs of spaces, so
    ''' level 1 starts four spaces in.
    ''' </summary>
    Public Sub TraverseFeatureFeatures(ByVal swFeat As SldWorks.Feature, ByVal nLevel As Long)
        Dim l1SubFeat As SldWorks.Feature
        Dim l2SubFeat As SldWorks.Feature
        Dim l3SubFeat As SldWorks.Feature
        Dim sPadStr As String
        Dim i As Long

        sPadStr = ""
        For i = 0 To nLevel
            sPadStr = sPadStr + "  "
        Next i

        Do While Not swFeat Is Nothing
            Debug.Print(sPadStr & swFeat.Name & " [" & swFeat.GetTypeName & "]")
            l1SubFeat = swFeat.GetFirstSubFeature
            Do While Not l1SubFeat Is Nothing
                Debug.Print(sPadStr & "  " & l1SubFeat.Name & " [" & l1SubFeat.GetTypeName & "]")
                l2SubFeat = l1SubFeat.GetFirstSubFeature
                Do While Not l2SubFeat Is Nothing
                    Debug.Print(sPadStr & "    " & l2SubFeat.Name & " [" & l2SubFeat.GetTypeName & "]")
                    l3SubFeat = l2SubFeat.GetFirstSubFeature
                    Do While Not l3SubFeat Is Nothing
                        Debug.Print(sPadStr & "      " & l3SubFeat.Name & " [" & l3SubFeat.GetTypeName & "]")
                        l3SubFeat = l3SubFeat.GetNextSubFeature
                    Loop
                    l2SubFeat = l2SubFeat.GetNextSubFeature
                Loop
                l1SubFeat = l1SubFeat.GetNextSubFeature
            Loop
            swFeat = swFeat.GetNextFeature
        Loop
    End Sub


    ''' <summary>
    ''' Prints each child component and its feature tree, then recurses into that child one level
    ''' deeper. The indent is nLevel pairs of spaces, so level 1 uses two spaces and level 2 uses
    ''' four.
    ''' </summary>
    Public Sub TraverseComponent(ByVal swComp As SldWorks.Component2, ByVal nLevel As Long)
        Dim vChildComp As Object
        Dim swChildComp As SldWorks.Component2
        Dim nNumChildComp As Long
        Dim sPadStr As String
        Dim i As Long

        sPadStr = ""
        For i = 0 To nLevel - 1
            sPadStr = sPadStr + "  "
        Next i

        vChildComp = swComp.GetChildren

        For nNumChildComp = 0 To UBound(vChildComp)
            swChildComp = vChildComp(nNumChildComp)
            Debug.Print(sPadStr & "+" & swChildComp.Name2 & " <" & swChildComp.ReferencedConfiguration & ">")

            TraverseComponentFeatures(swChildComp, nLevel)

            TraverseComponent(swChildComp, nLevel + 1)
        Next nNumChildComp
    End Sub

    Public Sub TraverseComponentFeatures(ByVal swComp As SldWorks.Component2, ByVal nLevel As Long)
        Dim swFeat As SldWorks.Feature
        swFeat = swComp.FirstFeature

        TraverseFeatureFeatures(swFeat, nLevel)
    End Sub

    ''' <summary>
    ''' Saves the document under the given name; SaveModelToSTL passes an .stl path here.
    ''' </summary>
    Public Sub SaveAs(ByRef filename As String)
        tpartmodeldoc.SaveAs(filename)
    End Sub

    ''' <summary>
    ''' A part inside an assembly takes the assembly's model id. The assembly is built first when
    ''' that id is empty, because comparing a String with Nothing is also true for "". A stand-alone
    ''' part takes the project's id, and when there is neither an assembly nor a project the result
    ''' is Nothing.
    ''' </summary>
    Public Function RetrieveModelID(ByRef wwconn As c3D_Connection) As String
        'IMPORTANT FOR STL to webWORKS process!
        Dim retrievedid As String = Nothing

        If Not ParentAssembly Is Nothing Then
            If ParentAssembly.webWORKS_modelid = Nothing Then ParentAssembly.BuildwebWORKSAssembly(wwconn)
            retrievedid = ParentAssembly.webWORKS_modelid
        ElseIf Not tproject Is Nothing Then
            retrievedid = tproject.ProjectModelID
        End If

        Return retrievedid
    End Function

End Class
