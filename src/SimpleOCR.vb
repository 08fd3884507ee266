''' <summary>
''' Recognises a single digit from 1 to 9 in one cell of a bitmap. It does this by comparing a
''' coarse ink-density grid and the width-to-height ratio of the glyph against per-digit templates.
''' doSimpleOCR finds the glyph box with findGlyphRectangle. simpleOCRApply then turns that box into
''' a grid scaled to a maximum of 1024, using getZonesFromBitmap and normaliseZones, and picks the
''' digit with the smallest ScoreZones distance, matched either against per-digit averages or
''' against every stored sample. InitOCR has to run first, because simpleOCRApply indexes the shared
''' module arrays it fills, either from the trained-images file or from the built-in tables in
''' setDefaultZones. reTrain rebuilds the averages from the stored samples and can write them back
''' to the file.
''' </summary>
Public Module SimpleOCR

    ''' <summary>
    ''' Average ratio (width * 100 / height) per digit, where index i holds digit i + 1. InitOCR,
    ''' setDefaultZones or reTrain fill it.
    ''' </summary>
    Public average_ratios() As Integer
    ''' <summary>
    ''' Per-digit average grid, scaled so that its densest cell is 1024, indexed like
    ''' average_ratios. Trained grids are allocated 10 by 10 and the built-in ones 9 by 9, but
    ''' addZones, normaliseZones and ScoreZones only touch indices 0 to 8.
    ''' </summary>
    Public average_zones()(,) As Integer
    ''' <summary>
    ''' Every training sample per digit. Each keeps its packed image so reTrain can recompute it and
    ''' save it. Ignored samples stay in the list but ScoreIndividualZones skips them.
    ''' </summary>
    Public individual_zones() As List(Of zoneMap)


    ''' <summary>
    ''' Accumulator for averaging ratios: addZones adds one sample's ratio and increments count, and
    ''' normaliseZones divides ratio by count.
    ''' </summary>
    Public Structure RatioWH
        Public ratio As Integer
        Public count As Integer
    End Structure

    ''' <summary>
    ''' One training sample: its own grid scaled to a maximum of 1024, its raw ratio, and the packed
    ''' image it came from.
    ''' </summary>
    Public Structure zoneMap
        Public zone(,) As Integer
        Public ratio As Integer
        Public packedimage As GlobalVariables.packedImageStructure
    End Structure

    ''' <summary>
    ''' Recognition result. confidence holds the winning ScoreZones distance, so a smaller value
    ''' means a closer match; it stays 0 when the empty-cell value is returned.
    ''' </summary>
    Public Structure simpleChar
        Public character As String
        Public confidence As Integer
    End Structure


    ''' <summary>
    ''' Every cell that passes the size test appends an entry to GlobalVariables.interpretedGlyphs,
    ''' holding the result, the packed crop, and the row and column. This happens even when no digit
    ''' matched and the result is the empty-cell value.
    ''' </summary>
    Public Function doSimpleOCR(ByRef thisImage As Bitmap, ByRef inputRectangle As Rectangle, ByVal iRow As Integer, ByVal iCol As Integer) As String
        Dim thisStructure As GlobalVariables.interpretedGlyphStructure
        Dim tempImage As Bitmap
        If Not System.IO.Directory.Exists(Application.StartupPath & "\detectedImages") Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\detectedImages")
        End If

        ' An ink-free cell gives a zero rectangle from findGlyphRectangle, and its zero width
        ' fails the test below, so blank cells return early and add nothing to interpretedGlyphs.
        ' Example: in a 50 by 60 cell the box must be at least 10 wide and 12 tall.
        Dim useRectangle As Rectangle = findGlyphRectangle(thisImage, inputRectangle)
        If useRectangle.Width < (inputRectangle.Width * 0.2) Or _
                useRectangle.Height < (inputRectangle.Height * 0.2) Then
            Return GlobalVariables.useEmptyCell
        End If
        Dim simpleChar As simpleChar = simpleOCRApply(thisImage, useRectangle)
        thisStructure = Nothing
        thisStructure.iValue = simpleChar.character
        ' Clone copies only the glyph box, as 24-bit RGB, so the stored packed image is the
        ' cropped glyph. The clone is disposed once it has been packed.
        tempImage = thisImage.Clone(useRectangle, Imaging.PixelFormat.Format24bppRgb)
        thisStructure.packedImage = ImportExport.packImage(tempImage)
        tempImage.Dispose()
        thisStructure.irow = iRow
        thisStructure.icol = iCol
        GlobalVariables.interpretedGlyphs.Add(thisStructure)
        Return simpleChar.character
    End Function

    ''' <summary>
    ''' Grows a box outward from the cell centre: first up, then down, then right and left within
    ''' the rows found. A blank row or column ends a scan. When tightY or tightX is False, one blank
    ''' line is bridged and two in a row are needed to stop. By default, vertical gaps of one row
    ''' are bridged and horizontal scans stop at the first blank column.
    ''' </summary>
    Public Function findGlyphRectangle(ByRef thisImage As Bitmap, ByRef inputRect As Rectangle, Optional ByVal tightX As Boolean = True, Optional ByVal tightY As Boolean = False) As Rectangle
        Dim seek_stage As Boolean
        Dim seek_stage_valid As Boolean
        Dim blackCount As Integer
        Dim leftExtent, rightExtent As Integer
        Dim topExtent, bottomExtent As Integer
        Dim centreX As Integer
        Dim centreY As Integer
        Dim dx, dy As Integer
        Dim x, y As Integer

        ' The assignments round to the nearest integer. The ink count and the vertical scans skip
        ' a 10% band on each side (for a 50-wide cell, dx is 5), while the left and right scans
        ' use the cell's full width.
        centreX = inputRect.Left + (inputRect.Width) / 2
        centreY = inputRect.Top + (inputRect.Height) / 2
        dx = inputRect.Width * 0.1
        dy = inputRect.Height * 0.1
        'find top
        'this is the most common place to expect a number
        blackCount = 0
        ' The count stops once it passes 10 black pixels. Fewer than 10 means an empty cell, and
        ' Nothing comes back as an all-zero rectangle.
        For x = inputRect.Left + dx To inputRect.Right - dx
            For y = inputRect.Top + dy To inputRect.Bottom - dy
                If IsBlack(thisImage, x, y) Then
                    blackCount += 1
                    If blackCount > 10 Then
                        Exit For
                    End If
                End If
            Next
            If blackCount > 10 Then
                Exit For
            End If
        Next
        If blackCount < 10 Then
            Return Nothing
        End If
        ' A row with ink sets topExtent and re-arms the gap allowance. Example: with ink from the
        ' centre row 30 up to row 12 and rows 11 and 10 blank, the scan stops at row 10 with
        ' topExtent 12. If the centre row and the one above it are both blank, topExtent keeps its
        ' starting value, inputRect.Top.
        seek_stage_valid = False
        topExtent = inputRect.Top
        For y = centreY To inputRect.Top Step -1
            seek_stage = True
            For x = inputRect.Left + dx To inputRect.Right - dx
                If IsBlack(thisImage, x, y) Then
                    topExtent = y
                    seek_stage_valid = False
                    seek_stage = False
                    Exit For
                End If
            Next
            If seek_stage Then
                If seek_stage_valid Or tightY Then
                    Exit For
                End If
                seek_stage_valid = True
            End If
        Next
        ' This mirrors the upward scan, starting one row below the centre. bottomExtent starts at
        ' the cell's last row, which is its value whenever no ink row is found before the stop.
        seek_stage_valid = False
        bottomExtent = inputRect.Bottom - 1
        For y = centreY + 1 To inputRect.Bottom - 1
            seek_stage = True
            For x = inputRect.Left + dx To inputRect.Right - dx
                If IsBlack(thisImage, x, y) Then
                    bottomExtent = y
                    seek_stage_valid = False
                    seek_stage = False
                    Exit For
                End If
            Next
            If seek_stage Then
                If seek_stage_valid Or tightY Then
                    Exit For
                End If
                seek_stage_valid = True
            End If
        Next
        ' Only rows topExtent to bottomExtent are tested. rightExtent is set before each column is
        ' tested, so on exit it is the first blank column past the ink, or the cell's last column
        ' if no blank column stops the scan.
        seek_stage_valid = False
        For x = centreX To inputRect.Right - 1
            seek_stage = True
            rightExtent = x
            For y = topExtent To bottomExtent
                If IsBlack(thisImage, x, y) Then
                    seek_stage = False
                    seek_stage_valid = False
                    Exit For
                End If
            Next
            If seek_stage Then
                If seek_stage_valid Or tightX Then
                    Exit For
                End If
                seek_stage_valid = True
            End If
        Next
        seek_stage_valid = False
        ' Likewise, leftExtent ends on the first blank column left of the ink, starting one column
        ' left of the centre.
        For x = centreX - 1 To inputRect.Left Step -1
            seek_stage = True
            leftExtent = x
            For y = topExtent To bottomExtent
                If IsBlack(thisImage, x, y) Then
                    seek_stage = False
                    seek_stage_valid = False
                    Exit For
                End If
            Next
            If seek_stage Then
                If seek_stage_valid Or tightX Then
                    Exit For
                End If
                seek_stage_valid = True
            End If
        Next
        ' The width arithmetic drops rightExtent, so the box runs from leftExtent to rightExtent -
        ' 1, while the height includes both the top and bottom rows. Example: with ink in columns
        ' 15 to 24 and centre 20, left is 14 and right is 25, giving X 14 and width 11.
        Return New Rectangle(leftExtent, topExtent, rightExtent - leftExtent, bottomExtent - topExtent + 1)
    End Function

    Public Function simpleOCRApply(ByRef glyph As Bitmap, ByVal rect As Rectangle) As simpleChar
        ' The grid is allocated 10 by 10, but only indices 0 to 8 take part in normalising and
        ' scoring.
        Dim zon(9, 9) As Integer
        Dim scores(8) As Integer
        Dim minScore As Integer
        Dim minPos As Integer
        Dim i As Integer
        Dim thisRatio As Integer
        Dim allRatios As RatioWH
        Dim thisChar As simpleChar
        With thisChar
            .character = useEmptyCell
            .confidence = 0
        End With
        ' Boxes under 5 pixels in either direction are reported as empty, with confidence 0.
        If rect.Width < 5 Or rect.Height < 5 Then
            Return thisChar
        End If
        getZonesFromBitmap(glyph, rect, zon, thisRatio)
        ' An unset RatioWH has count 0, so only the grid is rescaled to a maximum of 1024.
        ' thisRatio keeps the raw value from getZonesFromBitmap, which is compared against the
        ' reference ratios.
        normaliseZones(zon, allRatios, 0)
        'first find index of closest score and its character value
        minPos = -1
        ' useMaxOCR acts as an acceptance threshold: a digit is chosen only if its distance is
        ' strictly below it. If every score reaches it, minPos stays -1 and the empty-cell value
        ' is returned.
        minScore = useMaxOCR
        ' Individual mode matches against the nearest single sample. A digit with no usable
        ' samples scores Integer.MaxValue and can never win, so after setDefaultZones, with all
        ' lists empty, this mode rejects every glyph.
        If useIndividual Then
            For i = 0 To 8
                scores(i) = ScoreIndividualZones(zon, thisRatio, individual_zones(i))
                If scores(i) < minScore Then
                    ' minPos is one-based, so index 0 yields digit 1. Because the comparison is
                    ' strict, a tie keeps the earlier digit.
                    minPos = i + 1
                    minScore = scores(i)
                End If
            Next
        Else
            minScore = useMaxOCR
            For i = 0 To 8
                scores(i) = ScoreZones(zon, thisRatio, average_zones(i), average_ratios(i))
                If scores(i) < minScore Then
                    minPos = i + 1
                    minScore = scores(i)
                End If
            Next
        End If
        If minPos <> -1 Then
            With thisChar
                ' The Integer is converted on assignment to the String field, so character becomes
                ' the text "1" to "9".
                .character = minPos
                .confidence = minScore
            End With
        End If
        Return thisChar
    End Function

    ''' <summary>
    ''' Builds the per-digit averages and sample lists from the packed training images. A Nothing
    ''' result or any exception switches to the built-in tables with empty sample lists, so
    ''' afterwards the module arrays are always filled.
    ''' </summary>
    Public Sub InitOCR()
        Dim pName As String
        ReDim average_ratios(8)
        ReDim average_zones(8)
        ReDim individual_zones(8)
        Dim bImportedImages() As List(Of GlobalVariables.packedImageStructure)
        Dim thisPacked As GlobalVariables.packedImageStructure
        Dim storedStructure As zoneMap
        Dim storedRatio As RatioWH
        Dim thisImage As Bitmap
        Dim temp_rect As Rectangle
        Dim glyph_rect As Rectangle

        Try
            pName = Application.StartupPath & "\TrainedImages.bin"
            ' The result is indexed 0 to 8, one list per digit. If it holds fewer than nine lists,
            ' the loop throws and the Catch switches to the defaults.
            bImportedImages = ImportExport.LoadPackedImages(pName)
            If Not bImportedImages Is Nothing Then
                For i = 0 To 8
                    ' ReDim Preserve on an element that is still Nothing just allocates a
                    ' zero-filled 10 by 10 grid, so each digit's sums start at zero.
                    ReDim Preserve average_zones(i)(9, 9)
                    individual_zones(i) = New List(Of zoneMap)
                    With storedRatio
                        .count = 0
                        .ratio = 0
                    End With
                    'use list of images to create list of zones
                    For Each thisPacked In bImportedImages(i)
                        ' Ignored samples are still stored, with an all-zero grid and ratio 0, so
                        ' that reTrain and the save carry their images and flag forward.
                        storedStructure = Nothing
                        With storedStructure
                            .packedimage = thisPacked
                            ReDim .zone(9, 9)
                            If Not .packedimage.ignore Then
                                thisImage = ImportExport.unpackImage(thisPacked)
                                temp_rect = New Rectangle(0, 0, thisImage.Width, thisImage.Height)
                                glyph_rect = findGlyphRectangle(thisImage, temp_rect)
                                ' A sample with no glyph found (a zero-height rectangle) fails here
                                ' and adds nothing to the average.
                                Try
                                    getZonesFromBitmap(thisImage, glyph_rect, .zone, .ratio)
                                    ' The raw 0 to 255 densities go into the running sum before
                                    ' this sample's own grid is rescaled. The average is therefore
                                    ' built from unnormalised samples and scaled once at the end.
                                    addZones(.zone, .ratio, average_zones(i), storedRatio)
                                Catch ex As Exception
                                End Try
                                thisImage.Dispose()
                                ' With an unset RatioWH only the grid is rescaled, and .ratio
                                ' keeps its raw value.
                                normaliseZones(.zone, Nothing, 0)
                            End If
                            ' zoneMap is a structure but .zone is an array reference, so the
                            ' stored entry shares the grid that was just normalised.
                            individual_zones(i).Add(storedStructure)
                        End With
                    Next
                    ' Scales the summed grid so its maximum is 1024 and sets average_ratios(i) to
                    ' the mean ratio. If no sample counted, the ratio stays 0 and the grid stays
                    ' all zero.
                    normaliseZones(average_zones(i), storedRatio, average_ratios(i))
                Next
            Else
                setDefaultZones()
                For i = 0 To 8
                    individual_zones(i) = New List(Of zoneMap)
                Next
            End If
        Catch
            setDefaultZones()
            For i = 0 To 8
                individual_zones(i) = New List(Of zoneMap)
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Built-in templates for digits 1 to 9. average_zones and individual_zones must already be
    ''' dimensioned, as InitOCR ensures before calling this. Any stored samples are discarded.
    ''' </summary>
    Public Sub setDefaultZones()
        Dim default_ratios() As Integer = {66, 69, 72, 76, 69, 76, 69, 72, 72}
        Dim default_zones()(,) As Integer = {New Integer(,) _
                {{426, 211, 0, 0, 0, 0, 0, 126, 255}, _
                {879, 297, 0, 0, 0, 0, 0, 367, 853}, _
                {853, 171, 0, 0, 0, 0, 0, 426, 1024}, _
                {938, 426, 255, 255, 255, 255, 255, 554, 1024}, _
                {1024, 910, 853, 853, 853, 853, 853, 910, 1024}, _
                {1024, 1024, 938, 1024, 1024, 853, 767, 938, 1024}, _
                {510, 510, 426, 510, 510, 339, 255, 638, 1024}, _
                {0, 0, 0, 0, 0, 0, 0, 426, 1024}, _
                {0, 0, 0, 0, 0, 0, 0, 426, 1024}}, _
                New Integer(,){{255, 211, 0, 0, 0, 0, 0, 211, 510}, _
                {767, 482, 0, 0, 0, 0, 141, 725, 1024}, _
                {938, 297, 0, 0, 0, 0, 510, 1024, 1024}, _
                {853, 171, 0, 0, 0, 211, 851, 938, 1024}, _
                {739, 56, 0, 0, 227, 767, 683, 568, 1024}, _
                {767, 84, 0, 126, 681, 809, 169, 426, 1024}, _
                {938, 426, 255, 554, 851, 381, 0, 426, 1024}, _
                {823, 910, 853, 966, 596, 56, 0, 426, 1024}, _
                {683, 1024, 1024, 1024, 341, 0, 0, 426, 1024}}, _
                New Integer(,){{0, 0, 0, 0, 0, 0, 84, 426, 381}, _
                {512, 112, 0, 0, 0, 0, 171, 853, 938}, _
                {853, 171, 0, 84, 84, 0, 84, 725, 1024}, _
                {739, 56, 84, 538, 255, 0, 0, 482, 1024}, _
                {683, 0, 171, 853, 341, 0, 0, 426, 1024}, _
                {739, 56, 227, 910, 482, 0, 0, 538, 1024}, _
                {938, 596, 683, 1024, 767, 84, 169, 809, 1024}, _
                {767, 1024, 1024, 725, 683, 653, 739, 966, 638}, _
                {512, 1024, 1024, 426, 512, 1024, 1024, 853, 255}}, _
                New Integer(,){{0, 0, 0, 0, 171, 426, 341, 0, 0}, _
                {0, 0, 0, 183, 709, 966, 683, 0, 0}, _
                {0, 84, 311, 683, 709, 683, 683, 0, 0}, _
                {84, 554, 823, 468, 112, 426, 683, 0, 0}, _
                {512, 809, 512, 84, 0, 426, 683, 0, 0}, _
                {966, 781, 482, 426, 426, 667, 823, 426, 426}, _
                {1024, 1024, 1024, 1024, 1024, 1024, 1024, 1024, 1024}, _
                {596, 596, 596, 596, 596, 781, 879, 596, 596}, _
                {0, 0, 0, 0, 0, 426, 683, 0, 0}}, _
                New Integer(,){{0, 0, 0, 0, 0, 0, 84, 426, 381}, _
                {596, 596, 596, 596, 197, 0, 171, 853, 938}, _
                {1024, 1024, 1024, 1024, 341, 0, 84, 725, 1024}, _
                {851, 510, 767, 809, 169, 0, 0, 510, 1024}, _
                {683, 0, 512, 596, 0, 0, 0, 426, 1024}, _
                {683, 0, 512, 809, 169, 0, 84, 638, 1024}, _
                {683, 0, 426, 1024, 426, 0, 255, 853, 1024}, _
                {683, 0, 227, 910, 823, 482, 709, 966, 725}, _
                {683, 0, 171, 853, 1024, 1024, 1024, 1024, 510}}, _
                New Integer(,){{0, 0, 171, 255, 339, 255, 84, 0, 0}, _
                {141, 482, 767, 853, 910, 853, 683, 297, 0}, _
                {596, 938, 823, 938, 910, 853, 910, 851, 381}, _
                {823, 468, 341, 725, 311, 171, 255, 725, 938}, _
                {767, 84, 426, 596, 0, 0, 0, 426, 1024}, _
                {683, 0, 512, 596, 0, 0, 0, 426, 1024}, _
                {683, 0, 398, 851, 311, 171, 227, 681, 938}, _
                {795, 112, 141, 781, 910, 853, 853, 910, 510}, _
                {853, 171, 0, 596, 1024, 1024, 1024, 853, 255}}, _
                New Integer(,){{341, 0, 0, 0, 0, 0, 0, 0, 0}, _
                {683, 0, 0, 0, 0, 0, 0, 0, 84}, _
                {683, 0, 0, 0, 0, 0, 84, 255, 510}, _
                {683, 0, 0, 0, 0, 84, 426, 767, 895}, _
                {683, 0, 0, 197, 454, 653, 910, 910, 681}, _
                {683, 84, 426, 809, 1024, 938, 596, 339, 126}, _
                {851, 596, 938, 1024, 767, 426, 84, 0, 0}, _
                {1024, 966, 709, 426, 227, 0, 0, 0, 0}, _
                {1024, 853, 341, 0, 0, 0, 0, 0, 0}}, _
                New Integer(,){{0, 126, 84, 0, 84, 339, 426, 126, 0}, _
                {341, 725, 683, 297, 426, 910, 966, 667, 211}, _
                {851, 1024, 1024, 809, 851, 853, 853, 1024, 767}, _
                {879, 482, 568, 966, 767, 311, 311, 725, 1024}, _
                {683, 0, 171, 853, 398, 0, 0, 426, 1024}, _
                {739, 56, 171, 853, 398, 0, 0, 482, 1024}, _
                {938, 297, 339, 938, 596, 0, 84, 725, 1024}, _
                {910, 781, 823, 910, 823, 596, 683, 966, 853}, _
                {853, 1024, 1024, 683, 853, 1024, 1024, 1024, 767}}, _
                New Integer(,){{84, 339, 510, 426, 84, 0, 0, 0, 0}, _
                {426, 910, 1024, 966, 538, 56, 0, 353, 596}, _
                {851, 938, 681, 853, 938, 381, 0, 596, 1024}, _
                {879, 426, 171, 311, 767, 596, 0, 482, 1024}, _
                {683, 0, 0, 0, 512, 596, 0, 426, 1024}, _
                {739, 56, 0, 0, 568, 538, 84, 667, 1024}, _
                {851, 468, 84, 211, 767, 297, 426, 938, 767}, _
                {653, 837, 653, 781, 938, 653, 879, 853, 339}, _
                {341, 853, 1024, 1024, 1024, 1024, 1024, 683, 255}}}
        ' average_ratios now refers to the default array itself.
        average_ratios = default_ratios
        For i = 0 To 8
            average_zones(i) = default_zones(i)
            individual_zones(i) = New List(Of zoneMap)
        Next
    End Sub

    ''' <summary>
    ''' Recomputes every non-ignored sample and the per-digit averages from individual_zones, which
    ''' must already have been filled by InitOCR. When saveImages is True it also writes all
    ''' samples, ignored ones included, to the training file.
    ''' </summary>
    Public Sub reTrain(ByVal saveImages As Boolean)
        Dim j As Integer
        Dim i As Integer
        Dim storedImage As zoneMap
        Dim storedRatio As RatioWH
        Dim bImportedImages(8) As List(Of GlobalVariables.packedImageStructure)
        Dim thisImage As Bitmap
        Dim temp_rect As Rectangle
        Dim glyph_rect As Rectangle

        ' These ReDims drop all previous averages. individual_zones is left as it is and is the
        ' only source for the rebuild.
        ReDim average_ratios(8)
        ReDim average_zones(8)

        Try
            'reset average zones so they can be overwritten
            For i = 0 To 8
                ReDim Preserve average_zones(i)(9, 9)
                With storedRatio
                    .count = 0
                    .ratio = 0
                End With
                bImportedImages(i) = New List(Of GlobalVariables.packedImageStructure)
                'loop through individual zones to create new average
                For j = 0 To individual_zones(i).Count - 1
                    ' The list indexer returns a copy of the structure. The zone array inside it
                    ' is shared, but the recomputed ratio only reaches the list through the
                    ' write-back at the end of this loop.
                    storedImage = individual_zones(i)(j)
                    If Not storedImage.packedimage.ignore Then
                        ' load bitmap from image
                        thisImage = ImportExport.unpackImage(storedImage.packedimage)
                        temp_rect = New Rectangle(0, 0, thisImage.Width, thisImage.Height)
                        glyph_rect = findGlyphRectangle(thisImage, temp_rect)
                        ' As in InitOCR, a sample with no glyph found adds nothing to the average.
                        Try
                            getZonesFromBitmap(thisImage, glyph_rect, storedImage.zone, storedImage.ratio)
                            ' add the found zone to average
                            addZones(storedImage.zone, storedImage.ratio, average_zones(i), storedRatio)
                        Catch
                        End Try
                        thisImage.Dispose()
                        'normalise the individual zones
                        normaliseZones(storedImage.zone, Nothing, 0)
                    End If
                    ' The packed image is queued whether or not the sample is ignored, so ignored
                    ' samples and their flag persist in the file.
                    bImportedImages(i).Add(storedImage.packedimage)
                    individual_zones(i)(j) = storedImage
                Next
                'normalise the new consolidated zones
                normaliseZones(average_zones(i), storedRatio, average_ratios(i))
            Next
            'if have right to save then dump zones to file
            If saveImages Then
                ' The save comes after all nine digits are rebuilt. An exception anywhere earlier
                ' is swallowed, skips the save, and leaves any digits not yet reached with zero
                ' grids and ratio 0.
                ImportExport.SavePackedImages(bImportedImages, Application.StartupPath & "\TrainedImages.bin")
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds, in a StringBuilder, VB source text shaped like the declarations in setDefaultZones,
    ''' using the current averages. Each inner brace group is printed for one fixed second index k,
    ''' with j running from 0 to 8.
    ''' </summary>
    Public Sub dumpZones()
        Dim sString As System.Text.StringBuilder
        Dim pos As Integer
        Dim j As Integer, k As Integer
        sString = New System.Text.StringBuilder()
        sString.Append("Dim default_ratios() as Integer = {")
        For pos = 0 To 8
            sString.Append(average_ratios(pos).ToString)
            If pos = 8 Then
                sString.Append("}")
            Else
                sString.Append(", ")
            End If
        Next
        sString.Append(vbNewLine)
        sString.Append("Dim default_zones()(,) As Integer = {")
        For pos = 0 To 8
            sString.Append(" _ " & vbNewLine & " New Integer(,){")
            For k = 0 To 8
                sString.Append("{")
                For j = 0 To 8
                    sString.Append(average_zones(pos)(j, k).ToString)
                    If j = 8 Then
                        sString.Append("} ")
                    Else
                        sString.Append(", ")
                    End If
                Next
                If k = 8 Then
                    sString.Append("}")
                Else
                    sString.Append(", _" & vbNewLine)
                End If
            Next
            If pos = 8 Then
                sString.Append("}")
            Else
                sString.Append(", _" & vbNewLine)
            End If
        Next
    End Sub

    Public Sub getZonesFromBitmap(ByVal bmp As Bitmap, ByVal rect As Rectangle, ByRef zon(,) As Integer, ByRef ratio As Integer)
        'rect has top left and bottom right coordinates
        Dim total, count As Integer
        Dim i As Integer, j As Integer, k As Integer, l As Integer
        Dim x(numSlices) As Integer
        Dim y(numSlices) As Integer
        If bmp Is Nothing Then
            Exit Sub
        End If
        'deal with possibility that characters are not contiguous
        'find bounding box of actual glyph box
        'then work out zones using this glyph box
        x(0) = rect.Left
        y(0) = rect.Top
        ' Width / numSlices is floating division, rounded on assignment. The last boundary is set
        ' separately to the last pixel inside rect.
        For i = 1 To numSlices - 1
            x(i) = rect.Left + rect.Width / numSlices * i
            y(i) = rect.Top + rect.Height / numSlices * i
        Next
        x(numSlices) = rect.Left + rect.Width - 1
        y(numSlices) = rect.Top + rect.Height - 1

        For j = 0 To numSlices - 1
            For i = 0 To numSlices - 1
                total = 0
                count = 0
                zon(i, j) = 0
                ' Each cell scans from its far boundary back to its near one, both inclusive, so
                ' neighbouring cells share their boundary row and column of pixels.
                For l = y(j + 1) To y(j) Step -1
                    For k = x(i + 1) To x(i) Step -1
                        ' count is incremented before the pixel test, so a pixel outside the
                        ' bitmap, whose test throws and is caught, counts as white.
                        count += 1
                        Try
                            If Utils.IsBlack(bmp, k, l) Then
                                total += 255
                            End If
                        Catch
                        End Try
                    Next k
                Next l
                If count > 0 Then
                    ' Example: 5 black pixels out of 20 gives 1275 \ 20 = 63, so each cell lies in
                    ' the range 0 to 255.
                    zon(i, j) = total \ count
                End If
            Next
        Next
        ' Example: a box 30 wide and 45 tall gives 66.67, which rounds to 67. A zero height yields
        ' NaN or Infinity, and the conversion to Integer throws OverflowException.
        ratio = (rect.Width * 100) / rect.Height
    End Sub

    ''' <summary>
    ''' Adds one sample's grid into the running sum cell by cell over indices 0 to 8, which requires
    ''' both grids to be at least 9 by 9. It also adds the sample's ratio to the accumulator and
    ''' counts the sample.
    ''' </summary>
    Public Sub addZones(ByRef fromZones(,) As Integer, ByRef fromRatio As Integer, ByRef toZones(,) As Integer, ByRef toRatio As RatioWH)
        For i = 0 To 8
            For j = 0 To 8
                toZones(i, j) += fromZones(i, j)
            Next
        Next
        toRatio.count += 1
        toRatio.ratio += fromRatio
    End Sub

    ''' <summary>
    ''' Scales the grid so its largest cell becomes 1024, rounding each cell on assignment. Example:
    ''' a maximum of 255 gives a factor of about 4.016, so a cell of 63 becomes 253. An all-zero
    ''' grid stays zero.
    ''' </summary>
    Public Sub normaliseZones(ByRef allZones(,) As Integer, ByRef allRatios As RatioWH, ByRef ratio As Integer)
        Dim maxZone As Integer
        Dim i As Integer, j As Integer
        Dim scalingfactor As Double
        maxZone = 0
        For j = 0 To 8
            For i = 0 To 8
                If allZones(i, j) > maxZone Then
                    maxZone = allZones(i, j)
                End If
            Next
        Next
        If maxZone = 0 Then
            scalingfactor = 1024
        Else
            scalingfactor = 1024 / maxZone
        End If
        For j = 0 To 8
            For i = 0 To 8
                allZones(i, j) = allZones(i, j) * scalingfactor
            Next
        Next
        ' The ratio is only set when samples were counted. Example: ratios summing to 200 over 3
        ' samples give 66.67, which rounds to 67.
        If allRatios.count <> 0 Then
            ratio = allRatios.ratio / allRatios.count
        End If
    End Sub

    ''' <summary>
    ''' The distance is the sum of absolute cell differences plus 300 per unit of ratio difference.
    ''' Example: ratios 66 and 72 add 1800, which outweighs nearly two cells differing by the full
    ''' 1024.
    ''' </summary>
    Public Function ScoreZones(ByRef testZone(,) As Integer, ByVal testRatio As Integer, ByRef referenceZone(,) As Integer, ByVal referenceRatio As Integer) As Integer
        ScoreZones = 0
        For j = 0 To 8
            For i = 0 To 8
                ScoreZones += Math.Abs(testZone(i, j) - referenceZone(i, j))
            Next
        Next
        ScoreZones += Math.Abs(testRatio - referenceRatio) * 300
    End Function

    ''' <summary>
    ''' Returns the smallest distance to any non-ignored sample. An empty list, or one where every
    ''' sample is ignored, returns Integer.MaxValue.
    ''' </summary>
    Public Function ScoreIndividualZones(ByRef testZone(,) As Integer, ByVal testRatio As Integer, ByRef referenceZone As List(Of zoneMap)) As Integer
        ScoreIndividualZones = Integer.MaxValue
        Dim tempScore As Integer
        For Each thisZone In referenceZone
            If Not thisZone.packedimage.ignore Then
                tempScore = ScoreZones(testZone, testRatio, thisZone.zone, thisZone.ratio)
                If tempScore < ScoreIndividualZones Then
                    ScoreIndividualZones = tempScore
                End If
            End If
        Next
    End Function


    ''' <summary>
    ''' Draws a grid as a 50 by 70 grey image. Each pixel maps to a cell through a division that
    ''' rounds rather than truncates, so i = 3 gives 0.54, which becomes cell 1. Denser cells pass a
    ''' lower value to grayScale, because the density is subtracted from 1024 and divided by 4.
    ''' </summary>
    Public Function visualise(ByRef zone(,) As Integer) As Bitmap
        Dim bmp As Bitmap
        Dim i As Integer
        Dim j As Integer
        Dim x, y As Integer
        bmp = New Bitmap(50, 70)
        For i = 0 To bmp.Width - 1
            For j = 0 To bmp.Height - 1
                x = i / bmp.Width * 9
                y = j / bmp.Height * 9
                bmp.SetPixel(i, j, Utils.grayScale((1024 - zone(x, y)) / 4))
            Next j
        Next i
        Return bmp
    End Function
End Module
