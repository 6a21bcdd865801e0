<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One test's world: its own data folder (config file and materials cache), the web service
''' stand-in on a free port, the CAD stand-in with the sample models and a copy of the sample
''' materials, and the add-in started on it as the host example starts it.
''' </summary>
Public Class Harness
    Implements IDisposable

    Public ReadOnly Sw As New SldWorks.SldWorks With {.QuietMessages = True}
    Public ReadOnly Addin As New SwAddin
    Public ReadOnly Service As WebService.Server
    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "telveTro-test-" & Guid.NewGuid().ToString("N"))
    Public Shared ReadOnly Samples As String = FindSamples()

    Public Sub New(ByVal signedIn As Boolean, ByVal ParamArray models As String())
        Me.New(signedIn, "3.0.2", models)
    End Sub

    Public Sub New(ByVal signedIn As Boolean, ByVal newest As String, ByVal models As String())
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Folder)
        IO.Directory.CreateDirectory(Folder & "/telveTro/SolidWorks")
        IO.Directory.CreateDirectory(Folder & "/materials")
        For Each file As String In IO.Directory.GetFiles(Samples & "/materials")
            IO.File.Copy(file, Folder & "/materials/" & IO.Path.GetFileName(file))
        Next
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Service = New WebService.Server(port, Samples & "/../WebService/accounts.txt", newest)
        Service.Start()
        Dim config As String = "ServiceURL=" & Service.Address & vbLf
        If signedIn Then config &= "Email=ada@example.com" & vbLf & "Password=lovelace" & vbLf
        IO.File.WriteAllText(Folder & "/telveTro/SolidWorks/telveTro.cfg", config)

        Sw.MaterialsFolder = Folder & "/materials"
        For Each model As String In models
            Sw.OpenDoc(Samples & "/models/" & model)
        Next
        Addin.ConnectToSW(Sw, 1)
    End Sub

    Private Shared Function FindSamples() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.Directory.Exists(IO.Path.Combine(dir, "stubs"))
            dir = IO.Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Return IO.Path.Combine(dir, "stubs", "SldWorks")
    End Function

    ''' <summary>The open form of that type, or Nothing.</summary>
    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function

    Public Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>What the service's page for a model lists.</summary>
    Public Function ModelPage(ByVal link As String) As String
        Return Net.WebUtility.HtmlDecode(New Net.WebClient().DownloadString(link))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            form.Dispose()
        Next
        Service.Stop()
        IO.Directory.Delete(Folder, True)
    End Sub
End Class
