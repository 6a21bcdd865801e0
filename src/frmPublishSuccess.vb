''' <summary>
''' Shows the outcome of a publish: LoadLink shows the link label only for a non-empty link and
''' stores it, while the button click and link click pass control back to the add-in given to the
''' constructor.
''' </summary>
Public Class frmPublishSuccess
    Dim userAddin As SwAddin
    Dim linkurl As String

    Public Sub New(ByRef userSWAddin As SwAddin)

        InitializeComponent()

        userAddin = userSWAddin
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'call close publish action in SWAddin class 
        userAddin.Close_Publisher()
    End Sub

    Public Sub LoadLink(ByRef c3dlink As String)
        'check if the link is empty
        If c3dlink = "" Then
            ' An empty link only hides the label and leaves linkurl as it was.
            lblLink.Visible = False
        Else
            lblLink.Visible = True
            lblLink.Text = c3dlink
            linkurl = c3dlink
        End If

    End Sub

    Private Sub lblLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblLink.LinkClicked
        ' linkurl is Nothing until LoadLink gets a non-empty link, and in VB Nothing compares
        ' equal to "", so a click before that opens nothing.
        If linkurl <> "" Then
            userAddin.OpenLink(linkurl)
        End If

    End Sub
End Class
