<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReconcileMaterials
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReconcileMaterials))
        Me.grpSolidWorks = New System.Windows.Forms.GroupBox()
        Me.cmdDeleteSW = New System.Windows.Forms.Button()
        Me.trvSW = New System.Windows.Forms.TreeView()
        Me.cmdUpload = New System.Windows.Forms.Button()
        Me.grpC3D = New System.Windows.Forms.GroupBox()
        Me.cmdDeleteC3D = New System.Windows.Forms.Button()
        Me.trvC3D = New System.Windows.Forms.TreeView()
        Me.cmdDownload = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lblUpdated = New System.Windows.Forms.Label()
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.chkMirrorSelect = New System.Windows.Forms.CheckBox()
        Me.grpSolidWorks.SuspendLayout()
        Me.grpC3D.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpSolidWorks
        '
        Me.grpSolidWorks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpSolidWorks.Controls.Add(Me.cmdDeleteSW)
        Me.grpSolidWorks.Controls.Add(Me.trvSW)
        Me.grpSolidWorks.Controls.Add(Me.cmdUpload)
        Me.grpSolidWorks.Location = New System.Drawing.Point(12, 77)
        Me.grpSolidWorks.Name = "grpSolidWorks"
        Me.grpSolidWorks.Size = New System.Drawing.Size(345, 372)
        Me.grpSolidWorks.TabIndex = 0
        Me.grpSolidWorks.TabStop = False
        Me.grpSolidWorks.Text = "SolidWorks"
        '
        'cmdDeleteSW
        '
        Me.cmdDeleteSW.Location = New System.Drawing.Point(6, 343)
        Me.cmdDeleteSW.Name = "cmdDeleteSW"
        Me.cmdDeleteSW.Size = New System.Drawing.Size(107, 23)
        Me.cmdDeleteSW.TabIndex = 7
        Me.cmdDeleteSW.Text = "Delete"
        Me.cmdDeleteSW.UseVisualStyleBackColor = True
        '
        'trvSW
        '
        Me.trvSW.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trvSW.CheckBoxes = True
        Me.trvSW.Location = New System.Drawing.Point(6, 19)
        Me.trvSW.Name = "trvSW"
        Me.trvSW.Size = New System.Drawing.Size(333, 318)
        Me.trvSW.TabIndex = 0
        '
        'cmdUpload
        '
        Me.cmdUpload.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdUpload.Location = New System.Drawing.Point(119, 343)
        Me.cmdUpload.Name = "cmdUpload"
        Me.cmdUpload.Size = New System.Drawing.Size(220, 23)
        Me.cmdUpload.TabIndex = 4
        Me.cmdUpload.Text = "Upload Selected Material(s)  >>"
        Me.cmdUpload.UseVisualStyleBackColor = True
        '
        'grpC3D
        '
        Me.grpC3D.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpC3D.Controls.Add(Me.cmdDeleteC3D)
        Me.grpC3D.Controls.Add(Me.trvC3D)
        Me.grpC3D.Controls.Add(Me.cmdDownload)
        Me.grpC3D.Location = New System.Drawing.Point(368, 77)
        Me.grpC3D.Name = "grpC3D"
        Me.grpC3D.Size = New System.Drawing.Size(345, 372)
        Me.grpC3D.TabIndex = 1
        Me.grpC3D.TabStop = False
        Me.grpC3D.Text = "telveTro"
        '
        'cmdDeleteC3D
        '
        Me.cmdDeleteC3D.Location = New System.Drawing.Point(232, 343)
        Me.cmdDeleteC3D.Name = "cmdDeleteC3D"
        Me.cmdDeleteC3D.Size = New System.Drawing.Size(107, 23)
        Me.cmdDeleteC3D.TabIndex = 6
        Me.cmdDeleteC3D.Text = "Delete"
        Me.cmdDeleteC3D.UseVisualStyleBackColor = True
        '
        'trvC3D
        '
        Me.trvC3D.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trvC3D.CheckBoxes = True
        Me.trvC3D.Location = New System.Drawing.Point(6, 19)
        Me.trvC3D.Name = "trvC3D"
        Me.trvC3D.Size = New System.Drawing.Size(333, 318)
        Me.trvC3D.TabIndex = 0
        '
        'cmdDownload
        '
        Me.cmdDownload.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdDownload.Location = New System.Drawing.Point(6, 343)
        Me.cmdDownload.Name = "cmdDownload"
        Me.cmdDownload.Size = New System.Drawing.Size(220, 23)
        Me.cmdDownload.TabIndex = 5
        Me.cmdDownload.Text = "<<  Download Selected Material(s)"
        Me.cmdDownload.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(529, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(184, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Update from Server"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'lblUpdated
        '
        Me.lblUpdated.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUpdated.AutoSize = True
        Me.lblUpdated.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpdated.Location = New System.Drawing.Point(535, 38)
        Me.lblUpdated.Name = "lblUpdated"
        Me.lblUpdated.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUpdated.Size = New System.Drawing.Size(159, 13)
        Me.lblUpdated.TabIndex = 6
        Me.lblUpdated.Text = "Last Update: 09/13/2019 14:56"
        Me.lblUpdated.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblLoading
        '
        Me.lblLoading.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLoading.Location = New System.Drawing.Point(291, 151)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(144, 26)
        Me.lblLoading.TabIndex = 7
        Me.lblLoading.Text = "Loading Materials..."
        Me.lblLoading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(264, 45)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 8
        Me.PictureBox1.TabStop = False
        '
        'chkMirrorSelect
        '
        Me.chkMirrorSelect.AutoSize = True
        Me.chkMirrorSelect.Checked = True
        Me.chkMirrorSelect.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMirrorSelect.Location = New System.Drawing.Point(622, 64)
        Me.chkMirrorSelect.Name = "chkMirrorSelect"
        Me.chkMirrorSelect.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkMirrorSelect.Size = New System.Drawing.Size(85, 17)
        Me.chkMirrorSelect.TabIndex = 9
        Me.chkMirrorSelect.Text = "Mirror Select"
        Me.chkMirrorSelect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMirrorSelect.UseVisualStyleBackColor = True
        '
        'frmReconcileMaterials
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(725, 461)
        Me.Controls.Add(Me.chkMirrorSelect)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblLoading)
        Me.Controls.Add(Me.lblUpdated)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.grpC3D)
        Me.Controls.Add(Me.grpSolidWorks)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReconcileMaterials"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Reconcile Materials"
        Me.grpSolidWorks.ResumeLayout(False)
        Me.grpC3D.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents grpSolidWorks As System.Windows.Forms.GroupBox
    Friend WithEvents trvSW As TreeView
    Friend WithEvents grpC3D As GroupBox
    Friend WithEvents trvC3D As TreeView
    Friend WithEvents Button1 As Button
    Friend WithEvents cmdUpload As Button
    Friend WithEvents cmdDownload As Button
    Friend WithEvents lblUpdated As Label
    Friend WithEvents lblLoading As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents cmdDeleteSW As Button
    Friend WithEvents cmdDeleteC3D As Button
    Friend WithEvents chkMirrorSelect As CheckBox
End Class
