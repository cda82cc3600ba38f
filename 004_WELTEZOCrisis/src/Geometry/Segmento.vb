Namespace Crisis.Geometry

    ''' <summary>Straight segment between two points; Vertice(1) and Vertice(2) are its ends.</summary>
    Public Class Segmento

        Private ReadOnly mvarVertices() As PointType

        Public Sub New(ByVal p1 As PointType, ByVal p2 As PointType)
            mvarVertices = New PointType() {Nothing, p1, p2}
        End Sub

        Public ReadOnly Property Vertice(ByVal i As Integer) As PointType
            Get
                Return mvarVertices(i)
            End Get
        End Property

        ''' <summary>
        ''' Planar distance from Sitio to the segment. Cercano gets the x and y of the nearest point
        ''' of the segment: the foot of the perpendicular, or the nearer end.
        ''' </summary>
        Public Function MinDistToSite(ByVal Sitio As PointType, ByRef Cercano As PointType) As Double
            Dim a As PointType = mvarVertices(1)
            Dim b As PointType = mvarVertices(2)
            Dim dx As Double = b.x - a.x
            Dim dy As Double = b.y - a.y
            Dim Largo2 As Double = dx * dx + dy * dy
            Dim t As Double = 0
            If Largo2 > 0 Then t = Math.Max(0, Math.Min(1, ((Sitio.x - a.x) * dx + (Sitio.y - a.y) * dy) / Largo2))
            If Cercano Is Nothing Then Cercano = New PointType
            Cercano.x = a.x + t * dx
            Cercano.y = a.y + t * dy
            Return (Cercano - Sitio).DistanceXY
        End Function

    End Class

End Namespace
