Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Label6 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Dim Label7 As System.Windows.Forms.Label
        Dim Label17 As System.Windows.Forms.Label
        Dim Label18 As System.Windows.Forms.Label
        Dim Label19 As System.Windows.Forms.Label
        Dim Label24 As System.Windows.Forms.Label
        Dim Label8 As System.Windows.Forms.Label
        Dim Label5 As System.Windows.Forms.Label
        Dim Label15 As System.Windows.Forms.Label
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Dial1 = New System.Windows.Forms.OpenFileDialog()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ArchivoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NuevoProyectoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbrirProyectoExistenteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SalvarProyectoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SalirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AyudaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AyudaToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AcercaDeWELTEZOInundaciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DialSave = New System.Windows.Forms.SaveFileDialog()
        Me.picMapa = New System.Windows.Forms.PictureBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.NuevoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.AbrirToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.GuardarToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.Ejecutar = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.HEC_Ras_bm = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.AyudaToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.TabControlInundacion = New System.Windows.Forms.TabControl()
        Me.TabPageDetallada = New System.Windows.Forms.TabPage()
        Me.TabDatos = New System.Windows.Forms.TabControl()
        Me.TabDatosGenerales = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.TiempoResid_cbx = New System.Windows.Forms.CheckBox()
        Me.Tirante_cbx = New System.Windows.Forms.CheckBox()
        Me.VelMedia_cbx = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.MetHMS_btn = New System.Windows.Forms.RadioButton()
        Me.MetHidrometrico_btn = New System.Windows.Forms.RadioButton()
        Me.MetRacional_btn = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Ny_tbx = New System.Windows.Forms.TextBox()
        Me.Nx_tbx = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Geo_gbx = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Zone_tbx = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Datum_combo = New System.Windows.Forms.ComboBox()
        Me.Hemisferio_combo = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtArchHEC = New System.Windows.Forms.TextBox()
        Me.txtAMEResDet = New System.Windows.Forms.TextBox()
        Me.txtPolPaisDet = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TabMetHMS = New System.Windows.Forms.TabPage()
        Me.MetHMS_gbx = New System.Windows.Forms.GroupBox()
        Me.TabControlMetHMS = New System.Windows.Forms.TabControl()
        Me.TabPageDatosHMS = New System.Windows.Forms.TabPage()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.nudEscFinal = New System.Windows.Forms.NumericUpDown()
        Me.nudEscInicial = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Pto2HMS_btn = New System.Windows.Forms.RadioButton()
        Me.Pto1HMS_btn = New System.Windows.Forms.RadioButton()
        Me.txtCorridaHMSDet = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtDuracionHMSDet = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.txtAMEHMSDet = New System.Windows.Forms.TextBox()
        Me.txtProjHMSDet = New System.Windows.Forms.TextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtPPrecip100Det = New System.Windows.Forms.TextBox()
        Me.txtPPrecip90Det = New System.Windows.Forms.TextBox()
        Me.txtPPrecip80Det = New System.Windows.Forms.TextBox()
        Me.txtPPrecip70Det = New System.Windows.Forms.TextBox()
        Me.txtPPrecip60Det = New System.Windows.Forms.TextBox()
        Me.txtPPrecip50Det = New System.Windows.Forms.TextBox()
        Me.txtPPrecip40Det = New System.Windows.Forms.TextBox()
        Me.txtPPrecip30Det = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txtPPrecip10Det = New System.Windows.Forms.TextBox()
        Me.txtPPrecip20Det = New System.Windows.Forms.TextBox()
        Me.TabPageEntradasCaudal = New System.Windows.Forms.TabPage()
        Me.PtosEntradaQ_gbx = New System.Windows.Forms.GroupBox()
        Me.DataGridView2oMasPtos = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxRiver = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxReach = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxCrossSection = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewComboBoxSubbasin = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.TabMetRacional = New System.Windows.Forms.TabPage()
        Me.MetRacional_gbx = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtAMEDet = New System.Windows.Forms.TextBox()
        Me.txtFNDet = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtTopo = New System.Windows.Forms.TextBox()
        Me.lblTopo = New System.Windows.Forms.Label()
        Me.txtCauces = New System.Windows.Forms.TextBox()
        Me.txtCuencas = New System.Windows.Forms.TextBox()
        Me.TabMetHidrometrico = New System.Windows.Forms.TabPage()
        Me.MetHidrometrico_gbx = New System.Windows.Forms.GroupBox()
        Me.txtNumEscenarios = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.ZedFis = New ZedGraph.ZedGraphControl()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtCurvaGasto = New System.Windows.Forms.TextBox()
        Me.btnCancelarDet = New System.Windows.Forms.Button()
        Me.btnCalcularDet = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ParamAmenaza_gbx = New System.Windows.Forms.GroupBox()
        Me.TiempoResid_rbtn = New System.Windows.Forms.RadioButton()
        Me.VelMedia_rbtn = New System.Windows.Forms.RadioButton()
        Me.Tirante_rbtn = New System.Windows.Forms.RadioButton()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.optDibFNDet = New System.Windows.Forms.CheckBox()
        Me.cmdDibujarPend = New System.Windows.Forms.Button()
        Me.optDibZonaDet = New System.Windows.Forms.CheckBox()
        Me.optDibPaisDet = New System.Windows.Forms.CheckBox()
        Me.optDibCuenca = New System.Windows.Forms.CheckBox()
        Me.optDibTopoDet = New System.Windows.Forms.CheckBox()
        Me.optDibTopo = New System.Windows.Forms.CheckBox()
        Me.optDibPtos = New System.Windows.Forms.CheckBox()
        Me.optDibCauce = New System.Windows.Forms.CheckBox()
        Me.TabPageSimplificada = New System.Windows.Forms.TabPage()
        Me.txtPolPais = New System.Windows.Forms.TextBox()
        Me.gBoxDibujo = New System.Windows.Forms.GroupBox()
        Me.optDibPais = New System.Windows.Forms.CheckBox()
        Me.optDibFExp = New System.Windows.Forms.CheckBox()
        Me.optDibFN = New System.Windows.Forms.CheckBox()
        Me.cmdDibujar = New System.Windows.Forms.Button()
        Me.optDibZona = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtMDE = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.txtAME = New System.Windows.Forms.TextBox()
        Me.btnCalcular = New System.Windows.Forms.Button()
        Me.txtFN = New System.Windows.Forms.TextBox()
        Me.txtAMERes = New System.Windows.Forms.TextBox()
        Me.lblAvances = New System.Windows.Forms.Label()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.hlp = New System.Windows.Forms.HelpProvider()
        Me.TimActualLog = New System.Windows.Forms.Timer(Me.components)
        Label6 = New System.Windows.Forms.Label()
        Label7 = New System.Windows.Forms.Label()
        Label17 = New System.Windows.Forms.Label()
        Label18 = New System.Windows.Forms.Label()
        Label19 = New System.Windows.Forms.Label()
        Label24 = New System.Windows.Forms.Label()
        Label8 = New System.Windows.Forms.Label()
        Label5 = New System.Windows.Forms.Label()
        Label15 = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.picMapa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.TabControlInundacion.SuspendLayout()
        Me.TabPageDetallada.SuspendLayout()
        Me.TabDatos.SuspendLayout()
        Me.TabDatosGenerales.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Geo_gbx.SuspendLayout()
        Me.TabMetHMS.SuspendLayout()
        Me.MetHMS_gbx.SuspendLayout()
        Me.TabControlMetHMS.SuspendLayout()
        Me.TabPageDatosHMS.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.nudEscFinal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudEscInicial, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabPageEntradasCaudal.SuspendLayout()
        Me.PtosEntradaQ_gbx.SuspendLayout()
        CType(Me.DataGridView2oMasPtos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabMetRacional.SuspendLayout()
        Me.MetRacional_gbx.SuspendLayout()
        Me.TabMetHidrometrico.SuspendLayout()
        Me.MetHidrometrico_gbx.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.ParamAmenaza_gbx.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageSimplificada.SuspendLayout()
        Me.gBoxDibujo.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label6
        '
        resources.ApplyResources(Label6, "Label6")
        Label6.Name = "Label6"
        Me.hlp.SetShowHelp(Label6, CType(resources.GetObject("Label6.ShowHelp"), Boolean))
        '
        'Label7
        '
        resources.ApplyResources(Label7, "Label7")
        Label7.Name = "Label7"
        Me.hlp.SetShowHelp(Label7, CType(resources.GetObject("Label7.ShowHelp"), Boolean))
        '
        'Label17
        '
        resources.ApplyResources(Label17, "Label17")
        Label17.Name = "Label17"
        Me.hlp.SetShowHelp(Label17, CType(resources.GetObject("Label17.ShowHelp"), Boolean))
        '
        'Label18
        '
        resources.ApplyResources(Label18, "Label18")
        Label18.Name = "Label18"
        Me.hlp.SetShowHelp(Label18, CType(resources.GetObject("Label18.ShowHelp"), Boolean))
        '
        'Label19
        '
        resources.ApplyResources(Label19, "Label19")
        Label19.Name = "Label19"
        Me.hlp.SetShowHelp(Label19, CType(resources.GetObject("Label19.ShowHelp"), Boolean))
        '
        'Label24
        '
        resources.ApplyResources(Label24, "Label24")
        Label24.Name = "Label24"
        Me.hlp.SetShowHelp(Label24, CType(resources.GetObject("Label24.ShowHelp"), Boolean))
        '
        'Label8
        '
        resources.ApplyResources(Label8, "Label8")
        Label8.Name = "Label8"
        Me.hlp.SetShowHelp(Label8, CType(resources.GetObject("Label8.ShowHelp"), Boolean))
        '
        'Label5
        '
        resources.ApplyResources(Label5, "Label5")
        Label5.Name = "Label5"
        Me.hlp.SetShowHelp(Label5, CType(resources.GetObject("Label5.ShowHelp"), Boolean))
        '
        'Label15
        '
        resources.ApplyResources(Label15, "Label15")
        Label15.Name = "Label15"
        Me.hlp.SetShowHelp(Label15, CType(resources.GetObject("Label15.ShowHelp"), Boolean))
        '
        'Dial1
        '
        Me.Dial1.FileName = "*.ame"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ArchivoToolStripMenuItem, Me.AyudaToolStripMenuItem})
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.hlp.SetShowHelp(Me.MenuStrip1, CType(resources.GetObject("MenuStrip1.ShowHelp"), Boolean))
        '
        'ArchivoToolStripMenuItem
        '
        Me.ArchivoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuevoProyectoToolStripMenuItem, Me.AbrirProyectoExistenteToolStripMenuItem, Me.SalvarProyectoToolStripMenuItem, Me.ToolStripSeparator1, Me.SalirToolStripMenuItem})
        Me.ArchivoToolStripMenuItem.Name = "ArchivoToolStripMenuItem"
        resources.ApplyResources(Me.ArchivoToolStripMenuItem, "ArchivoToolStripMenuItem")
        '
        'NuevoProyectoToolStripMenuItem
        '
        resources.ApplyResources(Me.NuevoProyectoToolStripMenuItem, "NuevoProyectoToolStripMenuItem")
        Me.NuevoProyectoToolStripMenuItem.Name = "NuevoProyectoToolStripMenuItem"
        '
        'AbrirProyectoExistenteToolStripMenuItem
        '
        resources.ApplyResources(Me.AbrirProyectoExistenteToolStripMenuItem, "AbrirProyectoExistenteToolStripMenuItem")
        Me.AbrirProyectoExistenteToolStripMenuItem.Name = "AbrirProyectoExistenteToolStripMenuItem"
        '
        'SalvarProyectoToolStripMenuItem
        '
        resources.ApplyResources(Me.SalvarProyectoToolStripMenuItem, "SalvarProyectoToolStripMenuItem")
        Me.SalvarProyectoToolStripMenuItem.Name = "SalvarProyectoToolStripMenuItem"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'SalirToolStripMenuItem
        '
        Me.SalirToolStripMenuItem.Name = "SalirToolStripMenuItem"
        resources.ApplyResources(Me.SalirToolStripMenuItem, "SalirToolStripMenuItem")
        '
        'AyudaToolStripMenuItem
        '
        Me.AyudaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AyudaToolStripMenuItem1, Me.AcercaDeWELTEZOInundaciónToolStripMenuItem})
        Me.AyudaToolStripMenuItem.Name = "AyudaToolStripMenuItem"
        resources.ApplyResources(Me.AyudaToolStripMenuItem, "AyudaToolStripMenuItem")
        '
        'AyudaToolStripMenuItem1
        '
        resources.ApplyResources(Me.AyudaToolStripMenuItem1, "AyudaToolStripMenuItem1")
        Me.AyudaToolStripMenuItem1.Name = "AyudaToolStripMenuItem1"
        '
        'AcercaDeWELTEZOInundaciónToolStripMenuItem
        '
        resources.ApplyResources(Me.AcercaDeWELTEZOInundaciónToolStripMenuItem, "AcercaDeWELTEZOInundaciónToolStripMenuItem")
        Me.AcercaDeWELTEZOInundaciónToolStripMenuItem.Name = "AcercaDeWELTEZOInundaciónToolStripMenuItem"
        '
        'picMapa
        '
        Me.picMapa.BackColor = System.Drawing.Color.White
        Me.picMapa.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.picMapa, "picMapa")
        Me.picMapa.Name = "picMapa"
        Me.hlp.SetShowHelp(Me.picMapa, CType(resources.GetObject("picMapa.ShowHelp"), Boolean))
        Me.picMapa.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.NuevoToolStripButton, Me.AbrirToolStripButton, Me.GuardarToolStripButton, Me.toolStripSeparator, Me.Ejecutar, Me.toolStripSeparator3, Me.HEC_Ras_bm, Me.ToolStripSeparator4, Me.ToolStripButton1, Me.AyudaToolStripButton})
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.hlp.SetShowHelp(Me.ToolStrip1, CType(resources.GetObject("ToolStrip1.ShowHelp"), Boolean))
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'NuevoToolStripButton
        '
        Me.NuevoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.NuevoToolStripButton, "NuevoToolStripButton")
        Me.NuevoToolStripButton.Name = "NuevoToolStripButton"
        '
        'AbrirToolStripButton
        '
        Me.AbrirToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.AbrirToolStripButton, "AbrirToolStripButton")
        Me.AbrirToolStripButton.Name = "AbrirToolStripButton"
        '
        'GuardarToolStripButton
        '
        Me.GuardarToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.GuardarToolStripButton, "GuardarToolStripButton")
        Me.GuardarToolStripButton.Name = "GuardarToolStripButton"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        resources.ApplyResources(Me.toolStripSeparator, "toolStripSeparator")
        '
        'Ejecutar
        '
        Me.Ejecutar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.Ejecutar, "Ejecutar")
        Me.Ejecutar.Name = "Ejecutar"
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        resources.ApplyResources(Me.toolStripSeparator3, "toolStripSeparator3")
        '
        'HEC_Ras_bm
        '
        Me.HEC_Ras_bm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HEC_Ras_bm.Image = My.Resources.Resources.HECRAS_logo
        Me.HEC_Ras_bm.Name = "HEC_Ras_bm"
        resources.ApplyResources(Me.HEC_Ras_bm, "HEC_Ras_bm")
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'AyudaToolStripButton
        '
        Me.AyudaToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.AyudaToolStripButton, "AyudaToolStripButton")
        Me.AyudaToolStripButton.Name = "AyudaToolStripButton"
        '
        'TabControlInundacion
        '
        Me.TabControlInundacion.Controls.Add(Me.TabPageDetallada)
        Me.TabControlInundacion.Controls.Add(Me.TabPageSimplificada)
        resources.ApplyResources(Me.TabControlInundacion, "TabControlInundacion")
        Me.TabControlInundacion.Name = "TabControlInundacion"
        Me.TabControlInundacion.SelectedIndex = 0
        Me.hlp.SetShowHelp(Me.TabControlInundacion, CType(resources.GetObject("TabControlInundacion.ShowHelp"), Boolean))
        '
        'TabPageDetallada
        '
        Me.TabPageDetallada.Controls.Add(Me.TabDatos)
        Me.TabPageDetallada.Controls.Add(Me.picMapa)
        Me.TabPageDetallada.Controls.Add(Me.btnCancelarDet)
        Me.TabPageDetallada.Controls.Add(Me.btnCalcularDet)
        Me.TabPageDetallada.Controls.Add(Me.GroupBox3)
        resources.ApplyResources(Me.TabPageDetallada, "TabPageDetallada")
        Me.TabPageDetallada.Name = "TabPageDetallada"
        Me.hlp.SetShowHelp(Me.TabPageDetallada, CType(resources.GetObject("TabPageDetallada.ShowHelp"), Boolean))
        Me.TabPageDetallada.UseVisualStyleBackColor = True
        '
        'TabDatos
        '
        Me.TabDatos.Controls.Add(Me.TabDatosGenerales)
        Me.TabDatos.Controls.Add(Me.TabMetHMS)
        Me.TabDatos.Controls.Add(Me.TabMetRacional)
        Me.TabDatos.Controls.Add(Me.TabMetHidrometrico)
        resources.ApplyResources(Me.TabDatos, "TabDatos")
        Me.TabDatos.Name = "TabDatos"
        Me.TabDatos.SelectedIndex = 0
        Me.hlp.SetShowHelp(Me.TabDatos, CType(resources.GetObject("TabDatos.ShowHelp"), Boolean))
        '
        'TabDatosGenerales
        '
        Me.TabDatosGenerales.Controls.Add(Me.GroupBox5)
        Me.TabDatosGenerales.Controls.Add(Me.GroupBox2)
        Me.TabDatosGenerales.Controls.Add(Label15)
        Me.TabDatosGenerales.Controls.Add(Me.GroupBox4)
        Me.TabDatosGenerales.Controls.Add(Me.Label10)
        Me.TabDatosGenerales.Controls.Add(Me.Geo_gbx)
        Me.TabDatosGenerales.Controls.Add(Me.txtArchHEC)
        Me.TabDatosGenerales.Controls.Add(Me.txtAMEResDet)
        Me.TabDatosGenerales.Controls.Add(Me.txtPolPaisDet)
        Me.TabDatosGenerales.Controls.Add(Me.Label16)
        resources.ApplyResources(Me.TabDatosGenerales, "TabDatosGenerales")
        Me.TabDatosGenerales.Name = "TabDatosGenerales"
        Me.hlp.SetShowHelp(Me.TabDatosGenerales, CType(resources.GetObject("TabDatosGenerales.ShowHelp"), Boolean))
        Me.TabDatosGenerales.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.TiempoResid_cbx)
        Me.GroupBox5.Controls.Add(Me.Tirante_cbx)
        Me.GroupBox5.Controls.Add(Me.VelMedia_cbx)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.hlp.SetShowHelp(Me.GroupBox5, CType(resources.GetObject("GroupBox5.ShowHelp"), Boolean))
        Me.GroupBox5.TabStop = False
        '
        'TiempoResid_cbx
        '
        resources.ApplyResources(Me.TiempoResid_cbx, "TiempoResid_cbx")
        Me.TiempoResid_cbx.Name = "TiempoResid_cbx"
        Me.hlp.SetShowHelp(Me.TiempoResid_cbx, CType(resources.GetObject("TiempoResid_cbx.ShowHelp"), Boolean))
        Me.TiempoResid_cbx.UseVisualStyleBackColor = True
        '
        'Tirante_cbx
        '
        Me.Tirante_cbx.Checked = True
        Me.Tirante_cbx.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.Tirante_cbx, "Tirante_cbx")
        Me.Tirante_cbx.Name = "Tirante_cbx"
        Me.hlp.SetShowHelp(Me.Tirante_cbx, CType(resources.GetObject("Tirante_cbx.ShowHelp"), Boolean))
        Me.Tirante_cbx.UseVisualStyleBackColor = True
        '
        'VelMedia_cbx
        '
        Me.VelMedia_cbx.Checked = True
        Me.VelMedia_cbx.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.VelMedia_cbx, "VelMedia_cbx")
        Me.VelMedia_cbx.Name = "VelMedia_cbx"
        Me.hlp.SetShowHelp(Me.VelMedia_cbx, CType(resources.GetObject("VelMedia_cbx.ShowHelp"), Boolean))
        Me.VelMedia_cbx.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.MetHMS_btn)
        Me.GroupBox2.Controls.Add(Me.MetHidrometrico_btn)
        Me.GroupBox2.Controls.Add(Me.MetRacional_btn)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.hlp.SetShowHelp(Me.GroupBox2, CType(resources.GetObject("GroupBox2.ShowHelp"), Boolean))
        Me.GroupBox2.TabStop = False
        '
        'MetHMS_btn
        '
        resources.ApplyResources(Me.MetHMS_btn, "MetHMS_btn")
        Me.MetHMS_btn.Checked = True
        Me.MetHMS_btn.Name = "MetHMS_btn"
        Me.hlp.SetShowHelp(Me.MetHMS_btn, CType(resources.GetObject("MetHMS_btn.ShowHelp"), Boolean))
        Me.MetHMS_btn.TabStop = True
        Me.MetHMS_btn.UseVisualStyleBackColor = True
        '
        'MetHidrometrico_btn
        '
        resources.ApplyResources(Me.MetHidrometrico_btn, "MetHidrometrico_btn")
        Me.MetHidrometrico_btn.Name = "MetHidrometrico_btn"
        Me.hlp.SetShowHelp(Me.MetHidrometrico_btn, CType(resources.GetObject("MetHidrometrico_btn.ShowHelp"), Boolean))
        Me.MetHidrometrico_btn.UseVisualStyleBackColor = True
        '
        'MetRacional_btn
        '
        resources.ApplyResources(Me.MetRacional_btn, "MetRacional_btn")
        Me.MetRacional_btn.Name = "MetRacional_btn"
        Me.hlp.SetShowHelp(Me.MetRacional_btn, CType(resources.GetObject("MetRacional_btn.ShowHelp"), Boolean))
        Me.MetRacional_btn.TabStop = True
        Me.MetRacional_btn.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Ny_tbx)
        Me.GroupBox4.Controls.Add(Me.Nx_tbx)
        Me.GroupBox4.Controls.Add(Me.Label28)
        Me.GroupBox4.Controls.Add(Me.Label29)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.hlp.SetShowHelp(Me.GroupBox4, CType(resources.GetObject("GroupBox4.ShowHelp"), Boolean))
        Me.GroupBox4.TabStop = False
        '
        'Ny_tbx
        '
        resources.ApplyResources(Me.Ny_tbx, "Ny_tbx")
        Me.Ny_tbx.Name = "Ny_tbx"
        Me.hlp.SetShowHelp(Me.Ny_tbx, CType(resources.GetObject("Ny_tbx.ShowHelp"), Boolean))
        '
        'Nx_tbx
        '
        resources.ApplyResources(Me.Nx_tbx, "Nx_tbx")
        Me.Nx_tbx.Name = "Nx_tbx"
        Me.hlp.SetShowHelp(Me.Nx_tbx, CType(resources.GetObject("Nx_tbx.ShowHelp"), Boolean))
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        Me.hlp.SetShowHelp(Me.Label28, CType(resources.GetObject("Label28.ShowHelp"), Boolean))
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        Me.hlp.SetShowHelp(Me.Label29, CType(resources.GetObject("Label29.ShowHelp"), Boolean))
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        Me.hlp.SetShowHelp(Me.Label10, CType(resources.GetObject("Label10.ShowHelp"), Boolean))
        '
        'Geo_gbx
        '
        Me.Geo_gbx.Controls.Add(Me.Label14)
        Me.Geo_gbx.Controls.Add(Me.Zone_tbx)
        Me.Geo_gbx.Controls.Add(Me.Label26)
        Me.Geo_gbx.Controls.Add(Me.Datum_combo)
        Me.Geo_gbx.Controls.Add(Me.Hemisferio_combo)
        Me.Geo_gbx.Controls.Add(Me.Label27)
        resources.ApplyResources(Me.Geo_gbx, "Geo_gbx")
        Me.Geo_gbx.Name = "Geo_gbx"
        Me.hlp.SetShowHelp(Me.Geo_gbx, CType(resources.GetObject("Geo_gbx.ShowHelp"), Boolean))
        Me.Geo_gbx.TabStop = False
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        Me.hlp.SetShowHelp(Me.Label14, CType(resources.GetObject("Label14.ShowHelp"), Boolean))
        '
        'Zone_tbx
        '
        Me.Zone_tbx.FormattingEnabled = True
        Me.Zone_tbx.Items.AddRange(New Object() {resources.GetString("Zone_tbx.Items"), resources.GetString("Zone_tbx.Items1"), resources.GetString("Zone_tbx.Items2"), resources.GetString("Zone_tbx.Items3"), resources.GetString("Zone_tbx.Items4"), resources.GetString("Zone_tbx.Items5"), resources.GetString("Zone_tbx.Items6"), resources.GetString("Zone_tbx.Items7"), resources.GetString("Zone_tbx.Items8"), resources.GetString("Zone_tbx.Items9"), resources.GetString("Zone_tbx.Items10"), resources.GetString("Zone_tbx.Items11"), resources.GetString("Zone_tbx.Items12"), resources.GetString("Zone_tbx.Items13"), resources.GetString("Zone_tbx.Items14"), resources.GetString("Zone_tbx.Items15"), resources.GetString("Zone_tbx.Items16"), resources.GetString("Zone_tbx.Items17"), resources.GetString("Zone_tbx.Items18"), resources.GetString("Zone_tbx.Items19"), resources.GetString("Zone_tbx.Items20"), resources.GetString("Zone_tbx.Items21"), resources.GetString("Zone_tbx.Items22"), resources.GetString("Zone_tbx.Items23"), resources.GetString("Zone_tbx.Items24"), resources.GetString("Zone_tbx.Items25"), resources.GetString("Zone_tbx.Items26"), resources.GetString("Zone_tbx.Items27"), resources.GetString("Zone_tbx.Items28"), resources.GetString("Zone_tbx.Items29"), resources.GetString("Zone_tbx.Items30"), resources.GetString("Zone_tbx.Items31"), resources.GetString("Zone_tbx.Items32"), resources.GetString("Zone_tbx.Items33"), resources.GetString("Zone_tbx.Items34"), resources.GetString("Zone_tbx.Items35"), resources.GetString("Zone_tbx.Items36"), resources.GetString("Zone_tbx.Items37"), resources.GetString("Zone_tbx.Items38"), resources.GetString("Zone_tbx.Items39"), resources.GetString("Zone_tbx.Items40"), resources.GetString("Zone_tbx.Items41"), resources.GetString("Zone_tbx.Items42"), resources.GetString("Zone_tbx.Items43"), resources.GetString("Zone_tbx.Items44"), resources.GetString("Zone_tbx.Items45"), resources.GetString("Zone_tbx.Items46"), resources.GetString("Zone_tbx.Items47"), resources.GetString("Zone_tbx.Items48"), resources.GetString("Zone_tbx.Items49"), resources.GetString("Zone_tbx.Items50"), resources.GetString("Zone_tbx.Items51"), resources.GetString("Zone_tbx.Items52"), resources.GetString("Zone_tbx.Items53"), resources.GetString("Zone_tbx.Items54"), resources.GetString("Zone_tbx.Items55"), resources.GetString("Zone_tbx.Items56"), resources.GetString("Zone_tbx.Items57"), resources.GetString("Zone_tbx.Items58"), resources.GetString("Zone_tbx.Items59")})
        resources.ApplyResources(Me.Zone_tbx, "Zone_tbx")
        Me.Zone_tbx.Name = "Zone_tbx"
        Me.hlp.SetShowHelp(Me.Zone_tbx, CType(resources.GetObject("Zone_tbx.ShowHelp"), Boolean))
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        Me.hlp.SetShowHelp(Me.Label26, CType(resources.GetObject("Label26.ShowHelp"), Boolean))
        '
        'Datum_combo
        '
        Me.Datum_combo.FormattingEnabled = True
        Me.Datum_combo.Items.AddRange(New Object() {resources.GetString("Datum_combo.Items"), resources.GetString("Datum_combo.Items1"), resources.GetString("Datum_combo.Items2"), resources.GetString("Datum_combo.Items3"), resources.GetString("Datum_combo.Items4"), resources.GetString("Datum_combo.Items5"), resources.GetString("Datum_combo.Items6"), resources.GetString("Datum_combo.Items7"), resources.GetString("Datum_combo.Items8"), resources.GetString("Datum_combo.Items9"), resources.GetString("Datum_combo.Items10"), resources.GetString("Datum_combo.Items11"), resources.GetString("Datum_combo.Items12"), resources.GetString("Datum_combo.Items13"), resources.GetString("Datum_combo.Items14"), resources.GetString("Datum_combo.Items15"), resources.GetString("Datum_combo.Items16"), resources.GetString("Datum_combo.Items17"), resources.GetString("Datum_combo.Items18"), resources.GetString("Datum_combo.Items19"), resources.GetString("Datum_combo.Items20"), resources.GetString("Datum_combo.Items21")})
        resources.ApplyResources(Me.Datum_combo, "Datum_combo")
        Me.Datum_combo.Name = "Datum_combo"
        Me.hlp.SetShowHelp(Me.Datum_combo, CType(resources.GetObject("Datum_combo.ShowHelp"), Boolean))
        '
        'Hemisferio_combo
        '
        Me.Hemisferio_combo.FormattingEnabled = True
        Me.Hemisferio_combo.Items.AddRange(New Object() {resources.GetString("Hemisferio_combo.Items"), resources.GetString("Hemisferio_combo.Items1")})
        resources.ApplyResources(Me.Hemisferio_combo, "Hemisferio_combo")
        Me.Hemisferio_combo.Name = "Hemisferio_combo"
        Me.hlp.SetShowHelp(Me.Hemisferio_combo, CType(resources.GetObject("Hemisferio_combo.ShowHelp"), Boolean))
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        Me.hlp.SetShowHelp(Me.Label27, CType(resources.GetObject("Label27.ShowHelp"), Boolean))
        '
        'txtArchHEC
        '
        resources.ApplyResources(Me.txtArchHEC, "txtArchHEC")
        Me.txtArchHEC.Name = "txtArchHEC"
        Me.hlp.SetShowHelp(Me.txtArchHEC, CType(resources.GetObject("txtArchHEC.ShowHelp"), Boolean))
        '
        'txtAMEResDet
        '
        resources.ApplyResources(Me.txtAMEResDet, "txtAMEResDet")
        Me.txtAMEResDet.Name = "txtAMEResDet"
        Me.hlp.SetShowHelp(Me.txtAMEResDet, CType(resources.GetObject("txtAMEResDet.ShowHelp"), Boolean))
        '
        'txtPolPaisDet
        '
        resources.ApplyResources(Me.txtPolPaisDet, "txtPolPaisDet")
        Me.txtPolPaisDet.Name = "txtPolPaisDet"
        Me.hlp.SetShowHelp(Me.txtPolPaisDet, CType(resources.GetObject("txtPolPaisDet.ShowHelp"), Boolean))
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        Me.hlp.SetShowHelp(Me.Label16, CType(resources.GetObject("Label16.ShowHelp"), Boolean))
        '
        'TabMetHMS
        '
        Me.TabMetHMS.Controls.Add(Me.MetHMS_gbx)
        resources.ApplyResources(Me.TabMetHMS, "TabMetHMS")
        Me.TabMetHMS.Name = "TabMetHMS"
        Me.hlp.SetShowHelp(Me.TabMetHMS, CType(resources.GetObject("TabMetHMS.ShowHelp"), Boolean))
        Me.TabMetHMS.UseVisualStyleBackColor = True
        '
        'MetHMS_gbx
        '
        Me.MetHMS_gbx.Controls.Add(Me.TabControlMetHMS)
        resources.ApplyResources(Me.MetHMS_gbx, "MetHMS_gbx")
        Me.MetHMS_gbx.Name = "MetHMS_gbx"
        Me.hlp.SetShowHelp(Me.MetHMS_gbx, CType(resources.GetObject("MetHMS_gbx.ShowHelp"), Boolean))
        Me.MetHMS_gbx.TabStop = False
        '
        'TabControlMetHMS
        '
        Me.TabControlMetHMS.Controls.Add(Me.TabPageDatosHMS)
        Me.TabControlMetHMS.Controls.Add(Me.TabPageEntradasCaudal)
        resources.ApplyResources(Me.TabControlMetHMS, "TabControlMetHMS")
        Me.TabControlMetHMS.Name = "TabControlMetHMS"
        Me.TabControlMetHMS.SelectedIndex = 0
        Me.hlp.SetShowHelp(Me.TabControlMetHMS, CType(resources.GetObject("TabControlMetHMS.ShowHelp"), Boolean))
        '
        'TabPageDatosHMS
        '
        Me.TabPageDatosHMS.Controls.Add(Me.GroupBox8)
        Me.TabPageDatosHMS.Controls.Add(Me.GroupBox7)
        Me.TabPageDatosHMS.Controls.Add(Me.txtCorridaHMSDet)
        Me.TabPageDatosHMS.Controls.Add(Me.Label34)
        Me.TabPageDatosHMS.Controls.Add(Me.txtDuracionHMSDet)
        Me.TabPageDatosHMS.Controls.Add(Me.Label31)
        Me.TabPageDatosHMS.Controls.Add(Me.Label32)
        Me.TabPageDatosHMS.Controls.Add(Me.Label47)
        Me.TabPageDatosHMS.Controls.Add(Me.txtAMEHMSDet)
        Me.TabPageDatosHMS.Controls.Add(Me.txtProjHMSDet)
        Me.TabPageDatosHMS.Controls.Add(Me.GroupBox6)
        resources.ApplyResources(Me.TabPageDatosHMS, "TabPageDatosHMS")
        Me.TabPageDatosHMS.Name = "TabPageDatosHMS"
        Me.hlp.SetShowHelp(Me.TabPageDatosHMS, CType(resources.GetObject("TabPageDatosHMS.ShowHelp"), Boolean))
        Me.TabPageDatosHMS.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label49)
        Me.GroupBox8.Controls.Add(Me.Label48)
        Me.GroupBox8.Controls.Add(Me.nudEscFinal)
        Me.GroupBox8.Controls.Add(Me.nudEscInicial)
        resources.ApplyResources(Me.GroupBox8, "GroupBox8")
        Me.GroupBox8.Name = "GroupBox8"
        Me.hlp.SetShowHelp(Me.GroupBox8, CType(resources.GetObject("GroupBox8.ShowHelp"), Boolean))
        Me.GroupBox8.TabStop = False
        '
        'Label49
        '
        resources.ApplyResources(Me.Label49, "Label49")
        Me.Label49.Name = "Label49"
        Me.hlp.SetShowHelp(Me.Label49, CType(resources.GetObject("Label49.ShowHelp"), Boolean))
        '
        'Label48
        '
        resources.ApplyResources(Me.Label48, "Label48")
        Me.Label48.Name = "Label48"
        Me.hlp.SetShowHelp(Me.Label48, CType(resources.GetObject("Label48.ShowHelp"), Boolean))
        '
        'nudEscFinal
        '
        resources.ApplyResources(Me.nudEscFinal, "nudEscFinal")
        Me.nudEscFinal.Name = "nudEscFinal"
        Me.hlp.SetShowHelp(Me.nudEscFinal, CType(resources.GetObject("nudEscFinal.ShowHelp"), Boolean))
        '
        'nudEscInicial
        '
        resources.ApplyResources(Me.nudEscInicial, "nudEscInicial")
        Me.nudEscInicial.Name = "nudEscInicial"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Pto2HMS_btn)
        Me.GroupBox7.Controls.Add(Me.Pto1HMS_btn)
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.hlp.SetShowHelp(Me.GroupBox7, CType(resources.GetObject("GroupBox7.ShowHelp"), Boolean))
        Me.GroupBox7.TabStop = False
        '
        'Pto2HMS_btn
        '
        resources.ApplyResources(Me.Pto2HMS_btn, "Pto2HMS_btn")
        Me.Pto2HMS_btn.Name = "Pto2HMS_btn"
        Me.hlp.SetShowHelp(Me.Pto2HMS_btn, CType(resources.GetObject("Pto2HMS_btn.ShowHelp"), Boolean))
        Me.Pto2HMS_btn.TabStop = True
        Me.Pto2HMS_btn.UseVisualStyleBackColor = True
        '
        'Pto1HMS_btn
        '
        resources.ApplyResources(Me.Pto1HMS_btn, "Pto1HMS_btn")
        Me.Pto1HMS_btn.Name = "Pto1HMS_btn"
        Me.hlp.SetShowHelp(Me.Pto1HMS_btn, CType(resources.GetObject("Pto1HMS_btn.ShowHelp"), Boolean))
        Me.Pto1HMS_btn.TabStop = True
        Me.Pto1HMS_btn.UseVisualStyleBackColor = True
        '
        'txtCorridaHMSDet
        '
        resources.ApplyResources(Me.txtCorridaHMSDet, "txtCorridaHMSDet")
        Me.txtCorridaHMSDet.Name = "txtCorridaHMSDet"
        Me.hlp.SetShowHelp(Me.txtCorridaHMSDet, CType(resources.GetObject("txtCorridaHMSDet.ShowHelp"), Boolean))
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.Name = "Label34"
        Me.hlp.SetShowHelp(Me.Label34, CType(resources.GetObject("Label34.ShowHelp"), Boolean))
        '
        'txtDuracionHMSDet
        '
        resources.ApplyResources(Me.txtDuracionHMSDet, "txtDuracionHMSDet")
        Me.txtDuracionHMSDet.Name = "txtDuracionHMSDet"
        Me.hlp.SetShowHelp(Me.txtDuracionHMSDet, CType(resources.GetObject("txtDuracionHMSDet.ShowHelp"), Boolean))
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        Me.hlp.SetShowHelp(Me.Label31, CType(resources.GetObject("Label31.ShowHelp"), Boolean))
        '
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        Me.hlp.SetShowHelp(Me.Label32, CType(resources.GetObject("Label32.ShowHelp"), Boolean))
        '
        'Label47
        '
        resources.ApplyResources(Me.Label47, "Label47")
        Me.Label47.Name = "Label47"
        Me.hlp.SetShowHelp(Me.Label47, CType(resources.GetObject("Label47.ShowHelp"), Boolean))
        '
        'txtAMEHMSDet
        '
        resources.ApplyResources(Me.txtAMEHMSDet, "txtAMEHMSDet")
        Me.txtAMEHMSDet.Name = "txtAMEHMSDet"
        Me.hlp.SetShowHelp(Me.txtAMEHMSDet, CType(resources.GetObject("txtAMEHMSDet.ShowHelp"), Boolean))
        '
        'txtProjHMSDet
        '
        resources.ApplyResources(Me.txtProjHMSDet, "txtProjHMSDet")
        Me.txtProjHMSDet.Name = "txtProjHMSDet"
        Me.hlp.SetShowHelp(Me.txtProjHMSDet, CType(resources.GetObject("txtProjHMSDet.ShowHelp"), Boolean))
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox6.Controls.Add(Me.TableLayoutPanel1)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.hlp.SetShowHelp(Me.GroupBox6, CType(resources.GetObject("GroupBox6.ShowHelp"), Boolean))
        Me.GroupBox6.TabStop = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.BackColor = System.Drawing.Color.DarkGray
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.Label36, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label37, 0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.hlp.SetShowHelp(Me.TableLayoutPanel2, CType(resources.GetObject("TableLayoutPanel2.ShowHelp"), Boolean))
        '
        'Label36
        '
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.Name = "Label36"
        Me.hlp.SetShowHelp(Me.Label36, CType(resources.GetObject("Label36.ShowHelp"), Boolean))
        '
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.Name = "Label37"
        Me.hlp.SetShowHelp(Me.Label37, CType(resources.GetObject("Label37.ShowHelp"), Boolean))
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Gainsboro
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.txtPPrecip100Det, 1, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.txtPPrecip90Det, 1, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.txtPPrecip80Det, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.txtPPrecip70Det, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.txtPPrecip60Det, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.txtPPrecip50Det, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.txtPPrecip40Det, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.txtPPrecip30Det, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label38, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label39, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label40, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label41, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label42, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label43, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label44, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Label45, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.Label46, 0, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.Label35, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtPPrecip10Det, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtPPrecip20Det, 1, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.hlp.SetShowHelp(Me.TableLayoutPanel1, CType(resources.GetObject("TableLayoutPanel1.ShowHelp"), Boolean))
        '
        'txtPPrecip100Det
        '
        Me.txtPPrecip100Det.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtPPrecip100Det.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtPPrecip100Det, "txtPPrecip100Det")
        Me.txtPPrecip100Det.Name = "txtPPrecip100Det"
        Me.hlp.SetShowHelp(Me.txtPPrecip100Det, CType(resources.GetObject("txtPPrecip100Det.ShowHelp"), Boolean))
        '
        'txtPPrecip90Det
        '
        Me.txtPPrecip90Det.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtPPrecip90Det.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtPPrecip90Det, "txtPPrecip90Det")
        Me.txtPPrecip90Det.Name = "txtPPrecip90Det"
        Me.hlp.SetShowHelp(Me.txtPPrecip90Det, CType(resources.GetObject("txtPPrecip90Det.ShowHelp"), Boolean))
        '
        'txtPPrecip80Det
        '
        Me.txtPPrecip80Det.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtPPrecip80Det.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtPPrecip80Det, "txtPPrecip80Det")
        Me.txtPPrecip80Det.Name = "txtPPrecip80Det"
        Me.hlp.SetShowHelp(Me.txtPPrecip80Det, CType(resources.GetObject("txtPPrecip80Det.ShowHelp"), Boolean))
        '
        'txtPPrecip70Det
        '
        Me.txtPPrecip70Det.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtPPrecip70Det.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtPPrecip70Det, "txtPPrecip70Det")
        Me.txtPPrecip70Det.Name = "txtPPrecip70Det"
        Me.hlp.SetShowHelp(Me.txtPPrecip70Det, CType(resources.GetObject("txtPPrecip70Det.ShowHelp"), Boolean))
        '
        'txtPPrecip60Det
        '
        Me.txtPPrecip60Det.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtPPrecip60Det.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtPPrecip60Det, "txtPPrecip60Det")
        Me.txtPPrecip60Det.Name = "txtPPrecip60Det"
        Me.hlp.SetShowHelp(Me.txtPPrecip60Det, CType(resources.GetObject("txtPPrecip60Det.ShowHelp"), Boolean))
        '
        'txtPPrecip50Det
        '
        Me.txtPPrecip50Det.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtPPrecip50Det.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtPPrecip50Det, "txtPPrecip50Det")
        Me.txtPPrecip50Det.Name = "txtPPrecip50Det"
        Me.hlp.SetShowHelp(Me.txtPPrecip50Det, CType(resources.GetObject("txtPPrecip50Det.ShowHelp"), Boolean))
        '
        'txtPPrecip40Det
        '
        Me.txtPPrecip40Det.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtPPrecip40Det.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtPPrecip40Det, "txtPPrecip40Det")
        Me.txtPPrecip40Det.Name = "txtPPrecip40Det"
        Me.hlp.SetShowHelp(Me.txtPPrecip40Det, CType(resources.GetObject("txtPPrecip40Det.ShowHelp"), Boolean))
        '
        'txtPPrecip30Det
        '
        Me.txtPPrecip30Det.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtPPrecip30Det.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtPPrecip30Det, "txtPPrecip30Det")
        Me.txtPPrecip30Det.Name = "txtPPrecip30Det"
        Me.hlp.SetShowHelp(Me.txtPPrecip30Det, CType(resources.GetObject("txtPPrecip30Det.ShowHelp"), Boolean))
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        Me.hlp.SetShowHelp(Me.Label38, CType(resources.GetObject("Label38.ShowHelp"), Boolean))
        '
        'Label39
        '
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.Name = "Label39"
        Me.hlp.SetShowHelp(Me.Label39, CType(resources.GetObject("Label39.ShowHelp"), Boolean))
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.Name = "Label40"
        Me.hlp.SetShowHelp(Me.Label40, CType(resources.GetObject("Label40.ShowHelp"), Boolean))
        '
        'Label41
        '
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.Name = "Label41"
        Me.hlp.SetShowHelp(Me.Label41, CType(resources.GetObject("Label41.ShowHelp"), Boolean))
        '
        'Label42
        '
        resources.ApplyResources(Me.Label42, "Label42")
        Me.Label42.Name = "Label42"
        Me.hlp.SetShowHelp(Me.Label42, CType(resources.GetObject("Label42.ShowHelp"), Boolean))
        '
        'Label43
        '
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Name = "Label43"
        Me.hlp.SetShowHelp(Me.Label43, CType(resources.GetObject("Label43.ShowHelp"), Boolean))
        '
        'Label44
        '
        resources.ApplyResources(Me.Label44, "Label44")
        Me.Label44.Name = "Label44"
        Me.hlp.SetShowHelp(Me.Label44, CType(resources.GetObject("Label44.ShowHelp"), Boolean))
        '
        'Label45
        '
        resources.ApplyResources(Me.Label45, "Label45")
        Me.Label45.Name = "Label45"
        Me.hlp.SetShowHelp(Me.Label45, CType(resources.GetObject("Label45.ShowHelp"), Boolean))
        '
        'Label46
        '
        resources.ApplyResources(Me.Label46, "Label46")
        Me.Label46.Name = "Label46"
        Me.hlp.SetShowHelp(Me.Label46, CType(resources.GetObject("Label46.ShowHelp"), Boolean))
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.Name = "Label35"
        Me.hlp.SetShowHelp(Me.Label35, CType(resources.GetObject("Label35.ShowHelp"), Boolean))
        '
        'txtPPrecip10Det
        '
        Me.txtPPrecip10Det.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtPPrecip10Det.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtPPrecip10Det, "txtPPrecip10Det")
        Me.txtPPrecip10Det.Name = "txtPPrecip10Det"
        Me.hlp.SetShowHelp(Me.txtPPrecip10Det, CType(resources.GetObject("txtPPrecip10Det.ShowHelp"), Boolean))
        '
        'txtPPrecip20Det
        '
        Me.txtPPrecip20Det.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtPPrecip20Det.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtPPrecip20Det, "txtPPrecip20Det")
        Me.txtPPrecip20Det.Name = "txtPPrecip20Det"
        Me.hlp.SetShowHelp(Me.txtPPrecip20Det, CType(resources.GetObject("txtPPrecip20Det.ShowHelp"), Boolean))
        '
        'TabPageEntradasCaudal
        '
        Me.TabPageEntradasCaudal.Controls.Add(Me.PtosEntradaQ_gbx)
        resources.ApplyResources(Me.TabPageEntradasCaudal, "TabPageEntradasCaudal")
        Me.TabPageEntradasCaudal.Name = "TabPageEntradasCaudal"
        Me.hlp.SetShowHelp(Me.TabPageEntradasCaudal, CType(resources.GetObject("TabPageEntradasCaudal.ShowHelp"), Boolean))
        Me.TabPageEntradasCaudal.UseVisualStyleBackColor = True
        '
        'PtosEntradaQ_gbx
        '
        Me.PtosEntradaQ_gbx.Controls.Add(Me.DataGridView2oMasPtos)
        resources.ApplyResources(Me.PtosEntradaQ_gbx, "PtosEntradaQ_gbx")
        Me.PtosEntradaQ_gbx.Name = "PtosEntradaQ_gbx"
        Me.hlp.SetShowHelp(Me.PtosEntradaQ_gbx, CType(resources.GetObject("PtosEntradaQ_gbx.ShowHelp"), Boolean))
        Me.PtosEntradaQ_gbx.TabStop = False
        '
        'DataGridView2oMasPtos
        '
        Me.DataGridView2oMasPtos.AllowUserToAddRows = False
        Me.DataGridView2oMasPtos.AllowUserToDeleteRows = False
        Me.DataGridView2oMasPtos.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridView2oMasPtos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView2oMasPtos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridView2oMasPtos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2oMasPtos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxRiver, Me.DataGridViewTextBoxReach, Me.DataGridViewTextBoxCrossSection, Me.DataGridViewComboBoxSubbasin})
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView2oMasPtos.DefaultCellStyle = DataGridViewCellStyle7
        resources.ApplyResources(Me.DataGridView2oMasPtos, "DataGridView2oMasPtos")
        Me.DataGridView2oMasPtos.Name = "DataGridView2oMasPtos"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView2oMasPtos.RowHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.hlp.SetShowHelp(Me.DataGridView2oMasPtos, CType(resources.GetObject("DataGridView2oMasPtos.ShowHelp"), Boolean))
        '
        'DataGridViewTextBoxRiver
        '
        resources.ApplyResources(Me.DataGridViewTextBoxRiver, "DataGridViewTextBoxRiver")
        Me.DataGridViewTextBoxRiver.Name = "DataGridViewTextBoxRiver"
        Me.DataGridViewTextBoxRiver.ReadOnly = True
        Me.DataGridViewTextBoxRiver.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxRiver.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxReach
        '
        resources.ApplyResources(Me.DataGridViewTextBoxReach, "DataGridViewTextBoxReach")
        Me.DataGridViewTextBoxReach.Name = "DataGridViewTextBoxReach"
        Me.DataGridViewTextBoxReach.ReadOnly = True
        Me.DataGridViewTextBoxReach.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxReach.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxCrossSection
        '
        resources.ApplyResources(Me.DataGridViewTextBoxCrossSection, "DataGridViewTextBoxCrossSection")
        Me.DataGridViewTextBoxCrossSection.Name = "DataGridViewTextBoxCrossSection"
        Me.DataGridViewTextBoxCrossSection.ReadOnly = True
        Me.DataGridViewTextBoxCrossSection.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxCrossSection.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewComboBoxSubbasin
        '
        resources.ApplyResources(Me.DataGridViewComboBoxSubbasin, "DataGridViewComboBoxSubbasin")
        Me.DataGridViewComboBoxSubbasin.Name = "DataGridViewComboBoxSubbasin"
        Me.DataGridViewComboBoxSubbasin.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'TabMetRacional
        '
        Me.TabMetRacional.Controls.Add(Me.MetRacional_gbx)
        resources.ApplyResources(Me.TabMetRacional, "TabMetRacional")
        Me.TabMetRacional.Name = "TabMetRacional"
        Me.hlp.SetShowHelp(Me.TabMetRacional, CType(resources.GetObject("TabMetRacional.ShowHelp"), Boolean))
        Me.TabMetRacional.UseVisualStyleBackColor = True
        '
        'MetRacional_gbx
        '
        Me.MetRacional_gbx.Controls.Add(Me.Label12)
        Me.MetRacional_gbx.Controls.Add(Me.txtAMEDet)
        Me.MetRacional_gbx.Controls.Add(Me.txtFNDet)
        Me.MetRacional_gbx.Controls.Add(Me.Label13)
        Me.MetRacional_gbx.Controls.Add(Me.txtTopo)
        Me.MetRacional_gbx.Controls.Add(Me.lblTopo)
        Me.MetRacional_gbx.Controls.Add(Label5)
        Me.MetRacional_gbx.Controls.Add(Me.txtCauces)
        Me.MetRacional_gbx.Controls.Add(Me.txtCuencas)
        Me.MetRacional_gbx.Controls.Add(Label8)
        resources.ApplyResources(Me.MetRacional_gbx, "MetRacional_gbx")
        Me.MetRacional_gbx.Name = "MetRacional_gbx"
        Me.hlp.SetShowHelp(Me.MetRacional_gbx, CType(resources.GetObject("MetRacional_gbx.ShowHelp"), Boolean))
        Me.MetRacional_gbx.TabStop = False
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        Me.hlp.SetShowHelp(Me.Label12, CType(resources.GetObject("Label12.ShowHelp"), Boolean))
        '
        'txtAMEDet
        '
        resources.ApplyResources(Me.txtAMEDet, "txtAMEDet")
        Me.txtAMEDet.Name = "txtAMEDet"
        Me.hlp.SetShowHelp(Me.txtAMEDet, CType(resources.GetObject("txtAMEDet.ShowHelp"), Boolean))
        '
        'txtFNDet
        '
        resources.ApplyResources(Me.txtFNDet, "txtFNDet")
        Me.txtFNDet.Name = "txtFNDet"
        Me.hlp.SetShowHelp(Me.txtFNDet, CType(resources.GetObject("txtFNDet.ShowHelp"), Boolean))
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        Me.hlp.SetShowHelp(Me.Label13, CType(resources.GetObject("Label13.ShowHelp"), Boolean))
        '
        'txtTopo
        '
        resources.ApplyResources(Me.txtTopo, "txtTopo")
        Me.txtTopo.Name = "txtTopo"
        Me.hlp.SetShowHelp(Me.txtTopo, CType(resources.GetObject("txtTopo.ShowHelp"), Boolean))
        '
        'lblTopo
        '
        resources.ApplyResources(Me.lblTopo, "lblTopo")
        Me.lblTopo.Name = "lblTopo"
        Me.hlp.SetShowHelp(Me.lblTopo, CType(resources.GetObject("lblTopo.ShowHelp"), Boolean))
        '
        'txtCauces
        '
        resources.ApplyResources(Me.txtCauces, "txtCauces")
        Me.txtCauces.Name = "txtCauces"
        Me.hlp.SetShowHelp(Me.txtCauces, CType(resources.GetObject("txtCauces.ShowHelp"), Boolean))
        '
        'txtCuencas
        '
        resources.ApplyResources(Me.txtCuencas, "txtCuencas")
        Me.txtCuencas.Name = "txtCuencas"
        Me.hlp.SetShowHelp(Me.txtCuencas, CType(resources.GetObject("txtCuencas.ShowHelp"), Boolean))
        '
        'TabMetHidrometrico
        '
        Me.TabMetHidrometrico.Controls.Add(Me.MetHidrometrico_gbx)
        resources.ApplyResources(Me.TabMetHidrometrico, "TabMetHidrometrico")
        Me.TabMetHidrometrico.Name = "TabMetHidrometrico"
        Me.hlp.SetShowHelp(Me.TabMetHidrometrico, CType(resources.GetObject("TabMetHidrometrico.ShowHelp"), Boolean))
        Me.TabMetHidrometrico.UseVisualStyleBackColor = True
        '
        'MetHidrometrico_gbx
        '
        Me.MetHidrometrico_gbx.Controls.Add(Me.txtNumEscenarios)
        Me.MetHidrometrico_gbx.Controls.Add(Me.Label33)
        Me.MetHidrometrico_gbx.Controls.Add(Me.ZedFis)
        Me.MetHidrometrico_gbx.Controls.Add(Me.Label9)
        Me.MetHidrometrico_gbx.Controls.Add(Me.txtCurvaGasto)
        resources.ApplyResources(Me.MetHidrometrico_gbx, "MetHidrometrico_gbx")
        Me.MetHidrometrico_gbx.Name = "MetHidrometrico_gbx"
        Me.hlp.SetShowHelp(Me.MetHidrometrico_gbx, CType(resources.GetObject("MetHidrometrico_gbx.ShowHelp"), Boolean))
        Me.MetHidrometrico_gbx.TabStop = False
        '
        'txtNumEscenarios
        '
        resources.ApplyResources(Me.txtNumEscenarios, "txtNumEscenarios")
        Me.txtNumEscenarios.Name = "txtNumEscenarios"
        Me.hlp.SetShowHelp(Me.txtNumEscenarios, CType(resources.GetObject("txtNumEscenarios.ShowHelp"), Boolean))
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.Name = "Label33"
        Me.hlp.SetShowHelp(Me.Label33, CType(resources.GetObject("Label33.ShowHelp"), Boolean))
        '
        'ZedFis
        '
        resources.ApplyResources(Me.ZedFis, "ZedFis")
        Me.ZedFis.Name = "ZedFis"
        Me.ZedFis.ScrollGrace = 0.0R
        Me.ZedFis.ScrollMaxX = 0.0R
        Me.ZedFis.ScrollMaxY = 0.0R
        Me.ZedFis.ScrollMaxY2 = 0.0R
        Me.ZedFis.ScrollMinX = 0.0R
        Me.ZedFis.ScrollMinY = 0.0R
        Me.ZedFis.ScrollMinY2 = 0.0R
        Me.hlp.SetShowHelp(Me.ZedFis, CType(resources.GetObject("ZedFis.ShowHelp"), Boolean))
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        Me.hlp.SetShowHelp(Me.Label9, CType(resources.GetObject("Label9.ShowHelp"), Boolean))
        '
        'txtCurvaGasto
        '
        resources.ApplyResources(Me.txtCurvaGasto, "txtCurvaGasto")
        Me.txtCurvaGasto.Name = "txtCurvaGasto"
        Me.hlp.SetShowHelp(Me.txtCurvaGasto, CType(resources.GetObject("txtCurvaGasto.ShowHelp"), Boolean))
        '
        'btnCancelarDet
        '
        Me.btnCancelarDet.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnCancelarDet, "btnCancelarDet")
        Me.btnCancelarDet.Name = "btnCancelarDet"
        Me.hlp.SetShowHelp(Me.btnCancelarDet, CType(resources.GetObject("btnCancelarDet.ShowHelp"), Boolean))
        Me.btnCancelarDet.UseVisualStyleBackColor = True
        '
        'btnCalcularDet
        '
        resources.ApplyResources(Me.btnCalcularDet, "btnCalcularDet")
        Me.btnCalcularDet.Name = "btnCalcularDet"
        Me.hlp.SetShowHelp(Me.btnCalcularDet, CType(resources.GetObject("btnCalcularDet.ShowHelp"), Boolean))
        Me.btnCalcularDet.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ParamAmenaza_gbx)
        Me.GroupBox3.Controls.Add(Me.Label30)
        Me.GroupBox3.Controls.Add(Me.NumericUpDown1)
        Me.GroupBox3.Controls.Add(Me.optDibFNDet)
        Me.GroupBox3.Controls.Add(Me.cmdDibujarPend)
        Me.GroupBox3.Controls.Add(Me.optDibZonaDet)
        Me.GroupBox3.Controls.Add(Me.optDibPaisDet)
        Me.GroupBox3.Controls.Add(Me.optDibCuenca)
        Me.GroupBox3.Controls.Add(Me.optDibTopoDet)
        Me.GroupBox3.Controls.Add(Me.optDibTopo)
        Me.GroupBox3.Controls.Add(Me.optDibPtos)
        Me.GroupBox3.Controls.Add(Me.optDibCauce)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.hlp.SetShowHelp(Me.GroupBox3, CType(resources.GetObject("GroupBox3.ShowHelp"), Boolean))
        Me.GroupBox3.TabStop = False
        '
        'ParamAmenaza_gbx
        '
        Me.ParamAmenaza_gbx.Controls.Add(Me.TiempoResid_rbtn)
        Me.ParamAmenaza_gbx.Controls.Add(Me.VelMedia_rbtn)
        Me.ParamAmenaza_gbx.Controls.Add(Me.Tirante_rbtn)
        resources.ApplyResources(Me.ParamAmenaza_gbx, "ParamAmenaza_gbx")
        Me.ParamAmenaza_gbx.Name = "ParamAmenaza_gbx"
        Me.hlp.SetShowHelp(Me.ParamAmenaza_gbx, CType(resources.GetObject("ParamAmenaza_gbx.ShowHelp"), Boolean))
        Me.ParamAmenaza_gbx.TabStop = False
        '
        'TiempoResid_rbtn
        '
        resources.ApplyResources(Me.TiempoResid_rbtn, "TiempoResid_rbtn")
        Me.TiempoResid_rbtn.Name = "TiempoResid_rbtn"
        Me.hlp.SetShowHelp(Me.TiempoResid_rbtn, CType(resources.GetObject("TiempoResid_rbtn.ShowHelp"), Boolean))
        Me.TiempoResid_rbtn.UseVisualStyleBackColor = True
        '
        'VelMedia_rbtn
        '
        resources.ApplyResources(Me.VelMedia_rbtn, "VelMedia_rbtn")
        Me.VelMedia_rbtn.Name = "VelMedia_rbtn"
        Me.hlp.SetShowHelp(Me.VelMedia_rbtn, CType(resources.GetObject("VelMedia_rbtn.ShowHelp"), Boolean))
        Me.VelMedia_rbtn.UseVisualStyleBackColor = True
        '
        'Tirante_rbtn
        '
        Me.Tirante_rbtn.Checked = True
        resources.ApplyResources(Me.Tirante_rbtn, "Tirante_rbtn")
        Me.Tirante_rbtn.Name = "Tirante_rbtn"
        Me.hlp.SetShowHelp(Me.Tirante_rbtn, CType(resources.GetObject("Tirante_rbtn.ShowHelp"), Boolean))
        Me.Tirante_rbtn.TabStop = True
        Me.Tirante_rbtn.UseVisualStyleBackColor = True
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        Me.hlp.SetShowHelp(Me.Label30, CType(resources.GetObject("Label30.ShowHelp"), Boolean))
        '
        'NumericUpDown1
        '
        resources.ApplyResources(Me.NumericUpDown1, "NumericUpDown1")
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.hlp.SetShowHelp(Me.NumericUpDown1, CType(resources.GetObject("NumericUpDown1.ShowHelp"), Boolean))
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'optDibFNDet
        '
        resources.ApplyResources(Me.optDibFNDet, "optDibFNDet")
        Me.optDibFNDet.Name = "optDibFNDet"
        Me.hlp.SetShowHelp(Me.optDibFNDet, CType(resources.GetObject("optDibFNDet.ShowHelp"), Boolean))
        Me.optDibFNDet.UseVisualStyleBackColor = True
        '
        'cmdDibujarPend
        '
        resources.ApplyResources(Me.cmdDibujarPend, "cmdDibujarPend")
        Me.cmdDibujarPend.Name = "cmdDibujarPend"
        Me.hlp.SetShowHelp(Me.cmdDibujarPend, CType(resources.GetObject("cmdDibujarPend.ShowHelp"), Boolean))
        Me.cmdDibujarPend.UseVisualStyleBackColor = True
        '
        'optDibZonaDet
        '
        resources.ApplyResources(Me.optDibZonaDet, "optDibZonaDet")
        Me.optDibZonaDet.Name = "optDibZonaDet"
        Me.hlp.SetShowHelp(Me.optDibZonaDet, CType(resources.GetObject("optDibZonaDet.ShowHelp"), Boolean))
        Me.optDibZonaDet.UseVisualStyleBackColor = True
        '
        'optDibPaisDet
        '
        resources.ApplyResources(Me.optDibPaisDet, "optDibPaisDet")
        Me.optDibPaisDet.Name = "optDibPaisDet"
        Me.hlp.SetShowHelp(Me.optDibPaisDet, CType(resources.GetObject("optDibPaisDet.ShowHelp"), Boolean))
        Me.optDibPaisDet.UseVisualStyleBackColor = True
        '
        'optDibCuenca
        '
        resources.ApplyResources(Me.optDibCuenca, "optDibCuenca")
        Me.optDibCuenca.Name = "optDibCuenca"
        Me.hlp.SetShowHelp(Me.optDibCuenca, CType(resources.GetObject("optDibCuenca.ShowHelp"), Boolean))
        Me.optDibCuenca.UseVisualStyleBackColor = True
        '
        'optDibTopoDet
        '
        resources.ApplyResources(Me.optDibTopoDet, "optDibTopoDet")
        Me.optDibTopoDet.Name = "optDibTopoDet"
        Me.hlp.SetShowHelp(Me.optDibTopoDet, CType(resources.GetObject("optDibTopoDet.ShowHelp"), Boolean))
        Me.optDibTopoDet.UseVisualStyleBackColor = True
        '
        'optDibTopo
        '
        resources.ApplyResources(Me.optDibTopo, "optDibTopo")
        Me.optDibTopo.Name = "optDibTopo"
        Me.hlp.SetShowHelp(Me.optDibTopo, CType(resources.GetObject("optDibTopo.ShowHelp"), Boolean))
        Me.optDibTopo.UseVisualStyleBackColor = True
        '
        'optDibPtos
        '
        resources.ApplyResources(Me.optDibPtos, "optDibPtos")
        Me.optDibPtos.Name = "optDibPtos"
        Me.hlp.SetShowHelp(Me.optDibPtos, CType(resources.GetObject("optDibPtos.ShowHelp"), Boolean))
        Me.optDibPtos.UseVisualStyleBackColor = True
        '
        'optDibCauce
        '
        resources.ApplyResources(Me.optDibCauce, "optDibCauce")
        Me.optDibCauce.Name = "optDibCauce"
        Me.hlp.SetShowHelp(Me.optDibCauce, CType(resources.GetObject("optDibCauce.ShowHelp"), Boolean))
        Me.optDibCauce.UseVisualStyleBackColor = True
        '
        'TabPageSimplificada
        '
        Me.TabPageSimplificada.Controls.Add(Me.txtPolPais)
        Me.TabPageSimplificada.Controls.Add(Me.gBoxDibujo)
        Me.TabPageSimplificada.Controls.Add(Label6)
        Me.TabPageSimplificada.Controls.Add(Me.Label4)
        Me.TabPageSimplificada.Controls.Add(Me.Label1)
        Me.TabPageSimplificada.Controls.Add(Me.txtMDE)
        Me.TabPageSimplificada.Controls.Add(Me.Label3)
        Me.TabPageSimplificada.Controls.Add(Me.Label2)
        Me.TabPageSimplificada.Controls.Add(Me.btnCancelar)
        Me.TabPageSimplificada.Controls.Add(Me.txtAME)
        Me.TabPageSimplificada.Controls.Add(Me.btnCalcular)
        Me.TabPageSimplificada.Controls.Add(Me.txtFN)
        Me.TabPageSimplificada.Controls.Add(Me.txtAMERes)
        resources.ApplyResources(Me.TabPageSimplificada, "TabPageSimplificada")
        Me.TabPageSimplificada.Name = "TabPageSimplificada"
        Me.hlp.SetShowHelp(Me.TabPageSimplificada, CType(resources.GetObject("TabPageSimplificada.ShowHelp"), Boolean))
        Me.TabPageSimplificada.UseVisualStyleBackColor = True
        '
        'txtPolPais
        '
        resources.ApplyResources(Me.txtPolPais, "txtPolPais")
        Me.txtPolPais.Name = "txtPolPais"
        Me.hlp.SetShowHelp(Me.txtPolPais, CType(resources.GetObject("txtPolPais.ShowHelp"), Boolean))
        '
        'gBoxDibujo
        '
        Me.gBoxDibujo.Controls.Add(Me.optDibPais)
        Me.gBoxDibujo.Controls.Add(Me.optDibFExp)
        Me.gBoxDibujo.Controls.Add(Me.optDibFN)
        Me.gBoxDibujo.Controls.Add(Me.cmdDibujar)
        Me.gBoxDibujo.Controls.Add(Me.optDibZona)
        resources.ApplyResources(Me.gBoxDibujo, "gBoxDibujo")
        Me.gBoxDibujo.Name = "gBoxDibujo"
        Me.hlp.SetShowHelp(Me.gBoxDibujo, CType(resources.GetObject("gBoxDibujo.ShowHelp"), Boolean))
        Me.gBoxDibujo.TabStop = False
        '
        'optDibPais
        '
        resources.ApplyResources(Me.optDibPais, "optDibPais")
        Me.optDibPais.Name = "optDibPais"
        Me.hlp.SetShowHelp(Me.optDibPais, CType(resources.GetObject("optDibPais.ShowHelp"), Boolean))
        Me.optDibPais.UseVisualStyleBackColor = True
        '
        'optDibFExp
        '
        resources.ApplyResources(Me.optDibFExp, "optDibFExp")
        Me.optDibFExp.Name = "optDibFExp"
        Me.hlp.SetShowHelp(Me.optDibFExp, CType(resources.GetObject("optDibFExp.ShowHelp"), Boolean))
        Me.optDibFExp.UseVisualStyleBackColor = True
        '
        'optDibFN
        '
        resources.ApplyResources(Me.optDibFN, "optDibFN")
        Me.optDibFN.Name = "optDibFN"
        Me.hlp.SetShowHelp(Me.optDibFN, CType(resources.GetObject("optDibFN.ShowHelp"), Boolean))
        Me.optDibFN.UseVisualStyleBackColor = True
        '
        'cmdDibujar
        '
        resources.ApplyResources(Me.cmdDibujar, "cmdDibujar")
        Me.cmdDibujar.Name = "cmdDibujar"
        Me.hlp.SetShowHelp(Me.cmdDibujar, CType(resources.GetObject("cmdDibujar.ShowHelp"), Boolean))
        Me.cmdDibujar.UseVisualStyleBackColor = True
        '
        'optDibZona
        '
        resources.ApplyResources(Me.optDibZona, "optDibZona")
        Me.optDibZona.Name = "optDibZona"
        Me.hlp.SetShowHelp(Me.optDibZona, CType(resources.GetObject("optDibZona.ShowHelp"), Boolean))
        Me.optDibZona.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.hlp.SetShowHelp(Me.Label4, CType(resources.GetObject("Label4.ShowHelp"), Boolean))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.hlp.SetShowHelp(Me.Label1, CType(resources.GetObject("Label1.ShowHelp"), Boolean))
        '
        'txtMDE
        '
        resources.ApplyResources(Me.txtMDE, "txtMDE")
        Me.txtMDE.Name = "txtMDE"
        Me.hlp.SetShowHelp(Me.txtMDE, CType(resources.GetObject("txtMDE.ShowHelp"), Boolean))
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        Me.hlp.SetShowHelp(Me.Label3, CType(resources.GetObject("Label3.ShowHelp"), Boolean))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.hlp.SetShowHelp(Me.Label2, CType(resources.GetObject("Label2.ShowHelp"), Boolean))
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnCancelar, "btnCancelar")
        Me.btnCancelar.Name = "btnCancelar"
        Me.hlp.SetShowHelp(Me.btnCancelar, CType(resources.GetObject("btnCancelar.ShowHelp"), Boolean))
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'txtAME
        '
        resources.ApplyResources(Me.txtAME, "txtAME")
        Me.txtAME.Name = "txtAME"
        Me.hlp.SetShowHelp(Me.txtAME, CType(resources.GetObject("txtAME.ShowHelp"), Boolean))
        '
        'btnCalcular
        '
        resources.ApplyResources(Me.btnCalcular, "btnCalcular")
        Me.btnCalcular.Name = "btnCalcular"
        Me.hlp.SetShowHelp(Me.btnCalcular, CType(resources.GetObject("btnCalcular.ShowHelp"), Boolean))
        Me.btnCalcular.UseVisualStyleBackColor = True
        '
        'txtFN
        '
        resources.ApplyResources(Me.txtFN, "txtFN")
        Me.txtFN.Name = "txtFN"
        Me.hlp.SetShowHelp(Me.txtFN, CType(resources.GetObject("txtFN.ShowHelp"), Boolean))
        '
        'txtAMERes
        '
        resources.ApplyResources(Me.txtAMERes, "txtAMERes")
        Me.txtAMERes.Name = "txtAMERes"
        Me.hlp.SetShowHelp(Me.txtAMERes, CType(resources.GetObject("txtAMERes.ShowHelp"), Boolean))
        '
        'lblAvances
        '
        resources.ApplyResources(Me.lblAvances, "lblAvances")
        Me.lblAvances.CausesValidation = False
        Me.lblAvances.Name = "lblAvances"
        Me.hlp.SetShowHelp(Me.lblAvances, CType(resources.GetObject("lblAvances.ShowHelp"), Boolean))
        '
        'ProgressBar2
        '
        resources.ApplyResources(Me.ProgressBar2, "ProgressBar2")
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.hlp.SetShowHelp(Me.ProgressBar2, CType(resources.GetObject("ProgressBar2.ShowHelp"), Boolean))
        '
        'ProgressBar1
        '
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.hlp.SetShowHelp(Me.ProgressBar1, CType(resources.GetObject("ProgressBar1.ShowHelp"), Boolean))
        '
        'CheckBox1
        '
        resources.ApplyResources(Me.CheckBox1, "CheckBox1")
        Me.CheckBox1.Name = "CheckBox1"
        Me.hlp.SetShowHelp(Me.CheckBox1, CType(resources.GetObject("CheckBox1.ShowHelp"), Boolean))
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        resources.ApplyResources(Me.CheckBox2, "CheckBox2")
        Me.CheckBox2.Name = "CheckBox2"
        Me.hlp.SetShowHelp(Me.CheckBox2, CType(resources.GetObject("CheckBox2.ShowHelp"), Boolean))
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.hlp.SetShowHelp(Me.Button1, CType(resources.GetObject("Button1.ShowHelp"), Boolean))
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.Name = "TextBox1"
        Me.hlp.SetShowHelp(Me.TextBox1, CType(resources.GetObject("TextBox1.ShowHelp"), Boolean))
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        Me.hlp.SetShowHelp(Me.Label11, CType(resources.GetObject("Label11.ShowHelp"), Boolean))
        '
        'TextBox2
        '
        resources.ApplyResources(Me.TextBox2, "TextBox2")
        Me.TextBox2.Name = "TextBox2"
        Me.hlp.SetShowHelp(Me.TextBox2, CType(resources.GetObject("TextBox2.ShowHelp"), Boolean))
        '
        'TextBox3
        '
        resources.ApplyResources(Me.TextBox3, "TextBox3")
        Me.TextBox3.Name = "TextBox3"
        Me.hlp.SetShowHelp(Me.TextBox3, CType(resources.GetObject("TextBox3.ShowHelp"), Boolean))
        '
        'TextBox4
        '
        resources.ApplyResources(Me.TextBox4, "TextBox4")
        Me.TextBox4.Name = "TextBox4"
        Me.hlp.SetShowHelp(Me.TextBox4, CType(resources.GetObject("TextBox4.ShowHelp"), Boolean))
        '
        'TextBox5
        '
        resources.ApplyResources(Me.TextBox5, "TextBox5")
        Me.TextBox5.Name = "TextBox5"
        Me.hlp.SetShowHelp(Me.TextBox5, CType(resources.GetObject("TextBox5.ShowHelp"), Boolean))
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.hlp.SetShowHelp(Me.Button2, CType(resources.GetObject("Button2.ShowHelp"), Boolean))
        Me.Button2.UseVisualStyleBackColor = True
        '
        'TextBox6
        '
        resources.ApplyResources(Me.TextBox6, "TextBox6")
        Me.TextBox6.Name = "TextBox6"
        Me.hlp.SetShowHelp(Me.TextBox6, CType(resources.GetObject("TextBox6.ShowHelp"), Boolean))
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        Me.hlp.SetShowHelp(Me.Label20, CType(resources.GetObject("Label20.ShowHelp"), Boolean))
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        Me.hlp.SetShowHelp(Me.Label21, CType(resources.GetObject("Label21.ShowHelp"), Boolean))
        '
        'Button3
        '
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.Name = "Button3"
        Me.hlp.SetShowHelp(Me.Button3, CType(resources.GetObject("Button3.ShowHelp"), Boolean))
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TextBox7
        '
        resources.ApplyResources(Me.TextBox7, "TextBox7")
        Me.TextBox7.Name = "TextBox7"
        Me.hlp.SetShowHelp(Me.TextBox7, CType(resources.GetObject("TextBox7.ShowHelp"), Boolean))
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        Me.hlp.SetShowHelp(Me.Label22, CType(resources.GetObject("Label22.ShowHelp"), Boolean))
        '
        'TextBox8
        '
        resources.ApplyResources(Me.TextBox8, "TextBox8")
        Me.TextBox8.Name = "TextBox8"
        Me.hlp.SetShowHelp(Me.TextBox8, CType(resources.GetObject("TextBox8.ShowHelp"), Boolean))
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        Me.hlp.SetShowHelp(Me.Label23, CType(resources.GetObject("Label23.ShowHelp"), Boolean))
        '
        'TextBox9
        '
        resources.ApplyResources(Me.TextBox9, "TextBox9")
        Me.TextBox9.Name = "TextBox9"
        Me.hlp.SetShowHelp(Me.TextBox9, CType(resources.GetObject("TextBox9.ShowHelp"), Boolean))
        '
        'TextBox10
        '
        resources.ApplyResources(Me.TextBox10, "TextBox10")
        Me.TextBox10.Name = "TextBox10"
        Me.hlp.SetShowHelp(Me.TextBox10, CType(resources.GetObject("TextBox10.ShowHelp"), Boolean))
        '
        'TextBox11
        '
        resources.ApplyResources(Me.TextBox11, "TextBox11")
        Me.TextBox11.Name = "TextBox11"
        Me.hlp.SetShowHelp(Me.TextBox11, CType(resources.GetObject("TextBox11.ShowHelp"), Boolean))
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        Me.hlp.SetShowHelp(Me.Label25, CType(resources.GetObject("Label25.ShowHelp"), Boolean))
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBox3)
        Me.GroupBox1.Controls.Add(Me.CheckBox4)
        Me.GroupBox1.Controls.Add(Me.CheckBox5)
        Me.GroupBox1.Controls.Add(Me.CheckBox6)
        Me.GroupBox1.Controls.Add(Me.CheckBox7)
        Me.GroupBox1.Controls.Add(Me.CheckBox8)
        Me.GroupBox1.Controls.Add(Me.CheckBox9)
        Me.GroupBox1.Controls.Add(Me.CheckBox10)
        Me.GroupBox1.Controls.Add(Me.CheckBox11)
        Me.GroupBox1.Controls.Add(Me.Button4)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.hlp.SetShowHelp(Me.GroupBox1, CType(resources.GetObject("GroupBox1.ShowHelp"), Boolean))
        Me.GroupBox1.TabStop = False
        '
        'CheckBox3
        '
        resources.ApplyResources(Me.CheckBox3, "CheckBox3")
        Me.CheckBox3.Name = "CheckBox3"
        Me.hlp.SetShowHelp(Me.CheckBox3, CType(resources.GetObject("CheckBox3.ShowHelp"), Boolean))
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        resources.ApplyResources(Me.CheckBox4, "CheckBox4")
        Me.CheckBox4.Name = "CheckBox4"
        Me.hlp.SetShowHelp(Me.CheckBox4, CType(resources.GetObject("CheckBox4.ShowHelp"), Boolean))
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        resources.ApplyResources(Me.CheckBox5, "CheckBox5")
        Me.CheckBox5.Name = "CheckBox5"
        Me.hlp.SetShowHelp(Me.CheckBox5, CType(resources.GetObject("CheckBox5.ShowHelp"), Boolean))
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        resources.ApplyResources(Me.CheckBox6, "CheckBox6")
        Me.CheckBox6.Name = "CheckBox6"
        Me.hlp.SetShowHelp(Me.CheckBox6, CType(resources.GetObject("CheckBox6.ShowHelp"), Boolean))
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        resources.ApplyResources(Me.CheckBox7, "CheckBox7")
        Me.CheckBox7.Name = "CheckBox7"
        Me.hlp.SetShowHelp(Me.CheckBox7, CType(resources.GetObject("CheckBox7.ShowHelp"), Boolean))
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        resources.ApplyResources(Me.CheckBox8, "CheckBox8")
        Me.CheckBox8.Name = "CheckBox8"
        Me.hlp.SetShowHelp(Me.CheckBox8, CType(resources.GetObject("CheckBox8.ShowHelp"), Boolean))
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        resources.ApplyResources(Me.CheckBox9, "CheckBox9")
        Me.CheckBox9.Name = "CheckBox9"
        Me.hlp.SetShowHelp(Me.CheckBox9, CType(resources.GetObject("CheckBox9.ShowHelp"), Boolean))
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'CheckBox10
        '
        resources.ApplyResources(Me.CheckBox10, "CheckBox10")
        Me.CheckBox10.Name = "CheckBox10"
        Me.hlp.SetShowHelp(Me.CheckBox10, CType(resources.GetObject("CheckBox10.ShowHelp"), Boolean))
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'CheckBox11
        '
        resources.ApplyResources(Me.CheckBox11, "CheckBox11")
        Me.CheckBox11.Name = "CheckBox11"
        Me.hlp.SetShowHelp(Me.CheckBox11, CType(resources.GetObject("CheckBox11.ShowHelp"), Boolean))
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'Button4
        '
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.Name = "Button4"
        Me.hlp.SetShowHelp(Me.Button4, CType(resources.GetObject("Button4.ShowHelp"), Boolean))
        Me.Button4.UseVisualStyleBackColor = True
        '
        'TimActualLog
        '
        Me.TimActualLog.Interval = 60000
        '
        'Form1
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblAvances)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TabControlInundacion)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.hlp.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.picMapa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TabControlInundacion.ResumeLayout(False)
        Me.TabPageDetallada.ResumeLayout(False)
        Me.TabDatos.ResumeLayout(False)
        Me.TabDatosGenerales.ResumeLayout(False)
        Me.TabDatosGenerales.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.Geo_gbx.ResumeLayout(False)
        Me.Geo_gbx.PerformLayout()
        Me.TabMetHMS.ResumeLayout(False)
        Me.MetHMS_gbx.ResumeLayout(False)
        Me.TabControlMetHMS.ResumeLayout(False)
        Me.TabPageDatosHMS.ResumeLayout(False)
        Me.TabPageDatosHMS.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.nudEscFinal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudEscInicial, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TabPageEntradasCaudal.ResumeLayout(False)
        Me.PtosEntradaQ_gbx.ResumeLayout(False)
        CType(Me.DataGridView2oMasPtos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabMetRacional.ResumeLayout(False)
        Me.MetRacional_gbx.ResumeLayout(False)
        Me.MetRacional_gbx.PerformLayout()
        Me.TabMetHidrometrico.ResumeLayout(False)
        Me.MetHidrometrico_gbx.ResumeLayout(False)
        Me.MetHidrometrico_gbx.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ParamAmenaza_gbx.ResumeLayout(False)
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageSimplificada.ResumeLayout(False)
        Me.TabPageSimplificada.PerformLayout()
        Me.gBoxDibujo.ResumeLayout(False)
        Me.gBoxDibujo.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
