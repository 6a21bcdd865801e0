' Holds a growable array of material databases and fills it from one of two sources: the host CAD
' application's material files, parsed from XML down to groups, materials and their sub-elements,
' or a cached text file of databases saved from the online materials service. LoadFromC3D
' downloads that text, writes it with an update stamp to the cache file, then calls
' LoadFromC3DFile to rebuild the collection from it. Reconcile compares a locally loaded
' collection with the cached one level by level (database, group, material) by name. It sets match
' flags on both sides and copies the service's ids and GUIDs onto the local objects.
Imports System.Xml

Public Class c3D_MaterialsDatabaseCollection
    ''' <summary>
    ''' Stays Nothing until the first AddDatabase call, so each reader must check for Nothing before
    ''' looping.
    ''' </summary>
    Public MaterialsDatabases() As c3D_MaterialsDatabase
    ''' <summary>
    ''' Filled only by LoadFromC3DFile with the text found between the update tags of the cache
    ''' file.
    ''' </summary>
    Public LastUpdated As String = ""
    ''' <summary>
    ''' Grows the array by one slot per call and appends at the end, so databases keep their load
    ''' order. The same object can be added twice.
    ''' </summary>
    Public Sub AddDatabase(ByRef materialsdatabase As c3D_MaterialsDatabase)
        If MaterialsDatabases Is Nothing Then
            ReDim MaterialsDatabases(0)
            MaterialsDatabases(0) = materialsdatabase
        Else
            ' ReDim Preserve allocates a new array one element longer and copies the old contents.
            ' For example, a UBound of 2 becomes 3, and the new database goes into index 3.
            ReDim Preserve MaterialsDatabases(UBound(MaterialsDatabases) + 1)
            MaterialsDatabases(UBound(MaterialsDatabases)) = materialsdatabase
        End If
    End Sub
    ''' <summary>
    ''' Concatenates the same-named matches from every database, in database order. It returns
    ''' Nothing, not an empty array, when there are no databases or no database has a match.
    ''' </summary>
    Public Function SearchByName(ByRef materialname As String) As c3D_Material()
        Dim results() As c3D_Material = Nothing
        If Me.MaterialsDatabases Is Nothing Then Return results

        For Each materialdatabase In Me.MaterialsDatabases
            Dim SameNamedMaterials() As c3D_Material = materialdatabase.SearchByName(materialname)
            If Not SameNamedMaterials Is Nothing Then
                If results Is Nothing Then
                    ' The first non-empty result is used as is. A later ReDim Preserve makes a new
                    ' array, so the array a database returned is never lengthened.
                    results = SameNamedMaterials
                Else
                    Dim lastIndex As Integer = UBound(results)
                    ' The new upper bound is the old one plus the incoming count. With results
                    ' holding 2 items (UBound 1) and 3 new ones (UBound 2), point = 1 + 2 + 1 = 4,
                    ' and the loop fills indices 2 to 4.
                    Dim point As Integer = lastIndex + UBound(SameNamedMaterials) + 1
                    ReDim Preserve results(point)
                    For i = 0 To UBound(SameNamedMaterials)
                        results(lastIndex + 1 + i) = SameNamedMaterials(i)
                    Next
                End If
            End If

        Next
        Return results
    End Function
    ''' <summary>
    ''' Only databases whose name equals dbasename, ignoring case, are searched. How the material
    ''' name is matched is left to each database's own ReturnByName. The result is Nothing when
    ''' nothing matches.
    ''' </summary>
    Public Function ReturnByName(ByRef materialname As String, ByRef dbasename As String) As c3D_Material
        ReturnByName = Nothing
        If Me.MaterialsDatabases Is Nothing Then Exit Function

        For Each materialdatabase In Me.MaterialsDatabases

            ' Both names are lower-cased, so the case of either does not matter.
            If LCase(materialdatabase.Name) = LCase(dbasename) Then
                ReturnByName = materialdatabase.ReturnByName(materialname)
                ' If several databases share the name, the search moves on to the next one when
                ' this one has no such material, and stops at the first hit.
                If Not ReturnByName Is Nothing Then Exit Function
            End If

        Next
    End Function
    ''' <summary>
    ''' Appends one database per material file the host application reports, without clearing what
    ''' is already loaded. Per-material progress is shown on the status bar while parsing, and the
    ''' bar is cleared once all files are done.
    ''' </summary>
    Public Sub LoadFromSW(ByRef swaddin As SwAddin)
        Dim swMaterialsDatabases() As String = swaddin.SwApp.GetMaterialDatabases()
        If Not swMaterialsDatabases Is Nothing Then
            For Each dbasefile In swMaterialsDatabases
                ' Each file has its own Try, so a missing or malformed file is written to the
                ' debug output and skipped. A database is added only when its whole file parses,
                ' so a partly read file never shows up.
                Try

                    Dim swmaterialsdatabase As New c3D_MaterialsDatabase
                    swmaterialsdatabase.fullfilename = dbasefile
                    Dim filenamep() As String = Split(dbasefile, "\")
                    ' The name is the last path segment with ".sldmat" removed. For example,
                    ' "C:\mats\custom.sldmat" gives "custom".
                    swmaterialsdatabase.Name = filenamep(UBound(filenamep)).Replace(".sldmat", "")
                    Dim dbaseXML As New XmlDocument
                    dbaseXML.Load(dbasefile)
                    ' Only direct children of the root named "classification" become groups. Any
                    ' other element, "curves" among them, is passed over.
                    For Each matnode As XmlNode In dbaseXML.DocumentElement.ChildNodes
                        If matnode.Name = "curves" Then Continue For
                        If matnode.Name <> "classification" Then Continue For

                        Dim swmaterialsgroup As New c3D_MaterialsGroup
                        ' A classification without a name attribute makes Value fail on Nothing.
                        ' That throws out of the whole file, which is then skipped.
                        swmaterialsgroup.GroupName = matnode.Attributes.GetNamedItem("name").Value

                        For Each matchildnode As XmlNode In matnode.ChildNodes
                            Dim swmaterial As c3D_Material = ProcessXMLMaterialNode(matchildnode, swaddin, swmaterialsdatabase.Name, swmaterialsgroup.GroupName)
                            ' Children that are not materials give Nothing and are left out of the
                            ' group.
                            If Not IsNothing(swmaterial) Then swmaterialsgroup.AddMaterial(swmaterial)
                        Next

                        swmaterialsdatabase.AddMaterialsGroup(swmaterialsgroup)
                    Next

                    Me.AddDatabase(swmaterialsdatabase)

                Catch ex As Exception
                    Debug.Write(ex.ToString)
                End Try
            Next
        End If
        swaddin.SetStatusBarText("")
    End Sub
    ''' <summary>
    ''' Builds a material from one XML element. Each attribute is read in its own empty Try, so a
    ''' missing attribute (GetNamedItem gives Nothing and .Value then throws) just leaves that field
    ''' at its default, and the rest still load.
    ''' </summary>
    Private Function ProcessXMLMaterialNode(ByRef matnode As XmlNode, ByRef useraddin As SwAddin, ByRef dbname As String, ByRef groupname As String) As c3D_Material
        ' A child that is no material, such as a comment, gives Nothing.
        If matnode.Name <> "material" Then Return Nothing
        ProcessXMLMaterialNode = New c3D_Material
        Try
            ProcessXMLMaterialNode.Name = matnode.Attributes.GetNamedItem("name").Value
        Catch
        End Try
        ' The status text is built after the name is read, so a material without a name shows an
        ' empty name here.
        useraddin.SetStatusBarText("telveTro | Processing " & dbname & " \ " & groupname & " \ " & ProcessXMLMaterialNode.Name & "...")
        Try
            ProcessXMLMaterialNode.description = matnode.Attributes.GetNamedItem("description").Value
        Catch
        End Try
        Try
            ProcessXMLMaterialNode.matid = matnode.Attributes.GetNamedItem("matid").Value
        Catch
        End Try
        Try
            ProcessXMLMaterialNode.envdata = matnode.Attributes.GetNamedItem("envdata").Value
        Catch
        End Try
        Try
            ProcessXMLMaterialNode.appdata = matnode.Attributes.GetNamedItem("appdata").Value
        Catch
        End Try
        Try
            ProcessXMLMaterialNode.propertysource = matnode.Attributes.GetNamedItem("propertysource").Value
        Catch
        End Try

        ' Child elements are dispatched by name, and unknown names are ignored. If an element
        ' repeats, the last one wins because each case overwrites the field. The sub-parsers get
        ' the material being built so their objects can refer back to it.
        For Each mnode As XmlNode In matnode.ChildNodes
            Select Case mnode.Name
                Case "physicalproperties"
                    ProcessXMLMaterialNode.physicalproperties = ProcessXMLMaterialPhysicalProperties(mnode)
                Case "shaders"
                    ProcessXMLMaterialNode.shaders = ProcessXML_Material_Shaders(ProcessXMLMaterialNode, mnode)
                Case "swatchcolor"
                    ProcessXMLMaterialNode.swatchcolor = ProcessXML_Material_SwatchColor(ProcessXMLMaterialNode, mnode)
                Case "xhatch"
                    ProcessXMLMaterialNode.xhatch = ProcessXML_Material_XHatch(ProcessXMLMaterialNode, mnode)
                Case "custom"
                    ProcessXMLMaterialNode.custom = ProcessXML_Material_Custom(mnode, ProcessXMLMaterialNode)
            End Select
        Next

    End Function
    ''' <summary>
    ''' Reads up to ten known property elements by name into matching fields. Iterating the node
    ''' itself walks its child nodes.
    ''' </summary>
    Private Function ProcessXMLMaterialPhysicalProperties(ByRef physpropnode As XmlNode) As c3D_Material_PhysicalProperties
        ProcessXMLMaterialPhysicalProperties = New c3D_Material_PhysicalProperties
        For Each physprop As XmlNode In physpropnode
            Select Case physprop.Name
                Case "EX"
                    Dim hasError As Boolean = False
                    Dim exprop As New c3D_Material_PhysicalProperty
                    Try
                        exprop.displayname = physprop.Attributes.GetNamedItem("displayname").Value
                    Catch
                        hasError = True
                    End Try
                    Try
                        exprop.value = physprop.Attributes.GetNamedItem("value").Value
                    Catch
                        hasError = True
                    End Try
                    ' A property is stored only when both displayname and value are present.
                    ' Otherwise the field keeps whatever the new properties object started with.
                    If Not hasError Then ProcessXMLMaterialPhysicalProperties.EX = exprop
                Case "NUXY"
                    Dim hasError As Boolean = False
                    Dim nuxy As New c3D_Material_PhysicalProperty
                    Try
                        nuxy.displayname = physprop.Attributes.GetNamedItem("displayname").Value
                    Catch
                        hasError = True
                    End Try
                    Try
                        nuxy.value = physprop.Attributes.GetNamedItem("value").Value
                    Catch
                        hasError = True
                    End Try
                    If Not hasError Then ProcessXMLMaterialPhysicalProperties.NUXY = nuxy
                Case "GXY"
                    Dim hasError As Boolean = False
                    Dim gxy As New c3D_Material_PhysicalProperty
                    Try
                        gxy.displayname = physprop.Attributes.GetNamedItem("displayname").Value
                    Catch
                        hasError = True
                    End Try
                    Try
                        gxy.value = physprop.Attributes.GetNamedItem("value").Value
                    Catch
                        hasError = True
                    End Try
                    If Not hasError Then ProcessXMLMaterialPhysicalProperties.GXY = gxy
                Case "DENS"
                    Dim hasError As Boolean = False
                    Dim dens As New c3D_Material_PhysicalProperty
                    Try
                        dens.displayname = physprop.Attributes.GetNamedItem("displayname").Value
                    Catch
                        hasError = True
                    End Try
                    Try
                        dens.value = physprop.Attributes.GetNamedItem("value").Value
                    Catch
                        hasError = True
                    End Try
                    If Not hasError Then ProcessXMLMaterialPhysicalProperties.DENS = dens
                Case "KX"
                    Dim hasError As Boolean = False
                    Dim kx As New c3D_Material_PhysicalProperty
                    Try
                        kx.displayname = physprop.Attributes.GetNamedItem("displayname").Value
                    Catch
                        hasError = True
                    End Try
                    Try
                        kx.value = physprop.Attributes.GetNamedItem("value").Value
                    Catch
                        hasError = True
                    End Try
                    If Not hasError Then ProcessXMLMaterialPhysicalProperties.KX = kx
                Case "C"
                    Dim hasError As Boolean = False
                    Dim c As New c3D_Material_PhysicalProperty
                    Try
                        c.displayname = physprop.Attributes.GetNamedItem("displayname").Value
                    Catch
                        hasError = True
                    End Try
                    Try
                        c.value = physprop.Attributes.GetNamedItem("value").Value
                    Catch
                        hasError = True
                    End Try
                    If Not hasError Then ProcessXMLMaterialPhysicalProperties.C = c
                Case "SIGXT"
                    Dim hasError As Boolean = False
                    Dim sigxt As New c3D_Material_PhysicalProperty
                    Try
                        sigxt.displayname = physprop.Attributes.GetNamedItem("displayname").Value
                    Catch
                        hasError = True
                    End Try
                    Try
                        sigxt.value = physprop.Attributes.GetNamedItem("value").Value
                    Catch
                        hasError = True
                    End Try
                    If Not hasError Then ProcessXMLMaterialPhysicalProperties.SIGXT = sigxt
                Case "SIGYLD"
                    Dim hasError As Boolean = False
                    Dim sigyld As New c3D_Material_PhysicalProperty
                    Try
                        sigyld.displayname = physprop.Attributes.GetNamedItem("displayname").Value
                    Catch
                        hasError = True
                    End Try
                    Try
                        sigyld.value = physprop.Attributes.GetNamedItem("value").Value
                    Catch
                        hasError = True
                    End Try
                    If Not hasError Then ProcessXMLMaterialPhysicalProperties.SIGYLD = sigyld
                Case "ALPX"
                    Dim hasError As Boolean = False
                    Dim alpx As New c3D_Material_PhysicalProperty
                    Try
                        alpx.displayname = physprop.Attributes.GetNamedItem("displayname").Value
                    Catch
                        hasError = True
                    End Try
                    Try
                        alpx.value = physprop.Attributes.GetNamedItem("value").Value
                    Catch
                        hasError = True
                    End Try
                    If Not hasError Then ProcessXMLMaterialPhysicalProperties.ALPX = alpx
                Case "RK"
                    Dim hasError As Boolean = False
                    Dim rk As New c3D_Material_PhysicalProperty
                    Try
                        rk.displayname = physprop.Attributes.GetNamedItem("displayname").Value
                    Catch
                        hasError = True
                    End Try
                    Try
                        rk.value = physprop.Attributes.GetNamedItem("value").Value
                    Catch
                        hasError = True
                    End Try
                    If Not hasError Then ProcessXMLMaterialPhysicalProperties.RK = rk
            End Select
        Next
    End Function
    ''' <summary>
    ''' Handles the three known shader kinds, and each new shader object is built with a reference
    ''' to its material. Other child elements are ignored, and a repeated kind overwrites the
    ''' earlier one.
    ''' </summary>
    Private Function ProcessXML_Material_Shaders(ByRef parent_material As c3D_Material, ByRef shadersnode As XmlNode) As c3D_Material_Shaders
        ProcessXML_Material_Shaders = New c3D_Material_Shaders(parent_material)
        For Each shader As XmlNode In shadersnode
            Select Case shader.Name
                Case "pwshader2"
                    ProcessXML_Material_Shaders.pwshader2 = ProcessXML_Material_Shader_PWShader2(parent_material, shader)
                Case "cgshader2"
                    ProcessXML_Material_Shaders.cgshader2 = ProcessXML_Material_Shader_CGShader2(parent_material, shader)
                Case "swtexture"
                    ProcessXML_Material_Shaders.swtexture = ProcessXML_Material_Shader_SWTexture(parent_material, shader)
            End Select
        Next
    End Function
    Private Function ProcessXML_Material_Shader_PWShader2(ByRef parent_material As c3D_Material, ByRef pwshadernode As XmlNode) As c3D_Material_Shader_PWShader2
        ProcessXML_Material_Shader_PWShader2 = New c3D_Material_Shader_PWShader2(parent_material)
        Try
            ProcessXML_Material_Shader_PWShader2.Name = pwshadernode.Attributes.GetNamedItem("name").Value
        Catch
        End Try
        Try
            ' The attribute text is assigned straight to the field. If the field is not a string
            ' and the text cannot be converted, the throw is caught and the field stays at its
            ' default.
            ProcessXML_Material_Shader_PWShader2.isNewShader = pwshadernode.Attributes.GetNamedItem("isNewShader").Value
        Catch
        End Try
        Try
            ProcessXML_Material_Shader_PWShader2.Path = pwshadernode.Attributes.GetNamedItem("path").Value
        Catch
        End Try
    End Function
    Private Function ProcessXML_Material_Shader_CGShader2(ByRef parent_material As c3D_Material, ByRef cgshadernode As XmlNode) As c3D_Material_Shader_CGShader2
        ProcessXML_Material_Shader_CGShader2 = New c3D_Material_Shader_CGShader2(parent_material)
        Try
            ProcessXML_Material_Shader_CGShader2.Name = cgshadernode.Attributes.GetNamedItem("name").Value
        Catch
        End Try
        Try
            ' The XML attribute is spelled "ignorescolor" in lower case. GetNamedItem matches
            ' names exactly, so other casing reads as missing.
            ProcessXML_Material_Shader_CGShader2.IgnoresColor = cgshadernode.Attributes.GetNamedItem("ignorescolor").Value
        Catch
        End Try
    End Function
    Private Function ProcessXML_Material_Shader_SWTexture(ByRef parent_material As c3D_Material, ByRef swtexturenode As XmlNode) As c3D_Material_Shader_SWTexture
        ProcessXML_Material_Shader_SWTexture = New c3D_Material_Shader_SWTexture(parent_material)
        Try
            ProcessXML_Material_Shader_SWTexture.Path = swtexturenode.Attributes.GetNamedItem("path").Value
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Reads the RGB attribute and then the optical child. The swatch object is passed down so the
    ''' optical settings can refer back to their swatch.
    ''' </summary>
    Private Function ProcessXML_Material_SwatchColor(ByRef parent_material As c3D_Material, ByRef swatchnode As XmlNode) As c3D_Material_SwatchColor
        ProcessXML_Material_SwatchColor = New c3D_Material_SwatchColor(parent_material)
        Try
            ProcessXML_Material_SwatchColor.RGB = swatchnode.Attributes.GetNamedItem("RGB").Value
        Catch
        End Try

        For Each swnode As XmlNode In swatchnode
            Select Case swnode.Name
                ' The match uses the full prefixed element name, so the element must use exactly
                ' this prefix to be picked up.
                Case "sldcolorswatch:Optical"
                    ProcessXML_Material_SwatchColor.SWColorSwatchOptical = ProcessXML_Material_SwatchColor_Optical(ProcessXML_Material_SwatchColor, swnode)
            End Select
        Next

    End Function
    ''' <summary>
    ''' Each of the six optical attributes is optional on its own. A missing or unconvertible one
    ''' leaves only that field unset.
    ''' </summary>
    Private Function ProcessXML_Material_SwatchColor_Optical(ByRef parent_swatch As c3D_Material_SwatchColor, ByRef optnode As XmlNode) As c3D_Material_SwatchColor_Optical
        ProcessXML_Material_SwatchColor_Optical = New c3D_Material_SwatchColor_Optical(parent_swatch)
        Try
            ProcessXML_Material_SwatchColor_Optical.Ambient = optnode.Attributes.GetNamedItem("Ambient").Value
        Catch
        End Try
        Try
            ProcessXML_Material_SwatchColor_Optical.Transparency = optnode.Attributes.GetNamedItem("Transparency").Value
        Catch
        End Try
        Try
            ProcessXML_Material_SwatchColor_Optical.Diffuse = optnode.Attributes.GetNamedItem("Diffuse").Value
        Catch
        End Try
        Try
            ProcessXML_Material_SwatchColor_Optical.Specularity = optnode.Attributes.GetNamedItem("Specularity").Value
        Catch
        End Try
        Try
            ProcessXML_Material_SwatchColor_Optical.Shininess = optnode.Attributes.GetNamedItem("Shininess").Value
        Catch
        End Try
        Try
            ProcessXML_Material_SwatchColor_Optical.Emission = optnode.Attributes.GetNamedItem("Emission").Value
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Reads name, angle and scale one at a time. A missing attribute leaves its field at the
    ''' default without affecting the others.
    ''' </summary>
    Private Function ProcessXML_Material_XHatch(ByRef parent_material As c3D_Material, ByRef xhatchnode As XmlNode) As c3D_Material_XHatch
        ProcessXML_Material_XHatch = New c3D_Material_XHatch(parent_material)
        Try
            ProcessXML_Material_XHatch.Name = xhatchnode.Attributes.GetNamedItem("name").Value
        Catch

        End Try

        Try
            ProcessXML_Material_XHatch.Angle = xhatchnode.Attributes.GetNamedItem("angle").Value
        Catch

        End Try

        Try
            ProcessXML_Material_XHatch.Scale = xhatchnode.Attributes.GetNamedItem("scale").Value
        Catch

        End Try

    End Function
    ''' <summary>
    ''' The function result is set to Nothing and no other value is assigned to it, so its effect is
    ''' the GUID it writes onto the material passed in.
    ''' </summary>
    Private Function ProcessXML_Material_Custom(ByRef customnode As XmlNode, ByRef material As c3D_Material) As c3D_Material_Custom
        ProcessXML_Material_Custom = Nothing
        For Each subnode As XmlNode In customnode
            Select Case subnode.Name

                Case "prop"
                    Try
                        ' All four attributes are read before the name is checked. A "prop" that
                        ' lacks description or units therefore throws before the GUID line, and
                        ' that GUID is not set.
                        Dim propname As String = subnode.Attributes.GetNamedItem("name").Value
                        Dim propdesc As String = subnode.Attributes.GetNamedItem("description").Value
                        Dim propvalue As String = subnode.Attributes.GetNamedItem("value").Value
                        Dim propunits As String = subnode.Attributes.GetNamedItem("units").Value

                        ' Only the property named exactly "c3D" counts. If several exist, the last
                        ' one read sets the GUID.
                        If propname = "c3D" Then material.GUID = propvalue

                    Catch

                    End Try

            End Select
        Next
    End Function
    ''' <summary>
    ''' Hands each database to its own SaveToDesktop in array order.
    ''' </summary>
    Public Sub SaveToDesktop(ByRef useraddin As SwAddin)
        For Each matsdbase In Me.MaterialsDatabases
            matsdbase.SaveToDesktop(useraddin)
        Next
    End Sub
    ''' <summary>
    ''' Does nothing when the collection is empty. Otherwise each database writes itself through the
    ''' given connection.
    ''' </summary>
    Public Sub SaveToC3D(ByRef wwconn As c3D_Connection, ByRef useraddin As SwAddin)
        If Not Me.MaterialsDatabases Is Nothing Then
            For Each mdbase In Me.MaterialsDatabases
                mdbase.SaveToC3D(wwconn, useraddin)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clears the collection first, because LoadFromC3DFile only appends. If the download or the
    ''' write fails, the exception is swallowed, the collection stays empty and the cache file on
    ''' disk is left as it was.
    ''' </summary>
    Public Sub LoadFromC3D(ByRef c3d_conn As c3D_Connection)
        Me.MaterialsDatabases = Nothing
        Try
            Dim connstring As String = "https://api.materials-service.example/SolidWorks/4_2/material/return_user_materials.php?u=" & c3d_conn.UserID
            Dim mats As String = c3d_conn.DownloadURL(connstring)
            Dim fname As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\telveTro\SolidWorks\c3D_materials.txt"
            Dim writetext As New System.IO.StreamWriter(fname)
            ' Date.Now becomes text in the current culture's format. That exact text comes back
            ' later as LastUpdated and is used to strip the tag.
            writetext.WriteLine("<updated>" & Date.Now & "</updated>")
            writetext.WriteLine(mats)
            writetext.Close()
            ' Re-reads the file just written, so a live download and a later offline start go
            ' through the same parsing.
            LoadFromC3DFile()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends the databases found in the cache file to the collection. A missing or unreadable
    ''' file leaves the collection and LastUpdated untouched.
    ''' </summary>
    Public Sub LoadFromC3DFile()
        Dim fname As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\telveTro\SolidWorks\c3D_materials.txt"
        Dim mats As String
        Try
            mats = My.Computer.FileSystem.ReadAllText(fname)
        Catch ex As Exception
            Exit Sub
        End Try

        ' Takes the text between the first update tags. For "<updated>X</updated>" followed by the
        ' databases, this gives "X". A file with no "<updated>" tag throws here, outside any Try,
        ' to the caller.
        Me.LastUpdated = Split(Split(mats, "<updated>")(1), "</updated>")(0)
        ' Removing the stamp keeps it out of the first database's text handed to the parser.
        mats = mats.Replace("<updated>" & Me.LastUpdated & "</updated>", "")
        Try
            ' Splitting on the closing tag gives one piece per database plus what follows the last
            ' tag. For
            ' "<materials_database>A</materials_database><materials_database>B</materials_database>",
            ' followed by a line break, the pieces are "<materials_database>A",
            ' "<materials_database>B" and the line break.
            Dim matsdatabases() As String = Split(mats, "</materials_database>")
            For Each matsdbase In matsdatabases
                ' The trailing piece after the last closing tag is only whitespace and is skipped.
                If matsdbase.Trim = "" Then Continue For
                matsdbase = matsdbase.Replace("<materials_database>", "")
                Dim nmatsdbase As New c3D_MaterialsDatabase
                ' How a database's text is parsed is left to the database class. If it throws, the
                ' outer Catch ends the loop, and the databases already added stay.
                nmatsdbase.LoadFromC3DFile(matsdbase)
                Me.AddDatabase(nmatsdbase)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Compares this collection with the service's databases. When none are passed in, a fresh
    ''' collection is built from the cache file; its match flags are set during the comparison but
    ''' the object is not kept.
    ''' </summary>
    Public Sub Reconcile(ByRef useraddin As SwAddin, Optional ByVal c3dmats As c3D_MaterialsDatabaseCollection = Nothing)
        If c3dmats Is Nothing Then
            c3dmats = New c3D_MaterialsDatabaseCollection
            c3dmats.LoadFromC3DFile()
        End If
        ReconcileMaterialsLists(Me, c3dmats)
    End Sub
    ''' <summary>
    ''' The first pass clears the match state at every level of the local collection so that results
    ''' of an earlier run do not remain. The flags on the service side are not cleared here.
    ''' </summary>
    Public Sub ReconcileMaterialsLists(ByRef swmats As c3D_MaterialsDatabaseCollection, ByRef c3dmats As c3D_MaterialsDatabaseCollection)
        If Not swmats.MaterialsDatabases Is Nothing Then
            For Each mdbase In swmats.MaterialsDatabases
                ' c3d_identical is cleared at every level here.
                mdbase.c3d_match = False : mdbase.c3d_id = Nothing : mdbase.c3d_identical = False
                If Not mdbase.MaterialsGroups Is Nothing Then
                    For Each mgrp In mdbase.MaterialsGroups
                        mgrp.c3d_match = False : mgrp.c3d_id = Nothing : mgrp.c3d_identical = False
                        If Not mgrp.Materials Is Nothing Then
                            For Each mat In mgrp.Materials
                                mat.c3d_match = False : mat.c3d_identical = False : mat.c3d_id = Nothing
                            Next
                        End If
                    Next
                End If
            Next
        End If

        If Not swmats.MaterialsDatabases Is Nothing Then
            ' The second pass matches each local database against the service's list.
            For Each mdbase In swmats.MaterialsDatabases
                ReconcileMaterialsLists_Database(mdbase, c3dmats)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Database names are compared with plain =, which is case-sensitive unlike ReturnByName. Only
    ''' the first service database with an equal name is used, and local groups are only visited for
    ''' a database that matched.
    ''' </summary>
    Public Sub ReconcileMaterialsLists_Database(ByRef swdbase As c3D_MaterialsDatabase, ByRef c3dmats As c3D_MaterialsDatabaseCollection)
        If Not c3dmats.MaterialsDatabases Is Nothing Then
            For Each c3ddbase In c3dmats.MaterialsDatabases
                If c3ddbase.Name = swdbase.Name Then
                    ' The local database takes the service id, and the service copy is flagged so
                    ' the caller can tell which service databases have a local counterpart.
                    swdbase.c3d_match = True : swdbase.c3d_id = c3ddbase.c3d_id
                    c3ddbase.c3d_match = True
                    If Not swdbase.MaterialsGroups Is Nothing Then
                        For Each mgroup In swdbase.MaterialsGroups
                            ReconcileMaterialsLists_Group(mgroup, c3ddbase)
                        Next
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Matches a local group against the groups of the already matched service database by exact
    ''' group name. It stops at the first equal name and then descends into that group's materials.
    ''' </summary>
    Public Sub ReconcileMaterialsLists_Group(ByRef swgroup As c3D_MaterialsGroup, ByRef c3ddbase As c3D_MaterialsDatabase)
        If Not c3ddbase.MaterialsGroups Is Nothing Then
            For Each c3dgroup In c3ddbase.MaterialsGroups
                If c3dgroup.GroupName = swgroup.GroupName Then
                    swgroup.c3d_match = True : swgroup.c3d_id = c3dgroup.c3d_id
                    c3dgroup.c3d_match = True
                    If Not swgroup.Materials Is Nothing Then
                        For Each mat In swgroup.Materials
                            ReconcileMaterialsLists_Material(mat, c3dgroup)
                        Next
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Matching is by exact material name within the matched group only, so the same name in
    ''' another group or database never matches.
    ''' </summary>
    Public Sub ReconcileMaterialsLists_Material(ByRef swmat As c3D_Material, ByRef c3dgroup As c3D_MaterialsGroup)
        If Not c3dgroup.Materials Is Nothing Then
            For Each c3dmat In c3dgroup.Materials
                If c3dmat.Name = swmat.Name Then
                    ' The GUID from the service overwrites any GUID read from the material's
                    ' custom "c3D" property. The material's c3d_id stays Nothing, as set by the
                    ' reset pass.
                    swmat.c3d_match = True : swmat.GUID = c3dmat.GUID
                    c3dmat.c3d_match = True
                    Exit For
                End If
            Next
        End If
    End Sub
End Class
