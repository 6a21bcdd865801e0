''' <summary>
''' Shows either a login panel or an account panel, depending on whether c3Dconn reports a logged-in
''' session, after prefilling the email and password from the add-in's config file. Both panels live
''' in one form, and Show_Login and Show_Account swap them by hiding one, placing the other at the
''' origin and resizing the form around it. A successful login through the add-in's wwconn saves the
''' credentials and switches to the account view, and logout clears them and switches back. c3Dconn
''' must be assigned before the form loads, because the load handler and LoadAccountInfo both read
''' it.
''' </summary>
Public Class frmUserProfile
    Public c3Dconn As c3D_Connection
    Dim userAddin As SwAddin
    Public Sub New(ByRef userSWAddin As SwAddin)
        InitializeComponent()
        userAddin = userSWAddin
    End Sub

    Private Sub frmUserProfile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' define table columns
        grdProjects.Columns.Clear()
        ' The grid is given exactly two columns, matching the two values LoadAccountInfo adds for
        ' each project row.
        grdProjects.Columns.Add("colProjectName", "project name")
        grdProjects.Columns.Add("colFirstPublish", "first publish")
        ' prefill email and password from config
        txtEmail.Text = userAddin.configfile.Email
        txtPassword.Text = userAddin.configfile.Password
        ' The project list is refreshed before Show_Account so that LoadAccountInfo reads the
        ' current ExistingProjects.
        If c3Dconn.LoggedIn = True Then
            'update project info
            c3Dconn.Update_ExistingProjects()
            'fill user info tabs
            Show_Account()
        Else
            Show_Login()
        End If
    End Sub
    Public Sub Show_Login()
        panAccount.Hide()
        panLogin.Top = 0
        panLogin.Left = 0
        ' The form takes the login panel's own size and a fixed border, so this view cannot be
        ' resized.
        Me.Width = panLogin.Width
        Me.Height = panLogin.Height
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        panLogin.Show()
        panLogin.BringToFront()
        Me.CenterToScreen()
    End Sub
    Public Sub Show_Account()
        panLogin.Hide()
        Me.Width = 750
        Me.Height = 450
        panAccount.Top = 0
        panAccount.Left = 0
        ' The panel fills the client area, which is smaller than 750 by 450 because of the border
        ' and title bar.
        panAccount.Width = Me.ClientSize.Width
        panAccount.Height = Me.ClientSize.Height
        Me.FormBorderStyle = FormBorderStyle.Sizable
        panAccount.Show()
        panAccount.BringToFront()
        Me.CenterToScreen()
        LoadAccountInfo()
    End Sub
    Private Sub LoadAccountInfo()
        lblFirstname.Text = c3Dconn.Firstname
        lblLastname.Text = c3Dconn.Lastname
        lblEmail.Text = c3Dconn.Email
        ' Only the text before the first space is shown, so "a b" displays as "a".
        lblMembersince.Text = Split(c3Dconn.MemberSince, " ")(0)
        lblMembership.Text = c3Dconn.RegistrationLevel
        lblStatus.Text = c3Dconn.Status
        lblUsername.Text = c3Dconn.NameTag
        lblProjects.Text = c3Dconn.QuotaProjectsUsed & " / " & c3Dconn.QuotaProjects
        ' add projects
        grdProjects.Rows.Clear()
        If c3Dconn.ExistingProjects IsNot Nothing Then
            For Each Project() As String In c3Dconn.ExistingProjects
                ' Array indexes 2 and 3 fill the name and first-publish columns, so each project
                ' entry needs at least four elements.
                Dim projectrow() As String = {Project(2), Project(3)}
                grdProjects.Rows.Add(projectrow)
            Next
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        userAddin.OpenLink("https://www.telvetro.example/login.php#signup")
    End Sub

    Private Sub cmdLogout_Click(sender As Object, e As EventArgs) Handles cmdLogout.Click
        userAddin.wwconn.SignOut()
        ' Empty strings overwrite the stored credentials, so the next load prefills blank fields.
        userAddin.configfile.UpdateCredentials("", "")
        Me.Show_Login()
    End Sub

    Private Sub cmdLogin_Click(sender As Object, e As EventArgs) Handles cmdLogin.Click
        Dim result As Boolean = userAddin.wwconn.Login(txtEmail.Text, txtPassword.Text)
        ' On failure nothing changes, and the form stays on the login panel without a message.
        If result Then
            userAddin.configfile.UpdateCredentials(txtEmail.Text, txtPassword.Text)
            Me.Show_Account()
        End If
    End Sub

    Private Sub lblStatus_Click(sender As Object, e As EventArgs) Handles lblStatus.Click

    End Sub
End Class
