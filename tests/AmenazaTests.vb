''' <summary>
''' Tests of the hazard result file and two helpers: one writes an .ame file with two scenarios and
''' reads back its header, metadata, grids and point values, another expects a missing or non-hazard
''' file to fail to open, a third checks curve interpolation and a fourth checks which grid cells
''' get painted. Each test builds its own objects, and the file tests delete their temporary file.
''' </summary>
Public Class AmenazaTests

    ' Writes and reads a result file the way 001's ExtraeResultados and 003's drawing do.
    <Fact>
    Public Sub HazardFileReadsBackWhole()
        Dim Archivo As String = Path.Combine(Path.GetTempPath(), "prueba_" & Guid.NewGuid().ToString("N") & ".ame")
        ' The abstract carries line breaks and a "Scenario=" line, and the assert at the end
        ' expects it to come back unchanged.
        Dim Md As New WELTEZO.MetadatosCAPRA.MetaDatosCAPRA With {.Title = "AME for hazard: Hidrogeologica", .Abstract = "Line one" & vbCrLf & "Scenario=not a scenario" & vbCrLf, .NorthBound = 18.5}
        Md.NumInt = 1
        ReDim Md.mvarIntensidades(0)
        Md.mvarIntensidades(0).Descripcion = "Flood depth"
        Md.mvarIntensidades(0).Unidades = "m"
        Md.mvarIntensidades(0).id = 1
        Dim Cabecera As New GridHeader(3, 2, -99.0, -98.9, 18.0, 18.1, 0, 0)
        Dim Escritura As New AMENormal(TipoAmenaza.Hidrogeologica, 1, 2, TipoDistribucion.Unvovariada, TipoVariable.Z_var, Md)
        Escritura.OpenWrite(Archivo)
        For Esc As Integer = 1 To 2
            ' Scenario Esc gets frequency 0.01·Esc, depth 1.5·Esc and velocity 0.6·Esc at cell
            ' (2,2), so scenario 2 reads 0.02, 3.0 and 1.2.
            Dim Escenario As New EscenarioNormal(1, 2, 0.01 * Esc, "Escenario " & Esc, Cabecera, TipoVariable.Z_var)
            Escenario.mvarGrids(1, 1).SetZValue(2, 2, 1.5 * Esc)
            Escenario.mvarGrids(1, 2).SetZValue(2, 2, 0.6 * Esc)
            Escritura.AddScenario(Escenario)
        Next
        Escritura.Close()

        Dim Lectura As New AMENormal
        Assert.True(Lectura.OpenRead(Archivo))
        ' A second OpenRead on the same reader must also succeed.
        Assert.True(Lectura.OpenRead(Archivo))
        Assert.Equal(TipoAmenaza.Hidrogeologica, CType(Lectura, AMEGeneral).HazardType)
        Assert.Equal(2, Lectura.NumScenarios)
        Assert.Equal("Escenario 2", Lectura.ScenarioName(2))
        Assert.Equal(0.02, Lectura.Frequency(2))
        Assert.Equal(Md.Abstract, Lectura.Metadatos.Abstract)
        Assert.Equal(18.5, Lectura.Metadatos.NorthBound)
        Assert.Equal("Flood depth", Lectura.Metadatos.mvarIntensidades(0).Descripcion)
        Dim Leida As GridHeader = Lectura.GetOnlyScenarioGridHeader(2)
        Assert.Equal({3.0, 2.0, -99.0, 18.1}, {Leida.Nx, Leida.Ny, Leida.Xlo, Leida.Yhi})
        Lectura.ReadScenario(2)
        Assert.Equal("Escenario 2", Lectura.currentScenarioName)
        ' The grid returned here is scaled by 0.1, yet the next call must still give 3.0.
        Lectura.GetIntensityGRN(2, 1, 1).Escala(0.1)
        Assert.Equal(3.0, Lectura.GetIntensityGRN(2, 1, 1).GetZ(2, 2))
        ' Columns lie at -99, -98.95 and -98.9, and rows at 18.0 and 18.1, so this point falls on
        ' cell (2,2): 0.6·2 = 1.2.
        Assert.Equal(1.2, Lectura.GetIntensidad(2, 1, 2, New PointType(-98.95, 18.1, 0)), 5)
        ' y 18.05 lies halfway between depth 0 at row 1 and 1.5 at row 2, which gives 0.75.
        Assert.Equal(0.75, Lectura.GetIntensidad(1, 1, 1, New PointType(-98.95, 18.05, 0), Nothing), 5)
        Lectura.Close()
        File.Delete(Archivo)
    End Sub

    <Fact>
    Public Sub MissingOrForeignFileDoesNotOpen()
        Dim Lectura As New AMENormal
        Assert.False(Lectura.OpenRead(Path.Combine(Path.GetTempPath(), "no_existe.ame")))
        Dim Archivo As String = Path.GetTempFileName()
        ' The file starts with "AME" but names an unknown hazard, so it must not open and must
        ' leave no scenarios.
        File.WriteAllText(Archivo, "AME" & vbLf & "HazardType=Granizo" & vbLf)
        Assert.False(Lectura.OpenRead(Archivo))
        Assert.Equal(0, Lectura.NumScenarios)
        Lectura.Close()
        File.Delete(Archivo)
    End Sub

    ' The rating curve of the hydrometric method: frequency from the return period at a discharge.
    <Fact>
    Public Sub RatingCurveInterpolatesBetweenPoints()
        Dim Curva As New WELTEZO.MiniGraph.Curva(1, Drawing.Color.BlueViolet)
        ' The (0,0) point is dropped, leaving three points from x 100 to 500. At x 150 the curve
        ' gives 2 + 3·0.5 = 3.5, and past 500 it holds the last value, 50.
        Curva.SetValues({0, 100, 200, 500}, {0, 2, 5, 50}, 0)
        Assert.Equal(3, Curva.NumPuntos)
        Assert.Equal({100.0, 500.0}, {Curva.Xmin, Curva.Xmax})
        Assert.Equal(3.5, Curva.GetY(150))
        Assert.Equal(50.0, Curva.GetY(600))
    End Sub

    <Fact>
    Public Sub GridIsPaintedWhereItIsWetOnly()
        Dim Malla As New ModGRN(TipoVariable.Z_var, 3, 3, 0, 20, 0, 20, 0, 0)
        Malla.SetZValue(3, 3, 2.0)
        Malla.SetZValue(2, 3, 1.0)
        Dim Mapa As New Crisis.Graph2.GraficaWELTEZO(New BoundingBox(-5, 25, -5, 25), 30, 30, Drawing.Color.White, Drawing.SystemFonts.DefaultFont)
        Mapa.DibujaGRN(Malla, Crisis.Graph2.ColorStructure.DefaultStructure(128), 0)
        ' At one pixel per unit, pixel (25,5) falls on cell (3,3) and (15,5) on cell (2,3), while
        ' the dry corner (5,25) keeps the white background.
        Assert.Equal(Drawing.Color.Red.ToArgb(), Mapa.BM.GetPixel(25, 5).ToArgb())
        Assert.Equal(Drawing.Color.Blue.ToArgb(), Mapa.BM.GetPixel(15, 5).ToArgb())
        Assert.Equal(Drawing.Color.White.ToArgb(), Mapa.BM.GetPixel(5, 25).ToArgb())
        Assert.Null(New Crisis.Graph2.GraficaWELTEZO().BM)
    End Sub

End Class
