' Three edge filters rewrite a bitmap in place as 24-bit RGB. Each method clones the bitmap, locks
' both copies and copies their pixel bytes into two managed arrays. It then walks every interior
' byte and takes the largest absolute difference between four opposite pairs of same-channel
' neighbours (two diagonals, vertical and horizontal), read from the clone's array. That result
' goes into the other array, which is copied back into the caller's bitmap before both bitmaps are
' unlocked and the clone is disposed. The methods differ only in how the difference is written:
' inverted into dark edges, inverted with a black-level cut, or raised into the existing channel
' value.
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Runtime.InteropServices
Module EdgeDetection

    ''' <summary>
    ''' Turns b into dark edges on a white field, one channel at a time, and forces to 0 any channel
    ''' that was already darker than the black level. A difference below threshold counts as no edge
    ''' and leaves the byte at 255.
    ''' </summary>
    Public Sub EdgeDetectDifference(ByVal b As Bitmap, ByVal threshold As Byte)
        ' The clone supplies every neighbour value, so bytes already rewritten in bytes never feed
        ' later neighbour reads. Both bitmaps are locked as 24bpp, three bytes per pixel in blue,
        ' green, red order, whatever b's own format is.
        Dim a As Bitmap = b.Clone(New Rectangle(0, 0, b.Width, b.Height), Imaging.PixelFormat.Format24bppRgb)
        Dim bData As Imaging.BitmapData = b.LockBits(New Rectangle(0, 0, b.Width, b.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
        Dim aData As Imaging.BitmapData = a.LockBits(New Rectangle(0, 0, a.Width, a.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
        ' One stride, taken from the clone, indexes both arrays; both are locked with the same
        ' width and pixel format.
        Dim ScanLineLength As Integer = aData.Stride()

        Dim bScan0 As IntPtr = bData.Scan0
        Dim aScan0 As IntPtr = aData.Scan0

        ' Stride bytes per row (Width*3 rounded up to a multiple of 4) times the height; a 100x50
        ' image gives 15000.
        Dim nVal As Integer = b.Height * ScanLineLength
        Dim bytes(nVal - 1) As Byte
        Dim prime(nVal - 1) As Byte
        ' Scan0 is valid only while the bits are locked, so the copies in and the copy back out
        ' all happen between LockBits and UnlockBits.
        Marshal.Copy(bScan0, bytes, 0, nVal)
        Marshal.Copy(aScan0, prime, 0, nVal)

        ' l counts a row's pixel bytes without the stride padding.
        Dim l As Integer = a.Width * 3

        ' After the inner loop the index sits at rowStart + l - 3, and adding stride - l + 6 lands
        ' on the next rowStart + 3. For a 100-pixel row with stride 300, idx2 is 6 and the index
        ' moves from 297 to 303.
        Dim idx2 As Integer = ScanLineLength - l + 6
        Dim delta As Integer = 0
        Dim maxPix As Integer = 0
        ' Start one stride plus one 3-byte pixel in, and step over the last pixel of a row, its
        ' padding and the first pixel of the next, so the first and last rows and columns are never
        ' written.
        Dim i1 As Integer = ScanLineLength + 3
        Dim i2 As Integer = ScanLineLength + 3
        Dim i As Integer
        Dim j As Integer
        ' Covers Height - 1 rows starting at row 1. On the last row the below-neighbours fall past
        ' the end of prime, so the bounds test skips every byte there.
        For i = 1 To b.Height - 1
            ' l - 6 bytes per row covers every byte except those of the first and last pixel.
            For j = 1 To l - 6
                ' Each neighbour is the same channel in a nearby pixel: ±3 moves one pixel
                ' sideways and ±stride moves one row. tr is one row up and one pixel right; bl is
                ' one row down and one pixel left.
                Dim tr As Integer = i2 - ScanLineLength + 3
                Dim bl As Integer = i2 + ScanLineLength - 3
                Dim br As Integer = i2 + ScanLineLength + 3
                Dim tl As Integer = i2 - ScanLineLength - 3
                Dim t As Integer = i2 - ScanLineLength
                Dim bt As Integer = i2 + ScanLineLength
                Dim l1 As Integer = i2 - 3
                Dim r As Integer = i2 + 3

                ' Every neighbour must lie inside prime and i1 inside bytes. VB's And evaluates
                ' all operands, so every test runs even after one fails. A byte that fails keeps
                ' the value copied from b.
                If tr <= prime.Length - 1 And tr >= 0 _
                   And br <= prime.Length - 1 And br >= 0 _
                   And bl <= prime.Length - 1 And bl >= 0 _
                   And tl <= prime.Length - 1 And tl >= 0 _
                   And t <= prime.Length - 1 And t >= 0 _
                   And bt <= prime.Length - 1 And bt >= 0 _
                   And r <= prime.Length - 1 And r >= 0 _
                   And l1 <= prime.Length - 1 And l1 >= 0 _
                   And i1 < bytes.Length Then
                    ' Calculate the val as the max diff between opposite neighbors
                    delta = Math.Abs(CInt(prime(tr)) - prime(bl))
                    ' CInt makes each subtraction Integer, so a negative difference survives for
                    ' Math.Abs.
                    maxPix = Math.Abs(CInt(prime(br)) - prime(tl))

                    If maxPix > delta Then delta = maxPix
                    maxPix = Math.Abs(CInt(prime(t)) - prime(bt))

                    If maxPix > delta Then delta = maxPix
                    maxPix = Math.Abs(CInt(prime(r)) - prime(l1))

                    If maxPix > delta Then delta = maxPix

                    ' With threshold 30, a delta of 60 writes 255 - 60 = 195, while a delta of 20
                    ' is zeroed and writes 255.
                    If delta < threshold Then
                        delta = 0
                    End If

                    bytes(i1) = (255 - CByte(delta))
                    ' The cut reads the clone's original byte, not the edge result. With
                    ' useBlackLevel 0.95 the limit is 242.25, so any channel originally 242 or
                    ' less becomes 0 whatever its edge strength; with 0 nothing is cut.
                    If prime(i1) < (255 * GlobalVariables.useBlackLevel) Then bytes(i1) = 0
                End If

                i1 += 1
                i2 += 1
            Next
            i1 += idx2
            i2 += idx2
        Next
        ' The whole buffer is written back, so border and padding bytes return with the values
        ' they were read with.
        Marshal.Copy(bytes, 0, bScan0, nVal)
        b.UnlockBits(bData)
        a.UnlockBits(aData)
        ' Only the clone is disposed; b remains the caller's and now holds the result.
        a.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the same neighbour walk as EdgeDetectDifference but without the black-level cut. Each
    ''' interior channel becomes 255 minus its largest opposite-neighbour difference, or 255 when
    ''' that difference is below threshold.
    ''' </summary>
    Public Sub EdgeDetect(ByVal b As Bitmap, ByVal threshold As Byte)
        Dim a As Bitmap = b.Clone(New Rectangle(0, 0, b.Width, b.Height), Imaging.PixelFormat.Format24bppRgb)
        Dim bData As Imaging.BitmapData = b.LockBits(New Rectangle(0, 0, b.Width, b.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
        Dim aData As Imaging.BitmapData = a.LockBits(New Rectangle(0, 0, a.Width, a.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
        Dim ScanLineLength As Integer = aData.Stride()

        Dim bScan0 As IntPtr = bData.Scan0
        Dim aScan0 As IntPtr = aData.Scan0

        Dim nVal As Integer = b.Height * ScanLineLength
        Dim bytes(nVal - 1) As Byte
        Dim prime(nVal - 1) As Byte
        Marshal.Copy(bScan0, bytes, 0, nVal)
        Marshal.Copy(aScan0, prime, 0, nVal)

        Dim l As Integer = a.Width * 3

        Dim idx2 As Integer = ScanLineLength - l + 6
        Dim delta As Integer = 0
        Dim maxPix As Integer = 0

        Dim i1 As Integer = ScanLineLength + 3
        Dim i2 As Integer = ScanLineLength + 3
        Dim i As Integer
        Dim j As Integer
        For i = 1 To b.Height - 1
            For j = 1 To l - 6

                Dim tr As Integer = i2 - ScanLineLength + 3
                Dim bl As Integer = i2 + ScanLineLength - 3
                Dim br As Integer = i2 + ScanLineLength + 3
                Dim tl As Integer = i2 - ScanLineLength - 3
                Dim t As Integer = i2 - ScanLineLength
                Dim bt As Integer = i2 + ScanLineLength
                Dim l1 As Integer = i2 - 3
                Dim r As Integer = i2 + 3

                If tr <= prime.Length - 1 And tr >= 0 _
                   And br <= prime.Length - 1 And br >= 0 _
                   And bl <= prime.Length - 1 And bl >= 0 _
                   And tl <= prime.Length - 1 And tl >= 0 _
                   And t <= prime.Length - 1 And t >= 0 _
                   And bt <= prime.Length - 1 And bt >= 0 _
                   And r <= prime.Length - 1 And r >= 0 _
                   And l1 <= prime.Length - 1 And l1 >= 0 _
                   And i1 < bytes.Length Then

                    delta = Math.Abs(CInt(prime(tr)) - prime(bl))
                    maxPix = Math.Abs(CInt(prime(br)) - prime(tl))

                    If maxPix > delta Then delta = maxPix
                    maxPix = Math.Abs(CInt(prime(t)) - prime(bt))

                    If maxPix > delta Then delta = maxPix
                    maxPix = Math.Abs(CInt(prime(r)) - prime(l1))

                    If maxPix > delta Then delta = maxPix
                    ' A difference equal to threshold is kept, so a threshold of 0 keeps every
                    ' difference.
                    If delta < threshold Then delta = 0
                    bytes(i1) = (255 - CByte(delta))
                End If

                i1 += 1
                i2 += 1
            Next
            i1 += idx2
            i2 += idx2
        Next
        Marshal.Copy(bytes, 0, bScan0, nVal)
        b.UnlockBits(bData)
        a.UnlockBits(aData)
        a.Dispose()
    End Sub

    ''' <summary>
    ''' Adds edges to b instead of replacing it. A channel is raised to its edge difference when
    ''' that difference exceeds both threshold and the channel's current value; otherwise the
    ''' channel is kept. The return value is True on every path that finishes.
    ''' </summary>
    Public Function EdgeEnhance(ByVal b As Bitmap, ByVal threshold As Byte) As Boolean

        Dim a As Bitmap = b.Clone(New Rectangle(0, 0, b.Width, b.Height), Imaging.PixelFormat.Format24bppRgb)
        Dim bData As Imaging.BitmapData = b.LockBits(New Rectangle(0, 0, b.Width, b.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
        Dim aData As Imaging.BitmapData = a.LockBits(New Rectangle(0, 0, a.Width, a.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
        Dim ScanLineLength As Integer = aData.Stride()

        Dim bScan0 As IntPtr = bData.Scan0
        Dim aScan0 As IntPtr = aData.Scan0

        Dim nVal As Integer = b.Height * ScanLineLength
        Dim bytes(nVal - 1) As Byte
        Dim prime(nVal - 1) As Byte
        Marshal.Copy(bScan0, bytes, 0, nVal)
        Marshal.Copy(aScan0, prime, 0, nVal)

        Dim l As Integer = a.Width * 3

        Dim idx2 As Integer = ScanLineLength - l + 6
        Dim delta As Integer = 0
        Dim maxPix As Integer = 0

        Dim i1 As Integer = ScanLineLength + 3
        Dim i2 As Integer = ScanLineLength + 3
        Dim i As Integer
        Dim j As Integer
        For i = 1 To b.Height - 1
            For j = 1 To l - 6

                Dim tr As Integer = i2 - ScanLineLength + 3
                Dim bl As Integer = i2 + ScanLineLength - 3
                Dim br As Integer = i2 + ScanLineLength + 3
                Dim tl As Integer = i2 - ScanLineLength - 3
                Dim t As Integer = i2 - ScanLineLength
                Dim bt As Integer = i2 + ScanLineLength
                Dim l1 As Integer = i2 - 3
                Dim r As Integer = i2 + 3
                If tr <= prime.Length - 1 And tr >= 0 _
                   And br <= prime.Length - 1 And br >= 0 _
                   And bl <= prime.Length - 1 And bl >= 0 _
                   And tl <= prime.Length - 1 And tl >= 0 _
                   And t <= prime.Length - 1 And t >= 0 _
                   And bt <= prime.Length - 1 And bt >= 0 _
                   And r <= prime.Length - 1 And r >= 0 _
                   And l1 <= prime.Length - 1 And l1 >= 0 _
                   And i1 < bytes.Length Then

                    ' Uses the same four pairs as the other filters, indexed inline instead of
                    ' through the named offsets.
                    delta = Math.Abs(CInt(prime(i2 - ScanLineLength + 3)) - prime(i2 + ScanLineLength - 3))
                    maxPix = Math.Abs(CInt(prime(i2 + ScanLineLength + 3)) - prime(i2 - ScanLineLength - 3))

                    If maxPix > delta Then delta = maxPix
                    maxPix = Math.Abs(CInt(prime(i2 - ScanLineLength)) - prime(i2 + ScanLineLength))

                    If maxPix > delta Then delta = maxPix
                    maxPix = Math.Abs(CInt(prime(i2 + 3)) - prime(i2 - 3))

                    If maxPix > delta Then delta = maxPix

                    ' Both comparisons are strict, so a difference equal to threshold or to the
                    ' current byte changes nothing. For example, a current value of 50 with
                    ' difference 120 and threshold 20 becomes 120, while a current value of 150
                    ' stays 150.
                    If (delta > threshold And delta > bytes(i1)) Then bytes(i1) = CByte(Math.Max(CInt(bytes(i1)), delta))
                End If

                i1 += 1
                i2 += 1
            Next
            i1 += idx2
            i2 += idx2
        Next
        Marshal.Copy(bytes, 0, bScan0, nVal)
        b.UnlockBits(bData)
        a.UnlockBits(aData)
        a.Dispose()
        Return True
    End Function
End Module
