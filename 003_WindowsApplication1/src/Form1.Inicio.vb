' Startup and input plumbing for the main flood form. The constructor reads the command line in
' three ordered passes: `/PR` loads a project, then `/ESCINI` and `/ESCFIN` clamp the scenario
' range, then `/RUN` starts execution. Double-clicking a path box opens a dialog filtered for that
' box and writes the chosen path back. CreaMetadatos turns the selected tab's inputs into a
' MetaDatosCAPRA, taking bounds from the HEC-RAS control and intensity slots from the result
' checkboxes. The Load handler configures the log-log chart and help, clears the inputs, hides the
' simplified tab and publishes the form as WinPrincipal.
Imports WELTEZO.FileTypes
Imports System.Math
Imports WELTEZO.MetadatosCAPRA
Imports WELTEZO.HazardGrid
Imports WELTEZO.HECRAS

Imports WELTEZO.FileTypes.Enumeraciones

Imports Crisis.Geometry

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Declaración de objeto para el CtrlHecRas y la graficación de las curvas
    Dim CurvaGasto As New WELTEZO.MiniGraph.Curva
    ''' <summary>
    ''' Declared WithEvents so handlers with Handles clauses can receive its events; CreaMetadatos
    ''' also reads the detailed-tab bounds from it.
    ''' </summary>
    Private WithEvents Hec As New WELTEZO.HECRAS.CtrlHecRas
    Dim AbrioHECRAS As Boolean = True   'Se utiliza para que no se esté creando el objeto en c-u evento.
    Dim AmeCalculado As Boolean = False
    Dim TitGen As String = "IT-Inundación | "
    Dim GPicMapa As New Crisis.Graph2.GraficaWELTEZO
    Public FactorN As New ModGRN
    Public TopoDet As New ModGRN
    Private MetodoDet As String = ""
    Private PtosCondFronteraUnsteady As New ArrayList
    Private CargandoProyectoExistente As Boolean = False
    Private md As New MetaDatosCAPRA
    Private limiteSimulaciones As Integer = 20

    Public Sub New()
        ' Llamada necesaria para el Diseñador.
        InitializeComponent()
        CheckForIllegalCrossThreadCalls = False
        ' Mono hands an exception from an event handled inside Application.DoEvents to
        ' Application.ThreadException and goes on; thrown again here, it leaves DoEvents.
        AddHandler Application.ThreadException, Sub(origen, evento) Throw evento.Exception
        ' Stays empty unless a `/PR` switch names an existing file; the path is stored just before
        ' CargarProyecto is called with Nothing arguments.
        ArchivoDirecto = ""
        Dim QueHay() As String = Environment.GetCommandLineArgs
        Dim i As Integer, cmdl As String
        ' First pass handles only `/PR`. Tokens are upper-cased, so switches ignore case. The `i <
        ' Length - 1` test guarantees a following token exists. If the named file is missing, the
        ' switch is ignored and the next token is examined as a possible switch.
        For i = 0 To QueHay.Length - 1
            cmdl = UCase(QueHay(i))
            If cmdl = "/PR" AndAlso i < QueHay.Length - 1 Then
                If My.Computer.FileSystem.FileExists(QueHay(i + 1)) Then
                    ' Making the form visible raises its Load event, so the resets in CargaForma
                    ' run before CargarProyecto rather than wiping what it loads; DoEvents lets
                    ' the window paint before the load starts.
                    Me.Visible = True
                    Application.DoEvents()
                    ArchivoDirecto = QueHay(i + 1)
                    CargarProyecto(Nothing, Nothing)
                    ' Skips the path token so it is not tested as a switch; each `/PR` with an
                    ' existing file triggers its own load, in order.
                    i += 1
                End If
            End If
        Next
        txtAMEHMSDet_TextChanged(Nothing, Nothing)
        ' Second pass, after any project load, so these switches are applied last.
        ' NumericUpDown.Value throws when set outside Minimum..Maximum, hence the clamping. For
        ' example, with Maximum 100, `/ESCINI 250` gives 100. Val returns 0 for non-numeric text,
        ' which is then clamped to Minimum if that is above 0.
        For i = 0 To QueHay.Length - 1
            cmdl = UCase(QueHay(i))
            If cmdl = "/ESCINI" AndAlso i < QueHay.Length - 1 Then
                If Val(QueHay(i + 1)) > nudEscInicial.Maximum Then
                    nudEscInicial.Value = nudEscInicial.Maximum
                ElseIf Val(QueHay(i + 1)) < nudEscInicial.Minimum Then
                    nudEscInicial.Value = nudEscInicial.Minimum
                Else
                    nudEscInicial.Value = Val(QueHay(i + 1))
                End If
                ' Consumes the value token so a number is never read as a switch.
                i += 1
            ElseIf cmdl = "/ESCFIN" AndAlso i < QueHay.Length - 1 Then
                If Val(QueHay(i + 1)) > nudEscFinal.Maximum Then
                    nudEscFinal.Value = nudEscFinal.Maximum
                ElseIf Val(QueHay(i + 1)) < nudEscFinal.Minimum Then
                    nudEscFinal.Value = nudEscFinal.Minimum
                Else
                    nudEscFinal.Value = Val(QueHay(i + 1))
                End If
                i += 1
            End If
        Next
        ' Last pass, once project and scenario range are set: every `/RUN` token sets RunCom and
        ' calls Ejecutar_Click, still inside the constructor.
        For i = 0 To QueHay.Length - 1
            cmdl = UCase(QueHay(i))
            If cmdl = "/RUN" Then
                RunCom = True
                Ejecutar_Click(Nothing, Nothing)
            End If
        Next
    End Sub

    'Toma el nombre del archivo .ame por el que se le da doble click en el TextBox respectivo
    Private Sub LeerNombresDeArchivo(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPolPais.DoubleClick, txtMDE.DoubleClick, txtAME.DoubleClick, txtFN.DoubleClick, txtArchHEC.DoubleClick, txtPolPaisDet.DoubleClick, _
                txtAMEDet.DoubleClick, txtFNDet.DoubleClick, txtTopo.DoubleClick, txtCauces.DoubleClick, txtCuencas.DoubleClick, txtCurvaGasto.DoubleClick, txtAMEHMSDet.DoubleClick, txtProjHMSDet.DoubleClick

        ' Returns at once for any sender that is not a TextBox, so direct calls with another
        ' sender do nothing.
        If Not TypeOf sender Is TextBox Then Exit Sub
        Dim tbx As TextBox = CType(sender, TextBox)
        ' The open dialog only accepts existing files; the save handler below sets its own dialog
        ' the other way.
        Dial1.CheckFileExists = True
        ' The match is by control name, so each box gets its own default pattern and resource
        ' filter.
        Select Case tbx.Name
            Case txtAME.Name, txtAMEDet.Name, txtAMERes.Name, txtAMEHMSDet.Name
                Dial1.FileName = "*.ame"
                Dial1.Filter = My.Resources.filesAME
            Case txtProjHMSDet.Name
                Dial1.FileName = "*.hms"
                Dial1.Filter = My.Resources.filesHECHMS
            Case txtPolPais.Name, txtCauces.Name, txtCuencas.Name, txtPolPaisDet.Name
                Dial1.FileName = "*.shp"
                Dial1.Filter = My.Resources.filesSHP
            Case txtFN.Name, txtFNDet.Name
                Dial1.FileName = "*.grd"
                Dial1.Filter = My.Resources.filesGRD
            Case txtArchHEC.Name
                Dial1.FileName = "*.prj"
                Dial1.Filter = My.Resources.filesHECRAS
            Case txtMDE.Name, txtTopo.Name
                Dial1.FileName = "*.dat"
                Dial1.Filter = My.Resources.filesDAT
            Case txtCurvaGasto.Name
                Dial1.FileName = "*.qtr"
                Dial1.Filter = My.Resources.filesQTR
        End Select

        ' Cancelling leaves the box text unchanged.
        If Dial1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        tbx.Text = Dial1.FileName
        ' Only the curve box acts on its new path at once, passing it to LeeCurvaGastos.
        If tbx.Name = txtCurvaGasto.Name Then LeeCurvaGastos(txtCurvaGasto.Text)
    End Sub

    'Recibe los parámetros para crear los metadatos y los devuelve al formulario que los llamó
    Public Function CreaMetadatos(ByVal Amenaza As TipoAmenaza, ByVal DatosEncabezado As GridHeader) As MetaDatosCAPRA
        ' Abstract lines collect in a list and are joined into one string only at the end, after
        ' the tab-specific lines are added.
        Dim Metadatos As New MetaDatosCAPRA
        Metadatos.Title = "AME for hazard: " & Amenaza.ToString
        Dim AbstractMD As New ArrayList

        AbstractMD.Add("AME file created by program IT-Inundación")

        Select TabControlInundacion.SelectedTab.Name
            Case TabPageSimplificada.Name
                AbstractMD.Add("Original AME file name: " & System.IO.Path.GetFileName(Me.txtAMERes.Text))
                AbstractMD.Add("Simplified")
                AbstractMD.Add("Rain-fall AME: " & txtAME.Text)
                AbstractMD.Add("N factors: " & txtFN.Text)
                AbstractMD.Add("Topography: " & txtMDE.Text)

                ' North and west start at +1e20 and south and east at -1e20, an inverted box that
                ' this function does not narrow.
                Metadatos.NorthBound = 1.0E+20
                Metadatos.SouthBound = -1.0E+20
                Metadatos.WestBound = 1.0E+20
                Metadatos.EastBound = -1.0E+20
                ' The simplified result always carries exactly one intensity: depth in metres with
                ' id 1.
                ReDim Metadatos.mvarIntensidades(0)
                Metadatos.NumInt = 1
                Metadatos.mvarIntensidades(0).Descripcion = "Flood depth"
                Metadatos.mvarIntensidades(0).Unidades = "m"
                Metadatos.mvarIntensidades(0).id = 1
            Case TabPageDetallada.Name
                AbstractMD.Add("Original AME file name: " & System.IO.Path.GetFileName(Me.txtAMEResDet.Text))
                AbstractMD.Add("HEC-RAS File: " & txtArchHEC.Text)

                ' If no method is checked, a message is shown but building continues without a
                ' method line.
                If Me.MetHMS_btn.Checked Then
                    AbstractMD.Add("Method: " & MetHMS_btn.Text)
                ElseIf Me.MetHidrometrico_btn.Checked = True Then
                    AbstractMD.Add("Method: " & MetHidrometrico_btn.Text)
                ElseIf Me.MetRacional_btn.Checked Then
                    AbstractMD.Add("Method: " & MetRacional_btn.Text)
                Else
                    MsgBox("Error al crear los metadatos, ningun método de cálculo esta seleccionado.")
                End If

                AbstractMD.Add("Xmin, Xmax, DeltaX:" & DatosEncabezado.Xlo & "," & DatosEncabezado.Xhi & "," & DatosEncabezado.Dx)
                AbstractMD.Add("Ymin, Ymax, DeltaY:" & DatosEncabezado.Ylo & "," & DatosEncabezado.Yhi & "," & DatosEncabezado.Dy)

                'Información de coordenadas utilizadas
                AbstractMD.Add("UTM Zone:" & Zone_tbx.SelectedItem.ToString)
                AbstractMD.Add("UTM Hemisphere:" & Hemisferio_combo.SelectedItem.ToString)
                AbstractMD.Add("Datum:" & Datum_combo.SelectedItem.ToString)

                AbstractMD.Add("Detailed")
                If Me.MetHMS_btn.Checked Then
                    AbstractMD.Add("Rainfall AME: " & Me.txtAMEHMSDet.Text)
                    AbstractMD.Add("HEC-HMS Project: " & Me.txtProjHMSDet.Text)
                    AbstractMD.Add("HEC-HMS Run File: " & Me.txtCorridaHMSDet.Text)
                    AbstractMD.Add("Duration (days): " & Me.txtDuracionHMSDet.Text)
                    ' The ten percentages are joined in order from the 10 box to the 100 box,
                    ' whatever their contents.
                    AbstractMD.Add("Rainfall temporal distribution (%): " & Me.txtPPrecip10Det.Text & ", " & Me.txtPPrecip20Det.Text & ", " & Me.txtPPrecip30Det.Text & ", " & Me.txtPPrecip40Det.Text & ", " & Me.txtPPrecip50Det.Text & ", " & Me.txtPPrecip60Det.Text & ", " & Me.txtPPrecip70Det.Text & ", " & Me.txtPPrecip80Det.Text & ", " & Me.txtPPrecip90Det.Text & ", " & Me.txtPPrecip100Det.Text)
                    If Me.Pto1HMS_btn.Checked Then
                        AbstractMD.Add("Number of boundary conditions: 1")
                    ElseIf Me.Pto2HMS_btn.Checked Then
                        ' Each grid row becomes one line of its first four cells joined by commas;
                        ' every one of those cells must hold a value for ToString to succeed.
                        AbstractMD.Add("Number of boundary conditions:" & Me.DataGridView2oMasPtos.Rows.Count)
                        AbstractMD.Add("Boundary conditions:")
                        For n As Integer = 1 To Me.DataGridView2oMasPtos.Rows.Count
                            AbstractMD.Add(Me.DataGridView2oMasPtos.Rows.Item(n - 1).Cells(0).Value.ToString & "," & Me.DataGridView2oMasPtos.Rows.Item(n - 1).Cells(1).Value.ToString & "," & Me.DataGridView2oMasPtos.Rows.Item(n - 1).Cells(2).Value.ToString & "," & Me.DataGridView2oMasPtos.Rows.Item(n - 1).Cells(3).Value.ToString)
                        Next

                    End If
                End If
                ' The method checks are separate Ifs, so each checked method appends its own input
                ' list.
                If Me.MetRacional_btn.Checked Then
                    AbstractMD.Add("Rainfall AME: " & Me.txtAMEDet.Text)
                    AbstractMD.Add("N factors: " & Me.txtFNDet.Text)
                    AbstractMD.Add("Topography: " & Me.txtTopo.Text)
                    AbstractMD.Add("River-bed: " & Me.txtCauces.Text)
                    AbstractMD.Add("Basin: " & Me.txtCuencas.Text)
                End If
                If Me.MetHidrometrico_btn.Checked Then
                    AbstractMD.Add("Hydrometric curve: " & Me.txtCurvaGasto.Text)
                    AbstractMD.Add("Num Scenarios: " & Me.txtNumEscenarios.Text)
                End If

                ' The bounding box comes from `Hec.Limites(True)`: Ymax becomes north, Ymin south,
                ' Xmin west and Xmax east.
                Dim CuadroExtremos As BoundingBox = Hec.Limites(True)
                Metadatos.NorthBound = CuadroExtremos.Ymax
                Metadatos.SouthBound = CuadroExtremos.Ymin
                Metadatos.WestBound = CuadroExtremos.Xmin
                Metadatos.EastBound = CuadroExtremos.Xmax
                '"Intensity Measure List"
                '1. "Flood_depth" : "m"
                '2. "Flood_velocity": "m/sec"
                'Vamos a tener 3 intensidades, pero solo creo las necesarias
                If Tirante_cbx.Checked = True Or VelMedia_cbx.Checked = True Or TiempoResid_cbx.Checked = True Then
                    ReDim Metadatos.mvarIntensidades(0)
                    Metadatos.NumInt = 1
                End If
                If Tirante_cbx.Checked = True And VelMedia_cbx.Checked = True Then
                    ReDim Metadatos.mvarIntensidades(1)
                    Metadatos.NumInt = 2
                End If
                If Tirante_cbx.Checked = True And TiempoResid_cbx.Checked = True Then
                    ReDim Metadatos.mvarIntensidades(1)
                    Metadatos.NumInt = 2
                End If
                If VelMedia_cbx.Checked = True And TiempoResid_cbx.Checked = True Then
                    ReDim Metadatos.mvarIntensidades(1)
                    Metadatos.NumInt = 2
                End If
                If Tirante_cbx.Checked = True And VelMedia_cbx.Checked = True And TiempoResid_cbx.Checked = True Then
                    ReDim Metadatos.mvarIntensidades(2)
                    Metadatos.NumInt = 3
                End If
                ' Depth, when checked, always occupies slot 0 with id 1.
                If Tirante_cbx.Checked = True Then
                    Metadatos.mvarIntensidades(0).Descripcion = "Flood depth"
                    Metadatos.mvarIntensidades(0).Unidades = "m"
                    Metadatos.mvarIntensidades(0).id = 1
                End If
                ' Velocity goes to slot 0 when it is alone or paired only with residence time, and
                ' to slot 1 with id 2 when depth is also checked.
                If VelMedia_cbx.Checked = True Then
                    If Metadatos.NumInt = 1 Then
                        Metadatos.mvarIntensidades(0).Descripcion = "Flow mean velocity"
                        Metadatos.mvarIntensidades(0).Unidades = "m/s"
                        Metadatos.mvarIntensidades(0).id = 1
                    ElseIf (Metadatos.NumInt = 2) And (Tirante_cbx.Checked = True) Then
                        Metadatos.mvarIntensidades(1).Descripcion = "Flow mean velocity"
                        Metadatos.mvarIntensidades(1).Unidades = "m/s"
                        Metadatos.mvarIntensidades(1).id = 2
                    ElseIf (Metadatos.NumInt = 2) And (TiempoResid_cbx.Checked = True) Then
                        Metadatos.mvarIntensidades(0).Descripcion = "Flow mean velocity"
                        Metadatos.mvarIntensidades(0).Unidades = "m/s"
                        Metadatos.mvarIntensidades(0).id = 1
                    ElseIf (Metadatos.NumInt = 3) Then
                        Metadatos.mvarIntensidades(1).Descripcion = "Flow mean velocity"
                        Metadatos.mvarIntensidades(1).Unidades = "m/s"
                        Metadatos.mvarIntensidades(1).id = 2
                    End If
                End If

                ' Residence time always takes the last slot, and its id is the array length. For
                ' example, depth plus residence time gives a length of 2, so it takes slot 1 with
                ' id 2.
                If TiempoResid_cbx.Checked = True Then
                    Metadatos.mvarIntensidades(UBound(Metadatos.mvarIntensidades)).Descripcion = "Residence time of the flood"
                    Metadatos.mvarIntensidades(UBound(Metadatos.mvarIntensidades)).Unidades = "h"
                    Metadatos.mvarIntensidades(UBound(Metadatos.mvarIntensidades)).id = Metadatos.mvarIntensidades.Length
                End If


        End Select

        ' Every line, including the last, is followed by vbNewLine.
        Metadatos.Abstract = ""
        For n As Integer = 1 To AbstractMD.Count
            Metadatos.Abstract &= AbstractMD(n - 1).ToString & vbNewLine
        Next
        ' Contact, keyword and usage fields are fixed constants, identical for both tabs and every
        ' file produced.
        Metadatos.IndividualName = "Example Flood Team"
        Metadatos.Organization = "Example Consulting Ltd."
        Metadatos.Phone = "+57(1)5550100"
        Metadatos.Address = "Calle 1 # 2A - 3 Of. 100"
        Metadatos.City = "Bogotá"
        Metadatos.Country = "Colombia"
        Metadatos.Email = "info@company.example"
        Metadatos.KeyWord = "AME file"
        Metadatos.AccessConstrains = "None"
        Metadatos.UseConstrains = "Please, quote the information source"
        Metadatos.Language = "English"
        Metadatos.CharacterSet = "-"
        Metadatos.Url = "http://www.company.example/"
        Return Metadatos

    End Function


    'Guarda el archivo .ame en el lugar deseado con el nombre deseado.
    Private Sub GuardarArchivoAME(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAMERes.DoubleClick, txtAMEResDet.DoubleClick
        ' Shares the same sender guard as the open handler; only the two result boxes are wired
        ' here.
        If Not TypeOf sender Is TextBox Then Exit Sub
        Dim tbx As TextBox = CType(sender, TextBox)
        DialSave.DefaultExt = "ame"
        ' With AddExtension and DefaultExt set, a name typed without an extension gets `.ame`
        ' appended.
        DialSave.AddExtension = True
        DialSave.Filter = My.Resources.filesAME
        ' The file may not exist yet, since this picks a destination to be written.
        DialSave.CheckFileExists = False


        ' Cancelling keeps the previous destination.
        If DialSave.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Select Case tbx.Name
            Case txtAMERes.Name
                txtAMERes.Text = DialSave.FileName
            Case txtAMEResDet.Name
                txtAMEResDet.Text = DialSave.FileName
        End Select
    End Sub

    Private Sub CargaForma(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Inicializa gráfica
        ZedFis.GraphPane.XAxis.Type = ZedGraph.AxisType.Log
        ZedFis.GraphPane.YAxis.Type = ZedGraph.AxisType.Log
        ZedFis.GraphPane.Title.Text = My.Resources.GraphTitle
        ZedFis.GraphPane.YAxis.Title.Text = My.Resources.GraphYaxis
        ZedFis.GraphPane.Border.IsVisible = False
        ZedFis.GraphPane.XAxis.MajorGrid.IsVisible = True
        ZedFis.GraphPane.XAxis.Title.Text = My.Resources.GraphXaxis
        ZedFis.GraphPane.XAxis.MajorGrid.Color = Color.Gainsboro
        ZedFis.GraphPane.XAxis.MajorGrid.DashOff = 0
        ZedFis.GraphPane.YAxis.MajorGrid.IsVisible = True
        ZedFis.GraphPane.YAxis.MajorGrid.Color = Color.Gainsboro
        ZedFis.GraphPane.YAxis.MajorGrid.DashOff = 0
        'Busca el archivo de ayuda e inicializa los controles que lo utilizan
        hlp.HelpNamespace = My.Application.Info.DirectoryPath & My.Resources.helpFileName
        hlp.SetHelpNavigator(Me, HelpNavigator.TableOfContents)
        'Inicializa las rutas de los archivos ayuda de CRISIS
        asignarRutasArchivoDat()
        ' The map box gets a fixed size and position regardless of designer values.
        picMapa.Size = New Size(382, 378)
        picMapa.Location = New Point(404, 50)

        'Simplificada
        txtAME.Text = ""
        txtFN.Text = ""
        txtMDE.Text = ""
        txtAMERes.Text = ""
        ArchivoProyecto = ""

        'Detallada
        txtAMEDet.Text = ""
        txtFNDet.Text = ""
        txtAMEHMSDet.Text = ""
        txtProjHMSDet.Text = ""
        txtDuracionHMSDet.Text = ""
        txtCorridaHMSDet.Text = ""
        txtPPrecip10Det.Text = ""
        txtPPrecip20Det.Text = ""
        txtPPrecip30Det.Text = ""
        txtPPrecip40Det.Text = ""
        txtPPrecip50Det.Text = ""
        txtPPrecip60Det.Text = ""
        txtPPrecip70Det.Text = ""
        txtPPrecip80Det.Text = ""
        txtPPrecip90Det.Text = ""
        txtPPrecip100Det.Text = ""

        ' Progress and cancel controls start hidden or disabled, and the cancel flag is reset so
        ' no stale request stops the first run.
        ProgressBar2.Visible = False
        ProgressBar1.Visible = False
        lblAvances.Visible = False
        btnCancelar.Enabled = False
        btnCancelarDet.Enabled = False
        varBoolCancelarProceso = False

        Me.Text = TitGen
        Label30.Enabled = False
        NumericUpDown1.Enabled = False
        ParamAmenaza_gbx.Enabled = False

        'Ocultar tab de simplificada
        TabPageSimplificada.Parent = Nothing

        'Mostrar punto a interpolar
        Me.optDibPtos.Visible = True


        ' Publishes this instance through the shared WinPrincipal reference once the form has
        ' loaded.
        WinPrincipal = Me

    End Sub

End Class
