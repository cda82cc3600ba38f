Namespace WELTEZO.MiniGraph

    ''' <summary>
    ''' A curve of points 1..NumPuntos, in the order given, with the colour it is drawn in.
    ''' </summary>
    Public Class Curva

        Private mvarX() As Double = New Double() {0}
        Private mvarY() As Double = New Double() {0}
        Public Color As Color

        Public Sub New()
        End Sub

        ''' <summary>An empty curve drawn in Color; Estilo is kept for the caller's own use.</summary>
        Public Sub New(ByVal Estilo As Integer, ByVal Color As Color)
            Me.Color = Color
        End Sub

        ''' <summary>
        ''' Takes the points X(1..n), Y(1..n); element 0 of both arrays is not a point. Modo is
        ''' kept for the caller's own use.
        ''' </summary>
        Public Sub SetValues(ByVal X() As Double, ByVal Y() As Double, ByVal Modo As Integer)
            mvarX = CType(X.Clone(), Double())
            mvarY = CType(Y.Clone(), Double())
        End Sub

        Public ReadOnly Property NumPuntos() As Integer
            Get
                Return UBound(mvarX)
            End Get
        End Property

        Public ReadOnly Property X(ByVal i As Integer) As Double
            Get
                Return mvarX(i)
            End Get
        End Property

        Public ReadOnly Property Y(ByVal i As Integer) As Double
            Get
                Return mvarY(i)
            End Get
        End Property

        Public ReadOnly Property Xmin() As Double
            Get
                Return mvarX.Skip(1).Min()
            End Get
        End Property

        Public ReadOnly Property Xmax() As Double
            Get
                Return mvarX.Skip(1).Max()
            End Get
        End Property

        ''' <summary>
        ''' Y at x, linear between the two points around x; beyond the ends, the Y of the nearer end.
        ''' </summary>
        Public Function GetY(ByVal x As Double) As Double
            Dim n As Integer = NumPuntos
            For i As Integer = 1 To n - 1
                Dim a As Double = mvarX(i)
                Dim b As Double = mvarX(i + 1)
                If x >= Math.Min(a, b) And x <= Math.Max(a, b) Then
                    If a = b Then Return mvarY(i)
                    Return mvarY(i) + (x - a) * (mvarY(i + 1) - mvarY(i)) / (b - a)
                End If
            Next
            Return If(Math.Abs(x - mvarX(1)) <= Math.Abs(x - mvarX(n)), mvarY(1), mvarY(n))
        End Function

    End Class

End Namespace
