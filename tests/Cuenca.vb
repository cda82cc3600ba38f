''' <summary>
''' Inputs of the rational and HEC-HMS methods, made by hand in a folder, in geographic degrees
''' next to the sample HEC-RAS project: a rainfall hazard file, a curve-number grid, a topography
''' that falls eastwards, river-bed and basin shapefiles, and a small HEC-HMS project.
''' </summary>
Module Cuenca

    ''' <summary>Extent of the grids: 8 × 7 nodes over longitude -99.06..-98.99, latitude 18.06..18.12.</summary>
    ReadOnly Extension As New GridHeader(8, 7, -99.06, -98.99, 18.06, 18.12, 0, 0)

    ''' <summary>Rainfall hazard file with one scenario per value of Milimetros, uniform rain.</summary>
    Function Lluvia(ByVal Carpeta As String, ByVal Tipo As TipoAmenaza, ParamArray Milimetros() As Double) As String
        Dim Archivo As String = Path.Combine(Carpeta, "lluvia.ame")
        Dim Ame As New AMENormal(Tipo, 1, 2, TipoDistribucion.LogNormal, TipoVariable.GridNormal, New WELTEZO.MetadatosCAPRA.MetaDatosCAPRA)
        Ame.OpenWrite(Archivo)
        For k As Integer = 1 To Milimetros.Length
            Dim Escenario As New EscenarioNormal(1, 2, 0.1 / k, "Lluvia " & k, Extension, TipoVariable.GridNormal)
            For i As Integer = 1 To Extension.Nx
                For j As Integer = 1 To Extension.Ny
                    Escenario.mvarGrids(1, 1).SetZValue(i, j, Milimetros(k - 1))
                    Escenario.mvarGrids(1, 2).SetZValue(i, j, 0.3 * Milimetros(k - 1))
                Next
            Next
            Ame.AddScenario(Escenario)
        Next
        Ame.Close()
        Return Archivo
    End Function

    ''' <summary>Grid of value Valor(x) over the extent, written to Nombre.</summary>
    Private Function Malla(ByVal Archivo As String, ByVal Valor As Func(Of Double, Double)) As String
        Dim Grid As New ModGRN(TipoVariable.Z_var, Extension)
        For i As Integer = 1 To Grid.Nx
            For j As Integer = 1 To Grid.Ny
                Grid.SetZValue(i, j, Valor(Grid.GetCoordinates(i, j).x))
            Next
        Next
        Grid.WriteToFile(Archivo, VersionesGRNSoportadas.grnSgRegular)
        Return Archivo
    End Function

    ''' <summary>Curve number 80 everywhere.</summary>
    Function NumeroDeCurva(ByVal Carpeta As String) As String
        Return Malla(Path.Combine(Carpeta, "cn.grd"), Function(x) 80)
    End Function

    ''' <summary>Topography .dat with one mesh, 100 m at longitude -99 rising 20 m per 0.01° westwards.</summary>
    Function Topografia(ByVal Carpeta As String) As String
        Malla(Path.Combine(Carpeta, "malla.grd"), Function(x) 100 + 2000 * (-99 - x))
        File.WriteAllText(Path.Combine(Carpeta, "topo.dat"), "malla.grd" & vbCrLf)
        Return Path.Combine(Carpeta, "topo.dat")
    End Function

    ''' <summary>River bed: a polyline along latitude 18.09 from -99.045 to -99.005, gauged at its lower end.</summary>
    Function Cauce(ByVal Carpeta As String) As String
        Dim Puntos() As Coordinate = Enumerable.Range(0, 5).Select(Function(k) New Coordinate(-99.045 + 0.01 * k, 18.09)).ToArray()
        Return Capa(Path.Combine(Carpeta, "cauce.shp"), New GeometryFactory().CreateLineString(Puntos), New AttributesTable From {{"PuntoX", -99.005}, {"PuntoY", 18.09}})
    End Function

    ''' <summary>Basin: the box -99.05..-99.00, 18.07..18.11, with its AREA field.</summary>
    Function CuencaShp(ByVal Carpeta As String) As String
        Dim Anillo() As Coordinate = {New Coordinate(-99.05, 18.07), New Coordinate(-99.05, 18.11), New Coordinate(-99.0, 18.11), New Coordinate(-99.0, 18.07), New Coordinate(-99.05, 18.07)}
        Return Capa(Path.Combine(Carpeta, "cuenca.shp"), New GeometryFactory().CreatePolygon(Anillo), New AttributesTable From {{"AREA", 23.5}})
    End Function

    Private Function Capa(ByVal Archivo As String, ByVal Forma As Geometry, ByVal Atributos As AttributesTable) As String
        NetTopologySuite.IO.Esri.Shapefile.WriteAllFeatures(New IFeature() {New Feature(Forma, Atributos)}, Archivo)
        Return Archivo
    End Function

    ''' <summary>
    ''' HEC-HMS project Cuenca.hms in Carpeta: basin W100 to junction J1 to sink Salida, run
    ''' "Corrida 1" with control "Control 1" (60-minute interval) and gridded precipitation "Malla"
    ''' from grid "Lluvia".
    ''' </summary>
    Function ProyectoHms(ByVal Carpeta As String) As String
        Dim Archivos As New Dictionary(Of String, String()) From {
            {"Cuenca.hms", {"Project: Cuenca", "End:", "", "Basin: Cuenca", "     Filename: Cuenca.basin", "End:", "", "Precipitation: Malla", "     Filename: Malla.met", "End:", "", "Control: Control 1", "     FileName: Control_1.control", "End:"}},
            {"Cuenca.basin", {"Basin: Cuenca", "End:", "", "Subbasin: W100", "     Downstream: J1", "End:", "", "Junction: J1", "     Downstream: Salida", "End:", "", "Sink: Salida", "End:"}},
            {"Cuenca.run", {"Run: Corrida 1", "     Description: Tormenta", "     Log File: Corrida_1.log", "     DSS File: Corrida_1.dss", "     Basin: Cuenca", "     Precip: Malla", "     Control: Control 1", "End:"}},
            {"Control_1.control", {"Control: Control 1", "     Description: Tormenta", "     Last Modified Date: 1 February 2014", "     Last Modified Time: 00:00:00", "     Version: 4.0", "     Start Date: 1 January 2014", "     Start Time: 00:00", "     End Date: 2 January 2014", "     End Time: 00:00", "     Time Interval: 60", "     State Grid Write Interval: 1440", "End:"}},
            {"Malla.met", {"Meteorology: Malla", "     Precipitation Method: Gridded Precipitation", "End:", "", "Precip Method Parameters: Gridded Precipitation", "     Precip Grid Name: Lluvia", "End:"}},
            {"Cuenca.grid", {"Grid Manager: Cuenca", "End:", "", "Grid: Lluvia", "     Grid Type: Precipitation", "     Last Modified Date: 1 February 2014", "     Last Modified Time: 00:00:00", "     Reference Height Units: Meters", "     Data Source Type: External DSS", "     DSS File: anterior.dss", "     Pathname: /SHG/CUENCA/PRECIP///", "End:"}}}
        For Each Archivo In Archivos
            File.WriteAllLines(Path.Combine(Carpeta, Archivo.Key), Archivo.Value)
        Next
        Return Path.Combine(Carpeta, "Cuenca.hms")
    End Function

End Module
