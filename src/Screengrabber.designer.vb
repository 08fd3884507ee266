<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScreenGrabber
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ScreenGrabber))
        Me.ButtonGrab = New System.Windows.Forms.Button
        Me.ButtonClose = New System.Windows.Forms.Button
        Me.AutoTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'ButtonGrab
        '
        Me.ButtonGrab.BackgroundImage = CType(resources.GetObject("ButtonGrab.BackgroundImage"), System.Drawing.Image)
        Me.ButtonGrab.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonGrab.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonGrab.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonGrab.FlatAppearance.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me.ButtonGrab.FlatAppearance.BorderSize = 0
        Me.ButtonGrab.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonGrab.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonGrab.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonGrab.Location = New System.Drawing.Point(0, 0)
        Me.ButtonGrab.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonGrab.Name = "ButtonGrab"
        Me.ButtonGrab.Size = New System.Drawing.Size(18, 18)
        Me.ButtonGrab.TabIndex = 0
        Me.ButtonGrab.UseVisualStyleBackColor = True
        '
        'ButtonClose
        '
        Me.ButtonClose.BackgroundImage = CType(resources.GetObject("ButtonClose.BackgroundImage"), System.Drawing.Image)
        Me.ButtonClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonClose.FlatAppearance.BorderColor = System.Drawing.Color.Cyan
        Me.ButtonClose.FlatAppearance.BorderSize = 0
        Me.ButtonClose.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonClose.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonClose.Location = New System.Drawing.Point(17, 0)
        Me.ButtonClose.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(18, 18)
        Me.ButtonClose.TabIndex = 1
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'AutoTimer
        '
        '
        'TopPanel
        '
        Me.TopPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(451, 16)
        Me.TopPanel.TabIndex = 0
        '
        'ScreenGrabber
        '
        Me.AcceptButton = Me.ButtonGrab
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonClose
        Me.ClientSize = New System.Drawing.Size(451, 370)
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.ButtonGrab)
        Me.Controls.Add(Me.TopPanel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(100, 100)
        Me.Name = "ScreenGrabber"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Cyan
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonGrab As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents AutoTimer As System.Windows.Forms.Timer
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
End Class
