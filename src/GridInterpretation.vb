Imports System.Drawing
Public Module GridInterpretation

    'Description: Gets the coordinates for the grid from the image
    Public Sub findGrid(ByRef image As Bitmap, ByRef CL() As Integer, ByRef CR() As Integer, ByRef CT() As Integer, ByRef CB() As Integer, ByRef maxRow As Integer, ByRef maxCol As Integer)
        Dim allXs As New List(Of Integer)
        Dim allYs As New List(Of Integer)
        Dim i As Integer

        'First get the coordinates from the picture
        FindGridOutlines(allXs, allYs)

        ' The output arrays are 1-based and index 0 is left unused. In Futoshiki mode each cell
        ' has its own pair of edge lines with a gap between cells, so lines are taken two at a
        ' time: 20 sorted Y lines give 10 rows.
        If useFutoshikiCheck = 1 Then
            maxRow = allYs.Count \ 2
            maxCol = allXs.Count \ 2

            ReDim CR(maxCol)
            ReDim CL(maxCol)
            ReDim CB(maxRow)
            ReDim CT(maxRow)

            For i = 0 To allYs.Count - 2 Step 2
                CT(i \ 2 + 1) = allYs.Item(i)
                ' Bottom and right edges sit 2 pixels inside the closing line, so the cell stops
                ' short of that line's pixels.
                CB((i \ 2) + 1) = allYs.Item(i + 1) - 2
            Next
            For i = 0 To allXs.Count - 2 Step 2
                CL((i \ 2) + 1) = allXs.Item(i)
                CR((i \ 2) + 1) = allXs.Item(i + 1) - 2
            Next
        Else
            ' Otherwise neighbouring cells share lines, so N lines give N-1 cells. Lines at 10, 50
            ' and 90 give row 1 from 10 to 48 and row 2 from 50 to 88.
            maxRow = allYs.Count - 1
            maxCol = allXs.Count - 1

            ReDim CR(maxCol)
            ReDim CL(maxCol)
            ReDim CB(maxRow)
            ReDim CT(maxRow)

            For i = 0 To allYs.Count - 2
                CT(i + 1) = allYs.Item(i)
                CB(i + 1) = allYs.Item(i + 1) - 2
            Next
            For i = 0 To allXs.Count - 2
                CL(i + 1) = allXs.Item(i)
                CR(i + 1) = allXs.Item(i + 1) - 2
            Next
        End If
    End Sub

    ''' <summary>
    ''' True when a row starts more than half the cell tolerance below the bottom of the row above,
    ''' or a column starts that far right of the previous column's right edge. With a tolerance of
    ''' 10 the gap must be at least 6 pixels. The arrays must hold indexes 1 to maxRow and 1 to
    ''' maxCol.
    ''' </summary>
    Public Function anyGaps(ByVal CT() As Integer, ByVal CB() As Integer, ByVal CR() As Integer, ByVal CL() As Integer, maxRow As Integer, maxCol As Integer) As Boolean
        For row = 2 To maxRow
            For col = 1 To maxCol
                If CT(row) > CB(row - 1) + useCellTolerance \ 2 Then
                    Return True
                End If
            Next
        Next
        For col = 2 To maxCol
            For row = 1 To maxRow
                If CL(col) > CR(col - 1) + useCellTolerance \ 2 Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Reads the sign between two vertically adjacent cells. Rows more than half black are skipped
    ''' as grid lines. In each remaining row, the first pixel darker than the row's leftmost pixel
    ''' is found. The first such row sets x0 and every later one overwrites x1, so x1 ends as the
    ''' bottom-most hit.
    ''' </summary>
    Public Function FindGTLTVertical(ByRef image As Bitmap) As String
        Dim firstLuminance As Double
        Dim count As Integer
        Dim x0 As Integer = 99
        Dim x1 As Integer = 99
        'for each row, calculate the histogram
        Dim rowDone(image.Height - 1) As Boolean
        For y = 0 To image.Height - 1
            count = 0
            For x = 1 To image.Width - 1
                If IsBlack(image, x, y) Then
                    count = count + 1
                End If
            Next

            If count > (image.Width / 2) Then
                rowDone(y) = True
            End If
        Next
        For y = 0 To image.Height - 1
            If rowDone(y) = False Then

                firstLuminance = getLuminance(image, 0, y)
                'look for the first pixel that is less luminant
                For x = 1 To image.Width - 1
                    If getLuminance(image, x, y) < firstLuminance Then
                        If x0 = 99 Then
                            x0 = x
                            Exit For
                        Else
                            x1 = x
                            Exit For
                        End If

                    End If
                Next
            End If
        Next

        ' Empty when fewer than two rows hit a dark pixel or both hit at the same column.
        If (x0 = 99 Or x1 = 99 Or x0 = x1) Then
            Return ""
        End If

        ' If the top stroke starts further left than the bottom one, the arms spread at the top
        ' and meet at the bottom, which is a "V".
        If x0 < x1 Then
            Return "V"
        ElseIf x0 > x1 Then
            Return "^"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Same scan turned by 90 degrees. Columns more than half black are skipped, and y0 and y1 are
    ''' the first dark rows of the left-most and right-most remaining columns that contain one.
    ''' </summary>
    Public Function FindGTLTHorizontal(ByRef image As Bitmap) As String
        Dim firstLuminance As Double
        Dim count As Integer
        Dim y0 As Integer = 99
        Dim y1 As Integer = 99
        'for each column, calculate the histogram
        Dim colDone(image.Width - 1) As Boolean
        For x = 0 To image.Width - 1
            count = 0
            For y = 1 To image.Height - 1
                If IsBlack(image, x, y) Then
                    count = count + 1
                End If
            Next

            If count > (image.Height / 2) Then
                colDone(x) = True
            End If
        Next
        For x = 0 To image.Width - 1
            If colDone(x) = False Then
                firstLuminance = getLuminance(image, x, 0)
                'look for the first pixel that is less luminant
                For y = 1 To image.Height - 1
                    If getLuminance(image, x, y) < firstLuminance Then
                        If y0 = 99 Then
                            y0 = y
                            Exit For
                        Else
                            y1 = y
                            Exit For
                        End If
                    End If
                Next
            End If
        Next

        If (y0 = 99 Or y1 = 99 Or y0 = y1) Then
            Return ""
        End If

        ' A stroke that starts higher on the left than on the right is the open side of ">".
        If y0 < y1 Then
            Return ">"
        ElseIf y0 > y1 Then
            Return "<"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Fills both lists with sorted line positions in pixels. Y comes from near-horizontal lines
    ''' (-5 to 5 degrees) and X from near-vertical ones (85 to 95). A line needs more than
    ''' usegridPercent percent of the image width or height in votes.
    ''' </summary>
    Public Sub FindGridOutlines(ByRef allXs As List(Of Integer), ByRef allYs As List(Of Integer))
        Dim line As HoughCalculations.HoughLine
        Dim i As Integer

        allXs.Clear()
        allYs.Clear()

        'Find the horizontal lines
        HoughCalculations.CalcHough(OrientationType.Horizontal, -5, 5, False, 0, Math.Max(monoBitmap.Width, monoBitmap.Height))
        Dim theseLines = HoughCalculations.GetAllLines(CInt(usegridPercent * monoBitmap.Width / 100))

        'put the Ds in allYs
        For Each line In theseLines
            allYs.Add(CInt(line.d))
        Next
        allYs.Sort()
        'If two lines are closer than the cell tolerance, then merge them
        i = 1
        ' Each value is compared with its surviving neighbour, so a chain collapses even if it
        ' spans more than the tolerance: 10, 14 and 18 with tolerance 5 leave only 14. The later
        ' value of a close pair is kept, except at the end of the list, where the earlier one is
        ' kept.
        Do While i < allYs.Count
            If allYs(i) - allYs(i - 1) < useCellTolerance Then
                If i = allYs.Count - 1 Then
                    allYs.RemoveAt(i)
                Else
                    allYs.RemoveAt(i - 1)
                End If
            Else
                i = i + 1
            End If
        Loop

        'Find the vertical lines
        HoughCalculations.CalcHough(OrientationType.Vertical, 85, 95, False, 0, Math.Max(monoBitmap.Width, monoBitmap.Height))
        theseLines = HoughCalculations.GetAllLines(CInt(usegridPercent * monoBitmap.Height / 100))
        'put the Ds in allXs
        For Each line In theseLines
            allXs.Add(CInt(line.d))
        Next
        allXs.Sort()
        'If two lines are closer than the cell tolerance, then merge them
        i = 1
        ' Same merge as for allYs.
        Do While i < allXs.Count
            If allXs(i) - allXs(i - 1) < useCellTolerance Then
                If i = allXs.Count - 1 Then
                    allXs.RemoveAt(i)
                Else
                    allXs.RemoveAt(i - 1)
                End If
            Else
                i = i + 1
            End If
        Loop
    End Sub

End Module
