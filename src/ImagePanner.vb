Option Strict Off
Option Infer On

Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class ImagePanner
    Inherits System.Windows.Forms.UserControl

#Region "Private/Public Constants"

    Public Event SetScrollPositions()
    Public Event DoubleClicked()

    'Private Variables
    Private m_selectPenSize As Integer
    Private m_selectDashStyle As DashStyle
    Private m_selectPenColor As Drawing.Color

    Private m_cellPenSize As Integer
    Private m_cellDashStyle As DashStyle
    Private m_cellPenColor As Drawing.Color

    Private m_futoPenSize As Integer
    Private m_futoDashStyle As DashStyle
    Private m_futoPenColor As Drawing.Color

    Private m_autoscrollX As Integer
    Private m_autoscrollY As Integer

    Private m_ScrollMouseButton As MouseButtons
    ' Mouse button used to scroll using pan tool
    Private m_SelectMouseButton As MouseButtons
    ' Mouse button used to select a region of the bitmap

    Private m_OriginalImage As Bitmap
    ' See the InitialImage property below
    Private m_StartPoint As Point
    ' Holds the start point when clipping.
    Private m_Origin As Point
    ' Holds the upper-left of the visible portion
    Private m_Offset As Point
    ' Holds the m_offset of the image. The image is centered
    Private m_MousePos As Point
    ' Holds the location of the mouse
    Private g As Graphics
    ' The graphics class we're drawing into
    Private SrcRect As Rectangle
    Private DestRect As Rectangle
    ' Used to calculate portions of the image to draw
    Private m_DrawWidth As Integer
    Private m_DrawHeight As Integer
    ' Maximum width and height of image to draw
    Private m_centerpoint As Point

    Private m_panned As Boolean
    'true if image has been panned since last set. ie user has dragged/scrolled image - this is needed to scroll images for rotation.

    Private m_selectStart As Point
    Private m_selectwidth As Integer
    Private m_selectheight As Integer
    Private m_selectRectangle As Rectangle

    Private m_cellRectangles As List(Of Rectangle)
    Private m_showCells As Boolean

    Private m_futoRectangles As List(Of Rectangle)
    Private m_showFutoshiki As Boolean

    Private m_allowselect As Boolean

#End Region

#Region "Properties"

    Public Sub New()
        InitializeComponent()
        m_cellRectangles = New List(Of Rectangle)
        m_futoRectangles = New List(Of Rectangle)
        m_selectPenSize = 1
        m_selectDashStyle = DashStyle.Dash
        m_selectPenColor = Color.Red
        m_cellPenSize = 1
        m_cellDashStyle = DashStyle.Solid
        m_cellPenColor = Color.Blue
        m_futoPenSize = 1
        m_futoDashStyle = DashStyle.Dot
        m_futoPenColor = Color.Green
        m_SelectMouseButton = MouseButtons.Left
        m_ScrollMouseButton = MouseButtons.Right
    End Sub

    'Below is a property to replace the BackgroundImage as
    'this will be used for initialimage, rather than
    'backgroundimage. It also allows a neat way to 
    'access InitialImage created by a third-party control

    ''' <summary>
    ''' Setting a picture drops the old selection, shows the picture from its top-left corner and
    ''' repaints.
    ''' </summary>
    Public Property Image() As Image
        Get
            Return m_OriginalImage
        End Get
        Set(ByVal Value As Image)
            m_OriginalImage = Value
            m_selectRectangle = Rectangle.Empty
            m_Origin = New Point(0, 0)
            m_panned = False
            setDrawingSize()
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Setting only stores the reference; nothing is repainted or resized until the next paint or
    ''' size change.
    ''' </summary>
    Public Property initialimage() As Image
        Get
            Return m_OriginalImage
        End Get
        Set(ByVal Value As Image)
            m_OriginalImage = Value
        End Set
    End Property

    ' Below is the BackgroundImage property. This is what
    ' This property allows our bitmap to appear as a 
    ' background image on the control

    Public Property BackgroundImage() As Image
        Get
            Return Nothing ' Instead of returning anything, we just return nothing (end don't allow
            ' the user to assign directly to it.
        End Get
        Set(ByVal Value As Image)
            ' This hides the inherited property rather than overriding it, so the base control
            ' never receives the image; code holding the control as a Control still reaches the
            ' base property.
            m_OriginalImage = Value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' When the control needs to be drawn, the 
        ' OnPaint event is triggered, which we override below.
        ' We pass e.Graphics to DrawImage, which draws the
        ' picture into the on screen device context.

        e.Graphics.Clear(BackColor)
        DrawImage(e.Graphics)

        ' Base OnPaint runs after drawing, so Paint event handlers draw on top of the image.
        MyBase.OnPaint(e)
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        ' This event is overriden since if the
        ' control size has changed, then we need to redraw
        ' so that more or less of the picture is shown

        setDrawingSize()

        MyBase.OnSizeChanged(e) ' Call parent (very important!)
    End Sub

    ''' <summary>
    ''' No repaint is requested; the rectangles change on screen only after the next Invalidate.
    ''' </summary>
    Public Sub clearCells()
        m_cellRectangles.Clear()

    End Sub

    ''' <summary>
    ''' Duplicates are kept.
    ''' </summary>
    Public Sub addCell(ByVal rect As Rectangle)
        m_cellRectangles.Add(rect)
    End Sub

    Public Sub addFutoShiki(ByVal rect As Rectangle)
        m_futoRectangles.Add(rect)
    End Sub

    Public Sub clearFutoShiki()
        m_futoRectangles.Clear()

    End Sub

    ''' <summary>
    ''' Stored as given with no clamping, then repainted.
    ''' </summary>
    Public Property Origin() As Point
        Get
            Return m_Origin
        End Get
        Set(ByVal Value As Point)
            '
            ' You can only Set the Origin when using
            ' the pan tool
            '
            ' Changing the origin represents scrolling
            ' the picture around the screen
            '
            m_Origin = Value

            Me.Invalidate()
        End Set
    End Property

    Public ReadOnly Property Panned() As Boolean
        Get
            Return m_panned
        End Get
    End Property

    Public ReadOnly Property MousePos() As Point
        '
        ' Returns mouse location within image.
        '
        Get
            Return m_MousePos
        End Get
    End Property

    ''' <summary>
    ''' Rectangle is a structure, so callers get a copy; changing it does not move the selection.
    ''' </summary>
    Public Property SelectRectangle() As Rectangle
        Get
            Return m_selectRectangle
        End Get
        Set(ByVal value As Rectangle)
            m_selectRectangle = value
            Me.Invalidate()
        End Set
    End Property

    Public Property allowSelect() As Boolean
        Get
            Return m_allowselect
        End Get
        Set(ByVal value As Boolean)
            m_allowselect = value
        End Set
    End Property

    ''' <summary>
    ''' Typed Object, so the setter converts at run time; a value that cannot become Boolean throws
    ''' InvalidCastException.
    ''' </summary>
    Public Property showCells() As Object
        Get
            Return m_showCells
        End Get
        Set(ByVal value As Object)
            m_showCells = value
        End Set
    End Property

    Public Property showFutoShiki() As Object
        Get
            Return m_showFutoshiki
        End Get
        Set(ByVal value As Object)
            m_showFutoshiki = value
        End Set
    End Property


#End Region

#Region "Functions to calculate screen positions"

    Private Sub setMousePos(ByRef x As Integer, ByRef y As Integer)
        '
        ' Pass the location of the mouse to this function
        '
        ' It will set the Mouse Position property
        '
        m_MousePos = getAbsPos(x, y)
    End Sub

    ''' <summary>
    ''' Screen to image coordinates: origin (100, 50), offset (20, 0) and mouse (30, 30) give (110,
    ''' 80).
    ''' </summary>
    Private Function getAbsPos(ByRef x As Integer, ByRef y As Integer) As Point
        ' Returns the absolute position of a point in the actual image
        ' while x and y are the relative positions. Always pass the
        ' relative screen positions from the CURRENT EVENT to this function.
        '
        Return (New Point(m_Origin.X + x - m_Offset.X, m_Origin.Y + y - m_Offset.Y))

    End Function

    ''' <summary>
    ''' Inverse of getAbsPos, then clamped to DestRect, so points outside the drawn area snap to its
    ''' edge; Right and Bottom lie one past the last pixel and can be returned.
    ''' </summary>
    Private Function getRelPos(ByRef x As Integer, ByRef y As Integer) As Point
        '
        ' Returns the Relative position of a point in relation to the
        ' picture box. Pass (for example) MousePos.X and MousePos.Y
        ' to calculate where the mouse is (or anything else) related
        ' to the Picture
        '
        Dim RelativeX As Integer = x - m_Origin.X + m_Offset.X
        Dim RelativeY As Integer = y - m_Origin.Y + m_Offset.Y

        If RelativeX < DestRect.Left Then RelativeX = DestRect.Left

        If RelativeX > DestRect.Right Then RelativeX = DestRect.Right

        If RelativeY < DestRect.Top Then RelativeY = DestRect.Top

        If RelativeY > DestRect.Bottom Then RelativeY = DestRect.Bottom

        Return (New Point(RelativeX, RelativeY))

    End Function

    ''' <summary>
    ''' x and y are offsets from the selection's top-left corner in image coordinates.
    ''' </summary>
    Private Function getRelSelectPos(ByRef x As Integer, ByRef y As Integer) As Point
        '
        ' Returns the Relative position of a point on the picture box to the
        ' picture.
        '
        Return getRelPos(x + m_selectRectangle.Left, y + m_selectRectangle.Top)

    End Function

#End Region

#Region "Mouse event handlers"
    Private Sub ImagePanner_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        RaiseEvent DoubleClicked()
    End Sub

    ''' <summary>
    ''' With no image this returns early and leaves the cursor as it is.
    ''' </summary>
    Private Sub ImagePanner_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        '
        ' Used to determine the end of clipping. Detects
        ' when the user moves the mouse up
        '
        If m_OriginalImage Is Nothing Then Exit Sub
        ' Nothing on a Point gives (0, 0).
        EndPoint = Nothing
        Me.Cursor = Cursors.Default ' Restore cursor

    End Sub

    Private EndPoint As Point

    ''' <summary>
    ''' The select button starts a selection at the picture point under the mouse; the scroll
    ''' button starts a pan. The old selection stays until the mouse moves, so that a
    ''' double-click crops it.
    ''' </summary>
    Private Sub ImagePanner_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If m_OriginalImage Is Nothing Then Exit Sub
        setMousePos(e.X, e.Y)
        EndPoint = e.Location
        If e.Button = m_SelectMouseButton AndAlso m_allowselect Then
            m_selectStart = m_MousePos
            CheckSelectBounds(m_selectStart)
            Me.Cursor = Cursors.Cross
        ElseIf e.Button = m_ScrollMouseButton Then
            m_StartPoint = e.Location
            Me.Cursor = Cursors.SizeAll
        End If
    End Sub

    ''' <summary>
    ''' Carries on the drag that MouseDown started, until MouseUp clears EndPoint.
    ''' </summary>
    Private Sub ImagePanner_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        setMousePos(e.X, e.Y)
        If m_OriginalImage Is Nothing OrElse EndPoint = Nothing Then Exit Sub
        EndPoint = e.Location
        If e.Button = m_SelectMouseButton AndAlso m_allowselect Then
            Dim selectEnd As Point = m_MousePos
            CheckSelectBounds(selectEnd)
            m_selectwidth = Math.Abs(selectEnd.X - m_selectStart.X)
            m_selectheight = Math.Abs(selectEnd.Y - m_selectStart.Y)
            m_selectRectangle = New Rectangle(Math.Min(selectEnd.X, m_selectStart.X), Math.Min(selectEnd.Y, m_selectStart.Y), m_selectwidth, m_selectheight)
            Me.Invalidate()
        ElseIf e.Button = m_ScrollMouseButton Then
            ' The picture follows the mouse, so the origin moves the other way.
            Dim newOrigin As New Point(m_Origin.X + m_StartPoint.X - e.X, m_Origin.Y + m_StartPoint.Y - e.Y)
            m_StartPoint = e.Location
            CheckBounds(newOrigin)
            If newOrigin <> m_Origin Then
                m_panned = True
                Origin = newOrigin
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps a selection corner on the picture: X within 0..width, Y within 0..height.
    ''' </summary>
    Private Sub CheckSelectBounds(ByRef aPoint As Point)
        aPoint.X = Math.Max(0, Math.Min(aPoint.X, m_OriginalImage.Width))
        aPoint.Y = Math.Max(0, Math.Min(aPoint.Y, m_OriginalImage.Height))
    End Sub
#End Region

#Region "Drawing"

    ''' <summary>
    ''' A picture smaller than the panel is centred; a larger one shows the part from Origin that
    ''' fits the panel.
    ''' </summary>
    Private Sub setDrawingSize()
        If m_OriginalImage Is Nothing Then Exit Sub
        m_DrawWidth = Math.Min(m_OriginalImage.Width, Me.ClientSize.Width)
        m_DrawHeight = Math.Min(m_OriginalImage.Height, Me.ClientSize.Height)
        m_Offset = New Point((Me.ClientSize.Width - m_DrawWidth) \ 2, (Me.ClientSize.Height - m_DrawHeight) \ 2)
        CheckBounds(m_Origin)
        DestRect = New Rectangle(m_Offset.X, m_Offset.Y, m_DrawWidth, m_DrawHeight)
    End Sub

    Private Sub DrawImage(ByRef g As Graphics)
        If m_OriginalImage Is Nothing Then Exit Sub
        setDrawingSize()
        SrcRect = New Rectangle(m_Origin.X, m_Origin.Y, m_DrawWidth, m_DrawHeight)
        g.DrawImage(m_OriginalImage, DestRect, SrcRect, GraphicsUnit.Pixel)
        If m_showCells Then
            For Each rect As Rectangle In m_cellRectangles
                drawPictureRectangle(g, rect, m_cellPenColor, m_cellPenSize, m_cellDashStyle)
            Next
        End If
        If m_showFutoshiki Then
            For Each rect As Rectangle In m_futoRectangles
                drawPictureRectangle(g, rect, m_futoPenColor, m_futoPenSize, m_futoDashStyle)
            Next
        End If
        If m_selectRectangle.Width > 0 AndAlso m_selectRectangle.Height > 0 Then
            Dim topLeft As Point = getRelSelectPos(0, 0)
            Dim bottomRight As Point = getRelSelectPos(m_selectRectangle.Width, m_selectRectangle.Height)
            drawScreenRectangle(g, topLeft, bottomRight, m_selectPenColor, m_selectPenSize, m_selectDashStyle)
        End If
    End Sub

    ''' <summary>
    ''' rect is in picture coordinates; a part outside the visible window is drawn on its edge.
    ''' </summary>
    Private Sub drawPictureRectangle(ByVal g As Graphics, ByVal rect As Rectangle, ByVal penColor As Color, ByVal penSize As Integer, ByVal dashStyle As DashStyle)
        drawScreenRectangle(g, getRelPos(rect.Left, rect.Top), getRelPos(rect.Right, rect.Bottom), penColor, penSize, dashStyle)
    End Sub

    Private Sub drawScreenRectangle(ByVal g As Graphics, ByVal topLeft As Point, ByVal bottomRight As Point, ByVal penColor As Color, ByVal penSize As Integer, ByVal dashStyle As DashStyle)
        Using p As New Pen(penColor, penSize)
            p.DashStyle = dashStyle
            g.DrawRectangle(p, topLeft.X, topLeft.Y, bottomRight.X - topLeft.X, bottomRight.Y - topLeft.Y)
        End Using
    End Sub
#End Region

    ''' <summary>
    ''' Clamps the point in place so the visible window stays inside the image: X within 0..image
    ''' width minus client width, likewise Y. With no image the point is left unchanged.
    ''' </summary>
    Private Sub CheckBounds(ByRef aPoint As Point)
        ' Checks the bounds of the aPoint argument, so
        ' that it is kept inside the scrollable area
        '
        If m_OriginalImage Is Nothing Then Exit Sub

        If aPoint.X < 0 Then aPoint.X = 0
        If aPoint.Y < 0 Then aPoint.Y = 0

        If aPoint.X > m_OriginalImage.Width - Me.ClientSize.Width Then
            aPoint.X = m_OriginalImage.Width - Me.ClientSize.Width
        End If

        If aPoint.Y > m_OriginalImage.Height - Me.ClientSize.Height Then
            aPoint.Y = m_OriginalImage.Height - Me.ClientSize.Height
        End If

        ' Repeated because an image smaller than the client area makes the upper limit negative; a
        ' 300-wide image in a 400-wide client gives -100, brought back to 0.
        If aPoint.X < 0 Then aPoint.X = 0
        If aPoint.Y < 0 Then aPoint.Y = 0

    End Sub

End Class
