' Shows a modal dialog that plots a triangular unit hydrograph and lets the user edit its four
' times. The caller must call CargaTiempos first, because DialogoHidrograma does nothing until
' times are loaded. DialogoHidrograma fills the text boxes, draws the plot and shows the form, and
' afterwards Continuar reports the button choice. The time fields are shared by every method. Each
' edit in a text box recomputes base or lag time, stores the values and redraws.
Imports System.Math

Public Class HidrogramaUnitario_Form
    Dim mvarTretraso As Double
    Dim mvarTconcentracion As Double
    Dim mvarTpico As Double
    Dim mvarTbase As Double
    Dim mvarAreaCuenca As Double
    Dim mvarCargoOK As Boolean = False
    Dim mvarContinuar As Boolean = False
#Region "PROPIEDADES"
    ''' <summary>
    ''' Reads False until CargaTiempos has run, whatever button was pressed.
    ''' </summary>
    Public ReadOnly Property Continuar As Boolean
        Get
            If mvarCargoOK = False Then
                Return False
            Else
                Return mvarContinuar
            End If
        End Get
    End Property
#End Region
#Region "METODOS"
    ''' <summary>
    ''' The values are stored without range checks, so the drawing code gets them as given.
    ''' </summary>
    Public Function CargaTiempos(tconc As Double, _
                    ByVal tpico As Double, _
                    ByVal tret As Double, ByVal tbase As Double) As Boolean
        Try
            ' carga una propiedad miembro, para utilizarla en los calculos posteriores
            mvarTconcentracion = tconc
            mvarTpico = tpico
            mvarTbase = tbase
            mvarTretraso = tret
            mvarCargoOK = True
            Return True
        Catch ex As Exception
            Return mvarCargoOK
        End Try
    End Function
    Public Sub DialogoHidrograma()
        ' With no times loaded, the form is never shown and Continuar stays False.
        If mvarCargoOK = False Then
            Exit Sub
        End If
        ' Filling the text boxes fires TextChanged, but ActualizaHidrograma exits until all four
        ' boxes hold numbers.
        ActualizaValoresForm()
        DibujaHidrograma()
        Me.ShowDialog()
        ' para que ejecute el evento Close_Click,  y setee int "mvarContinuar"
        My.Application.DoEvents()
    End Sub
    Private Sub ActualizaValoresForm()
        Me.Text = My.Resources.lblHydroForm
        Me.GroupBox1.Text = My.Resources.lblParamHydro
        Me.AceptarHidro_btn.Text = My.Resources.lblAccept
        Me.CancelarHidro_btn.Text = My.Resources.lblCancel
        ' tiempos del triangulo
        Me.Tc_tbx.Text = mvarTconcentracion.ToString
        Me.Tp_tbx.Text = mvarTpico.ToString
        Me.Tb_tbx.Text = mvarTbase.ToString
        Me.Tr_tbx.Text = mvarTretraso.ToString

    End Sub
    Private Sub DibujaHidrograma()
        Hidrograma_zed.GraphPane.CurveList.Clear()
        Me.Hidrograma_zed.GraphPane.Title.Text = Nothing
        Me.Hidrograma_zed.GraphPane.XAxis.Title.Text = ""
        Me.Hidrograma_zed.GraphPane.YAxis.Title.Text = ""
        ' dibuja el triangulo base
        Dim xvals() As Double = {0, mvarTpico, mvarTbase}
        Dim yvals() As Double = {0, 1, 0}
        Hidrograma_zed.GraphPane.AddCurve("", xvals, yvals, _
                    System.Drawing.Color.Black, ZedGraph.SymbolType.None)
        ' achico la escala
        Hidrograma_zed.RestoreScale(Hidrograma_zed.GraphPane)

        Dim curva2 As New ZedGraph.LineItem("")
        ' The shaded curve follows the triangle up to the concentration time. The case at or
        ' beyond the base time is tested first, so it shades the whole triangle.
        Select Case mvarTconcentracion
            Case Is >= mvarTbase
                curva2 = Hidrograma_zed.GraphPane.AddCurve("", xvals, yvals, _
                    System.Drawing.Color.CornflowerBlue, ZedGraph.SymbolType.None)
            Case Is <= mvarTpico
                ' On the rising limb the height is tconc/tpico; for example, peak 2 and tconc 1
                ' give 0.5.
                Dim hmax As Double = 1 / mvarTpico * mvarTconcentracion
                curva2 = Hidrograma_zed.GraphPane.AddCurve("", New Double() {0, mvarTconcentracion}, _
                    New Double() {0, hmax}, System.Drawing.Color.CornflowerBlue, ZedGraph.SymbolType.None)

            Case Is > mvarTpico
                ' On the falling limb, for example base 5, peak 2 and tconc 3 give (5-3)/(5-2) ≈
                ' 0.667.
                Dim hmax As Double = 1 / (mvarTbase - mvarTpico) * (mvarTbase - mvarTconcentracion)
                curva2 = Hidrograma_zed.GraphPane.AddCurve("", New Double() {0, mvarTpico, mvarTconcentracion}, _
                    New Double() {0, 1, hmax}, System.Drawing.Color.CornflowerBlue, ZedGraph.SymbolType.None)
        End Select
        ' lineas mas gruesas
        curva2.Line.Width = 2.2
        ' sombrear
        curva2.Line.Fill = New ZedGraph.Fill(System.Drawing.Color.CornflowerBlue)
        Hidrograma_zed.Refresh()


    End Sub
#End Region
#Region "CONTROLES SOBRE GRAFICO"
    Private Sub AceptarHidro_btn_Click(sender As Object, e As EventArgs) Handles AceptarHidro_btn.Click
        Me.Close()
        ' Continuar reads this flag once the dialog returns.
        mvarContinuar = True
    End Sub

    Private Sub CancelarHidro_btn_Click(sender As Object, e As EventArgs) Handles CancelarHidro_btn.Click
        Me.Close()
        mvarContinuar = False
    End Sub


    Private Sub ActualizaHidrograma(sender As Object, e As EventArgs) Handles Tc_tbx.TextChanged, Tb_tbx.TextChanged, Tp_tbx.TextChanged, Tr_tbx.TextChanged
        ' While any box is not numeric (for example during partial typing), the fields and the
        ' plot stay unchanged.
        If IsNumeric(Tc_tbx.Text) = False Or _
            IsNumeric(Tb_tbx.Text) = False Or _
            IsNumeric(Tp_tbx.Text) = False Or _
            IsNumeric(Tr_tbx.Text) = False Then Exit Sub
        ' si cambio tpico, 
        If mvarTpico <> CDbl(Tp_tbx.Text) Then Tb_tbx.Text = CStr(CDbl(Tp_tbx.Text) + CDbl(Tr_tbx.Text))
        ' si cambio tr
        If mvarTretraso <> CDbl(Tr_tbx.Text) Then Tb_tbx.Text = CStr(CDbl(Tp_tbx.Text) + CDbl(Tr_tbx.Text))
        ' si cambio tb
        If mvarTbase <> CDbl(Tb_tbx.Text) Then Tr_tbx.Text = CStr(CDbl(Tb_tbx.Text) - CDbl(Tp_tbx.Text))
        ' The fields still hold the old values, so the checks above can tell which box changed.
        ' They keep base = peak + lag: peak 2 and lag 3 give base 5, and editing base to 6 gives
        ' lag 4. Writing a box re-enters this handler before this line runs.
        mvarTconcentracion = CDbl(Tc_tbx.Text) : mvarTpico = CDbl(Tp_tbx.Text)
        mvarTbase = CDbl(Tb_tbx.Text) : mvarTretraso = CDbl(Tr_tbx.Text)
        ' The plot is redrawn from the values just stored.
        DibujaHidrograma()
        ' para que ejecute el evento Close_Click,  y setee int "mvarContinuar"
        My.Application.DoEvents()
    End Sub

#End Region

End Class
