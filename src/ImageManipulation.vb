' Prepares a scanned picture for reading. RescaleForDisplay sizes it so the shorter side is 400
' pixels, then CorrectSkew turns it upright by the angle HoughCalculations measures.
' removeDiagonals whitens up to two detected diagonal lines. extractMonochrome thresholds the
' picture to black and white. The module-level mono fields are shared state: CorrectSkew and
' extractMonochrome set monoBitmap, extractMonochrome also sets monoWidth and monoHeight, and
' removeIsolatedPixels and SumIntegralImage read these, so they only work after one of those
' setters has run.
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Public Module ImageManipulation

    ''' <summary>
    ''' Working bitmap for the black-and-white stage. extractMonochrome replaces it with a 24bpp
    ''' clone. CorrectSkew points it at the very Bitmap object it is given, not at the rotated
    ''' result it returns.
    ''' </summary>
    Public monoBitmap As Bitmap
    Public monoPixels As Int32(,)
    ''' <summary>
    ''' Set by extractMonochrome. SumIntegralImage bounds its loops by these, so any array passed to
    ''' it must be at least this size.
    ''' </summary>
    Public monoWidth As Int32
    Public monoHeight As Int32

#Region "Basic image manipulation"
    ''' <summary>
    ''' Quarter turn done pixel by pixel, so width and height swap and the result is always 24bpp.
    ''' With CW on a 4x2 source, pixel (0,0) lands at (2-0-1, 0) = (1,0), the top-right corner.
    ''' Counter-clockwise, it lands at (0, 4-0-1) = (0,3), the bottom-left corner.
    ''' </summary>
    Public Function RotateImageSimple(ByRef origimage As Bitmap, ByVal CW As Boolean) As Bitmap
        Dim bmpTemp As New Bitmap(origimage.Height, origimage.Width, PixelFormat.Format24bppRgb)
        For x = 0 To origimage.Width - 1
            For y = 0 To origimage.Height - 1
                If CW Then
                    bmpTemp.SetPixel(origimage.Height - y - 1, x, origimage.GetPixel(x, y))
                Else
                    bmpTemp.SetPixel(y, origimage.Width - x - 1, origimage.GetPixel(x, y))
                End If

            Next
        Next
        Return bmpTemp

    End Function
    ''' <summary>
    ''' Keeps the aspect ratio. For an 800x600 source, the height becomes 400 and the width
    ''' 800*400/600 = 533.3, which rounds to 533. A square source takes the Else branch and becomes
    ''' 400x400.
    ''' </summary>
    Public Function RescaleForDisplay(ByRef origimage As Bitmap) As Bitmap
        Dim g As Graphics
        Dim width, height As Integer
        'From here
        'http://www.codeproject.com/KB/graphics/De_skewthecaptcha.aspx
        If origimage.Width > origimage.Height Then
            height = 400
            width = origimage.Width * 400 / origimage.Height
        Else
            width = 400
            height = origimage.Height * 400 / origimage.Width
        End If

        Dim resimage As New Bitmap(width, height, PixelFormat.Format24bppRgb)

        g = Graphics.FromImage(resimage)
        g.Clear(Color.White)
        If GlobalVariables.useSmoothScaling Then
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        End If
        g.DrawImage(origimage, 0, 0, width, height)
        g.Dispose()

        ' The rescaled copy, not origimage, is what CorrectSkew measures and stores in monoBitmap.
        Return CorrectSkew(resimage)
    End Function

    Public Function CorrectSkew(ByRef image As Bitmap) As Bitmap
        Dim skew As Double
        monoBitmap = image
        skew = HoughCalculations.GetSkewAngle(image)
        ' Skew is in degrees, as it goes to RotateTransform, and is already the turn that
        ' straightens the image; tilts of 0.1 degrees or less are left alone.
        If (Math.Abs(skew) > 0.1) Then
            Return RotateImage(image, skew)
        Else
            Return image
        End If

    End Function
    ''' <summary>
    ''' The output keeps the source size. Corners turned outside it are lost, and uncovered areas
    ''' stay white from the fill.
    ''' </summary>
    Public Function RotateImage(ByVal bmp As Bitmap, ByVal angle As Double) As Bitmap
        Dim tempimage As New System.Drawing.Bitmap(bmp.Width, bmp.Height, PixelFormat.Format24bppRgb)
        ' Matching the source resolution makes DrawImage(bmp, 0, 0) draw one pixel per pixel
        ' instead of rescaling by DPI; a source without one (0 dpi) has none to match.
        If bmp.HorizontalResolution > 0 Then tempimage.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution)
        Dim g As Graphics = Graphics.FromImage(tempimage)

        Try
            g.FillRectangle(System.Drawing.Brushes.White, 0, 0, bmp.Width, bmp.Height)
            If GlobalVariables.useSmoothScaling Then
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            End If
            ' RotateTransform turns about (0,0), the top-left corner, not the centre. At 2
            ' degrees, the far end of a 400-pixel top edge drops by about 400*sin(2°) ≈ 14 pixels.
            g.RotateTransform(angle)
            g.DrawImage(bmp, 0, 0)
        Finally
            g.Dispose()
        End Try

        Return tempimage
    End Function
#End Region

#Region "Line-detection and cleanup"

    ''' <summary>
    ''' getDiagonals fills both flags and both lines through its ByRef arguments. Returns True when
    ''' at least one line was found and whitened, which changes the bitmap in place.
    ''' </summary>
    Public Function removeDiagonals(ByRef image As Bitmap) As Boolean
        Dim angle, sinAngle1, sinAngle2, cosAngle1, cosAngle2 As Double
        Dim y, Dy As Integer
        Dim diag1, diag2 As Boolean
        Dim diagline1, diagline2 As HoughCalculations.HoughLine

        HoughCalculations.getDiagonals(image, diag1, diag2, diagline1, diagline2)

        If diag1 Or diag2 Then
            angle = diagline1.Alpha * PI / 180.0
            sinAngle1 = Sin(angle)
            cosAngle1 = Cos(angle)
            angle = diagline2.Alpha * PI / 180.0
            sinAngle2 = Sin(angle)
            cosAngle2 = Cos(angle)

            'Remove diagonals
            For x = 0 To image.Width - 1
                ' Solves the line D = y*cos(alpha) - x*sin(alpha) for y, then whitens a band five
                ' pixels tall around it; a line that was not found is left alone.
                If diag1 Then
                    ' Worked case: with Alpha = 45 and d = 0, y = (x*0.707)/0.707 = x. So rows x-2
                    ' to x+2 are whitened along the main diagonal.
                    y = CInt((diagline1.d + x * sinAngle1) / cosAngle1)
                    For Dy = y - 2 To y + 2
                        If Dy > 0 And Dy < image.Height Then
                            image.SetPixel(x, Dy, Color.White)
                        End If
                    Next
                End If
                If diag2 Then
                    y = CInt((diagline2.d + x * sinAngle2) / cosAngle2)
                    For Dy = y - 2 To y + 2
                        If Dy > 0 And Dy < image.Height Then
                            image.SetPixel(x, Dy, Color.White)
                        End If
                    Next
                End If
            Next
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Conversion to monochrome"

    'remove black pixels which have no black neighbors and blacken pixels with white to left,right,above and below (so cells are seen as more intact)
    Public Sub removeIsolatedPixels()
        ' Skips the one-pixel border so all four neighbours exist. Changes are made in place while
        ' scanning column by column, so a pixel changed earlier is seen by the tests of later
        ' pixels.
        For x = 1 To monoBitmap.Width - 2
            For y = 1 To monoBitmap.Height - 2
                If Utils.IsBlack(monoBitmap, x, y) Then
                    If Not Utils.IsBlack(monoBitmap, x + 1, y) AndAlso Not Utils.IsBlack(monoBitmap, x - 1, y) AndAlso Not Utils.IsBlack(monoBitmap, x, y + 1) AndAlso Not Utils.IsBlack(monoBitmap, x, y - 1) Then
                        monoBitmap.SetPixel(x, y, Color.White)
                    End If
                Else
                    If Utils.IsBlack(monoBitmap, x + 1, y) AndAlso Utils.IsBlack(monoBitmap, x - 1, y) AndAlso Utils.IsBlack(monoBitmap, x, y + 1) AndAlso Utils.IsBlack(monoBitmap, x, y - 1) Then
                        monoBitmap.SetPixel(x, y, Color.Black)
                    End If
                End If
            Next
        Next
    End Sub

    'used if sampling method is used to decide whether to blacken a pixel. 
    Public Sub extractMonochrome(ByRef origBmp As Bitmap)
        ' Order: a raw luminance table is taken from origBmp, then monoBitmap is cloned and
        ' optionally grayscaled and edge-filtered. The chosen method then overwrites pixels with
        ' pure black or white, and isolated pixels are cleaned last. Thresholds come from
        ' origBmp's luminance, so the edge filter's output only survives where no threshold is
        ' written: the border bands, and methods other than 2 and 3.
        Dim lum As Int32
        Dim sum As Int32
        Dim avg As Int32
        Dim numpoints As Int32
        ' A pixel turns black only when it is at least 3 levels darker than its neighbourhood
        ' mean, because lum must be below avg - 2.
        Dim delta As Int32 = 2
        Dim luminance(origBmp.Width, origBmp.Height) As Int32 'added plus one as removing white from edge caused array out of bounds
        monoWidth = origBmp.Width
        monoHeight = origBmp.Height
        monoBitmap = origBmp.Clone(New Rectangle(0, 0, monoWidth, monoHeight), PixelFormat.Format24bppRgb)

        For x = 0 To monoWidth - 1
            For y = 0 To monoHeight - 1
                luminance(x, y) = Utils.getLuminance(origBmp, x, y)
            Next
        Next

        If GlobalVariables.useMonochromeMethod <> 0 Then makeGrayScale(monoBitmap)
        Select Case GlobalVariables.useEdgeDetection
            Case 1
                EdgeDetection.EdgeDetectDifference(monoBitmap, GlobalVariables.useEdgeThreshold)
            Case 2
                EdgeDetection.EdgeEnhance(monoBitmap, GlobalVariables.useEdgeThreshold)
            Case 3
                EdgeDetection.EdgeDetect(monoBitmap, GlobalVariables.useEdgeThreshold)
        End Select

        If GlobalVariables.useMonochromeMethod = 3 Then
            ' The half-width is at least 2, so the window is at least 5x5 and numpoints at least
            ' 25.
            Dim s As Int32 = Max(2, GlobalVariables.useSamplingSize)
            numpoints = ((s * 2) + 1) * ((s * 2) + 1) 'number of points in sample
            ' After this call, luminance(x,y) holds the sum of every luminance in columns 0..x and
            ' rows 0..y. It no longer holds raw values, which is why the centre pixel is read
            ' again from origBmp below.
            SumIntegralImage(luminance)
            ' Starting at s+1 keeps the index y-s-1 at or above 0, and ending at monoHeight-s-1
            ' keeps y+s inside the picture. With s = 2, the first row is 3. Pixels in the skipped
            ' border keep their cloned or filtered values.
            For y = s + 1 To monoHeight - s - 1
                For x = s + 1 To monoWidth - s - 1
                    ' Box sum from four corners of the table. At (3,3) with s = 2, this is I(5,5)
                    ' - I(5,0) - I(0,5) + I(0,0), which covers columns and rows 1 to 5: 25 pixels.
                    sum = luminance(x + s, y + s) - luminance(x + s, y - s - 1) - luminance(x - s - 1, y + s) + luminance(x - s - 1, y - s - 1)
                    avg = CInt(sum / numpoints)
                    lum = Utils.getLuminance(origBmp, x, y)
                    If lum < avg - delta Then
                        monoBitmap.SetPixel(x, y, Color.Black)
                    Else
                        monoBitmap.SetPixel(x, y, Color.White)
                    End If
                Next
            Next

        ElseIf GlobalVariables.useMonochromeMethod = 2 Then
            ' Same local-mean rule as method 3, but each window is summed directly, costing
            ' (2s+1)² reads per pixel.
            Dim SamplingSize As Int32 = GlobalVariables.useSamplingSize
            numpoints = ((SamplingSize * 2) + 1) * ((SamplingSize * 2) + 1) 'number of points in sample

            'How many pixels to compare NOT RECOMMENDED IS SLOW AND GIVES POOR RESULTS.
            If SamplingSize = 0 Then
                For x = 0 To monoWidth - 1
                    For y = 0 To monoHeight - 1
                        ' Global threshold: with useBlackLevel = 0.5, any luminance below 127.5
                        ' becomes black.
                        If luminance(x, y) < 255 * GlobalVariables.useBlackLevel Then
                            monoBitmap.SetPixel(x, y, Color.Black)
                        Else
                            monoBitmap.SetPixel(x, y, Color.White)
                        End If
                    Next
                Next

            Else 'SamplingSize>0

                ' The border of SamplingSize pixels is never thresholded, so every window index
                ' stays inside the table.
                For y = SamplingSize To monoHeight - SamplingSize - 1
                    For x = SamplingSize To monoWidth - SamplingSize - 1

                        sum = 0
                        For cx = x - SamplingSize To x + SamplingSize
                            For cy = y - SamplingSize To y + SamplingSize
                                sum = sum + luminance(cx, cy)
                            Next
                        Next
                        avg = CInt(sum / numpoints)
                        lum = luminance(x, y)

                        If lum < avg - delta Then
                            monoBitmap.SetPixel(x, y, Color.Black)
                        Else
                            monoBitmap.SetPixel(x, y, Color.White)
                        End If
                    Next
                Next
            End If
        End If

        removeIsolatedPixels()

    End Sub

    ''' <summary>
    ''' Builds a summed-area table in place. First the first column and first row become running
    ''' totals, then each inner cell adds its left and upper neighbours and subtracts the upper-left
    ''' one. A 2x2 block of ones becomes 1,2 / 2,4. The largest entry is 255 times the pixel count,
    ''' which fits Int32 up to about 8.4 million pixels.
    ''' </summary>
    Public Sub SumIntegralImage(ByRef pIntegral As Int32(,))
        For y = 0 To monoHeight - 2
            pIntegral(0, y + 1) += pIntegral(0, y)
        Next
        For x = 0 To monoWidth - 2
            pIntegral(x + 1, 0) += pIntegral(x, 0)
        Next
        For y = 1 To monoHeight - 1
            For x = 1 To monoWidth - 1
                pIntegral(x, y) = pIntegral(x, y) + pIntegral(x - 1, y) + pIntegral(x, y - 1) - pIntegral(x - 1, y - 1)
            Next
        Next
    End Sub
    'convert using same equation as photoshop to convert from RGB - looks nicer.
    Public Sub makeGrayScale(ByRef bmp As Bitmap)
        'From http://www.codeproject.com/KB/recipes/csharpfilter.aspx
        ' GDI+ still lies to us - the return format is BGR, NOT RGB. 
        Dim bmData As System.Drawing.Imaging.BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)

        ' A row can be padded beyond Width*3 bytes, so each row's first byte is found at y*stride
        ' rather than by counting pixels.
        Dim stride As Integer = bmData.Stride

        Dim Scan0 As IntPtr = bmData.Scan0

        ' The locked buffer is copied into a managed array, edited there, and copied back before
        ' UnlockBits. Edits made only to the array would not reach the bitmap.
        Dim p(bmp.Height * stride - 1) As Byte
        Marshal.Copy(Scan0, p, 0, bmp.Height * stride)
        Dim nOffset As Integer = 0
        Dim x, y, lum As Integer


        For y = 0 To bmp.Height - 1
            nOffset = y * stride
            For x = 0 To bmp.Width - 1

                ' Bytes are stored blue, green, red, so offset+2 is red. The weights sum to 1, so
                ' 255,255,255 stays 255, and the result always fits a Byte.
                lum = CInt(0.299 * p(nOffset + 2) + 0.587 * p(nOffset + 1) + 0.114 * p(nOffset)) 'faster to do directly with bytes annoying that setpixel is much slower than manipulating bytes.
                p(nOffset) = lum
                p(nOffset + 1) = lum
                p(nOffset + 2) = lum

                nOffset = nOffset + 3

            Next
        Next

        Marshal.Copy(p, 0, Scan0, bmp.Height * stride)
        bmp.UnlockBits(bmData)
    End Sub

    Public Sub makeNegative(ByRef bmp As Bitmap)
        'From http://www.codeproject.com/KB/recipes/csharpfilter.aspx
        ' GDI+ still lies to us - the return format is BGR, NOT RGB. 
        Dim bmData As System.Drawing.Imaging.BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)

        Dim stride As Integer = bmData.Stride

        Dim Scan0 As IntPtr = bmData.Scan0

        Dim p(bmp.Height * stride - 1) As Byte
        Marshal.Copy(Scan0, p, 0, bmp.Height * stride)
        Dim nOffset As Integer = 0
        Dim x, y As Integer


        For y = 0 To bmp.Height - 1
            nOffset = y * stride
            For x = 0 To bmp.Width - 1

                ' Each channel becomes 255 minus itself, so 200 turns into 55 and black and white
                ' swap.
                p(nOffset) = CByte(255 - p(nOffset))
                p(nOffset + 1) = CByte(255 - p(nOffset + 1))
                p(nOffset + 2) = CByte(255 - p(nOffset + 2))

                nOffset = nOffset + 3

            Next
        Next

        Marshal.Copy(p, 0, Scan0, bmp.Height * stride)
        bmp.UnlockBits(bmData)
    End Sub
#End Region

    'probably useles
    Public Function Copy24Bit(ByVal srcBitmap As Bitmap) As Bitmap
        ' Draws the source one pixel per pixel, with source and destination rectangles equal, into
        ' a new 24bpp bitmap. The result is a same-size copy in that format, whatever the source
        ' format.
        Dim sourceRectangle As New Rectangle(0, 0, srcBitmap.Width, srcBitmap.Height)
        Dim destinationBitmap As New Bitmap(srcBitmap.Width, srcBitmap.Height, PixelFormat.Format24bppRgb)
        Dim g As Graphics
        g = Graphics.FromImage(destinationBitmap)
        g.DrawImage(srcBitmap, sourceRectangle, sourceRectangle, GraphicsUnit.Pixel)
        g.Save()
        g.Dispose()

        Return destinationBitmap
    End Function


End Module
