' Loads and saves a project as a plain text file with one value per line, resets the form for a
' new project, and handles several small UI events. CargarProyecto reads lines in exactly the
' order SalvarProyecto writes them. First come eight header values (HEC-RAS file, country polygon,
' results file, zone, hemisphere, datum, Nx, Ny). Then comes a type tag, "Simplificada" or
' "Detallada". For "Detallada", a method tag and that method's fields follow. Errors and progress
' go to PescaEventoHec when RunCom is set and to message boxes otherwise; Hec also reports
' progress through PescaEventoHec.
Imports System.Drawing.Imaging
Imports System.IO
Imports ZedGraph

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Recupera proyecto existente
    Private Sub CargarProyecto(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AbrirProyectoExistenteToolStripMenuItem.Click, AbrirToolStripButton.Click
        ' File number from FreeFile; the Finally block closes it on every path out of the Try.
        Dim Arch As Integer
        Dim NomArch As String
        ' Starts as the dialog's previous name; both branches below replace it before it is used.
        NomArch = Dial1.FileName
        Try
            'Archivo a cargar. Si es necesario solicita el archivo
            If ArchivoDirecto = "" Or My.Computer.FileSystem.FileExists(ArchivoDirecto) = False Then
                Dial1.CheckFileExists = True
                Dial1.FileName = "*.dat"
                Dial1.Filter = My.Resources.filesDAT
                If Dial1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
                NomArch = Dial1.FileName
                ' The window title changes only when the file was picked in the dialog, not for a
                ' direct load.
                Me.Text = "IT-Inundación | " + System.IO.Path.GetFileName(NomArch)
            Else
                NomArch = ArchivoDirecto
                ArchivoDirecto = ""
            End If
            'deshabilita todo el form
            Me.Enabled = False
            ' DoEvents lets the disabled state and wait cursor paint before the blocking read
            ' starts.
            Application.DoEvents()
            Me.Cursor = Cursors.WaitCursor


            Arch = FreeFile()

            'Carga las cadenas a los controles
            FileOpen(Arch, NomArch, OpenMode.Input, OpenAccess.Read)

            'DATOS HEC-RAS
            txtArchHEC.Text = LineInput(Arch)
            txtPolPaisDet.Text = LineInput(Arch)
            txtAMEResDet.Text = LineInput(Arch)
            ' When the results file exists, LogCom.log in the same folder is deleted and
            ' restarted. For example, results at C:\x\res.asc give the log C:\x\LogCom.log.
            If (My.Computer.FileSystem.FileExists(txtAMEResDet.Text) = True) Then
                ModGeneral.NomFileLog = My.Computer.FileSystem.GetParentPath(txtAMEResDet.Text) + "\LogCom.log"
                If My.Computer.FileSystem.FileExists(ModGeneral.NomFileLog) Then
                    My.Computer.FileSystem.DeleteFile(NomFileLog)
                End If
                ModGeneral.AgregarDatoLog("INICIO DE LA APLICACIÓN")
            End If
            Zone_tbx.Text = LineInput(Arch)
            Hemisferio_combo.Text = LineInput(Arch)
            ' Translates the saved hemisphere text to the current UI culture so it matches the
            ' combo's wording. For example, "Norte" saved under es-MX loads as "North" under
            ' en-US. Other cultures keep the text as read.
            If My.Application.UICulture.ToString = "en-US" And Hemisferio_combo.Text = "Norte" Then Hemisferio_combo.Text = "North"
            If My.Application.UICulture.ToString = "en-US" And Hemisferio_combo.Text = "Sur" Then Hemisferio_combo.Text = "South"
            If My.Application.UICulture.ToString = "es-MX" And Hemisferio_combo.Text = "North" Then Hemisferio_combo.Text = "Norte"
            If My.Application.UICulture.ToString = "es-MX" And Hemisferio_combo.Text = "South" Then Hemisferio_combo.Text = "Sur"
            Datum_combo.Text = LineInput(Arch)
            Nx_tbx.Text = LineInput(Arch)
            Ny_tbx.Text = LineInput(Arch)

            ' This tag picks which block of lines follows. It must equal the strings
            ' SalvarProyecto writes for the selected tab.
            Dim Tipo As String = LineInput(Arch)

            If (Tipo = "Simplificada") Then
                TabControlInundacion.SelectedTab = Me.TabPageSimplificada

                'Leen los datos de la pestana Simplificada
                txtAME.Text = LineInput(Arch)
                txtFN.Text = LineInput(Arch)
                txtMDE.Text = LineInput(Arch)
                txtPolPais.Text = LineInput(Arch)
                txtAMERes.Text = LineInput(Arch)

            ElseIf (Tipo = "Detallada") Then
                Dim MetodoAEmplear As String
                TabControlInundacion.SelectedTab = Me.TabPageDetallada
                ' Method tag. The three If blocks below each test it, so at most one of them reads
                ' further lines.
                MetodoAEmplear = LineInput(Arch)

                If (MetodoAEmplear = "HMS") Then
                    MetHMS_btn.Checked = True
                    'Lee los datos del pestaña HMS
                    txtAMEHMSDet.Text = LineInput(Arch)
                    txtProjHMSDet.Text = LineInput(Arch)
                    txtCorridaHMSDet.Text = LineInput(Arch)
                    txtDuracionHMSDet.Text = LineInput(Arch)

                    txtPPrecip10Det.Text = LineInput(Arch)
                    txtPPrecip20Det.Text = LineInput(Arch)
                    txtPPrecip30Det.Text = LineInput(Arch)
                    txtPPrecip40Det.Text = LineInput(Arch)
                    txtPPrecip50Det.Text = LineInput(Arch)
                    txtPPrecip60Det.Text = LineInput(Arch)
                    txtPPrecip70Det.Text = LineInput(Arch)
                    txtPPrecip80Det.Text = LineInput(Arch)
                    txtPPrecip90Det.Text = LineInput(Arch)
                    txtPPrecip100Det.Text = LineInput(Arch)

                    Dim Seleccionado As String = LineInput(Arch)
                    ' The single-point case stores no further lines.
                    If (Seleccionado = "1Pto") Then
                        Pto1HMS_btn.Checked = True
                    ElseIf (Seleccionado = "2+Ptos") Then
                        Pto2HMS_btn.Checked = True
                        'Recupera del archivo las 2+entradas luego actualiza las tablas (primero checa si ya hay filas).
                        DataGridView2oMasPtos.Rows.Clear()
                        Dim NumEntradas As Integer
                        ' Count of grid rows, followed by four lines per row in the same column
                        ' order SalvarProyecto uses. For example, 2 gives 8 more lines.
                        NumEntradas = CInt(Trim(LineInput(Arch)))

                        ' The grid was cleared just before, so the file's rows replace any
                        ' existing ones instead of being appended.
                        DataGridView2oMasPtos.Rows.Add(NumEntradas)
                        For i As Integer = 0 To DataGridView2oMasPtos.Rows.Count - 1
                            DataGridView2oMasPtos.Rows(i).Cells(0).Value = Trim(LineInput(Arch))
                            DataGridView2oMasPtos.Rows(i).Cells(1).Value = Trim(LineInput(Arch))
                            DataGridView2oMasPtos.Rows(i).Cells(2).Value = Trim(LineInput(Arch))
                            Dim MetodoControl As String = Trim(LineInput(Arch))
                            ' The fourth column is a combo cell. The read value is added to its
                            ' Items before being set as Value, because a combo cell rejects values
                            ' not in its list.
                            Dim dgvcc As DataGridViewComboBoxCell = CType(DataGridView2oMasPtos.Rows(i).Cells(3), DataGridViewComboBoxCell)
                            dgvcc.Items.Add(MetodoControl)
                            dgvcc.Value = MetodoControl

                        Next
                    End If

                End If

                If (MetodoAEmplear = "Racional") Then
                    MetRacional_btn.Checked = True

                    'Lee los datos del pestaña Racional
                    txtAMEDet.Text = LineInput(Arch)
                    txtFNDet.Text = LineInput(Arch)
                    txtTopo.Text = LineInput(Arch)
                    txtCauces.Text = LineInput(Arch)
                    txtCuencas.Text = LineInput(Arch)
                End If

                If (MetodoAEmplear = "Hidrometrico") Then
                    MetHidrometrico_btn.Checked = True

                    'Lee los datos del pestaña Hidrometrico
                    txtNumEscenarios.Text = LineInput(Arch)
                    ' The hydrometric block is two lines. The second is a file path that
                    ' LeeCurvaGastos then loads as the curve.
                    txtCurvaGasto.Text = LineInput(Arch)

                    'Carga la curva
                    LeeCurvaGastos(txtCurvaGasto.Text)
                End If
            Else
                ' Unrecognised type tag: the header fields are already filled but nothing else is
                ' read. The problem is reported at progress 0 in command mode, or in a message
                ' box.
                If RunCom Then
                    PescaEventoHec(0, My.Resources.wrongDAT)
                Else
                    MessageBox.Show(My.Resources.wrongDAT, My.Application.Info.AssemblyName, _
                              MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Any read or conversion error, such as a non-numeric row count, ends here. Controls
            ' filled before the error keep their new values.
            If RunCom Then
                PescaEventoHec(0, My.Resources.errorLoadingDat + ex.Message)
            Else
                MessageBox.Show(My.Resources.errorLoadingDat + ex.Message, My.Application.Info.AssemblyName, _
                        MessageBoxButtons.OK)
            End If
        Finally
            FileClose(Arch)
        End Try

        'Rehabilita El form
        Me.Enabled = True
        Me.Cursor = Cursors.Default
        Application.DoEvents()

    End Sub

    'Salva los datos (textos) del momento en que se solicita
    Private Sub SalvarProyecto(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalvarProyectoToolStripMenuItem.Click, GuardarToolStripButton.Click
        Dim Arch As Integer

        'Prepara para salvar los datos
        DialSave.DefaultExt = "dat"
        ' Proposes the last saved project path, or "Datos.dat" for a project not saved yet.
        DialSave.Filter = My.Resources.filesDAT
        If ArchivoProyecto <> "" Then
            DialSave.FileName = ArchivoProyecto
        Else
            DialSave.FileName = "Datos.dat"
        End If

        ' Saving must accept a name that does not exist yet.
        DialSave.CheckFileExists = False
        If DialSave.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        'Graba en el archivo los datos
        ArchivoProyecto = DialSave.FileName
        Me.Text = TitGen + System.IO.Path.GetFileName(ArchivoProyecto)

        Arch = FreeFile()
        ' Output mode creates the file or overwrites an existing one completely.
        FileOpen(Arch, ArchivoProyecto, OpenMode.Output, OpenAccess.Write)

        'Los datos de HEC-RAS
        PrintLine(Arch, txtArchHEC.Text)
        PrintLine(Arch, txtPolPaisDet.Text)
        PrintLine(Arch, txtAMEResDet.Text)
        PrintLine(Arch, Zone_tbx.Text)
        PrintLine(Arch, Hemisferio_combo.Text)
        PrintLine(Arch, Datum_combo.Text)
        PrintLine(Arch, Nx_tbx.Text)
        PrintLine(Arch, Ny_tbx.Text)


        ' Chooses the block by the selected tab's Name. If neither tab is selected, only the eight
        ' header lines are written.
        If TabControlInundacion.SelectedTab.Name = "TabPageSimplificada" Then
            PrintLine(Arch, "Simplificada")
            'Imprime el TabPageSimplificada
            PrintLine(Arch, txtAME.Text)
            PrintLine(Arch, txtFN.Text)
            PrintLine(Arch, txtMDE.Text)
            PrintLine(Arch, txtPolPais.Text)
            PrintLine(Arch, txtAMERes.Text)
        ElseIf TabControlInundacion.SelectedTab.Name = "TabPageDetallada" Then
            PrintLine(Arch, "Detallada")
            ' Each method tag is followed by exactly the lines the matching branch in
            ' CargarProyecto reads.
            If MetHMS_btn.Checked = True Then
                PrintLine(Arch, "HMS")
                'Imprime el pestaña HMS
                PrintLine(Arch, txtAMEHMSDet.Text)
                PrintLine(Arch, txtProjHMSDet.Text)
                PrintLine(Arch, txtCorridaHMSDet.Text)
                PrintLine(Arch, txtDuracionHMSDet.Text)

                PrintLine(Arch, txtPPrecip10Det.Text)
                PrintLine(Arch, txtPPrecip20Det.Text)
                PrintLine(Arch, txtPPrecip30Det.Text)
                PrintLine(Arch, txtPPrecip40Det.Text)
                PrintLine(Arch, txtPPrecip50Det.Text)
                PrintLine(Arch, txtPPrecip60Det.Text)
                PrintLine(Arch, txtPPrecip70Det.Text)
                PrintLine(Arch, txtPPrecip80Det.Text)
                PrintLine(Arch, txtPPrecip90Det.Text)
                PrintLine(Arch, txtPPrecip100Det.Text)
                ' If neither point option is checked, nothing follows the precipitation lines.
                If Pto1HMS_btn.Checked Then
                    PrintLine(Arch, "1Pto")
                ElseIf Pto2HMS_btn.Checked Then
                    PrintLine(Arch, "2+Ptos")
                    ' Row count first, then four values per row. EditedFormattedValue also
                    ' captures text still being edited in a cell.
                    PrintLine(Arch, DataGridView2oMasPtos.Rows.Count)
                    ' Runs k from 1 to the count and indexes with k - 1.
                    For k As Integer = 1 To DataGridView2oMasPtos.Rows.Count
                        PrintLine(Arch, DataGridView2oMasPtos.Rows.Item(k - 1).Cells(0).EditedFormattedValue)
                        PrintLine(Arch, DataGridView2oMasPtos.Rows.Item(k - 1).Cells(1).EditedFormattedValue)
                        PrintLine(Arch, DataGridView2oMasPtos.Rows.Item(k - 1).Cells(2).EditedFormattedValue)
                        PrintLine(Arch, DataGridView2oMasPtos.Rows.Item(k - 1).Cells(3).EditedFormattedValue)
                    Next
                End If
            End If
            ' Racional and Hidrometrico are tested separately from HMS; only the checked method
            ' button writes its block.
            If MetRacional_btn.Checked Then
                PrintLine(Arch, "Racional")
                'Imprime el pestaña Racional
                PrintLine(Arch, txtAMEDet.Text)
                PrintLine(Arch, txtFNDet.Text)
                PrintLine(Arch, txtTopo.Text)
                PrintLine(Arch, txtCauces.Text)
                PrintLine(Arch, txtCuencas.Text)
            End If

            If MetHidrometrico_btn.Checked Then
                PrintLine(Arch, "Hidrometrico")
                'Imprime el pestaña Hidrometrico
                PrintLine(Arch, txtNumEscenarios.Text)
                PrintLine(Arch, txtCurvaGasto.Text)
            End If
        End If

        FileClose(Arch)

    End Sub

    'Acerca de
    Private Sub AcercaDeWELTEZOInundaciónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcercaDeWELTEZOInundaciónToolStripMenuItem.Click, ToolStripButton1.Click
        AboutBox1.ShowDialog()
    End Sub

    'Abre ventana nueva, elimina bitmap y Borra textos
    Private Sub NuevoProyecto(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoProyectoToolStripMenuItem.Click, NuevoToolStripButton.Click
        ' The title is set before anything is cleared.
        Me.Text = TitGen + My.Resources.newProject
        Me.lblAvances.Visible = False

        ' Drops the displayed image, clears the shared bitmap, and draws the blank bitmap back
        ' into the picture box.
        picMapa.Image = Nothing
        GPicMapa.ClearBM()
        GPicMapa.DibujaAPictureBox(picMapa)
        picMapa.Refresh()
        My.Application.DoEvents()
        ' CargaForma receives a text label as its sender.
        CargaForma("Desde nuevo proyecto", New System.EventArgs())

        ' Only the selected tab's fields are emptied. The HEC-RAS header boxes are cleared only in
        ' the detailed branch.
        If TabControlInundacion.SelectedTab.Name = "TabPageSimplificada" Then
            'Vacia datos de la ventana
            txtAME.Text = Nothing
            txtAMERes.Text = Nothing
            txtFN.Text = Nothing
            txtMDE.Text = Nothing
            txtPolPais.Text = Nothing

            ' Unchecking these options fires RedibujaSimplificado for each one that was checked.
            optDibZona.Checked = False
            optDibFN.Checked = False
            optDibFExp.Checked = False
            optDibPais.Checked = False
            optDibPais.Checked = False

        ElseIf TabControlInundacion.SelectedTab.Name = "TabPageDetallada" Then

            'Vacia datos de la ventana
            txtAMEHMSDet.Text = Nothing
            txtProjHMSDet.Text = Nothing
            txtCorridaHMSDet.Text = Nothing
            txtDuracionHMSDet.Text = Nothing

            txtPPrecip10Det.Text = Nothing
            txtPPrecip20Det.Text = Nothing
            txtPPrecip30Det.Text = Nothing
            txtPPrecip40Det.Text = Nothing
            txtPPrecip50Det.Text = Nothing
            txtPPrecip60Det.Text = Nothing
            txtPPrecip70Det.Text = Nothing
            txtPPrecip80Det.Text = Nothing
            txtPPrecip90Det.Text = Nothing
            txtPPrecip100Det.Text = Nothing

            txtAMEDet.Text = Nothing
            txtFNDet.Text = Nothing
            txtTopo.Text = Nothing
            txtCauces.Text = Nothing
            txtCuencas.Text = Nothing

            txtArchHEC.Text = Nothing
            txtPolPaisDet.Text = Nothing
            txtAMEResDet.Text = Nothing


            txtCurvaGasto.Text = Nothing
            ' Removes every plotted curve from the ZedGraph control and repaints it empty.
            ZedFis.GraphPane.CurveList.Clear()
            ZedFis.Refresh()

        End If


    End Sub

    'Despliega ayuda
    Private Sub AyudaToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AyudaToolStripMenuItem1.Click, AyudaToolStripButton.Click
        ' The help file is expected in an Ayuda folder beside the executable.
        hlp.HelpNamespace = My.Computer.FileSystem.GetParentPath(Application.ExecutablePath) + "\Ayuda\Ayuda_IT-Inundacion.chm"
        Help.ShowHelp(Me, hlp.HelpNamespace)

    End Sub

    'Abre el proyecto HEC-RAS indicado
    Private Sub HEC_Ras_bm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HEC_Ras_bm.Click
        ' The flag is set before Hec opens the project named in the text box.
        AbrioHECRAS = True
        Hec.AbrirHECRAS(txtArchHEC.Text)
    End Sub

    Private Sub RedibujaSimplificado(ByVal sender As System.Object, ByVal e As System.EventArgs) _
         Handles optDibPais.CheckedChanged, optDibFN.CheckedChanged, optDibZona.CheckedChanged, _
         optDibFExp.CheckedChanged
        ' Any of the four simplified-map options redraws the simplified map.
        DibujarSimplificada("Desde redibujar", New System.EventArgs())
    End Sub

    Private Sub ParamAmenaza_gbx_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ParamAmenaza_gbx.EnabledChanged
        ' When the group is enabled, each radio button is usable only if its matching check box is
        ' checked. Velocity is selected only when depth is off and velocity is on. Every other
        ' case, including both off, selects depth.
        If ParamAmenaza_gbx.Enabled Then
            Tirante_rbtn.Enabled = Tirante_cbx.Checked
            VelMedia_rbtn.Enabled = VelMedia_cbx.Checked
            If (Tirante_cbx.Checked = False) And (VelMedia_cbx.Checked = True) Then VelMedia_rbtn.Checked = True Else Tirante_rbtn.Checked = True
        End If
    End Sub

    Private Sub Redibujado(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles optDibPaisDet.CheckStateChanged, optDibZonaDet.CheckStateChanged, _
    optDibFNDet.CheckStateChanged, optDibTopo.CheckStateChanged, optDibCauce.CheckStateChanged, optDibCuenca.CheckStateChanged, optDibPtos.CheckStateChanged, optDibTopoDet.CheckStateChanged, NumericUpDown1.ValueChanged
        ' Redraws of the detailed map are skipped entirely in command mode.
        If RunCom Then Exit Sub

        DibujarDetallada("Desde redibujar", New System.EventArgs())

    End Sub

    Private Sub ActivaBtnHECRAS(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControlInundacion.SelectedIndexChanged
        'Habilita el poder abrir directamente el HEC-RAS
        If (TabControlInundacion.SelectedTab Is TabPageDetallada) Then HEC_Ras_bm.Enabled = True Else HEC_Ras_bm.Enabled = False
    End Sub

    Private Sub RedibujaPicMapa(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMapa.Paint
        'Dibuja imagen en el pic
        If (GPicMapa.BM Is Nothing) Then Exit Sub
        ' Copies only the invalidated rectangle, using the same rectangle as source and target.
        ' Bitmap pixels therefore map one to one onto the picture box.
        e.Graphics.DrawImage(GPicMapa.BM, e.ClipRectangle, e.ClipRectangle, GraphicsUnit.Pixel)
    End Sub

    Private Sub TextosEnToolTip(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFN.MouseEnter, _
        txtAMERes.MouseEnter, txtMDE.MouseEnter, txtAME.MouseEnter, txtPolPais.MouseEnter, txtAMEResDet.MouseEnter, _
        txtPolPaisDet.MouseEnter, txtArchHEC.MouseEnter, txtFNDet.MouseEnter, txtAMEDet.MouseEnter, txtTopo.MouseEnter, _
        txtCuencas.MouseEnter, txtCauces.MouseEnter

        ' Shows a text box's full contents, such as a long path, as a tooltip on hover. Any other
        ' sender only hides the tooltip.
        If (Not (TypeOf (sender) Is TextBox)) Then ToolTip1.Hide(Me) : Exit Sub
        Dim Txt As TextBox = CType(sender, TextBox)
        ToolTip1.Show(Txt.Text, Txt)
        ToolTip1.Hide(Me)
    End Sub


    Public Sub PescaEventoHec(avance As Double, mens As String) Handles Hec.Avance
        Dim CursorAux As Cursor

        CursorAux = Me.Cursor

        ' Clamps the reported progress to the bar's range; for example, 120 with a maximum of 100
        ' shows 100. CInt then rounds to the nearest integer.
        If (avance > ProgressBar2.Maximum) Then avance = ProgressBar2.Maximum
        If (avance < ProgressBar2.Minimum) Then avance = ProgressBar2.Minimum
        ProgressBar2.Value = CInt(avance)
        If Not ProgressBar2.Visible Then ProgressBar2.Visible = True
        ProgressBar2.Refresh()

        Me.lblAvances.Text = mens
        If Not lblAvances.Visible Then lblAvances.Visible = True
        lblAvances.Refresh()

        ' Logs each event as "[message][progress]". The progress text goes through BuscaReemplaza
        ' with a comma and a dot first.
        ModGeneral.AgregarDatoLog("[" + mens + "]" + "[" & BuscaReemplaza(CStr(avance), ",", ".") & "]")

        ' The cursor saved at entry is put back, so a wait cursor set by the caller survives the
        ' update.
        Me.Cursor = CursorAux

    End Sub

    Private Sub DesactivaPestañaMetodos(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MetHMS_btn.CheckedChanged, MetRacional_btn.CheckedChanged, MetHidrometrico_btn.CheckedChanged

        ' Enables only the group box of the checked method and disables the other two.
        If MetHidrometrico_btn.Checked Then
            MetHidrometrico_gbx.Enabled = True
            MetRacional_gbx.Enabled = False
            MetHMS_gbx.Enabled = False
        End If

        If MetRacional_btn.Checked Then
            MetHidrometrico_gbx.Enabled = False
            MetRacional_gbx.Enabled = True
            MetHMS_gbx.Enabled = False
        End If

        If MetHMS_btn.Checked Then
            MetHidrometrico_gbx.Enabled = False
            MetRacional_gbx.Enabled = False
            MetHMS_gbx.Enabled = True
            ' Choosing HMS resets it to the single point option. That fires
            ' DesactivaPestañaPtosHMS, which clears the points grid.
            Pto1HMS_btn.Checked = True
        End If

    End Sub

    Private Sub DesactivaPestañaPtosHMS(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Pto1HMS_btn.CheckedChanged
        'Habilita Tabla y carga info de puntos
        If CargandoProyectoExistente Then Exit Sub
        ' Handles only Pto1HMS_btn. Checking the second option unchecks the first and fires this
        ' handler, which reaches the ElseIf branch.
        If (Pto1HMS_btn.Checked) Then
            PtosEntradaQ_gbx.Enabled = False
            DataGridView2oMasPtos.Rows.Clear()
        ElseIf (Pto2HMS_btn.Checked) Then
            ActualizaTabla2MasEntradas()
        End If

    End Sub

    Private Sub CambioArchivosHEC(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles txtArchHEC.TextChanged, txtProjHMSDet.TextChanged
        If Not (TypeOf (sender) Is TextBox) Then Exit Sub
        ' A changed HEC-RAS or HMS project path rebuilds the points table only in HMS mode with
        ' two or more points.
        If (MetHMS_btn.Checked = True And Pto2HMS_btn.Checked = True) Then
            ActualizaTabla2MasEntradas()
        End If
    End Sub

End Class
