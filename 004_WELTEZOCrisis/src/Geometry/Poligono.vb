Namespace Crisis.Geometry

    ''' <summary>
    ''' Closed ring of vertices 1..Nver; the last vertex joins the first.
    ''' </summary>
    Public Class Poligono

        Private ReadOnly mvarVertices As New List(Of PointType)

        Public Sub New(ByVal nVertices As Integer)
            For i As Integer = 1 To nVertices
                mvarVertices.Add(Nothing)
            Next
        End Sub

        Public Sub SetVertex(ByVal i As Integer, ByVal p As PointType)
            mvarVertices(i - 1) = p
        End Sub

        Public ReadOnly Property Nver() As Integer
            Get
                Return mvarVertices.Count
            End Get
        End Property

        Public ReadOnly Property Vertice(ByVal i As Integer) As PointType
            Get
                Return mvarVertices(i - 1)
            End Get
        End Property

        ''' <summary>
        ''' Drops every vertex that repeats the one before it, and a last vertex that repeats the
        ''' first. Points are compared on x and y, and also on z when IncluyeZ is set.
        ''' </summary>
        Public Sub QuitaDuplicados(ByVal IncluyeZ As Boolean)
            For i As Integer = mvarVertices.Count - 1 To 0 Step -1
                If mvarVertices.Count < 2 Then Exit For
                Dim a As PointType = mvarVertices(i)
                Dim b As PointType = mvarVertices(If(i = 0, mvarVertices.Count - 1, i - 1))
                If a.x = b.x And a.y = b.y And (Not IncluyeZ Or a.z = b.z) Then mvarVertices.RemoveAt(i)
            Next
        End Sub

        ''' <summary>
        ''' Fills pMin and pMax with the smallest and largest x and y of the vertices, and z as well
        ''' unless SoloXY is set.
        ''' </summary>
        Public Sub GetBounds(ByRef pMin As PointType, ByRef pMax As PointType, ByVal SoloXY As Boolean)
            If pMin Is Nothing Then pMin = New PointType
            If pMax Is Nothing Then pMax = New PointType
            pMin.x = Double.MaxValue : pMin.y = Double.MaxValue
            pMax.x = Double.MinValue : pMax.y = Double.MinValue
            If Not SoloXY Then pMin.z = Double.MaxValue : pMax.z = Double.MinValue
            For Each p As PointType In mvarVertices
                pMin.x = Math.Min(pMin.x, p.x) : pMax.x = Math.Max(pMax.x, p.x)
                pMin.y = Math.Min(pMin.y, p.y) : pMax.y = Math.Max(pMax.y, p.y)
                If Not SoloXY Then pMin.z = Math.Min(pMin.z, p.z) : pMax.z = Math.Max(pMax.z, p.z)
            Next
        End Sub

        ''' <summary>
        ''' True when p lies inside the ring or on one of its edges (even-odd rule).
        ''' </summary>
        Public Function InsidePol(ByVal p As PointType) As Boolean
            Dim Dentro As Boolean = False
            Dim n As Integer = mvarVertices.Count
            For i As Integer = 0 To n - 1
                Dim a As PointType = mvarVertices(i)
                Dim b As PointType = mvarVertices((i + 1) Mod n)
                If Orientacion(a, b, p) = 0 AndAlso EnRango(a, b, p) Then Return True
                If (a.y > p.y) <> (b.y > p.y) AndAlso p.x < a.x + (p.y - a.y) * (b.x - a.x) / (b.y - a.y) Then Dentro = Not Dentro
            Next
            Return Dentro
        End Function

        ''' <summary>
        ''' True when two edges that do not follow each other meet or cross, that is, when the ring
        ''' crosses itself. Mensaje then names the two edges.
        ''' </summary>
        Public Function IsComplex(ByRef Mensaje As String) As Boolean
            Dim n As Integer = mvarVertices.Count
            For i As Integer = 0 To n - 1
                For j As Integer = i + 2 To n - 1
                    If i = 0 And j = n - 1 Then Continue For
                    If SeCortan(mvarVertices(i), mvarVertices(i + 1), mvarVertices(j), mvarVertices((j + 1) Mod n)) Then
                        Mensaje = "The polygon crosses itself: edge " & (i + 1) & "-" & (i + 2) & " meets edge " & (j + 1) & "-" & ((j + 1) Mod n + 1) & "."
                        Return True
                    End If
                Next
            Next
            Return False
        End Function

        ''' <summary>
        ''' Splits the ring into Nver - 2 triangles by ear clipping; the result is 1-based. A ring
        ''' that has no ear left (one that crosses itself) stops the split, adds a message to
        ''' errores and returns the triangles found so far.
        ''' </summary>
        Public Function Triangulate(ByVal errores As ArrayList) As Triangulo()
            Dim Resto As New List(Of PointType)(mvarVertices)
            Dim Area As Double = 0
            For i As Integer = 0 To Resto.Count - 1
                Dim a As PointType = Resto(i)
                Dim b As PointType = Resto((i + 1) Mod Resto.Count)
                Area += a.x * b.y - b.x * a.y
            Next
            If Area < 0 Then Resto.Reverse()

            Dim Triangulos As New List(Of Triangulo) From {Nothing}
            Do While Resto.Count > 3
                Dim Oreja As Integer = -1
                For i As Integer = 0 To Resto.Count - 1
                    Dim a As PointType = Resto((i + Resto.Count - 1) Mod Resto.Count)
                    Dim b As PointType = Resto(i)
                    Dim c As PointType = Resto((i + 1) Mod Resto.Count)
                    If Orientacion(a, b, c) <= 0 Then Continue For
                    Dim Vacia As Boolean = True
                    For Each q As PointType In Resto
                        If q IsNot a And q IsNot b And q IsNot c AndAlso Orientacion(a, b, q) >= 0 AndAlso Orientacion(b, c, q) >= 0 AndAlso Orientacion(c, a, q) >= 0 Then
                            Vacia = False
                            Exit For
                        End If
                    Next
                    If Vacia Then
                        Triangulos.Add(New Triangulo(a, b, c))
                        Oreja = i
                        Exit For
                    End If
                Next
                If Oreja < 0 Then
                    errores.Add("The polygon could not be triangulated: " & Resto.Count & " vertices left.")
                    Return Triangulos.ToArray()
                End If
                Resto.RemoveAt(Oreja)
            Loop
            If Resto.Count = 3 Then Triangulos.Add(New Triangulo(Resto(0), Resto(1), Resto(2)))
            Return Triangulos.ToArray()
        End Function

        ''' <summary>
        ''' Sign of the turn a → b → c: 1 to the left, -1 to the right, 0 in line. Points off the line
        ''' by a rounding error (1E-9 of the lengths involved) count as in line.
        ''' </summary>
        Private Shared Function Orientacion(ByVal a As PointType, ByVal b As PointType, ByVal c As PointType) As Integer
            Dim Cruz As Double = (b.x - a.x) * (c.y - a.y) - (b.y - a.y) * (c.x - a.x)
            Dim Escala As Double = (Math.Abs(b.x - a.x) + Math.Abs(b.y - a.y)) * (Math.Abs(c.x - a.x) + Math.Abs(c.y - a.y))
            If Math.Abs(Cruz) <= 1.0E-9 * Escala Then Return 0
            Return Math.Sign(Cruz)
        End Function

        ''' <summary>For c in line with a and b: true when c lies between them.</summary>
        Private Shared Function EnRango(ByVal a As PointType, ByVal b As PointType, ByVal c As PointType) As Boolean
            Return c.x >= Math.Min(a.x, b.x) And c.x <= Math.Max(a.x, b.x) And c.y >= Math.Min(a.y, b.y) And c.y <= Math.Max(a.y, b.y)
        End Function

        Private Shared Function SeCortan(ByVal a As PointType, ByVal b As PointType, ByVal c As PointType, ByVal d As PointType) As Boolean
            Dim o1 As Integer = Orientacion(a, b, c)
            Dim o2 As Integer = Orientacion(a, b, d)
            Dim o3 As Integer = Orientacion(c, d, a)
            Dim o4 As Integer = Orientacion(c, d, b)
            If o1 <> o2 And o3 <> o4 Then Return True
            Return (o1 = 0 AndAlso EnRango(a, b, c)) Or (o2 = 0 AndAlso EnRango(a, b, d)) Or (o3 = 0 AndAlso EnRango(c, d, a)) Or (o4 = 0 AndAlso EnRango(c, d, b))
        End Function

    End Class

End Namespace
