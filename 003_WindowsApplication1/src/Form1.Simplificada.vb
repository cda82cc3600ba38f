' Checks the inputs of a simplified flood run, turns a rainfall hazard grid into a flood-depth
' hazard grid, and draws the extents of the inputs on a map. A Calcular click first runs Validar,
' which opens each input to test it and returns a list of messages; only an empty list lets
' Inunda_Simplificado start. That routine reads the friction grid into the form's FactorN, then
' the topography and each rainfall scenario. It turns the two rainfall values of every cell into
' runoff depths scaled by a factor chosen from the topography, and adds each finished scenario to
' the result file. Cancellation is shared through varBoolCancelarProceso, which the Cancelar
' handler sets and the cell loop polls after DoEvents. Drawing reads the same text boxes on its
' own, apart from any run.
Imports WELTEZO.FileTypes
Imports Crisis.Geometry
Imports WELTEZO.Randomfunctions
Imports WELTEZO.HazardGrid
Imports System.IO


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'PARTE 1: Definición de variables globales
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    '------------------------------------------------------------------
    'Variables Varias
    '------------------------------------------------------------------
    Public WithEvents F As Flood2D

    'Validar la información ingresada por el usuario
    Private Function Validar() As ArrayList
        ' Each failed check adds one message and checking goes on, so the caller gets every
        ' problem at once; an empty list means all four inputs passed.
        Dim SalidaCol As New ArrayList

        'Validar Arvo de Máxima Extensión
        If txtAME.Text.Length <= 0 Then
            SalidaCol.Add(My.Resources.noAMEselected)
        Else
            If My.Computer.FileSystem.FileExists(txtAME.Text) = False Then
                SalidaCol.Add(My.Resources.inexistentAME)
            Else
                ' The hazard file is opened only to test that it reads and that its hazard type is
                ' one of the two accumulated rainfall types; it is closed again and reopened by
                ' the run.
                Dim AME As New WELTEZO.HazardGrid.AMENormal
                If AME.OpenRead(txtAME.Text) = True Then
                    Select Case AME.HazardType
                        Case TipoAmenaza.Lluvia_Acumulada_24hrs, TipoAmenaza.Lluvia_Acumulada_6hrs
                        Case Else
                            SalidaCol.Add(My.Resources.AMEnotRainfall)
                    End Select
                    AME.Close()
                Else
                    SalidaCol.Add(My.Resources.errorsReadingAME)
                End If
            End If
        End If

        'Validar Mapa de Fricción
        If txtFN.Text.Length <= 0 Then
            SalidaCol.Add(My.Resources.noFNSelected)
        Else
            If My.Computer.FileSystem.FileExists(txtFN.Text) = False Then
                SalidaCol.Add(My.Resources.inexistentFN)
            Else
                Dim FN As New ModGRN(Enumeraciones.TipoVariable.Topografía)
                Dim Resultado As String
                Resultado = FN.ReadGRNFromFile(txtFN.Text)
                ' ReadGRNFromFile returns an empty string on success, otherwise error text that is
                ' appended to the message; on success the grid is cleared so the check keeps no
                ' data.
                If Resultado = "" Then
                    FN.Clear()
                Else
                    SalidaCol.Add(My.Resources.errorsReadingFN & Resultado)
                End If
            End If
        End If

        'Validar Archivo de Máxima Extensión de Resultado
        If txtAMERes.Text.Length <= 0 Then
            SalidaCol.Add(My.Resources.noResAMEFilename)
        Else
            ' Only the folder of the result file must exist, since the file itself is created by
            ' OpenWrite during the run.
            Dim Carp As String = System.IO.Path.GetDirectoryName(txtAMERes.Text)
            If System.IO.Directory.Exists(Carp) = False Then
                SalidaCol.Add(My.Resources.inexistentAMEPath)
            End If
        End If

        'Validar EF
        If txtMDE.Text.Length <= 0 Then
            SalidaCol.Add(My.Resources.noEFSelected)
        Else
            If My.Computer.FileSystem.FileExists(txtMDE.Text) = False Then
                SalidaCol.Add(My.Resources.inexistentEF)
            Else
                Dim Topo As New ModTopo
                Dim sol As ArrayList
                ' IniciaTopo returns a list of error strings, empty when the topography loaded;
                ' any strings are added after the heading message.
                sol = Topo.IniciaTopo(txtMDE.Text)
                If sol.Count = 0 Then
                Else
                    SalidaCol.Add(My.Resources.errorsReadingEF & ":")
                    SalidaCol.AddRange(sol)
                End If
            End If
        End If
        Return SalidaCol
    End Function

    Private Sub CalcularSimplificada(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalcular.Click
        '-----------------------------------------------------
        'Inunda Simplificado
        'Actualizado 23 de Mayo de 2011
        '-----------------------------------------------------

        Dim Validacion As ArrayList = Validar()
        Dim SalidaCade As String = ""
        If Validacion.Count > 0 Then
            ' Messages are joined one per line into a single critical dialog, and the run does not
            ' start.
            For k As Integer = 1 To Validacion.Count
                SalidaCade = SalidaCade & Validacion(k - 1).ToString & vbNewLine
            Next
            MsgBox(SalidaCade, MsgBoxStyle.Critical, My.Resources.simplifiedDataError)
            Exit Sub
        End If

        ' The run executes on the UI thread, so controls are disabled and only Cancelar can act
        ' while DoEvents pumps messages; all of them are restored below whatever the outcome.
        ToolStrip1.Enabled = False
        MenuStrip1.Enabled = False
        btnCalcular.Enabled = False
        btnCancelar.Enabled = True
        cmdDibujar.Enabled = False
        ProgressBar1.Visible = True
        ProgressBar2.Visible = True
        Validacion.Clear()
        Dim Solucion As ArrayList = Inunda_Simplificado()

        ' An empty result list means success; any message, a cancellation included, is reported as
        ' ending with errors.
        If Solucion.Count <= 0 Then
            If RunCom Then
                Me.PescaEventoHec(0, My.Resources.processOK)
            Else
                MessageBox.Show(My.Resources.processOK, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            ' Errores.err is placed in the result file's folder; OpenMode.Output replaces any
            ' earlier file, and each message becomes one line.
            Dim fileError As String = System.IO.Path.GetDirectoryName(txtAMERes.Text) + "\Errores.err"
            If RunCom Then
                Me.PescaEventoHec(0, My.Resources.processEndWithErrors + vbNewLine + My.Resources.seeFile + fileError)
            Else
                MessageBox.Show(My.Resources.processEndWithErrors + vbNewLine + My.Resources.seeFile + fileError, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Dim w As Integer = FreeFile()
            FileOpen(w, fileError, OpenMode.Output, OpenAccess.Write)
            For k As Integer = 1 To Solucion.Count
                PrintLine(w, Solucion(k - 1).ToString)
            Next
            FileClose(w)

        End If

        MenuStrip1.Enabled = True
        ToolStrip1.Enabled = True
        btnCalcular.Enabled = True
        btnCancelar.Enabled = False
        cmdDibujar.Enabled = True
        ProgressBar1.Visible = False
        ProgressBar2.Visible = False

    End Sub

    'Realizar el Proceso de Inundación Simplificado
    Private Function Inunda_Simplificado() As ArrayList
        Dim SalidaCol As New ArrayList
        ' The flag is cleared first so a cancel left from an earlier run does not stop this one.
        varBoolCancelarProceso = False

        'Lee el mapa de fricción
        FactorN.ReadGRNFromFile(txtFN.Text)

        'Leer las mallas de estudio
        Dim Topo As New ModTopo
        Dim Solucion As ArrayList = Topo.IniciaTopo(txtMDE.Text)

        'Detectar el tamaño de la celda de cálculo
        Dim Dx, Dy As Double
        ' The cell size for the neighbour scan comes from the first grid, in order, whose Dx or Dy
        ' is positive; if none is, the values of the last grid remain.
        For k As Integer = 1 To Topo.NumMallas
            Dx = Topo.GridHeader(k).Dx
            Dy = Topo.GridHeader(k).Dy
            If Dx > 0 Or Dy > 0 Then Exit For
        Next


        'Leer el Arc-Map de Máxima Extensión
        Dim AMEPrin As New WELTEZO.HazardGrid.AMENormal
        AMEPrin.OpenRead(txtAME.Text)
        AMEPrin.ReadScenario(1)
        ' The header of the first scenario's first grid supplies the metadata of the result file.
        Dim GrdHd As WELTEZO.FileTypes.GridHeader = AMEPrin.CurrentScenarioGridHeader(1, 1)

        'Crear la metadata del mapa resultante
        Dim Met1 As WELTEZO.MetadatosCAPRA.MetaDatosCAPRA
        Met1 = New WELTEZO.MetadatosCAPRA.MetaDatosCAPRA()
        Met1 = CreaMetadatos(TipoAmenaza.Inundación, GrdHd)
        Met1.Display(True)
        ' The result file uses the same 1 by 2 layout that each scenario below is built with, so
        ' the two computed values of a cell go to grids (1,1) and (1,2).
        Dim AMERes As New WELTEZO.HazardGrid.AMENormal(TipoAmenaza.Inundación, 1, 2, TipoDistribucion.NodeterminisTsunami_mida, Enumeraciones.TipoVariable.ProfundidadOleaje, Met1)

        'Abrir el ArcMap escritura
        AMERes.OpenWrite(txtAMERes.Text)

        'Ciclo para recorrer todos los escenarios
        Try
            ' The maximum is one above the scenario count, and the bar is filled to it after the
            ' loop.
            ProgressBar1.Maximum = AMEPrin.NumScenarios + 1
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            lblAvances.Visible = True
            For Esc As Integer = 1 To AMEPrin.NumScenarios

                lblAvances.Text = My.Resources.scenario & Esc & " / " & AMEPrin.NumScenarios
                My.Application.DoEvents()

                'Leer el escenario
                AMEPrin.ReadScenario(Esc)
                ' The header is read again for each scenario, so the cell loop follows that
                ' scenario's own extent.
                GrdHd = AMEPrin.CurrentScenarioGridHeader(1, 1)
                Dim Esce As New EscenarioNormal(1, 2, AMEPrin.Frequency(Esc), AMEPrin.ScenarioName(Esc), GrdHd, Enumeraciones.TipoVariable.ProfundidadOleaje)

                'Barrer celdas de la malla topo
                ProgressBar2.Visible = True
                ProgressBar2.Value = 0
                ProgressBar2.Maximum = GrdHd.Ny
                For i As Integer = 1 To GrdHd.Ny
                    For j As Integer = 1 To GrdHd.Nx

                        'Inicializa el sitio donde se va a trabajar
                        Dim CoordAME As PointType = GrdHd.GetCoordinates(j, i)
                        Dim A As Double, B As Double, F As Double, Hs As Double

                        'Calcula el valor puntual del AME Original
                        A = AMEPrin.GetIntensidad(Esc, 1, 1, CoordAME, Nothing)
                        B = AMEPrin.GetIntensidad(Esc, 1, 2, CoordAME, Nothing)

                        If A > 0 Then
                            '******************************************************
                            'Cálculo Completo
                            '******************************************************

                            A = A / 10
                            B = B / 10

                            'REF: Verificar si la celda está en la topografía
                            Dim ex As Boolean = True
                            Dim B_topo As Double = Topo.SacaAltitud(CoordAME, TipoInterpolacion.Lineal)
                            ' A NaN from SacaAltitud makes the cell zero for both values.
                            If Double.IsNaN(B_topo) Then ex = False

                            If ex = True Then

                                'REF: Cálculo de la fricción
                                F = Me.FactorN.GetZValue(CoordAME, TipoInterpolacion.Lineal)
                                ' Cells with friction below 6 get zero; the runoff formula divides
                                ' by F, so only positive F reaches it.
                                If F >= 6 Then
                                    Dim J1 As Byte
                                    ' CByte rounds to the nearest whole number; a value outside 0
                                    ' to 255 throws OverflowException, which the outer Catch
                                    ' reports, ending the run.
                                    J1 = CByte(B_topo)

                                    'REF: Verificar si es una celda de borde
                                    If B_topo <> 8 Then
                                        Dim CoordTopo As New PointType
                                        ' When the cell's own value is not 8, the 3 by 3
                                        ' neighbourhood one cell size away in each direction is
                                        ' sampled; the first neighbour equal to 8 sets J1 to 6 and
                                        ' both loops stop. For example, a cell of 10 beside an 8
                                        ' ends with Hs 1.2 instead of 1.
                                        For X As Double = -Dx To Dx Step Dx
                                            For y As Double = -Dy To Dy Step Dy
                                                CoordTopo.x = CoordAME.x + X
                                                CoordTopo.y = CoordAME.y + y
                                                Dim B_Topo2 As Double = Topo.SacaAltitud(CoordTopo, TipoInterpolacion.Lineal)
                                                If B_Topo2 = 8 Then
                                                    J1 = 6
                                                    Exit For
                                                End If
                                            Next y
                                            If J1 = 6 Then Exit For
                                        Next X
                                    End If

                                    'Calcular con la uniforme
                                    If A - (508 / F) + (5.08) > 0 Then A = CSng(((A - (508 / F) + (5.08)) ^ 2) / (A + (2032 / F) - 20.32)) Else A = 0
                                    ' Both lines apply the SCS curve-number runoff formula, with F
                                    ' as the curve number. The potential retention is S = 2540/F -
                                    ' 25.4 in centimetres, so 508/F - 5.08 is 0.2S and 2032/F -
                                    ' 20.32 is 0.8S. For example, with F = 80 and A = 10: S =
                                    ' 6.35, and (10 - 1.27)^2 / (10 + 5.08) ≈ 5.05 cm, which
                                    ' becomes 0.0505 m after the division by 100. CSng rounds the
                                    ' result to single precision. Rain up to 0.2S gives no runoff.
                                    If B - (508 / F) + (5.08) > 0 Then B = CSng(((B - (508 / F) + (5.08)) ^ 2) / (B + (2032 / F) - 20.32)) Else B = 0

                                    'Pasar de cm a m
                                    A = A / 100
                                    B = B / 100


                                    'Definir el valor de Hs
                                    Select Case J1
                                        Case 6
                                            Hs = 1.2
                                        Case 8
                                            Hs = 1.5
                                        Case 10
                                            Hs = 1
                                        Case 12
                                            Hs = 0
                                        Case Else
                                            Hs = 0
                                    End Select


                                    'Calcular A y B a partir de la profundidad
                                    A = A * Hs
                                    ' A J1 other than 6, 8, 10 or 12 gives Hs 0, so no depth.
                                    B = B * Hs
                                Else
                                    A = 0
                                    B = 0
                                End If
                            Else
                                A = 0
                                B = 0
                            End If
                        Else
                            A = 0
                            B = 0
                        End If

                        'REF: Colocar la frecuencia original en el mapa
                        Esce.mvarGrids(1, 1).SetZValue(j, i, A)
                        Esce.mvarGrids(1, 2).SetZValue(j, i, B)

                        'REF: Cancela el proceso
                        My.Application.DoEvents()
                        If varBoolCancelarProceso = True Then
                            Exit For
                        End If
                    Next

                    ' Progress updates sit in their own Try so an out-of-range Value cannot stop
                    ' the run.
                    Try
                        If varBoolCancelarProceso = True Then Exit For
                        ProgressBar2.Value = i
                    Catch ex As Exception
                    End Try
                Next

                'REF: Coloca el escenario en la malla de frecuencias
                ' A cancelled scenario, with only the cells reached before the stop computed, is
                ' not added, and the run ends reporting the cancellation.
                If varBoolCancelarProceso = True Then SalidaCol.Add(My.Resources.processCanceled) : Exit For
                ' Scenarios are appended in input order.
                AMERes.AddScenario(Esce)
                Try
                    If varBoolCancelarProceso = True Then Exit For
                    ProgressBar1.Value = Esc
                Catch ex As Exception
                End Try
            Next

            'Cierra el archivo asociado a los escenarios
            AMERes.Close()
            AMEPrin.Close()
            ProgressBar1.Value = ProgressBar1.Maximum
            ' After a cancellation the list holds processCanceled, so the caller does not report
            ' processOK.
            Return SalidaCol

        Catch Ex As Exception
            ' An exception is shown at once and also returned as one message, so the caller also
            ' writes Errores.err.
            AMERes.Close()
            AMEPrin.Close()
            If RunCom Then
                Me.PescaEventoHec(0, Ex.Message)
            Else
                MessageBox.Show(Ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            SalidaCol.Add(My.Resources.unexpectedError & Ex.Message)
            Return SalidaCol
        End Try

    End Function

    ''' <summary>
    ''' Only raises the flag; the running loop sees it at its next check after DoEvents.
    ''' </summary>
    Private Sub CancelarSimplificada(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        'Cancela el proceso de inundación simplificada
        varBoolCancelarProceso = True
        btnCancelar.Enabled = False
    End Sub

    Private Sub DibujarSimplificada(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDibujar.Click
        '******************************************************
        'Definir la caja que contiene todos los elementos a ser dibujados
        '******************************************************
        Dim Caja As BoundingBox = BoundingBox.Null()
        Dim topo2Draw As Boolean = False
        Dim Topo As New WELTEZO.FileTypes.ModTopo

        ' Each layer is loaded only when its option is checked; a load failure shows its errors
        ' and leaves that layer out of both the box and the drawing.
        If optDibFExp.Checked = True Then
            Dim Salida As ArrayList
            Salida = Topo.IniciaTopo(txtMDE.Text)
            If Salida.Count = 0 Then
                Caja.JoinWith(Topo.GeneralHeader.ToBoundingBox)
                topo2Draw = True
            Else
                topo2Draw = False
                MsgBox(String.Join(vbNewLine, Salida.ToArray()), MsgBoxStyle.Critical, My.Resources.errorsReadingTopo)
            End If
        End If

        Dim FN2Draw As Boolean = False
        If optDibFN.Checked = True Then
            ' Only the friction grid's header is read, which is enough for its extent.
            Dim Salida As String = FactorN.ReadValidateHeaderFromFile(txtFN.Text)
            If Salida = "" Then
                Caja.JoinWith(FactorN.MyGridHeader.ToBoundingBox)
                FN2Draw = True
            Else
                FN2Draw = False
                MsgBox(Salida, MsgBoxStyle.Critical, My.Resources.errorsReadingFN)
            End If
        End If

        Dim polPais2Draw As Boolean = False
        Dim Pais As New Shape
        If optDibPais.Checked = True Then
            ' The text "Empty" or a blank box counts as no file, and a shape that fails to open is
            ' skipped without a message.
            If txtPolPais.Text <> "Empty" And txtPolPais.Text <> "" Then
                If Pais.OpenRead(txtPolPais.Text) Then
                    polPais2Draw = True
                    Caja.JoinWith(Pais.Bounds)
                End If
            End If
        End If

        Dim Zona2Draw As Boolean = False
        Dim headerAME As New WELTEZO.FileTypes.GridHeader
        If optDibZona.Checked = True Then
            If txtAME.Text <> "Empty" And txtAME.Text <> "" And My.Computer.FileSystem.FileExists(txtAME.Text) = True Then
                Dim MyAME As New AMENormal
                MyAME.OpenRead(txtAME.Text)
                MyAME.ReadScenario(1)
                ' The simulation zone is taken from the first scenario's first grid.
                headerAME = MyAME.CurrentScenarioGridHeader(1, 1)
                MyAME.Close()
                Caja.JoinWith(headerAME.ToBoundingBox)
            End If
        End If


        '******************************************************
        'Definir la clase GPicMapa de dibujo y mostrar la imagen
        '******************************************************
        Dim NB As Crisis.Geometry.BoundingBox = Caja.AjustaZoom(picMapa.Width, picMapa.Height)
        GPicMapa = New Crisis.Graph2.GraficaWELTEZO(NB, picMapa.Width, picMapa.Height, Color.White, Me.Font)


        'REF: Dibujar la topografía
        If optDibFExp.Checked = True And topo2Draw = True Then
            ' Each topography grid is drawn as its own translucent rectangle.
            Dim Col As Color = Color.FromArgb(64, 0, 64, 0)
            For k As Integer = 1 To Topo.NumMallas
                Dim head As WELTEZO.FileTypes.GridHeader = Topo.GridHeader(k)
                GPicMapa.DibujaRectangulo(head.Xlo, head.Ylo, head.Xhi, head.Yhi, Col)
            Next
        End If


        'REF: Dibujar la malla de coeficiente de Manning
        If optDibFN.Checked = True And FN2Draw = True Then
            Dim Col As Color = Color.FromArgb(32, 255, 0, 0)
            Dim head As WELTEZO.FileTypes.GridHeader = FactorN.MyGridHeader
            GPicMapa.DibujaRectangulo(head.Xlo, head.Ylo, head.Xhi, head.Yhi, Col)
        End If


        'REF: Dibujar el país
        If polPais2Draw = True And optDibPais.Checked = True Then
            GPicMapa.DibujaShape(Pais, New System.Drawing.Pen(Color.Fuchsia))
        End If

        'REF: Dibujar los puntos de la zona de simulación
        If optDibZona.Checked = True Then
            For d As Integer = 1 To headerAME.Nx
                For j As Integer = 1 To headerAME.Ny
                    Dim Coord As PointType = headerAME.GetCoordinates(d, j)
                    GPicMapa.DibujaCirculo(Coord.x, Coord.y, Color.Fuchsia, 2)
                Next
            Next
        End If

        ' The picture box is refreshed before the drawn image is copied to it.
        picMapa.Refresh()
        GPicMapa.DibujaAPictureBox(picMapa)
        My.Application.DoEvents()
    End Sub

End Class
