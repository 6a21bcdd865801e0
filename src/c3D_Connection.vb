''' <summary>
''' The connection to the telveTro web service: signing in, the account's profile, quotas and
''' projects, and the requests of the other classes.
''' </summary>
Public Class c3D_Connection

    ''' <summary>
    ''' The service's base address from the config file. When set, it takes the place of
    ''' everything before "/SolidWorks/" in each address; when empty, addresses stay as written.
    ''' </summary>
    Public BaseURL As String = ""

    Public LoggedIn As Boolean = False
    Public UserID As String = ""
    Public Email, Firstname, Lastname, NameTag, MemberSince, RegistrationLevel, Status As String
    Public Activation As Boolean = False
    Public QuotaProjects, QuotaProjectsUsed, QuotaConfigurations, QuotaConfigurationsUsed As Integer
    ''' <summary>Each project as {id, description, name, first publish date}.</summary>
    Public ExistingProjects As List(Of String())

    Private Function ServiceAddress(ByVal url As String) As String
        Dim i As Integer = url.IndexOf("/SolidWorks/")
        If BaseURL = "" Or i < 0 Then Return url
        Return BaseURL.TrimEnd("/"c) & url.Substring(i)
    End Function

    Public Function DownloadURL(ByVal url As String) As String
        Using client As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
            Return client.DownloadString(ServiceAddress(url))
        End Using
    End Function

    ''' <summary>Sends an STL file to the model; returns the link to the model's page.</summary>
    Public Function UploadSTL(ByVal modelid As String, ByVal filename As String) As String
        Using client As New Net.WebClient
            Dim url As String = ServiceAddress("https://api.telvetro.com/SolidWorks/4_2/model/upload_stl.php?modelid=" & modelid)
            Return Tag(Text.Encoding.UTF8.GetString(client.UploadData(url, IO.File.ReadAllBytes(filename))), "link")
        End Using
    End Function

    Private Shared Function Tag(ByVal reply As String, ByVal name As String) As String
        Return Split(Split(reply, "<" & name & ">")(1), "</" & name & ">")(0)
    End Function

    ''' <summary>Signs in and fills the account's fields; a refused or failed sign-in changes nothing.</summary>
    Public Function Login(ByVal loginemail As String, ByVal password As String) As Boolean
        Dim reply As String
        Try
            Using client As New Net.WebClient
                Dim values As New Specialized.NameValueCollection From {{"email", loginemail}, {"password", password}}
                reply = Text.Encoding.UTF8.GetString(client.UploadValues(ServiceAddress("https://api.telvetro.com/SolidWorks/4_2/user/login.php"), values))
            End Using
        Catch ex As Exception
            Debug.Print(ex.Message)
            Return False
        End Try
        If Not reply.Contains("<user_id>") Then Return False
        UserID = Tag(reply, "user_id")
        Email = Tag(reply, "email")
        Firstname = Tag(reply, "firstname")
        Lastname = Tag(reply, "lastname")
        NameTag = Tag(reply, "nametag")
        MemberSince = Tag(reply, "member_since")
        RegistrationLevel = Tag(reply, "registration_level")
        Status = Tag(reply, "status")
        Activation = Tag(reply, "activation") = "1"
        QuotaProjects = Tag(reply, "quota_projects")
        QuotaConfigurations = Tag(reply, "quota_configurations")
        Update_ExistingProjects()
        LoggedIn = True
        Return True
    End Function

    Public Sub SignOut()
        LoggedIn = False
        UserID = ""
        Email = "" : Firstname = "" : Lastname = "" : NameTag = "" : MemberSince = "" : RegistrationLevel = "" : Status = ""
        Activation = False
        QuotaProjects = 0 : QuotaProjectsUsed = 0 : QuotaConfigurations = 0 : QuotaConfigurationsUsed = 0
        ExistingProjects = Nothing
    End Sub

    ''' <summary>Reads the account's projects and the quotas they use.</summary>
    Public Sub Update_ExistingProjects()
        Dim reply As String = DownloadURL("https://api.telvetro.com/SolidWorks/4_2/user/return_user_projects.php?u=" & UserID)
        QuotaProjectsUsed = Tag(reply, "quota_projects_used")
        QuotaConfigurationsUsed = Tag(reply, "quota_configurations_used")
        ExistingProjects = New List(Of String())
        For Each project As String In Split(reply, "</project>")
            If Not project.Contains("<project>") Then Continue For
            ExistingProjects.Add({Tag(project, "id"), Tag(project, "description"), Tag(project, "name"), Tag(project, "published")})
        Next
    End Sub

End Class
