''' <summary>
''' Form for reviewing OCR training samples. Each digit's learned zone maps are copied into
''' learnedimages and listed in one tree, and the interpreted glyphs are grouped by their read value
''' in a second tree. The user can flag a learned sample as ignored, delete it, or move a new glyph
''' into digit 1 to 9. Selecting a node in the learned tree sets currentDigit and currentImageIndex,
''' which the checkbox and delete handlers then use. Edits to the lists stay local until UpdateZones
''' copies them into SimpleOCR.individual_zones, which happens just before reTrain and dumpZones
''' run.
''' </summary>
Public Class Training

    ''' <summary>
    ''' Nine slots, indexed by digit minus 1. Each slot holds a new list built from that digit's
    ''' zone maps, so removing or adding entries here leaves SimpleOCR's own lists untouched.
    ''' </summary>
    Dim learnedimages(8) As List(Of SimpleOCR.zoneMap)
    ''' <summary>
    ''' Zero-based slot of the selected learned image, or -1 when a digit header is selected.
    ''' </summary>
    Dim currentDigit As Integer
    ''' <summary>
    ''' Position of the selected image inside learnedimages(currentDigit), taken from the node Name;
    ''' -1 when no image is selected.
    ''' </summary>
    Dim currentImageIndex As Integer

    Private Sub LearnedImagesTreeview_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles LearnedImagesTreeView.AfterSelect
        If Not (e.Node.Parent Is Nothing) Then
            Dim imgZmap As SimpleOCR.zoneMap
            Dim prevImg As Bitmap

            ' Parent headers are titled "1" to "9", and the text is converted implicitly to an
            ' integer, so parent "3" gives slot 2.
            currentDigit = e.Node.Parent.Text - 1
            ' The node Name is the list index as a string; ButtonDel keeps these names in step
            ' with list positions.
            currentImageIndex = e.Node.Name
            imgZmap = learnedimages(currentDigit)(currentImageIndex)
            prevImg = ImportExport.unpackImage(imgZmap.packedimage)
            PreviewLearnedImage.BackgroundImage = prevImg
            DisableCheckBox.Enabled = True
            ' Setting Checked raises CheckedChanged, which writes the same ignore value back, so
            ' the stored flag is unchanged.
            DisableCheckBox.Checked = learnedimages(currentDigit)(currentImageIndex).packedimage.ignore
            ButtonDel.Enabled = True
        Else
            PreviewLearnedImage.BackgroundImage = Nothing
            ButtonDel.Enabled = False
            DisableCheckBox.Enabled = False
            ' The -1 values make DisableCheckBox_CheckedChanged skip writing when the checkbox
            ' changes with no image selected.
            currentDigit = -1
            currentImageIndex = -1
        End If
        Me.Invalidate()
    End Sub

    Private Sub NewImagesTreeview_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles NewImagesTreeView.AfterSelect
        If Not (e.Node.Parent Is Nothing) Then
            ' The node Name is the glyph's index in interpretedGlyphs, set by
            ' AddInterpretedImages.
            Dim selectedglyp As Integer = e.Node.Name
            Dim newimg As Bitmap
            newimg = ImportExport.unpackImage(interpretedGlyphs(selectedglyp).packedImage)
            PreviewNewImage.BackgroundImage = newimg
            ' The digit buttons are enabled only while a glyph node is selected, not a group
            ' header.
            Button1.Enabled = True
            Button2.Enabled = True
            Button3.Enabled = True
            Button4.Enabled = True
            Button5.Enabled = True
            Button6.Enabled = True
            Button7.Enabled = True
            Button8.Enabled = True
            Button9.Enabled = True
        Else
            PreviewNewImage.BackgroundImage = Nothing
            Button1.Enabled = False
            Button2.Enabled = False
            Button3.Enabled = False
            Button4.Enabled = False
            Button5.Enabled = False
            Button6.Enabled = False
            Button7.Enabled = False
            Button8.Enabled = False
            Button9.Enabled = False
        End If
        Me.Invalidate()
    End Sub

    Private Sub Training_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Load button disabled
        ButtonLoad.Enabled = False : ButtonLoad.Visible = False

        ' Learned roots are added in digit order 1 to 9, so root index equals digit minus 1;
        ' AddNewImage depends on this.
        AddLearnedImages()
        AddInterpretedImages()
    End Sub

    Private Sub AddLearnedImages()
        Dim a As Integer = 1
        Dim digitNode As TreeNode
        Dim currentImage As Integer
        Dim zm As SimpleOCR.zoneMap

        Do
            digitNode = New TreeNode(a)
            currentImage = 0
            ' Capacity is preset to the source count; the list is a separate copy.
            learnedimages(a - 1) = New List(Of SimpleOCR.zoneMap)(SimpleOCR.individual_zones(a - 1).Count)
            For Each zm In SimpleOCR.individual_zones(a - 1)
                learnedimages(a - 1).Add(zm)
                ' Key and label carry the same running index, so the third sample of a digit gets
                ' key "2".
                digitNode.Nodes.Add((currentImage).ToString, "Image:" & (currentImage).ToString)
                currentImage += 1
            Next

            LearnedImagesTreeView.Nodes.Add(digitNode)
            a += 1
        Loop Until a > 9         'a = digit
    End Sub

    Private Sub AddInterpretedImages()
        ' Slot 0 holds cells read as the Empty Digit and slots 1 to 9 hold digits, so the array
        ' has ten entries against nine for learned images.
        Dim treeviewDigits(9) As TreeNode
        Dim a, j As Integer

        For a = 1 To 9
            treeviewDigits(a) = New TreeNode(a)
        Next
        treeviewDigits(0) = New TreeNode("Empty")

        ' With nothing interpreted yet, only the ten empty group headers appear.
        If interpretedGlyphs IsNot Nothing Then
            For j = 0 To interpretedGlyphs.Count - 1
                Dim msg As String = "Image at R" & interpretedGlyphs.Item(j).irow & "C" & interpretedGlyphs.Item(j).icol
                ' Each Empty Digit a glyph can be read with (".", "0" or "_") has the value 0.
                If Val(interpretedGlyphs.Item(j).iValue) = 0 Then
                    ' Key j links the node back to interpretedGlyphs(j).
                    treeviewDigits(0).Nodes.Add(j.ToString, msg)
                Else
                    ' iValue is "1" to "9" here; the value is used directly as the slot index.
                    treeviewDigits(CInt(interpretedGlyphs.Item(j).iValue)).Nodes.Add(j.ToString, msg)
                End If
            Next
        End If

        ' Roots are added in the order Empty, 1 to 9.
        NewImagesTreeView.Nodes.AddRange(treeviewDigits)
    End Sub

    '----BUTTONS----
    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub ButtonUse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonUse.Click
        UpdateZones()
        ' Use and Save follow the same steps and differ only in the flag passed to reTrain.
        SimpleOCR.reTrain(False)
        SimpleOCR.dumpZones()
        Me.Close()
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        UpdateZones()
        SimpleOCR.reTrain(True)
        SimpleOCR.dumpZones()
        Me.Close()
    End Sub

    Sub UpdateZones()
        Dim digit As Integer
        ' ReDim replaces the shared array with nine empty slots, and each slot is then refilled
        ' from the edited local list.
        ReDim SimpleOCR.individual_zones(8)
        For digit = 0 To 8
            SimpleOCR.individual_zones(digit) = New List(Of SimpleOCR.zoneMap)
            SimpleOCR.individual_zones(digit).AddRange(learnedimages(digit))
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the training set from the bitmap folders trainedImages\1 to \9 and reinitialises
    ''' OCR; it is reached only through ButtonLoad, which Training_Load hides.
    ''' </summary>
    Sub ReprocessImages()
        Dim filePath() As String
        Dim saveAsDigit As Integer
        Dim imgs() As List(Of GlobalVariables.packedImageStructure)
        Dim savePackedImage As GlobalVariables.packedImageStructure
        Dim img As Bitmap

        ReDim imgs(8)
        For saveAsDigit = 0 To 8
            imgs(saveAsDigit) = New List(Of GlobalVariables.packedImageStructure)

            ' The folder number is saveAsDigit + 1, so slot 0 reads "...\trainedImages\1\".
            ' GetFiles throws if a folder is missing.
            filePath = System.IO.Directory.GetFiles(Application.StartupPath + "\trainedImages\" & (saveAsDigit + 1).ToString & "\", "*.bmp")
            For Each file As String In filePath
                img = New Bitmap(file)
                savePackedImage = ImportExport.packImage(img)
                ' Disposing after packing releases the bitmap, which otherwise keeps its file
                ' open.
                img.Dispose()
                imgs(saveAsDigit).Add(savePackedImage)
            Next
        Next

        'Save the image-list to file.
        'imgs = The images with their respective digit (i,digit)
        'The digit being the outer array and the images in the inner.
        ImportExport.SavePackedImages(imgs, Application.StartupPath & "\TrainedImages.bin")

        'Re-initialize OCR with the new zones
        SimpleOCR.InitOCR()
        SimpleOCR.dumpZones()
    End Sub

    Private Sub DisableCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisableCheckBox.CheckedChanged
        Dim temp As SimpleOCR.zoneMap

        ' Skips the write when the selection is a header, using the -1 values set in
        ' LearnedImagesTreeview_AfterSelect.
        If (currentDigit <> -1) And (currentImageIndex <> -1) Then
            'read to temp variable, change, write it
            temp = learnedimages(currentDigit)(currentImageIndex)
            ' Unchecked (0) gives False; Checked (1) and Indeterminate (2) both give True.
            temp.packedimage.ignore = CBool(DisableCheckBox.CheckState)
            ' Indexing a List returns a copy when zoneMap is a value type, so writing temp back is
            ' what stores the change.
            learnedimages(currentDigit)(currentImageIndex) = temp
        End If
    End Sub

    Private Sub ButtonLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonLoad.Click
        ReprocessImages()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        AddNewImage(1)
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        AddNewImage(2)
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        AddNewImage(3)
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        AddNewImage(4)
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        AddNewImage(5)
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        AddNewImage(6)
    End Sub

    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        AddNewImage(7)
    End Sub

    Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
        AddNewImage(8)
    End Sub

    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
        AddNewImage(9)
    End Sub

    Private Sub AddNewImage(ByVal addAsDigit As Integer)
        Dim nindex As Integer
        Dim newImage As SimpleOCR.zoneMap

        ' Does nothing when no glyph is selected or when a group header is selected.
        If NewImagesTreeView.SelectedNode Is Nothing OrElse NewImagesTreeView.SelectedNode.Parent Is Nothing Then Exit Sub

        newImage = New SimpleOCR.zoneMap
        newImage.packedimage = GlobalVariables.interpretedGlyphs(CInt(NewImagesTreeView.SelectedNode.Name)).packedImage
        ' The zone array is only allocated here, at 10 by 10 (bounds 0 to 9), and left at default
        ' values; the sample's content is the packed image.
        ReDim newImage.zone(9, 9)

        ' The count taken before Add becomes the new item's index and node key; with 4 existing
        ' samples, the new one is 4.
        nindex = learnedimages(addAsDigit - 1).Count
        learnedimages(addAsDigit - 1).Add(newImage)
        ' This finds the digit's root by position, which relies on the root order from
        ' AddLearnedImages.
        LearnedImagesTreeView.Nodes.Item(addAsDigit - 1).Nodes.Add(nindex, "New Image")

        ' Removing the glyph node stops the same glyph from being added twice; interpretedGlyphs
        ' itself is not changed.
        NewImagesTreeView.Nodes.Remove(NewImagesTreeView.SelectedNode)
        Me.Invalidate()
    End Sub

    Private Sub ButtonDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDel.Click
        If LearnedImagesTreeView.SelectedNode Is Nothing OrElse LearnedImagesTreeView.SelectedNode.Parent Is Nothing Then Exit Sub

        ' RemoveAt shifts every later sample down one place.
        learnedimages(currentDigit).RemoveAt(currentImageIndex)
        For Each sibling As TreeNode In LearnedImagesTreeView.SelectedNode.Parent.Nodes
            ' Renumbers later siblings to match their new list positions: deleting 1 from 0,1,2,3
            ' turns names 2 and 3 into 1 and 2. The deleted node's own name is equal to
            ' currentImageIndex, so it is not changed.
            If CInt(sibling.Name) > currentImageIndex Then sibling.Name = (CInt(sibling.Name) - 1).ToString
        Next
        LearnedImagesTreeView.Nodes.Remove(LearnedImagesTreeView.SelectedNode)
        Me.Invalidate()
    End Sub

End Class
