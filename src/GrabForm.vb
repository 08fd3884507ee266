' Loads a puzzle picture from a file, the clipboard, a screen grab or dropped files, and reads its
' grid into text through the shared monochrome, grid-finding and OCR routines. SetImage keeps two
' 24-bit images: orig_srcImage stays as loaded, and srcImage is the working copy that crops
' replace. Settings move in a fixed order: getControls copies the controls into
' CurrentProgramOptions, then setCurrentUseSet copies those options into the module-level use
' values that the pipeline reads. setControls goes the other way, and the programControl flag
' stops handlers from writing controls back while they are being filled. The futoshikiCheck index
' (0, 1 or 2) picks which of three detection sets the four grid controls edit.
Imports System.Drawing.Imaging

Public Class GrabForm

    ''' <summary>
    ''' True while setControls or futoshikiCheck_SelectedIndexChanged are filling controls from the
    ''' options. getControls does nothing while it is set, so the ValueChanged events raised by
    ''' those assignments do not copy half-updated controls back into the options.
    ''' </summary>
    Private programControl As Boolean = False

    Private Sub ButtonLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLoad.Click
        Dim dlg As New OpenFileDialog()

        dlg.Filter = "Image Files|*.png;*.jpg;*.gif;*.bmp;*.tif;*.tiff;*.jpeg|All Files|*.*"

        ' Cancel leaves the current image and text untouched.
        If (dlg.ShowDialog() = Windows.Forms.DialogResult.Cancel) Then
            Exit Sub
        End If

        If (dlg.FileName IsNot Nothing) Then
            processFile(dlg.FileName)
        End If
    End Sub

    Private Sub ButtonPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPaste.Click
        doPasteFromClipBoard()
    End Sub

    ''' <summary>
    ''' Shared by the paste button and Ctrl+V. When the clipboard holds no image, nothing changes.
    ''' </summary>
    Private Sub doPasteFromClipBoard()
        If My.Computer.Clipboard.ContainsImage() Then
            SetImage(CType(My.Computer.Clipboard.GetImage(), Bitmap))
        End If
    End Sub

    Private Sub grabImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grabImage.Click
        ' Hide this form as the form is in the way of the following screen capture;
        ' we don't want to capture an image of this form.
        Dim newImage As Bitmap

        Me.Opacity = 0

        ' Get screen capture image.
        Dim dlg As New ScreenGrabber
        ' When GetGrabRegion returns Nothing, the current image stays in place.
        newImage = dlg.GetGrabRegion()
        If newImage IsNot Nothing Then
            SetImage(newImage)
        End If

        ' The grabber is disposed before the form becomes visible again.
        dlg.Dispose()
        ' Make this form visible again.
        Me.Opacity = 1

    End Sub

    ''' <summary>
    ''' Clears monoBitmap so a monochrome image from the previous picture is not reused. The picture
    ''' is then stored twice: orig_srcImage as the base for Reset and the rotations, and srcImage as
    ''' the copy that crops replace.
    ''' </summary>
    Private Sub SetImage(ByRef useImage As Bitmap)
        ImageManipulation.monoBitmap = Nothing
        ' Both images come from Copy24Bit rather than useImage itself, because processFile and
        ' interpretFile dispose useImage as soon as their Using blocks end.
        orig_srcImage = Copy24Bit(useImage)
        srcImage = Copy24Bit(orig_srcImage)
        srcPicture.Image = srcImage
        outputText.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds srcImage from orig_srcImage, which undoes crops. Rotations pass through SetImage
    ''' and so become the new original, which means Reset keeps them.
    ''' </summary>
    Private Sub ButtonResetImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonResetImage.Click
        If orig_srcImage IsNot Nothing Then
            SetImage(orig_srcImage)
        End If
    End Sub

    Private Sub ButtonCrop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCrop.Click
        doCrop()
    End Sub

    ''' <summary>
    ''' Needs an image and a selection at least one pixel wide and high. The crop is taken from
    ''' srcImage, so a second crop cuts into the first one, while orig_srcImage is unchanged.
    ''' </summary>
    Private Sub doCrop()
        Try
            Dim newImage As Bitmap
            Dim selectRect As Rectangle = srcPicture.SelectRectangle
            If selectRect.Width >= 1 AndAlso selectRect.Height >= 1 AndAlso srcImage IsNot Nothing Then
                ' Clone throws if the selection reaches past the image. The empty Catch then
                ' leaves the current image as it was.
                newImage = srcImage.Clone(selectRect, PixelFormat.Format24bppRgb)
                srcImage = RescaleForDisplay(newImage)
                srcPicture.Image = srcImage
            End If
        Catch ex As Exception
            ' Just exit if clone fails...
        End Try
    End Sub


    ''' <summary>
    ''' Used for each file in a drag-and-drop batch. It loads the file, makes it the current image,
    ''' then reads the full image or the current selection. Any failure to load or read the file
    ''' yields an empty string.
    ''' </summary>
    Private Function interpretFile(ByVal fileName As String) As String
        Try
            Using interpFile As New Bitmap(fileName)
                SetImage(interpFile)
            End Using
            Return doInterpret(True)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Writes the text result into outputText.
    ''' </summary>
    Private Sub buttonInterpret_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonInterpret.Click
        If (srcImage IsNot Nothing) Then
            outputText.Text = doInterpret(True)
        End If
    End Sub

    ''' <summary>
    ''' Runs only the grid finding and overlay drawing; no text is produced.
    ''' </summary>
    Private Sub ButtonAnalyse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAnalyse.Click
        If (srcImage IsNot Nothing) Then
            doInterpret(False)
        End If
    End Sub

    ''' <summary>
    ''' getControls followed by setCurrentUseSet ensures the pipeline uses the current control
    ''' values. With a selection of zero width or height, for example 0 by 50, the whole srcImage is
    ''' read; otherwise only the selected part is cloned and read.
    ''' </summary>
    Private Function doInterpret(ByVal performOCR As Boolean) As String
        ' Should set current use set before processing...
        getControls()
        setCurrentUseSet()
        Dim selectRectangle As Rectangle = srcPicture.SelectRectangle
        If selectRectangle.Width = 0 Or selectRectangle.Height = 0 Then
            Return doOCRImage(srcImage, performOCR)
        Else
            Dim selectBitmap As Bitmap = srcImage.Clone(selectRectangle, PixelFormat.Format24bppRgb)
            Return doOCRImage(selectBitmap, performOCR)
        End If
    End Function

    ''' <summary>
    ''' Finds the grid in the monochrome picture and shows its cells and sign areas in the picture
    ''' panel, offset by the selection that image was cut from. With performOCR it also reads each
    ''' cell and, in the Futoshiki modes, each sign between neighbouring cells, and returns one
    ''' line per row; between two rows of a Futoshiki a line holds the vertical signs.
    ''' </summary>
    Private Function doOCRImage(ByVal image As Bitmap, ByVal performOCR As Boolean) As String
        Dim CL(), CR(), CT(), CB() As Integer
        Dim maxRow, maxCol As Integer
        ' Cell positions are measured in the image passed in, which may be the selection clone.
        ' Adding the selection location places the overlays over the full picture.
        Dim offset As Point = srcPicture.SelectRectangle.Location
        Dim lines As New List(Of String)
        Dim digits, signs As String
        Dim useGaps As Boolean

        ' extractMonochrome fills monoBitmap, the module-level image that removeDiagonals,
        ' findGrid and readSign all work on. The three calls must stay in this order.
        extractMonochrome(image)
        removeDiagonals(monoBitmap)
        ' findGrid fills the left, right, top and bottom edges of the columns and rows. The loops
        ' below read these arrays from index 1 to maxCol or maxRow.
        findGrid(monoBitmap, CL, CR, CT, CB, maxRow, maxCol)
        ' The gap check only runs in mode 1. In the other modes useGaps stays False.
        If useFutoshikiCheck = 1 Then
            useGaps = anyGaps(CT, CB, CR, CL, maxRow, maxCol)
        End If

        ' First pass: draws the cell overlays, plus a sign area between each cell and its right
        ' and lower neighbours. signArea returns an empty rectangle in mode 0, and addSignArea
        ' skips it.
        srcPicture.clearCells()
        srcPicture.clearFutoShiki()
        For row = 1 To maxRow
            For col = 1 To maxCol
                Dim cell As New Rectangle(CL(col), CT(row), CR(col) - CL(col), CB(row) - CT(row))
                srcPicture.addCell(New Rectangle(cell.X + offset.X, cell.Y + offset.Y, cell.Width, cell.Height))
                If col < maxCol Then
                    addSignArea(signArea(OrientationType.Horizontal, row, col, CL, CR, CT, CB, useGaps), offset)
                End If
                If row < maxRow Then
                    addSignArea(signArea(OrientationType.Vertical, row, col, CL, CR, CT, CB, useGaps), offset)
                End If
            Next
        Next
        srcPicture.Invalidate()
        ' The Analyse button stops here, with the overlays drawn.
        If Not performOCR Then
            Return ""
        End If

        ' interpretedGlyphs starts as a new list on every OCR run.
        interpretedGlyphs = New List(Of interpretedGlyphStructure)
        For row = 1 To maxRow
            digits = ""
            signs = ""
            For col = 1 To maxCol
                Dim cell As New Rectangle(CL(col), CT(row), CR(col) - CL(col), CB(row) - CT(row))
                ' The negative inflate trims useCellBorder percent from each side. For a 40 by 40
                ' cell with a border of 10, -40*10\100 = -4, so the cell read is 32 by 32,
                ' starting 4 pixels in.
                cell.Inflate(-cell.Width * useCellBorder \ 100, -cell.Height * useCellBorder \ 100)
                digits += doSimpleOCR(monoBitmap, cell, row, col)
                ' Horizontal signs go into the row's own line, between the cell values. Vertical
                ' signs go into a separate line, with a space between columns.
                If useFutoshikiCheck <> 0 AndAlso col < maxCol Then
                    digits += readSign(signArea(OrientationType.Horizontal, row, col, CL, CR, CT, CB, useGaps), OrientationType.Horizontal)
                End If
                If useFutoshikiCheck <> 0 AndAlso row < maxRow Then
                    signs += readSign(signArea(OrientationType.Vertical, row, col, CL, CR, CT, CB, useGaps), OrientationType.Vertical)
                    If col < maxCol Then
                        signs += " "
                    End If
                End If
            Next
            lines.Add(digits)
            ' The last row, and every row in mode 0, produces no signs line.
            If signs <> "" Then
                lines.Add(signs)
            End If
        Next
        ' Rows are joined by CRLF with no trailing line break. When no rows are found, the result
        ' is an empty string.
        Return String.Join(vbCrLf, lines)
    End Function

    ''' <summary>
    ''' The area between the cell at (row, col) and its neighbour to the right (Horizontal) or
    ''' below (Vertical): in mode 1 the gap between the boxes, when the boxes stand apart; in mode
    ''' 2 a band of useFutoshikiTolerance pixels on each side of the shared line, along the cell
    ''' interior. Empty when there is no such area.
    ''' </summary>
    Private Function signArea(ByVal orientation As OrientationType, ByVal row As Integer, ByVal col As Integer, ByVal CL() As Integer, ByVal CR() As Integer, ByVal CT() As Integer, ByVal CB() As Integer, ByVal useGaps As Boolean) As Rectangle
        Dim inset As Integer
        If useFutoshikiCheck = 1 AndAlso useGaps Then
            If orientation = OrientationType.Horizontal Then
                ' Mode 1 example: with CR(1)=50 and CL(2)=58, the area is 8 pixels wide at x=50
                ' and spans the row height. Touching or overlapping boxes give a width of zero or
                ' less, which is then neither drawn nor read.
                Return New Rectangle(CR(col), CT(row), CL(col + 1) - CR(col), CB(row) - CT(row))
            Else
                Return New Rectangle(CL(col), CB(row), CR(col) - CL(col), CT(row + 1) - CB(row))
            End If
        ElseIf useFutoshikiCheck = 2 Then
            If orientation = OrientationType.Horizontal Then
                ' Mode 2 example: with a row height of 40, a border of 10 and a tolerance of 5,
                ' the inset is 4. With CL(2)=100 the band runs from x=95 to 105 and from 4 pixels
                ' below the row top to 4 pixels above its bottom.
                inset = (CB(row) - CT(row)) * useCellBorder \ 100
                Return New Rectangle(CL(col + 1) - useFutoshikiTolerance, CT(row) + inset, useFutoshikiTolerance * 2, CB(row) - CT(row) - inset * 2)
            Else
                inset = (CR(col) - CL(col)) * useCellBorder \ 100
                Return New Rectangle(CL(col) + inset, CT(row + 1) - useFutoshikiTolerance, CR(col) - CL(col) - inset * 2, useFutoshikiTolerance * 2)
            End If
        End If
        Return Rectangle.Empty
    End Function

    ''' <summary>
    ''' Draws only areas with a positive size, shifted by the selection offset into picture
    ''' coordinates.
    ''' </summary>
    Private Sub addSignArea(ByVal area As Rectangle, ByVal offset As Point)
        If area.Width > 0 AndAlso area.Height > 0 Then
            srcPicture.addFutoShiki(New Rectangle(area.X + offset.X, area.Y + offset.Y, area.Width, area.Height))
        End If
    End Sub

    ''' <summary>
    ''' Reads the sign in the area cut out of the monochrome picture; useEmptyFutoshiki when none
    ''' is found.
    ''' </summary>
    Private Function readSign(ByVal area As Rectangle, ByVal orientation As OrientationType) As String
        Dim sign As String = ""
        ' Clipping to monoBitmap matters because mode 2 bands near the image edge can reach past
        ' it, and Clone fails outside the bitmap.
        area.Intersect(New Rectangle(0, 0, monoBitmap.Width, monoBitmap.Height))
        ' Areas one pixel thick or less are not read, so they fall through to useEmptyFutoshiki.
        If area.Width > 1 AndAlso area.Height > 1 Then
            Dim signBitmap As Bitmap = monoBitmap.Clone(area, PixelFormat.Format24bppRgb)
            If orientation = OrientationType.Horizontal Then
                sign = FindGTLTHorizontal(signBitmap)
            Else
                sign = FindGTLTVertical(signBitmap)
            End If
        End If
        If sign = "" Then
            Return useEmptyFutoshiki
        End If
        Return sign
    End Function

    ''' <summary>
    ''' A double-click on the picture crops to the selection, just like the Crop button.
    ''' </summary>
    Private Sub srcDoubleClicked() Handles srcPicture.DoubleClicked
        doCrop()
    End Sub

    ''' <summary>
    ''' Only file drops show the copy cursor. Anything else is refused.
    ''' </summary>
    Private Sub GrabForm_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Each dropped path is handled in one of two ways. A file is read if its lower-cased extension
    ''' is in the list. A folder has its top-level files filtered the same way; subfolders are not
    ''' searched. Each result is written as the file name, then the text read, then a line break.
    ''' </summary>
    Private Sub GrabForm_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim packfiles As String()

            Dim acceptableExtensions As String() = New String() {".bmp", ".tif", ".tiff", ".jpg", ".jpeg", ".png", ".gif"}

            Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
            Dim loadfile As String
            Dim loadfile2 As String
            outputText.Clear()

            ' The form is disabled, with a wait cursor, for the whole batch. The Finally block
            ' restores it even if an exception ends the loop early.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' Loop through all files and load the images...
                For Each loadfile In files
                    If System.IO.File.Exists(loadfile) Then
                        ' Single file is dropped; try to load the file if it has an image extension
                        If Array.IndexOf(acceptableExtensions, System.IO.Path.GetExtension(loadfile).ToLowerInvariant()) <> -1 Then
                            ' Grab it!
                            outputText.Text = outputText.Text + System.IO.Path.GetFileName(loadfile) + vbCrLf
                            ' The left operand is read before interpretFile runs. interpretFile
                            ' clears outputText through SetImage, and this assignment puts back
                            ' the text gathered so far plus the new result, so swapping the
                            ' operands would lose earlier files.
                            outputText.Text = outputText.Text + interpretFile(loadfile) + vbCrLf
                        End If
                    ElseIf System.IO.Directory.Exists(loadfile) Then
                        ' GetFiles without a pattern returns every file in the folder itself; the
                        ' extension test below filters them.
                        packfiles = System.IO.Directory.GetFiles(loadfile)
                        For Each loadfile2 In packfiles
                            ' Grab all files matching extension...
                            If Array.IndexOf(acceptableExtensions, System.IO.Path.GetExtension(loadfile2).ToLowerInvariant()) <> -1 Then
                                ' Grab it!
                                outputText.Text = outputText.Text + System.IO.Path.GetFileName(loadfile2) + vbCrLf
                                outputText.Text = outputText.Text + interpretFile(loadfile2) + vbCrLf
                            End If
                        Next
                    End If
                Next
            Catch
                ' File select error...
            Finally
                Me.Enabled = True
                Me.Cursor = Cursors.Default
                Me.Invalidate()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+V pastes a clipboard image, the same as the Paste button, and marks the key as handled.
    ''' </summary>
    Private Sub GrabForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.V AndAlso (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            doPasteFromClipBoard()
            e.Handled = True
        End If
    End Sub

    Private Sub GrabForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set programme title.
        Dim newTitle As String
        Dim newVersion As System.Version = My.Application.Info.Version()
        newTitle = "SudokuGrabber V" + newVersion.Major.ToString + "." + newVersion.Minor.ToString
        If newVersion.Build <> 0 Then newTitle += "." + newVersion.Build.ToString
        If newVersion.Revision <> 0 Then newTitle += "." + newVersion.Revision.ToString
        newTitle += " by Alex Morgan"
        Me.Text = newTitle

        ButtonSave.Enabled = False
        ButtonSave.Visible = False
        ' Options must be loaded before the window position and the controls are set from them.
        ImportExport.LoadProgramOptions()

        ' Set location of this form.
        Me.Location = CurrentProgramOptions.MyPosition

        ' Fills the controls from the options, copies the options into the use values, then
        ' prepares OCR, in that order.
        setControls()
        setCurrentUseSet()
        InitOCR()
        Me.AllowDrop = True

    End Sub

    Public Sub setControls()
        programControl = True
        ' The SelectedIndexChanged handler fills the four grid controls from the matching
        ' detection set. It fires only when the index changes, so it is called here as well.
        futoshikiCheck.SelectedIndex = CurrentProgramOptions.FutoshikiCheck
        futoshikiCheck_SelectedIndexChanged(futoshikiCheck, EventArgs.Empty)
        ' futoshikiCheck_SelectedIndexChanged ends by clearing programControl, so it is False from
        ' here on. In this form, only the four grid controls call getControls from their change
        ' events.
        blackLevel.Value = CType(CurrentProgramOptions.BlackLevel, Decimal)
        emptyCell.SelectedIndex = CurrentProgramOptions.EmptyCell
        emptyFutoshiki.SelectedIndex = CurrentProgramOptions.EmptyFutoshiki
        IndividualOCRCheckBox.Checked = CurrentProgramOptions.IndividualGlyph
        SmoothScalingCheckBox.Checked = CurrentProgramOptions.SmoothScaling
        SamplingSize.Value = CurrentProgramOptions.AdaptiveThresholdSamplingSize
        EdgeDetectionMode.SelectedIndex = CurrentProgramOptions.EdgeDetectionFilter
        EdgeThreshold.Value = CurrentProgramOptions.EdgeThreshold
        MonochromeMethod.SelectedIndex = CurrentProgramOptions.MonochromeMethod
        programControl = False
        Me.Invalidate()
    End Sub


    ''' <summary>
    ''' The grid values are written into the detection set of the mode just read from
    ''' futoshikiCheck. Nothing is stored while programControl is set.
    ''' </summary>
    Public Sub getControls()
        If Not programControl Then
            CurrentProgramOptions.FutoshikiCheck = futoshikiCheck.SelectedIndex
            CurrentProgramOptions.BlackLevel = CType(blackLevel.Value, Single)
            CurrentProgramOptions.EmptyCell = emptyCell.SelectedIndex
            CurrentProgramOptions.EmptyFutoshiki = emptyFutoshiki.SelectedIndex
            CurrentProgramOptions.IndividualGlyph = IndividualOCRCheckBox.Checked
            CurrentProgramOptions.SmoothScaling = SmoothScalingCheckBox.Checked
            CurrentProgramOptions.MonochromeMethod = MonochromeMethod.SelectedIndex
            CurrentProgramOptions.AdaptiveThresholdSamplingSize = CType(SamplingSize.Value, Integer)
            CurrentProgramOptions.EdgeDetectionFilter = EdgeDetectionMode.SelectedIndex
            CurrentProgramOptions.EdgeThreshold = CType(EdgeThreshold.Value, Integer)

            Select Case CurrentProgramOptions.FutoshikiCheck
                Case 0
                    CurrentProgramOptions.standardGridDetection.gridPercent = CType(gridPercent.Value, Integer)
                    CurrentProgramOptions.standardGridDetection.CellTolerance = CType(cellTolerance.Value, Integer)
                    CurrentProgramOptions.standardGridDetection.CellBorder = CType(cellBorderPct.Value, Integer)
                    CurrentProgramOptions.standardGridDetection.FutoshikiTolerance = CType(futoShikiTolerance.Value, Integer)
                Case 1
                    CurrentProgramOptions.boxedFutoshikiGridDetection.gridPercent = CType(gridPercent.Value, Integer)
                    CurrentProgramOptions.boxedFutoshikiGridDetection.CellTolerance = CType(cellTolerance.Value, Integer)
                    CurrentProgramOptions.boxedFutoshikiGridDetection.CellBorder = CType(cellBorderPct.Value, Integer)
                    CurrentProgramOptions.boxedFutoshikiGridDetection.FutoshikiTolerance = CType(futoShikiTolerance.Value, Integer)
                Case 2
                    CurrentProgramOptions.borderFutoshikiGridDetection.gridPercent = CType(gridPercent.Value, Integer)
                    CurrentProgramOptions.borderFutoshikiGridDetection.CellTolerance = CType(cellTolerance.Value, Integer)
                    CurrentProgramOptions.borderFutoshikiGridDetection.CellBorder = CType(cellBorderPct.Value, Integer)
                    CurrentProgramOptions.borderFutoshikiGridDetection.FutoshikiTolerance = CType(futoShikiTolerance.Value, Integer)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Copies the options into the module-level values the pipeline reads. The empty-cell and
    ''' empty-sign markers are the text of the chosen dropdown items, so those option indexes must
    ''' be within each list. useMaxOCR comes only from the options; no control on this form sets it.
    ''' </summary>
    Public Sub setCurrentUseSet()
        useFutoshikiCheck = CurrentProgramOptions.FutoshikiCheck
        useBlackLevel = CurrentProgramOptions.BlackLevel
        useEmptyCell = CType(emptyCell.Items(CurrentProgramOptions.EmptyCell), String)
        useEmptyFutoshiki = CType(emptyFutoshiki.Items(CurrentProgramOptions.EmptyFutoshiki), String)
        useIndividual = CurrentProgramOptions.IndividualGlyph
        useSmoothScaling = CurrentProgramOptions.SmoothScaling
        useSamplingSize = CurrentProgramOptions.AdaptiveThresholdSamplingSize
        useMonochromeMethod = CurrentProgramOptions.MonochromeMethod
        useEdgeDetection = CurrentProgramOptions.EdgeDetectionFilter
        useEdgeThreshold = CurrentProgramOptions.EdgeThreshold
        useMaxOCR = CurrentProgramOptions.MaxOCR
        ' Only the active mode's detection set feeds the grid values.
        Select Case CurrentProgramOptions.FutoshikiCheck
            Case 0
                usegridPercent = CurrentProgramOptions.standardGridDetection.gridPercent
                useCellTolerance = CurrentProgramOptions.standardGridDetection.CellTolerance
                useCellBorder = CurrentProgramOptions.standardGridDetection.CellBorder
                useFutoshikiTolerance = CurrentProgramOptions.standardGridDetection.FutoshikiTolerance
            Case 1
                usegridPercent = CurrentProgramOptions.boxedFutoshikiGridDetection.gridPercent
                useCellTolerance = CurrentProgramOptions.boxedFutoshikiGridDetection.CellTolerance
                useCellBorder = CurrentProgramOptions.boxedFutoshikiGridDetection.CellBorder
                useFutoshikiTolerance = CurrentProgramOptions.boxedFutoshikiGridDetection.FutoshikiTolerance
            Case 2
                usegridPercent = CurrentProgramOptions.borderFutoshikiGridDetection.gridPercent
                useCellTolerance = CurrentProgramOptions.borderFutoshikiGridDetection.CellTolerance
                useCellBorder = CurrentProgramOptions.borderFutoshikiGridDetection.CellBorder
                useFutoshikiTolerance = CurrentProgramOptions.borderFutoshikiGridDetection.FutoshikiTolerance
        End Select
    End Sub

    ''' <summary>
    ''' Shows or hides the sign-area overlays without running detection again.
    ''' </summary>
    Private Sub toggleFutoShiki_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toggleFutoShiki.Click
        srcPicture.showFutoShiki = Not srcPicture.showFutoShiki
        srcPicture.Invalidate()
    End Sub

    ''' <summary>
    ''' Shows or hides the cell overlays without running detection again.
    ''' </summary>
    Private Sub toggleCells_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toggleCells.Click
        srcPicture.showCells = Not srcPicture.showCells
        srcPicture.Invalidate()
    End Sub

    ''' <summary>
    ''' Saves the displayed image as a TIFF in the startup folder, replacing any earlier one. The
    ''' Load handler hides and disables this button.
    ''' </summary>
    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        srcPicture.Image.Save(Application.StartupPath & "\SavedImage.TIF", ImageFormat.Tiff)
    End Sub


    ''' <summary>
    ''' Loads the four grid controls from the selected mode's set. Without the flag, the first
    ''' assignment would call getControls and store the other three values, still from the previous
    ''' mode, into this mode's set.
    ''' </summary>
    Private Sub futoshikiCheck_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles futoshikiCheck.SelectedIndexChanged
        programControl = True
        Select Case futoshikiCheck.SelectedIndex
            Case 0
                gridPercent.Value = CurrentProgramOptions.standardGridDetection.gridPercent
                cellTolerance.Value = CurrentProgramOptions.standardGridDetection.CellTolerance
                cellBorderPct.Value = CurrentProgramOptions.standardGridDetection.CellBorder
                futoShikiTolerance.Value = CurrentProgramOptions.standardGridDetection.FutoshikiTolerance
            Case 1
                gridPercent.Value = CurrentProgramOptions.boxedFutoshikiGridDetection.gridPercent
                cellTolerance.Value = CurrentProgramOptions.boxedFutoshikiGridDetection.CellTolerance
                cellBorderPct.Value = CurrentProgramOptions.boxedFutoshikiGridDetection.CellBorder
                futoShikiTolerance.Value = CurrentProgramOptions.boxedFutoshikiGridDetection.FutoshikiTolerance
            Case 2
                gridPercent.Value = CurrentProgramOptions.borderFutoshikiGridDetection.gridPercent
                cellTolerance.Value = CurrentProgramOptions.borderFutoshikiGridDetection.CellTolerance
                cellBorderPct.Value = CurrentProgramOptions.borderFutoshikiGridDetection.CellBorder
                futoShikiTolerance.Value = CurrentProgramOptions.borderFutoshikiGridDetection.FutoshikiTolerance
        End Select
        programControl = False
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' The bitmap is disposed right after SetImage, which releases the file.
    ''' </summary>
    Private Sub processFile(ByVal filename As String)
        Using picture As New Bitmap(filename)
            SetImage(picture)
        End Using
    End Sub

    Private Sub buttonTrain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonTrain.Click
        Training.Show()
    End Sub

    ''' <summary>
    ''' Each change to one of the four grid controls is saved straight into the active mode's set.
    ''' Switching modes and back then keeps the edit.
    ''' </summary>
    Private Sub futoShikiTolerance_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles futoShikiTolerance.ValueChanged
        getControls()
    End Sub

    Private Sub cellTolerance_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cellTolerance.ValueChanged
        getControls()
    End Sub

    Private Sub gridPercent_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridPercent.ValueChanged
        getControls()
    End Sub

    Private Sub cellBorderPct_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cellBorderPct.ValueChanged
        getControls()
    End Sub

    ''' <summary>
    ''' Resets the options, pushes them into the controls, then refreshes the use values.
    ''' </summary>
    Private Sub ButtonDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDefaults.Click
        setDefaultProgramOptions()
        setControls()
        setCurrentUseSet()
    End Sub

    ''' <summary>
    ''' Captures the control state first, so the saved options match what is on screen.
    ''' </summary>
    Private Sub GrabForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        getControls()
        SaveProgramOptions()
    End Sub

    ''' <summary>
    ''' Shows the monochrome version of the whole srcImage, ignoring the selection. srcImage itself
    ''' is kept, so later crops and reads still start from the colour image.
    ''' </summary>
    Private Sub ButtonShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShow.Click
        If srcImage IsNot Nothing Then
            getControls()
            setCurrentUseSet()
            extractMonochrome(srcImage)
            srcPicture.Image = monoBitmap
        End If
    End Sub

    ''' <summary>
    ''' Rotates orig_srcImage, discarding any crop. SetImage makes the rotated picture the new
    ''' original, so repeated clicks add up.
    ''' </summary>
    Private Sub ButtonRotateAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRotateAC.Click
        If orig_srcImage IsNot Nothing Then
            SetImage(RotateImageSimple(orig_srcImage, False))
        End If
    End Sub

    ''' <summary>
    ''' Same as the anticlockwise button, but passes True to rotate the other way.
    ''' </summary>
    Private Sub ButtonRotateCW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRotateCW.Click
        If orig_srcImage IsNot Nothing Then
            SetImage(RotateImageSimple(orig_srcImage, True))
        End If
    End Sub

    ''' <summary>
    ''' getControls runs first so the file holds the current control values. The chosen path is also
    ''' given to the open dialog for a later import.
    ''' </summary>
    Private Sub ButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExport.Click
        Try
            getControls()
            With SaveFileDialog1
                .DefaultExt = ".grabberOptions"
                .FilterIndex = 0
                .Filter = "Solver Options|*.grabberOptions|All Files|*.*"
                .Title = "Select Options File to Save"
                .CheckPathExists = True
                .AddExtension = True
                .OverwritePrompt = True
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    OpenFileDialog1.FileName = .FileName
                    OpenFileDialog1.InitialDirectory = System.IO.Path.GetDirectoryName(.FileName)
                    exportSolverOptions(.FileName)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show("Problem Saving Options File", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' After the import, setControls and setCurrentUseSet bring the controls and the pipeline
    ''' values in line with the file.
    ''' </summary>
    Private Sub ButtonImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImport.Click
        Try
            With OpenFileDialog1
                .DefaultExt = ".grabberOptions"
                .FileName = ""
                .FilterIndex = 0
                .Multiselect = False
                .Filter = "Solver Options|*.grabberOptions|All Files|*.*"
                .Title = "Select Options File to Load"
                .CheckFileExists = True
                .CheckPathExists = True
                .AddExtension = True
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    SaveFileDialog1.FileName = .FileName
                    SaveFileDialog1.InitialDirectory = System.IO.Path.GetDirectoryName(.FileName)
                    importSolverOptions(.FileName)
                    setControls()
                    setCurrentUseSet()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show("Problem Loading Saved Options", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The position is tracked on every move and saved with the options when the form closes.
    ''' </summary>
    Private Sub GrabForm_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        CurrentProgramOptions.MyPosition = Me.Location
    End Sub
End Class
