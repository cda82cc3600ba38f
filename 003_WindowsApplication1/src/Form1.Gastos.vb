' Computes discharges for flood scenarios in three ways: running the hydrologic model in the HMS
' folder on rainfall grids scaled ten ways per scenario, a rational-style estimate that integrates
' runoff over one basin polygon using a channel slope and a unit hydrograph, or splitting a
' discharge curve into equal intervals. LeeCurvaGastos sets the shared CurvaGasto, which
' DibujaCurvaGasto plots and CalculaGastosHidrometrico slices, so the curve must be read before
' either runs. The calculations run on the UI thread and refresh ProgressBar2 and lblAvances
' through Application.DoEvents, which is also where the cancel button takes effect. CreaASCII and
' DefineCellSizeSHG build the grid text files the model route converts.
Imports System.IO
Imports WELTEZO.FileTypes
Imports Crisis.Geometry
Imports Crisis.Graph2
Imports WELTEZO.RandomFunctions
Imports WELTEZO.MetadatosCAPRA
Imports WELTEZO.HECRAS
Imports WELTEZO.HazardGrid
Imports WELTEZO.MiniGraph

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles one scenario. For each of ten percentages it writes a scaled ASCII rainfall grid and
    ''' converts it into a DSS file through a generated batch file. For scenarios after the first it
    ''' points the grid file at that DSS file, and then it runs Compute.bat. Each external step is
    ''' started with wait enabled, so the steps run strictly one after another.
    ''' </summary>
    Public Sub CalculaGastosHMS(ByVal HMSFolder As String, ByVal GridHMSFile As String, ByVal AMELluvia As AMENormal, ByRef GridHMSName As String, _
                                ByVal Escenario As Integer, _
                              ByVal LluviaDSSPath1 As String, ByVal LluviaDSSPath2 As String, ByVal LluviaDSSPath3 As String, ByVal LluviaDSSPath4 As String, _
                              ByVal LluviaDSSPath5 As String, ByVal LluviaDSSPath6 As String, ByVal LluviaDSSPath7 As String, ByVal LluviaDSSPath8 As String, _
                              ByVal LluviaDSSPath9 As String, ByVal LluviaDSSPath10 As String, _
                              ByRef msg As ArrayList, ByVal numFinalScenario As Integer)
        '-----------------------------------------------------------------------------------------------------------------------------------------
        Dim MsgAuxiliar As New ArrayList
        Dim IntensidadGRN As ModGRN       'Grid activo de intensidad para el escenario en cuestión
        Dim PorEscala As Double           'Porcentaje de escala del grid al valor de la precipitación central
        Dim ArchASCII As String
        Dim ArchDSS As String = ""
        Dim RutaDSS As String = ""
        Dim ProcessComplete As Boolean = False

        AMELluvia.OpenRead(txtAMEHMSDet.Text)
        AMELluvia.ReadScenario(Escenario)
        Dim grid As GridHeader = AMELluvia.GetOnlyScenarioGridHeader(Escenario)

        ProgressBar2.Value = Escenario - 1
        lblAvances.Text = My.Resources.scenario & " " & Escenario & "/" & numFinalScenario
        Application.DoEvents()

        'Barre 10 veces (para cada escala calculada)
        For Indice As Integer = 1 To 10
            ' Each index pairs one percentage text box with one DSS path; for example, Indice 3
            ' reads txtPPrecip30Det and LluviaDSSPath3. A non-numeric text box makes CDbl throw
            ' and ends the call.
            Select Case Indice
                Case 1
                    PorEscala = CDbl(Me.txtPPrecip10Det.Text)
                    RutaDSS = LluviaDSSPath1
                Case 2
                    PorEscala = CDbl(Me.txtPPrecip20Det.Text)
                    RutaDSS = LluviaDSSPath2
                Case 3
                    PorEscala = CDbl(Me.txtPPrecip30Det.Text)
                    RutaDSS = LluviaDSSPath3
                Case 4
                    PorEscala = CDbl(Me.txtPPrecip40Det.Text)
                    RutaDSS = LluviaDSSPath4
                Case 5
                    PorEscala = CDbl(Me.txtPPrecip50Det.Text)
                    RutaDSS = LluviaDSSPath5
                Case 6
                    PorEscala = CDbl(Me.txtPPrecip60Det.Text)
                    RutaDSS = LluviaDSSPath6
                Case 7
                    PorEscala = CDbl(Me.txtPPrecip70Det.Text)
                    RutaDSS = LluviaDSSPath7
                Case 8
                    PorEscala = CDbl(Me.txtPPrecip80Det.Text)
                    RutaDSS = LluviaDSSPath8
                Case 9
                    PorEscala = CDbl(Me.txtPPrecip90Det.Text)
                    RutaDSS = LluviaDSSPath9
                Case 10
                    PorEscala = CDbl(Me.txtPPrecip100Det.Text)
                    RutaDSS = LluviaDSSPath10
            End Select
            'Escala el grid al valor correspondiente (Se crea IntensidadGRN que es una variable auxiliar)
            IntensidadGRN = AMELluvia.GetIntensityGRN(Escenario, 1, 1)
            ' The text box holds a percentage, so an entry of 50 scales every intensity by 0.5.
            IntensidadGRN.Escala(PorEscala / 100)
            'Se crea ascii

            ArchASCII = CreaASCII(IntensidadGRN, Escenario, Indice, PorEscala, HMSFolder)
            'Se crea nombre de .dss
            ArchDSS = "Escenario" & Escenario & ".dss"
            'Se crea .bat que llama a asc2dssGrid.exe en la carpeta de HMS
            Dim ntemp As Integer = FreeFile()
            ' The "cd" line is needed because ArchASCII and ArchDSS are bare file names that
            ' resolve only inside HMSFolder.
            FileOpen(ntemp, HMSFolder & "\ExeAsc2Dss" & Indice & ".bat", OpenMode.Output)
            PrintLine(ntemp, "cd """ + HMSFolder + """")
            PrintLine(ntemp, "asc2dssGrid.exe in=" & ArchASCII & " dss=" & ArchDSS & " DTYPE=PER-CUM DUNITS=MM path=" & RutaDSS)
            FileClose(ntemp)
            ' Shell with Wait set to True blocks until the batch file ends. The loop that follows
            ' keeps polling until no process with that name is listed.
            Dim b As Integer = Shell(HMSFolder + "\ExeAsc2Dss" & Indice & ".bat", vbHide, True)
            Dim vecProcess As Process()
            Do
                vecProcess = System.Diagnostics.Process.GetProcessesByName("asc2dssGrid.exe")
            Loop While vecProcess.Length > 0

        Next

        ' Scenario 1 leaves the grid file as it is. For later scenarios the whole file is read
        ' into memory and then rewritten in place.
        If Escenario <> 1 Then
            Dim g As New StreamReader(GridHMSFile)
            Dim Vector As New ArrayList
            Do While Not g.EndOfStream
                Vector.Add(g.ReadLine())
            Loop
            g.Close()
            Dim ind_therain_params As IO.StreamWriter = New IO.StreamWriter(GridHMSFile)
            For i As Integer = 0 To Vector.Count - 1
                ' A line whose first 34 characters equal "Grid: " plus the name marks the block.
                ' The sixth line after it is replaced with the DSS file path, and every line,
                ' changed or not, is written back.
                If Mid(CStr(Vector(i)), 1, 34) = "Grid: " & GridHMSName Then
                    Vector(i + 6) = "     DSS File: " & HMSFolder & "\" & ArchDSS
                End If
                ind_therain_params.WriteLine(CStr(Vector(i)))
            Next
            ind_therain_params.Close()
        End If

        Dim hmsEXE As Integer
        lblAvances.Text = My.Resources.iniciaHecHms & " (" & My.Resources.scenario & " " & Escenario & "/" & numFinalScenario & ")"
        Application.DoEvents()
        ' This must come last, after all ten DSS files and the grid file are up to date, because
        ' the model reads them.
        hmsEXE = Shell(HMSFolder + "\Compute.bat", vbHide, True)


    End Sub
    ''' <summary>
    ''' Estimates one peak discharge per rainfall scenario for the first basin record. It derives an
    ''' equivalent channel slope from the topography, gets Kirpich Tc and unit-hydrograph times,
    ''' lets the user confirm both, and then sums runoff over grid points inside the basin. It
    ''' returns Nothing, with a message in msg, when a dialog is cancelled or the slope is not
    ''' numeric.
    ''' </summary>
    Public Function CalculaGastosRacional(ByRef msg As ArrayList, ByVal limiteSimulaciones As Integer) As DatosEscenario()

        Dim MsgAuxiliar As New ArrayList

        Dim MuestraAlerta As Boolean = False
        ' The flag is cleared at the start so a cancel from an earlier run does not affect this
        ' one.
        varBoolCancelarProceso = False

        Dim escenario As Integer
        Dim AMELluvia As New AMENormal
        Dim SuperGrid As GridHeader

        AMELluvia.OpenRead(txtAMEDet.Text)
        ' FactorN is loaded here and read point by point in the scenario loop.
        FactorN.ReadGRNFromFile(txtFNDet.Text)

        Dim LimTopo As New ModTopo
        Dim Alt_Pto As Double
        Dim Alt_AUp As Single
        Dim PendienteTramo As Single
        Dim PtoAUp As New Shape
        Dim PtUTMAup As New PointType
        Dim PtUTMAbj As New PointType

        Dim lineaTmp As ArrayList = LimTopo.IniciaTopo(txtTopo.Text)

        Dim Cauces As New Shape
        Dim Cuencas As New Shape

        Dim RegCauce As DBFRecord
        Dim RegCuencas As DBFRecord

        Cauces.OpenRead(txtCauces.Text)
        Cuencas.OpenRead(txtCuencas.Text)

        ' Only record 1 is processed, because the loop below runs to NumRegistroConAME = 1. Record
        ' counts other than one only add warnings.
        If Cauces.NumRecords <> 1 Then
            MsgAuxiliar.Add(My.Resources.warningBedShape)
        End If
        If Cuencas.NumRecords <> 1 Then
            MsgAuxiliar.Add(My.Resources.warningBasinShape)
        End If

        Dim campoX_Int, campoY_Int, campoArea_Int As Integer

        campoX_Int = Cauces.GetFieldIndex("PuntoX")
        campoY_Int = Cauces.GetFieldIndex("PuntoY")
        campoArea_Int = Cuencas.GetFieldIndex("AREA")

        Dim GastoAcumulador As Double

        ' The array is sized by the basin count, but only the slot for the processed record is
        ' written.
        Dim Gasto(Cuencas.NumRecords) As Double
        Dim Area_Draindm2 As Single

        Dim NumRegistroConAME As Integer = 1

        Dim PtosProy(1) As PointType

        PtosProy(1) = New PointType
        Dim numSimulaciones As Integer = AMELluvia.NumScenarios
        If AMELluvia.NumScenarios > limiteSimulaciones Then numSimulaciones = limiteSimulaciones

        ' Scenarios use indices 1 to numSimulaciones, and slot 0 is never filled.
        Dim Escenarios(numSimulaciones) As DatosEscenario


        'Barre todos los shapes (cauces y cuencas)
        For NumRegistroShape As Integer = 1 To NumRegistroConAME

            Cauces.LeeRecordSHP(NumRegistroShape)
            Cuencas.LeeRecordSHP(NumRegistroShape)

            RegCauce = Cauces.RecordDBF
            PtosProy(1).x = RegCauce.Valor(campoX_Int)
            PtosProy(1).y = RegCauce.Valor(campoY_Int)
            Dim LongitudCauce As Double = 0
            Dim SumaLongRaizPend As Double = 0
            Dim Alt_AUpDouble As Double

            'OBTENGO EL PTO AUP
            Dim Tramo_Int, PtoIni As Integer
            Dim ConvencionSignos As Integer

            Alt_AUpDouble = LimTopo.SacaAltitud(Cauces.RecordSHP.GetPoint(1), TipoInterpolacion.BICUADRATIC)
            Dim Alt_ADn As Double = LimTopo.SacaAltitud(Cauces.RecordSHP.GetPoint(Cauces.RecordSHP.NumPoints), TipoInterpolacion.BICUADRATIC)

            ' The walk starts at whichever end of the channel is higher and steps toward the other
            ' end. ConvencionSignos is +1 when point 1 is the higher end and -1 when the last
            ' point is.
            If LimTopo.SacaAltitud(Cauces.RecordSHP.GetPoint(1), TipoInterpolacion.BICUADRATIC) > LimTopo.SacaAltitud(Cauces.RecordSHP.GetPoint(Cauces.RecordSHP.NumPoints), TipoInterpolacion.BICUADRATIC) Then
                Tramo_Int = 1
                PtoIni = Cauces.RecordSHP.NumPoints
                ConvencionSignos = 1
                PtUTMAbj = Cauces.RecordSHP.GetPoint(1)
            Else
                Tramo_Int = Cauces.RecordSHP.NumPoints
                PtoIni = 1
                ConvencionSignos = -1
                PtUTMAbj = Cauces.RecordSHP.GetPoint(Cauces.RecordSHP.NumPoints)
            End If

            ' A point outside the topography gives NaN. That only adds a warning and does not stop
            ' the run.
            Alt_AUp = LimTopo.SacaAltitud(PtUTMAbj, TipoInterpolacion.BICUADRATIC)
            If Double.IsNaN(Alt_AUp) Then
                MsgAuxiliar.Add(My.Resources.pointOutTopo & PtUTMAbj.x.ToString & ", " & PtUTMAbj.y.ToString)
            End If

            Dim Longitud As Single = 0

            ' The loop starts one point past the starting end and moves in the direction set above
            ' until it reaches PtoIni.
            For IndicePtoCauce As Integer = Tramo_Int + ConvencionSignos To PtoIni Step ConvencionSignos

                PtUTMAup = Cauces.RecordSHP.GetPoint(IndicePtoCauce)
                Alt_Pto = LimTopo.SacaAltitud(PtUTMAup, TipoInterpolacion.BICUADRATIC)
                If Double.IsNaN(Alt_Pto) Then
                    MsgAuxiliar.Add(My.Resources.pointOutTopo & PtUTMAup.x.ToString & ", " & PtUTMAup.y.ToString)
                End If
                ' Longitud holds the distance built up since the last closed reach, and it resets
                ' to 0 each time a reach closes.
                Longitud = PointType.DistanceKm(PtUTMAbj, PtUTMAup) * 1000 + Longitud

                ' A reach closes only where the point is lower than the last accepted altitude, so
                ' PendienteTramo is always positive and its square root is defined. Flat or rising
                ' points only add their length, and that length is spread over the next drop.
                If ((Alt_AUp > Alt_Pto) Or (IndicePtoCauce = PtoIni And Alt_AUp > Alt_Pto)) Then

                    PendienteTramo = (Alt_AUp - Alt_Pto) / Longitud

                    SumaLongRaizPend = Longitud / Math.Sqrt(PendienteTramo) + SumaLongRaizPend
                    LongitudCauce = Longitud + LongitudCauce

                    Alt_AUp = Alt_Pto
                    Longitud = 0

                End If

                PtUTMAbj = PtUTMAup

            Next

            ' Each reach is weighted by length over the square root of its slope. For example, two
            ' 100 m reaches with slopes 0.04 and 0.01 give 500 + 1000 = 1500, and (200 / 1500)^2 ≈
            ' 0.0178.
            Dim PendienteCauce As Double = (LongitudCauce / SumaLongRaizPend) ^ 2

            Dim PendienteCauceString As String = PendienteCauce.ToString

            ' The computed slope is offered for editing. Cancelling or entering text that is not a
            ' number ends the whole calculation with Nothing.
            If InputClass.InputBox(My.Resources.lblSlopeForm, My.Resources.lblSlope, PendienteCauceString) = DialogResult.OK Then
                If IsNumeric(PendienteCauceString) Then
                    PendienteCauce = CDbl(PendienteCauceString)
                Else
                    msg.Add(My.Resources.errorsSlope)
                    Return Nothing
                End If
            Else
                msg.Add(My.Resources.errorsSlope)
                Return Nothing
            End If

            RegCuencas = Cuencas.RecordDBF

            Area_Draindm2 = CSng(RegCuencas.Valor(campoArea_Int))

            '-------------------------------------------------------------------------------------------------
            'CALCULO DE GASTO TC KIRPICH
            '-------------------------------------------------------------------------------------------------
            Dim Tc_KirpichResultado As Double
            ' Kirpich Tc uses the total reach length and the slope as confirmed by the user.
            Tc_KirpichResultado = 0.0003245 * (LongitudCauce / Math.Sqrt(PendienteCauce)) ^ 0.77

            '-------------------------------------------------------------------------------------------------
            'CALCULO DE GASTO TC GIANDOTTI 3.6 * TC = L /(Vm*1000). El 3.6 es para pasar de segundos a horas 
            '-------------------------------------------------------------------------------------------------
            Dim Tc_TemperaturaSResultado As Double
            Dim Tc_TemperaturadSM0_7Resultado As Double
            Dim Tc_GiandottiResultado As Double
            Dim Tc_ClarkResultado As Double
            Tc_TemperaturaSResultado = ((4 * Math.Sqrt(Area_Draindm2)) + (1.5 * LongitudCauce / 1000)) / ((0.8 * Math.Sqrt(324))) / 60
            Tc_TemperaturadSM0_7Resultado = 1.44 * (LongitudCauce * 0.6 * PendienteCauce) ^ 0.467 / 60
            Tc_GiandottiResultado = 1.1410000000000002 * LongitudCauce ^ 0.5 * (PendienteCauce * 100) ^ (-1 / 3) / 60
            Tc_ClarkResultado = 258.69 * LongitudCauce ^ 0.8 * 2.306593633342465 / (1900 * (PendienteCauce * 100) ^ 0.5) / 60

            'TC para el pico del hidrograma unitario -------------------------------------------------------------
            Dim Tp_Horas, Tc_Horas, Tb_Horas, Tr_Horas As Double

            Tc_Horas = Tc_KirpichResultado
            ' Up to an area of 250, Tp = 1.1·Tc; above it, Tp = √Tc + 0.6·Tc. Then Tr = 1.67·Tp
            ' and Tb = 2.67·Tp. For example, Tc = 1 with area 100 gives Tp = 1.1, Tr ≈ 1.84 and Tb
            ' ≈ 2.94.
            If Area_Draindm2 <= 250 Then
                Tp_Horas = Tc_Horas / 2 + 0.6 * Tc_Horas
            Else
                Tp_Horas = Math.Sqrt(Tc_Horas) + 0.6 * Tc_Horas
            End If
            Tr_Horas = 1.67 * Tp_Horas
            Tb_Horas = Tp_Horas + Tr_Horas


            Dim HidrogramaUnitario As New HidrogramaUnitario_Form

            HidrogramaUnitario.CargaTiempos(Tc_Horas, Tp_Horas, Tr_Horas, Tb_Horas)
            HidrogramaUnitario.DialogoHidrograma()

            ' The values typed in the dialog replace the computed ones, and Tb in particular sets
            ' the discharge below. A non-numeric entry makes CDbl throw.
            If HidrogramaUnitario.Continuar Then
                Tp_Horas = CDbl(HidrogramaUnitario.Tp_tbx.Text)
                Tr_Horas = CDbl(HidrogramaUnitario.Tr_tbx.Text)
                Tb_Horas = CDbl(HidrogramaUnitario.Tb_tbx.Text)
                Tc_Horas = CDbl(HidrogramaUnitario.Tc_tbx.Text)
            Else
                msg.Add(My.Resources.errorsHydrogram)
                Return Nothing
            End If

            'Guarda los parámetros hidrológicos
            ParametrosHidro = _
                "Hydrological Parameters" & vbCrLf & _
                "  Mean Slope: " & PendienteCauce & vbCrLf & _
                "  Unitary Hidrograph" & vbCrLf & _
                "    Tp: " & Tp_Horas.ToString & vbCrLf & _
                "    Tc: " & Tc_Horas.ToString & vbCrLf & _
                "    Tb: " & Tb_Horas.ToString & vbCrLf & _
                "    Tr: " & Tr_Horas.ToString & vbCrLf

            Me.ProgressBar2.Visible = True
            Me.ProgressBar2.Value = 0
            Me.ProgressBar2.Maximum = numSimulaciones

            For Escenario = 1 To numSimulaciones
                AMELluvia.ReadScenario(Escenario)

                Escenarios(Escenario) = New DatosEscenario
                Escenarios(Escenario).Nombre = AMELluvia.ScenarioName(Escenario)
                Escenarios(Escenario).Frec = AMELluvia.Frequency(Escenario)

                SuperGrid = AMELluvia.CurrentScenarioGridHeader

                ProgressBar2.Value = Escenario
                lblAvances.Text = My.Resources.scenario & Escenario & " / " & AMELluvia.NumScenarios
                Application.DoEvents()

                ' A scenario is skipped only when none of the four basin bound coordinates falls
                ' within the grid's ranges. It still keeps its name and frequency, and its Gasto
                ' stays 0.
                If Not (SuperGrid.InsideX(Cuencas.Bounds.Xmin) Or SuperGrid.InsideX(Cuencas.Bounds.Xmax) Or _
                        SuperGrid.InsideY(Cuencas.Bounds.Ymin) Or SuperGrid.InsideY(Cuencas.Bounds.Ymax)) Then
                    Continue For
                End If

                'PRECIPITACIÓN
                Dim NC As Short = 10
                ' The integration grid is the rainfall grid when its cells are no larger than one
                ' hundredth of the basin box. Otherwise it is a 10×10 grid over the box. For
                ' example, a 5000 × 4000 box gives 200000 per cell, so 1000 × 1000 rain cells lead
                ' to the 10×10 grid.
                Dim AreaSHP As Double = Cuencas.Bounds.Ancho / NC * Cuencas.Bounds.Alto / NC
                Dim AreaIntRef As Double = SuperGrid.Dx * SuperGrid.Dy
                Dim IntRefGrid As New GridHeader
                If AreaIntRef <= AreaSHP Then
                    IntRefGrid = SuperGrid.SuperClon()
                Else
                    IntRefGrid = New GridHeader(NC, NC, Cuencas.Bounds)
                End If

                Dim DGasto As Double  ' para discretizar en gastos integrados sobre la cuenca - no un gasto puntual
                Dim SumatoriaEntrada As Double = 0

                'Busca la intensidad en la cuenca y realiza la sumatoria del vector de entrada
                'para obtener el gasto máximo

                For iy As Integer = 1 To IntRefGrid.Ny

                    For ix As Integer = 1 To IntRefGrid.Nx

                        'Algoritmos del Mix
                        Dim Ptomin As New PointType
                        Ptomin = IntRefGrid.GetCoordinates(ix, iy)
                        Dim IntMed, Nminutos As Double
                        IntMed = 0
                        Nminutos = 0

                        ' Only points that lie inside both the basin polygon and the rainfall grid
                        ' add to the sum.
                        If Cuencas.RecordSHP.InsideShapePolygon(Ptomin) And SuperGrid.InsideGrid(Ptomin) Then

                            'Realiza la sumatoria para cada punto de entrada que está dentro de la cuenca
                            Dim Intensidad As Double = 0
                            Dim Nmanning As Double = 0

                            Intensidad = AMELluvia.GetIntensidad(Escenario, 1, 1, Ptomin) / 10
                            Nmanning = FactorN.GetZValue(Ptomin)

                            'SI LA Sy - 508/Nmanning + 5.08 ES MENOR QUE 0 EL GASTO ES CERO DE OTRA FORMA APLICAMOS LA FORMULA DEL SCS
                            If Nmanning >= 6 Then
                                If Intensidad - 508 / Nmanning + 5.08 > 0 Then
                                    DGasto = (Intensidad - 508 / Nmanning + 5.08) ^ 2 / (Intensidad + 2032 / Nmanning - 20.32)
                                Else
                                    DGasto = 0
                                End If

                                ' Each point's depth is divided by 100 and multiplied by the area
                                ' of one integration cell, so the sum becomes a volume over the
                                ' basin.
                                SumatoriaEntrada = DGasto / 100 * (IntRefGrid.AltoEnMetros / IntRefGrid.Ny) * (IntRefGrid.AnchoEnMetros / IntRefGrid.Nx) + SumatoriaEntrada
                            End If

                        End If

                    Next ix

                Next iy

                ' A triangular hydrograph with base Tb holds the volume V when its peak is 2V /
                ' Tb. The factor 3600 turns hours into seconds.
                Gasto(NumRegistroShape) = (SumatoriaEntrada * 2) / (3600 * Tb_Horas)
                Escenarios(Escenario).Gasto = (SumatoriaEntrada * 2) / (3600 * Tb_Horas)

            Next

        Next

        Return Escenarios

    End Function

    ''' <summary>
    ''' Builds scenarios by cutting the X range of CurvaGasto into equal intervals, capped at
    ''' limiteSimulaciones. Each scenario gets the interval's midpoint as its discharge and a
    ''' frequency taken from the curve's Y values at the interval's two ends.
    ''' </summary>
    Public Function CalculaGastosHidrometrico(ByVal limiteSimulaciones As Integer) As DatosEscenario()

        Dim NumEstados As Integer = CInt(Me.txtNumEscenarios.Text)
        If NumEstados > limiteSimulaciones Then NumEstados = limiteSimulaciones
        Dim Escenarios(NumEstados) As DatosEscenario
        Dim numIntervalos As Integer
        Dim anchoIntervalo As Double

        'variables para los datos de entrada y salida de cada escenario
        Dim XIni, XFin, YIni, YFin As Double
        Dim PtoGasto As Double

        numIntervalos = NumEstados
        ' For example, with Xmin 0, Xmax 100 and 4 scenarios, each interval is 25 wide, and
        ' scenario 2 covers 25 to 50 with a discharge of 37.5.
        anchoIntervalo = (CurvaGasto.Xmax - CurvaGasto.Xmin) / numIntervalos


        For i As Integer = 1 To numIntervalos
            Escenarios(i) = New DatosEscenario

            XIni = CurvaGasto.Xmin + (i - 1) * anchoIntervalo
            XFin = XIni + anchoIntervalo

            PtoGasto = (XIni + XFin) / 2
            Escenarios(i).Gasto = PtoGasto
            Escenarios(i).Nombre = "Escenario " & i

            ' The frequency is the difference of the reciprocals of Y. For example, Y(25) = 5 and
            ' Y(50) = 20 give 0.2 − 0.05 = 0.15. A Y of zero at either end makes the division
            ' non-finite.
            YIni = 1 / CurvaGasto.GetY(XIni)
            YFin = 1 / CurvaGasto.GetY(XFin)
            Escenarios(i).Frec = YIni - YFin

        Next

        Return Escenarios
    End Function


    ''' <summary>
    ''' Clears every curve on the ZedGraph pane and draws CurvaGasto alone, then rescales the axes
    ''' to fit it.
    ''' </summary>
    Public Sub DibujaCurvaGasto()

        Dim I As Integer

        ZedFis.GraphPane.CurveList.Clear()

        ' CurvaGasto numbers its points from 1, while ZedGraph takes 0-based arrays, so each point
        ' shifts down by one.
        Dim X(CurvaGasto.NumPuntos - 1) As Double
        Dim Y(CurvaGasto.NumPuntos - 1) As Double
        Dim LineItem As ZedGraph.LineItem

        'crea matrices de X e Y
        For I = 1 To CurvaGasto.NumPuntos
            X(I - 1) = CurvaGasto.X(I)
            Y(I - 1) = CurvaGasto.Y(I)
        Next

        LineItem = ZedFis.GraphPane.AddCurve("", X, Y, CurvaGasto.Color, ZedGraph.SymbolType.Square)
        ZedFis.RestoreScale(ZedFis.GraphPane)

    End Sub
    ''' <summary>
    ''' Reads a count followed by that many X, Y pairs. On success it replaces and redraws
    ''' CurvaGasto. An empty returned list means success, and on any read error the list holds one
    ''' message.
    ''' </summary>
    Private Function LeeCurvaGastos(ByVal NomArch As String) As ArrayList

        Dim Msg As New ArrayList
        Dim X() As Double
        Dim Y() As Double
        Dim num As Integer

        Dim ntemp As Integer = FreeFile()
        Try

            FileOpen(ntemp, NomArch, OpenMode.Input)

            'primer renglon
            Input(ntemp, num)
            ' The arrays hold num + 1 items, and slot 0 stays 0 because reading starts at index 1.
            ReDim X(num), Y(num)

            'siguientes renglones
            For reng As Integer = 1 To num
                Input(ntemp, X(reng))
                Input(ntemp, Y(reng))
            Next

            FileClose(ntemp)

        Catch ex As Exception
            FileClose(ntemp)
            Msg.Add(My.Resources.errorsReadingQTR)
            Return Msg
        End Try

        CurvaGasto = New Curva(1, Color.BlueViolet)
        CurvaGasto.SetValues(X, Y, 0)

        DibujaCurvaGasto()

        Return Msg

    End Function
    ''' <summary>
    ''' The calculation runs on the UI thread and yields through Application.DoEvents, so this
    ''' handler runs inside that call. The exception propagates out of DoEvents (Form1's
    ''' ThreadException handler throws it again) and CalcularDetallada ends the run.
    ''' Answering No lets the run continue.
    ''' </summary>
    Private Sub CancelarDetallada(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelarDet.Click
        ' Manejador de eventos de Click
        If MsgBox("¿Realmente desea cancelar la ejecución?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        ' The button is disabled so it cannot be pressed again while the exception unwinds the
        ' run.
        Me.btnCancelarDet.Enabled = False
        Throw New Exception("Run cancelled by user")
    End Sub


    ''' <summary>
    ''' Starts the calculation for whichever tab is selected. Any other tab does nothing apart from
    ''' writing the log entry.
    ''' </summary>
    Private Sub Ejecutar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ejecutar.Click

        ' Manejador de eventos de Click
        Call AgregarDatoLog("[Inicio cálculo][0]")
        ' The calculation blocks this handler, so the timer can only tick during the DoEvents
        ' calls made inside it.
        Me.TimActualLog.Enabled = True
        If Me.TabControlInundacion.SelectedTab.Name = "TabPageSimplificada" Then
            Call Me.CalcularSimplificada(sender, e)
        ElseIf Me.TabControlInundacion.SelectedTab.Name = "TabPageDetallada" Then
            Call Me.CalcularDetallada(sender, e)
        End If

        Me.TimActualLog.Enabled = False
    End Sub

    Private Sub TimActualLog_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimActualLog.Tick

    End Sub

    ''' <summary>
    ''' End stops the process at once, without running the usual form closing events.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalirToolStripMenuItem.Click
        ' Manejador de eventos de Click
        End
    End Sub

    ''' <summary>
    ''' Writes the grid as an ASCII raster in the HMS folder and returns only its file name. The
    ''' lower-left corner comes from converting the grid origin with Hec.TransformaGEOaUTM, and the
    ''' cell size is snapped with DefineCellSizeSHG.
    ''' </summary>
    Public Function CreaASCII(ByVal Grid As ModGRN, ByVal Escenario As Integer, ByVal Indice As Integer, ByVal pprecip As Double, ByVal HMSFolder As String) As String

        Dim ColsTot As Integer
        Dim RowsTot As Integer
        Dim XLL As Double
        Dim YLL As Double
        Dim CellSize As Integer
        Dim CellSizeDeg As Double
        Dim AltoUTM As Double
        Dim AnchoUTM As Double
        Dim NumColAlto As Integer
        Dim NumColAncho As Integer
        Dim PtoUTM As New PointType
        Dim PtoGeo As New PointType
        Dim val As Double
        Dim Ncols As String
        Dim Nrows As String
        Dim CoordX As String
        Dim CoordY As String
        Dim Tamano As String
        Dim PtoPrueba As New PointType
        Dim ListaVal As New ArrayList
        Dim cadena As String = ""
        Dim ArchivoSalida As String

        PtoGeo.x = Grid.Xlo
        PtoGeo.y = Grid.Ylo
        PtoUTM = Hec.TransformaGEOaUTM(PtoGeo)
        XLL = PtoUTM.x
        YLL = PtoUTM.y
        ' Grid extents are multiplied by 111319.9 to be snapped and counted, and CellSizeDeg
        ' divides by the same factor to step through the grid in its own units.
        CellSize = DefineCellSizeSHG(Grid.Dx * 111319.9)
        CellSizeDeg = CellSize / 111319.9
        AltoUTM = Grid.Alto * 111319.9
        AnchoUTM = Grid.Ancho * 111319.9
        ' The counts are rounded up, so a partial cell still gets a column or row. For example, a
        ' width of 2500 with cells of 1000 gives 2.5, which becomes 3 columns.
        If Int(AnchoUTM / CellSize) = AnchoUTM / CellSize Then
            NumColAncho = Int(AnchoUTM / CellSize)
        Else
            NumColAncho = Int(AnchoUTM / CellSize) + 1
        End If
        If Int(AltoUTM / CellSize) = AltoUTM / CellSize Then
            NumColAlto = Int(AltoUTM / CellSize)
        Else
            NumColAlto = Int(AltoUTM / CellSize) + 1
        End If

        Ncols = CStr(NumColAncho)
        Nrows = CStr(NumColAlto)
        CoordX = CStr(XLL)
        CoordY = CStr(YLL)
        Tamano = CStr(CellSize)


        ' For example, Escenario 2, Indice 3 and 60 give
        ' "Escenario2_Duracion30_Precipitacion60.asc".
        ArchivoSalida = "Escenario" & Escenario & "_Duracion" & Indice * 10 & "_Precipitacion" & pprecip & ".asc"
        Dim num As Integer = FreeFile()
        FileOpen(num, HMSFolder & "\" & ArchivoSalida, OpenMode.Output)

        PrintLine(num, "ncols         " & Ncols)
        PrintLine(num, "nrows         " & Nrows)
        PrintLine(num, "xllcorner     " & CoordX)
        PrintLine(num, "yllcorner     " & CoordY)
        PrintLine(num, "cellsize      " & Tamano)
        PrintLine(num, "NODATA_value  -9999")

        ' Sampling starts at the centre of the top-left cell, because ASCII rasters list rows from
        ' north to south. Each row resets x and then moves y down by one cell.
        PtoPrueba.x = PtoGeo.x + CellSizeDeg / 2
        PtoPrueba.y = PtoGeo.y + CellSizeDeg * NumColAlto - CellSizeDeg / 2
        Dim col As Integer

        For fila As Integer = 1 To NumColAlto
            For col = 1 To NumColAncho
                val = Grid.GetZValue(PtoPrueba)
                cadena = cadena & val & " "
                PtoPrueba.x = PtoPrueba.x + CellSizeDeg
            Next
            PrintLine(num, cadena)
            cadena = ""
            PtoPrueba.x = PtoGeo.x + CellSizeDeg / 2
            PtoPrueba.y = PtoPrueba.y - CellSizeDeg
        Next
        ' FileClose with no argument closes every file opened this way, not only num.
        FileClose()

        Return ArchivoSalida

    End Function

    ''' <summary>
    ''' Snaps a size to the steps 10, 20, 50, 100, 200, 500, 1000, 2000, 5000 and 10000. Each size
    ''' goes to the largest step not above it, except that anything up to and including 20 gives 10.
    ''' For example, 150 gives 100 and 20 gives 10. NaN fails every test and returns 0.
    ''' </summary>
    Public Function DefineCellSizeSHG(ByVal InitialCellSize As Double) As Integer

        Dim TamanoCelda As Integer

        If InitialCellSize <= 20 Then
            TamanoCelda = 10
        ElseIf 20 <= InitialCellSize And InitialCellSize < 50 Then
            TamanoCelda = 20
        ElseIf 50 <= InitialCellSize And InitialCellSize < 100 Then
            TamanoCelda = 50
        ElseIf 100 <= InitialCellSize And InitialCellSize < 200 Then
            TamanoCelda = 100
        ElseIf 200 <= InitialCellSize And InitialCellSize < 500 Then
            TamanoCelda = 200
        ElseIf 500 <= InitialCellSize And InitialCellSize < 1000 Then
            TamanoCelda = 500
        ElseIf 1000 <= InitialCellSize And InitialCellSize < 2000 Then
            TamanoCelda = 1000
        ElseIf 2000 <= InitialCellSize And InitialCellSize < 5000 Then
            TamanoCelda = 2000
        ElseIf 5000 <= InitialCellSize And InitialCellSize < 10000 Then
            TamanoCelda = 5000
        ElseIf 10000 <= InitialCellSize Then
            TamanoCelda = 10000
        End If

        Return TamanoCelda

    End Function

    ''' <summary>
    ''' Formats a time in hours as a four-digit "HHMM" string, with the hour taken modulo 24. For
    ''' example, 26.5 gives "0230".
    ''' </summary>
    Public Function FormatoHoraHMS(ByVal Tiempo As Double) As String

        Dim Hora As Integer
        Dim Minuto As Integer
        Dim CadHora As String
        Dim CadMin As String

        ' Removing whole multiples of 24 keeps the hour between 0 and 23 for non-negative input.
        Hora = Int(Tiempo) - Int(Tiempo / 24) * 24
        ' Assigning the Double to an Integer rounds it, and that rounding is what can produce 60.
        Minuto = (Tiempo - Int(Tiempo)) * 60
        ' Minutes that round up to 60 carry into the next hour: 9.995 gives "1000".
        If Minuto = 60 Then
            Minuto = 0
            Hora = (Hora + 1) Mod 24
        End If

        If Hora < 10 Then
            CadHora = "0" & CStr(Hora)
        Else
            CadHora = CStr(Hora)
        End If

        If Minuto < 10 Then
            CadMin = "0" & CStr(Minuto)
        Else
            CadMin = CStr(Minuto)
        End If
        Return CadHora & CadMin

    End Function

End Class
