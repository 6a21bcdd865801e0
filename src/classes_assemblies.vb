''' <summary>
''' Builds an in-memory tree of a SolidWorks assembly. LoadFromModelDoc stores the document and its
''' equation manager, reads numeric equations as design variables, then walks the top-level
''' components. Each sub-assembly becomes a child c3D_Assembly that loads itself the same way, and
''' each part becomes a c3D_Part. Counting, lookup and design-variable queries recurse down this
''' tree, while BuildwebWORKSAssembly walks up it through ParentAssembly so a parent gets its model
''' id before its child. The stepping members (SetModelToMin, SetModelToDefault, SetModelToNext,
''' EndOfDesignList) touch only this level's variables. Two small holders tied to a c3D_Part,
''' c3D_CutListEntry and c3D_PartProperty, follow.
''' </summary>
Public Class c3D_Assembly
    ''' <summary>
    ''' Handed unchanged to every child assembly, part and design variable this object creates.
    ''' </summary>
    Private tproject As c3D_Project
    ''' <summary>
    ''' Nothing for the root assembly; BuildwebWORKSAssembly uses this to choose between a sub-model
    ''' request and a root request.
    ''' </summary>
    Public ParentAssembly As c3D_Assembly
    Private tassymodeldoc As SldWorks.ModelDoc2
    ''' <summary>
    ''' Set in LoadFromModelDoc and read by LoadDesignVariablesFromModelDoc, so loading must happen
    ''' before any design-variable read.
    ''' </summary>
    Private tswEqMgr As SldWorks.EquationMgr
    Private tname As String
    Private tdesc As String
    ''' <summary>
    ''' Captured once at load time; Filepath splits this stored value, while Filename asks the live
    ''' document each time.
    ''' </summary>
    Private tfilename As String
    ''' <summary>
    ''' Marks that the next numeric equation found is the first one, so the result array is created
    ''' rather than grown.
    ''' </summary>
    Private tnewprop As Boolean = True
    ''' <summary>
    ''' Each of these arrays stays Nothing until its first item is added, then grows by one slot per
    ''' item, so callers check for Nothing before looping.
    ''' </summary>
    Private tsubassemblies() As c3D_Assembly
    Private tparts() As c3D_Part
    Private tdesignvars() As c3D_DesignVariable

    ''' <summary>
    ''' Cached model id from the web service; once set, BuildwebWORKSAssembly returns it without
    ''' another request.
    ''' </summary>
    Public webWORKS_modelid As String

    ''' <summary>
    ''' Only links the object to its project and parent; nothing is read until LoadFromModelDoc is
    ''' called.
    ''' </summary>
    Public Sub New(ByRef wwproject As c3D_Project, ByRef parent_assembly As c3D_Assembly)
        tproject = wwproject
        ParentAssembly = parent_assembly
    End Sub

    Public Sub LoadFromModelDoc(ByRef swmodel As SldWorks.ModelDoc2, ByRef component_rootname As String, ByRef matdbs As c3D_MaterialsDatabaseCollection)
        tassymodeldoc = swmodel
        tswEqMgr = tassymodeldoc.GetEquationMgr
        tfilename = tassymodeldoc.GetPathName

        ' A name set beforehand is kept; otherwise the title is cut at its first dot, so
        ' "Frame.SLDASM" gives "Frame" and "my.frame.SLDASM" gives "my".
        If tname = "" Then tname = Split(tassymodeldoc.GetTitle, ".")(0)

        tdesignvars = LoadDesignVariablesFromModelDoc()
        ' Passing Nothing makes LoadSubComponentsFromModel fall back to the document stored just
        ' above.
        LoadSubComponentsFromModel(component_rootname, Nothing, matdbs)
    End Sub

    ''' <summary>
    ''' Equations are always read from tswEqMgr, the manager of the document loaded last, whatever
    ''' swmodel is passed.
    ''' </summary>
    Public Function LoadDesignVariablesFromModelDoc(Optional ByRef swmodel As SldWorks.ModelDoc2 = Nothing) As c3D_DesignVariable()
        If swmodel Is Nothing Then swmodel = tassymodeldoc

        Dim i As Integer
        Dim tdesvars() As c3D_DesignVariable = Nothing

        tnewprop = True ' every load builds its array anew
        ' Only equations whose text after the first "=" is numeric become variables. For example,
        ' with equations 0 "=10", 1 "=D1*2" and 2 "=5", the result holds two variables, built from
        ' equations 0 and 2.
        For i = 0 To (tswEqMgr.GetCount - 1)
            If IsNumeric(Split(tswEqMgr.Equation(i), "=")(1)) = True Then

                If tnewprop = True Then
                    ReDim tdesvars(0)
                    tnewprop = False
                Else
                    ReDim Preserve tdesvars(UBound(tdesvars) + 1)
                End If

                ' The constructor gets the variable's slot in the result array, while
                ' BuildPropertyFromEquationString gets the equation index. In the example above,
                ' the second variable has slot 1 but equation index 2.
                Dim desvar As New c3D_DesignVariable(tproject, tswEqMgr, (UBound(tdesvars)))
                desvar.BuildPropertyFromEquationString(tswEqMgr.Equation(i), i)
                desvar.Activated = True

                tdesvars(UBound(tdesvars)) = desvar
            End If
        Next

        Return tdesvars
    End Function

    ''' <summary>
    ''' Deeper levels are loaded by each child assembly's own LoadFromModelDoc, not by this loop.
    ''' </summary>
    Public Sub LoadSubComponentsFromModel(ByRef component_rootname As String, ByRef swmodel As SldWorks.ModelDoc2, ByRef matdbs As c3D_MaterialsDatabaseCollection)
        If swmodel Is Nothing Then swmodel = tassymodeldoc

        Dim tassydoc As SldWorks.AssemblyDoc = swmodel
        ' Passing True asks for top-level components only, so nested components are reached
        ' through the recursion below.
        Dim tvarcomps() As Object = tassydoc.GetComponents(True)

        Dim i As Integer
        Dim component As SldWorks.Component2
        Dim component_modeldoc As SldWorks.ModelDoc2
        For i = LBound(tvarcomps) To UBound(tvarcomps)
            component = tvarcomps(i)
            component_modeldoc = component.GetModelDoc2
            ' Components with no model document are skipped, and documents that are neither
            ' assemblies nor parts are ignored.
            If component_modeldoc Is Nothing Then Continue For

            If component_modeldoc.GetType = swDocumentTypes_e.swDocASSEMBLY Then
                Dim subassy As New c3D_Assembly(tproject, Me)
                Dim rootname As String = ""
                ' Names chain down the tree with spaces. A top-level "Frame-1" passes "Frame-1" to
                ' its children, so a part "Bolt-2" inside it gets the reference name "Frame-1
                ' Bolt-2".
                If component_rootname = "" Then
                    rootname = component.Name2
                Else
                    rootname = component_rootname & " " & component.Name2
                End If
                subassy.LoadFromModelDoc(component_modeldoc, rootname, matdbs)

                'need to add assembly to array of subassemblies
                If tsubassemblies Is Nothing Then
                    ReDim tsubassemblies(0)
                Else
                    ReDim Preserve tsubassemblies(UBound(tsubassemblies) + 1)
                End If
                tsubassemblies(UBound(tsubassemblies)) = subassy
            ElseIf component_modeldoc.GetType = swDocumentTypes_e.swDocPART Then
                Dim subpart As New c3D_Part(tproject, Me)
                subpart.LoadFromModelDoc(component_modeldoc, matdbs)

                If component_rootname = "" Then
                    subpart.ComponentReferenceName = component.Name2
                Else
                    subpart.ComponentReferenceName = component_rootname & " " & component.Name2
                End If
                Debug.Print(subpart.ComponentReferenceName)

                If tparts Is Nothing Then
                    ReDim tparts(0)
                Else
                    ReDim Preserve tparts(UBound(tparts) + 1)
                End If
                tparts(UBound(tparts)) = subpart
            End If
        Next
    End Sub

    ''' <summary>
    ''' Searches depth-first, checking this level's parts before descending into sub-assemblies in
    ''' order. The argument must be the full space-chained name built at load time. Returns Nothing
    ''' when no part matches.
    ''' </summary>
    Public Function ReturnPartByComponentName(ByRef component_name As String) As c3D_Part
        Dim tpart As c3D_Part = Nothing

        If Parts IsNot Nothing Then
            For Each p As c3D_Part In Parts
                If p.ComponentReferenceName = component_name Then
                    Return p
                End If
            Next
        End If
        If SubAssemblies IsNot Nothing Then
            For Each sa As c3D_Assembly In SubAssemblies
                tpart = sa.ReturnPartByComponentName(component_name)
                If tpart IsNot Nothing Then Return tpart
            Next
        End If

        Return tpart
    End Function

    Public Property Name As String
        Get
            Return tname
        End Get
        Set(value As String)
            tname = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return tdesc
        End Get
        Set(value As String)
            tdesc = value
        End Set
    End Property

    Public ReadOnly Property Filename As String
        Get
            If tassymodeldoc Is Nothing Then Return Nothing
            Return tassymodeldoc.GetPathName
        End Get
    End Property

    ''' <summary>
    ''' Joins every backslash-separated segment except the last, so "C:\a\b.sldasm" gives "C:\a". A
    ''' name with no backslash comes back unchanged.
    ''' </summary>
    Public ReadOnly Property Filepath As String
        Get
            Dim tparts() As String = Split(tfilename, "\")
            Dim rv As String = tparts(0)
            For i = 1 To ((UBound(tparts) - 1))
                rv = rv & "\" & tparts(i)
            Next

            Return rv
        End Get
    End Property

    Public ReadOnly Property ModelDoc As SldWorks.ModelDoc2
        Get
            Return tassymodeldoc
        End Get
    End Property
    ''' <summary>
    ''' Adds this assembly's name and description labels, then the trees of all sub-assemblies, then
    ''' those of its parts, so the group lists entries in depth-first order.
    ''' </summary>
    Public Sub BuildProjectInfoModelTree(ByRef group As SldWorks.PropertyManagerPageGroup)
        Dim options As Integer
        Dim alignment As Integer
        Dim controlType As Integer

        '/ Add name
        Dim tcontrol As SldWorks.PropertyManagerPageLabel
        controlType = swPropertyManagerPageControlType_e.swControlType_Label
        alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled
        ' Both labels are added with the same control id, 103.
        tcontrol = group.AddControl(103, controlType, tname, alignment, options, "")

        '/ Add Desc
        controlType = swPropertyManagerPageControlType_e.swControlType_Label
        alignment = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        options = swAddControlOptions_e.swControlOptions_Visible Or swAddControlOptions_e.swControlOptions_Enabled
        tcontrol = group.AddControl(103, controlType, tdesc, alignment, options, "")

        '/ recursive add for subassemblies
        If tsubassemblies IsNot Nothing Then
            For Each tsa As c3D_Assembly In SubAssemblies
                tsa.BuildProjectInfoModelTree(group)
            Next
        End If

        '/ recursive add for parts
        If tparts IsNot Nothing Then
            For Each tp As c3D_Part In Parts
                tp.BuildProjectInfoModelTree(group)
            Next
        End If

    End Sub
    Public Sub SaveAs(ByRef filename As String)
        tassymodeldoc.SaveAs(filename)
    End Sub
    Public Sub SaveDataToSWFile()
        tassymodeldoc.IGet3rdPartyStorage("com.pelsafen.webworks.poop", True)

        tassymodeldoc.IRelease3rdPartyStorage("com.pelsafen.webworks.poop")
    End Sub

    Public ReadOnly Property SubAssemblies As c3D_Assembly()
        Get
            Return tsubassemblies
        End Get
    End Property

    ''' <summary>
    ''' Counts sub-assemblies at every depth. With two children where one has a child of its own,
    ''' the result is 1 + (1 + 1) = 3.
    ''' </summary>
    Public ReadOnly Property QtyAssemblies(Optional ByVal toplevelonly As Boolean = True) As Integer
        Get
            Dim tqty As Integer = 0
            ' Each sub-assembly counts once, with its own sub-assemblies at every level.
            If tsubassemblies IsNot Nothing Then
                For Each sa As c3D_Assembly In tsubassemblies
                    tqty += 1 + sa.QtyAssemblies
                Next
            End If
            Return tqty
        End Get
    End Property


    Public ReadOnly Property Parts As c3D_Part()
        Get
            Return tparts
        End Get
    End Property

    ''' <summary>
    ''' Counts parts at every depth. With 2 own parts and one sub-assembly holding 3 parts, the
    ''' result is 5.
    ''' </summary>
    Public ReadOnly Property QtyParts(Optional ByVal toplevelonly As Boolean = True) As Integer
        Get
            Dim tqty As Integer = 0

            If tsubassemblies IsNot Nothing Then
                For Each sa As c3D_Assembly In tsubassemblies
                    tqty += sa.QtyParts
                Next
            End If

            If tparts IsNot Nothing Then
                For Each p As c3D_Part In tparts
                    tqty += 1
                Next
            End If

            Return tqty
        End Get
    End Property

    ''' <summary>
    ''' Matches on each part's Name, not on its component reference name, and returns the first hit
    ''' in depth-first order.
    ''' </summary>
    Public Function GetPartByName(ByRef partname As String) As c3D_Part
        If tparts IsNot Nothing Then
            For Each p As c3D_Part In tparts
                If p.Name = partname Then Return p
            Next
        End If
        If tsubassemblies IsNot Nothing Then
            For Each sa As c3D_Assembly In tsubassemblies
                Dim part As c3D_Part = sa.GetPartByName(partname)
                If part IsNot Nothing Then Return part
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns this level's own array when toplevelonly is True, which may be Nothing. When it is
    ''' False, returns a flat copy holding this level's variables, then each sub-assembly's, then
    ''' each part's.
    ''' </summary>
    Public ReadOnly Property DesignVariables(Optional ByVal toplevelonly As Boolean = True) As c3D_DesignVariable()
        Get
            Dim tdesvars() As c3D_DesignVariable

            If toplevelonly = True Then
                If tdesignvars IsNot Nothing Then
                    tdesvars = tdesignvars
                End If
            Else
                ' This level's variables, then those of its sub-assemblies and parts.
                Dim alldesvars As New List(Of c3D_DesignVariable)
                If tdesignvars IsNot Nothing Then alldesvars.AddRange(tdesignvars)
                If tsubassemblies IsNot Nothing Then
                    For Each sa As c3D_Assembly In tsubassemblies
                        Dim subdesvars() As c3D_DesignVariable = sa.DesignVariables(False)
                        If subdesvars IsNot Nothing Then alldesvars.AddRange(subdesvars)
                    Next
                End If
                If tparts IsNot Nothing Then
                    For Each p As c3D_Part In tparts
                        If p.DesignVariables IsNot Nothing Then alldesvars.AddRange(p.DesignVariables)
                    Next
                End If
                ' When the combined list is empty, execution falls through and returns this
                ' level's own array instead.
                If alldesvars.Count > 0 Then Return alldesvars.ToArray()
            End If

            tdesvars = tdesignvars

            Return tdesvars
        End Get
    End Property
    Public ReadOnly Property DesignVariable(ByVal item As Integer) As c3D_DesignVariable
        Get
            Return tdesignvars(item)
        End Get
    End Property
    ''' <summary>
    ''' Own count comes from the array bound (Nothing counts as 0). With toplevelonly False,
    ''' sub-assembly and part counts are added recursively.
    ''' </summary>
    Public ReadOnly Property QtyDesignVariables(Optional ByVal toplevelonly As Boolean = True) As Integer
        Get
            Dim tqty As Integer = 0

            If tdesignvars Is Nothing Then
                tqty = 0
            Else
                tqty = UBound(tdesignvars) + 1
            End If

            '/ If not topleveonly
            If toplevelonly = False Then
                If tsubassemblies IsNot Nothing Then
                    For Each sa As c3D_Assembly In tsubassemblies
                        tqty += sa.QtyDesignVariables(False)
                    Next
                End If

                If tparts IsNot Nothing Then
                    For Each p As c3D_Part In tparts
                        tqty += p.QtyDesignVariables(False)
                    Next
                End If
            End If

            Return tqty
        End Get
    End Property

    ''' <summary>
    ''' Multiplies the step counts of this level's variables by the design counts of all children.
    ''' Two variables with 3 and 4 steps plus one sub-assembly with 2 designs give 24. With no
    ''' variables and no children, the result is 1.
    ''' </summary>
    Public ReadOnly Property QtyDesigns(Optional ByVal toplevelonly As Boolean = True) As Integer
        Get
            Dim qty As Integer = 1

            If tdesignvars IsNot Nothing Then
                For Each p As c3D_DesignVariable In tdesignvars
                    qty *= p.QtySteps
                Next
            End If
            If tsubassemblies IsNot Nothing Then
                For Each sa As c3D_Assembly In tsubassemblies
                    qty *= sa.QtyDesigns
                Next
            End If
            If tparts IsNot Nothing Then
                For Each p As c3D_Part In tparts
                    qty *= p.QtyDesigns
                Next
            End If

            Return qty
        End Get
    End Property

    ''' <summary>
    ''' Resets every variable at this level first and rebuilds the model once afterwards, so the
    ''' geometry updates a single time.
    ''' </summary>
    Public Sub SetModelToDefault()
        For i = 0 To (UBound(tdesignvars))
            tdesignvars(i).SetPropertyToDefault()
        Next

        tassymodeldoc.ForceRebuild3(False)
    End Sub
    Public Sub SetModelToMin()
        For i = 0 To (UBound(tdesignvars))
            tdesignvars(i).SetPropertyToMin()
        Next

        tassymodeldoc.ForceRebuild3(False)
    End Sub
    ''' <summary>
    ''' Advances only the first variable that is not at its end and rebuilds once. Later variables
    ''' move only after every earlier one reports EndOfList. Nothing happens when all are at their
    ''' end.
    ''' </summary>
    Public Sub SetModelToNext()
        '/ loop through all design variables until we hit one not at the end 
        For i = 0 To (UBound(tdesignvars))
            If tdesignvars(i).EndOfList = False Then
                tdesignvars(i).GotoNext()
                tassymodeldoc.ForceRebuild3(False)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' True only when every variable at this level reports EndOfList. It turns False at the first
    ''' one that does not.
    ''' </summary>
    Public ReadOnly Property EndOfDesignList As Boolean
        Get
            Dim tbool As Boolean = True

            For i = 0 To (UBound(tdesignvars))
                If tdesignvars(i).EndOfList = False Then
                    tbool = False
                    Exit For
                End If
            Next

            Return tbool
        End Get
    End Property

    ''' <summary>
    ''' Registers this assembly with the web service and stores the returned model id.
    ''' </summary>
    Public Function BuildwebWORKSAssembly(ByRef wwconn As c3D_Connection) As String
        If webWORKS_modelid IsNot Nothing Then Return webWORKS_modelid

        If ParentAssembly IsNot Nothing Then
            If ParentAssembly.webWORKS_modelid Is Nothing Then
                ' If the parent has no id yet, it is built first, which recurses up to the root so
                ' each request carries a parent id that exists.
                ParentAssembly.BuildwebWORKSAssembly(wwconn)
            End If
            Dim url As String = "https://api.telvetro.com/SolidWorks/4_2/model/build_new_submodel.php?parentmodelid=" & ParentAssembly.webWORKS_modelid & "&name=" & System.Web.HttpUtility.UrlEncode(Name)
            Dim rv As String = wwconn.DownloadURL(url)
            ' The id is the text between "<div id='newmodelid'>" and the next "</div>" in the
            ' response.
            Dim webmodelid As String = Split(Split(rv, "<div id='newmodelid'>")(1), "</div>")(0)

            webWORKS_modelid = webmodelid
            Return webWORKS_modelid
        Else
            ' The root assembly uses the project's model id as its parent and sends no name.
            Dim url As String = "https://api.telvetro.com/SolidWorks/4_2/model/build_new_submodel.php?parentmodelid=" & tproject.ProjectModelID
            Dim rv As String = wwconn.DownloadURL(url)
            Dim webmodelid As String = Split(Split(rv, "<div id='newmodelid'>")(1), "</div>")(0)

            webWORKS_modelid = webmodelid
            Return webWORKS_modelid
        End If
    End Function
End Class

''' <summary>
''' Holds one cut-list entry for a parent part: a section shape (empty by default) and a length (0
''' by default).
''' </summary>
Public Class c3D_CutListEntry
    Public ParentPart As c3D_Part
    Public SectionShape As String = ""
    Public Length As Double = 0
    Public Sub New(ByRef parent_part As c3D_Part)
        ParentPart = parent_part
    End Sub
    Public Sub LoadFromModelDoc(Optional ByVal partmodeldoc As SldWorks.ModelDoc2 = Nothing)

    End Sub
End Class

''' <summary>
''' Holds one named, measured value of a parent part. UpdateProperty refreshes the value from a
''' model sensor that SetSensor must supply first.
''' </summary>
Public Class c3D_PartProperty
    Private tparentpart As c3D_Part = Nothing

    Private tname As String
    Private tval As Double
    Private tunits As String
    Private tsensor As SldWorks.Sensor
    Public Volume As Double
    Public SurfaceArea As Double

    Public Sub New(ByRef parent_part As c3D_Part)
        tparentpart = parent_part
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return tname
        End Get
    End Property
    ''' <summary>
    ''' The value is stored as a Double and converted to String on read.
    ''' </summary>
    Public ReadOnly Property Value As String
        Get
            Return tval
        End Get
    End Property
    Public ReadOnly Property Units As String
        Get
            Return tunits
        End Get
    End Property

    Public Sub SetName(ByRef propertyname As String)
        tname = propertyname
    End Sub
    Public Sub SetValue(ByRef property_value As Double)
        tval = property_value
    End Sub
    Public Sub SetUnits(ByRef units As String)
        tunits = units
    End Sub
    Public Sub SetSensor(ByRef sensor As SldWorks.Sensor)
        tsensor = sensor
    End Sub

    ''' <summary>
    ''' Updates the sensor before reading its data, so the value reflects the current geometry. The
    ''' sensor's feature data must be dimension sensor data.
    ''' </summary>
    Public Sub UpdateProperty()
        Dim dsd As SldWorks.DimensionSensorData

        tsensor.UpdateSensor()
        dsd = tsensor.GetSensorFeatureData
        Dim value As Double = dsd.SensorValue * 39.3701 ' converts the sensor value from meters to inches
        SetValue(value)
    End Sub

    Public ReadOnly Property ParentPart As c3D_Part
        Get
            Return tparentpart
        End Get
    End Property


End Class
