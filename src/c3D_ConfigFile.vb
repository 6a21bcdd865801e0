''' <summary>
''' The add-in's config file, telveTro.cfg in LocalApplicationData\telveTro\SolidWorks\ beside the
''' materials cache: the stored credentials and ServiceURL, the base address of the telveTro
''' service, one "name=value" a line.
''' </summary>
Public Class c3D_ConfigFile

    Public Email As String = ""
    Public Password As String = ""
    Public ServiceURL As String = ""
    Private ReadOnly filename As String

    Public Sub New()
        Dim folder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\telveTro\SolidWorks\"
        IO.Directory.CreateDirectory(folder)
        filename = folder & "telveTro.cfg"
        If Not IO.File.Exists(filename) Then Exit Sub
        For Each line As String In IO.File.ReadAllLines(filename)
            Dim parts() As String = Split(line, "=", 2)
            If UBound(parts) < 1 Then Continue For
            Select Case parts(0).Trim
                Case "Email" : Email = parts(1).Trim
                Case "Password" : Password = parts(1).Trim
                Case "ServiceURL" : ServiceURL = parts(1).Trim
            End Select
        Next
    End Sub

    Public Sub UpdateCredentials(ByVal newemail As String, ByVal newpassword As String)
        Email = newemail
        Password = newpassword
        IO.File.WriteAllLines(filename, {"Email=" & Email, "Password=" & Password, "ServiceURL=" & ServiceURL})
    End Sub

End Class
