''' <summary>
''' Drives Form1 in the test process. Each test opens a window, fills its boxes or clicks its menu
''' items and buttons, then checks the texts, checked states, enabled groups, the plotted curve or
''' the HEC-RAS control it produced. Where a click raises a file dialog or message box, the answer
''' is set up with Responde before that click. The constructor runs PreparaDominio, so the base
''' folder ends with its separator before any test reaches CtrlHecRas, as the HEC-RAS button test
''' does.
''' </summary>
Public Class Form1Tests

    Public Sub New()
        PreparaDominio()
    End Sub

    ' Save through the menu, New project, then Open through the toolbar, for each method.
    <Fact>
    Public Sub SavedProjectOpensBackIntoTheSameBoxes()
        Dim Ventana As Form1 = AbreVentana()
        Ventana.txtArchHEC.Text = "C:\rios\Ejemplo.prj"
        Ventana.txtAMEResDet.Text = "C:\rios\Resultado.ame"
        Ventana.Zone_tbx.Text = "14"
        Ventana.Hemisferio_combo.Text = "North"
        Ventana.Datum_combo.Text = "WGS84"
        Ventana.Nx_tbx.Text = "40"
        Ventana.Ny_tbx.Text = "30"
        Dim Metodos As New Dictionary(Of RadioButton, TextBox()) From {
            {Ventana.MetHMS_btn, {Ventana.txtAMEHMSDet, Ventana.txtProjHMSDet, Ventana.txtCorridaHMSDet, Ventana.txtDuracionHMSDet, Ventana.txtPPrecip10Det, Ventana.txtPPrecip100Det}},
            {Ventana.MetRacional_btn, {Ventana.txtAMEDet, Ventana.txtFNDet, Ventana.txtTopo, Ventana.txtCauces, Ventana.txtCuencas}},
            {Ventana.MetHidrometrico_btn, {Ventana.txtNumEscenarios, Ventana.txtCurvaGasto}}}
        For Each Metodo In Metodos
            Metodo.Key.Checked = True
            For Each Caja As TextBox In Metodo.Value
                Caja.Text = Caja.Name & ".txt"
            Next
            Dim Proyecto As String = Temporal(".dat")
            ' Saving asks for a file, so the answer is set up before the menu click. The title
            ' then shows that file's name.
            Responde(EligeArchivo(Proyecto))
            Ventana.SalvarProyectoToolStripMenuItem.PerformClick()
            Assert.Equal("IT-Inundación | " & Path.GetFileName(Proyecto), Ventana.Text)

            ' New project must empty the HEC-RAS box and the method's last box. Otherwise the
            ' values checked after Open could be leftovers rather than read from the file.
            Ventana.NuevoProyectoToolStripMenuItem.PerformClick()
            Assert.Equal("", Ventana.txtArchHEC.Text)
            Assert.Equal("", Metodo.Value.Last().Text)

            Responde(EligeArchivo(Proyecto))
            Ventana.AbrirToolStripButton.PerformClick()
            Assert.True(Metodo.Key.Checked)
            Assert.Equal({"C:\rios\Ejemplo.prj", "C:\rios\Resultado.ame", "14", "North", "WGS84", "40", "30"},
                         {Ventana.txtArchHEC.Text, Ventana.txtAMEResDet.Text, Ventana.Zone_tbx.Text, Ventana.Hemisferio_combo.Text, Ventana.Datum_combo.Text, Ventana.Nx_tbx.Text, Ventana.Ny_tbx.Text})
            Assert.Equal(Metodo.Value.Select(Function(c) c.Name & ".txt"), Metodo.Value.Select(Function(c) c.Text))
            File.Delete(Proyecto)
        Next
        Libera(Ventana)
    End Sub

    ' The project given with /PR is loaded once; a later Open project asks for its file.
    <Fact>
    Public Sub OpenAfterStartWithProjectAsksForTheFile()
        Dim Proyectos() As String = {Temporal(".dat"), Temporal(".dat")}
        For k As Integer = 0 To 1
            ' Project layout as these files write it: the .prj, two blank lines, zone, hemisphere,
            ' datum, Nx, Ny, "Detallada", the method, then the method's own values.
            File.WriteAllLines(Proyectos(k), {"C:\rios\Ejemplo" & k & ".prj", "", "", "14", "North", "WGS84", "40", "30", "Detallada", "Hidrometrico", "5", ""})
        Next
        Dim Ventana As Form1 = AbreVentana()
        ' ArchivoDirecto stands where /PR puts its project, so the first Open reads it without a
        ' dialog. The second Open gets Ejemplo1 only if ArchivoDirecto is not used again and the
        ' dialog is asked.
        ModGeneral.ArchivoDirecto = Proyectos(0)
        Ventana.AbrirProyectoExistenteToolStripMenuItem.PerformClick()
        Assert.Equal("C:\rios\Ejemplo0.prj", Ventana.txtArchHEC.Text)
        Responde(EligeArchivo(Proyectos(1)))
        Ventana.AbrirToolStripButton.PerformClick()
        Assert.Equal("C:\rios\Ejemplo1.prj", Ventana.txtArchHEC.Text)
        Libera(Ventana)
        Array.ForEach(Proyectos, AddressOf File.Delete)
    End Sub

    <Fact>
    Public Sub FileThatIsNotAProjectIsReported()
        Dim Proyecto As String = Temporal(".dat")
        ' Same layout as a valid project, except that the ninth line is "Otra cosa" instead of
        ' "Detallada". The file must be refused with the wrongDAT message.
        File.WriteAllLines(Proyecto, {"a", "b", "c", "14", "North", "WGS84", "40", "30", "Otra cosa"})
        Dim Ventana As Form1 = AbreVentana()
        Dim Textos As New List(Of String)
        Responde(EligeArchivo(Proyecto), Lee(Textos))
        Ventana.AbrirProyectoExistenteToolStripMenuItem.PerformClick()
        Assert.Contains(WindowsApplication1.My.Resources.wrongDAT, Textos)
        Libera(Ventana)
        File.Delete(Proyecto)
    End Sub

    ' Double-clicking the rating-curve box asks for the file, reads it and plots it.
    <Fact>
    Public Sub RatingCurveIsReadAndPlotted()
        Dim Curva As String = CurvaDeGastos()
        Dim Ventana As Form1 = AbreVentana()
        Responde(EligeArchivo(Curva))
        DobleClic(Ventana.txtCurvaGasto)
        Assert.Equal(Curva, Ventana.txtCurvaGasto.Text)
        ' The rating curve is the first curve of ZedFis. Its fourth point is checked against the
        ' file's last row.
        Dim Puntos As ZedGraph.IPointList = Ventana.ZedFis.GraphPane.CurveList(0).Points
        Assert.Equal(4, Puntos.Count)
        Assert.Equal({800.0, 100.0}, {Puntos(3).X, Puntos(3).Y})
        Libera(Ventana)
        File.Delete(Curva)
    End Sub

    <Fact>
    Public Sub ChosenMethodEnablesItsGroupOnly()
        Dim Ventana As Form1 = AbreVentana()
        Ventana.MetRacional_btn.Checked = True
        ' Checking one method's radio button enables its group box and disables the other two.
        Assert.Equal({False, True, False}, {Ventana.MetHMS_gbx.Enabled, Ventana.MetRacional_gbx.Enabled, Ventana.MetHidrometrico_gbx.Enabled})
        Ventana.MetHMS_btn.Checked = True
        Assert.Equal({True, False, False}, {Ventana.MetHMS_gbx.Enabled, Ventana.MetRacional_gbx.Enabled, Ventana.MetHidrometrico_gbx.Enabled})
        ' Switching to HEC-HMS also selects Pto1HMS_btn.
        Assert.True(Ventana.Pto1HMS_btn.Checked)
        Libera(Ventana)
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramTitle()
        Dim Ventana As Form1 = AbreVentana()
        Dim Textos As New List(Of String)
        Responde(Lee(Textos))
        Ventana.AcercaDeWELTEZOInundaciónToolStripMenuItem.PerformClick()
        Assert.Contains("IT-Inundación", Textos)
        Libera(Ventana)
    End Sub

    <Fact>
    Public Sub HecRasButtonOpensTheProjectInHecRas()
        Dim Ventana As Form1 = AbreVentana()
        Ventana.txtArchHEC.Text = CopiaProyecto("Permanente")
        Ventana.HEC_Ras_bm.PerformClick()
        ' The HEC-RAS control got its geometry file from the project path with the extension .g01.
        Assert.Equal(Path.ChangeExtension(Ventana.txtArchHEC.Text, ".g01"), HecDe(Ventana).GeomFile)
        Libera(Ventana)
    End Sub

End Class
