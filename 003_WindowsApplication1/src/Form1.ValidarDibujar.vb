' Checks the inputs of the detailed calculation and draws a preview map of them in picMapa.
' ValidarHidro checks the fields of each checked method option (MetHMS_btn, MetRacional_btn,
' MetHidrometrico_btn), then the result file, the HEC-RAS project and the output choice. It
' gathers every problem as a resource message and sets MetodoDet, which both HEC-RAS
' initialisations receive. DibujarDetallada first opens each layer whose option is checked and
' unions its extent into one bounding box. Only then does it build GPicMapa over that box and draw
' the layers in a fixed order, ending with the result grid when AmeCalculado is set.
Imports System.IO

Imports Crisis.Graph2
Imports Crisis.Geometry

Imports WELTEZO.HazardGrid
Imports WELTEZO.FileTypes
Imports WELTEZO.FileTypes.Enumeraciones

Imports WELTEZO.HECRAS
Imports WELTEZO.MetadatosCAPRA

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "MODULE LEVEL VARIABLES"

#End Region

#Region "CONTROLS"

#End Region

#Region "FUNCTIONS CALLED BY micontrol (calculation by detailed method)"

    '****************************************************************************************************
    '
    ' SECTION GROUPING ALL FUNCTIONS USED BY MICROCONTROL
    '
    '
    '****************************************************************************************************

#Region "GENERAL FUNCTIONS"

    '--------------------------------------------------------------------------------------
    '
    ' Function which returns all errors made when selecting the necessary data for the
    ' calculations on the GUI form. Returns an empty arraylist when everything is alright
    '
    '--------------------------------------------------------------------------------------
    Private Function ValidarHidro() As ArrayList

        ' Each check below adds its own message and carries on instead of returning early, so one
        ' call reports every problem at once.
        Dim Errores As New ArrayList

        '------------------------------------------
        ' HIDROGRAMA DE SALIDA
        If MetHMS_btn.Checked Then

            ' MetodoDet is set here and read again later in this function and in DibujarDetallada,
            ' where it is passed to Hec.Inicializa and decides whether a scenario count is read
            ' from the HMS rain file.
            MetodoDet = "HMS"

            '**************  VALIDACIÓN DE INPUTS PARA CALCULO POR HMS ****************
            If Not txtAMEHMSDet.Text.Length > 0 Then
                Errores.Add(My.Resources.noAMEselected)
            Else
                ' The checks are nested so the file is only opened once the box is non-empty and
                ' the path exists, and each failure stage adds exactly one message.
                If Not My.Computer.FileSystem.FileExists(txtAMEHMSDet.Text) Then
                    Errores.Add(My.Resources.inexistentAME)
                Else
                    ' Only rain hazards of type GridHMS or AME are accepted; a file that opens but
                    ' has another hazard type is reported, and a file that cannot be opened gets a
                    ' separate read error.
                    Dim AMERain As New AMENormal
                    If AMERain.OpenRead(txtAMEHMSDet.Text) Then
                        If AMERain.HazardType <> TipoAmenaza.GridHMS And AMERain.HazardType <> TipoAmenaza.AME Then
                            Errores.Add(My.Resources.AMEnotRainfall)
                        End If
                        AMERain.Close()
                    Else
                        Errores.Add(My.Resources.errorsReadingAME)
                    End If
                End If
            End If

            If Not txtProjHMSDet.Text.Length > 0 Then
                Errores.Add(My.Resources.noHecHmsSelected)
            Else
                If Not My.Computer.FileSystem.FileExists(txtProjHMSDet.Text) Then
                    Errores.Add(My.Resources.inexistentHecHms)
                Else
                    'Check that no numbers are in the path, since HMS can't read it if this is the case

                    Dim path As String = My.Computer.FileSystem.GetParentPath(txtProjHMSDet.Text)
                    ' The basin, grid and run files checked below must sit in the same folder as
                    ' the project and share its base name, e.g. C:\hms\cuenca.hms needs
                    ' C:\hms\cuenca.basin, C:\hms\cuenca.grid and C:\hms\cuenca.run.
                    Dim nombre As String = System.IO.Path.GetFileNameWithoutExtension(txtProjHMSDet.Text)
                    '-------------------
                    Dim pos, pos2 As Integer
                    ' A space anywhere in the whole project path, folder or file name, is reported
                    ' once.
                    pos = InStr(txtProjHMSDet.Text, " ")
                    pos2 = 0
                    Dim devolver As Boolean = False
                    Dim cont As Integer = 0
                    ' Tries the digits 0 to 9 in turn and stops at the first backslash followed
                    ' directly by that digit. A folder or file name starting with a digit, as in
                    ' C:\1cuenca\a.hms, therefore adds a single message however many such names
                    ' there are.
                    Do Until devolver Or cont = 10
                        pos2 = InStr(txtProjHMSDet.Text, "\" & cont)
                        If pos2 <> 0 Then
                            Errores.Add(My.Resources.HMSPathContainsNumbers)
                            devolver = True
                        End If
                        cont = cont + 1
                    Loop
                    If pos <> 0 Then
                        Errores.Add(My.Resources.HMSPathContainsSpaces)
                    End If
                    '-----------------------------

                    If Not My.Computer.FileSystem.FileExists(path & "\" & nombre & ".basin") Then
                        Errores.Add(My.Resources.inexistentBasinHms)
                    End If
                    If Not My.Computer.FileSystem.FileExists(path & "\" & nombre & ".grid") Then
                        Errores.Add(My.Resources.inexistentGridHms)
                    End If
                    If Not My.Computer.FileSystem.FileExists(path & "\" & nombre & ".run") Then
                        Errores.Add(My.Resources.inexistentRunHms)
                    End If

                End If
            End If

            ' The run name is only checked for being non-empty; nothing here matches it against
            ' the .run file.
            If Not txtCorridaHMSDet.Text.Length > 0 Then Errores.Add(My.Resources.noRunSpecified)
            If Not txtDuracionHMSDet.Text.Length > 0 Then
                Errores.Add(My.Resources.noDurationSpecified)
            Else
                ' Text that is not a number, or a number with a positive fractional part, is
                ' rejected. "6.5" gives 6.5 - 6 = 0.5 and is flagged, while "6" gives 0 and passes.
                ' Int rounds down, so "-6.5" gives -6.5 - (-7) = 0.5 and is flagged too.
                If Not IsNumeric(txtDuracionHMSDet.Text) OrElse (CDbl(txtDuracionHMSDet.Text) - CDbl(Int(txtDuracionHMSDet.Text))) > 0 Then Errores.Add(My.Resources.durationNotInteger)
            End If

            If txtPPrecip10Det.Text.Length <= 0 Or txtPPrecip20Det.Text.Length <= 0 Or txtPPrecip30Det.Text.Length <= 0 Or _
                 txtPPrecip40Det.Text.Length <= 0 Or txtPPrecip50Det.Text.Length <= 0 Or txtPPrecip60Det.Text.Length <= 0 Or _
                 txtPPrecip70Det.Text.Length <= 0 Or txtPPrecip80Det.Text.Length <= 0 Or txtPPrecip90Det.Text.Length <= 0 Or _
                 txtPPrecip100Det.Text.Length <= 0 Then
                Errores.Add(My.Resources.rainDistribTableIncomplete)
            ElseIf Not {txtPPrecip10Det, txtPPrecip20Det, txtPPrecip30Det, txtPPrecip40Det, txtPPrecip50Det, txtPPrecip60Det, txtPPrecip70Det, txtPPrecip80Det, txtPPrecip90Det, txtPPrecip100Det}.All(Function(Caja) IsNumeric(Caja.Text)) Then
                ' A box that does not hold a number leaves the table as incomplete as an empty one.
                Errores.Add(My.Resources.rainDistribTableIncomplete)
            Else
                ' Reached only when all ten percentage boxes hold numbers, so the CDbl conversions
                ' below are applied only to numeric text.
                Dim suma As Double
                suma = CDbl(txtPPrecip10Det.Text) + CDbl(txtPPrecip20Det.Text) + CDbl(txtPPrecip30Det.Text) + _
                      CDbl(txtPPrecip40Det.Text) + CDbl(txtPPrecip50Det.Text) + CDbl(txtPPrecip60Det.Text) + CDbl(txtPPrecip70Det.Text) _
                       + CDbl(txtPPrecip80Det.Text) + CDbl(txtPPrecip90Det.Text) + CDbl(txtPPrecip100Det.Text)
                If suma <> 100 Then
                End If
            End If

        End If

        '------------------------------------------
        ' HIDROGRAMA UNITARIO
            If MetRacional_btn.Checked Then

                ' This block is a separate If rather than an ElseIf, so if more than one method
                ' option were checked, each block would run and MetodoDet would keep the value of
                ' the last one.
                MetodoDet = "HUT"
                '**************  VALIDACIÓN DE INPUTS PARA CALCULO POR HUT ****************
                If Not txtAMEDet.Text.Length > 0 Then
                    Errores.Add(My.Resources.noAMEselected)
                Else
                    If Not My.Computer.FileSystem.FileExists(txtAMEDet.Text) Then
                        Errores.Add(My.Resources.inexistentAME)
                    Else
                        Dim AMERain As New AMENormal
                        If AMERain.OpenRead(txtAMEDet.Text) Then
                            If AMERain.HazardType <> TipoAmenaza.GridHMS And AMERain.HazardType <> TipoAmenaza.AME Then
                                Errores.Add(My.Resources.AMEnotRainfall)
                            End If
                            AMERain.Close()
                        Else
                            Errores.Add(My.Resources.errorsReadingAME)
                        End If
                    End If
                End If
                If Not txtFNDet.Text.Length > 0 Then
                    Errores.Add(My.Resources.noFNSelected)
                Else
                    If Not My.Computer.FileSystem.FileExists(txtFNDet.Text) Then
                        Errores.Add(My.Resources.inexistentFN)
                    Else
                        ' The factor file is read in full only to see whether it parses. An empty
                        ' returned string means success, and the grid is cleared straight away;
                        ' any other string is the parser's message and is appended to the generic
                        ' one.
                        Dim NewFN As New ModGRN(TipoVariable.GridNormal)
                        Dim cadena As String = NewFN.ReadGRNFromFile(txtFNDet.Text)
                        If cadena = "" Then
                            NewFN.Clear()
                        Else
                            Errores.Add(My.Resources.errorsReadingFN & cadena)
                        End If
                    End If
                End If

                If Not txtTopo.Text.Length > 0 Then
                    Errores.Add(My.Resources.noTopoSelected)
                Else
                    If Not My.Computer.FileSystem.FileExists(txtTopo.Text) Then
                        Errores.Add(My.Resources.inexistentTopo)
                    Else
                        ' IniciaTopo returns its problems as a list, and an empty list means the
                        ' topography loaded. The errors are appended after a heading entry so they
                        ' appear grouped under it.
                        Dim NewTopo As New ModTopo
                        Dim cadenaTopo As ArrayList = NewTopo.IniciaTopo(txtTopo.Text)
                        If cadenaTopo.Count = 0 Then
                        Else
                            Errores.Add(My.Resources.errorsReadingTopo & ": ")
                            Errores.AddRange(cadenaTopo)
                        End If
                    End If
                End If


                ' The literal "Empty" is treated like a blank box, both meaning no river file was
                ' chosen.
                Dim cauce As New Shape
                If txtCauces.Text = "Empty" Or txtCauces.Text = "" Then
                    Errores.Add(My.Resources.noCauceSelected)
                Else
                    If Not cauce.OpenRead(txtCauces.Text) Then
                        Errores.Add(My.Resources.errorsOpeningCauce)
                    Else
                        ' Shape type 3 is the polyline type of the shapefile format, so a river
                        ' file holding points or polygons is rejected before its fields are looked
                        ' up.
                        If Not cauce.ShapeType = 3 Then
                            Errores.Add(My.Resources.noLinesInRiverBed)
                        Else
                            Dim xx, yy As Integer
                            ' A field index of zero or below counts as missing, and each of PuntoX
                            ' and PuntoY is reported on its own.
                            xx = cauce.GetFieldIndex("PuntoX")
                            If xx <= 0 Then Errores.Add(My.Resources.noPointXInRiverBed)
                            yy = cauce.GetFieldIndex("PuntoY")
                            If yy <= 0 Then Errores.Add(My.Resources.noPointYInRiverBed)
                        End If
                    End If
                End If

                Dim cuenca As New Shape
                If txtCuencas.Text = "Empty" Or txtCuencas.Text = "" Then
                    Errores.Add(My.Resources.noBasinFileSelected)
                Else
                    If Not cuenca.OpenRead(txtCuencas.Text) Then
                        Errores.Add(My.Resources.errorsOpeningBasin)
                    Else
                        ' The basin layer must hold polygons (shapefile type 5) and have an AREA
                        ' field, again with a field index of zero or below counting as absent.
                        If Not cuenca.ShapeType = 5 Then
                            Errores.Add(My.Resources.noPolygonsInBasin)
                        Else
                            Dim itemCte As Integer
                            itemCte = cuenca.GetFieldIndex("AREA")
                            If itemCte <= 0 Then Errores.Add(My.Resources.noFieldArea)
                        End If
                    End If
                End If

            End If

            '------------------------------------------
            ' HIDROGRAMA HIDRÁULICO
            If MetHidrometrico_btn.Checked Then

                ' The number of scenarios must be numeric and in the range 1 to 25000. CInt
                ' rounds, so "0.4" becomes 0 and is reported as zero.
                MetodoDet = "Hidrometrico"
                '**************  VALIDACIÓN DE INPUTS PARA CALCULO POR TIRANTES-CURVAS GASTO ****************
                If Not txtNumEscenarios.Text.Length > 0 Then
                    Errores.Add(My.Resources.noDeterminedNumberScenarios)
                Else
                    If IsNumeric(txtNumEscenarios.Text) Then
                        If Not CInt(txtNumEscenarios.Text) > 0 Then Errores.Add(My.Resources.NumScenariosEqualZero)
                        If CInt(txtNumEscenarios.Text) > 25000 Then Errores.Add(My.Resources.NumScenariosLess25000)
                    Else
                        Errores.Add(My.Resources.NumScenariosNotNumeric)
                    End If
                End If

                If Not txtCurvaGasto.Text.Length > 0 Then
                    Errores.Add(My.Resources.noFlowSelected)
                Else
                    If Not My.Computer.FileSystem.FileExists(txtCurvaGasto.Text) Then
                        Errores.Add(My.Resources.inexistentFlowFile)
                    Else
                        ' LeeCurvaGastos returns a list of problems found while reading the
                        ' rating-curve file; an empty list means it was read.
                        Dim ErroresCurvasGasto As ArrayList = LeeCurvaGastos(txtCurvaGasto.Text)
                        If ErroresCurvasGasto.Count > 0 Then
                            Errores.AddRange(ErroresCurvasGasto)
                        End If
                    End If
                End If

            End If

            ' These checks and the ones after them run whichever method is chosen. For the result
            ' file only its folder must exist, because the file itself is written later.
            If Not txtAMEResDet.Text.Length > 0 Then
                Errores.Add(My.Resources.noResAMEFilename)
            Else
                ' For a path such as C:\out\res.ame, only C:\out is checked.
                Dim path As String = System.IO.Path.GetDirectoryName(txtAMEResDet.Text)
                If Not Directory.Exists(path) Then
                    Errores.Add(My.Resources.inexistentAMEPath)
                End If
            End If

            If Not txtArchHEC.Text.Length > 0 Then
                Errores.Add(My.Resources.noHecRasSelected)
            Else
                If Not My.Computer.FileSystem.FileExists(txtArchHEC.Text) Then
                    Errores.Add(My.Resources.inexistentHecRas)
                Else
                    ' The scenario count passed to HEC-RAS comes from the HMS rain file only when
                    ' MetodoDet is "HMS"; for the other methods it stays 0.
                    Dim Escenarios As Integer = 0
                    If MetodoDet = "HMS" Then
                        Dim Hiet As New AMENormal
                        Hiet.OpenRead(txtAMEHMSDet.Text)
                        Escenarios = Hiet.NumScenarios
                        Hiet.Close()
                    End If

                    ' Initialising the HEC-RAS project also validates it against the grid size,
                    ' datum, hemisphere and zone typed on the form, and the errors it returns join
                    ' the list.
                    Dim Err As ArrayList = Hec.Inicializa(txtArchHEC.Text, CShort(Nx_tbx.Text), CShort(Ny_tbx.Text), _
                        Datum_combo.Text, Hemisferio_combo.Text, CInt(Zone_tbx.Text), MetodoDet, Escenarios)
                    If Err.Count = 0 Then
                    Else
                        Errores.AddRange(Err)
                    End If
                End If
            End If

            ' At least one of depth, mean velocity or residence time must be ticked as an output
            ' parameter.
            If Not Tirante_cbx.Checked And Not VelMedia_cbx.Checked And Not TiempoResid_cbx.Checked Then
                Errores.Add(My.Resources.noAMEParameterSelected)
            End If

        ' An empty list means the form is ready; callers show the collected messages otherwise.
        Return Errores

    End Function

    '--------------------------------------------------------------------------------------
    '
    ' Function which draws the data selected in the form -> It draws the data for which the
    ' respective checked box is marked. In the case of the AME it is considered that the
    ' respective parameter is selected
    '
    '--------------------------------------------------------------------------------------
    Private Sub DibujarDetallada(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDibujarPend.Click

        ' While RunCom is set the button does nothing, so the map is not redrawn in the middle of
        ' that state.
        If RunCom Then Exit Sub
        '------------------------------------------------------------
        ' Dibuja el mapa para el detallado

        Dim BBox As BoundingBox = BoundingBox.Null

        '------------------------ OBTENEMOS EL ARCHIVO GRN PARA EL FACTOR N
        Dim CalidadFN As Boolean = False
        ' The first pass only gathers extents into BBox, which starts as BoundingBox.Null and
        ' grows with each JoinWith. The CalidadFN, PaisDibujado and similar flags record which
        ' layers loaded, so the second pass draws only those.
        If optDibFNDet.Checked Then
            ' Only the header of the n-factor grid is read, enough for its extent and for the
            ' rectangle drawn later; a bad header is shown to the user and the layer is skipped.
            Dim Err As String = FactorN.ReadValidateHeaderFromFile(txtFNDet.Text)
            If Err = "" Then
                BBox.JoinWith(FactorN.MyGridHeader.ToBoundingBox)
                CalidadFN = True
            Else
                CalidadFN = False
                MsgBox(Err, MsgBoxStyle.Critical, My.Resources.errorsReadingFN)
            End If
        End If

        '------------------------ DIBUJAMOS EL PAIS
        Dim PaisDibujado As Boolean = False
        ' An unreadable country file is skipped silently: PaisDibujado stays False and no message
        ' is shown.
        Dim shpPais As New Shape
        If optDibPaisDet.Checked Then
            If Not (txtPolPaisDet.Text = "Empty" Or txtPolPaisDet.Text = "") Then
                If shpPais.OpenRead(txtPolPaisDet.Text) Then
                    PaisDibujado = True
                    BBox.JoinWith(shpPais.Bounds())
                End If
            End If
        End If

        '------------------------ DIBUJAMOS LOS PUNTOS
        Dim PuntosDibujados As Boolean = False
        ' TempHead is declared outside the branches because its Nx by Ny points are drawn in the
        ' second pass.
        Dim TempHead As New GridHeader
        If optDibZonaDet.Checked Then
            ' The rain file of the chosen method, HMS or rational, gives the points.
            If MetHMS_btn.Checked Then
                ' The points come from the rain file of whichever method is checked. A blank box,
                ' "Empty" or a path that does not exist leaves TempHead as a new, unread header.
                If Not (txtAMEHMSDet.Text = "Empty" Or txtAMEHMSDet.Text = "" Or Not My.Computer.FileSystem.FileExists(txtAMEHMSDet.Text)) Then
                    Dim AMEls As New AMENormal
                    AMEls.OpenRead(txtAMEHMSDet.Text)
                    ' Only the first scenario is read, and its grid header for intensity 1
                    ' supplies the point layout.
                    AMEls.ReadScenario(1)
                    TempHead = AMEls.CurrentScenarioGridHeader(1, 1)
                    AMEls.Close()
                    BBox.JoinWith(TempHead.ToBoundingBox())
                End If
            ElseIf MetRacional_btn.Checked Then
                If Not (txtAMEDet.Text = "Empty" Or txtAMEDet.Text = "" Or Not My.Computer.FileSystem.FileExists(txtAMEDet.Text)) Then
                    Dim AMEls As New AMENormal
                    AMEls.OpenRead(txtAMEDet.Text)
                    AMEls.ReadScenario(1)
                    TempHead = AMEls.CurrentScenarioGridHeader(1, 1)
                    AMEls.Close()
                    BBox.JoinWith(TempHead.ToBoundingBox())
                End If
            End If

        End If

        '------------------------ DIBUJAMOS EL TOPOGRÁFICO
        Dim TopoDibujado As Boolean = False
        ' Unlike the n-factor layer, a topography that fails to load lists all its IniciaTopo
        ' errors in one message box, one per line.
        Dim shpTopo As New ModTopo
        If optDibTopo.Checked Then
            If Not (txtTopo.Text = "Empty" Or txtTopo.Text = "") Then
                Dim ErroresTopo As ArrayList = shpTopo.IniciaTopo(txtTopo.Text)
                If ErroresTopo.Count = 0 Then
                    BBox.JoinWith(shpTopo.GeneralHeader.ToBoundingBox)
                    TopoDibujado = True
                Else
                    TopoDibujado = False
                    MsgBox(String.Join(vbCrLf, ErroresTopo.ToArray()), MsgBoxStyle.Critical, My.Resources.errorsReadingTopo)
                End If
            End If
        End If

        '------------------------ DIBUJAMOS EL RÍO
        Dim CauceDibujado As Boolean = False
        ' pos is set from the river's attribute table and drawn as a blue marker further down when
        ' optDibPtos is checked; if the river file is not opened, pos keeps its initial value.
        Dim RiverShp As New Shape
        Dim pos As New PointType
        If optDibCauce.Checked Then
            If Not (txtCauces.Text = "Empty" Or txtCauces.Text = "") Then
                If RiverShp.OpenRead(txtCauces.Text) Then
                    CauceDibujado = True
                    BBox.JoinWith(RiverShp.Bounds())
                    Dim xx, yy As Integer
                    Dim reg As DBFRecord
                    ' The PuntoX and PuntoY fields of the record returned by RecordDBF give the
                    ' marked point; ValidarHidro checks these two fields exist.
                    xx = RiverShp.GetFieldIndex("PuntoX")
                    yy = RiverShp.GetFieldIndex("PuntoY")
                    reg = RiverShp.RecordDBF
                    pos.x = reg.Valor(xx)
                    pos.y = reg.Valor(yy)
                End If
            End If
        End If

        '------------------------ DIBUJAMOS LA CUENCA
        Dim CuencaDibujado As Boolean = False
        Dim CuencaShp As New Shape
        If optDibCuenca.Checked Then
            If Not (txtCuencas.Text = "Empty" Or txtCuencas.Text = "") Then
                If CuencaShp.OpenRead(txtCuencas.Text) Then
                    CuencaDibujado = True
                    BBox.JoinWith(CuencaShp.Bounds())
                End If
            End If
        End If

        '------------------------ DIBUJAMOS EL TOPOGRÁFICO DEL HEC-RAS
        Dim TopoDetDibujado As Boolean = False
        ' Err starts empty, so when HEC-RAS is already initialised and AbrioHECRAS is False, the
        ' existing limits are used without reinitialising.
        If optDibTopoDet.Checked Then
            Dim Err As New ArrayList
            ' Not binds tighter than Or here, so the project is initialised again when it is not
            ' yet initialised or when AbrioHECRAS is set.
            If Not Hec.EstaInicializada Or AbrioHECRAS Then
                Dim Escenarios As Integer = 0
                If MetodoDet = "HMS" Then
                    Dim Hiet As New AMENormal
                    Hiet.OpenRead(txtAMEHMSDet.Text)
                    Escenarios = Hiet.NumScenarios
                    Hiet.Close()
                End If
                Err = Hec.Inicializa(txtArchHEC.Text, CShort(Nx_tbx.Text), CShort(Ny_tbx.Text), Datum_combo.Text, Hemisferio_combo.Text, CInt(Zone_tbx.Text), MetodoDet, Escenarios)
            End If
            If Err.Count = 0 Then
                BBox.JoinWith(Hec.Limites(True))
                TopoDetDibujado = True
            Else
                TopoDetDibujado = False
            End If
        End If

        ' The result file stays open from here until after its intensity grid and label are drawn
        ' at the end.
        Dim AMEResultado As New AMENormal
        Dim Img As Integer = CInt(NumericUpDown1.Value)

        ' NumericUpDown1 picks the scenario shown, and the extent of that scenario's grid joins
        ' the box so the result is never clipped.
        If AmeCalculado Then
            AMEResultado.OpenRead(nombreAMEFinal)
            AMEResultado.ReadScenario(Img)
            BBox.JoinWith(AMEResultado.CurrentScenarioGridHeader(1, 1).ToBoundingBox)
        End If
        '------------------------------------------
        ' Creamos la gráfica y definemos sus límites y dimensiones
        Dim Ajustado As BoundingBox = BBox.AjustaZoom(picMapa.Width, picMapa.Height)
        ' GPicMapa is created only now, after every extent has been joined, so that all the layers
        ' drawn next fall inside the zoom. Ajustado is the union box fitted to picMapa's width and
        ' height.
        GPicMapa = New GraficaWELTEZO(Ajustado, picMapa.Width, picMapa.Height, Color.White, Font)

        ' Drawing order sets what covers what: n-factor area, country, points, topography, river,
        ' marker, basin, HEC-RAS area and finally the intensity grid on top.
        If optDibFNDet.Checked And CalidadFN Then
            ' Alpha 32 of 255 makes the n-factor rectangle a faint red wash, so the layers drawn
            ' over it stay visible.
            Dim ColorFN As Color = Color.FromArgb(32, 255, 0, 0)
            Dim GridHead As GridHeader = FactorN.MyGridHeader
            GPicMapa.DibujaRectangulo(GridHead.Xlo, GridHead.Ylo, GridHead.Xhi, GridHead.Yhi, ColorFN)
        End If

        '------------------------ DIBUJAMOS EL PAIS
        If PaisDibujado And optDibPaisDet.Checked Then
            GPicMapa.DibujaShape(shpPais, New Pen(Color.Fuchsia))
        End If
        '------------------------ DIBUJAMOS LOS PUNTOS de ESTA
        If optDibZonaDet.Checked Then
            ' GridHeader indices here are 1-based, so each of the Nx by Ny cells gives one small
            ' circle at its coordinates.
            For CX As Integer = 1 To TempHead.Nx
                For CY As Integer = 1 To TempHead.Ny
                    Dim p As PointType = TempHead.GetCoordinates(CX, CY)
                    GPicMapa.DibujaCirculo(p.x, p.y, Color.Fuchsia, 2)
                Next
            Next
        End If


        '------------------------ DIBUJAMOS EL TOPOGRÁFICO
        If optDibTopo.Checked And TopoDibujado Then
            ' Each sub-grid of the topography is outlined as its own translucent dark-green
            ' rectangle, NumMallas of them, indexed from 1.
            Dim ColorTopo As Color = Color.FromArgb(64, 0, 64, 0)
            For K As Integer = 1 To shpTopo.NumMallas
                Dim Cabecera As GridHeader = shpTopo.GridHeader(K)
                GPicMapa.DibujaRectangulo(Cabecera.Xlo, Cabecera.Ylo, Cabecera.Xhi, Cabecera.Yhi, ColorTopo)
            Next
        End If

        '------------------------ DIBUJAMOS EL RÍO
        If optDibCauce.Checked And CauceDibujado Then
            GPicMapa.DibujaShape(RiverShp, New Pen(Color.Aqua))

        End If
        If optDibPtos.Checked Then
            ' The marker is drawn only when it falls inside the fitted box, so a point outside the
            ' map does not draw anything.
            If Ajustado.Inside(pos) Then
                GPicMapa.DibujaCirculo(pos.x, pos.y, Color.Blue, 10)
            End If
        End If

        '------------------------ DIBUJAMOS LA CUENCA
        If optDibCuenca.Checked And CuencaDibujado Then
            GPicMapa.DibujaShape(CuencaShp, New Pen(Color.Fuchsia))
        End If
        '------------------------ DIBUJAMOS EL TOPOGRÁFICO DEL HEC-RAS
        If optDibTopoDet.Checked And TopoDetDibujado Then
            ' The HEC-RAS area uses the same faint red as the n-factor rectangle, taken from the
            ' same Limites(True) box that was joined into BBox.
            Dim ColorTopo As Color = Color.FromArgb(32, 255, 0, 0)
            Dim Cabecera As BoundingBox = Hec.Limites(True)
            GPicMapa.DibujaRectangulo(Cabecera.Xmin, Cabecera.Ymin, Cabecera.Xmax, Cabecera.Ymax, ColorTopo)
        End If

        '------------------------------------------
        ' Dibujamos el mapa de intensidad

        If AmeCalculado Then
            ' Inten starts as an empty flood grid. If no description matches the chosen parameter,
            ' that empty grid is what gets drawn.
            Dim Inten As New ModGRN(TipoVariable.GridInundacion)

            ' The position of each parameter in md.mvarIntensidades decides which intensity to
            ' read: list index k holds intensity k + 1. For example, velocity found at index 1 is
            ' read as intensity 2.
            If Tirante_rbtn.Checked Then
                If Trim(md.mvarIntensidades(0).Descripcion) = "Flood depth" Then
                    Inten = AMEResultado.GetIntensityGRN(Img, 1, 1)
                End If
            End If

            ' Velocity can be stored first or second, depending on which outputs were computed.
            If VelMedia_rbtn.Checked Then
                If Trim(md.mvarIntensidades(0).Descripcion) = "Flow mean velocity" Then
                    Inten = AMEResultado.GetIntensityGRN(Img, 1, 1)
                ElseIf Trim(md.mvarIntensidades(1).Descripcion) = "Flow mean velocity" Then
                    Inten = AMEResultado.GetIntensityGRN(Img, 2, 1)
                End If
            End If

            ' Residence time can be in any of the three positions, so all three are tried in
            ' order.
            If TiempoResid_rbtn.Checked Then
                If Trim(md.mvarIntensidades(0).Descripcion) = "Residence time of the flood" Then
                    Inten = AMEResultado.GetIntensityGRN(Img, 1, 1)
                ElseIf Trim(md.mvarIntensidades(1).Descripcion) = "Residence time of the flood" Then
                    Inten = AMEResultado.GetIntensityGRN(Img, 2, 1)
                ElseIf Trim(md.mvarIntensidades(2).Descripcion) = "Residence time of the flood" Then
                    Inten = AMEResultado.GetIntensityGRN(Img, 3, 1)
                End If
            End If

            ' The selected intensity grid is drawn last so it lies over every other layer.
            GPicMapa.DibujaGRN(Inten, ColorStructure.DefaultStructure(128), 0)
            ' The label gives the scenario name and its frequency in scientific notation, placed 2
            ' pixels from the left and 20 pixels above the bottom of picMapa.
            GPicMapa.DibujaLetrero(AMEResultado.currentScenarioName & ", Frec=" & Format(AMEResultado.currentScenarioFrequency, "scientific"), 2, picMapa.Height - 20)
            AMEResultado.Close()
        End If

        '------------------------------------------

        picMapa.Refresh()
        ' The finished graphic is copied onto picMapa after the Refresh, and DoEvents then lets
        ' the form process pending messages so the map appears before the handler returns.
        GPicMapa.DibujaAPictureBox(picMapa)
        My.Application.DoEvents()

    End Sub

    '--------------------------------------------------------------------------------------
    '
    ' Function which returns the file name without its extension
    '
    '--------------------------------------------------------------------------------------
    Friend Function NombreRAIZ(ByVal Archivo As String) As String

        ' For example, C:\datos\rio.shp gives C:\datos\rio, and a name with no dot is returned
        ' unchanged.
        Dim Raiz As String
        ' InStrRev and Mid are 1-based and InStrRev returns 0 when there is no dot, so posPunto -
        ' 1 is the length of the text before the last dot.
        Dim posPunto As Integer = InStrRev(Archivo, ".")
        If posPunto > 0 Then
            Raiz = Mid(Archivo, 1, posPunto - 1)
        Else
            Raiz = Archivo
        End If
        ' Only backslash separators are considered here; a path using forward slashes would not be
        ' recognised as having folders.
        Dim posBarra As Integer = InStrRev(Archivo, "\")
        ' A last dot before the last backslash belongs to a folder name, as in C:\v1.2\rio, so the
        ' whole path is returned rather than cut at that dot.
        If posBarra > posPunto Then Raiz = Archivo
        Return Raiz

    End Function

#End Region

#End Region

End Class
