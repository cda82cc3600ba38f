Namespace WELTEZO.FileTypes

    ''' <summary>
    ''' Header of a regular grid of Nx × Ny nodes, Surfer style (node registered): node (i, j),
    ''' 1-based, lies at x = Xlo + (i - 1)·Dx, y = Ylo + (j - 1)·Dy, so the first and last nodes
    ''' lie on the edges of the extent. Zlo and Zhi are the value range.
    ''' </summary>
    Public Class GridHeader

        Protected mvarNx, mvarNy As Integer
        Protected mvarXlo, mvarXhi, mvarYlo, mvarYhi, mvarZlo, mvarZhi As Double

        Public Sub New()
        End Sub

        Public Sub New(ByVal nx As Integer, ByVal ny As Integer, ByVal xlo As Double, ByVal xhi As Double, ByVal ylo As Double, ByVal yhi As Double, ByVal zlo As Double, ByVal zhi As Double)
            mvarNx = nx : mvarNy = ny
            mvarXlo = xlo : mvarXhi = xhi
            mvarYlo = ylo : mvarYhi = yhi
            mvarZlo = zlo : mvarZhi = zhi
        End Sub

        Public Sub New(ByVal nx As Integer, ByVal ny As Integer, ByVal caja As BoundingBox)
            Me.New(nx, ny, caja.Xmin, caja.Xmax, caja.Ymin, caja.Ymax, 0, 0)
        End Sub

        Public ReadOnly Property Nx() As Integer
            Get
                Return mvarNx
            End Get
        End Property

        Public ReadOnly Property Ny() As Integer
            Get
                Return mvarNy
            End Get
        End Property

        Public ReadOnly Property Xlo() As Double
            Get
                Return mvarXlo
            End Get
        End Property

        Public ReadOnly Property Xhi() As Double
            Get
                Return mvarXhi
            End Get
        End Property

        Public ReadOnly Property Ylo() As Double
            Get
                Return mvarYlo
            End Get
        End Property

        Public ReadOnly Property Yhi() As Double
            Get
                Return mvarYhi
            End Get
        End Property

        Public ReadOnly Property Zlo() As Double
            Get
                Return mvarZlo
            End Get
        End Property

        Public ReadOnly Property Zhi() As Double
            Get
                Return mvarZhi
            End Get
        End Property

        ''' <summary>Node spacing along x; 0 for fewer than two columns.</summary>
        Public ReadOnly Property Dx() As Double
            Get
                Return If(mvarNx > 1, (mvarXhi - mvarXlo) / (mvarNx - 1), 0)
            End Get
        End Property

        Public ReadOnly Property Dy() As Double
            Get
                Return If(mvarNy > 1, (mvarYhi - mvarYlo) / (mvarNy - 1), 0)
            End Get
        End Property

        Public ReadOnly Property Ancho() As Double
            Get
                Return mvarXhi - mvarXlo
            End Get
        End Property

        Public ReadOnly Property Alto() As Double
            Get
                Return mvarYhi - mvarYlo
            End Get
        End Property

        ''' <summary>
        ''' Width of an extent in degrees, in metres: the great-circle length of its middle
        ''' parallel.
        ''' </summary>
        Public ReadOnly Property AnchoEnMetros() As Double
            Get
                Dim Medio As Double = (mvarYlo + mvarYhi) / 2
                Return PointType.DistanceKm(New PointType(mvarXlo, Medio, 0), New PointType(mvarXhi, Medio, 0)) * 1000
            End Get
        End Property

        ''' <summary>Height of an extent in degrees, in metres.</summary>
        Public ReadOnly Property AltoEnMetros() As Double
            Get
                Return PointType.DistanceKm(New PointType(mvarXlo, mvarYlo, 0), New PointType(mvarXlo, mvarYhi, 0)) * 1000
            End Get
        End Property

        ''' <summary>Coordinates of node (column i, row j), 1-based; indexes outside the grid extrapolate.</summary>
        Public Function GetCoordinates(ByVal i As Integer, ByVal j As Integer) As PointType
            Return New PointType(mvarXlo + (i - 1) * Dx, mvarYlo + (j - 1) * Dy, 0)
        End Function

        Public Function ToBoundingBox() As BoundingBox
            Return New BoundingBox(mvarXlo, mvarXhi, mvarYlo, mvarYhi)
        End Function

        Public Function InsideX(ByVal x As Double) As Boolean
            Return x >= mvarXlo And x <= mvarXhi
        End Function

        Public Function InsideY(ByVal y As Double) As Boolean
            Return y >= mvarYlo And y <= mvarYhi
        End Function

        Public Function InsideGrid(ByVal p As PointType) As Boolean
            Return InsideX(p.x) And InsideY(p.y)
        End Function

        ''' <summary>A separate copy of this header.</summary>
        Public Function SuperClon() As GridHeader
            Return New GridHeader(mvarNx, mvarNy, mvarXlo, mvarXhi, mvarYlo, mvarYhi, mvarZlo, mvarZhi)
        End Function

    End Class

End Namespace
