''' <summary>
''' Holds a named set of material groups and moves it between three forms: a tagged text reply read
''' by LoadFromC3DFile, a server record created by SaveToC3D, and a .sldmat material file written by
''' SaveToDesktop. Groups join through AddMaterialsGroup, which points each group back at this
''' object, so the group save methods can read the database name and the server id stored here. Name
''' lookups go to every group in array order. On the server path this object must be saved before
''' its groups, because the groups send its c3d_id as their parent id. Once an id is held, c3d_match
''' makes later SaveToC3D calls return without doing anything.
''' </summary>
Public Class c3D_MaterialsDatabase
    ''' <summary>
    ''' This name is used as the server record name, in the status text and as the default file
    ''' name. Its characters therefore reach both the request, where they are URL-encoded, and the
    ''' path check in SaveToDesktop.
    ''' </summary>
    Public Name As String
    Public filename As String
    Public filepath As String
    ''' <summary>
    ''' Target path for SaveToDesktop. When it is empty, that method fills it with a default path
    ''' built from Name and keeps it for later saves.
    ''' </summary>
    Public fullfilename As String
    ''' <summary>
    ''' Becomes True only when SaveToC3D receives a non-empty id. While it is True, SaveToC3D
    ''' returns before contacting the server.
    ''' </summary>
    Public c3d_match As Boolean = False
    ''' <summary>
    ''' Server-side id, read from the first &lt;id&gt; tag by LoadFromC3DFile or from the SaveToC3D
    ''' reply. Groups send it as their parent id.
    ''' </summary>
    Public c3d_id As String
    Public c3d_identical As Boolean = False
    ''' <summary>
    ''' Stays Nothing until the first group is added, then grows by one slot per AddMaterialsGroup
    ''' call, so every reader checks for Nothing first.
    ''' </summary>
    Public MaterialsGroups() As c3D_MaterialsGroup

    ''' <summary>
    ''' Sets the back reference before storing the group, so the group's save methods can reach
    ''' ParentDatabase. Adding the same group twice stores it twice.
    ''' </summary>
    Public Sub AddMaterialsGroup(ByRef materials_group As c3D_MaterialsGroup)
        materials_group.ParentDatabase = Me
        If MaterialsGroups Is Nothing Then
            ReDim MaterialsGroups(0)
            MaterialsGroups(0) = materials_group
        Else
            ' ReDim Preserve copies the existing entries into an array whose bound is one larger.
            ' For example, bound 2 becomes 3 and the new group lands at index 3.
            ReDim Preserve MaterialsGroups(UBound(MaterialsGroups) + 1)
            MaterialsGroups(UBound(MaterialsGroups)) = materials_group
        End If
    End Sub

    ''' <summary>
    ''' Collects every material whose Name equals materialname across all groups, in group order and
    ''' then material order. It returns Nothing, not an empty array, when there are no groups or no
    ''' matches.
    ''' </summary>
    Public Function SearchByName(ByRef materialname As String) As c3D_Material()
        Dim materials_returned() As c3D_Material = Nothing
        If MaterialsGroups Is Nothing Then Return materials_returned
        For Each materials_group In MaterialsGroups
            Dim materials_acquired() As c3D_Material
            materials_acquired = materials_group.SearchByName(materialname)
            ' A group with no match returns Nothing and contributes nothing.
            If materials_acquired Is Nothing Then Continue For
            If materials_returned Is Nothing Then
                ' The first non-empty result becomes the starting array. The group builds a new
                ' array on each search, so growing this one later does not touch the group's own
                ' Materials.
                materials_returned = materials_acquired
            Else
                Dim old_bound As Integer = UBound(materials_returned)
                Dim new_bound As Integer
                ' Worked example: 2 results so far (bound 1) plus 3 new ones (bound 2) gives
                ' new_bound 1 + 2 + 1 = 4, a 5-slot array, and the loop fills slots 2 to 4.
                new_bound = old_bound + UBound(materials_acquired) + 1
                ReDim Preserve materials_returned(new_bound)
                For count1 = 0 To UBound(materials_acquired)
                    materials_returned(old_bound + 1 + count1) = materials_acquired(count1)
                Next
            End If
        Next
        Return materials_returned
    End Function

    ''' <summary>
    ''' Returns the first match, scanning groups in the order they were added and using each group's
    ''' first-match search. It returns Nothing when no group holds the name.
    ''' </summary>
    Public Function ReturnByName(ByRef materialname As String) As c3D_Material
        Dim material_returned As c3D_Material = Nothing
        If MaterialsGroups Is Nothing Then Return material_returned
        For Each materials_group As c3D_MaterialsGroup In MaterialsGroups
            material_returned = materials_group.ReturnByName(materialname)
            If Not (material_returned Is Nothing) Then Return material_returned
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Asks the server to create a record for this database and stores the id it returns. The
    ''' status text is shown even when the call is skipped because c3d_match is already True.
    ''' </summary>
    Public Sub SaveToC3D(ByRef wwconn As c3D_Connection, ByRef useraddin As SwAddin)
        useraddin.SetStatusBarText("[telveTro] Saving to webWORKS: " + Me.Name)
        If c3d_match = True Then
            Exit Sub
        End If
        Try
            Dim msg = "https://api.telvetro.com/SolidWorks/4_2/material/build_materials_database.php?"
            ' Only userid and the URL-encoded Name are sent, and DownloadURL returns the reply as
            ' text.
            msg = msg + "userid=" + wwconn.UserID
            msg = msg + "&name=" + System.Web.HttpUtility.UrlEncode(Me.Name)
            Dim message As String = wwconn.DownloadURL(msg)
            Dim identifier As String
            ' Takes the text between the first <materials_database_id> and the closing tag after
            ' it. If the opening tag is missing, indexing with (1) throws and the Catch prints the
            ' error. c3d_match then stays False, so a later call tries again.
            identifier = Split(Split(message,
                "<materials_database_id>")(1),
                "</materials_database_id>")(0)
            ' An empty id leaves c3d_id and c3d_match unchanged, so the next call sends the
            ' request again.
            If identifier <> "" Then
                c3d_id = identifier
                c3d_match = True
            End If
        Catch ex As Exception
            ' Failures, including errors raised by DownloadURL, are only printed to debug output,
            ' and the caller gets no signal.
            Debug.Print(ex.Message)
            Debug.Print(ex.Source)
            Debug.Print(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the whole library as one .sldmat XML file. The order is: header and namespaces, a
    ''' fixed curve, one classification per group through the group's SaveToDesktop, then a fixed
    ''' property table. An existing file at the path is overwritten.
    ''' </summary>
    Public Sub SaveToDesktop(ByRef useraddin As SwAddin)
        useraddin.SetStatusBarText("telveTro | Saving to desktop: " +
            Me.Name)
        ' In VB a Nothing string also equals "", so an unset path takes this branch too.
        If Me.fullfilename = "" Then
            Dim defaultsldmatpath As String
            defaultsldmatpath =
                "C:\ProgramData\SOLIDWORKS\SOLIDWORKS 2017\Custom Materials\"
            ' GetFullPath resolves segments such as .. in Name. Comparing the resolved target with
            ' the resolved folder rejects a Name like ..\x, which would land outside the folder,
            ' and this happens before any file is opened.
            Dim basefolder As String = System.IO.Path.GetFullPath(defaultsldmatpath)
            Dim targetfile As String = System.IO.Path.GetFullPath(defaultsldmatpath + Name + ".sldmat")
            If Not targetfile.StartsWith(basefolder, StringComparison.OrdinalIgnoreCase) Then
                Throw New System.IO.IOException("Material library name does not resolve to a file in the custom materials folder: " + Name)
            End If
            ' The path is stored, so later saves reuse it and skip this branch.
            fullfilename = defaultsldmatpath + Name + ".sldmat"
        End If
        ' This StreamWriter constructor creates or truncates the file and writes UTF-8, which
        ' matches the encoding declared in the header line.
        Dim objWriter As New System.IO.StreamWriter(Me.fullfilename)
        objWriter.Write("<?xml version=""1.0"" encoding=""utf-8"" standalone=""no""?>" +
            vbNewLine)
        objWriter.Write("<mstns:materials " +
            "xmlns:mstns=""http://www.solidworks.com/sldmaterials"" " +
            "xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"" " +
            "xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" " +
            "xmlns:schemaLocation=""http://matwebtest.matweb.com/sw/XSD/sldmaterials.xsd"" " +
            "xmlns:sldcolorswatch=""http://www.solidworks.com/sldcolorswatch"" " +
            "version=""2008.03"">" + vbNewLine)
        ' A curve with id curve0 and three points, all at y 1.0, written before any classification
        ' element.
        objWriter.Write("  <curves id=""curve0"">" + vbNewLine)
        objWriter.Write("    <point x=""1.0"" y=""1.0""/>" + vbNewLine)
        objWriter.Write("    <point x=""2.0"" y=""1.0""/>" + vbNewLine)
        objWriter.Write("    <point x=""3.0"" y=""1.0""/>" + vbNewLine)
        objWriter.Write("  </curves>" + vbNewLine)
        ' Groups are written in array order. With no groups, the file still holds the header, the
        ' curve and the property table.
        If Not (Me.MaterialsGroups Is Nothing) Then
            For Each materialsgroup In Me.MaterialsGroups
                materialsgroup.SaveToDesktop(objWriter, useraddin)
            Next
        End If
        ' A fixed table giving each property code its user-facing description. It is the same for
        ' every library and does not depend on the groups.
        objWriter.Write("  <PropertyTable>" + vbNewLine)
        objWriter.Write("    <matProperty name = ""EX"" user_description=""Elastic Modulus [in X]"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""EY"" user_description=""Elastic Modulus In Y"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""EZ"" user_description=""Elastic Modulus In Z"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""NUXY"" user_description=""Poisson's Ratio [in XY]"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""NUYZ"" user_description=""Poisson's Ratio in YZ"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""NUXZ"" user_description=""Poisson's Ratio in XZ"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""GXZ"" user_description=""Shear Modulus In XZ"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""GYZ"" user_description=""Shear Modulus In YZ"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""GXY"" user_description=""Shear Modulus [in XY]"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""ALPX"" user_description=""Thermal Expansion Coefficient [in X]"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""ALPY"" user_description=""Thermal Expansion Coefficient In Y"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""ALPZ"" user_description=""Thermal Expansion Coefficient In Z"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""DENS"" user_description=""Mass Density"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""KX"" user_description=""Thermal Conductivity [in X]"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""KY"" user_description=""Thermal Conductivity In Y"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""KZ"" user_description=""Thermal Conductivity In Z"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""C"" user_description=""Specific Heat"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGXT"" user_description=""Tensile Strength [in X]"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGYT"" user_description=""Tensile Strength In Y"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGXC"" user_description=""Compressive Strength [in X]"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGYC"" user_description=""Compressive Strength In Y"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGYLD"" user_description=""Yield Strength"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGXY"" user_description=""Shear Strength [in XY]"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC11"" user_description=""Material Matrix (1, 1)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC12"" user_description=""Material Matrix (1, 2)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC13"" user_description=""Material Matrix (1, 3)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC14"" user_description=""Material Matrix (1, 4)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC15"" user_description=""Material Matrix (1, 5)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC16"" user_description=""Material Matrix (1, 6)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC22"" user_description=""Material Matrix (2, 2)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC23"" user_description=""Material Matrix (2, 3)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC24"" user_description=""Material Matrix (2, 4)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC25"" user_description=""Material Matrix (2, 5)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC26"" user_description=""Material Matrix (2, 6)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC33"" user_description=""Material Matrix (3, 3)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC34"" user_description=""Material Matrix (3, 4)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC35"" user_description=""Material Matrix (3, 5)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC36"" user_description=""Material Matrix (3, 6)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC44"" user_description=""Material Matrix (4, 4)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC45"" user_description=""Material Matrix (4, 5)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC46"" user_description=""Material Matrix (4, 6)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC55"" user_description=""Material Matrix (5, 5)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC56"" user_description=""Material Matrix (3, 6)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MC66"" user_description=""Material Matrix (6, 6)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""ETAN"" user_description=""Tangent Modulus"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""COHESN"" user_description=""Cohesion strength"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""FRCANG"" user_description=""Friction angle"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MOONEY_A"" user_description=""First Material Constant"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MOONEY_B"" user_description=""Second Material Constant"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MOONEY_C"" user_description=""Third Material Constant"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MOONEY_D"" user_description=""Fourth Material Constant"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MOONEY_E"" user_description=""Fifth Material Constant"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MOONEY_F"" user_description=""Sixth Material Constant"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""ALPH1"" user_description=""First Power Coefficient"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""ALPH2"" user_description=""Second Power Coefficient"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""ALPH3"" user_description=""Third Power Coefficient"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""ALPH4"" user_description=""Fourth Power Coefficient"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MU1"" user_description=""First Constant"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MU2"" user_description=""Second Constant"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MU3"" user_description=""Third Constant"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MU4"" user_description=""Fourth Constant"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""G1"" user_description=""Shear Relaxation Modulus(1)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""G2"" user_description=""Shear Relaxation Modulus(2)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""G3"" user_description=""Shear Relaxation Modulus(3)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""G4"" user_description=""Shear Relaxation Modulus(4)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""G5"" user_description=""Shear Relaxation Modulus(5)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""G6"" user_description=""Shear Relaxation Modulus(6)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""G7"" user_description=""Shear Relaxation Modulus(7)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""G8"" user_description=""Shear Relaxation Modulus(8)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUG1"" user_description=""Time Values (Shear Relaxation Modulus 1)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUG2"" user_description=""Time Values (Shear Relaxation Modulus 2)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUG3"" user_description=""Time Values (Shear Relaxation Modulus 3)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUG4"" user_description=""Time Values (Shear Relaxation Modulus 4)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUG5"" user_description=""Time Values (Shear Relaxation Modulus 5)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUG6"" user_description=""Time Values (Shear Relaxation Modulus 6)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUG7"" user_description=""Time Values (Shear Relaxation Modulus 7)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUG8"" user_description=""Time Values (Shear Relaxation Modulus 8)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""K1"" user_description=""Bulk Relaxation Modulus(1)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""K2"" user_description=""Bulk Relaxation Modulus(2)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""K3"" user_description=""Bulk Relaxation Modulus(3)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""K4"" user_description=""Bulk Relaxation Modulus(4)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""K5"" user_description=""Bulk Relaxation Modulus(5)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""K6"" user_description=""Bulk Relaxation Modulus(6)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""K7"" user_description=""Bulk Relaxation Modulus(7)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""K8"" user_description=""Bulk Relaxation Modulus(8)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUK1"" user_description=""Time Values (Bulk Relaxation Modulus 1)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUK2"" user_description=""Time Values (Bulk Relaxation Modulus 2)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUK3"" user_description=""Time Values (Bulk Relaxation Modulus 3)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUK4"" user_description=""Time Values (Bulk Relaxation Modulus 4)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUK5"" user_description=""Time Values (Bulk Relaxation Modulus 5)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUK6"" user_description=""Time Values (Bulk Relaxation Modulus 6)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUK7"" user_description=""Time Values (Bulk Relaxation Modulus 7)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""TAUK8"" user_description=""Time Values (Bulk Relaxation Modulus 8)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""REFTEMP"" user_description=""Glassy Transition Temperature"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""VC1"" user_description=""First Constant For Williams-Landel-Ferry Equation"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""VC2"" user_description=""Second Constant For Williams-Landel-Ferry Equation"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""CREEPX"" user_description=""Exponential Creep Constant"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""CREEPC"" user_description=""Classic Creep Constant"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""CREEPCONST1"" user_description=""Creep Constant 1"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""CREEPCONST2"" user_description=""Creep Constant 2"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""CREEPCONST3"" user_description=""Creep Constant 3"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""CREEPCONST4"" user_description=""Creep Constant 4"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""CREEPCONST5"" user_description=""Creep Constant 5"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""CREEPCONST6"" user_description=""Creep Constant 6"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""CREEPCONST7"" user_description=""Creep Constant 7"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""CREEPTC"" user_description=""Creep Temperature Dependency Constant"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""RK"" user_description=""Hardening Factor"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGT_S1"" user_description=""Initial Yield Stress (Tensile Loading)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGT_F1"" user_description=""Final Yield Stress (Tensile Loading)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGT_S2"" user_description=""Initial Yield Stress (Tensile Unloading)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGT_F2"" user_description=""Final Yield Stress (Tensile Unloading)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGC_S1"" user_description=""Initial Yield Stress (Compressive Loading)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGC_F1"" user_description=""Final Yield Stress (Compressive Loading)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGC_S2"" user_description=""Initial Yield Stress (Compressive Unloading)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""SIGC_F2"" user_description=""Final Yield Stress (Compressive Unloading)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""EUL"" user_description=""Ultimate Plastic Strain Measure (Tension)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""BETAT_1"" user_description=""Exponential Flow Rate Measure (Tensile Loading)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""BETAT_2"" user_description=""Exponential Flow Rate Measure (Tensile Unloading)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""BETAC_1"" user_description=""Exponential Flow Rate Measure (Compressive Loading)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""BETAC_2"" user_description=""Exponential Flow Rate Measure (Compressive Unoading)"" />" + vbNewLine)
        objWriter.Write("    <matProperty name = ""MDAMP"" user_description=""Material Damping Ratio""></matProperty>" + vbNewLine)
        objWriter.Write("  </PropertyTable>" + vbNewLine)
        objWriter.Write("</mstns:materials>" + vbNewLine)
        ' Closing flushes the buffered text to disk, so the file is complete only after this call.
        objWriter.Close()
    End Sub

    ''' <summary>
    ''' Fills this object from a text reply. Name and c3d_id come from the first &lt;name&gt; and
    ''' &lt;id&gt; tags in the whole string, so those tags must come before any category's tags.
    ''' Each &lt;material_category&gt; block then becomes a group built by the group's own loader.
    ''' The name and id reads sit outside the Try, so a string lacking either tag throws to the
    ''' caller.
    ''' </summary>
    Public Sub LoadFromC3DFile(ByRef dbasestring As String)
        Name =
            Split(Split(dbasestring,
            "<name>")(1),
            "</name>")(0)
        c3d_id =
            Split(Split(dbasestring,
            "<id>")(1),
            "</id>")(0)
        Try
            Dim materialsgroupstrings() As String
            ' Splitting on the closing tag puts each category's text at the end of a piece, with
            ' any earlier text, such as the database's own fields, in front of it. The final piece
            ' holds whatever follows the last closing tag.
            materialsgroupstrings = Split(dbasestring, "</material_category>")
            For Each materialsgroupstring In materialsgroupstrings
                ' Skips a piece that is only whitespace, which is typically what remains after the
                ' last closing tag.
                If (materialsgroupstring.Trim = "") Then
                    Continue For
                End If
                ' Keeps the text after the opening tag. A piece with no opening tag throws here
                ' and the Catch prints it. Groups already added stay, and the remaining pieces are
                ' not read.
                materialsgroupstring =
                    Split(materialsgroupstring,
                    "<material_category>")(1)
                Dim materialsgroup As New c3D_MaterialsGroup
                materialsgroup.LoadFromC3DFile(materialsgroupstring)
                ' Adding through AddMaterialsGroup also sets the group's ParentDatabase.
                Me.AddMaterialsGroup(materialsgroup)
            Next
        Catch ex As Exception
            Debug.Print(ex.Message)
            Debug.Print(ex.Source)
            Debug.Print(ex.StackTrace)
        End Try
    End Sub
End Class
