<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HidrogramaUnitario_Form
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Hidrograma_zed = New ZedGraph.ZedGraphControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Tc_tbx = New System.Windows.Forms.TextBox()
        Me.Tp_tbx = New System.Windows.Forms.TextBox()
        Me.Tr_tbx = New System.Windows.Forms.TextBox()
        Me.Tb_tbx = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.AceptarHidro_btn = New System.Windows.Forms.Button()
        Me.CancelarHidro_btn = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Hidrograma_zed
        '
        Me.Hidrograma_zed.Location = New System.Drawing.Point(35, 19)
        Me.Hidrograma_zed.Name = "Hidrograma_zed"
        Me.Hidrograma_zed.ScrollGrace = 0R
        Me.Hidrograma_zed.ScrollMaxX = 0R
        Me.Hidrograma_zed.ScrollMaxY = 0R
        Me.Hidrograma_zed.ScrollMaxY2 = 0R
        Me.Hidrograma_zed.ScrollMinX = 0R
        Me.Hidrograma_zed.ScrollMinY = 0R
        Me.Hidrograma_zed.ScrollMinY2 = 0R
        Me.Hidrograma_zed.Size = New System.Drawing.Size(321, 225)
        Me.Hidrograma_zed.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(22, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "tc="
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(22, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "tp="
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(138, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(19, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "tr="
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(138, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(22, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "tb="
        '
        'Tc_tbx
        '
        Me.Tc_tbx.Location = New System.Drawing.Point(37, 18)
        Me.Tc_tbx.Name = "Tc_tbx"
        Me.Tc_tbx.Size = New System.Drawing.Size(70, 20)
        Me.Tc_tbx.TabIndex = 5
        '
        'Tp_tbx
        '
        Me.Tp_tbx.Location = New System.Drawing.Point(37, 47)
        Me.Tp_tbx.Name = "Tp_tbx"
        Me.Tp_tbx.Size = New System.Drawing.Size(70, 20)
        Me.Tp_tbx.TabIndex = 6
        '
        'Tr_tbx
        '
        Me.Tr_tbx.Location = New System.Drawing.Point(167, 18)
        Me.Tr_tbx.Name = "Tr_tbx"
        Me.Tr_tbx.Size = New System.Drawing.Size(70, 20)
        Me.Tr_tbx.TabIndex = 7
        '
        'Tb_tbx
        '
        Me.Tb_tbx.Location = New System.Drawing.Point(167, 47)
        Me.Tb_tbx.Name = "Tb_tbx"
        Me.Tb_tbx.Size = New System.Drawing.Size(70, 20)
        Me.Tb_tbx.TabIndex = 8
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Tb_tbx)
        Me.GroupBox1.Controls.Add(Me.Tr_tbx)
        Me.GroupBox1.Controls.Add(Me.Tp_tbx)
        Me.GroupBox1.Controls.Add(Me.Tc_tbx)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 268)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(258, 79)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parametros Hidrograma"
        '
        'AceptarHidro_btn
        '
        Me.AceptarHidro_btn.Location = New System.Drawing.Point(277, 284)
        Me.AceptarHidro_btn.Name = "AceptarHidro_btn"
        Me.AceptarHidro_btn.Size = New System.Drawing.Size(82, 23)
        Me.AceptarHidro_btn.TabIndex = 10
        Me.AceptarHidro_btn.Text = "Aceptar"
        Me.AceptarHidro_btn.UseVisualStyleBackColor = True
        '
        'CancelarHidro_btn
        '
        Me.CancelarHidro_btn.Location = New System.Drawing.Point(277, 314)
        Me.CancelarHidro_btn.Name = "CancelarHidro_btn"
        Me.CancelarHidro_btn.Size = New System.Drawing.Size(82, 23)
        Me.CancelarHidro_btn.TabIndex = 11
        Me.CancelarHidro_btn.Text = "Cancelar"
        Me.CancelarHidro_btn.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(4, 23)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 25)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Q"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(336, 246)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 25)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "t "
        '
        'HidrogramaUnitario_Form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(378, 367)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CancelarHidro_btn)
        Me.Controls.Add(Me.AceptarHidro_btn)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Hidrograma_zed)
        Me.Name = "HidrogramaUnitario_Form"
        Me.Text = "Hidrograma Unitario"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Hidrograma_zed As ZedGraph.ZedGraphControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Tc_tbx As System.Windows.Forms.TextBox
    Friend WithEvents Tp_tbx As System.Windows.Forms.TextBox
    Friend WithEvents Tr_tbx As System.Windows.Forms.TextBox
    Friend WithEvents Tb_tbx As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents AceptarHidro_btn As System.Windows.Forms.Button
    Friend WithEvents CancelarHidro_btn As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
