Namespace Crisis.Geometry

    ''' <summary>
    ''' A point in projected metres (UTM) or in geographic degrees (x = longitude, y = latitude),
    ''' as the caller uses it. z is an elevation or any value carried with the point.
    ''' </summary>
    Public Class PointType

        Public x As Double
        Public y As Double
        Public z As Double

        ''' <summary>Mean earth radius in km, used by DistanceKm.</summary>
        Private Const RadioTierraKm As Double = 6371.0

        Public Sub New()
        End Sub

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            Me.x = x
            Me.y = y
            Me.z = z
        End Sub

        Public Sub New(ByVal p As PointType)
            Me.New(p.x, p.y, p.z)
        End Sub

        Public Shared Operator -(ByVal a As PointType, ByVal b As PointType) As PointType
            Return New PointType(a.x - b.x, a.y - b.y, a.z - b.z)
        End Operator

        ''' <summary>Planar length sqrt(x² + y²) of the point taken as a vector.</summary>
        Public ReadOnly Property DistanceXY() As Double
            Get
                Return Math.Sqrt(x * x + y * y)
            End Get
        End Property

        ''' <summary>Euclidean norm sqrt(x² + y² + z²) of the point taken as a vector.</summary>
        Public ReadOnly Property Magnitud() As Double
            Get
                Return Math.Sqrt(x * x + y * y + z * z)
            End Get
        End Property

        ''' <summary>
        ''' Great-circle (haversine) distance in km between two geographic points in degrees. One
        ''' degree of latitude gives about 111.2 km.
        ''' </summary>
        Public Shared Function DistanceKm(ByVal a As PointType, ByVal b As PointType) As Double
            Dim Rad As Double = Math.PI / 180
            Dim SenoLat As Double = Math.Sin((b.y - a.y) * Rad / 2)
            Dim SenoLon As Double = Math.Sin((b.x - a.x) * Rad / 2)
            Dim h As Double = SenoLat * SenoLat + Math.Cos(a.y * Rad) * Math.Cos(b.y * Rad) * SenoLon * SenoLon
            Return 2 * RadioTierraKm * Math.Asin(Math.Min(1, Math.Sqrt(h)))
        End Function

    End Class

End Namespace
