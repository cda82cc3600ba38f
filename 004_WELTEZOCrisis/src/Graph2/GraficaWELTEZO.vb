Namespace Crisis.Graph2

    ''' <summary>
    ''' Map canvas: a bitmap of Ancho × Alto pixels showing a box of world coordinates, with the
    ''' box's lower-left corner at the bottom-left pixel. Made with New(), it has no bitmap and
    ''' its methods do nothing.
    ''' </summary>
    Public Class GraficaWELTEZO

        Public BM As Bitmap
        Private ReadOnly mvarCaja As BoundingBox
        Private ReadOnly mvarFondo As Color
        Private ReadOnly mvarFuente As Font

        Public Sub New()
        End Sub

        Public Sub New(ByVal Caja As BoundingBox, ByVal Ancho As Integer, ByVal Alto As Integer, ByVal Fondo As Color, ByVal Fuente As Font)
            mvarCaja = Caja
            mvarFondo = Fondo
            mvarFuente = Fuente
            BM = New Bitmap(Ancho, Alto)
            ClearBM()
        End Sub

        ''' <summary>Pixel position of world point (x, y).</summary>
        Private Function Pixel(ByVal x As Double, ByVal y As Double) As PointF
            Return New PointF(CSng((x - mvarCaja.Xmin) / mvarCaja.Ancho * BM.Width), CSng(BM.Height - (y - mvarCaja.Ymin) / mvarCaja.Alto * BM.Height))
        End Function

        Private Sub Dibuja(ByVal Accion As Action(Of Graphics))
            If BM Is Nothing Then Exit Sub
            Using g As Graphics = Graphics.FromImage(BM)
                Accion(g)
            End Using
        End Sub

        Public Sub ClearBM()
            Dibuja(Sub(g) g.Clear(mvarFondo))
        End Sub

        ''' <summary>Filled rectangle between world corners (x1, y1) and (x2, y2).</summary>
        Public Sub DibujaRectangulo(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal Relleno As Color)
            Dibuja(Sub(g)
                       Dim a As PointF = Pixel(Math.Min(x1, x2), Math.Max(y1, y2))
                       Dim b As PointF = Pixel(Math.Max(x1, x2), Math.Min(y1, y2))
                       Using Brocha As New SolidBrush(Relleno)
                           g.FillRectangle(Brocha, a.X, a.Y, b.X - a.X, b.Y - a.Y)
                       End Using
                   End Sub)
        End Sub

        ''' <summary>Filled circle of Radio pixels around world point (x, y).</summary>
        Public Sub DibujaCirculo(ByVal x As Double, ByVal y As Double, ByVal Relleno As Color, ByVal Radio As Integer)
            Dibuja(Sub(g)
                       Dim c As PointF = Pixel(x, y)
                       Using Brocha As New SolidBrush(Relleno)
                           g.FillEllipse(Brocha, c.X - Radio, c.Y - Radio, 2 * Radio, 2 * Radio)
                       End Using
                   End Sub)
        End Sub

        ''' <summary>Outlines of every record of a shapefile: rings, lines, and points as small circles.</summary>
        Public Sub DibujaShape(ByVal Capa As Shape, ByVal Pluma As Pen)
            Dibuja(Sub(g)
                       For Each Registro As SHPRecord In Capa.Registros
                           For n As Integer = 0 To Registro.Geometria.NumGeometries - 1
                               Dim Parte As NTS.Geometry = Registro.Geometria.GetGeometryN(n)
                               Dim Lineas As New List(Of NTS.Coordinate())
                               If TypeOf Parte Is NTS.Polygon Then
                                   Lineas.Add(CType(Parte, NTS.Polygon).ExteriorRing.Coordinates)
                                   For Each Hueco As NTS.LineString In CType(Parte, NTS.Polygon).InteriorRings
                                       Lineas.Add(Hueco.Coordinates)
                                   Next
                               Else
                                   Lineas.Add(Parte.Coordinates)
                               End If
                               For Each Linea As NTS.Coordinate() In Lineas
                                   Dim Puntos() As PointF = Linea.Select(Function(c) Pixel(c.X, c.Y)).ToArray()
                                   If Puntos.Length > 1 Then g.DrawLines(Pluma, Puntos) Else g.DrawEllipse(Pluma, Puntos(0).X - 2, Puntos(0).Y - 2, 4, 4)
                               Next
                           Next
                       Next
                   End Sub)
        End Sub

        ''' <summary>
        ''' Paints every node of the grid whose value is above Umbral as a cell of the grid's
        ''' spacing, coloured by its place between the lowest and highest such values; the other
        ''' nodes are left as they are, so the layers beneath stay visible.
        ''' </summary>
        Public Sub DibujaGRN(ByVal Malla As ModGRN, ByVal Colores As ColorStructure, ByVal Umbral As Double)
            Dim Minimo As Double = Double.MaxValue
            Dim Maximo As Double = Double.MinValue
            For i As Integer = 1 To Malla.Nx
                For j As Integer = 1 To Malla.Ny
                    If Malla.GetZ(i, j) > Umbral Then Minimo = Math.Min(Minimo, Malla.GetZ(i, j)) : Maximo = Math.Max(Maximo, Malla.GetZ(i, j))
                Next
            Next
            Dibuja(Sub(g)
                       For i As Integer = 1 To Malla.Nx
                           For j As Integer = 1 To Malla.Ny
                               If Malla.GetZ(i, j) <= Umbral Then Continue For
                               Dim Nodo As PointType = Malla.GetCoordinates(i, j)
                               Dim a As PointF = Pixel(Nodo.x - Malla.Dx / 2, Nodo.y + Malla.Dy / 2)
                               Dim b As PointF = Pixel(Nodo.x + Malla.Dx / 2, Nodo.y - Malla.Dy / 2)
                               Using Brocha As New SolidBrush(Colores.ColorDe(Malla.GetZ(i, j), Minimo, Maximo))
                                   g.FillRectangle(Brocha, a.X, a.Y, Math.Max(1, b.X - a.X), Math.Max(1, b.Y - a.Y))
                               End Using
                           Next
                       Next
                   End Sub)
        End Sub

        ''' <summary>Text at pixel (px, py), in the canvas font.</summary>
        Public Sub DibujaLetrero(ByVal Texto As String, ByVal px As Integer, ByVal py As Integer)
            Dibuja(Sub(g) g.DrawString(Texto, mvarFuente, Brushes.Black, px, py))
        End Sub

        ''' <summary>Shows the canvas in the picture box.</summary>
        Public Sub DibujaAPictureBox(ByVal Destino As PictureBox)
            If BM IsNot Nothing Then Destino.Image = BM
        End Sub

    End Class

End Namespace
