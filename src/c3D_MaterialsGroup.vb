''' <summary>
''' Holds one category of materials inside a database, reached from it through ParentDatabase. It
''' mirrors the database's three paths: it parses its own block of the text reply, creates its
''' server record under the database's id, and writes itself as a classification element through the
''' database's open writer.
''' </summary>
Public Class c3D_MaterialsGroup
    Public c3d_match As Boolean = False
    Public c3d_id As String
    Public c3d_identical As Boolean = True
    Private tname As String
    Public Materials() As c3D_Material
    ''' <summary>
    ''' Set by the database's AddMaterialsGroup. Both save methods read it before anything else.
    ''' </summary>
    Public ParentDatabase As c3D_MaterialsDatabase

    Public Property GroupName() As String
        Get
            Return tname
        End Get
        Set(ByVal Value As String)
            tname = Value
        End Set
    End Property

    Public Sub AddMaterial(ByRef material As c3D_Material)
        material.ParentCategory = Me
        If Materials Is Nothing Then
            ReDim Materials(0)
            Materials(0) = material
        Else
            ReDim Preserve Materials(UBound(Materials) + 1)
            Materials(UBound(Materials)) = material
        End If
    End Sub

    ''' <summary>
    ''' Keeps every material whose Name differs, so all duplicates are removed. Removing the last
    ''' one leaves an empty array rather than Nothing, and AddMaterial and the searches handle that
    ''' case.
    ''' </summary>
    Public Sub RemoveMaterial(ByVal materialname As String)
        If Materials Is Nothing Then Exit Sub
        Materials = Materials.Where(Function(m) m.Name <> materialname).ToArray()
    End Sub

    ''' <summary>
    ''' Follows the same rules as the database search: every match in array order, and Nothing
    ''' rather than an empty array when there are no materials or no match.
    ''' </summary>
    Public Function SearchByName(ByRef materialname As String) As c3D_Material()
        Dim materials_returned() As c3D_Material = Nothing
        If Materials Is Nothing Then Return materials_returned
        For Each material In Materials
            If (material.Name = materialname) Then
                If materials_returned Is Nothing Then
                    ReDim materials_returned(0)
                    materials_returned(0) = material
                Else
                    ReDim Preserve materials_returned(UBound(materials_returned) + 1)
                    materials_returned(UBound(materials_returned)) = material
                End If
            End If
        Next
        Return materials_returned
    End Function

    Public Function ReturnByName(ByRef materialname As String) As c3D_Material
        Dim material_returned As c3D_Material = Nothing
        If Materials Is Nothing Then Return material_returned
        For Each material As c3D_Material In Materials
            If material.Name = materialname Then
                material_returned = material
                Return material_returned
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Must run after a successful database SaveToC3D, because the request carries
    ''' ParentDatabase.c3d_id as parentcatid. The id parsing, retry and error rules match the
    ''' database's.
    ''' </summary>
    Public Sub SaveToC3D(ByRef wwconn As c3D_Connection, ByRef useraddin As SwAddin)
        useraddin.SetStatusBarText("telveTro | Saving to server: " +
            Me.ParentDatabase.Name + " \ " + Me.GroupName)
        If c3d_match = True Then
            Exit Sub
        End If
        Try
            Dim msg = "https://api.telvetro.com/SolidWorks/4_2/material/build_materials_category.php?"
            msg = msg + "userid=" + wwconn.UserID
            msg = msg + "&parentcatid=" + Me.ParentDatabase.c3d_id
            msg = msg + "&name=" + System.Web.HttpUtility.UrlEncode(Me.GroupName)
            Dim message As String = wwconn.DownloadURL(msg)
            Dim identifier As String
            identifier = Split(Split(message,
                "<materials_category_id>")(1),
                "</materials_category_id>")(0)
            If identifier <> "" Then
                c3d_id = identifier
                c3d_match = True
            End If
        Catch ex As Exception
            Debug.Print(ex.Message)
            Debug.Print(ex.Source)
            Debug.Print(ex.StackTrace)
        End Try
    End Sub

    Public Sub SaveToDesktop(ByRef objWriter As System.IO.StreamWriter, ByRef useraddin As SwAddin)
        useraddin.SetStatusBarText("telveTro | Saving to desktop: " +
            Me.ParentDatabase.Name + " \ " + Me.GroupName)
        ' Escape turns characters such as & and quotes into entities, so any group name stays a
        ' valid attribute value.
        objWriter.Write("  <classification name=""" + System.Security.SecurityElement.Escape(GroupName) + """>" + vbNewLine)
        If Not (Materials Is Nothing) Then
            For Each material In Materials
                material.SaveToDesktop(objWriter, useraddin)
            Next
        End If
        objWriter.Write("  </classification>" + vbNewLine)
    End Sub

    ''' <summary>
    ''' Reads the first &lt;name&gt; and &lt;id&gt; in this block as the group's own, so they must
    ''' precede the materials. Each &lt;material&gt; block then becomes a material parented to this
    ''' group.
    ''' </summary>
    Public Sub LoadFromC3DFile(ByRef groupstring As String)
        Me.GroupName =
            Split(Split(groupstring,
            "<name>")(1),
            "</name>")(0)
        c3d_id =
            Split(Split(groupstring,
            "<id>")(1),
            "</id>")(0)
        Try
            Dim materialstrings() As String
            materialstrings = Split(groupstring, "</material>")
            For Each materialstring In materialstrings
                If (materialstring.Trim = "") Then
                    Continue For
                End If
                ' As in the database loader, a piece without <material> throws and ends the loop,
                ' while materials already added are kept.
                materialstring =
                    Split(materialstring,
                    "<material>")(1)
                Dim material As New c3D_Material
                material.LoadFromC3DFile(materialstring)
                Me.AddMaterial(material)
            Next
        Catch ex As Exception
            Debug.Print(ex.Message)
            Debug.Print(ex.Source)
            Debug.Print(ex.StackTrace)
        End Try
    End Sub

End Class
