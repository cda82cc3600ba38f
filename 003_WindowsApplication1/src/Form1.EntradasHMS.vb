' Validates the HEC-RAS and HEC-HMS inputs chosen on the form, then fills the flow entry-point
' grid and the subbasin combo from them. ActualizaTabla2MasEntradas gathers every problem into one
' list and changes the table only when that list is empty. Otherwise it reports all problems
' together, either through PescaEventoHec or in a message box. The AME file path is read twice:
' once to set the scenario spinners, and once to give the scenario count to Hec.Inicializa.
Imports WELTEZO.HECRAS, WELTEZO.HazardGrid, WELTEZO.FileTypes, Crisis.Graph2.nsGraph2, ZedGraph
Imports WELTEZO.MiniGraph
Imports WELTEZO.FileArcASCII
Imports Crisis.Geometry2D
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Dispose still runs if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms

    Private Sub ActualizaTabla2MasEntradas()

        ' Each check adds its message here rather than stopping, so the user sees every problem at
        ' once.
        Dim Errores As New ArrayList
        Dim ArchivoHMS As String = System.IO.Path.GetFileNameWithoutExtension(txtProjHMSDet.Text)
        ' Cleared up front, so the list is refilled only when every check passes and Hec is
        ' initialized.
        PtosCondFronteraUnsteady.Clear()

        If txtArchHEC.Text.Length > 0 Then
            If My.Computer.FileSystem.FileExists(txtArchHEC.Text) Then
                Dim NumEsc As Integer = 0
                Dim fich As New WELTEZO.HazardGrid.AMENormal
                ' The scenario count comes from the AME file named in txtAMEHMSDet and is passed
                ' to Hec.Inicializa.
                fich.OpenRead(txtAMEHMSDet.Text)
                NumEsc = fich.NumScenarios
                fich.Close()
                Dim ErroresHec As ArrayList = Hec.Inicializa(txtArchHEC.Text, CShort(Nx_tbx.Text), CShort(Ny_tbx.Text), Datum_combo.Text, Hemisferio_combo.Text, CInt(Zone_tbx.Text), "HMS", NumEsc)
                ' Errors from Hec are merged only when it returns any.
                If ErroresHec.Count = 0 Then
                Else
                    Errores.AddRange(ErroresHec)
                End If
            Else
                Errores.Add(My.Resources.inexistentHecRas)
            End If
        Else
            Errores.Add(My.Resources.noHecRasSelected)
        End If

        If txtProjHMSDet.Text.Length > 0 Then
            If My.Computer.FileSystem.FileExists(txtProjHMSDet.Text) Then
                'INICIO Comprueba estructura de fichero
                Dim PosEsp As Integer = InStr(txtProjHMSDet.Text, " ")
                ' The loop looks for a backslash followed by a digit 0 to 9, meaning a path
                ' segment that starts with a number. For example, C:\2019\x.hms matches at i = 2.
                Dim PosNum As Integer = 0

                Dim encontrado As Boolean = False
                Dim i As Integer = 0

                'Lo siguiente contempla si hay o no numeros en el path
                While (encontrado = False And i < 10)
                    PosNum = InStr(txtProjHMSDet.Text, "\" & i)
                    ' InStr returns 0 when the text is not found, and any nonzero position counts
                    ' as True. Setting encontrado stops the loop, so the message is added at most
                    ' once.
                    If PosNum Then
                        Errores.Add(My.Resources.HMSPathContainsNumbers)
                        encontrado = True
                    End If
                    i += 1
                End While

                ' A space anywhere in the project path is reported.
                If PosEsp Then Errores.Add(My.Resources.HMSPathContainsSpaces)

                'FIN   Comprueba estructura de fichero

                If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.GetParentPath(txtProjHMSDet.Text) & "\" & ArchivoHMS & ".basin") Then
                Else
                    ' The basin, grid and run files must sit beside the project file with the same
                    ' base name. For example, C:\p\Cuenca.hms needs C:\p\Cuenca.basin.
                    Errores.Add(My.Resources.inexistentBasinHms)
                End If

                If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.GetParentPath(txtProjHMSDet.Text) & "\" & ArchivoHMS & ".grid") Then
                Else
                    Errores.Add(My.Resources.inexistentGridHms)
                End If

                If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.GetParentPath(txtProjHMSDet.Text) & "\" & ArchivoHMS & ".run") Then
                Else
                    Errores.Add(My.Resources.inexistentRunHms)
                End If

            Else
                Errores.Add(My.Resources.inexistentHecHms)
            End If
        Else
            Errores.Add(My.Resources.noHecHmsSelected)
        End If

        If Errores.Count = 0 Then
            PtosEntradaQ_gbx.Enabled = True

            If Hec.EstaInicializada = True Then
                ' The entry points are filled only when Hec reports that it is initialized;
                ' otherwise the grid gets zero rows.
                Hec.CreaListaPtosEntradaCaudal(PtosCondFronteraUnsteady)
            End If

            ' Nuevo código para leer entradas con unidades

            Dim lector As New IO.StreamReader(My.Computer.FileSystem.GetParentPath(txtProjHMSDet.Text) & "\" & ArchivoHMS & ".basin")
            Dim Nombres_subbasin As New ArrayList
            Do While Not lector.EndOfStream
                Dim linea As String
                linea = lector.ReadLine

                ' For lines starting with Junction: or Subbasin:, the name is taken from column
                ' 11, up to 28 characters, and trimmed. For example, "Subbasin: Alto" gives
                ' "Alto".
                If Mid(linea, 1, 9) = "Junction:" Then
                    Nombres_subbasin.Add(Trim(Mid(linea, 11, 28)))
                ElseIf Mid(linea, 1, 9) = "Subbasin:" Then
                    Nombres_subbasin.Add(Trim(Mid(linea, 11, 28)))
                End If
            Loop
            lector.Close()

            ' FIN Código para leer entradas con unidades


            'INICIO Actualizar la tabla en formato nuevo
            DataGridView2oMasPtos.Rows.Clear()
            ' One row per entry point is created first, so row i - 1 matches entry i - 1.
            DataGridView2oMasPtos.Rows.Add(PtosCondFronteraUnsteady.Count)

            For i As Integer = 1 To PtosCondFronteraUnsteady.Count
                ' Each entry is read as fixed-width text: the first cell is columns 1 to 16 and
                ' the second is columns 18 to 33.
                DataGridView2oMasPtos.Rows(i - 1).Cells(0).Value = Trim(Mid(PtosCondFronteraUnsteady(i - 1), 1, 16))
                DataGridView2oMasPtos.Rows(i - 1).Cells(1).Value = Trim(Mid(PtosCondFronteraUnsteady(i - 1), 18, 16))
                ' Adaptado para leer unidades enteras

                DataGridView2oMasPtos.Rows(i - 1).Cells(2).Value = Trim(Mid(PtosCondFronteraUnsteady(i - 1), 35, 1))

                ' The third cell starts with the character at column 35 and gets each following
                ' character until a comma. For example, "12,..." from column 35 on gives "12".
                Dim a As Integer = 1
                Dim FlagPalabra As Boolean = False
                While FlagPalabra = False
                    If Mid(PtosCondFronteraUnsteady(i - 1), 35 + a, 1) = "," Then
                        FlagPalabra = True
                    Else
                        DataGridView2oMasPtos.Rows(i - 1).Cells(2).Value = DataGridView2oMasPtos.Rows(i - 1).Cells(2).Value.ToString & Mid(PtosCondFronteraUnsteady(i - 1), 35 + a, 1)
                        a = a + 1
                    End If
                End While

            Next
            ' Adaptar el combo del subbasin

            DataGridViewComboBoxSubbasin.Items.Clear()

            ' Names go into the combo in file order, and duplicate names are kept.
            For i As Integer = 1 To Nombres_subbasin.Count


                ' Lo pongo en el combo

                DataGridViewComboBoxSubbasin.Items.AddRange(New Object() {Nombres_subbasin(i - 1)})

            Next i

            ' FIN ADaptar el combo del subbasin


            'Se lee el ArchivoX.basin para rellenar el combo de subcuenca



            'FIN Actualizar la tabla

        Else
            'No hay HECRAS o HEC-HMS
            Pto1HMS_btn.Checked = True

            ' Each error message is placed on its own new line.
            Dim str As String = ""
            For i As Integer = 1 To Errores.Count
                str &= vbNewLine & Errores(i - 1)
            Next
            ' When RunCom is set, the text goes to PescaEventoHec with code 0 instead of a dialog.
            If RunCom Then
                PescaEventoHec(0, str)
            Else
                MessageBox.Show(str, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

    End Sub

    Private Sub CambioParametro(ByVal sender As Object, ByVal e As System.EventArgs) Handles VelMedia_rbtn.CheckedChanged, Tirante_rbtn.CheckedChanged
        ' A change to either radio button redraws the detailed view with the selected parameter.
        DibujarDetallada("Desde CambioParametro", New EventArgs)
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' HEC-RAS is closed before End ends the whole process.
        Hec.CerrarHECRAS()
        End
    End Sub

    ''' <summary>
    ''' Only the flow hazard types reset the scenario spinners. Any other type leaves them
    ''' unchanged.
    ''' </summary>
    Private Sub txtAMEHMSDet_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAMEHMSDet.TextChanged
        Dim fich As New WELTEZO.HazardGrid.AMENormal
        If My.Computer.FileSystem.FileExists(txtAMEHMSDet.Text) Then
            If fich.OpenRead(txtAMEHMSDet.Text) Then
                Select Case fich.HazardType
                    Case TipoAmenaza.Caudal, TipoAmenaza.CaudalS2D
                        ' The bounds are set before Value so that each value lands inside the
                        ' range: 1 to NumScenarios, with the initial scenario at 1 and the final
                        ' one at the last scenario.
                        nudEscInicial.Minimum = 1
                        nudEscInicial.Maximum = fich.NumScenarios
                        nudEscInicial.Value = nudEscInicial.Minimum
                        nudEscFinal.Minimum = 1
                        nudEscFinal.Maximum = fich.NumScenarios
                        nudEscFinal.Value = nudEscFinal.Maximum
                    Case Else

                End Select
                ' The file is closed only when OpenRead succeeded.
                fich.Close()
            End If
        End If
    End Sub



    Private Sub lblAvances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAvances.Click

    End Sub
End Class
