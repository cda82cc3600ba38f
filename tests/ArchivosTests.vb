''' <summary>
''' Tests for reading and writing grid files, topography lists and shapefiles. Each test writes a
''' small file to a temporary path, reads it back through ModGRN, ModTopo or Shape, and checks the
''' header, the values and the error texts. Rampa builds the shared 3 × 2 grid, whose value x +
''' 100·y makes interpolated results easy to predict. A failed read returns a non-empty text instead
''' of throwing, and an empty text means success.
''' </summary>
Public Class ArchivosTests

    ' 3 × 2 nodes over x 0..20, y 0..10, value = x + 100·y.
    Private Shared Function Rampa() As ModGRN
        Dim Malla As New ModGRN(TipoVariable.Z_var, 3, 2, 0, 20, 0, 10, 0, 0)
        For i As Integer = 1 To 3
            For j As Integer = 1 To 2
                Dim p As PointType = Malla.GetCoordinates(i, j)
                ' Node (3,2) sits at x 20, y 10 and holds 20 + 1000 = 1020, which is the Zhi
                ' expected after the grid is read back.
                Malla.SetZValue(i, j, p.x + 100 * p.y)
            Next
        Next
        Return Malla
    End Function

    <Fact>
    Public Sub GridFileKeepsHeaderAndValues()
        Dim Archivo As String = Temporal(".grd")
        Rampa().WriteToFile(Archivo, VersionesGRNSoportadas.grnSgRegular)
        Dim Leida As New ModGRN
        Assert.Equal("", Leida.ReadGRNFromFile(Archivo))
        File.Delete(Archivo)
        ' Zlo and Zhi are the smallest and largest node values: 0 at node (1,1) and 1020 at node
        ' (3,2).
        Assert.Equal({3.0, 2.0, 0.0, 20.0, 0.0, 10.0, 0.0, 1020.0}, {Leida.Nx, Leida.Ny, Leida.Xlo, Leida.Xhi, Leida.Ylo, Leida.Yhi, Leida.Zlo, Leida.Zhi})
        ' Node (2,2) lies at x 10, y 10, so it holds 10 + 1000 = 1010.
        Assert.Equal(1010.0F, Leida.GetZ(2, 2))
        ' Column 4 lies past Nx = 3, and the read gives 0 instead of failing.
        Assert.Equal(0.0F, Leida.GetZ(4, 2))
    End Sub

    <Fact>
    Public Sub GridValueIsInterpolatedBetweenNodes()
        Dim Malla As ModGRN = Rampa()
        ' The point (5,5) lies halfway between nodes, and 5 + 100·5 = 505. The ramp is linear, so
        ' the bicuadratic scheme gives the same value.
        Assert.Equal(505.0, Malla.GetZValue(New PointType(5, 5, 0)), 6)
        Assert.Equal(505.0, Malla.GetZValue(New PointType(5, 5, 0), TipoInterpolacion.BICUADRATIC), 6)
        ' The point (-3,12) lies outside the grid and gets 1000, the value of the node at x 0, y
        ' 10.
        Assert.Equal(1000.0, Malla.GetZValue(New PointType(-3, 12, 0)), 6)
        ' Cells are 10 wide, so x 9 goes to the node at x 10 (index 2) and y 4 goes to the node at
        ' y 0 (index 1).
        Assert.Equal(New Drawing.Point(2, 1), Malla.SacaIndices(New PointType(9, 4, 0), TipoInterpolacion.porCelda))
    End Sub

    <Fact>
    Public Sub BadGridFilesGiveAnErrorText()
        Dim Archivo As String = Temporal(".grd")
        Assert.Contains("does not exist", New ModGRN().ReadGRNFromFile(Archivo))
        ' The layout is the DSAA marker, the node counts, the x, y and z ranges, then the node
        ' values; here the third value is not a number.
        File.WriteAllText(Archivo, "DSAA" & vbLf & "2 2" & vbLf & "0 1" & vbLf & "0 1" & vbLf & "0 1" & vbLf & "1 2 x 4")
        Assert.Contains("'x' is not a number", New ModGRN().ReadGRNFromFile(Archivo))
        File.WriteAllText(Archivo, "DSAA" & vbLf & "2 2" & vbLf & "0 1" & vbLf & "0 1" & vbLf & "0 1" & vbLf & "1 2 3")
        ' Only three values are given for the four nodes of the 2 × 2 grid.
        Assert.Contains("ends after", New ModGRN().ReadGRNFromFile(Archivo))
        ' The header on its own still validates, although the values are short.
        Assert.Equal("", New ModGRN().ReadValidateHeaderFromFile(Archivo))
        File.WriteAllText(Archivo, "grid")
        Assert.Contains("DSAA", New ModGRN().ReadGRNFromFile(Archivo))
        File.Delete(Archivo)
    End Sub

    <Fact>
    Public Sub TopographyAnswersInsideItsMeshesOnly()
        Dim Carpeta As String = Temporal("")
        Directory.CreateDirectory(Carpeta)
        Rampa().WriteToFile(Path.Combine(Carpeta, "malla1.grd"), VersionesGRNSoportadas.grnSgRegular)
        ' The topography list names its grid files one per line, relative to the list's folder.
        File.WriteAllText(Path.Combine(Carpeta, "topo.dat"), "malla1.grd" & vbLf)
        Dim Topo As New ModTopo
        Assert.Empty(Topo.IniciaTopo(Path.Combine(Carpeta, "topo.dat")))
        Assert.Equal(1, Topo.NumMallas)
        Assert.Equal(505.0, Topo.SacaAltitud(New PointType(5, 5, 0), TipoInterpolacion.Lineal), 6)
        ' Unlike ModGRN at x -3, a point past the mesh's x range of 0 to 20 gives NaN.
        Assert.True(Double.IsNaN(Topo.SacaAltitud(New PointType(25, 5, 0), TipoInterpolacion.Lineal)))
        File.WriteAllText(Path.Combine(Carpeta, "topo.dat"), "falta.grd" & vbLf)
        ' A listed grid that does not exist gives exactly one error entry.
        Assert.Single(Topo.IniciaTopo(Path.Combine(Carpeta, "topo.dat")))
        Directory.Delete(Carpeta, True)
    End Sub

    ' A basin layer as the rational method reads it: a polygon with an AREA field.
    <Fact>
    Public Sub ShapefileGivesTypeFieldsAndPolygonTest()
        Dim Archivo As String = Temporal(".shp")
        Dim Cuenca As New Feature(New GeometryFactory().CreatePolygon(New Coordinate() {New Coordinate(0, 0), New Coordinate(0, 10), New Coordinate(10, 10), New Coordinate(10, 0), New Coordinate(0, 0)}), New AttributesTable From {{"NOMBRE", "Cuenca 1"}, {"AREA", 125.5}})
        NetTopologySuite.IO.Esri.Shapefile.WriteAllFeatures(New IFeature() {Cuenca}, Archivo)

        Dim Capa As New Shape
        Assert.True(Capa.OpenRead(Archivo))
        ' Shape type 5 is a polygon in the shapefile format.
        Assert.Equal(5, Capa.ShapeType)
        Assert.Equal(1, Capa.NumRecords)
        Assert.Equal(10.0, Capa.Bounds.Xmax)
        ' Field indexes start at 1 and the name match ignores case, so AREA, the second field,
        ' gives 2; an unknown field gives 0.
        Assert.Equal(2, Capa.GetFieldIndex("area"))
        Assert.Equal(0, Capa.GetFieldIndex("PuntoX"))
        Assert.Equal(125.5, CDbl(Capa.RecordDBF.Valor(Capa.GetFieldIndex("AREA"))))
        Assert.True(Capa.RecordSHP.InsideShapePolygon(New PointType(5, 5, 0)))
        Assert.False(Capa.RecordSHP.InsideShapePolygon(New PointType(15, 5, 0)))
        ' A shapefile that was never written makes OpenRead return False.
        Assert.False(New Shape().OpenRead(Temporal(".shp")))
    End Sub

End Class
