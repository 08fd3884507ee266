''' <remarks>
''' This class shows a tool to manually select a rectangle (or sub region) of the screen.
''' When the form is loaded, it gets the sub screen from the settings and shows it on the form.
''' The user can manually manipulate the sub screen by the mouse (moving and resizing). Instead
''' of arrows, the thin rectangle, which represents the boundary of the sub screen, will be 
''' painted into the form.
''' </remarks>
Public Class ScreenGrabber
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses for KeyDown, MouseMove and MouseUp follow the
    ''' field when a new form is assigned to it in Load.
    ''' </summary>
    Private WithEvents hiddenForm As New Form
    Private mousePoint As New Point
    Private processResize As Boolean
    ''' <summary>
    ''' The screen region inside the red frame, below the top strip, at the last grab.
    ''' </summary>
    Private region As Rectangle
    ''' <remarks>
    ''' This class constructor calls the designer generated Initialize procedure.
    ''' </remarks>
    Public Sub New()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler TopPanel.MouseDown, AddressOf TopPanel_Mousedown
        AddHandler hiddenForm.MouseDown, AddressOf hiddenForm_Mousedown
    End Sub
    ''' <remarks>
    ''' This procedure draws the rectangle of the rectangle into the form.
    ''' </remarks>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Me.DrawImage(e.Graphics)
        MyBase.OnPaint(e)
    End Sub
    ''' <remarks>
    ''' This procedure actually draw a dotted red thin rectangle into the form.
    ''' </remarks>
    Private Sub DrawImage(ByRef g As Graphics)
        Dim p As Pen = New Pen(Color.Red, 2)
        p.DashStyle = Drawing2D.DashStyle.Dot
        g.Clear(BackColor)
        ' The border starts below the 16-pixel TopPanel. With a 451x370 client it is drawn at
        ' (0,16), sized 451x354.
        g.DrawRectangle(p, New Rectangle(Me.DisplayRectangle.X, Me.DisplayRectangle.Y + 16, Me.DisplayRectangle.Width, Me.DisplayRectangle.Height - 16))
        p.Dispose()
    End Sub
    ''' <remarks>
    ''' This procedure is executed when the form is loaded.
    ''' It gets the screen rectangle from the settings and shows it in the form.
    ''' Furthermore, it creates a tool-window for moving and resizing the form.
    ''' </remarks>
    Private Sub GrabScreenForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Keeps Move and Resize from placing the tool window while Location and Size are set,
        ' before it has been shown.
        processResize = False
        ' BackColor equals TransparencyKey, so everything but the border, top strip and buttons is
        ' see-through.
        Me.BackColor = Color.Cyan
        Me.TransparencyKey = Color.Cyan
        ' Before the first grab nothing is stored, and the designer's centred frame is kept.
        ' Manual keeps a stored place from being replaced by that centred start.
        If Not GlobalVariables.CurrentProgramOptions.GrabRectangle.IsEmpty Then
            Me.StartPosition = FormStartPosition.Manual
            Location = GlobalVariables.CurrentProgramOptions.GrabRectangle.Location
            Me.Size = GlobalVariables.CurrentProgramOptions.GrabRectangle.Size
        End If
        Me.Refresh()
        AutoTimer.Start()

        hiddenForm = New Form
        ' AddHandler is not carried over to a reassigned WithEvents field, so the MouseDown
        ' handler must be attached again to the new form.
        AddHandler hiddenForm.MouseDown, AddressOf hiddenForm_Mousedown
        ' Pixels in the TransparencyKey colour let clicks pass through, so this nearly invisible
        ' window sits over the region to catch drag clicks.
        hiddenForm.Opacity = 0.05
        hiddenForm.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        hiddenForm.Icon = Nothing
        hiddenForm.MaximizeBox = False
        hiddenForm.MinimizeBox = False
        hiddenForm.Text = Nothing
        hiddenForm.ShowInTaskbar = False
        hiddenForm.Cursor = System.Windows.Forms.Cursors.Default
        ' An owned form stays in front of its owner and is closed with it.
        hiddenForm.Owner = Me
        hiddenForm.Show()
        processResize = True
        Call hiddenFormSize()
        TopMost = True
    End Sub
    ''' <remarks>
    ''' This procedure changes the location and the size of the moving/resizing form.
    ''' </remarks>
    Private Sub hiddenFormSize()
        ' Covers the area under the top strip, inset 2 pixels at each side. A form at (100,50)
        ' sized 451x370 gives (102,66) sized 447x352.
        hiddenForm.Location = New Point(Me.Location.X + 2, Me.Location.Y + 16)
        hiddenForm.Size = New Size(Me.Width - 4, Me.Height - 18)
    End Sub
    ''' <remarks>
    ''' This procedure handles pressing the exit button.
    ''' </remarks>
    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <remarks>
    ''' This procedure handles pressing the grab button.
    ''' </remarks>
    Private Sub ButtonGrab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGrab.Click
        DialogResult = Windows.Forms.DialogResult.OK
       
    End Sub
    ''' <remarks>
    ''' This procedure is executed when the timer-pulse occurs.
    ''' </remarks>
    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoTimer.Tick
    End Sub

    ''' <remarks>
    ''' This procedure handles losing form focus.
    ''' </remarks>
    Private Sub ScreenGrabber_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ' Raises both windows to the top, then clears the tool window's TopMost so only the main
        ' form keeps it.
        hiddenForm.TopMost = True
        Me.TopMost = True
        Me.BringToFront()
        hiddenForm.TopMost = False
    End Sub
    ''' <remarks>
    ''' This procedure handles moving the form.
    ''' </remarks>
    Private Sub ScreenGrabber_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        If processResize Then Call hiddenFormSize()
    End Sub
    ''' <remarks>
    ''' This procedure handles resizing the form.
    ''' </remarks>
    Private Sub ScreenGrabber_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If processResize Then
            AutoTimer.Stop()
            Call hiddenFormSize()
        End If
    End Sub
    ''' <remarks>
    ''' This handles pressing keys if the hidden window is on focus.
    ''' </remarks>
    Private Sub hiddenForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles hiddenForm.KeyDown
        ' Mirrors CancelButton and AcceptButton, which only react while the main form has focus.
        ' Setting DialogResult closes a modal form.
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel
        ElseIf e.KeyCode = Keys.Enter Then
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Sub TopPanel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TopPanel.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The form moves with the cursor, so the offset from the grab point is the step.
            ' Grabbing at (10,5) and moving to (14,5) shifts the form 4 pixels right.
            Dim xDiff As Integer = e.X - mousePoint.X
            Dim yDiff As Integer = e.Y - mousePoint.Y
            Location = New Point(Location.X + xDiff, Location.Y + yDiff)
        End If
    End Sub

    Private Sub TopPanel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TopPanel.MouseUp
        mousePoint = New Point
        Me.Cursor = Cursors.Default
    End Sub
    ''' <remarks>
    ''' This handles mouse movings above the hidden window.
    ''' </remarks>
    Private Sub hiddenForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles hiddenForm.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim xDiff As Integer = e.X - mousePoint.X
            Dim yDiff As Integer = e.Y - mousePoint.Y
            Location = New Point(Location.X + xDiff, Location.Y + yDiff)
        End If
    End Sub
    ''' <remarks>
    ''' These start a drag: the MouseMove handlers move the form by the offset from this point.
    ''' </remarks>
    Private Sub TopPanel_Mousedown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        mousePoint = e.Location
        Me.Cursor = Cursors.SizeAll
    End Sub
    Private Sub hiddenForm_Mousedown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        mousePoint = e.Location
        hiddenForm.Cursor = Cursors.SizeAll
    End Sub
    ''' <remarks>
    ''' On OK the place and the region are read while the form closes: Mono no longer knows a
    ''' dialog's place once it is hidden.
    ''' </remarks>
    Private Sub ScreenGrabber_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = Windows.Forms.DialogResult.OK Then
            GlobalVariables.CurrentProgramOptions.GrabRectangle = New Rectangle(Me.Location, Me.Size)
            region = Me.RectangleToScreen(New Rectangle(Me.DisplayRectangle.X + 1, Me.DisplayRectangle.Y + 17, Me.DisplayRectangle.Width - 2, Me.DisplayRectangle.Height - 18))
        End If
    End Sub
    ''' <remarks>
    ''' Shows the frame as a dialog. On OK its place and size are stored, and the screen region
    ''' inside the red frame, below the top strip, is taken once both windows are off the screen;
    ''' of a frame partly past the screen's edge, the part on the screen. On Cancel, or when no
    ''' part is on the screen, it returns Nothing.
    ''' </remarks>
    Public Function GetGrabRegion() As Bitmap
        Dim result As DialogResult = Me.ShowDialog()
        hiddenForm.Hide()
        If result <> Windows.Forms.DialogResult.OK Then
            Return Nothing
        End If
        ' Lets the windows underneath repaint before the screen is read.
        Application.DoEvents()
        Threading.Thread.Sleep(200)
        Application.DoEvents()
        ' Only the part of the region that lies on the screen can be read; with none, nothing is.
        region.Intersect(SystemInformation.VirtualScreen)
        If region.IsEmpty Then Return Nothing
        Dim grab As New Bitmap(region.Width, region.Height, Imaging.PixelFormat.Format24bppRgb)
        Using g As Graphics = Graphics.FromImage(grab)
            g.CopyFromScreen(region.Location, Point.Empty, region.Size)
        End Using
        Return grab
    End Function
    ''' <remarks>
    ''' This handles mouse up above the hidden window.
    ''' </remarks>
    Private Sub hiddenForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles hiddenForm.MouseUp
        mousePoint = New Point
        hiddenForm.Cursor = Cursors.Default
    End Sub
   
End Class
