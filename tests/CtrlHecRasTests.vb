''' <summary>
''' Tests for CtrlHecRas, which reads a copied sample HEC-RAS project, builds a scenario grid from
''' the datum, hemisphere and UTM zone, writes HEC-RAS flow and plan files, and turns HEC-RAS runs
''' into AMENormal results. Every run first needs Inicializa, which Inicializado wraps and asserts
''' error-free. The hydrometric path is Inicializa, then ArmaArchivoPerfiles, then
''' EjecutarSteadyFlow. The HEC-HMS path adds scenarios to a result file the caller opened, or
''' rewrites the plan and unsteady flow files through ArmaArchivosUnsteady. Geo turns UTM points
''' into the geographic points that GetIntensidad needs to look up result cells.
''' </summary>
Public Class CtrlHecRasTests

    Public Sub New()
        ' xUnit builds a new instance for each test, so PreparaDominio runs before every test.
        PreparaDominio()
    End Sub

    Private Shared Function Inicializado(ByVal Proyecto As String, ByVal Metodo As String, Optional ByVal Escenarios As Integer = 0) As CtrlHecRas
        Dim Hec As New CtrlHecRas
        ' 40 and 30 become the scenario grid's Nx and Ny, read back later as the header's node
        ' counts. The datum is WGS84, the hemisphere North and the zone 14. An empty list means
        ' Inicializa found nothing wrong.
        Assert.Empty(Hec.Inicializa(Proyecto, 40, 30, "WGS84", "North", 14, Metodo, Escenarios))
        Return Hec
    End Function

    ' Geographic point of UTM (x, y) of the sample project, zone 14 north, through the grid header
    ' that CtrlHecRas builds over the project's limits.
    Private Shared Function Geo(ByVal Hec As CtrlHecRas, ByVal x As Double, ByVal y As Double) As PointType
        Dim Utm As BoundingBox = Hec.Limites(False)
        Dim Grados As BoundingBox = Hec.Limites(True)
        ' Linear scaling between the two boxes: a point's fraction of the UTM width or height is
        ' taken to the same fraction of the degree width or height. For example, x = Utm.Xmin maps
        ' to Grados.Xmin.
        Return New PointType(Grados.Xmin + (x - Utm.Xmin) / Utm.Ancho * Grados.Ancho, Grados.Ymin + (y - Utm.Ymin) / Utm.Alto * Grados.Alto, 0)
    End Function

    <Fact>
    Public Sub InicializaReadsTheProjectOrListsWhatIsWrong()
        Dim Proyecto As String = CopiaProyecto("Permanente")
        Dim Hec As CtrlHecRas = Inicializado(Proyecto, "Hidrometrico")
        Assert.True(Hec.EstaInicializada)
        ' The steady sample project has one flow inflow point.
        Assert.Equal(1, Hec.CuentaPuntosEntrada())
        Dim Utm As BoundingBox = Hec.Limites(False)
        ' These are the project's UTM limits, and Geo and the later tests build their points from
        ' them.
        Assert.Equal({500000.0, 500328.0, 2000000.0, 2000200.0}, {Utm.Xmin, Utm.Xmax, Utm.Ymin, Utm.Ymax})
        Dim Cabecera As GridHeader = Hec.ScenarioGridHeader
        Assert.Equal({40.0, 30.0}, {Cabecera.Nx, Cabecera.Ny})
        ' Easting 500000 is the false easting of the zone's central meridian, which is -99° for
        ' zone 14.
        Assert.Equal(-99.0, Cabecera.Xlo, 6)
        Assert.InRange(Cabecera.Ylo, 18.08, 18.1)

        Dim Textos As New RecursosIdiomas
        ' Each bad input adds its own error, in this order: Nx of 0, hemisphere "Up", and zone 61,
        ' which is past the 60 UTM zones.
        Dim Errores As ArrayList = New CtrlHecRas().Inicializa(Proyecto, 0, 30, "WGS84", "Up", 61, "Hidrometrico", 0)
        Assert.Equal({Textos.ErrorNx, Textos.InvalidHemis, Textos.InvalidZoneUTM}, Errores.ToArray())
        ' The steady sample asked for the HMS method gives only InexistentFlow.
        Assert.Equal({Textos.InexistentFlow}, New CtrlHecRas().Inicializa(Proyecto, 40, 30, "WGS84", "North", 14, "HMS", 1).ToArray())
    End Sub

    <Fact>
    Public Sub GeographicPointGoesToUtm()
        Dim Hec As CtrlHecRas = Inicializado(CopiaProyecto("Permanente"), "Hidrometrico")
        Dim Utm As PointType = Hec.TransformaGEOaUTM(New PointType(-99, 18, 0))
        ' Longitude -99 is on zone 14's central meridian, so the easting comes out at the false
        ' easting of 500000.
        Assert.Equal(500000.0, Utm.x, 1)
        Assert.InRange(Utm.y, 1990180.0, 1990191.0)
    End Sub

    ' The project's corners taken to longitude and latitude by Limites(True) and back by
    ' TransformaGEOaUTM land where they were, in both hemispheres.
    <Fact>
    Public Sub UtmCornersComeBackFromGeographic()
        Dim Proyecto As String = CopiaProyecto("Permanente")
        ' Zone 14 North and zone 18 South, so the round trip covers both hemispheres.
        For Each Zona As Object() In {New Object() {"North", 14}, New Object() {"South", 18}}
            Dim Hec As New CtrlHecRas
            Assert.Empty(Hec.Inicializa(Proyecto, 40, 30, "WGS84", CStr(Zona(0)), CInt(Zona(1)), "Hidrometrico", 0))
            Dim Utm As BoundingBox = Hec.Limites(False)
            Dim Grados As BoundingBox = Hec.Limites(True)
            Dim Inferior As PointType = Hec.TransformaGEOaUTM(New PointType(Grados.Xmin, Grados.Ymin, 0))
            Dim Superior As PointType = Hec.TransformaGEOaUTM(New PointType(Grados.Xmax, Grados.Ymax, 0))
            ' A tolerance of 0.1 m lets the corners come back within a tenth of a metre.
            Assert.Equal(Utm.Ymin, Inferior.y, 0.1)
            Assert.Equal(Utm.Ymax, Superior.y, 0.1)
            Assert.Equal(Utm.Xmax, Superior.x, 0.1)
        Next
    End Sub

    ' The hydrometric job: two flows as steady profiles, HEC-RAS, depth grids to an .ame.
    <Fact>
    Public Sub SteadyRunFloodsMoreGroundForTheLargerFlow()
        Dim Proyecto As String = CopiaProyecto("Permanente")
        Dim Hec As CtrlHecRas = Inicializado(Proyecto, "Hidrometrico")
        ' Scenario arrays are used from index 1, and element 0 stays empty.
        Dim Escenarios(2) As DatosEscenario
        Escenarios(1) = New DatosEscenario With {.Nombre = "Escenario 1", .Frec = 0.1, .Gasto = 50}
        Escenarios(2) = New DatosEscenario With {.Nombre = "Escenario 2", .Frec = 0.01, .Gasto = 250}
        ' Writes the .f01 with one profile per scenario, and the profile names are joined by
        ' commas.
        Hec.ArmaArchivoPerfiles(Escenarios)
        Dim Flujo As String = File.ReadAllText(Path.ChangeExtension(Proyecto, ".f01"))
        Assert.Contains("Number of Profiles= 2", Flujo)
        Assert.Contains("Profile Names=Escenario 1,Escenario 2", Flujo)

        Dim Resultado As String = Path.ChangeExtension(Proyecto, ".ame")
        Assert.Empty(Hec.EjecutarSteadyFlow(Metadatos("Flood depth"), Resultado, Path.ChangeExtension(Proyecto, ".log")))

        Dim Ame As New AMENormal
        Assert.True(Ame.OpenRead(Resultado))
        ' The result carries the Hidrogeologica hazard type.
        Assert.Equal(TipoAmenaza.Hidrogeologica, Ame.HazardType)
        Assert.Equal({"Escenario 1", "Escenario 2"}, {Ame.ScenarioName(1), Ame.ScenarioName(2)})
        Assert.Equal(0.01, Ame.Frequency(2))
        ' Between the first two sections: the channel bottom (station 100), a floodplain point 2.8 m
        ' above it (station 70) and the top of the bank (station 5).
        Dim Cauce As PointType = Geo(Hec, 500050, 2000100)
        Dim Llanura As PointType = Geo(Hec, 500050, 2000130)
        Dim Orilla As PointType = Geo(Hec, 500050, 2000195)
        ' Depth at the channel bottom for scenario 1 (50 flow) and scenario 2 (250 flow).
        Dim Tirante1 As Double = Ame.GetIntensidad(1, 1, 1, Cauce, TipoInterpolacion.porCelda)
        Dim Tirante2 As Double = Ame.GetIntensidad(2, 1, 1, Cauce, TipoInterpolacion.porCelda)
        Assert.InRange(Tirante1, 1.0, 2.5)
        Assert.True(Tirante2 > Tirante1 + 1)
        ' The floodplain point stays dry at 50 but is wet at 250. The bank top is dry in scenario
        ' 2 as well.
        Assert.Equal(0.0, Ame.GetIntensidad(1, 1, 1, Llanura, TipoInterpolacion.porCelda))
        Assert.True(Ame.GetIntensidad(2, 1, 1, Llanura, TipoInterpolacion.porCelda) > 0)
        Assert.Equal(0.0, Ame.GetIntensidad(2, 1, 1, Orilla, TipoInterpolacion.porCelda))
        ' The third index selects a second layer, which here holds 0.4 times the depth at the same
        ' cell.
        Assert.Equal(0.4 * Tirante2, Ame.GetIntensidad(2, 1, 2, Cauce, TipoInterpolacion.porCelda), 5)
        Ame.Close()
    End Sub

    ' With the bridge as the second-to-last node, the section before it is paired with the last one.
    <Fact>
    Public Sub SteadyRunWithTheBridgeBeforeTheLastSection()
        Dim Proyecto As String = CopiaProyecto("Permanente")
        Dim Geometria As String = Path.ChangeExtension(Proyecto, ".g01")
        Dim Texto As String = File.ReadAllText(Geometria)
        Dim Inicio As Integer = Texto.IndexOf("Type RM Length L Ch R = 3 ,250")
        ' The bridge block runs from the node at 250 up to the node at 200.
        Dim Puente As String = Texto.Substring(Inicio, Texto.IndexOf("Type RM Length L Ch R = 1 ,200") - Inicio)
        Texto = Texto.Remove(Inicio, Puente.Length)
        ' The block is moved in front of the node at 100 and relabelled 150, so the bridge becomes
        ' the second-to-last node.
        File.WriteAllText(Geometria, Texto.Insert(Texto.IndexOf("Type RM Length L Ch R = 1 ,100"), Puente.Replace(",250", ",150")))
        Dim Hec As CtrlHecRas = Inicializado(Proyecto, "Hidrometrico")
        Dim Escenarios(1) As DatosEscenario
        Escenarios(1) = New DatosEscenario With {.Nombre = "Escenario 1", .Frec = 0.01, .Gasto = 250}
        Hec.ArmaArchivoPerfiles(Escenarios)
        Dim Resultado As String = Path.ChangeExtension(Proyecto, ".ame")
        Assert.Empty(Hec.EjecutarSteadyFlow(Metadatos("Flood depth"), Resultado, Path.ChangeExtension(Proyecto, ".log")))
        Dim Ame As New AMENormal
        Assert.True(Ame.OpenRead(Resultado))
        ' The cell at easting 500250, before the last section, still gets more than 1 m of depth.
        Assert.True(Ame.GetIntensidad(1, 1, 1, Geo(Hec, 500250, 2000100), TipoInterpolacion.porCelda) > 1)
        Ame.Close()
    End Sub

    ' Under a culture with a decimal comma, the geometry's coordinates and the flows written for
    ' HEC-RAS keep the dot.
    <Fact>
    Public Sub DecimalCommaCultureReadsAndWritesDots()
        Dim Cultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' The "es-ES" culture writes decimals with a comma.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-ES")
        Try
            Dim Proyecto As String = CopiaProyecto("Permanente")
            Dim Hec As CtrlHecRas = Inicializado(Proyecto, "Hidrometrico")
            Dim Utm As BoundingBox = Hec.Limites(False)
            Assert.Equal({500000.0, 500328.0, 2000000.0, 2000200.0}, {Utm.Xmin, Utm.Xmax, Utm.Ymin, Utm.Ymax})
            Dim Escenarios(1) As DatosEscenario
            Escenarios(1) = New DatosEscenario With {.Nombre = "Escenario 1", .Frec = 0.1, .Gasto = 50.5}
            Hec.ArmaArchivoPerfiles(Escenarios)
            ' The flow 50.5 is written as an eight-character right-aligned field with a dot.
            Assert.Contains("    50.5", File.ReadAllLines(Path.ChangeExtension(Proyecto, ".f01")))
        Finally
            ' The previous culture is restored in Finally, so later code on this thread is not
            ' left under "es-ES".
            Threading.Thread.CurrentThread.CurrentCulture = Cultura
        End Try
    End Sub

    <Fact>
    Public Sub RunWithoutInicializaIsRefused()
        ' Without Inicializa, the run returns only ProjectNotInitiated.
        Assert.Equal({New RecursosIdiomas().ProjectNotInitiated}, New CtrlHecRas().EjecutarSteadyFlow(Metadatos("Flood depth")).ToArray())
    End Sub

    ' The HEC-HMS job, one inflow point: the unsteady run adds its scenario to the caller's open file.
    <Fact>
    Public Sub UnsteadyRunAddsItsScenarioWithResidenceTime()
        Dim Proyecto As String = CopiaProyecto("NoPermanente")
        Dim Hec As CtrlHecRas = Inicializado(Proyecto, "HMS", 1)
        Dim Md As WELTEZO.MetadatosCAPRA.MetaDatosCAPRA = Metadatos("Flood depth", "Residence time of the flood")
        Dim Resultado As String = Path.ChangeExtension(Proyecto, ".ame")
        ' The caller creates and opens the result with depth and residence-time metadata, and the
        ' run adds its scenario into it.
        Dim Ame As New AMENormal(TipoAmenaza.AMEG_NIVEL_INUNDACION_DETALLADO, 2, 2, TipoDistribucion.D_No_Varia, TipoVariable.VAR_RANDPER_ESC_NIVEL_INUND, Md)
        Ame.OpenWrite(Resultado)
        Dim Datos As New DatosEscenario With {.Nombre = "Tormenta 1", .Frec = 0.02}
        Assert.Empty(Hec.EjecutarUnsteadyFlow(1, 1, Ame, Datos, Md, Resultado, Path.ChangeExtension(Proyecto, ".log")))
        ' The file must be closed before the same object can reopen it for reading.
        Ame.Close()

        Assert.True(Ame.OpenRead(Resultado))
        Assert.Equal(1, Ame.NumScenarios)
        Assert.Equal("Tormenta 1", Ame.ScenarioName(1))
        Dim Cauce As PointType = Geo(Hec, 500150, 2000100)
        Assert.InRange(Ame.GetIntensidad(1, 1, 1, Cauce, TipoInterpolacion.porCelda), 3.0, 4.5)
        ' The channel is wet at all 25 hourly output times of the 25-hour hydrograph: 25 h of residence.
        Assert.Equal(25.0, Ame.GetIntensidad(1, 2, 1, Cauce, TipoInterpolacion.porCelda))
        Ame.Close()
    End Sub

    ' Output times every 30 seconds: the residence time counts them in hours.
    <Fact>
    Public Sub UnsteadyRunWithOutputInSeconds()
        Dim Proyecto As String = CopiaProyecto("NoPermanente")
        Dim Plan As String = Path.ChangeExtension(Proyecto, ".p01")
        ' Moving the end to 01FEB2014 02:00 with output every 30 s gives 121 output times from
        ' 01:00 to 02:00.
        File.WriteAllText(Plan, File.ReadAllText(Plan).Replace("02FEB2014,0100", "01FEB2014,0200").Replace("Instantaneous Interval=1HOUR", "Instantaneous Interval=30SEC"))
        Dim Hec As CtrlHecRas = Inicializado(Proyecto, "HMS", 1)
        Dim Md As WELTEZO.MetadatosCAPRA.MetaDatosCAPRA = Metadatos("Flood depth", "Residence time of the flood")
        Dim Resultado As String = Path.ChangeExtension(Proyecto, ".ame")
        Dim Ame As New AMENormal(TipoAmenaza.AMEG_NIVEL_INUNDACION_DETALLADO, 2, 2, TipoDistribucion.D_No_Varia, TipoVariable.VAR_RANDPER_ESC_NIVEL_INUND, Md)
        Ame.OpenWrite(Resultado)
        ' The run goes on a task so that Wait(120000) can fail the test after two minutes instead
        ' of blocking.
        Dim Corrida As Threading.Tasks.Task(Of ArrayList) = Threading.Tasks.Task.Run(Function() Hec.EjecutarUnsteadyFlow(1, 1, Ame, New DatosEscenario With {.Nombre = "Tormenta 1", .Frec = 0.02}, Md, Resultado, Path.ChangeExtension(Proyecto, ".log")))
        Assert.True(Corrida.Wait(120000))
        Assert.Empty(Corrida.Result)
        Ame.Close()
        Assert.True(Ame.OpenRead(Resultado))
        ' 121 output times from 01:00 to 02:00, all wet in the channel.
        Assert.Equal(121 * 30 / 3600, Ame.GetIntensidad(1, 2, 1, Geo(Hec, 500150, 2000100), TipoInterpolacion.porCelda), 4)
        Ame.Close()
    End Sub

    ' The HEC-HMS job's rewriting of the HEC-RAS plan and unsteady flow files.
    <Fact>
    Public Sub UnsteadyFilesAreRewrittenToReadHmsResults()
        Dim Proyecto As String = CopiaProyecto("NoPermanente")
        Dim Hec As CtrlHecRas = Inicializado(Proyecto, "HMS", 1)
        Dim Puntos As New ArrayList
        Hec.CreaListaPtosEntradaCaudal(Puntos)
        ' Each inflow point is one string of river, reach and station, in padded fixed-width
        ' fields.
        Assert.Equal({"Rio Ejemplo     ,Tramo 1         ,400     ,       "}, Puntos.ToArray())

        ' Day 3 of February at 13:00 becomes the plan's end date; the start stays at 01FEB2014
        ' 01:00.
        Hec.ArmaArchivosUnsteady("C:\hms\res.dss", "//B1/FLOW//1HOUR/RUN:R1/", 3, "February", "13:00")
        Dim Plan As String = File.ReadAllText(Path.ChangeExtension(Proyecto, ".p01"))
        Assert.Contains("Simulation Date=01FEB2014,01:00,03FEB2014,13:00", Plan)
        Assert.Contains("Run UNet= 1 ", Plan)
        Dim Flujo() As String = File.ReadAllLines(Path.ChangeExtension(Proyecto, ".u01"))
        Assert.Contains("Flow Hydrograph= 0 ", Flujo)
        Assert.Contains("DSS File=C:\hms\res.dss", Flujo)
        Assert.Contains("DSS Path=//B1/FLOW//1HOUR/RUN:R1/", Flujo)
        ' Exactly one boundary is switched to read from DSS.
        Assert.Single(Flujo, "Use DSS=True")

        ' A flow file whose boundary is not at the reach's first station is left as it was.
        Dim Otro As String = File.ReadAllText(Path.ChangeExtension(Proyecto, ".u01")).Replace(",400     ,", ",401     ,")
        File.WriteAllText(Path.ChangeExtension(Proyecto, ".u01"), Otro)
        ' Station 401 matches no boundary at the reach's first station, so the call throws
        ' InvalidDataException before writing.
        Assert.Throws(Of InvalidDataException)(Sub() Hec.ArmaArchivosUnsteady("C:\hms\res.dss", "//B1/FLOW//1HOUR/RUN:R1/", 3, "February", "13:00"))
        Assert.Equal(Otro, File.ReadAllText(Path.ChangeExtension(Proyecto, ".u01")))
        ' Puts back the flow file as it was rewritten above.
        File.WriteAllLines(Path.ChangeExtension(Proyecto, ".u01"), Flujo)

        ' Row 0 holds an inflow point's string and row 1 holds its DSS path, with one column per
        ' point.
        Dim Matriz(1, 0) As String
        Matriz(0, 0) = CStr(Puntos(0))
        Matriz(1, 0) = "//B2/FLOW//1HOUR/RUN:R1/"
        Hec.ArmaArchivosUnsteady2oMASEntradas("C:\hms\res2.dss", Matriz, 4, "March", "01:00")
        Flujo = File.ReadAllLines(Path.ChangeExtension(Proyecto, ".u01"))
        Assert.Contains("DSS File=C:\hms\res2.dss", Flujo)
        Assert.Contains("DSS Path=//B2/FLOW//1HOUR/RUN:R1/", Flujo)
        Assert.Contains("Friction Slope=0.002,0", Flujo)
        ' Day 4 of March at 01:00 becomes 04MAR2014,01:00.
        Assert.Contains("Simulation Date=01FEB2014,01:00,04MAR2014,01:00", File.ReadAllText(Path.ChangeExtension(Proyecto, ".p01")))
    End Sub

End Class
