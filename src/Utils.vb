''' <summary>
''' Turns bitmap pixels into grayscale values using weighted RGB sums, and tests pixels for black
''' against a threshold. getPixelArray builds a whole-image luminance grid by calling getLuminance
''' for every pixel, and grayScale turns such a value back into a gray Color.
''' </summary>
Public Module Utils

    Public Function isEven(ByVal value As Integer) As Boolean
        ' Mod keeps the dividend's sign, so -3 Mod 2 is -1 and negative odd values still return
        ' False.
        If (value Mod 2) = 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function getBrightness(ByRef thisBmp As Bitmap, ByVal x As Integer, ByVal y As Integer) As Single
        Return thisBmp.GetPixel(x, y).GetBrightness()
    End Function

    Public Function getLuminance(ByRef thisBmp As Bitmap, ByVal x As Integer, ByVal y As Integer) As Integer
        With thisBmp.GetPixel(x, y)
            ' The weights sum to 1, so the result stays within 0 to 255; pure red gives 76.245,
            ' which CInt rounds to 76.
            Return CInt(.R * 0.299 + _
                        .G * 0.587 + _
                        .B * 0.114)
        End With

    End Function

    Public Function IsBlack(ByRef thisBmp As Bitmap, ByVal x As Integer, ByVal y As Integer) As Boolean
        Try
            With thisBmp.GetPixel(x, y)
                Dim grayscale As Double = (.R * 0.299 + _
                                           .G * 0.587 + _
                                           .B * 0.114)
                ' The threshold is 255 scaled by useBlackLevel; a level of 0.5 gives 127.5.
                Return grayscale < (255.0F * useBlackLevel)
            End With
        Catch ex As Exception
            ' Any exception, such as GetPixel rejecting coordinates outside the bitmap, makes the
            ' pixel count as not black.
            Return False
        End Try

    End Function


    Public Function grayScale(ByVal luminance As Integer) As Color
        ' Clamping is needed because Color.FromArgb throws for components outside 0 to 255.
        If luminance < 0 Then
            luminance = 0
        End If
        If luminance > 255 Then
            luminance = 255
        End If
        Return Color.FromArgb(luminance, luminance, luminance)
    End Function

    Public Function getPixelArray(ByVal bmp As Bitmap) As Integer(,)

        ' The grid is indexed (x, y) with width first, the same order GetPixel uses.
        Dim mapping(bmp.Width - 1, bmp.Height - 1) As Integer

        For zx As Integer = 0 To bmp.Width - 1
            For zy As Integer = 0 To bmp.Height - 1
                mapping(zx, zy) = getLuminance(bmp, zx, zy)
            Next
        Next

        Return mapping

    End Function

End Module
