Namespace Crisis.Geometry

    ''' <summary>
    ''' Axis-aligned box. The constructor orders its corners, so (xmax, xmin, ymax, ymin) gives the
    ''' same box as (xmin, xmax, ymin, ymax).
    ''' </summary>
    Public Class BoundingBox

        Public Xmin As Double
        Public Xmax As Double
        Public Ymin As Double
        Public Ymax As Double

        Public Sub New(ByVal x1 As Double, ByVal x2 As Double, ByVal y1 As Double, ByVal y2 As Double)
            Xmin = Math.Min(x1, x2)
            Xmax = Math.Max(x1, x2)
            Ymin = Math.Min(y1, y2)
            Ymax = Math.Max(y1, y2)
        End Sub

        ''' <summary>
        ''' A new empty box (min +1E20, max -1E20) that the first JoinWith replaces. Callers change
        ''' the box they get, so each call returns its own instance.
        ''' </summary>
        Public Shared Function Null() As BoundingBox
            Dim Caja As New BoundingBox(0, 0, 0, 0)
            Caja.Xmin = 1.0E+20 : Caja.Ymin = 1.0E+20
            Caja.Xmax = -1.0E+20 : Caja.Ymax = -1.0E+20
            Return Caja
        End Function

        Public ReadOnly Property Ancho() As Double
            Get
                Return Xmax - Xmin
            End Get
        End Property

        Public ReadOnly Property Alto() As Double
            Get
                Return Ymax - Ymin
            End Get
        End Property

        ''' <summary>Grows this box to hold b as well.</summary>
        Public Sub JoinWith(ByVal b As BoundingBox)
            Xmin = Math.Min(Xmin, b.Xmin)
            Xmax = Math.Max(Xmax, b.Xmax)
            Ymin = Math.Min(Ymin, b.Ymin)
            Ymax = Math.Max(Ymax, b.Ymax)
        End Sub

        Public Function Inside(ByVal p As PointType) As Boolean
            Return p.x >= Xmin And p.x <= Xmax And p.y >= Ymin And p.y <= Ymax
        End Function

        ''' <summary>
        ''' A copy widened about its centre in one direction so that its width to height ratio is
        ''' that of a w × h pixel canvas: a 10 × 10 box for 200 × 100 pixels becomes 20 × 10.
        ''' </summary>
        Public Function AjustaZoom(ByVal w As Integer, ByVal h As Integer) As BoundingBox
            Dim CentroX As Double = (Xmin + Xmax) / 2
            Dim CentroY As Double = (Ymin + Ymax) / 2
            Dim MedioAncho As Double = Ancho / 2
            Dim MedioAlto As Double = Alto / 2
            If Ancho * h > Alto * w Then
                MedioAlto = MedioAncho * h / w
            Else
                MedioAncho = MedioAlto * w / h
            End If
            Return New BoundingBox(CentroX - MedioAncho, CentroX + MedioAncho, CentroY - MedioAlto, CentroY + MedioAlto)
        End Function

    End Class

End Namespace
