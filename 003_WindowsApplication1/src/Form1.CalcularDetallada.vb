' Runs the detailed flood-level hazard calculation when its button is clicked: inputs are
' validated, the form is locked, and results are written to the AME file named in txtAMEResDet. In
' the HMS method the project's run, control, basin, precipitation and grid files are read and
' rewritten in place, ten precipitation time windows are built, and each chosen scenario goes
' through CalculaGastosHMS and then Hec.EjecutarUnsteadyFlow. The rational and hydrometric methods
' instead get flows per scenario, write profiles with Hec.ArmaArchivoPerfiles and run
' Hec.EjecutarSteadyFlow. Errors gather in TXTError, whose count at the end decides between a
' success message and an Errores.err file. DevuelveControles gives the form back on each early
' exit taken after it is locked.
Imports WELTEZO.HazardGrid
Imports WELTEZO.FileTypes
Imports WELTEZO.RandomFunctions
Imports System.IO
Imports WELTEZO.HECRAS

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region


#Region "Procedimientos"

    ''' <summary>
    ''' ValidarHidro's messages seed TXTError. The two method checks below only add to that list,
    ''' and nothing after the first If runs while the list is non-empty.
    ''' </summary>
    Private Sub CalcularDetallada(sender As Object, e As System.EventArgs) Handles btnCalcularDet.Click
        Dim TXTError As ArrayList = ValidarHidro()
        If Pto2HMS_btn.Checked Then
            For i = 0 To DataGridView2oMasPtos.RowCount - 1
                For j = 0 To DataGridView2oMasPtos.ColumnCount - 1
                    ' A cell counts as empty only when both its raw and its formatted value
                    ' compare equal to an empty string; in Visual Basic a Nothing value also
                    ' compares equal. The question is asked again for each further empty cell
                    ' until the user answers No or the scan ends, and Yes lets the run go on with
                    ' the gaps.
                    If (DataGridView2oMasPtos.Rows(i).Cells(j).Value = "") And (DataGridView2oMasPtos.Rows(i).Cells(j).FormattedValue = "") Then
                        If MsgBox("Aparentemente la tabla de 2+ puntos de entrada de caudal, parece no estar completa. Desea continuar con la simulación?", vbYesNo + vbQuestion, Nothing) = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    End If
                Next
            Next
        End If

        If MetHMS_btn.Checked Then
            ' A reversed range is an error here; left through, the scenario loop later would run
            ' zero times.
            If nudEscInicial.Value > nudEscFinal.Value Then
                TXTError.Add("No es posible iniciar la simulación si el escenario inicial es superior al final!")
            End If

        End If

        If TXTError.Count > 0 Then
            Dim MessageBoxText As String = ""
            ' Messages are joined one per line into a single text, which goes to PescaEventoHec in
            ' command mode and to a dialog otherwise.
            For i = 1 To TXTError.Count
                MessageBoxText = MessageBoxText & TXTError.Item(i - 1).ToString & vbNewLine
            Next
            If RunCom Then
                PescaEventoHec(0, MessageBoxText)
            Else
                MsgBox(MessageBoxText, MsgBoxStyle.Critical, My.Resources.processEndWithErrors)
            End If
        Else

            ' From here to the end or an early exit the form is locked: menus, toolbar and
            ' Calculate are disabled and only Cancel stays enabled, which is the state the
            ' filtered Catch at the end checks.
            AmeCalculado = False
            Label30.Enabled = False
            NumericUpDown1.Enabled = False
            ParamAmenaza_gbx.Enabled = False
            lblAvances.Text = My.Resources.ProgressLabelAMELoad
            ToolStrip1.Enabled = False
            MenuStrip1.Enabled = False
            ProgressBar1.Visible = False
            ProgressBar2.Visible = True
            lblAvances.Visible = True
            btnCalcularDet.Enabled = False
            btnCancelarDet.Enabled = True
            cmdDibujarPend.Enabled = False

            ' An exception raised while Cancel is still enabled is not caught by the filtered
            ' Catch and leaves this handler; only one thrown after Cancel has been disabled is
            ' handled as a cancellation.
            Try
            TXTError.Clear()

            Dim NomFinal As String
            ' NomFinal is the name the result file ends up with; the run itself always writes to
            ' txtAMEResDet.Text, and that file is renamed at the end when the two differ.
            NomFinal = txtAMEResDet.Text


            If MetHMS_btn.Checked Then
                ' The span is clamped to limiteSimulaciones scenarios by lowering the final value;
                ' e.g. with a limit of 100, start 5 and end 300 become 5 to 104.
                If (nudEscFinal.Value - nudEscInicial.Value + 1) > limiteSimulaciones Then
                    nudEscFinal.Value = nudEscInicial.Value + limiteSimulaciones - 1
                End If

                ' When either end differs from its control's limit, the range goes into the file
                ' name, e.g. scenarios 3 to 12 give NombreRAIZ's result followed by
                ' (00003-00012).ame; the full Minimum-to-Maximum range keeps the name as typed.
                If nudEscInicial.Value <> nudEscInicial.Minimum Or nudEscFinal.Value <> nudEscFinal.Maximum Then
                    NomFinal = NombreRAIZ(NomFinal) & "(" & Format(nudEscInicial.Value, "00000") & "-" & Format(nudEscFinal.Value, "00000") & ").ame"
                End If

            End If

            ' md is the metadata of the result file; its Abstract grows later with the coefficient
            ' of variation or ParametrosHidro, and it is handed to the result writer and to both
            ' solvers below.
            md = CreaMetadatos(TipoAmenaza.AMEG_NIVEL_INUNDACION_DETALLADO, Hec.ScenarioGridHeader)

            If RunCom = False Then
                md.Display(True)
            End If


            'DEFINO ARREGLO DE ESCENARIOS

            Dim Escenarios(0) As WELTEZO.HECRAS.DatosEscenario

            'PERFILES STEADY FLOW

            If MetRacional_btn.Checked Or MetHidrometrico_btn.Checked Then

                ' Se captura valor del coeficiente de variacion
                Dim CoefVar As String = "0.4"
                Dim CoefVariacion As Single = 0.4
                ' The prompt is prefilled with 0.4, which is also the default, and the entered
                ' text is read back from CoefVar after OK. Non-numeric text and Cancel both end
                ' the run; an Exit Sub inside the Try skips the restoring code at the end of this
                ' method, hence the DevuelveControles calls.
                If InputClass.InputBox(My.Resources.lblCoefVarForm, My.Resources.lblCoefVar, CoefVar) = System.Windows.Forms.DialogResult.OK Then
                    If IsNumeric(CoefVar) Then
                        CoefVariacion = CSng(CoefVar)
                    Else
                        TXTError.Add(My.Resources.errorCoefVar)
                        MsgBox(My.Resources.errorCoefVar, MsgBoxStyle.Critical, My.Resources.processEndWithErrors)

                        DevuelveControles()
                        Exit Sub

                    End If
                Else
                    TXTError.Add(My.Resources.processCanceled)
                    MsgBox(My.Resources.processCanceled, MsgBoxStyle.Critical, "")

                    DevuelveControles()
                    Exit Sub


                End If

                ' The value is appended directly after the existing abstract text, with no
                ' separator before it.
                md.Abstract = md.Abstract & "Coefficient of variation: " & CoefVariacion.ToString
            End If

            ' The old result is deleted so the existence check after the run reflects only this
            ' run. This comes after the coefficient-of-variation prompt, whose cancel keeps it.
            If My.Computer.FileSystem.FileExists(txtAMEResDet.Text) Then
                My.Computer.FileSystem.DeleteFile(txtAMEResDet.Text)
            End If
            ' GastosTr is passed to CalculaGastosHMS in the HMS method and to
            ' CalculaGastosRacional in the rational one; after the latter, a non-empty list is
            ' shown as errors and stops the run.
            Dim GastosTr As New ArrayList

            If MetHMS_btn.Checked Then

                Dim ame As New AMENormal
                ' The input AME supplies the scenario count, names and frequencies; it stays open
                ' through the scenario loop and is closed after it or on the missing-run exit.
                ame.OpenRead(txtAMEHMSDet.Text)

                ' Array bounds are inclusive, so Escenarios2 has NumScenarios + 1 slots and is
                ' indexed directly by scenario number.
                Dim Escenarios2(ame.NumScenarios) As WELTEZO.HECRAS.DatosEscenario

                ' The text is converted implicitly to Integer and treated as days, being
                ' multiplied by 24 for hours below; a non-numeric entry throws while Cancel is
                ' still enabled, so the Catch filter does not handle it.
                Dim Duracion As Integer = txtDuracionHMSDet.Text
                Dim Name As String = IO.Path.GetFileNameWithoutExtension(txtProjHMSDet.Text)
                Dim Corrida As String = txtCorridaHMSDet.Text
                Dim ProjectPath As String = txtProjHMSDet.Text
                Dim WorkingPath As String = My.Computer.FileSystem.GetParentPath(ProjectPath)

                Dim HecParentPath As String = My.Computer.FileSystem.GetParentPath(txtArchHEC.Text)

                ' The .grid, .run and .basin files share the project's base name and folder, while
                ' the DSS output goes into the folder of the file named in txtArchHEC.
                Dim GridFile As String = WorkingPath & "\" & Name & ".grid"
                Dim RunFile As String = WorkingPath & "\" & Name & ".run"
                Dim BasinFile As String = WorkingPath & "\" & Name & ".basin"
                ' Used only as the folder the generated Compute.bat changes into before calling
                ' hec-hms.cmd.
                Dim HMSPath As String = "C:\Program Files (x86)\HEC\HEC-HMS\4.0"
                Dim Control As String = ""
                Dim ControlFile As String = ""
                Dim PPrecip10 As String = ""
                Dim PPrecip20 As String = ""
                Dim PPrecip30 As String = ""
                Dim PPrecip40 As String = ""
                Dim PPrecip50 As String = ""
                Dim PPrecip60 As String = ""
                Dim PPrecip70 As String = ""
                Dim PPrecip80 As String = ""
                Dim PPrecip90 As String = ""
                Dim PPrecip100 As String = ""
                Dim DSSFile As String = HecParentPath & "\" & Name & ".dss"
                Dim Sink As String = ""
                Dim GageCoord(,) As String


                ' GageCoord starts as 2 by 1: row 0 holds point identifiers and row 1 DSS flow
                ' pathnames, one column per inflow point. ReDim Preserve can only grow the last
                ' dimension, which is why points are columns.
                ReDim GageCoord(1, 0)

                ProgressBar2.Minimum = 0
                ' The maximum is the scenario count of the input AME, not the size of the chosen
                ' range.
                ProgressBar2.Maximum = ame.NumScenarios
                ProgressBar2.Value = 0

                Dim MesIni As String = ""
                Dim MesFin As String = ""
                Dim DiaIni As Integer
                Dim DiaFin As Integer

                ' Each pass m builds the DSS pathname of one tenth of the storm, counted in hours
                ' from hour 1 of day 1, 1 February 2014. E.g. Duracion = 2 gives 48 hours; m = 1
                ' spans hours 1 to 5.8 and m = 10 spans 44.2 to 49.
                For m = 1 To 10

                    ' FormatNumber rounds to two decimals and returns text, which the addition
                    ' converts back to Double.
                    Dim DiaIniT As Double = FormatNumber(((m / 10) - 0.1) * (Duracion * 24), 2) + 1
                    Dim DiaFinT As Double = FormatNumber(((m / 10) * (Duracion * 24)), 2) + 1

                    ' Hours become a 1-based day of the run; e.g. hour 44.2 gives Int(43.2 / 24) +
                    ' 1 = 2, and hour 49 gives Int(48 / 24) + 1 = 3.
                    Dim DiaIniP As Double = Int((DiaIniT - 1) / 24) + 1
                    Dim DiaFinP As Double = Int((DiaFinT - 1) / 24) + 1

                    ' The limits are the last days of the months from February in a non-leap year
                    ' (28, 59, 89, ...), as days of the run. A day of 335 or more matches no branch
                    ' and leaves MesIni and DiaIni as set for the previous window.
                    If DiaIniP < 29 Then
                        MesIni = "FEB"
                        DiaIni = Int(DiaIniP)
                    ElseIf DiaIniP > 28.5 And DiaIniP < 60 Then
                        MesIni = "MAR"
                        ' E.g. day 45 lands here and gives 45 - 28 = 17, that is 17 March.
                        DiaIni = Int(DiaIniP) - 28
                    ElseIf DiaIniP > 59.5 And DiaIniP < 90 Then
                        MesIni = "APR"
                        DiaIni = Int(DiaIniP) - 59
                    ElseIf DiaIniP > 89.5 And DiaIniP < 121 Then
                        MesIni = "MAY"
                        DiaIni = Int(DiaIniP) - 89
                    ElseIf DiaIniP > 120.5 And DiaIniP < 151 Then
                        MesIni = "JUN"
                        DiaIni = Int(DiaIniP) - 120
                    ElseIf DiaIniP > 150.5 And DiaIniP < 182 Then
                        MesIni = "JUL"
                        DiaIni = Int(DiaIniP) - 150
                    ElseIf DiaIniP > 181.5 And DiaIniP < 213 Then
                        MesIni = "AUG"
                        DiaIni = Int(DiaIniP) - 181
                    ElseIf DiaIniP > 212.5 And DiaIniP < 243 Then
                        MesIni = "SEP"
                        DiaIni = Int(DiaIniP) - 212
                    ElseIf DiaIniP > 242.5 And DiaIniP < 274 Then
                        MesIni = "OCT"
                        DiaIni = Int(DiaIniP) - 242
                    ElseIf DiaIniP > 273.5 And DiaIniP < 304 Then
                        MesIni = "NOV"
                        DiaIni = Int(DiaIniP) - 273
                    ElseIf DiaIniP > 303.5 And DiaIniP < 335 Then
                        MesIni = "DEC"
                        DiaIni = Int(DiaIniP) - 303
                    End If

                    ' The end day is mapped the same way as the start day; the two are kept apart
                    ' because a window can cross a month boundary, e.g. days 28 and 29 give 28 FEB
                    ' and 1 MAR.
                    If DiaFinP < 29 Then
                        MesFin = "FEB"
                        DiaFin = Int(DiaFinP)
                    ElseIf DiaFinP > 28.5 And DiaFinP < 60 Then
                        MesFin = "MAR"
                        DiaFin = Int(DiaFinP) - 28
                    ElseIf DiaFinP > 59.5 And DiaFinP < 90 Then
                        MesFin = "APR"
                        DiaFin = Int(DiaFinP) - 59
                    ElseIf DiaFinP > 89.5 And DiaFinP < 121 Then
                        MesFin = "MAY"
                        DiaFin = Int(DiaFinP) - 89
                    ElseIf DiaFinP > 120.5 And DiaFinP < 151 Then
                        MesFin = "JUN"
                        DiaFin = Int(DiaFinP) - 120
                    ElseIf DiaFinP > 150.5 And DiaFinP < 182 Then
                        MesFin = "JUL"
                        DiaFin = Int(DiaFinP) - 150
                    ElseIf DiaFinP > 181.5 And DiaFinP < 213 Then
                        MesFin = "AUG"
                        DiaFin = Int(DiaFinP) - 181
                    ElseIf DiaFinP > 212.5 And DiaFinP < 243 Then
                        MesFin = "SEP"
                        DiaFin = Int(DiaFinP) - 212
                    ElseIf DiaFinP > 242.5 And DiaFinP < 274 Then
                        MesFin = "OCT"
                        DiaFin = Int(DiaFinP) - 242
                    ElseIf DiaFinP > 273.5 And DiaFinP < 304 Then
                        MesFin = "NOV"
                        DiaFin = Int(DiaFinP) - 273

                    ElseIf DiaFinP > 303.5 And DiaFinP < 335 Then
                        MesFin = "DEC"
                        DiaFin = Int(DiaFinP) - 303
                    End If
                    Dim HoraIni = FormatoHoraHMS(DiaIniT)
                    Dim HoraFin = FormatoHoraHMS(DiaFinT)

                    ' A window ending at midnight is written as hour 2400 of the previous day
                    ' rather than 0000 of the next; e.g. day 3 at 0000 becomes day 2 at 2400.
                    If HoraFin = "0000" Then
                        HoraFin = "2400"
                        DiaFin = DiaFin - 1

                    End If

                    Dim DiaIniS As String
                    Dim DiaFinS As String

                    ' Days are padded to two digits and joined with the month and the fixed year,
                    ' e.g. 7 and FEB give 07FEB2014.
                    If DiaIni < 10 Then
                        DiaIniS = "0" & Trim(DiaIni) & MesIni & "2014"
                    Else
                        DiaIniS = Trim(DiaIni) & MesIni & "2014"
                    End If
                    If DiaFin < 10 Then
                        DiaFinS = "0" & Trim(DiaFin) & MesFin & "2014"
                    Else
                        DiaFinS = Trim(DiaFin) & MesFin & "2014"
                    End If

                    ' Each window's pathname has the form /SHG//PRECIP/start:hour/end:hour// and
                    ' goes into the matching variable, PPrecip10 for the first tenth up to
                    ' PPrecip100 for the last.
                    Select Case m
                        Case Is = 1
                            PPrecip10 = "/SHG//PRECIP/" & DiaIniS & ":" & HoraIni & "/" & DiaFinS & ":" & HoraFin & "//"
                        Case Is = 2
                            PPrecip20 = "/SHG//PRECIP/" & DiaIniS & ":" & HoraIni & "/" & DiaFinS & ":" & HoraFin & "//"
                        Case Is = 3
                            PPrecip30 = "/SHG//PRECIP/" & DiaIniS & ":" & HoraIni & "/" & DiaFinS & ":" & HoraFin & "//"
                        Case Is = 4
                            PPrecip40 = "/SHG//PRECIP/" & DiaIniS & ":" & HoraIni & "/" & DiaFinS & ":" & HoraFin & "//"
                        Case Is = 5
                            PPrecip50 = "/SHG//PRECIP/" & DiaIniS & ":" & HoraIni & "/" & DiaFinS & ":" & HoraFin & "//"
                        Case Is = 6
                            PPrecip60 = "/SHG//PRECIP/" & DiaIniS & ":" & HoraIni & "/" & DiaFinS & ":" & HoraFin & "//"
                        Case Is = 7
                            PPrecip70 = "/SHG//PRECIP/" & DiaIniS & ":" & HoraIni & "/" & DiaFinS & ":" & HoraFin & "//"
                        Case Is = 8
                            PPrecip80 = "/SHG//PRECIP/" & DiaIniS & ":" & HoraIni & "/" & DiaFinS & ":" & HoraFin & "//"
                        Case Is = 9
                            PPrecip90 = "/SHG//PRECIP/" & DiaIniS & ":" & HoraIni & "/" & DiaFinS & ":" & HoraFin & "//"
                        Case Is = 10
                            PPrecip100 = "/SHG//PRECIP/" & DiaIniS & ":" & HoraIni & "/" & DiaFinS & ":" & HoraFin & "//"

                    End Select

                Next
                ' Se captura el control de la corrida
                Dim STRingControl As StreamReader = New StreamReader(RunFile)
                Dim STRControlTfile As String = ""
                Dim Estado As Boolean = False
                Do While STRingControl.EndOfStream = False And Estado = False
                    ' Mid takes at most 33 characters, so the header matches only when its first
                    ' 33 characters equal Run: plus the run name, which leaves room for names of
                    ' up to 28 characters. After the header, lines are read until one has Control:
                    ' in columns 6 to 13, under the block's five-space indent, and columns 15 to
                    ' 42 give the control name.
                    If Mid(STRingControl.ReadLine, 1, 33) = "Run: " & Corrida Then
                        Do While Estado = False
                            STRControlTfile = STRingControl.ReadLine
                            If Mid(STRControlTfile, 6, 8) = "Control:" Then
                                Control = Trim(Mid(STRControlTfile, 15, 28))
                                Estado = True
                            End If
                        Loop


                    End If
                Loop
                STRingControl.Close()

                ' Se detecta que la corrida no existe en el archivo .run
                ' Without the run there is no control file to rewrite, so the run ends here.
                If Estado = False Then
                    If RunCom = True Then

                        PescaEventoHec(0, My.Resources.noRunFile)
                    Else
                        MessageBox.Show(My.Resources.noRunFile, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    ame.Close()
                    DevuelveControles()
                    Exit Sub
                End If

                ' Se captura el archivo de control

                Estado = False
                Dim STRControlFile As StreamReader = New StreamReader(ProjectPath)
                Do While STRControlFile.EndOfStream = False And Estado = False
                    ' In the project file the control's header must match in its first 37
                    ' characters, and the next line's columns 16 to 51 name the control file,
                    ' relative to the project folder.
                    If Mid(STRControlFile.ReadLine, 1, 37) = "Control: " & Control Then
                        ControlFile = Trim(Mid(STRControlFile.ReadLine, 16, 36))
                        Estado = True
                    End If
                Loop
                STRControlFile.Close()

                Dim ControlPath As String = WorkingPath & "\" & ControlFile

                ' Se crea nuevo archivo control posterior a la corrección de pesaos
                'Se abre el archivo para leer las propiedades existentes
                Dim STRControl As StreamReader = New StreamReader(ControlPath)
                Dim ControlLine As String = Nothing
                Dim Description As String = Nothing
                Dim LastModifDay As String = Nothing
                Dim LastModifTime As String = Nothing
                Dim VersControl As String = Nothing
                Dim ControlInt As String = Nothing
                Dim GridWriteInterval As String = Nothing

                Do While STRControl.EndOfStream = False
                    ControlLine = STRControl.ReadLine()
                    ' Six properties are kept as whole lines, indentation included, so they can be
                    ' written back unchanged; any that are absent stay Nothing and come out as
                    ' empty lines.
                    If Mid(ControlLine, 6, 11) = "Description" Then
                        Description = ControlLine
                    ElseIf Mid(ControlLine, 6, 18) = "Last Modified Date" Then
                        LastModifDay = ControlLine
                    ElseIf Mid(ControlLine, 6, 18) = "Last Modified Time" Then
                        LastModifTime = ControlLine
                    ElseIf Mid(ControlLine, 6, 7) = "Version" Then
                        VersControl = ControlLine
                    ElseIf Mid(ControlLine, 6, 13) = "Time Interval" Then
                        ControlInt = ControlLine
                    ElseIf Mid(ControlLine, 6, 25) = "State Grid Write Interval" Then
                        GridWriteInterval = ControlLine

                    End If

                Loop
                STRControl.Close()

                ' Se determina la duración de la tormenta para el punto de observación a partir de la definición de gasto pico
                Dim TPico As Double = Duracion * 5
                Dim MesPico As String = ""
                Dim DiaPico As Integer = 0
                Dim HoraPico As String = ""

                ' Each limit is one below that of the window mapping because the +1 is applied
                ' inside the branch: TPico 27 ends on 28 February and TPico 28 on 1 March. A TPico
                ' of 334 or more matches no branch and leaves the month empty and the day 0.
                If TPico < 28 Then
                    MesPico = "February"
                    DiaPico = Int(TPico) + 1
                ElseIf TPico > 27.5 And TPico < 59 Then
                    MesPico = "March"
                    DiaPico = Int(TPico) + 1 - 28
                ElseIf TPico > 58.5 And TPico < 89 Then
                    MesPico = "April"
                    DiaPico = Int(TPico) + 1 - 59
                ElseIf TPico > 88.5 And TPico < 120 Then
                    MesPico = "May"
                    DiaPico = Int(TPico) + 1 - 89
                ElseIf TPico > 119.5 And TPico < 150 Then
                    MesPico = "June"
                    DiaPico = Int(TPico) + 1 - 120
                ElseIf TPico > 149.5 And TPico < 181 Then
                    MesPico = "July"
                    DiaPico = Int(TPico) + 1 - 150
                ElseIf TPico > 180.5 And TPico < 212 Then
                    MesPico = "August"
                    DiaPico = Int(TPico) + 1 - 181
                ElseIf TPico > 211.5 And TPico < 242 Then
                    MesPico = "September"
                    DiaPico = Int(TPico) + 1 - 212
                ElseIf TPico > 241.5 And TPico < 273 Then
                    MesPico = "October"
                    DiaPico = Int(TPico) + 1 - 242
                ElseIf TPico > 272.5 And TPico < 303 Then
                    MesPico = "November"
                    DiaPico = Int(TPico) + 1 - 273
                ElseIf TPico > 302.5 And TPico < 334 Then
                    MesPico = "December"
                    DiaPico = Int(TPico) + 1 - 303
                End If

                ' A whole TPico ends at 01:00, the same hour as the start, and a fractional one at
                ' 13:00.
                If Int(TPico) - TPico = 0 Then
                    HoraPico = "01:00"
                Else
                    HoraPico = "13:00"
                End If

                ' Se crea un archivo "control" modificado
                Dim STRWControl As StreamWriter = New StreamWriter(ControlPath)
                ' The control file is overwritten in place with its name, the captured lines, and
                ' a span fixed from 1 February 2014 01:00 to the end computed above, in the order
                ' written here.
                STRWControl.WriteLine("Control: " & Control)
                STRWControl.WriteLine(Description)
                STRWControl.WriteLine(LastModifDay)
                STRWControl.WriteLine(LastModifTime)
                STRWControl.WriteLine(VersControl)
                STRWControl.WriteLine("     Start Date: 1 February 2014")
                STRWControl.WriteLine("     Start Time: 01:00")
                STRWControl.WriteLine("     End Date: " & DiaPico & " " & MesPico & " 2014")
                STRWControl.WriteLine("     End Time: " & HoraPico)
                STRWControl.WriteLine(ControlInt)
                STRWControl.WriteLine(GridWriteInterval)
                STRWControl.WriteLine("End:")
                STRWControl.Close()

                ' Se captura el archivo de Gage
                If Pto1HMS_btn.Checked = True Then


                    Dim STRBasin As StreamReader = New StreamReader(BasinFile)
                    Dim SinkName As String = ""


                    Estado = False
                    ' The first line starting with Sink: names the outlet, and columns 7 to 34
                    ' become the location part of its flow pathname; if none is found, SinkName is
                    ' the last line of the file.
                    Do While STRBasin.EndOfStream = False And Estado = False
                        SinkName = STRBasin.ReadLine()
                        If Mid(SinkName, 1, 6) = "Sink: " Then Estado = True

                    Loop
                    STRBasin.Close()

                    Dim GageFile As String = Trim(Mid(SinkName, 7, 28))

                    ' Columns 21 to 24 of the Time Interval line hold the minutes after its
                    ' 20-character prefix and are compared as a number. Below 60 they stay
                    ' minutes, e.g. 15 gives 15MIN; otherwise they become hours, e.g. 60 gives
                    ' 1HOUR.
                    If Trim(Mid(ControlInt, 21, 4)) < 60 Then
                        Sink = "//" & GageFile & "/FLOW/01FEB2014/" & Trim(Mid(ControlInt, 21, 4)) & "MIN/RUN:" & Corrida & "/"
                    Else
                        Sink = "//" & GageFile & "/FLOW/01FEB2014/" & Trim(Mid(ControlInt, 21, 4)) / 60 & "HOUR/RUN:" & Corrida & "/"
                    End If

                ElseIf Pto2HMS_btn.Checked = True Then

                    Dim contador2higr As Integer = 1

                    For Each row As DataGridViewRow In DataGridView2oMasPtos.Rows
                        If Not (row.IsNewRow) Then

                            '----------------------------Redimensiona el arreglo de coordenadas y asigna por iteracion-------------------------------------------
                            ReDim Preserve GageCoord(1, contador2higr - 1)
                            ' Each non-new row adds one column: row 0 takes the identifier at the
                            ' same position in PtosCondFronteraUnsteady, and row 1 a flow pathname
                            ' built like the single-point one with cell 3 as location. That list
                            ' needs at least as many items as the grid has filled rows.
                            GageCoord(0, contador2higr - 1) = PtosCondFronteraUnsteady.Item(contador2higr - 1) ' Identificador de punto
                            If Trim(Mid(ControlInt, 21, 4)) < 60 Then
                                GageCoord(1, contador2higr - 1) = "//" & row.Cells(3).Value.ToString & "/FLOW/01FEB2014/" & Trim(Mid(ControlInt, 21, 4)) & "MIN/RUN:" & Corrida & "/"

                            Else
                                GageCoord(1, contador2higr - 1) = "//" & row.Cells(3).Value.ToString & "/FLOW/01FEB2014/" & Trim(Mid(ControlInt, 21, 4)) / 60 & "HOUR/RUN:" & Corrida & "/"

                            End If

                            contador2higr = contador2higr + 1
                        End If

                    Next

                End If

                ' Ahora se crea el archivo "Run " modificado con la nueva ruta alternativa en .dss
                Dim STRrun As StreamReader = New StreamReader(RunFile)
                Dim RunLine As String
                Dim RunArray As New ArrayList


                Do While STRrun.EndOfStream = False
                    RunLine = STRrun.ReadLine()
                    RunArray.Add(RunLine)

                Loop
                STRrun.Close()

                Dim STRWrun As New StreamWriter(RunFile)
                For i As Integer = 0 To RunArray.Count - 1
                    If Mid(RunArray.Item(i), 1, 33) = "Run: " & Corrida Then

                        ' The line three after the run's header becomes the DSS File entry and is
                        ' written when the loop reaches it, so the run block must have at least
                        ' three lines after its header in that layout; every other line is written
                        ' back as read.
                        RunArray.Item(i + 3) = "     DSS File: " & DSSFile
                    End If

                    STRWrun.WriteLine(RunArray.Item(i))

                Next

                STRWrun.Close()

                ' Se busca el archivo de precipitación original
                Dim Precipitacion As String = ""
                Dim PrecipFile As String = ""
                Dim PrecipPathname As String = ""
                Estado = False
                Dim STRingPrecip As StreamReader = New StreamReader(RunFile)
                Dim STRPrecipTfile As String = ""

                Do While STRingPrecip.EndOfStream = False And Estado = False
                    ' The run file is read again, now rewritten, to find the run's Precip: line,
                    ' whose columns 14 to 41 give the precipitation name.
                    If Mid(STRingPrecip.ReadLine, 1, 33) = "Run: " & Corrida Then
                        Do While Estado = False
                            STRPrecipTfile = STRingPrecip.ReadLine
                            If Mid(STRPrecipTfile, 6, 7) = "Precip:" Then
                                Precipitacion = Trim(Mid(STRPrecipTfile, 14, 28))
                                Estado = True
                            End If
                        Loop

                    End If
                Loop
                STRingPrecip.Close()

                Estado = False
                Dim STRPrecipFile As StreamReader = New StreamReader(ProjectPath)
                Do While STRPrecipFile.EndOfStream = False And Estado = False
                    ' Here the first 43 characters are trimmed before comparing, so a name of up
                    ' to 28 characters matches with or without trailing spaces; the next line's
                    ' columns 16 to 47 name the precipitation file.
                    If Trim(Mid(STRPrecipFile.ReadLine, 1, 43)) = "Precipitation: " & Precipitacion Then
                        PrecipFile = Trim(Mid(STRPrecipFile.ReadLine, 16, 32))
                        Estado = True
                    End If
                Loop
                STRPrecipFile.Close()

                Dim PrecipPath As String = WorkingPath & "\" & PrecipFile


                'Se busca la ruta al archivo de Grid


                Estado = False
                Dim STRGridFile As StreamReader = New StreamReader(PrecipPath)
                Do While STRGridFile.EndOfStream = False And Estado = False
                    ' Only a line exactly equal to this header counts; the line after it, columns
                    ' 24 to 51, gives the grid name searched for in the .grid file.
                    If STRGridFile.ReadLine = "Precip Method Parameters: Gridded Precipitation" Then
                        PrecipPathname = Trim(Mid(STRGridFile.ReadLine, 24, 28))
                        Estado = True
                    End If
                Loop
                STRGridFile.Close()

                ' Se crea el archivo de datos de precipitación de forma manual
                Dim STRGrid As StreamReader = New StreamReader(GridFile)
                Dim GridLine As String
                Dim GridArray As New ArrayList


                Do While STRGrid.EndOfStream = False
                    GridLine = STRGrid.ReadLine()
                    GridArray.Add(GridLine)

                Loop
                STRGrid.Close()

                Dim STRWGrid As New StreamWriter(GridFile)
                For i As Integer = 0 To GridArray.Count - 1

                    ' The entry whose header matches in its first 34 characters has its sixth and
                    ' seventh following lines replaced, pointing it to Escenario1.dss in the
                    ' project folder and to the first window's pathname; other lines are written
                    ' back as read.
                    If Mid(GridArray.Item(i), 1, 34) = "Grid: " & PrecipPathname Then
                        GridArray.Item(i + 6) = "     DSS File: " & WorkingPath & "\Escenario1.dss"
                        GridArray.Item(i + 7) = "     Pathname: " & PPrecip10
                    End If

                    STRWGrid.WriteLine(GridArray.Item(i))

                Next

                STRWGrid.Close()


                ' Se crea el archivo de "Script para computación"
                Dim FileFreeNumber As Integer = FreeFile()
                ' A script and a batch file are written into the project folder: the script opens
                ' the project by name and computes the run, and the batch file changes to HMSPath
                ' and starts the model with that script. Nothing in this method runs them.
                FileOpen(FileFreeNumber, WorkingPath & "\" & "Compute.script", OpenMode.Output)
                PrintLine(FileFreeNumber, "from hms.model.JythonHms import *")
                PrintLine(FileFreeNumber, "OpenProject(" & ControlChars.Quote & Name & ControlChars.Quote & "," & ControlChars.Quote & WorkingPath & ControlChars.Quote & ")")
                PrintLine(FileFreeNumber, "Compute(" & ControlChars.Quote & Corrida & ControlChars.Quote & ")")
                PrintLine(FileFreeNumber, "Exit(1)")
                FileClose(FileFreeNumber)

                Dim FileFreeNumber2 As Integer = FreeFile()
                FileOpen(FileFreeNumber2, WorkingPath & "\" & "Compute.bat", OpenMode.Output)
                PrintLine(FileFreeNumber2, "cd " & ControlChars.Quote & HMSPath & ControlChars.Quote)
                PrintLine(FileFreeNumber2, "hec-hms.cmd -s " & WorkingPath & "\Compute.script")
                FileClose(FileFreeNumber2)

                ' Se crea el archivo de forzamientos
                If Pto1HMS_btn.Checked = True Then
                    ' The forcing files get the end day, month and hour of the control window; the
                    ' single-point form takes one pathname and the multi-point form the whole
                    ' GageCoord table.
                    Hec.ArmaArchivosUnsteady(DSSFile, Sink, DiaPico, MesPico, HoraPico)


                ElseIf Pto2HMS_btn.Checked = True Then
                    Hec.ArmaArchivosUnsteady2oMASEntradas(DSSFile, GageCoord, DiaPico, MesPico, HoraPico)

                End If


                Dim miAMEDetallada As New AMENormal((TipoAmenaza.AMEG_NIVEL_INUNDACION_DETALLADO), md.NumInt, 2, TipoDistribucion.D_No_Varia, Enumeraciones.TipoVariable.VAR_RANDPER_ESC_NIVEL_INUND, md)
                ' The result AME is opened for writing at txtAMEResDet.Text, deleted above, and
                ' each EjecutarUnsteadyFlow call below receives it together with md.
                miAMEDetallada.OpenWrite(txtAMEResDet.Text)

                ' Only the chosen range runs, and each scenario uses its own number for the input
                ' AME, the Escenarios2 slot and the precipitation file names.
                For I As Integer = nudEscInicial.Value To nudEscFinal.Value

                    'Se corre la simulación hms del escenario y se calculan los gastos
                    CalculaGastosHMS(WorkingPath, GridFile, ame, PrecipPathname, I, PPrecip10, PPrecip20, PPrecip30, PPrecip40, PPrecip50, PPrecip60, PPrecip70, PPrecip80, PPrecip90, PPrecip100, GastosTr, nudEscFinal.Value)
                    AmeCalculado = False
                    NumericUpDown1.Enabled = False
                    ' ReadScenario(I) comes first so that the name and frequency read next belong
                    ' to scenario I; Gasto is set to 0 here.
                    ame.ReadScenario(I)
                    Escenarios2(I) = New WELTEZO.HECRAS.DatosEscenario
                    Escenarios2(I).Nombre = ame.ScenarioName(I)
                    Escenarios2(I).Frec = ame.Frequency(I)
                    Escenarios2(I).Gasto = 0

                    ' Each call's errors are added to TXTError, so the check after the loop sees
                    ' those of every scenario run.
                    TXTError.AddRange(Hec.EjecutarUnsteadyFlow(I, nudEscFinal.Value, miAMEDetallada, Escenarios2(I), md, txtAMEResDet.Text, NomFileLog))

                    'Terminada la corrida se eliminan los archivos de precipitación
                    IO.File.Delete(WorkingPath & "\" & "Escenario" & I & "_Duracion10_" & "Precipitacion" & txtPPrecip10Det.Text & ".asc")
                    ' File.Delete does not fail when a file is missing, so windows that produced
                    ' no file cause no error.
                    IO.File.Delete(WorkingPath & "\" & "Escenario" & I & "_Duracion20_" & "Precipitacion" & txtPPrecip20Det.Text & ".asc")
                    IO.File.Delete(WorkingPath & "\" & "Escenario" & I & "_Duracion30_" & "Precipitacion" & txtPPrecip30Det.Text & ".asc")
                    IO.File.Delete(WorkingPath & "\" & "Escenario" & I & "_Duracion40_" & "Precipitacion" & txtPPrecip40Det.Text & ".asc")
                    IO.File.Delete(WorkingPath & "\" & "Escenario" & I & "_Duracion50_" & "Precipitacion" & txtPPrecip50Det.Text & ".asc")
                    IO.File.Delete(WorkingPath & "\" & "Escenario" & I & "_Duracion60_" & "Precipitacion" & txtPPrecip60Det.Text & ".asc")
                    IO.File.Delete(WorkingPath & "\" & "Escenario" & I & "_Duracion70_" & "Precipitacion" & txtPPrecip70Det.Text & ".asc")
                    IO.File.Delete(WorkingPath & "\" & "Escenario" & I & "_Duracion80_" & "Precipitacion" & txtPPrecip80Det.Text & ".asc")
                    IO.File.Delete(WorkingPath & "\" & "Escenario" & I & "_Duracion90_" & "Precipitacion" & txtPPrecip90Det.Text & ".asc")
                    IO.File.Delete(WorkingPath & "\" & "Escenario" & I & "_Duracion100_" & "Precipitacion" & txtPPrecip100Det.Text & ".asc")
                Next

                ame.Close()
                miAMEDetallada.Close()

            End If

            'LLAMADO SECUENCIAL DE HEC-RAS

            If MetRacional_btn.Checked = True Then
                'En la siguiente linea se llena el arreglo de gastos para los periodos de retorno j
                Escenarios = CalculaGastosRacional(GastosTr, limiteSimulaciones)

                ' In the rational method GastosTr carries the errors of CalculaGastosRacional; any
                ' entry stops the run before profiles are written.
                If GastosTr.Count > 0 Then
                    Dim MessageBoxText As String = ""
                    For i = 1 To GastosTr.Count
                        MessageBoxText = MessageBoxText & GastosTr.Item(i - 1).ToString & vbNewLine
                    Next
                    MsgBox(MessageBoxText, MsgBoxStyle.Critical, My.Resources.processEndWithErrors)

                    DevuelveControles()
                    Exit Sub
                End If

                'ACTUALIZA ABSTRACT CON DATOS DEL AMENAZA
                md.Abstract = md.Abstract & ParametrosHidro
            End If

            ' The hydrometric method has no separate error list here; its scenarios go straight to
            ' the profile step.
            If MetHidrometrico_btn.Checked = True Then
                'En la siguiente linea se llena el arreglo de gastos para los periodos de retorno j
                Escenarios = CalculaGastosHidrometrico(limiteSimulaciones)
            End If
            'LLENADO DE DATOS PARA AMESTNasional, si no HMS

            If MetHMS_btn.Checked = False Then
                ' Outside HMS the progress bar runs on a 0 to 100 scale.
                ProgressBar2.Minimum = 0
                ProgressBar2.Maximum = 100
                ProgressBar2.Value = 0


                Hec.ArmaArchivoPerfiles(Escenarios)


                AmeCalculado = False
                NumericUpDown1.Enabled = False

                ' Profiles for all scenarios are written first, then the steady solve runs; its
                ' returned list replaces TXTError rather than adding to it.
                TXTError = Hec.EjecutarSteadyFlow(md, txtAMEResDet.Text, NomFileLog)

            End If


            ' nombreAMEFinal holds the working name now and changes to NomFinal only if the file
            ' is renamed below.
            nombreAMEFinal = txtAMEResDet.Text

            ' An empty error list counts as success: the level viewer is enabled and set to
            ' scenario 1.
            If TXTError.Count <= 0 Then
                If RunCom = True Then
                    PescaEventoHec(0, My.Resources.processOK)
                Else

                    MessageBox.Show(My.Resources.processOK, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                AmeCalculado = True
                Label30.Enabled = True
                NumericUpDown1.Enabled = True
                ParamAmenaza_gbx.Enabled = True
                NumericUpDown1.Minimum = 1

                ' The viewer's upper bound comes from MetodoDet rather than the method buttons:
                ' the input AME's scenario count for HMS, otherwise the upper index of Escenarios,
                ' e.g. 10 for slots 0 to 10.
                If MetodoDet = "HMS" Then
                    Dim ame As New AMENormal
                    ame.OpenRead(txtAMEHMSDet.Text)
                    NumericUpDown1.Maximum = ame.NumScenarios
                    ame.Close()
                Else
                    NumericUpDown1.Maximum = UBound(Escenarios)
                End If


                NumericUpDown1.Value = 1

                ' Called directly with a text sender once NumericUpDown1 is at 1, so the first
                ' scenario is drawn.
                DibujarDetallada("Desde calcula detallada", New System.EventArgs)
            Else
                Dim ArchivoErrores As String = IO.Path.GetDirectoryName(txtAMEResDet.Text) & "\Errores.err"
                If RunCom = True Then
                    PescaEventoHec(0, My.Resources.processEndWithErrors & vbNewLine & My.Resources.seeFile & ArchivoErrores)
                Else
                    MessageBox.Show(My.Resources.processEndWithErrors & vbNewLine & My.Resources.seeFile & ArchivoErrores, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                Dim ErrorArchivo As Integer = FreeFile()
                ' Errors are written one per line to Errores.err in the result's folder,
                ' overwriting any older file; Nothing entries are skipped.
                FileOpen(ErrorArchivo, ArchivoErrores, OpenMode.Output, OpenAccess.Write)

                For i = 1 To TXTError.Count
                    If Not IsNothing(TXTError.Item(i - 1)) Then
                        PrintLine(ErrorArchivo, TXTError.Item(i - 1).ToString)
                    End If
                Next
                FileClose(ErrorArchivo)
            End If

            ' The controls are given back whether the run succeeded or failed.
            ToolStrip1.Enabled = True
            MenuStrip1.Enabled = True
            btnCalcularDet.Enabled = True
            btnCancelarDet.Enabled = False
            cmdDibujarPend.Enabled = True
            ProgressBar1.Visible = False
            ProgressBar2.Visible = False

            ' CerrarHECRAS is called on success, failure and cancellation alike.
            Hec.CerrarHECRAS()

            If My.Computer.FileSystem.FileExists(txtAMEResDet.Text) Then
                If txtAMEResDet.Text <> NomFinal Then
                    If My.Computer.FileSystem.FileExists(NomFinal) Then
                        My.Computer.FileSystem.DeleteFile(NomFinal)
                    End If
                    ' Only NomFinal's file name is passed, so the result stays in the folder of
                    ' txtAMEResDet.Text; the file NomFinal names is deleted first because
                    ' RenameFile fails when the target exists.
                    My.Computer.FileSystem.RenameFile(txtAMEResDet.Text, IO.Path.GetFileName(NomFinal))
                    nombreAMEFinal = NomFinal

                End If
                ' These messages go to PescaEventoHec with 100 in interactive mode too, after any
                ' dialog already shown.
                PescaEventoHec(100, "PROCESO DE CALCULO FINALIZADO SATISFACTORIAMENTE")
                PescaEventoHec(100, "ARCHIVO RESULTADO: " & NomFinal)
            Else
                PescaEventoHec(100, "ERROR ARCHIVO DE SALIDA NO FUE GENERADO")
            End If

            Catch ex As Exception When Not btnCancelarDet.Enabled
                ' CancelarDetallada disables Cancel and throws; the run ends here.
                If RunCom Then
                    PescaEventoHec(0, My.Resources.processCanceled)
                Else
                    MsgBox(My.Resources.processCanceled, MsgBoxStyle.Critical, "")
                End If
                ' The cancellation path skips the error file and the rename and restores the same
                ' controls as the normal end.
                ToolStrip1.Enabled = True
                MenuStrip1.Enabled = True
                btnCalcularDet.Enabled = True
                cmdDibujarPend.Enabled = True
                ProgressBar1.Visible = False
                ProgressBar2.Visible = False
                Hec.CerrarHECRAS()
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Gives the toolbar, menu and buttons back and hides the progress, for a run that ends
    ''' early.
    ''' </summary>
    Private Sub DevuelveControles()
        ' Called before each Exit Sub taken after CalcularDetallada has locked the form, since
        ' those exits skip the restore at the end of that method.
        ToolStrip1.Enabled = True
        MenuStrip1.Enabled = True
        lblAvances.Visible = False
        ProgressBar1.Visible = False
        ProgressBar2.Visible = False
        btnCalcularDet.Enabled = True
        btnCancelarDet.Enabled = False
        cmdDibujarPend.Enabled = True
    End Sub

#End Region

End Class
