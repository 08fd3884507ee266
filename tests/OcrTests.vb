''' <summary>
''' The two OCR modes, the samples file and the Training window.
''' </summary>
Public Class OcrTests
    Implements IDisposable

    ''' <summary>
    ''' StartWithoutSamples moves this file to the shipped path and Dispose moves it back, so later
    ''' tests find the samples again.
    ''' </summary>
    Private ReadOnly samples As String = Application.StartupPath & "/TrainedImages.bin"
    Private ReadOnly shipped As String = Application.StartupPath & "/TrainedImages.shipped"
    Private form As GrabForm = OpenGrabForm()

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        ' The shipped copy exists only when the test called StartWithoutSamples, and any samples
        ' file written since then is deleted before the copy is moved back.
        If IO.File.Exists(shipped) Then
            IO.File.Delete(samples)
            IO.File.Move(shipped, samples)
        End If
        ' InitOCR runs again after the file is put back, because SimpleOCR's lists are shared by
        ' every test.
        SimpleOCR.InitOCR()
    End Sub

    ''' <summary>
    ''' Starts again without the samples that ship beside the program.
    ''' </summary>
    Private Sub StartWithoutSamples()
        form.Close()
        ' The file is moved rather than deleted, so Dispose can restore it, and the window
        ' reopened below starts with no samples file.
        IO.File.Move(samples, shipped)
        form = OpenGrabForm()
    End Sub

    Private Function OpenTraining() As Training
        form.buttonTrain.PerformClick()
        Return Application.OpenForms.OfType(Of Training).Single()
    End Function

    <Fact>
    Public Sub AveragedOcrReadsWithTheShippedSamples()
        ' Unchecking individual OCR selects the averaged mode, and the 42-pixel cells make the
        ' drawing a different size from the default 40.
        form.IndividualOCRCheckBox.Checked = False
        ShowPicture(form, DrawSudoku(InterpretTests.Puzzle, 42))
        Assert.Equal(String.Join(vbCrLf, InterpretTests.Puzzle), Interpret(form))
    End Sub

    <Fact>
    Public Sub AveragedOcrReadsWithTheBuiltInReferencesWhenNoSamplesShip()
        ' Without any samples file the averaged mode must still read every digit.
        StartWithoutSamples()
        form.IndividualOCRCheckBox.Checked = False
        ShowPicture(form, DrawSudoku(InterpretTests.Puzzle, 42))
        Assert.Equal(String.Join(vbCrLf, InterpretTests.Puzzle), Interpret(form))
    End Sub

    <Fact>
    Public Sub AGlyphKeepsItsPixelsThroughPackSaveLoadAndUnpack()
        Dim glyph As New Bitmap(11, 7)
        Using g As Graphics = Graphics.FromImage(glyph)
            g.Clear(Color.White)
        End Using
        ' Black pixels at opposite corners set the first and last bits: index 0, and 6 * 11 + 10 =
        ' 76, which is bit 4 of byte 9 among the (77 + 7) \ 8 = 10 packed bytes.
        glyph.SetPixel(0, 0, Color.Black)
        glyph.SetPixel(10, 6, Color.Black)
        Dim lists(8) As List(Of GlobalVariables.packedImageStructure)
        For i = 0 To 8
            lists(i) = New List(Of GlobalVariables.packedImageStructure)
        Next
        Dim packed = ImportExport.packImage(glyph)
        ' ignore is set to show that the flag survives saving and loading along with the bits.
        packed.ignore = True
        lists(6).Add(packed)
        Dim file As String = IO.Path.GetTempFileName()
        ImportExport.SavePackedImages(lists, file)
        ' Index 6 is the list for digit 7, since the lists are numbered from digit 1.
        Dim loaded = ImportExport.LoadPackedImages(file)(6).Single()
        Assert.True(loaded.ignore)
        Dim back As Bitmap = ImportExport.unpackImage(loaded)
        Dim blacks = From x In Enumerable.Range(0, 11), y In Enumerable.Range(0, 7) Where Utils.IsBlack(back, x, y) Select New Point(x, y)
        Assert.Equal({New Point(0, 0), New Point(10, 6)}, blacks)
        ' A file that is not there gives Nothing instead of throwing.
        Assert.Null(ImportExport.LoadPackedImages(file & ".none"))
    End Sub

    <Fact>
    Public Sub AGlyphLearnedAndSavedInTrainingIsReadAsItsDigitAfterARestart()
        StartWithoutSamples()
        ShowPicture(form, DrawSudoku(InterpretTests.Puzzle))
        ' Without samples, the 5 and 3 at the start of the first row are written as empty cells.
        Assert.StartsWith("..", Interpret(form))
        Dim training As Training = OpenTraining()
        Dim glyph As TreeNode = training.NewImagesTreeView.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Image at R1C1")
        training.NewImagesTreeView.SelectedNode = glyph
        ' Button5 must learn the selected glyph as digit 5, because after the restart
        ' individual_zones(4), the list for digit 5, holds exactly one sample.
        training.Button5.PerformClick()
        training.ButtonSave.PerformClick()
        form.Close()
        ' The new window loads its samples at start, which shows that ButtonSave wrote the learned
        ' glyph to the file.
        form = New GrabForm()
        form.Show()
        Assert.Equal(1, SimpleOCR.individual_zones(4).Count)
        ShowPicture(form, DrawSudoku(InterpretTests.Puzzle))
        Assert.StartsWith("5", Interpret(form))
    End Sub

    <Fact>
    Public Sub TrainingListsAGlyphReadAsTheEmptyDigitUnderEmpty()
        ' Index 2 of emptyCell is expected to write "_" for an empty cell, as the assertion below
        ' checks.
        form.emptyCell.SelectedIndex = 2
        ' Each 7 becomes an X, which is no digit; the X in row 1, column 5 is read as empty but
        ' must still be offered for training.
        ShowPicture(form, DrawSudoku(InterpretTests.Puzzle.Select(Function(row) row.Replace("7", "X")).ToArray()))
        Assert.StartsWith("53___", Interpret(form))
        Dim training As Training = OpenTraining()
        Assert.Contains("Image at R1C5", From node As TreeNode In training.NewImagesTreeView.Nodes(0).Nodes Select node.Text)
        training.ButtonClose.PerformClick()
    End Sub

    <Fact>
    Public Sub TrainingDeletesAndDisablesSamplesOnUseAndCloseLeavesThem()
        Dim training As Training = OpenTraining()
        ' A sample is deleted from the list for digit 2, and Close discards the deletion, so
        ' individual_zones(1) still holds six samples.
        training.LearnedImagesTreeView.SelectedNode = training.LearnedImagesTreeView.Nodes(1).Nodes(1)
        training.ButtonDel.PerformClick()
        training.ButtonClose.PerformClick()
        Assert.Equal(6, SimpleOCR.individual_zones(1).Count)

        training = OpenTraining()
        training.LearnedImagesTreeView.SelectedNode = training.LearnedImagesTreeView.Nodes(0).Nodes(0)
        training.DisableCheckBox.Checked = True
        training.LearnedImagesTreeView.SelectedNode = training.LearnedImagesTreeView.Nodes(1).Nodes(1)
        training.ButtonDel.PerformClick()
        ' Use applies the changes to the shared lists but not to the file, leaving five samples in
        ' memory and six saved.
        training.ButtonUse.PerformClick()
        Assert.True(SimpleOCR.individual_zones(0)(0).packedimage.ignore)
        Assert.Equal(5, SimpleOCR.individual_zones(1).Count)
        Assert.Equal(6, ImportExport.LoadPackedImages(samples)(1).Count)
        ' A disabled sample adds nothing to the average, as if it were gone.
        Dim zones(,) As Integer = SimpleOCR.average_zones(0)
        Dim ratio As Integer = SimpleOCR.average_ratios(0)
        SimpleOCR.individual_zones(0).RemoveAt(0)
        SimpleOCR.reTrain(False)
        Assert.Equal(ratio, SimpleOCR.average_ratios(0))
        Assert.Equal(zones, SimpleOCR.average_zones(0))
    End Sub

    <Fact>
    Public Sub SaveRetrainsPastALearnedSampleInWhichNoGlyphIsFound()
        ' A blank 12 by 12 sample is added to digit 1's list while the list is only in memory.
        Dim lists = ImportExport.LoadPackedImages(samples)
        Dim blank As New Bitmap(12, 12)
        Using g As Graphics = Graphics.FromImage(blank)
            g.Clear(Color.White)
        End Using
        lists(0).Add(ImportExport.packImage(blank))
        StartWithoutSamples()
        ' The list with the blank sample becomes the samples file, and the window is reopened so
        ' it loads that file.
        ImportExport.SavePackedImages(lists, samples)
        form.Close()
        form = OpenGrabForm()
        Dim training As Training = OpenTraining()
        ' Deleting one of digit 2's samples gives Save something to write, and saving retrains
        ' over all samples, including the blank one in which no glyph is found.
        training.LearnedImagesTreeView.SelectedNode = training.LearnedImagesTreeView.Nodes(1).Nodes(0)
        training.ButtonDel.PerformClick()
        training.ButtonSave.PerformClick()
        Assert.Equal(5, ImportExport.LoadPackedImages(samples)(1).Count)
        form.IndividualOCRCheckBox.Checked = False
        ShowPicture(form, DrawSudoku(InterpretTests.Puzzle, 42))
        ' The averaged mode must still read the whole puzzle after that retraining.
        Assert.Equal(String.Join(vbCrLf, InterpretTests.Puzzle), Interpret(form))
    End Sub
End Class
