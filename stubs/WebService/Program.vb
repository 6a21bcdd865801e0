' The telveTro web service's stand-in as a program (see Server.vb):
'   WebService.exe --accounts accounts.txt [--port 8642] [--version 3.0.2]
Module Program
    Sub Main(ByVal args As String())
        Dim options As New Dictionary(Of String, String) From {{"--port", "8642"}, {"--version", "3.0.2"}, {"--accounts", "accounts.txt"}}
        For i As Integer = 0 To args.Length - 2 Step 2
            options(args(i)) = args(i + 1)
        Next
        Dim service As New Server(CInt(options("--port")), options("--accounts"), options("--version"))
        service.Start()
        Console.WriteLine("telveTro service stand-in on " & service.Address & " (newest version " & options("--version") & ")")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
