''' <summary>
''' Base of the page handlers. Each page creates its handler and hands it to
''' CreatePropertyManagerPage, which calls it when a button is pressed or the page closes. A
''' handler without its page in Init reaches the page through the add-in.
''' </summary>
Public MustInherit Class PageHandler
    Implements SwPublished.PropertyManagerPage2Handler

    Protected iSwApp As SldWorks.SldWorks
    Protected userAddin As SwAddin

    ''' <summary>
    ''' Must run before any button press, because every handler below reaches the add-in through
    ''' userAddin, which stays Nothing until Init sets it.
    ''' </summary>
    Public Sub Init(ByVal sw As SldWorks.SldWorks, ByVal addin As SwAddin)
        iSwApp = sw
        userAddin = addin
    End Sub

    Public MustOverride Sub OnButtonPress(ByVal Id As Integer) Implements SwPublished.PropertyManagerPage2Handler.OnButtonPress

    ''' <summary>
    ''' Empty by default, so closing a page does nothing unless a subclass overrides it, and none of
    ''' the handlers in this file do.
    ''' </summary>
    Public Overridable Sub OnClose(ByVal Reason As Integer) Implements SwPublished.PropertyManagerPage2Handler.OnClose
    End Sub
End Class

Public Class phProjectInfo
    Inherits PageHandler

    Public Overrides Sub OnButtonPress(ByVal Id As Integer)
        ' Reaches the page through the add-in's ProjectInfoPage field, which ShowProjectInfo sets
        ' to the page it shows; any other id is ignored.
        If Id = 99 Then userAddin.ProjectInfoPage.SaveChanges()
    End Sub
End Class

Public Class phPublishSingle
    Inherits PageHandler

    Public Overrides Sub OnButtonPress(ByVal Id As Integer)
        If Id = 4 Then userAddin.Publish(False)
    End Sub
End Class

Public Class phConfigurator
    Inherits PageHandler
    Private page As pmConfiguratorPage

    Public Overloads Sub Init(ByVal sw As SldWorks.SldWorks, ByVal addin As SwAddin, ByVal configuratorpage As pmConfiguratorPage)
        Init(sw, addin)
        page = configuratorpage
    End Sub

    Public Overrides Sub OnButtonPress(ByVal Id As Integer)
        If Id = 4 Then
            ' Runs before Publish(True), which steps the model from the minimum design through
            ' each next one and then back to its own values.
            page.LoadConfigurableSettings()
            userAddin.Publish(True)
        End If
    End Sub
End Class

Public Class phLogin
    Inherits PageHandler

    Public Overrides Sub OnButtonPress(ByVal Id As Integer)
        If Id = 4 Then userAddin.LoginPage.Login()
    End Sub
End Class

Public Class phUserProfile
    Inherits PageHandler

    Public Overrides Sub OnButtonPress(ByVal Id As Integer)
        Select Case Id
            Case 5 ' Sign Out, as frmUserProfile's Logout does it
                userAddin.wwconn.SignOut()
                ' Blank credentials are written to the config file, so the next ConnectToSW finds
                ' an empty Email and does not sign in on its own.
                userAddin.configfile.UpdateCredentials("", "")
            Case 22
                userAddin.UserProfilePage.Login()
        End Select
    End Sub
End Class

Public Class phReconcileMaterials
    Inherits PageHandler

    Public Overrides Sub OnButtonPress(ByVal Id As Integer)
        If Id = 1 Then
            Dim form As New frmReconcileMaterials(userAddin, userAddin.swmaterials)
            form.Show()
        End If
    End Sub
End Class

Public Class phAbout
    Inherits PageHandler
    Private page As pmAboutPage

    Public Overloads Sub Init(ByVal sw As SldWorks.SldWorks, ByVal addin As SwAddin, ByVal aboutpage As pmAboutPage)
        Init(sw, addin)
        page = aboutpage
    End Sub

    ''' <summary>Check for Update: tells whether the version the page shows is the newest.</summary>
    Public Overrides Sub OnButtonPress(ByVal Id As Integer)
        If Id <> 3 Then Exit Sub
        Dim newest As String
        Try
            Dim rv As String = userAddin.wwconn.DownloadURL("https://api.telvetro.com/SolidWorks/4_2/version/latest_version.php")
            ' Takes the text between the first <version> and the next </version>; a reply without
            ' the tag fails at index 1 and ends in the Catch, just as a failed download does.
            newest = Split(Split(rv, "<version>")(1), "</version>")(0)
        Catch ex As Exception
            iSwApp.SendMsgToUser("telveTro | could not reach the server to check for updates.")
            Exit Sub
        End Try
        ' Only an exact text match counts as up to date: a label of "version 1.3" with a reply of
        ' 1.3 matches, and any other label reports the server's version as available.
        If page.lblVersion.Caption = "version " & newest Then
            iSwApp.SendMsgToUser("telveTro is up to date (version " & newest & ").")
        Else
            iSwApp.SendMsgToUser("telveTro version " & newest & " is available; this is " & page.lblVersion.Caption & ".")
        End If
    End Sub
End Class
