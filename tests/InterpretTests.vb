''' <summary>
''' Interpret and Analyse on drawn puzzles, through the main window.
''' </summary>
Public Class InterpretTests
    Implements IDisposable

    Private ReadOnly form As GrabForm = OpenGrabForm()

    ''' <summary>
    ''' The puzzle in the program's output form is nine rows of nine characters, with "." for an
    ''' empty cell; the other test classes draw it and compare against it as well.
    ''' </summary>
    Public Shared ReadOnly Puzzle() As String = {
        "53..7....", "6..195...", ".98....6.", "8...6...3", "4..8.3..1", "7...2...6", ".6....28.", "...419..5", "....8..79"}

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
    End Sub

    <Fact>
    Public Sub InterpretWritesEachRowOfA9x9Grid()
        ShowPicture(form, DrawSudoku(Puzzle))
        Assert.Equal(String.Join(vbCrLf, Puzzle), Interpret(form))
    End Sub

    <Fact>
    Public Sub InterpretReadsAGridTallerThanItIsWide()
        ' Stretching the 380 by 380 drawing to 490 by 640 makes every cell taller than it is wide.
        ShowPicture(form, New Bitmap(DrawSudoku(Puzzle), 490, 640))
        Assert.Equal(String.Join(vbCrLf, Puzzle), Interpret(form))
    End Sub

    <Fact>
    Public Sub InterpretKeepsTheTopLineOfATightGridCrossedByOneDiagonal()
        Dim picture As Bitmap = DrawSudoku(Puzzle)
        Using g As Graphics = Graphics.FromImage(picture), pen As New Pen(Color.Black, 2)
            ' The line from (10, 10) to (370, 370) runs along the grid's diagonal, through each
            ' cell (r, r).
            g.DrawLine(pen, 10, 10, 370, 370)
        End Using
        ' The outer grid lines are drawn from 9 to 11, so cropping at 9 puts them on the picture's
        ' very edge.
        ShowPicture(form, picture.Clone(New Rectangle(9, 9, 364, 364), picture.PixelFormat))
        Dim rows() As String = Interpret(form).Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal(9, rows.Length)
        ' The cells on the diagonal are left out.
        For r = 0 To 8
            Assert.Equal(Puzzle(r).Remove(r, 1), rows(r).Remove(r, 1))
        Next
    End Sub

    <Fact>
    Public Sub InterpretReadsBoxedFutoshikiSigns()
        ' Digit rows alternate with sign rows, so five lines make a 3 by 3 puzzle: (5 + 1) \ 2 =
        ' 3.
        Dim lines() As String = {"1<2.3", "V . ^", "3.1>2", ". . .", "2.3.1"}
        ' Index 1 goes with the boxed drawing here, and index 2 goes with signs drawn on shared
        ' cell lines in the next test.
        form.futoshikiCheck.SelectedIndex = 1
        ShowPicture(form, DrawFutoshiki(lines, True))
        Assert.Equal(String.Join(vbCrLf, lines), Interpret(form))
    End Sub

    <Fact>
    Public Sub InterpretReadsCellBoundaryFutoshikiSigns()
        Dim lines() As String = {"4>1.2<3", ". ^ . V", "1.3.4>2", "V . . .", "2<4>3.1", ". V ^ .", "3.2.1.4"}
        form.futoshikiCheck.SelectedIndex = 2
        ShowPicture(form, DrawFutoshiki(lines, False))
        Assert.Equal(String.Join(vbCrLf, lines), Interpret(form))
    End Sub
End Class
