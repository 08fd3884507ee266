Imports System.Math

''' <summary>
''' Holds the state of one transform at a time. Each CalcHough call replaces the ranges and the vote
''' matrix, so readers must run right after the CalcHough they belong to.
''' </summary>
Public Module HoughCalculations

    Private alphaMin As Double
    Private alphaMax As Double
    Private dMin As Integer
    Private dMax As Integer
    ''' <summary>
    ''' Votes are indexed by (d - dMin, half-degree step from alphaMin), so -5 to 5 degrees uses 21
    ''' angle columns.
    ''' </summary>
    Private cHMatrix(,) As Integer

    Public Structure HoughLine
        Public Count As Integer
        Public Index As Integer
        Public Alpha As Double
        Public d As Double
    End Structure

    Public Sub getDiagonals(ByRef bmp As Bitmap, ByRef TLtoBR As Boolean, ByRef BLtoTR As Boolean, ByRef TLtoBRLine As HoughLine, ByRef BlToTRLine As HoughLine)
        Dim alpha, d As Integer

        'Check for top left to bottom right diagonal
        CalcHough(OrientationType.Both, -50, -40, False, 0, Math.Max(monoBitmap.Width, monoBitmap.Height))

        ' Looks at angles from -50 to -40 degrees. A line needs more than a third of the larger
        ' image side in votes. Only the first hit is kept, the one with the smallest d, and its
        ' Alpha is converted back to degrees.
        TLtoBR = False
        For d = dMin To dMax
            For alpha = alphaMin * 2 To (alphaMax * 2)
                If cHMatrix(d - dMin, alpha - alphaMin * 2) > Math.Max(monoBitmap.Width, monoBitmap.Height) / 3 Then
                    TLtoBR = True
                    TLtoBRLine.Alpha = alpha / 2
                    TLtoBRLine.d = d
                    Exit For
                End If
            Next
            If TLtoBR Then
                Exit For
            End If
        Next

        'Check for bottom left to top right diagonal
        CalcHough(OrientationType.Both, 40, 50, False, 0, Math.Max(monoBitmap.Width, monoBitmap.Height))
        ' Same search for 40 to 50 degrees.
        BLtoTR = False
        For d = dMin To dMax
            For alpha = alphaMin * 2 To (alphaMax * 2)
                If cHMatrix(d - dMin, alpha - alphaMin * 2) > Math.Max(monoBitmap.Width, monoBitmap.Height) / 3 Then
                    BLtoTR = True
                    BlToTRLine.Alpha = alpha / 2
                    BlToTRLine.d = d
                    Exit For
                End If
            Next
            If BLtoTR Then
                Exit For
            End If
        Next
    End Sub

    Public Function GetSkewAngle(ByRef bmp As Bitmap) As Double
        Dim n As Integer
        Dim lines() As HoughCalculations.HoughLine
        Dim i As Integer
        Dim alph As Double
        'Get the skew angle from the top 20 lines
        CalcHough(OrientationType.Horizontal, -10, 10, True, 0, Math.Max(monoBitmap.Width, monoBitmap.Height))
        ' Only the middle half of the image voted, in -10 to 10 degrees. Lines with more than a
        ' quarter of the bitmap width in votes are averaged. The result is in degrees, and 0 when
        ' none qualify.
        lines = GetTopLines(20)
        For i = 0 To 19
            If lines(i).Count > bmp.Width / 4 Then
                alph = alph + lines(i).Alpha
                n = n + 1
            End If
        Next

        If n = 0 Then
            Return 0
        Else
            Return alph / n
        End If

    End Function

    'Get the top Count lines from the current hough transform
    Public Function GetTopLines(ByRef Count As Integer) As HoughCalculations.HoughLine()
        Dim alpha, d As Integer
        Dim hF As HoughLineSorter = New HoughLineSorter
        Dim alt As New List(Of HoughLine)
        Dim hLine As HoughLine
        Dim hLines() As HoughLine

        'put all the values into alt
        For alpha = alphaMin * 2 To (alphaMax * 2)
            For d = dMin To dMax - 1
                ' Two neighbouring d bins are added, so a line whose pixels round to d and d+1 is
                ' not split; d stops at dMax - 1 for that reason. A strong line therefore shows up
                ' twice, at d - 1 and at d.
                hLine.Count = cHMatrix(d - dMin, alpha - alphaMin * 2) + cHMatrix(d - dMin + 1, alpha - alphaMin * 2)
                hLine.Alpha = alpha / 2
                hLine.d = d
                alt.Add(hLine)
            Next
        Next
        hLines = alt.ToArray  'Convert to an array
        ' HoughLineSorter orders by Count descending. Array.Sort is not stable, so entries with
        ' equal counts have no fixed order.
        Array.Sort(hLines, hF) 'sort the array in place
        ' Fewer than Count entries are returned when the matrix holds fewer lines.
        ReDim Preserve hLines(Math.Min(Count - 1, alt.Count - 1)) 'and keep only the top Count lines to be returned.

        Return hLines

    End Function

    Public Function GetAllLines(ByRef minCount As Integer) As HoughCalculations.HoughLine()
        Dim alpha, d As Integer
        Dim found As Boolean
        Dim alt As New List(Of HoughCalculations.HoughLine)
        Dim hLines() As HoughCalculations.HoughLine
        Dim hLine As HoughLine

        'put all the values above the threshold into alt
        For d = dMin To dMax - 1
            For alpha = alphaMin * 2 To (alphaMax * 2)
                ' The threshold tests the sum of two neighbouring d bins, but Count stores only
                ' the first. Adjacent d values can both pass, which is why callers merge close
                ' positions.
                found = (cHMatrix(d - dMin, alpha - alphaMin * 2) + cHMatrix(d - dMin + 1, alpha - alphaMin * 2)) > minCount
                If found Then
                    hLine.Count = cHMatrix(d - dMin, alpha - alphaMin * 2)
                    hLine.Alpha = alpha / 2
                    hLine.d = d
                    alt.Add(hLine)
                End If
            Next
        Next
        hLines = alt.ToArray  'Convert to an array

        Return hLines
    End Function

    ''' <summary>
    ''' Angles are in degrees and D values in pixels. Both ranges must lie within the current
    ''' transform, or the lookup leaves the matrix.
    ''' </summary>
    Public Sub dumpCH(ByVal fromAngle As Integer, ByVal toAngle As Integer, ByVal fromD As Integer, ByVal toD As Integer)
        Dim alpha, d As Integer
        Dim s As String
        s = "    "
        For alpha = fromAngle * 2 To (toAngle * 2)
            s = s & Format(alpha / 2, "##0.0") & " "
        Next
        For d = fromD To toD
            s = Format(d, "##0") & " "
            For alpha = fromAngle * 2 To (toAngle * 2)
                s = s & Format(cHMatrix(d - dMin, alpha - alphaMin * 2), " ###0") & " "
            Next
        Next
    End Sub

    ' Calculate hough for all blackPixels in fastBitmap
    ' First variable "centralOnly" if set to True, hough will be calculated
    ' For only the more central data of the image
    Public Sub CalcHough(ByVal Orientation As OrientationType, ByRef alphaMin As Double, ByRef alphaMax As Double, ByVal centralOnly As Boolean, ByVal dMin As Integer, ByVal dMax As Integer)
        Dim i, j As Integer
        Dim xFrom, xTo As Integer
        Dim yFrom, yTo As Integer

        ' Central mode votes only from the middle half on both axes. Full mode stays one pixel in
        ' from every edge because neighbours at +1 are read.
        If centralOnly Then
            xFrom = CInt(monoBitmap.Width / 4)
            xTo = CInt(monoBitmap.Width * 3 / 4)
            yFrom = CInt(monoBitmap.Height / 4)
            yTo = CInt(monoBitmap.Height * 3 / 4)
        Else
            xFrom = 1
            xTo = monoBitmap.Width - 2
            yFrom = 1
            yTo = monoBitmap.Height - 2
        End If

        ' init the cHMatrix. 
        InitHough(alphaMin, alphaMax, monoBitmap, dMin, dMax)

        If Orientation = OrientationType.Horizontal Then
            For j = yFrom To yTo
                For i = 1 To monoBitmap.Width - 2
                    If IsBlack(monoBitmap, i, j) Then
                        'If black and (the pixel below is not black OR this is the last line) calculate all lines
                        If Not IsBlack(monoBitmap, i, j + 1) OrElse j = yTo Then
                            CalcAllLines(i, j)
                        End If
                    End If
                Next
            Next
        ElseIf Orientation = OrientationType.Vertical Then
            For i = xFrom To xTo
                For j = 1 To monoBitmap.Height - 2
                    ' Only the rightmost pixel of each horizontal black run votes, for the same
                    ' reason.
                    If IsBlack(monoBitmap, i, j) Then
                        'If black and (the pixel to the right is not black OR this is the last line) calculate all lines
                        If Not IsBlack(monoBitmap, i + 1, j) OrElse i = xTo Then
                            CalcAllLines(i, j)
                        End If
                    End If
                Next
            Next
        ElseIf Orientation = OrientationType.Both Then
            For i = xFrom To xTo - 1
                For j = yFrom To yTo - 1
                    ' Pixels with black both to the right and below lie inside a filled area and
                    ' are skipped.
                    If IsBlack(monoBitmap, i, j) Then
                        'If black and (the pixel to the right AND below are black) AND this is not an end line
                        'Then don't calculate this pixel
                        If Not (IsBlack(monoBitmap, i + 1, j) AndAlso IsBlack(monoBitmap, i, j + 1)) OrElse (i = xTo OrElse j = yTo) Then
                            CalcAllLines(i, j)
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    Public Sub CalcAllLines(ByVal x As Integer, ByVal y As Integer)
        Dim alpha As Integer
        Dim d As Integer

        For alpha = alphaMin * 2 To (alphaMax * 2)
            ' alpha is in half-degree steps. At 0 degrees d equals y, and at 90 degrees (180
            ' steps) d equals x. Votes outside dMin to dMax are dropped.
            d = CInt(y * myCos(alpha) + x * mySin(alpha))
            If d >= dMin And d <= dMax Then
                cHMatrix(d - dMin, alpha - alphaMin * 2) += 1
            End If
        Next alpha
    End Sub

    Public Sub InitHough(ByVal fromAngle As Double, ByVal toAngle As Double, ByRef bmp As Bitmap, ByVal fromD As Integer, ByVal toD As Integer)
        ' d ranges from fromD to toD, as the caller of CalcHough passed them. ReDim bounds are
        ' inclusive, giving toD - fromD + 1 d bins and (toAngle - fromAngle) * 2 + 1 angle bins.
        dMin = fromD                            'Number of pixels
        dMax = toD                              'Number of pixels
        alphaMin = fromAngle
        alphaMax = toAngle
        ' The sin and cos tables are filled once, in half-degree steps for a whole turn.
        If cSin Is Nothing Then
            ReDim cSin(719)
            ReDim cCos(719)
            For i = 0 To 719
                cSin(i) = Sin(i * PI / 360)
                cCos(i) = Cos(i * PI / 360)
            Next
        End If
        ' in VB.net this array will automatically be initialized with 0 values
        ReDim cHMatrix(dMax - dMin, CInt((alphaMax - alphaMin) * 2))
    End Sub

    'These duplicate math.sin and math.cos, 
    'but buy holding the values in an array I gain about 1.5% in performance
    Public Function myCos(ByVal alpha As Integer) As Double
        ' alpha is in half-degree steps, so adding 720 turns a negative angle one full circle
        ' forward to a non-negative table index.
        If alpha < 0 Then alpha = alpha + 720
        Return cCos(alpha)
    End Function
    Public Function mySin(ByVal alpha As Integer) As Double
        If alpha < 0 Then alpha = alpha + 720
        Return cSin(alpha)
    End Function

End Module

Friend Class HoughLineSorter
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim a As HoughCalculations.HoughLine = CType(x, HoughCalculations.HoughLine)
        Dim b As HoughCalculations.HoughLine = CType(y, HoughCalculations.HoughLine)
        ' Higher counts sort first.
        If a.Count > b.Count Then Return -1
        If a.Count < b.Count Then Return 1
        Return 0
    End Function

End Class
