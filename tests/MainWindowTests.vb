''' <summary>
''' The main window's start, picture and options.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' The field is not ReadOnly because two tests close this window and put a new one in its
    ''' place, which Dispose then closes.
    ''' </summary>
    Private form As GrabForm = OpenGrabForm()

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
    End Sub

    <Fact>
    Public Sub StartFillsTheWindowFromTheDefaultsAndLoadsTheSamples()
        ' The title must hold the program name, a version number of the form digits.digits, and an
        ' author credit.
        Assert.Matches("^SudokuGrabber V\d+\.\d+.* by Alex Morgan$", form.Text)
        Assert.Equal(0, form.futoshikiCheck.SelectedIndex)
        Assert.Equal(85D, form.gridPercent.Value)
        Assert.Equal(0.95D, form.blackLevel.Value)
        Assert.Equal("Adaptive", form.MonochromeMethod.Text)
        Assert.True(form.IndividualOCRCheckBox.Checked)
        ' individual_zones(0) is the sample list for digit 1, and six samples are expected in it
        ' after the samples file is loaded at start.
        Assert.Equal(6, SimpleOCR.individual_zones(0).Count)
    End Sub

    <Fact>
    Public Sub LoadShowsTheChosenPicture()
        ShowPicture(form, New Bitmap(120, 80))
        Assert.Equal(New Size(120, 80), form.srcPicture.Image.Size)
    End Sub

    <Fact>
    Public Sub RotateTurnsThePictureAQuarter()
        Dim picture As New Bitmap(30, 20)
        ' The red corner pixel tracks each turn: clockwise moves it to (19, 0) of the 20 by 30
        ' result, and two anticlockwise turns from there move it to (0, 29).
        picture.SetPixel(0, 0, Color.Red)
        ShowPicture(form, picture)
        form.ButtonRotateCW.PerformClick()
        Dim turned As Bitmap = form.srcPicture.Image
        Assert.Equal(New Size(20, 30), turned.Size)
        Assert.Equal(Color.Red.ToArgb(), turned.GetPixel(19, 0).ToArgb())
        form.ButtonRotateAC.PerformClick()
        form.ButtonRotateAC.PerformClick()
        Assert.Equal(Color.Red.ToArgb(), CType(form.srcPicture.Image, Bitmap).GetPixel(0, 29).ToArgb())
    End Sub

    <Fact>
    Public Sub ShowPutsTheMonochromePictureInThePanel()
        ShowPicture(form, DrawSudoku(InterpretTests.Puzzle))
        form.ButtonShow.PerformClick()
        ' Show must put ImageManipulation's monochrome bitmap itself into the panel, so
        ' Assert.Same checks the object and not just its pixels.
        Assert.Same(ImageManipulation.monoBitmap, form.srcPicture.Image)
        ' Row 200 crosses both the grid lines and the cells, so exactly black and white must
        ' appear, with no grey left.
        Dim colours = From x In Enumerable.Range(0, 380) Select ImageManipulation.monoBitmap.GetPixel(x, 200).ToArgb() Distinct
        Assert.Equal({Color.Black.ToArgb(), Color.White.ToArgb()}.OrderBy(Function(c) c), colours.OrderBy(Function(c) c))
    End Sub

    <Fact>
    Public Sub ShowEdgeFiltersTreatEveryRowOfAPictureAlike()
        ' Black fills columns 150 to 300 of the 301-pixel-wide picture, so every row has the same
        ' single edge.
        Dim picture As New Bitmap(301, 200)
        Using g As Graphics = Graphics.FromImage(picture)
            g.Clear(Color.White)
            g.FillRectangle(Brushes.Black, 150, 0, 151, 200)
        End Using
        ShowPicture(form, picture)
        ' Monochrome method 1 is chosen once, and edge modes 1 to 3 are each tried with it.
        form.MonochromeMethod.SelectedIndex = 1
        For mode = 1 To 3
            form.EdgeDetectionMode.SelectedIndex = mode
            form.ButtonShow.PerformClick()
            Dim shown As Bitmap = form.srcPicture.Image
            Dim middle = From x In Enumerable.Range(0, 301) Select shown.GetPixel(x, 100).ToArgb()
            ' Rows 1 to 198 must match row 100 pixel for pixel; the top and bottom rows are left
            ' out of the comparison.
            For y = 1 To 198
                Assert.Equal(middle, From x In Enumerable.Range(0, 301) Select shown.GetPixel(x, y).ToArgb())
            Next
        Next
    End Sub

    <Fact>
    Public Sub DefaultRestoresTheDefaultSettings()
        form.gridPercent.Value = 50
        form.IndividualOCRCheckBox.Checked = False
        form.ButtonDefaults.PerformClick()
        Assert.Equal(85D, form.gridPercent.Value)
        Assert.True(form.IndividualOCRCheckBox.Checked)
    End Sub

    <Fact>
    Public Sub SettingsAndPlaceAreStoredOnCloseAndRestoredAtTheNextStart()
        ' Closing must store both the options and the window's place, and the new window must read
        ' them back.
        form.futoshikiCheck.SelectedIndex = 2
        form.cellTolerance.Value = 20
        form.Location = New Point(40, 30)
        form.Close()
        form = New GrabForm()
        form.Show()
        Assert.Equal(2, form.futoshikiCheck.SelectedIndex)
        Assert.Equal(20D, form.cellTolerance.Value)
        Assert.Equal(New Point(40, 30), form.Location)
        ' Going back to index 0 must set cellTolerance to 15 rather than keep the restored 20.
        form.futoshikiCheck.SelectedIndex = 0
        Assert.Equal(15D, form.cellTolerance.Value)
    End Sub

    <Fact>
    Public Sub AnUnreadableOptionsFileStartsOnTheDefaults()
        form.Close()
        ' Text that is not options must not stop the start, because LoadProgramOptions catches the
        ' failed import and keeps the defaults.
        IO.File.WriteAllText(Application.StartupPath & "/ProgramOptions.bin", "not options")
        form = New GrabForm()
        form.Show()
        Assert.Equal(85D, form.gridPercent.Value)
    End Sub

    <Fact>
    Public Sub ExportThenImportBringsTheSettingsBack()
        Dim file As String = IO.Path.GetTempFileName()
        form.blackLevel.Value = 0.8D
        ' getControls is called before the export and setControls after the import, so the 0.8 set
        ' in the window reaches the file and comes back from it over the defaults.
        form.getControls()
        ImportExport.exportSolverOptions(file)
        form.ButtonDefaults.PerformClick()
        ImportExport.importSolverOptions(file)
        form.setControls()
        Assert.Equal(0.8D, form.blackLevel.Value)
        IO.File.WriteAllText(file, "not options")
        ' importSolverOptions throws when the file cannot be read, because only LoadProgramOptions
        ' catches the failure.
        Assert.ThrowsAny(Of Exception)(Sub() ImportExport.importSolverOptions(file))
    End Sub
End Class
