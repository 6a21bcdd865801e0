' The host example does the CAD system's part with its stand-in: it opens the model files named
' on the command line (--materials names the folder of .sldmat files), starts the add-in, runs the
' main window, and stops the add-in when the window closes.
Module Program
    <STAThread>
    Sub Main(ByVal args As String())
        Dim sw As New SldWorks.SldWorks
        For i As Integer = 0 To args.Length - 1
            If args(i) = "--materials" AndAlso i + 1 < args.Length Then
                sw.MaterialsFolder = args(i + 1)
                i += 1
            Else
                sw.OpenDoc(args(i))
            End If
        Next
        Dim addin As New telveTro.SwAddin
        addin.ConnectToSW(sw, 1)
        System.Windows.Forms.Application.Run(sw.Frame())
        addin.DisconnectFromSW()
    End Sub
End Module
