Public Class CalculoTests

    Public Sub New()
        PreparaDominio()
    End Sub

    ''' <summary>
    ''' Fills the General tab for a copy of a sample HEC-RAS project, with the result beside it;
    ''' returns the project (.prj).
    ''' </summary>
    Private Shared Function Prepara(ByVal Ventana As Form1, ByVal Carpeta As String) As String
        Dim Proyecto As String = CopiaProyecto(Carpeta)
        Ventana.txtArchHEC.Text = Proyecto
        Ventana.txtAMEResDet.Text = Path.ChangeExtension(Proyecto, ".ame")
        Ventana.Zone_tbx.Text = "14"
        Ventana.Hemisferio_combo.Text = "North"
        Ventana.Datum_combo.Text = "WGS84"
        Ventana.Nx_tbx.Text = "40"
        Ventana.Ny_tbx.Text = "30"
        Return Proyecto
    End Function

    ''' <summary>Hydrometric method on the steady sample project, with the rating curve and Escenarios scenarios.</summary>
    Private Shared Function PreparaHidrometrico(ByVal Ventana As Form1, ByVal Escenarios As Integer) As String
        Dim Proyecto As String = Prepara(Ventana, "Permanente")
        Ventana.MetHidrometrico_btn.Checked = True
        Ventana.txtNumEscenarios.Text = CStr(Escenarios)
        Ventana.txtCurvaGasto.Text = CurvaDeGastos()
        Return Proyecto
    End Function

    ' Rating curve, number of scenarios, steady profiles, HEC-RAS, result file, map.
    <Fact>
    Public Sub HydrometricRunWritesTheResultAndDrawsIt()
        Dim Ventana As Form1 = AbreVentana()
        Dim Proyecto As String = PreparaHidrometrico(Ventana, 3)
        Dim Textos As New List(Of String)
        Responde(Acepta, Acepta, Lee(Textos))
        Ventana.btnCalcularDet.PerformClick()
        Assert.Contains(WindowsApplication1.My.Resources.processOK, Textos)

        Dim Ame As New AMENormal
        Assert.True(Ame.OpenRead(Ventana.txtAMEResDet.Text))
        Assert.Equal(3, Ame.NumScenarios)
        Assert.Equal("Escenario 1", Ame.ScenarioName(1))
        Assert.Equal(0.5 - 1 / (5 + (700 / 3.0 - 100) / 200 * 20), Ame.Frequency(1), 6)
        Dim Tirantes(3) As Double
        For i As Integer = 1 To 3
            Tirantes(i) = Ame.GetIntensityGRN(i, 1, 1).Zhi
        Next
        Assert.True(0 < Tirantes(1) And Tirantes(1) < Tirantes(2) And Tirantes(2) < Tirantes(3))
        Assert.True(Ame.GetIntensityGRN(3, 2, 1).Zhi > 0)
        Ame.Close()
        Assert.True(Ventana.NumericUpDown1.Enabled)
        Assert.Equal(3D, Ventana.NumericUpDown1.Maximum)
        ' The deepest cells of scenario 1, then the fastest ones, take the top colour of the map.
        Dim Rojo As Integer = Drawing.Color.Red.ToArgb()
        Dim Pinta As Func(Of Boolean) = Function() Enumerable.Range(0, Ventana.picMapa.Width).Any(Function(x) Enumerable.Range(0, Ventana.picMapa.Height).Any(Function(y) CType(Ventana.picMapa.Image, Drawing.Bitmap).GetPixel(x, y).ToArgb() = Rojo))
        Assert.True(Pinta())
        Ventana.VelMedia_rbtn.Checked = True
        Assert.True(Pinta())
        Libera(Ventana)
    End Sub

    ''' <summary>Rational method on the steady sample project, with one rain scenario per value of Milimetros.</summary>
    Private Shared Function PreparaRacional(ByVal Ventana As Form1, ParamArray Milimetros() As Double) As String
        Dim Proyecto As String = Prepara(Ventana, "Permanente")
        Dim Carpeta As String = Path.GetDirectoryName(Proyecto)
        Ventana.MetRacional_btn.Checked = True
        Ventana.txtAMEDet.Text = Lluvia(Carpeta, TipoAmenaza.AME, Milimetros)
        Ventana.txtFNDet.Text = NumeroDeCurva(Carpeta)
        Ventana.txtTopo.Text = Topografia(Carpeta)
        Ventana.txtCauces.Text = Cauce(Carpeta)
        Ventana.txtCuencas.Text = CuencaShp(Carpeta)
        Return Proyecto
    End Function

    ' Rain, curve numbers, topography, river bed and basin give the slope, the unit hydrograph and
    ' one flow per rain scenario, which HEC-RAS turns into the result.
    <Fact>
    Public Sub RationalFlowsFollowTheRainThroughTheUnitHydrograph()
        Dim Ventana As Form1 = AbreVentana()
        Dim Proyecto As String = PreparaRacional(Ventana, 100, 200)

        Dim Pendiente As New List(Of String)
        Dim Hidrograma As New List(Of Double)
        Dim Textos As New List(Of String)
        Responde(Acepta, Acepta, Lee(Pendiente), Sub(Forma)
                                                     Dim Unitario As HidrogramaUnitario_Form = CType(Forma, HidrogramaUnitario_Form)
                                                     Dim Tr As Double = CDbl(Unitario.Tr_tbx.Text)
                                                     Unitario.Tp_tbx.Text = "1.5"
                                                     Hidrograma.AddRange({Tr, CDbl(Unitario.Tb_tbx.Text), Unitario.Hidrograma_zed.GraphPane.CurveList(0).Points(1).X})
                                                     Unitario.Tb_tbx.Text = CStr(Hidrograma(1) + 1)
                                                     Hidrograma.Add(CDbl(Unitario.Tr_tbx.Text))
                                                     Unitario.AceptarHidro_btn.PerformClick()
                                                 End Sub, Lee(Textos))
        Ventana.btnCalcularDet.PerformClick()
        Assert.Contains(WindowsApplication1.My.Resources.processOK, Textos)
        ' 80 m of fall over 4 segments of 0.01° (1057 m) of longitude at latitude 18.09.
        Assert.Equal(20 / 1057.5, CDbl(Pendiente(2)), 3)
        Assert.Equal(1.5 + Hidrograma(0), Hidrograma(1), 9)
        Assert.Equal(1.5, Hidrograma(2))
        Assert.Equal(Hidrograma(0) + 1, Hidrograma(3), 9)
        Assert.Contains("Tb: " & (Hidrograma(1) + 1), Ventana.ParametrosHidro)

        ' Same basin and hydrograph, so the flows keep the ratio of the SCS runoffs of 10 and 20 cm
        ' of rain at curve number 80.
        Dim Flujo() As String = File.ReadAllLines(Path.ChangeExtension(Proyecto, ".f01"))
        Dim Fila As String = Flujo(Array.FindIndex(Flujo, Function(l) l.StartsWith("River Rch & RM=")) + 1)
        Dim Gastos() As Double = {Val(Mid(Fila, 1, 8)), Val(Mid(Fila, 9, 8))}
        Dim Escurrimiento As Func(Of Double, Double) = Function(P) (P - 508 / 80 + 5.08) ^ 2 / (P + 2032 / 80 - 20.32)
        Assert.Equal(Escurrimiento(20) / Escurrimiento(10), Gastos(1) / Gastos(0), 3)
        Dim Ame As New AMENormal
        Assert.True(Ame.OpenRead(Ventana.txtAMEResDet.Text))
        Assert.Equal({"Lluvia 1", "Lluvia 2"}, {Ame.ScenarioName(1), Ame.ScenarioName(2)})
        Ame.Close()
        Libera(Ventana)
    End Sub

    ''' <summary>HEC-HMS method on a copy of the unsteady sample project, with a rain file of two storms.</summary>
    Private Shared Function PreparaHms(ByVal Ventana As Form1) As String
        Dim Proyecto As String = Prepara(Ventana, "NoPermanente")
        Dim Carpeta As String = Path.GetDirectoryName(Proyecto)
        Ventana.MetHMS_btn.Checked = True
        Ventana.txtAMEHMSDet.Text = Lluvia(Carpeta, TipoAmenaza.AME, 100, 200)
        Ventana.txtProjHMSDet.Text = ProyectoHms(Carpeta)
        Ventana.txtCorridaHMSDet.Text = "Corrida 1"
        Ventana.txtDuracionHMSDet.Text = "2"
        For Each Caja As TextBox In {Ventana.txtPPrecip10Det, Ventana.txtPPrecip20Det, Ventana.txtPPrecip30Det, Ventana.txtPPrecip40Det, Ventana.txtPPrecip50Det, Ventana.txtPPrecip60Det, Ventana.txtPPrecip70Det, Ventana.txtPPrecip80Det, Ventana.txtPPrecip90Det, Ventana.txtPPrecip100Det}
            Caja.Text = "10"
        Next
        Return Proyecto
    End Function

    ' One inflow point: the HEC-HMS control, run and grid files, the rain grid and the batch files
    ' are written, and HEC-RAS is set to read the HEC-HMS results; HEC-HMS itself is a Windows
    ' batch run that this machine cannot start, so the run stops there.
    <Fact>
    Public Sub HmsRunRewritesItsFilesUpToTheBatchFiles()
        Dim Ventana As Form1 = AbreVentana()
        Dim Proyecto As String = PreparaHms(Ventana)
        Dim Hms As String = Path.GetDirectoryName(Proyecto)
        ' A run that the run file does not hold ends the calculation with its message.
        Ventana.txtCorridaHMSDet.Text = "Corrida 9"
        Dim Textos As New List(Of String)
        Responde(Acepta, Lee(Textos))
        Ventana.btnCalcularDet.PerformClick()
        Assert.Contains(WindowsApplication1.My.Resources.noRunFile, Textos)
        Assert.True(Ventana.btnCalcularDet.Enabled)
        Ventana.txtCorridaHMSDet.Text = "Corrida 1"
        Responde(Acepta)
        Assert.Throws(Of FileNotFoundException)(Sub() Ventana.btnCalcularDet.PerformClick())

        Dim Control() As String = File.ReadAllLines(Path.Combine(Hms, "Control_1.control"))
        Assert.Equal({"Control: Control 1", "     Start Date: 1 February 2014", "     End Date: 11 February 2014", "     Time Interval: 60"}, {Control(0), Control(5), Control(7), Control(9)})
        Assert.Contains("     DSS File: " & Hms & "\Cuenca.dss", File.ReadAllLines(Path.Combine(Hms, "Cuenca.run")))
        Dim Grid() As String = File.ReadAllLines(Path.Combine(Hms, "Cuenca.grid"))
        Assert.Equal({"     DSS File: " & Hms & "\Escenario1.dss", "     Pathname: /SHG//PRECIP/01FEB2014:0100/01FEB2014:0548//"}, {Grid(9), Grid(10)})
        Assert.Equal("Compute(""Corrida 1"")", File.ReadAllLines(Path.Combine(Hms, "Compute.script"))(2))
        Assert.Contains("hec-hms.cmd -s " & Hms & "\Compute.script", File.ReadAllText(Path.Combine(Hms, "Compute.bat")))
        Assert.Contains("asc2dssGrid.exe in=Escenario1_Duracion10_Precipitacion10.asc dss=Escenario1.dss DTYPE=PER-CUM DUNITS=MM path=/SHG//PRECIP/01FEB2014:0100/01FEB2014:0548//", File.ReadAllText(Path.Combine(Hms, "ExeAsc2Dss1.bat")))
        ' A tenth of the 100 mm of storm 1, on 1000 m cells from the rain grid's corner in UTM.
        Dim Ascii() As String = File.ReadAllLines(Path.Combine(Hms, "Escenario1_Duracion10_Precipitacion10.asc"))
        Assert.Equal("cellsize      1000", Ascii(4))
        Assert.Equal({"10"}, Ascii(6).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries).Distinct())
        Assert.Contains("Simulation Date=01FEB2014,01:00,11FEB2014,01:00", File.ReadAllText(Path.ChangeExtension(Proyecto, ".p01")))
        Dim Flujo() As String = File.ReadAllLines(Path.ChangeExtension(Proyecto, ".u01"))
        Assert.Contains("DSS File=" & Hms & "\Cuenca.dss", Flujo)
        Assert.Contains("DSS Path=//Salida/FLOW/01FEB2014/1HOUR/RUN:Corrida 1/", Flujo)
        Libera(Ventana)

        ' A 270-day storm: the first tenth ends on day 28 of the run, 28 February.
        Ventana = AbreVentana()
        Hms = Path.GetDirectoryName(PreparaHms(Ventana))
        Ventana.txtDuracionHMSDet.Text = "270"
        Responde(Acepta)
        Assert.Throws(Of FileNotFoundException)(Sub() Ventana.btnCalcularDet.PerformClick())
        Assert.Equal("     Pathname: /SHG//PRECIP/01FEB2014:0100/28FEB2014:0100//", File.ReadAllLines(Path.Combine(Hms, "Cuenca.grid"))(10))
        Libera(Ventana)
    End Sub

    ' Several inflow points: the table lists the HEC-RAS flow boundaries and offers the HEC-HMS
    ' elements; saved and opened again, each boundary then reads its element's flow.
    <Fact>
    Public Sub InflowTableLinksBoundariesToHmsElements()
        Dim Ventana As Form1 = AbreVentana()
        Dim Proyecto As String = PreparaHms(Ventana)
        Dim Flujo As New List(Of String)(File.ReadAllLines(Path.ChangeExtension(Proyecto, ".u01")))
        For Each Estacion As String In {"200", "300"}
            Flujo.InsertRange(Flujo.FindLastIndex(Function(l) l.StartsWith("Boundary Location=")),
                              {"Boundary Location=Rio Ejemplo     ,Tramo 1         ," & Estacion & "     ,        ,                ,                ,                ",
                               "Interval=1HOUR", "Lateral Inflow Hydrograph= 3 ", "       5       5       5", "DSS Path=", "Use DSS=False", "Use Fixed Start Time=False",
                               "Fixed Start Date/Time=,", "Is Critical Boundary=False", "Critical Boundary Flow="})
        Next
        File.WriteAllLines(Path.ChangeExtension(Proyecto, ".u01"), Flujo)

        Ventana.Pto2HMS_btn.Checked = True
        Dim Tabla As DataGridView = Ventana.DataGridView2oMasPtos
        Assert.Equal(3, Tabla.Rows.Count)
        Assert.Equal({"Rio Ejemplo", "Tramo 1", "200"}, {CStr(Tabla.Rows(1).Cells(0).Value), CStr(Tabla.Rows(1).Cells(1).Value), Trim(CStr(Tabla.Rows(1).Cells(2).Value))})
        Assert.Equal({"W100", "J1"}, Ventana.DataGridViewComboBoxSubbasin.Items.Cast(Of String)())
        For Each Fila As DataGridViewRow In Tabla.Rows
            Fila.Cells(3).Value = If(Fila.Index = 0, "W100", "J1")
        Next
        Dim Guardado As String = Temporal(".dat")
        Responde(EligeArchivo(Guardado))
        Ventana.SalvarProyectoToolStripMenuItem.PerformClick()
        Libera(Ventana)

        Ventana = AbreVentana()
        Tabla = Ventana.DataGridView2oMasPtos
        Responde(EligeArchivo(Guardado))
        Ventana.AbrirToolStripButton.PerformClick()
        Assert.True(Ventana.PtosEntradaQ_gbx.Enabled)
        Assert.Equal({"400", "200", "300"}, Tabla.Rows.Cast(Of DataGridViewRow)().Select(Function(f) CStr(f.Cells(2).Value)))

        Responde(Acepta)
        Assert.Throws(Of FileNotFoundException)(Sub() Ventana.btnCalcularDet.PerformClick())
        Dim Reescrito() As String = File.ReadAllLines(Path.ChangeExtension(Proyecto, ".u01"))
        Assert.Equal({"DSS Path=//W100/FLOW/01FEB2014/1HOUR/RUN:Corrida 1/", "DSS Path=//J1/FLOW/01FEB2014/1HOUR/RUN:Corrida 1/", "DSS Path=//J1/FLOW/01FEB2014/1HOUR/RUN:Corrida 1/"}, Reescrito.Where(Function(l) l.StartsWith("DSS Path=")))
        Libera(Ventana)
        File.Delete(Guardado)
    End Sub

    ' A rain file of flows (hazard Caudal) sets the range of scenarios to run.
    <Fact>
    Public Sub ScenarioRangeComesFromTheRainFile()
        Dim Ventana As Form1 = AbreVentana()
        Ventana.txtAMEHMSDet.Text = Lluvia(Path.GetTempPath(), TipoAmenaza.Caudal, 10, 20, 30)
        Assert.Equal({1D, 3D, 1D, 3D}, {Ventana.nudEscInicial.Value, Ventana.nudEscInicial.Maximum, Ventana.nudEscFinal.Minimum, Ventana.nudEscFinal.Value})
        Libera(Ventana)
    End Sub

    ' One empty required box per method gives its message; a rating curve that cannot be read gives
    ' its own message, and from the command line the messages go to the log.
    <Fact>
    Public Sub MissingInputIsReportedForEachMethod()
        Dim Ventana As Form1 = AbreVentana()
        Dim Proyecto As String = Prepara(Ventana, "Permanente")
        Dim Curva As String = Path.ChangeExtension(Proyecto, ".qtr")
        File.WriteAllText(Curva, "tres" & vbCrLf)
        Ventana.txtCurvaGasto.Text = Curva
        Ventana.txtDuracionHMSDet.Text = "dos"
        For Each Caja As TextBox In Ventana.TableLayoutPanel1.Controls.OfType(Of TextBox)()
            Caja.Text = If(Caja Is Ventana.txtPPrecip50Det, "diez", "10")
        Next
        Dim Casos As New Dictionary(Of RadioButton, String()) From {
            {Ventana.MetHidrometrico_btn, {WindowsApplication1.My.Resources.noDeterminedNumberScenarios, WindowsApplication1.My.Resources.errorsReadingQTR}},
            {Ventana.MetRacional_btn, {WindowsApplication1.My.Resources.noCauceSelected}},
            {Ventana.MetHMS_btn, {WindowsApplication1.My.Resources.noRunSpecified, WindowsApplication1.My.Resources.durationNotInteger, WindowsApplication1.My.Resources.rainDistribTableIncomplete}}}
        For Each Caso In Casos
            Caso.Key.Checked = True
            Dim Textos As New List(Of String)
            Responde(Lee(Textos))
            Ventana.btnCalcularDet.PerformClick()
            For Each Mensaje As String In Caso.Value
                Assert.Contains(Textos, Function(t) t.Contains(Mensaje & vbNewLine))
            Next
        Next

        ModGeneral.NomFileLog = ""
        ModGeneral.RunCom = True
        Try
            Ventana.btnCalcularDet.PerformClick()
        Finally
            ModGeneral.RunCom = False
        End Try
        Assert.Contains(WindowsApplication1.My.Resources.noRunSpecified, File.ReadAllText(Path.Combine(Path.GetDirectoryName(Proyecto), "LogCom.log")))
        Libera(Ventana)
    End Sub

    ' HEC-RAS fails after the checks (its geometry is gone): the errors go to Errores.err beside the result.
    <Fact>
    Public Sub FailedRunWritesItsErrorsBesideTheResult()
        Dim Ventana As Form1 = AbreVentana()
        Dim Proyecto As String = PreparaHidrometrico(Ventana, 2)
        Dim Textos As New List(Of String)
        Responde(Acepta, Sub(Dialogo)
                             File.Delete(Path.ChangeExtension(Proyecto, ".g01"))
                             Acepta(Dialogo)
                         End Sub, Lee(Textos))
        Ventana.btnCalcularDet.PerformClick()
        Dim Errores As String = Path.GetDirectoryName(Proyecto) & "\Errores.err"
        Assert.Contains(Textos, Function(t) t.Contains(WindowsApplication1.My.Resources.seeFile & Errores))
        Assert.Equal(New RecursosIdiomas().ErrorSteadyFlowAnalysis, File.ReadAllLines(Path.Combine(Path.GetDirectoryName(Proyecto), "Errores.err"))(0))
        Assert.False(File.Exists(Ventana.txtAMEResDet.Text))
        Libera(Ventana)
    End Sub

    ' Every layer box on: country, rain points, curve-number extent, topography, river bed and its
    ' gauge point, basin and HEC-RAS extent are drawn.
    <Fact>
    Public Sub MapDrawsTheChosenLayers()
        Dim Ventana As Form1 = AbreVentana()
        Dim Carpeta As String = Path.GetDirectoryName(Prepara(Ventana, "Permanente"))
        Ventana.MetRacional_btn.Checked = True
        Ventana.txtAMEDet.Text = Lluvia(Carpeta, TipoAmenaza.AME, 100)
        Ventana.txtFNDet.Text = NumeroDeCurva(Carpeta)
        Ventana.txtTopo.Text = Topografia(Carpeta)
        Ventana.txtCauces.Text = Cauce(Carpeta)
        Ventana.txtCuencas.Text = CuencaShp(Carpeta)
        Ventana.txtPolPaisDet.Text = Ventana.txtCuencas.Text
        For Each Capa As CheckBox In {Ventana.optDibPaisDet, Ventana.optDibZonaDet, Ventana.optDibFNDet, Ventana.optDibTopo, Ventana.optDibCauce, Ventana.optDibCuenca, Ventana.optDibPtos, Ventana.optDibTopoDet}
            Capa.Checked = True
        Next
        Ventana.cmdDibujarPend.PerformClick()
        Dim Mapa As Drawing.Bitmap = CType(Ventana.picMapa.Image, Drawing.Bitmap)
        Dim Colores As New HashSet(Of Integer)
        For x As Integer = 0 To Mapa.Width - 1
            For y As Integer = 0 To Mapa.Height - 1
                Colores.Add(Mapa.GetPixel(x, y).ToArgb())
            Next
        Next
        For Each Color As Drawing.Color In {Drawing.Color.Fuchsia, Drawing.Color.Aqua, Drawing.Color.Blue}
            Assert.Contains(Color.ToArgb(), Colores)
        Next
        Assert.True(Colores.Count > 6)
        Libera(Ventana)
    End Sub

    ' Cancel asks first, and No lets the run go on. Yes, clicked with the pointer while the
    ' rational run reads its rain scenarios, ends the run with no result and tells the user; the
    ' window can then calculate again.
    <Fact>
    Public Sub CancelAsksThenStopsTheRun()
        Dim Ventana As Form1 = AbreVentana()
        Ventana.btnCancelarDet.Enabled = True
        Responde(Lee(New List(Of String), DialogResult.No))
        Ventana.btnCancelarDet.PerformClick()
        Assert.True(Ventana.btnCancelarDet.Enabled)

        PreparaRacional(Ventana, Enumerable.Repeat(100.0, 20).ToArray())
        Dim Hidrograma As Action(Of Form) = Sub(Forma) CType(Forma, HidrogramaUnitario_Form).AceptarHidro_btn.PerformClick()
        Dim Textos As New List(Of String)
        Responde(Acepta, Acepta, Lee(New List(Of String)), Hidrograma, Lee(New List(Of String), DialogResult.Yes), Lee(Textos))
        Dim Reloj As New Timer With {.Interval = 1}
        AddHandler Reloj.Tick, Sub()
                                   If Not Ventana.lblAvances.Text.StartsWith(WindowsApplication1.My.Resources.scenario) Then Exit Sub
                                   Reloj.Stop()
                                   Dim Centro As Drawing.Point = Ventana.btnCancelarDet.PointToScreen(New Drawing.Point(Ventana.btnCancelarDet.Width \ 2, Ventana.btnCancelarDet.Height \ 2))
                                   Process.Start("xdotool", "mousemove --sync " & Centro.X & " " & Centro.Y & " click 1").WaitForExit(10000)
                               End Sub
        Reloj.Start()
        Ventana.btnCalcularDet.PerformClick()
        Reloj.Dispose()
        Assert.Contains(WindowsApplication1.My.Resources.processCanceled, Textos)
        Assert.False(File.Exists(Ventana.txtAMEResDet.Text))
        Assert.True(Ventana.btnCalcularDet.Enabled)

        Responde(Acepta, Acepta, Lee(New List(Of String)), Hidrograma, Lee(Textos))
        Ventana.btnCalcularDet.PerformClick()
        Assert.Contains(WindowsApplication1.My.Resources.processOK, Textos)
        Assert.True(File.Exists(Ventana.txtAMEResDet.Text))
        Libera(Ventana)
    End Sub

    ' The 2-D solver on a 12 × 10 grid of about 10 m cells over a gentle slope, fed at one cell.
    <Fact>
    Public Sub Flood2DSpreadsASourceAndWritesTheMaximumDepth()
        Dim Malla As New GridHeader(12, 10, -99.0, -98.999, 18.0, 18.0009, 0, 0)
        Dim Solver As New Flood2D
        Solver.Z = Solver.GeneraTopoLinealX(Malla, 100, 100)
        ReDim Solver.q(12, 10)
        Solver.q(2, 5) = 0.01
        Solver.g = 9.81
        Assert.Empty(Solver.ComputeFlood(Malla, 0, 60, 40, 0.03, 100, 80))
        Assert.True(Solver.MaxH.GetZ(2, 5) > 0)
        Assert.True(Solver.MaxH.GetZ(4, 5) > 0)
        Assert.Equal(0.0F, Solver.MaxH.GetZ(12, 1))
        Assert.Equal(12, Solver.VelocidadActual().Nx)
        Dim Maximos As New ModGRN
        Assert.Equal("", Maximos.ReadGRNFromFile(Path.Combine(Path.GetDirectoryName(GetType(Flood2D).Assembly.Location), "Zona de estudio Maximos.grd")))
        Assert.Equal(Solver.MaxH.GetZ(2, 5), Maximos.GetZ(2, 5))

        ' The same solver again, on a 4 × 4 grid: the wet cells of the first run are gone.
        Dim Chica As New GridHeader(4, 4, -99.0, -98.9997, 18.0, 18.0003, 0, 0)
        Solver.Z = Solver.GeneraTopoLinealX(Chica, 100, 100)
        ReDim Solver.q(4, 4)
        Solver.q(2, 2) = 0.01
        Assert.Empty(Solver.ComputeFlood(Chica, 0, 60, 40, 0.03, 100, 80))
        Assert.True(Solver.MaxH.GetZ(2, 2) > 0)

        ' The parabola's ends stand at Zini and its vertex in the middle of the x range.
        Dim Parabola As ModGRN = Solver.GeneraTopoParabolaX(Malla, 100, 1000)
        Assert.Equal(100.0, Parabola.GetZ(1, 1), 3)
        Assert.Equal(100.0, Parabola.GetZ(12, 1), 3)
        Assert.InRange(Parabola.GetZ(6, 1), 99.7, 99.8)
    End Sub

End Class
