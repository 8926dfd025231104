''' <summary>
''' Checks that getRect turns two corner points into a rectangle whose Location is the smaller X and
''' Y and whose size is the absolute differences. It does so for all four orders of the points, and
''' a shared coordinate gives zero width or height.
''' </summary>
Public Class GraphicsClsTests

    <Fact>
    Public Sub GetRect_OrdersTheCornersWhicheverWayTheyCome()
        Dim expected As New Rectangle(10, 10, 20, 30)
        Assert.Equal(expected, GraphVB.GraphicsCls.getRect(New Point(10, 10), New Point(30, 40)))
        Assert.Equal(expected, GraphVB.GraphicsCls.getRect(New Point(30, 10), New Point(10, 40)))
        Assert.Equal(expected, GraphVB.GraphicsCls.getRect(New Point(10, 40), New Point(30, 10)))
        Assert.Equal(expected, GraphVB.GraphicsCls.getRect(New Point(30, 40), New Point(10, 10)))
    End Sub

    <Fact>
    Public Sub GetRect_GivesZeroWidthOrHeightWhenThePointsShareThatCoordinate()
        Assert.Equal(New Rectangle(10, 5, 0, 30), GraphVB.GraphicsCls.getRect(New Point(10, 35), New Point(10, 5)))
        Assert.Equal(New Rectangle(5, 10, 30, 0), GraphVB.GraphicsCls.getRect(New Point(35, 10), New Point(5, 10)))
    End Sub

End Class
