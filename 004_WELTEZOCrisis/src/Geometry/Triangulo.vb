Namespace Crisis.Geometry

    ''' <summary>One triangle of a polygon triangulation.</summary>
    Public Class Triangulo

        ''' <summary>
        ''' The triangle's three corners, in the order the constructor receives them.
        ''' </summary>
        Private ReadOnly mvarVertices() As PointType

        Public Sub New(ByVal a As PointType, ByVal b As PointType, ByVal c As PointType)
            ' Corners sit at indices 0 to 2, unlike Segmento, which leaves index 0 empty.
            mvarVertices = New PointType() {a, b, c}
        End Sub

    End Class

End Namespace
