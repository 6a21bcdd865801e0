' Stand-in for the telveTro web service, not the service itself: a small HTTP server on 127.0.0.1
' that keeps everything in memory. Sign-in is a plain stand-in: the accounts come from a text file
' given at start, one a line:
'   email|password|firstname|lastname|nametag|member since|level|status|activation (1 or 0)|project quota|configuration quota
' It answers the add-in's requests under /SolidWorks/4_2/: sign-in and the user's projects,
' models, submodels and STL uploads (with a page listing them), material databases, categories
' and materials, and the newest version.
Imports System.Net
Imports System.Web

Public Class Server
    Private ReadOnly listener As New HttpListener
    Private ReadOnly accounts As New List(Of String())
    Private ReadOnly newest As String
    Private ReadOnly models As New List(Of Model)
    Private ReadOnly entries As New List(Of Entry)
    Private lastid As Integer = 0
    Public ReadOnly Address As String

    ' upload_material.php's parameters and the tags return_user_materials.php answers them with
    Private Shared ReadOnly materialTags(,) As String = {{"n", "mat_name"}, {"d", "mat_description"}, {"p_n", "pw_name"},
        {"p_i", "pw_isnewshader"}, {"p_p", "pw_path"}, {"c_n", "cg_name"}, {"c_i", "cg_ignorescolor"}, {"s_p", "swtexture_path"},
        {"sc_r", "sc_rgb"}, {"sc_a", "sc_ambient"}, {"sc_t", "sc_transparency"}, {"sc_d", "sc_diffuse"}, {"sc_s", "sc_specularity"},
        {"sc_h", "sc_shininess"}, {"sc_e", "sc_emission"}, {"x_n", "xh_name"}, {"x_a", "xh_angle"}, {"x_s", "xh_scale"},
        {"pp_ex", "pp_ex"}, {"pp_nuxy", "pp_nuxy"}, {"pp_gxy", "pp_gxy"}, {"pp_alpx", "pp_alpx"}, {"pp_dens", "pp_dens"},
        {"pp_kx", "pp_kx"}, {"pp_c", "pp_c"}, {"pp_sigxt", "pp_sigxt"}, {"pp_sigyld", "pp_sigyld"}, {"pp_rk", "pp_rk"}}

    Private Class Model
        Public Id, Owner, Parent As Integer
        Public Name, Description, Units As String
        Public Published As Date
        Public ReadOnly Files As New List(Of String)
    End Class

    ''' <summary>A material database, category or material of one user; Parent is its container's id.</summary>
    Private Class Entry
        Public Id, Owner, Parent As Integer
        Public Kind, Name, Guid As String
        Public ReadOnly Fields As New Dictionary(Of String, String)
    End Class

    Public Sub New(ByVal port As Integer, ByVal accountsFile As String, ByVal newestVersion As String)
        For Each line As String In IO.File.ReadAllLines(accountsFile)
            If line.Trim() <> "" AndAlso Not line.StartsWith("#") Then accounts.Add(line.Split("|"c))
        Next
        newest = newestVersion
        Address = "http://127.0.0.1:" & port & "/"
        listener.Prefixes.Add(Address)
    End Sub

    Public Sub Start()
        listener.Start()
        Dim serving As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        serving.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Serve()
        Do
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception
                Exit Do
            End Try
            Dim reply As String
            Try
                SyncLock models
                    reply = Answer(context.Request)
                End SyncLock
            Catch ex As Exception
                context.Response.StatusCode = 400
                reply = "<error>" & ex.Message & "</error>"
            End Try
            Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(reply)
            context.Response.ContentType = If(reply.StartsWith("<html>"), "text/html", "text/plain") & "; charset=utf-8"
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub

    Private Function Answer(ByVal request As HttpListenerRequest) As String
        Dim body As Byte() = New Byte() {}
        If request.HasEntityBody Then
            Using buffer As New IO.MemoryStream
                request.InputStream.CopyTo(buffer)
                body = buffer.ToArray()
            End Using
        End If
        Dim q As Specialized.NameValueCollection = request.QueryString
        Select Case request.Url.AbsolutePath.Replace("/SolidWorks/4_2/", "")
            Case "user/login.php"
                Dim form As Specialized.NameValueCollection = HttpUtility.ParseQueryString(Text.Encoding.UTF8.GetString(body))
                Dim i As Integer = accounts.FindIndex(Function(x) String.Equals(x(0), form("email"), StringComparison.OrdinalIgnoreCase) AndAlso x(1) = form("password"))
                If i < 0 Then Return "<error>wrong email or password</error>"
                Dim a As String() = accounts(i)
                Return Tag("user_id", i + 1) & Tag("email", a(0)) & Tag("firstname", a(2)) & Tag("lastname", a(3)) & Tag("nametag", a(4)) &
                    Tag("member_since", a(5)) & Tag("registration_level", a(6)) & Tag("status", a(7)) & Tag("activation", a(8)) &
                    Tag("quota_projects", a(9)) & Tag("quota_configurations", a(10))
            Case "user/return_user_projects.php"
                Dim projects = models.Where(Function(m) m.Owner = CInt(q("u")) AndAlso m.Parent = 0).ToList()
                Dim reply As String = Tag("quota_projects_used", projects.Count) &
                    Tag("quota_configurations_used", models.Where(Function(m) m.Owner = CInt(q("u")) AndAlso m.Parent <> 0).Count())
                For Each m As Model In projects
                    reply &= "<project>" & Tag("id", m.Id) & Tag("description", m.Description) & Tag("name", m.Name) & Tag("published", m.Published.ToString("yyyy-MM-dd HH:mm")) & "</project>"
                Next
                Return reply
            Case "model/build_new_model.php"
                Return NewModel(CInt(q("userid")), 0, q("name"), q("description"), q("units"))
            Case "model/build_new_submodel.php"
                Dim parent As Model = ModelById(q("parentmodelid"))
                Dim name As String = If(q("name"), parent.Name & " design " & (models.Where(Function(m) m.Parent = parent.Id).Count() + 1))
                Return NewModel(parent.Owner, parent.Id, name, parent.Description, parent.Units)
            Case "model/upload_stl.php"
                Dim model As Model = ModelById(q("modelid"))
                model.Files.Add(Text.Encoding.UTF8.GetString(body))
                Do While model.Parent <> 0
                    model = ModelById(model.Parent)
                Loop
                Return Tag("link", Address & "SolidWorks/4_2/model/view_model.php?id=" & model.Id)
            Case "model/view_model.php"
                Dim page As String = "<html><body>"
                For Each m As Model In models.Where(Function(x) x.Id = CInt(q("id")) OrElse x.Parent = CInt(q("id")))
                    page &= "<h3>" & HttpUtility.HtmlEncode(m.Name) & " (model " & m.Id & ")</h3><ul>"
                    For Each stl As String In m.Files
                        page &= "<li>" & m.Id & ".stl: " & HttpUtility.HtmlEncode(stl.Split(ChrW(10))(0)) & "</li>"
                    Next
                    page &= "</ul>"
                Next
                Return page & "</body></html>"
            Case "material/build_materials_database.php"
                Return Tag("materials_database_id", Find("database", CInt(q("userid")), 0, q("name")).Id)
            Case "material/build_materials_category.php"
                Return Tag("materials_category_id", Find("category", CInt(q("userid")), CInt(q("parentcatid")), q("name")).Id)
            Case "material/upload_material.php"
                Dim owner As Integer = CInt(q("userid"))
                Dim material As Entry = entries.FirstOrDefault(Function(e) e.Kind = "material" AndAlso e.Owner = owner AndAlso e.Guid = q("g") AndAlso q("g") <> "")
                If material Is Nothing Then
                    lastid += 1
                    material = New Entry With {.Id = lastid, .Owner = owner, .Kind = "material", .Guid = If(q("g") <> "", q("g"), System.Guid.NewGuid().ToString())}
                    entries.Add(material)
                End If
                material.Parent = CInt(q("categoryid"))
                For i As Integer = 0 To materialTags.GetUpperBound(0)
                    If q(materialTags(i, 0)) IsNot Nothing Then material.Fields(materialTags(i, 1)) = q(materialTags(i, 0))
                Next
                Return material.Guid
            Case "material/delete_material.php"
                Return Tag("deleted", entries.RemoveAll(Function(e) e.Kind = "material" AndAlso e.Owner = CInt(q("userid")) AndAlso e.Guid = q("g")))
            Case "material/return_user_materials.php"
                Dim reply As String = ""
                For Each dbase As Entry In Contents("database", CInt(q("u")), 0)
                    reply &= "<materials_database>" & Tag("name", dbase.Name) & Tag("id", dbase.Id)
                    For Each category As Entry In Contents("category", dbase.Owner, dbase.Id)
                        reply &= "<material_category>" & Tag("name", category.Name) & Tag("id", category.Id)
                        For Each material As Entry In Contents("material", dbase.Owner, category.Id)
                            reply &= "<material>" & String.Concat(material.Fields.Select(Function(f) Tag(f.Key, f.Value))) & Tag("mat_guid", material.Guid) & "</material>"
                        Next
                        reply &= "</material_category>"
                    Next
                    reply &= "</materials_database>" & vbLf
                Next
                Return reply
            Case "version/latest_version.php"
                Return Tag("version", newest)
        End Select
        Throw New ArgumentException("unknown request " & request.Url.AbsolutePath)
    End Function

    Private Shared Function Tag(ByVal name As String, ByVal value As Object) As String
        Return "<" & name & ">" & value & "</" & name & ">"
    End Function

    Private Function ModelById(ByVal id As Object) As Model
        Return models.First(Function(m) m.Id = CInt(id))
    End Function

    Private Function NewModel(ByVal owner As Integer, ByVal parent As Integer, ByVal name As String, ByVal description As String, ByVal units As String) As String
        lastid += 1
        models.Add(New Model With {.Id = lastid, .Owner = owner, .Parent = parent, .Name = name, .Description = description, .Units = units, .Published = Date.Now})
        Return "<div id='newmodelid'>" & lastid & "</div>"
    End Function

    Private Function Contents(ByVal kind As String, ByVal owner As Integer, ByVal parent As Integer) As List(Of Entry)
        Return entries.Where(Function(e) e.Kind = kind AndAlso e.Owner = owner AndAlso e.Parent = parent).ToList()
    End Function

    ''' <summary>The user's database or category of that name in its container, made when missing.</summary>
    Private Function Find(ByVal kind As String, ByVal owner As Integer, ByVal parent As Integer, ByVal name As String) As Entry
        Dim found As Entry = Contents(kind, owner, parent).FirstOrDefault(Function(e) e.Name = name)
        If found Is Nothing Then
            lastid += 1
            found = New Entry With {.Id = lastid, .Owner = owner, .Parent = parent, .Kind = kind, .Name = name}
            entries.Add(found)
        End If
        Return found
    End Function
End Class
