''' <summary>
''' Checks the polygon, segment, bounding-box and distance routines on small hand-made figures whose
''' answers can be worked out by hand. Anillo builds a Poligono from a flat x, y list, with 1-based
''' vertices and z set to 0.
''' </summary>
Public Class GeometriaTests

    Private Shared Function Anillo(ParamArray xy() As Double) As Poligono
        ' Integer division, so a trailing odd coordinate is ignored.
        Dim Pol As New Poligono(xy.Length \ 2)
        For i As Integer = 1 To Pol.Nver
            Pol.SetVertex(i, New PointType(xy(2 * i - 2), xy(2 * i - 1), 0))
        Next
        Return Pol
    End Function

    ' The ring 001 builds between two sections: the first in order, the second reversed.
    <Fact>
    Public Sub SectionRingIsSimpleAndHoldsItsInnerNodes()
        ' A 40 by 100 rectangle with extra vertices at (20,100) and (20,0), where the two sections
        ' meet.
        Dim Pol As Poligono = Anillo(0, 100, 20, 100, 40, 100, 40, 0, 20, 0, 0, 0)
        Dim Mensaje As String = ""
        Assert.False(Pol.IsComplex(Mensaje))
        Assert.True(Pol.InsidePol(New PointType(10, 50, 0)))
        ' (20,100) is itself a vertex on the top edge and must count as inside.
        Assert.True(Pol.InsidePol(New PointType(20, 100, 0)))
        Assert.False(Pol.InsidePol(New PointType(41, 50, 0)))
        Dim PMin As New PointType, PMax As New PointType
        Pol.GetBounds(PMin, PMax, True)
        Assert.Equal({0.0, 0.0, 40.0, 100.0}, {PMin.x, PMin.y, PMax.x, PMax.y})
    End Sub

    ' Sections whose cut lines cross give a ring that crosses itself.
    <Fact>
    Public Sub CrossedSectionsGiveAComplexRing()
        Dim Mensaje As String = ""
        ' A bow tie: edges (0,0)-(10,10) and (10,0)-(0,10) cross at (5,5).
        Assert.True(Anillo(0, 0, 10, 10, 10, 0, 0, 10).IsComplex(Mensaje))
        Assert.Contains("crosses itself", Mensaje)
    End Sub

    ' Repeated planar points, as a vertical wall of a section gives, leave the ring once.
    <Fact>
    Public Sub DuplicatesAreDroppedUntilTheCountHolds()
        ' Seven points: (0,0) appears three times and (10,10) twice, leaving the four corners of a
        ' square.
        Dim Pol As Poligono = Anillo(0, 0, 0, 0, 10, 0, 10, 10, 10, 10, 0, 10, 0, 0)
        Pol.QuitaDuplicados(False)
        Assert.Equal(4, Pol.Nver)
        Dim Errores As New ArrayList
        Assert.Equal(2, UBound(Pol.Triangulate(Errores)))
        Assert.Empty(Errores)
    End Sub

    <Fact>
    Public Sub NearestPointOfASegmentIsItsFootOrItsEnd()
        Dim Seg As New Segmento(New PointType(0, 0, 1), New PointType(10, 0, 3))
        Dim Cercano As New PointType
        ' The foot of (4,5) on the x axis is (4,0), at distance 5.
        Assert.Equal(5.0, Seg.MinDistToSite(New PointType(4, 5, 0), Cercano))
        Assert.Equal(4.0, Cercano.x)
        ' (13,4) lies past the end (10,0), so the end is the nearest point: sqrt(3² + 4²) = 5.
        Assert.Equal(5.0, Seg.MinDistToSite(New PointType(13, 4, 0), Cercano))
        Assert.Equal(10.0, Cercano.x)
    End Sub

    <Fact>
    Public Sub BoxesOrderJoinAndFitTheCanvas()
        Dim Caja As BoundingBox = BoundingBox.Null()
        ' A Null box has Xmin above Xmax, so the first join takes the other box's bounds, in
        ' order.
        Caja.JoinWith(New BoundingBox(10, 0, 5, 0))
        Assert.Equal({0.0, 10.0, 0.0, 5.0}, {Caja.Xmin, Caja.Xmax, Caja.Ymin, Caja.Ymax})
        ' On a square 100×100 canvas, the 10×5 box grows to 10 in height about its centre y 2.5,
        ' giving -2.5..7.5.
        Dim Ajustada As BoundingBox = Caja.AjustaZoom(100, 100)
        Assert.Equal({0.0, 10.0, -2.5, 7.5}, {Ajustada.Xmin, Ajustada.Xmax, Ajustada.Ymin, Ajustada.Ymax})
        Assert.True(BoundingBox.Null().Xmin > BoundingBox.Null().Xmax)
    End Sub

    <Fact>
    Public Sub OneDegreeOfLatitudeIsAbout111Km()
        ' One degree of arc on a sphere of radius about 6371 km is about 111.19 km.
        Assert.InRange(PointType.DistanceKm(New PointType(-99, 18, 0), New PointType(-99, 19, 0)), 111.1, 111.3)
    End Sub

End Class
