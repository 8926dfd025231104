''' <summary>
''' Stores drawable shapes (lines, rectangles, ellipses and text), each defined by two points and a
''' colour and marked serializable so that a list of shapes can be saved and loaded. The base class
''' holds the points and colour. Its shared getRect turns the two points into a rectangle with
''' non-negative width and height, whatever order the points come in. Each subclass overrides Draw
''' and paints onto the given Graphics with a pen or brush that it creates and disposes within that
''' call. The binder limits deserialization to an ArrayList, Point, Color and the four shape
''' classes.
''' </summary>
<Serializable()> Public Class GraphicsCls

    ''' <summary>
    ''' Values count up from 1, so RectType is 2, EllipseType is 3 and TextType is 4.
    ''' </summary>
    Public Enum GrapicsObjType
        LineType = 1
        RectType
        EllipseType
        TextType
    End Enum

    Sub New()

    End Sub

    Protected p1 As Point = New Point(0, 0)
    Protected p2 As Point = New Point(0, 0)
    Protected col As Color = Color.Black

    ''' <summary>
    ''' The base version draws nothing, so only the subclass overrides produce output.
    ''' </summary>
    Public Overridable Sub Draw(ByVal g As System.Drawing.Graphics)
    End Sub

    ''' <summary>
    ''' Each axis is sorted separately before building the rectangle. For example, (10,40) and
    ''' (30,5) give x 10..30 and y 5..40, which is Rectangle(10,5,20,35). Equal coordinates give a
    ''' width or height of zero.
    ''' </summary>
    Public Shared Function getRect(ByVal pt1 As Point, ByVal pt2 As Point) As Rectangle
        Dim x1 As Integer, x2 As Integer
        Dim y1 As Integer, y2 As Integer

        x1 = pt1.X
        x2 = pt2.X
        If x1 > x2 Then swap(x1, x2)

        y1 = pt1.Y
        y2 = pt2.Y
        If y1 > y2 Then swap(y1, y2)

        Return New Rectangle(x1, y1, x2 - x1, y2 - y1)
    End Function

    Public Function getRect() As Rectangle
        Return getRect(p1, p2)
    End Function

    ''' <summary>
    ''' Both arguments are ByRef, so the caller's two variables trade values.
    ''' </summary>
    Public Shared Sub swap(ByRef v1 As Integer, ByRef v2 As Integer)
        Dim temp As Integer

        temp = v1
        v1 = v2
        v2 = temp
    End Sub

    Property pt1() As Point
        Get
            Return p1
        End Get
        Set(ByVal Value As Point)
            p1 = Value
        End Set
    End Property
    Property pt2() As Point
        Get
            Return p2
        End Get
        Set(ByVal Value As Point)
            p2 = Value
        End Set
    End Property

    Property lineColor() As Color
        Get
            Return col
        End Get
        Set(ByVal Value As Color)
            col = Value
        End Set
    End Property
End Class

<Serializable()> Public Class LineCls
    Inherits GraphicsCls

    ''' <summary>
    ''' The points are stored exactly as given and are not ordered. Subclasses that need ordering
    ''' call getRect when they draw.
    ''' </summary>
    Sub New(ByVal c As Color, ByVal pt1 As Point, ByVal pt2 As Point)
        p1 = pt1
        p2 = pt2
        col = c
    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        Dim pen As Drawing.Pen

        pen = New System.Drawing.Pen(col, 1)
        ' A line uses the raw points, because the drawing direction does not change the result.
        g.DrawLine(pen, p1, p2)
        pen.Dispose()
    End Sub

End Class

<Serializable()> Public Class RectCls
    Inherits GraphicsCls

    Sub New(ByVal c As Color, ByVal pt1 As Point, ByVal pt2 As Point)
        p1 = pt1
        p2 = pt2
        col = c
    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        Dim pen As Drawing.Pen

        pen = New System.Drawing.Pen(col, 1)
        ' The normalised rectangle lets the two points be passed in any corner order.
        g.DrawRectangle(pen, getRect())
        pen.Dispose()
    End Sub

End Class

<Serializable()> Public Class EllipseCls
    Inherits GraphicsCls


    Sub New(ByVal c As Color, ByVal pt1 As Point, ByVal pt2 As Point)
        p1 = pt1
        p2 = pt2
        col = c
    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        Dim pen As Drawing.Pen

        pen = New System.Drawing.Pen(col, 1)
        g.DrawEllipse(pen, getRect())
        pen.Dispose()
    End Sub

End Class

<Serializable()> Public Class TextCls
    Inherits GraphicsCls

    Protected txt As String
    Sub New(ByVal c As Color, ByVal pt1 As Point, ByVal pt2 As Point, ByVal s As String)
        p1 = pt1
        p2 = pt2
        col = c
        txt = s
    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)

        Dim brush As Drawing.Brush
        Dim font As Drawing.Font
        Dim fontSize As Single
        Dim x As Single, y As Single

        ' The height between the points sets the font size, at least 1 when the points share Y.
        fontSize = Math.Abs(p1.Y - p2.Y)
        If fontSize < 1.0 Then fontSize = 1

        ' The single-precision size is taken in points, so the gap between the two Y values sets
        ' the height of the text.
        font = New Drawing.Font(FontFamily.GenericMonospace, fontSize)
        brush = New SolidBrush(col)
        ' The top-left corner is held at 1 or more on each axis, so a rectangle at (-5,20) draws
        ' its text at (1,20).
        y = getRect().Y
        If y < 1.0 Then y = 1
        x = getRect().X
        If x < 1.0 Then x = 1
        g.DrawString(txt, font, brush, x, y)
        font.Dispose() : brush.Dispose()
    End Sub

    Property Text() As String
        Get
            Return txt
        End Get
        Set(ByVal Value As String)
            txt = Value
        End Set
    End Property
End Class

''' <summary>
''' Lets a picture file bring back only the list of shapes, the shapes and their points and colours.
''' </summary>
Public Class GraphicsBinder
    Inherits System.Runtime.Serialization.SerializationBinder

    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        Dim t As Type

        ' Only the full type name is compared, and assemblyName is ignored. Any name not in this
        ' list falls through to the exception.
        For Each t In New Type() {GetType(ArrayList), GetType(Point), GetType(Color), GetType(LineCls), GetType(RectCls), GetType(EllipseCls), GetType(TextCls)}
            If t.FullName = typeName Then Return t
        Next
        Throw New System.Runtime.Serialization.SerializationException(typeName)
    End Function
End Class
