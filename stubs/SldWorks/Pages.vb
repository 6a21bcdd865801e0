' Stand-in for the CAD system's property pages, not the CAD system. A page holds groups of
' controls (label 1, checkbox 2, button 3, textbox 5); Show opens a small window built from them.
' A button press and the page closing go to the page's handler; typed text and checks go back
' into the control objects.

Namespace SldWorks

    Public Class PropertyManagerPage2
        Private ReadOnly app As SldWorks
        Public ReadOnly Title As String
        Private ReadOnly pageOptions As Integer
        Private ReadOnly handler As SwPublished.PropertyManagerPage2Handler
        Private ReadOnly groups As New List(Of PropertyManagerPageGroup)
        Private window As Form

        Friend Sub New(ByVal owner As SldWorks, ByVal pageTitle As String, ByVal options As Integer, ByVal pageHandler As SwPublished.PropertyManagerPage2Handler)
            app = owner
            Title = pageTitle
            pageOptions = options
            handler = pageHandler
        End Sub

        ''' <summary>
        ''' Options is ignored in this stub, so every group box is shown visible and expanded; in
        ''' SolidWorks the options decide whether a group box is visible or expanded.
        ''' </summary>
        Public Function AddGroupBox(ByVal Id As Integer, ByVal Caption As String, ByVal Options As Integer) As PropertyManagerPageGroup
            Dim group As New PropertyManagerPageGroup(Id, Caption)
            groups.Add(group)
            Return group
        End Function

        ''' <summary>Every group's caption, then its controls' captions and texts, in page order.</summary>
        Public Function Captions() As String()
            Dim found As New List(Of String)
            For Each group As PropertyManagerPageGroup In groups
                found.Add(group.Caption)
                found.AddRange(group.Controls.Select(Function(c) If(TypeOf c Is PropertyManagerPageTextbox, CType(c, PropertyManagerPageTextbox).Text, c.Caption)))
            Next
            Return found.ToArray()
        End Function

        ''' <summary>Every group's id, then its controls' ids, in page order.</summary>
        Public Function Ids() As Integer()
            Return groups.SelectMany(Function(g) {g.Id}.Concat(g.Controls.Select(Function(c) c.Id))).ToArray()
        End Function

        ''' <summary>The first control with that id.</summary>
        Public Function Control(ByVal Id As Integer) As PropertyManagerPageControl
            Return groups.SelectMany(Function(g) g.Controls).First(Function(c) c.Id = Id)
        End Function

        Public Function Show() As Integer
            window = New Form With {.Text = Title, .Size = New Size(320, 700), .StartPosition = FormStartPosition.Manual, .Location = New Point(20, 60)}
            Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True}
            Dim closing As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 34}
            If (pageOptions And 1) <> 0 Then closing.Controls.Add(NewButton("OK", Sub() Close(True)))
            If (pageOptions And 2) <> 0 Then closing.Controls.Add(NewButton("Cancel", Sub() Close(False)))
            For Each group As PropertyManagerPageGroup In groups
                flow.Controls.Add(New Label With {.Text = group.Caption, .AutoSize = True, .Font = New Font(window.Font, FontStyle.Bold)})
                For Each item As PropertyManagerPageControl In group.Controls
                    flow.Controls.Add(Shown(item))
                Next
            Next
            window.Controls.Add(flow)
            window.Controls.Add(closing)
            AddHandler window.FormClosed, Sub() If app.ActivePage Is Me Then Close(False)
            app.ActivePage = Me
            window.Show()
            Return 0
        End Function

        Private Function Shown(ByVal item As PropertyManagerPageControl) As Control
            Select Case True
                Case TypeOf item Is PropertyManagerPageTextbox
                    Dim box As New TextBox With {.Text = CType(item, PropertyManagerPageTextbox).Text, .Width = 270}
                    AddHandler box.TextChanged, Sub() CType(item, PropertyManagerPageTextbox).Text = box.Text
                    Return box
                Case TypeOf item Is PropertyManagerPageCheckbox
                    Dim box As New CheckBox With {.Text = item.Caption, .Checked = CType(item, PropertyManagerPageCheckbox).Checked, .AutoSize = True}
                    AddHandler box.CheckedChanged, Sub() CType(item, PropertyManagerPageCheckbox).Checked = box.Checked
                    Return box
                Case TypeOf item Is PropertyManagerPageButton
                    Return NewButton(item.Caption, Sub() PressButton(item.Id))
                Case Else
                    Return New Label With {.Text = item.Caption, .AutoSize = True}
            End Select
        End Function

        Private Function NewButton(ByVal caption As String, ByVal pressed As Action) As Button
            Dim button As New Button With {.Text = caption, .AutoSize = True}
            AddHandler button.Click, Sub() pressed()
            Return button
        End Function

        ''' <summary>What a click on the page's button with that id does.</summary>
        Public Sub PressButton(ByVal Id As Integer)
            handler.OnButtonPress(Id)
        End Sub

        ''' <summary>What OK (0) or Cancel (1) does: the handler is told and the window closes.</summary>
        Public Sub Close(ByVal Okay As Boolean)
            app.ActivePage = Nothing
            handler.OnClose(If(Okay, 0, 1))
            If window IsNot Nothing AndAlso Not window.IsDisposed Then window.Close()
        End Sub
    End Class

    Public Class PropertyManagerPageGroup
        Friend ReadOnly Id As Integer
        Friend ReadOnly Caption As String
        Friend ReadOnly Controls As New List(Of PropertyManagerPageControl)

        Friend Sub New(ByVal groupId As Integer, ByVal groupCaption As String)
            Id = groupId
            Caption = groupCaption
        End Sub

        ''' <summary>Adds a control of the type given (1 label, 2 checkbox, 3 button, 5 textbox).</summary>
        Public Function AddControl(ByVal Id As Integer, ByVal ControlType As Integer, ByVal Caption As String, ByVal LeftAlign As Integer, ByVal Options As Integer, ByVal Tip As String) As Object
            ' LeftAlign, Options and Tip are ignored in this stub, so no alignment, visibility,
            ' enabled state or tooltip is applied; SolidWorks uses them when it creates the
            ' control.
            Dim item As PropertyManagerPageControl
            Select Case ControlType
                Case 2 : item = New PropertyManagerPageCheckbox
                Case 3 : item = New PropertyManagerPageButton
                Case 5 : item = New PropertyManagerPageTextbox With {.Text = Caption}
                ' Any other control type, such as an option button, list box or combo box, becomes
                ' a plain label in this stub; SolidWorks creates a control of that type.
                Case Else : item = New PropertyManagerPageLabel
            End Select
            item.Id = Id
            item.Caption = Caption
            Controls.Add(item)
            Return item
        End Function
    End Class

    Public Class PropertyManagerPageControl
        Public Id As Integer
        Public Caption As String
    End Class

    Public Class PropertyManagerPageLabel
        Inherits PropertyManagerPageControl
    End Class

    Public Class PropertyManagerPageButton
        Inherits PropertyManagerPageControl
    End Class

    Public Class PropertyManagerPageTextbox
        Inherits PropertyManagerPageControl
        Public Text As String
    End Class

    Public Class PropertyManagerPageCheckbox
        Inherits PropertyManagerPageControl
        Public Checked As Boolean
    End Class

End Namespace
