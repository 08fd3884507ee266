''' <summary>
''' The screen grab and dropped files, through the main window.
''' </summary>
Public Class GrabAndDropTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own window on the default options, because OpenGrabForm deletes the
    ''' stored options file before opening it, and Dispose closes the window again.
    ''' </summary>
    Private ReadOnly form As GrabForm = OpenGrabForm()

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
    End Sub

    ''' <summary>
    ''' Clicks Grab, then moves the grab window by its top strip and presses its button.
    ''' </summary>
    Private Sub GrabPressing(ByVal press As Func(Of ScreenGrabber, Button))
        ' The timer is started before the click, so its tick half a second later can find the grab
        ' window that Grab opens; Stop keeps the tick from running a second time.
        Dim timer As New Timer With {.Interval = 500}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   ' Single throws unless exactly one grab window is open, so a
                                   ' grab window left open by an earlier step fails the test here.
                                   Dim grabber As ScreenGrabber = Application.OpenForms.OfType(Of ScreenGrabber).Single()
                                   ' Pressing the top strip at (50, 5) and moving to (60, 15)
                                   ' drags the grab window 10 pixels right and 10 down; the first
                                   ' test sees this as GrabRectangle moving from (540, 340) to
                                   ' (550, 350).
                                   CallPrivate(grabber, "TopPanel_Mousedown", grabber.TopPanel, New MouseEventArgs(MouseButtons.Left, 1, 50, 5, 0))
                                   CallPrivate(grabber, "TopPanel_MouseMove", grabber.TopPanel, New MouseEventArgs(MouseButtons.Left, 0, 60, 15, 0))
                                   ' The caller's button ends the grab: ButtonGrab takes a picture
                                   ' and ButtonClose leaves the panel's picture as it was.
                                   press(grabber).PerformClick()
                               End Sub
        timer.Start()
        form.grabImage.PerformClick()
    End Sub

    <Fact>
    Public Sub GrabTakesTheRegionInsideTheFrameAndRemembersItsPlace()
        ' The borderless magenta window covers (500, 300) to (900, 700), and the moved frame at
        ' (550, 350), 200 by 150, lies wholly inside it.
        Dim target As New Form With {.FormBorderStyle = FormBorderStyle.None, .BackColor = Color.Magenta, .StartPosition = FormStartPosition.Manual, .Location = New Point(500, 300), .Size = New Size(400, 400)}
        target.Show()
        ' DoEvents lets the magenta window paint before the screen is captured.
        Application.DoEvents()
        GlobalVariables.CurrentProgramOptions.GrabRectangle = New Rectangle(540, 340, 200, 150)
        GrabPressing(Function(grabber) grabber.ButtonGrab)
        target.Close()
        Dim grabbed As Bitmap = form.srcPicture.Image
        ' A magenta centre pixel shows the picture came from the screen inside the frame.
        Assert.Equal(Color.Magenta.ToArgb(), grabbed.GetPixel(grabbed.Width \ 2, grabbed.Height \ 2).ToArgb())
        Assert.Equal(New Point(550, 350), GlobalVariables.CurrentProgramOptions.GrabRectangle.Location)
        Assert.Equal(New Size(200, 150), GlobalVariables.CurrentProgramOptions.GrabRectangle.Size)

        ' Closing without grabbing must keep the very same Bitmap object in the panel.
        GrabPressing(Function(grabber) grabber.ButtonClose)
        Assert.Same(grabbed, form.srcPicture.Image)
    End Sub

    <Fact>
    Public Sub GrabTakesOnlyThePartOfTheFrameOnTheScreen()
        Dim screen As Rectangle = SystemInformation.VirtualScreen
        GlobalVariables.CurrentProgramOptions.GrabRectangle = New Rectangle(screen.Right - 110, screen.Bottom - 110, 200, 150)
        GrabPressing(Function(grabber) grabber.ButtonGrab)
        ' Moved to 100 left of the right edge and 100 above the bottom; the region starts 1 and 17
        ' pixels further in.
        Dim grabbed As Bitmap = form.srcPicture.Image
        ' After the move, 100 pixels of the frame remain on screen each way, so the region is 100
        ' - 1 = 99 wide and 100 - 17 = 83 high.
        Assert.Equal(New Size(99, 83), grabbed.Size)
        ' Below the screen's bottom edge nothing is taken and the picture stays.
        GlobalVariables.CurrentProgramOptions.GrabRectangle = New Rectangle(0, screen.Bottom - 20, 200, 150)
        ' This frame moves to Bottom - 10, and its region starts 17 lower, at Bottom + 7, which is
        ' off the screen, so Grab takes nothing.
        GrabPressing(Function(grabber) grabber.ButtonGrab)
        Assert.Same(grabbed, form.srcPicture.Image)
    End Sub

    <Fact>
    Public Sub DroppedFilesAndFoldersAreEachInterpreted()
        ' The folder is deleted and made again so files left from an earlier run do not join the
        ' drop.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "grabber-drop")
        If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
        IO.Directory.CreateDirectory(folder)
        ' The rows are taken in reverse order so the second picture differs from the first and the
        ' two output blocks can be told apart.
        Dim second() As String = InterpretTests.Puzzle.Reverse().ToArray()
        ' One dropped path is a file and the other is a folder; each picture inside the folder is
        ' read in the folder's place.
        Dim files() As String = {IO.Path.Combine(IO.Path.GetTempPath(), "first.png"), folder}
        DrawSudoku(InterpretTests.Puzzle).Save(files(0), Imaging.ImageFormat.Png)
        DrawSudoku(second).Save(folder & "/second.bmp", Imaging.ImageFormat.Bmp)
        ' The text file must be skipped, because the expected output has no block for it.
        IO.File.WriteAllText(folder & "/notes.txt", "not a picture")
        Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        CallPrivate(form, "GrabForm_DragDrop", form, drop)
        ' Each picture gives its file name and then its nine rows, every line ending in CRLF, in
        ' drop order.
        Dim expected As String = "first.png" & vbCrLf & String.Join(vbCrLf, InterpretTests.Puzzle) & vbCrLf &
                                 "second.bmp" & vbCrLf & String.Join(vbCrLf, second) & vbCrLf
        Assert.Equal(expected, form.outputText.Text)
    End Sub
End Class
