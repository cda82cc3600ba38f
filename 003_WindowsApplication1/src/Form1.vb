' Declares the state and the controls of Form1, a Windows Forms window. A few private fields hold
' process state: a cancel flag, a project file path and a map name. A public string holds
' hydrologic parameters. Every control field is declared WithEvents, so any method with a Handles
' clause naming one of them is wired to that control's events, and assigning a new instance to the
' field moves those handlers to the new control. The DesignerGenerated attribute marks the class
' as maintained by the Windows Forms designer, which rewrites these declarations when the layout
' is edited.
Imports WELTEZO.HECRAS
Imports WELTEZO.HECRAS.CtrlHecRas
Imports WELTEZO.FileTypes
Imports Crisis.Graph2
Imports Crisis.Graph2.GraficaWELTEZO
Imports System.Math
Imports Crisis.Geometry.SimplePolygon
Imports WELTEZO.Util.FuncionesUtiles
Imports WELTEZO.Util
Imports WELTEZO.MetadatosCAPRA
Imports WELTEZO.Util.ArcHiTool
Imports WELTEZO.Geometria.WELTEZOGeometria
Imports WELTEZO.MiniGraph
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' A Boolean field starts as False, so work is not treated as cancelled until something sets it
    ''' to True; anything that checks it must also reset it before the next run, or that run would
    ''' stop at once.
    ''' </summary>
    Private varBoolCancelarProceso As Boolean   'Variable que se setea a True cuando se desea evitar que continue el proceso de dibujo de mapas,  HECRAS o el canera autómata
    ''' <summary>
    ''' Starts as Nothing until a value is assigned, so code that writes to this path must not run
    ''' before a project file name has been set.
    ''' </summary>
    Private ArchivoProyecto As String            'Es el archivo en donde se guardará los datos del proyecto formado por este botón

    ''' <summary>
    ''' Unlike the other state fields, this one is Public, so code outside the form can read and
    ''' replace it; it is Nothing until assigned.
    ''' </summary>
    Public ParametrosHidro As String
    ''' <summary>
    ''' Holds Nothing until a name is stored, so drawing code that reads it must handle the case
    ''' where no final map name has been recorded yet.
    ''' </summary>
    Private nombreAMEFinal As String         'Variable para guardar el nombre del mapa AME Final para la metodología HMS para graficarlo


    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend access lets any code in the same assembly reach these controls directly, not only the
    ''' form itself.
    ''' </summary>
    Friend WithEvents btnCalcularDet As System.Windows.Forms.Button
    Friend WithEvents optDibZonaDet As System.Windows.Forms.CheckBox
    Friend WithEvents optDibFNDet As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancelarDet As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    ''' <summary>
    ''' A CheckBox toggles on its own, so this option can be combined freely with the other drawing
    ''' check boxes instead of excluding them.
    ''' </summary>
    Friend WithEvents optDibFExp As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' A NumericUpDown exposes Value as a Decimal clamped between its Minimum and Maximum, so code
    ''' that reads it needs a conversion when it wants an integer.
    ''' </summary>
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents HEC_Ras_bm As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdDibujarPend As System.Windows.Forms.Button
    Friend WithEvents ParamAmenaza_gbx As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' RadioButtons exclude one another only among siblings in the same parent container, so the
    ''' container that holds these two decides which options switch each other off.
    ''' </summary>
    Friend WithEvents VelMedia_rbtn As System.Windows.Forms.RadioButton
    Friend WithEvents Tirante_rbtn As System.Windows.Forms.RadioButton
    Friend WithEvents hlp As System.Windows.Forms.HelpProvider
    Friend WithEvents TabDatos As System.Windows.Forms.TabControl
    Friend WithEvents TabDatosGenerales As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These check boxes allow any combination, including none checked, unlike the radio buttons
    ''' that pair with them by name.
    ''' </summary>
    Friend WithEvents Tirante_cbx As System.Windows.Forms.CheckBox
    Friend WithEvents VelMedia_cbx As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Only one of these three method buttons can be checked at a time if they share a parent,
    ''' which makes the chosen method a single exclusive choice.
    ''' </summary>
    Friend WithEvents MetHMS_btn As System.Windows.Forms.RadioButton
    Friend WithEvents MetHidrometrico_btn As System.Windows.Forms.RadioButton
    Friend WithEvents MetRacional_btn As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Ny_tbx As System.Windows.Forms.TextBox
    Friend WithEvents Nx_tbx As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Geo_gbx As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    ''' <summary>
    ''' Declared as a ComboBox despite its suffix, so its value comes from Text or SelectedItem
    ''' rather than from a text box.
    ''' </summary>
    Friend WithEvents Zone_tbx As System.Windows.Forms.ComboBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Datum_combo As System.Windows.Forms.ComboBox
    Friend WithEvents Hemisferio_combo As System.Windows.Forms.ComboBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txtArchHEC As System.Windows.Forms.TextBox
    Friend WithEvents txtAMEResDet As System.Windows.Forms.TextBox
    Friend WithEvents txtPolPaisDet As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TabMetHMS As System.Windows.Forms.TabPage
    Friend WithEvents TabMetRacional As System.Windows.Forms.TabPage
    Friend WithEvents MetRacional_gbx As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtAMEDet As System.Windows.Forms.TextBox
    Friend WithEvents txtFNDet As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtTopo As System.Windows.Forms.TextBox
    Friend WithEvents lblTopo As System.Windows.Forms.Label
    Friend WithEvents txtCauces As System.Windows.Forms.TextBox
    Friend WithEvents txtCuencas As System.Windows.Forms.TextBox
    Friend WithEvents TabMetHidrometrico As System.Windows.Forms.TabPage
    Friend WithEvents MetHidrometrico_gbx As System.Windows.Forms.GroupBox
    Friend WithEvents txtNumEscenarios As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    ''' <summary>
    ''' A ZedGraph chart control; curves are drawn through its GraphPane, and after the data changes
    ''' the control must be refreshed before the new data shows.
    ''' </summary>
    Friend WithEvents ZedFis As ZedGraph.ZedGraphControl
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtCurvaGasto As System.Windows.Forms.TextBox
    Friend WithEvents MetHMS_gbx As System.Windows.Forms.GroupBox
    Friend WithEvents TabControlMetHMS As System.Windows.Forms.TabControl
    Friend WithEvents TabPageDatosHMS As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Like the other radio pairs, these two exclude each other only when they share a parent
    ''' container.
    ''' </summary>
    Friend WithEvents Pto2HMS_btn As System.Windows.Forms.RadioButton
    Friend WithEvents Pto1HMS_btn As System.Windows.Forms.RadioButton
    Friend WithEvents txtCorridaHMSDet As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents txtDuracionHMSDet As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents txtAMEHMSDet As System.Windows.Forms.TextBox
    Friend WithEvents txtProjHMSDet As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' Each of these precipitation boxes returns its Text as a string, so every numeric use must
    ''' parse it, and an empty or non-numeric entry will fail the parse.
    ''' </summary>
    Friend WithEvents txtPPrecip100Det As System.Windows.Forms.TextBox
    Friend WithEvents txtPPrecip90Det As System.Windows.Forms.TextBox
    Friend WithEvents txtPPrecip80Det As System.Windows.Forms.TextBox
    Friend WithEvents txtPPrecip70Det As System.Windows.Forms.TextBox
    Friend WithEvents txtPPrecip60Det As System.Windows.Forms.TextBox
    Friend WithEvents txtPPrecip50Det As System.Windows.Forms.TextBox
    Friend WithEvents txtPPrecip40Det As System.Windows.Forms.TextBox
    Friend WithEvents txtPPrecip30Det As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents txtPPrecip10Det As System.Windows.Forms.TextBox
    Friend WithEvents txtPPrecip20Det As System.Windows.Forms.TextBox
    Friend WithEvents TabPageEntradasCaudal As System.Windows.Forms.TabPage
    Friend WithEvents PtosEntradaQ_gbx As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Cells in a DataGridViewComboBoxColumn must hold values listed in that column's Items or
    ''' DataSource; any other value raises the grid's DataError event.
    ''' </summary>
    Friend WithEvents DataGridView2oMasPtos As System.Windows.Forms.DataGridView
    Friend WithEvents TiempoResid_cbx As System.Windows.Forms.CheckBox
    Friend WithEvents TiempoResid_rbtn As System.Windows.Forms.RadioButton
    Friend WithEvents DataGridViewTextBoxRiver As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxReach As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxCrossSection As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The values this combo column accepts must be loaded before rows are filled, or existing cell
    ''' values fail the grid's validation.
    ''' </summary>
    Friend WithEvents DataGridViewComboBoxSubbasin As System.Windows.Forms.DataGridViewComboBoxColumn
    ''' <summary>
    ''' A System.Windows.Forms.Timer raises Tick on the UI thread and only while Enabled is True, so
    ''' its handler can update controls directly but runs only when the message loop is free.
    ''' </summary>
    Friend WithEvents TimActualLog As System.Windows.Forms.Timer
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    ''' <summary>
    ''' Both selectors return Decimal values inside their own bounds; nothing in these declarations
    ''' keeps the final value at or above the initial one.
    ''' </summary>
    Friend WithEvents nudEscFinal As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudEscInicial As System.Windows.Forms.NumericUpDown
End Class
