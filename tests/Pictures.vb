Imports System.Drawing.Drawing2D
Imports System.Reflection

' The tests share the program's modules and windows, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Draws the puzzles the tests read, and reaches the form's private steps the way its buttons do.
''' </summary>
Friend Module Pictures

    Public Const FontName As String = "DejaVu Sans"

    ''' <summary>
    ''' A 9x9 grid filling the picture, thin lines between cells and thick ones between boxes; each
    ''' row is nine characters, "." for an empty cell.
    ''' </summary>
    Public Function DrawSudoku(ByVal rows() As String, Optional ByVal cell As Integer = 40) As Bitmap
        Dim margin As Integer = 10
        Dim bmp As New Bitmap(cell * 9 + margin * 2, cell * 9 + margin * 2)
        Using g As Graphics = Graphics.FromImage(bmp), font As New Font(FontName, cell * 0.55!, GraphicsUnit.Pixel)
            g.Clear(Color.White)
            For i = 0 To 9
                Dim width As Integer = If(i Mod 3 = 0, 3, 1)
                g.FillRectangle(Brushes.Black, margin + i * cell - width \ 2, margin - 1, width, cell * 9 + 3)
                g.FillRectangle(Brushes.Black, margin - 1, margin + i * cell - width \ 2, cell * 9 + 3, width)
            Next
            For r = 0 To 8
                For c = 0 To 8
                    DrawDigit(g, font, rows(r)(c), New Rectangle(margin + c * cell, margin + r * cell, cell, cell))
                Next
            Next
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' A Futoshiki written as the program writes it: digit rows with "<", ">" or "." between the
    ''' digits, and between them sign rows with "^", "V" or "." under each cell, spaces between.
    ''' Boxed draws a box round each cell with a gap for the signs; otherwise the cells share their
    ''' lines and the signs sit on them.
    ''' </summary>
    Public Function DrawFutoshiki(ByVal lines() As String, ByVal boxed As Boolean) As Bitmap
        Dim n As Integer = (lines(0).Length + 1) \ 2
        Dim cell As Integer = 44
        Dim gap As Integer = If(boxed, 22, 0)
        Dim margin As Integer = 12
        Dim size As Integer = margin * 2 + n * cell + (n - 1) * gap
        Dim bmp As New Bitmap(size, size)
        Using g As Graphics = Graphics.FromImage(bmp), font As New Font(FontName, cell * 0.55!, GraphicsUnit.Pixel), pen As New Pen(Color.Black, 2)
            g.Clear(Color.White)
            g.SmoothingMode = SmoothingMode.AntiAlias
            For r = 0 To n - 1
                For c = 0 To n - 1
                    Dim box As New Rectangle(margin + c * (cell + gap), margin + r * (cell + gap), cell, cell)
                    If boxed Then g.DrawRectangle(pen, box)
                    DrawDigit(g, font, lines(r * 2)(c * 2), box)
                    ' The centre of the sign to the right and of the one below.
                    Dim right As New PointF(box.Right + gap / 2.0!, box.Top + cell / 2.0!)
                    Dim below As New PointF(box.Left + cell / 2.0!, box.Bottom + gap / 2.0!)
                    If c < n - 1 Then DrawSign(g, lines(r * 2)(c * 2 + 1), right)
                    If r < n - 1 Then DrawSign(g, lines(r * 2 + 1)(c * 2), below)
                Next
            Next
            If Not boxed Then
                For i = 0 To n
                    g.DrawLine(pen, margin + i * cell, margin, margin + i * cell, margin + n * cell)
                    g.DrawLine(pen, margin, margin + i * cell, margin + n * cell, margin + i * cell)
                Next
            End If
        End Using
        Return bmp
    End Function

    Private Sub DrawDigit(ByVal g As Graphics, ByVal font As Font, ByVal digit As Char, ByVal box As Rectangle)
        If digit = "."c Then Exit Sub
        Using format As New StringFormat()
            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center
            g.DrawString(digit, font, Brushes.Black, box, format)
        End Using
    End Sub

    ''' <summary>
    ''' Two strokes meeting at the sign's point, 12 pixels across.
    ''' </summary>
    Private Sub DrawSign(ByVal g As Graphics, ByVal sign As Char, ByVal centre As PointF)
        Dim h As Single = 6
        Dim points() As PointF
        Select Case sign
            Case "<"c : points = {New PointF(centre.X + h, centre.Y - h), New PointF(centre.X - h, centre.Y), New PointF(centre.X + h, centre.Y + h)}
            Case ">"c : points = {New PointF(centre.X - h, centre.Y - h), New PointF(centre.X + h, centre.Y), New PointF(centre.X - h, centre.Y + h)}
            Case "^"c : points = {New PointF(centre.X - h, centre.Y + h), New PointF(centre.X, centre.Y - h), New PointF(centre.X + h, centre.Y + h)}
            Case "V"c : points = {New PointF(centre.X - h, centre.Y - h), New PointF(centre.X, centre.Y + h), New PointF(centre.X + h, centre.Y - h)}
            Case Else : Exit Sub
        End Select
        Using pen As New Pen(Color.Black, 2)
            g.DrawLines(pen, points)
        End Using
    End Sub

    ''' <summary>
    ''' Calls one of the form's private steps by name, as the button or dialog that leads to it does.
    ''' </summary>
    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, args)
    End Function

    ''' <summary>
    ''' Shows a new main window on the default options, as at a first start.
    ''' </summary>
    Public Function OpenGrabForm() As GrabForm
        IO.File.Delete(Application.StartupPath & "/ProgramOptions.bin")
        Dim form As New GrabForm()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Shows a picture in the main window the way Load does once a file is chosen.
    ''' </summary>
    Public Sub ShowPicture(ByVal form As GrabForm, ByVal picture As Bitmap)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "grabber-test.png")
        picture.Save(file, Imaging.ImageFormat.Png)
        CallPrivate(form, "processFile", file)
    End Sub

    Public Function Interpret(ByVal form As GrabForm) As String
        form.buttonInterpret.PerformClick()
        Return form.outputText.Text
    End Function

End Module
