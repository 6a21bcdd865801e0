' Holds one loaded model, either a root assembly or a root part, together with project-level name,
' description, ids and file names. LoadFromSWModel picks the root by document type and copies
' names and paths from it. Most other members ask the assembly first and fall back to the part.
' Loading does not clear the other root, so when both are set the assembly takes precedence. The
' end-of-list check and stepping to the minimum or next design go to the assembly alone.
Imports SwConst

Public Class c3D_Project

    Private tname As String
    Private tdesc As String
    Private tprojectid As String
    Public ProjectTag As String = Nothing  '  Search and Bing tag (up to 128?)
    Public RevisionID As String = Nothing   'revision/reference/version marker
    Public ProjectUnits As String = "m"

    Private tconfigurable As Boolean = False
    Private trootassy As c3D_Assembly
    Private trootpart As c3D_Part

    Private tfullfilename As String
    Private tfilename As String
    Private tfilepath As String

    Public ProjectModelID As String
    ''' <summary>
    ''' A new project starts with a placeholder name and description, which loading may replace.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        tname = "Unamed Project"
        tdesc = "telveTro project"
    End Sub

    Public Property ProjectID() As String
        Get
            Return tprojectid
        End Get
        Set(ByVal value As String)
            tprojectid = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return tname
        End Get
        Set(ByVal value As String)
            tname = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return tdesc
        End Get
        Set(ByVal value As String)
            tdesc = value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 when neither an assembly nor a part is loaded.
    ''' </summary>
    ReadOnly Property QtyDesigns(Optional ByVal toplevelonly As Boolean = True) As Integer
        Get
            If Not trootassy Is Nothing Then
                Return trootassy.QtyDesigns(toplevelonly)
            ElseIf Not trootpart Is Nothing Then
                Return trootpart.QtyDesigns
            End If
            Return 0
        End Get

    End Property

    Public Property Configurable() As Boolean
        Get
            Return tconfigurable
        End Get
        Set(ByVal value As Boolean)
            tconfigurable = value
        End Set
    End Property

    ReadOnly Property RootAssembly() As c3D_Assembly
        Get
            Return trootassy
        End Get
    End Property

    ReadOnly Property RootPart() As c3D_Part
        Get
            Return trootpart
        End Get
    End Property

    ReadOnly Property DesignVariables(Optional ByVal toplevelonly As Boolean = True) As c3D_DesignVariable()
        Get
            If Not trootassy Is Nothing Then
                Return trootassy.DesignVariables(toplevelonly)
            ElseIf Not trootpart Is Nothing Then
                Return trootpart.DesignVariables(toplevelonly)
            End If
            Return Nothing
        End Get
    End Property

    ReadOnly Property DesignVariable(ByVal varnum As String) As c3D_DesignVariable
        Get


            Return Nothing
        End Get
    End Property

    ReadOnly Property QtyVariables(Optional ByVal toplevelonly As Boolean = True) As Integer
        Get
            Dim tvarcount As Integer = 0
            If Not DesignVariables(toplevelonly) Is Nothing Then tvarcount = DesignVariables(toplevelonly).Length
            Return tvarcount
        End Get
    End Property

    ''' <summary>
    ''' With no root assembly, or a root assembly without a sub-assembly list, the count is 1, so a
    ''' single-part project gives AvgPartsPerAssembly 1 / 1 = 1. Otherwise each sub-assembly adds 1
    ''' for itself plus its own count.
    ''' </summary>
    ReadOnly Property QtyAssemblies(Optional ByVal toplevelonly As Boolean = True) As Integer
        Get
            Dim tasycount As Integer = 0
            If trootassy Is Nothing Then
                tasycount = 1
            Else

                If Not trootassy.SubAssemblies Is Nothing Then
                    For Each asy In trootassy.SubAssemblies
                        tasycount += 1
                        tasycount += asy.QtyAssemblies
                    Next
                Else
                    tasycount = 1
                End If
            End If
            Return tasycount
        End Get
    End Property

    ''' <summary>
    ''' Adds the part counts of all sub-assemblies, the root assembly's direct parts and 1 for a
    ''' root part. An assembly with 3 direct parts and one sub-assembly reporting 2 gives 5.
    ''' </summary>
    ReadOnly Property QtyParts(Optional ByVal toplevelonly As Boolean = True) As Integer
        Get
            Dim tpartcount As Integer = 0
            If Not trootassy Is Nothing Then

                If Not trootassy.SubAssemblies Is Nothing Then
                    For Each asy In trootassy.SubAssemblies
                        tpartcount += asy.QtyParts
                    Next
                End If

                If Not trootassy.Parts Is Nothing Then
                    For Each part In trootassy.Parts
                        tpartcount += 1
                    Next
                End If

            End If
            If Not trootpart Is Nothing Then tpartcount += 1  'single part file
            Return tpartcount
        End Get
    End Property

    ReadOnly Property AvgPartsPerAssembly(Optional ByVal toplevelonly As Boolean = True) As Integer
        Get
            Dim tpartcount As Integer
            tpartcount = QtyParts(toplevelonly)
            Dim tasycount As Integer
            tasycount = QtyAssemblies(toplevelonly)
            ' "/" divides as Double, and the Integer result rounds half to even. So 7 parts over 2
            ' assemblies gives 4, and 5 over 2 gives 2.
            Return tpartcount / tasycount
        End Get
    End Property

    ''' <summary>
    ''' Reads the root assembly directly, so an assembly must be loaded; a part-only project has no
    ''' root assembly.
    ''' </summary>
    ReadOnly Property EndOfDesignList As Boolean
        Get

            Return trootassy.EndOfDesignList

        End Get
    End Property

    Public Sub SetFullFilepath(ByRef fullfilename As String)
        tfullfilename = fullfilename
    End Sub

    ReadOnly Property FullFilename() As String
        Get
            Return tfullfilename
        End Get
    End Property

    ReadOnly Property Filename() As String
        Get
            Return tfilename
        End Get
    End Property

    ReadOnly Property Filepath As String
        Get
            Return tfilepath
        End Get
    End Property

    ''' <summary>
    ''' Only assembly and part documents are handled; any other type leaves the project unchanged.
    ''' For an assembly, overwrite_admin decides whether its name and description replace the
    ''' project's, while a part always replaces them. The full file name is set to the same value as
    ''' the file name.
    ''' </summary>
    Public Sub LoadFromSWModel(ByVal swmodel As SldWorks.ModelDoc2, ByRef matdbs As c3D_MaterialsDatabaseCollection, Optional ByVal overwrite_admin As Boolean = True)
        Select Case swmodel.GetType

            Case swDocumentTypes_e.swDocASSEMBLY
                trootassy = New c3D_Assembly(Me, Nothing)
                trootassy.LoadFromModelDoc(swmodel, "", matdbs)

                If overwrite_admin = True Then
                    tname = trootassy.Name 'overwrite the project level with the toplevel entry
                    tdesc = trootassy.Description
                End If
                tfilename = trootassy.FileName
                tfullfilename = tfilename
                tfilepath = trootassy.Filepath

            Case swDocumentTypes_e.swDocPART

                trootpart = New c3D_Part(Me, Nothing)
                trootpart.LoadFromModelDoc(swmodel, matdbs)
                tname = trootpart.Name  'overwrite the project level with the toplevel entry
                tdesc = trootpart.Description
                tfilename = trootpart.FileName
                tfullfilename = tfilename
                tfilepath = trootpart.Filepath

        End Select

    End Sub


    ''' <summary>
    ''' Writes into a per-model folder under the system temp directory and creates the folder when
    ''' it is missing, so model id 42 gives &lt;temp&gt;\c3D_42\42.stl. The path is returned even
    ''' when no root is loaded and nothing was written.
    ''' </summary>
    Public Function SaveModelToSTL(ByVal modelid As String) As String


        Dim ftemp As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & "c3D_" & modelid & "\"

        If Not IO.Directory.Exists(ftemp) Then IO.Directory.CreateDirectory(ftemp)
        Dim fulldir As String = ftemp & modelid & ".stl"

        If Not trootassy Is Nothing Then
            trootassy.SaveAs(fulldir)
        ElseIf Not trootpart Is Nothing Then
            trootpart.SaveAs(fulldir)
        End If
        Return fulldir
    End Function

    Public Sub SaveDataToSWFile()
    End Sub

    ''' <summary>
    ''' False asks for the sub-levels to be rebuilt as well, not just the top level.
    ''' </summary>
    Public Sub RebuildModel()

        If Not trootassy Is Nothing Then
            trootassy.ModelDoc.ForceRebuild3(False)
        ElseIf Not trootpart Is Nothing Then
            trootpart.ModelDoc.ForceRebuild3(False)
        End If
    End Sub

    ''' <summary>
    ''' Checks the root part first, then searches the assembly. Returns Nothing when neither holds
    ''' the component name.
    ''' </summary>
    Public Function ReturnPartByComponentName(ByRef component_name As String) As c3D_Part

        Dim lpart As c3D_Part = Nothing

        If Not Me.RootPart Is Nothing Then
            If Me.RootPart.ComponentReferenceName = component_name Then
                Return Me.RootPart
            End If
        End If

        If Not Me.RootAssembly Is Nothing Then
            lpart = Me.RootAssembly.ReturnPartByComponentName(component_name)
            If Not lpart Is Nothing Then Return lpart
        End If

        Return lpart
    End Function

    ''' <summary>
    ''' Skips a missing assembly, unlike SetModelToMin and SetModelToNext, which need an assembly to
    ''' be loaded.
    ''' </summary>
    Public Sub SetModelToDefault()
        If Not trootassy Is Nothing Then trootassy.SetModelToDefault()
    End Sub

    Public Sub SetModelToMin()
        trootassy.SetModelToMin()
    End Sub

    Public Sub SetModelToNext()
        trootassy.SetModelToNext()

    End Sub

    ''' <summary>
    ''' Checks the root part's name first, then the assembly's parts. Returns Nothing when neither
    ''' matches.
    ''' </summary>
    Public Function GetPartByName(ByRef partname As String) As c3D_Part
        If Not trootpart Is Nothing Then
            If trootpart.Name = partname Then
                Return trootpart
            End If
        End If
        If Not trootassy Is Nothing Then
            Dim lpart As c3D_Part = trootassy.GetPartByName(partname)
            If Not lpart Is Nothing Then Return lpart

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Each flag clears its group on its own. Clearing models drops both roots, so afterwards
    ''' QtyDesigns and QtyParts give 0 and DesignVariables gives Nothing.
    ''' </summary>
    Public Sub ClearProject(Optional ByRef admininfo As Boolean = True, Optional ByRef models As Boolean = True, Optional ByRef materials As Boolean = True)


        If admininfo = True Then
            ''clear admin information
            Me.tname = ""
            Me.tdesc = ""
            Me.tprojectid = ""
            Me.ProjectTag = Nothing
            Me.RevisionID = Nothing

            Me.tfullfilename = ""
            Me.tfilename = ""
            Me.tfilepath = ""

            Me.tconfigurable = False
        End If

        If models = True Then
            ''clear model and design information
            trootassy = Nothing
            trootpart = Nothing
        End If

    End Sub

End Class
