''' <summary>
''' Selecting, cropping, panning and the overlays of the picture panel, driven with its mouse events.
''' </summary>
Public Class PanelTests
    Implements IDisposable

    Private ReadOnly form As GrabForm = OpenGrabForm()

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
    End Sub

    ''' <summary>
    ''' Where a picture point is on the panel, for a picture smaller than the panel (centred).
    ''' </summary>
    Private Function OnPanel(ByVal x As Integer, ByVal y As Integer) As Point
        Dim panel As ImagePanner = form.srcPicture
        ' Each side's margin is half the spare width or height, rounded down; for example, a
        ' 300-wide picture in a 500-wide panel would start at x = 100.
        Return New Point(x + (panel.ClientSize.Width - panel.Image.Width) \ 2, y + (panel.ClientSize.Height - panel.Image.Height) \ 2)
    End Function

    Private Sub Drag(ByVal button As MouseButtons, ByVal from As Point, ByVal [to] As Point)
        Dim panel As ImagePanner = form.srcPicture
        ' A down, one move and an up at the end point make up a whole drag; a left drag selects
        ' and a right drag pans.
        CallPrivate(panel, "OnMouseDown", New MouseEventArgs(button, 1, from.X, from.Y, 0))
        CallPrivate(panel, "OnMouseMove", New MouseEventArgs(button, 0, [to].X, [to].Y, 0))
        CallPrivate(panel, "OnMouseUp", New MouseEventArgs(button, 1, [to].X, [to].Y, 0))
    End Sub

    Private Shared Function HalfBlack() As Bitmap
        Dim picture As New Bitmap(300, 200)
        Using g As Graphics = Graphics.FromImage(picture)
            g.Clear(Color.White)
            ' Black fills the right half from column 150, so testing one pixel on each side shows
            ' which part a crop kept.
            g.FillRectangle(Brushes.Black, 150, 0, 150, 200)
        End Using
        Return picture
    End Function

    <Fact>
    Public Sub CropCutsOutTheSelectionMadeWithTheMouseAndResetUndoesIt()
        ShowPicture(form, HalfBlack())
        ' The selection is kept in picture coordinates, so dragging from (100, 50) to (200, 100)
        ' gives a 100 by 50 rectangle.
        Drag(MouseButtons.Left, OnPanel(100, 50), OnPanel(200, 100))
        Assert.Equal(New Rectangle(100, 50, 100, 50), form.srcPicture.SelectRectangle)
        form.ButtonCrop.PerformClick()
        Dim cropped As Bitmap = form.srcPicture.Image
        ' The crop is enlarged eight times to 800 by 400; pixel 200 maps back to column 125, which
        ' is white, and pixel 600 maps back to column 175, which is black.
        Assert.Equal(New Size(800, 400), cropped.Size)
        Assert.Equal(Color.White.ToArgb(), cropped.GetPixel(200, 200).ToArgb())
        Assert.Equal(Color.Black.ToArgb(), cropped.GetPixel(600, 200).ToArgb())
        form.ButtonResetImage.PerformClick()
        ' Reset must bring back the loaded 300 by 200 picture.
        Assert.Equal(New Size(300, 200), form.srcPicture.Image.Size)
    End Sub

    <Fact>
    Public Sub DoubleClickCropsAndASelectionStaysInsideThePicture()
        ShowPicture(form, HalfBlack())
        ' The drag runs past the right edge and above the top, so the selection is clamped to x
        ' 250 to 300 and y 0 to 150.
        Drag(MouseButtons.Left, OnPanel(250, 150), OnPanel(400, -60))
        Assert.Equal(New Rectangle(250, 0, 50, 150), form.srcPicture.SelectRectangle)
        ' A down event with a click count of 2 comes before the double click, as in a real double
        ' click.
        CallPrivate(form.srcPicture, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 2, 10, 10, 0))
        CallPrivate(form.srcPicture, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 10, 10, 0))
        ' The 50 by 150 selection is enlarged eight times to 400 by 1200, as Crop does.
        Assert.Equal(New Size(400, 1200), form.srcPicture.Image.Size)
    End Sub

    <Fact>
    Public Sub CropStraightensAPuzzleTurnedEitherWay()
        form.gridPercent.Value = 70
        For Each angle In {-4, 4}
            Dim turned As New Bitmap(420, 420)
            Using g As Graphics = Graphics.FromImage(turned)
                g.Clear(Color.White)
                g.TranslateTransform(210, 210)
                g.RotateTransform(angle)
                ' The puzzle with 38-pixel cells is 362 pixels square, so drawing it at -181 after
                ' the translation centres it at (210, 210) before the turn.
                g.DrawImage(DrawSudoku(InterpretTests.Puzzle, 38), -181, -181)
            End Using
            ShowPicture(form, turned)
            ' Selecting the whole 420 by 420 picture and cropping must straighten the grid,
            ' because Interpret must then read every cell.
            Drag(MouseButtons.Left, OnPanel(0, 0), OnPanel(420, 420))
            form.ButtonCrop.PerformClick()
            Assert.Equal(String.Join(vbCrLf, InterpretTests.Puzzle), Interpret(form))
        Next
    End Sub

    <Fact>
    Public Sub ALargePicturePansWithinItsBoundsAndANewPictureDropsTheSelection()
        ShowPicture(form, New Bitmap(600, 500))
        Dim panel As ImagePanner = form.srcPicture
        ' A right drag moves the view against the mouse, so moving 100 left and 50 up shifts
        ' Origin to (100, 50).
        Drag(MouseButtons.Right, New Point(300, 300), New Point(200, 250))
        Assert.Equal(New Point(100, 50), panel.Origin)
        Assert.True(panel.Panned)
        ' A 300-pixel drag would overshoot, so Origin is clamped where the picture's far corner
        ' meets the panel's corner.
        Drag(MouseButtons.Right, New Point(300, 300), New Point(0, 0))
        Assert.Equal(New Point(600 - panel.ClientSize.Width, 500 - panel.ClientSize.Height), panel.Origin)
        Drag(MouseButtons.Left, New Point(10, 10), New Point(50, 50))
        ' While panned, the selection adds Origin to the panel coordinates, which gives a 40 by 40
        ' rectangle 10 pixels past Origin.
        Assert.Equal(New Rectangle(600 - panel.ClientSize.Width + 10, 500 - panel.ClientSize.Height + 10, 40, 40), panel.SelectRectangle)
        ShowPicture(form, HalfBlack())
        ' A new picture must clear both the selection and the pan.
        Assert.Equal(Rectangle.Empty, panel.SelectRectangle)
        Assert.Equal(Point.Empty, panel.Origin)
    End Sub

    Private Function Overlay(ByVal colour As Color) As Integer
        Dim shot As New Bitmap(form.srcPicture.Width, form.srcPicture.Height)
        ' DrawToBitmap renders the panel together with its overlays, so their pixels can be
        ' counted by colour.
        form.srcPicture.DrawToBitmap(shot, New Rectangle(Point.Empty, shot.Size))
        Return Aggregate x In Enumerable.Range(0, shot.Width), y In Enumerable.Range(0, shot.Height)
               Where shot.GetPixel(x, y).ToArgb() = colour.ToArgb() Into Count()
    End Function

    <Fact>
    Public Sub AnalyseFindsTheCellsAndSignAreasThatTheButtonsShow()
        form.futoshikiCheck.SelectedIndex = 1
        ShowPicture(form, DrawFutoshiki({"1<2.3", "V . ^", "3.1>2", ". . .", "2.3.1"}, True))
        form.outputText.Text = "kept"
        form.ButtonAnalyse.PerformClick()
        ' Analyse must leave the output text untouched.
        Assert.Equal("kept", form.outputText.Text)
        ' Analyse alone draws no overlay; each overlay appears only once its toggle is clicked.
        Assert.Equal(0, Overlay(Color.Blue))
        form.toggleCells.PerformClick()
        ' 9 * 4 * 30 = 1080 is a lower bound on the outline pixels of nine cells with four sides
        ' each.
        Assert.True(Overlay(Color.Blue) > 9 * 4 * 30)
        form.toggleFutoShiki.PerformClick()
        ' The 3 by 3 puzzle has 6 sign places between columns and 6 between rows, so 12 * 20 = 240
        ' green pixels is a lower bound.
        Assert.True(Overlay(Color.Green) > 12 * 20)
        form.toggleCells.PerformClick()
        ' A second click on toggleCells hides the cell outlines again.
        Assert.Equal(0, Overlay(Color.Blue))
    End Sub

    <Fact>
    Public Sub InterpretWithASelectionReadsOnlyTheSelection()
        Dim picture As New Bitmap(440, 380)
        Using g As Graphics = Graphics.FromImage(picture)
            g.Clear(Color.White)
            g.DrawImage(DrawSudoku(InterpretTests.Puzzle), 0, 0)
            ' The black band at x 400 to 440 lies outside the selection from (0, 0) to (380, 380),
            ' so only the grid may be read.
            g.FillRectangle(Brushes.Black, 400, 0, 40, 380)
        End Using
        ShowPicture(form, picture)
        Drag(MouseButtons.Left, OnPanel(0, 0), OnPanel(380, 380))
        Assert.Equal(String.Join(vbCrLf, InterpretTests.Puzzle), Interpret(form))
    End Sub
End Class
