<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the main window in the test process: it builds Form1 and shows it, so that its Load
''' runs as at start-up, and answers the modal windows (file dialogs, message boxes, input boxes)
''' that a job opens.
''' </summary>
Module Ventanas

    Private ReadOnly Relojes As New List(Of Timer)

    ''' <summary>
    ''' Builds and shows the main window, with the pointer moved to the screen's far corner first:
    ''' Mono's tooltips, shown when the pointer enters a box, can hang when tests change threads.
    ''' </summary>
    Function AbreVentana() As Form1
        Cursor.Position = New Drawing.Point(Screen.PrimaryScreen.Bounds.Right - 1, Screen.PrimaryScreen.Bounds.Bottom - 1)
        Dim Ventana As New Form1
        Ventana.Show()
        Application.DoEvents()
        Return Ventana
    End Function

    ''' <summary>
    ''' Stops answering windows, then hides and frees the main window without closing it, since
    ''' closing Form1 ends the program.
    ''' </summary>
    Sub Libera(ByVal Ventana As Form)
        For Each Reloj As Timer In Relojes
            Reloj.Dispose()
        Next
        Relojes.Clear()
        Ventana.Hide()
        Ventana.Dispose()
    End Sub

    ''' <summary>
    ''' Hands each modal window that opens from now on, in turn, to the next of Respuestas, which
    ''' closes it. The queue returned holds the answers not used yet.
    ''' </summary>
    Function Responde(ParamArray Respuestas() As Action(Of Form)) As Queue(Of Action(Of Form))
        Dim Pendientes As New Queue(Of Action(Of Form))(Respuestas)
        Dim Vistas As New List(Of Form)
        Dim Reloj As New Timer With {.Interval = 200}
        AddHandler Reloj.Tick, Sub()
                                   For Each Abierta As Form In Application.OpenForms
                                       If Pendientes.Count > 0 AndAlso Abierta.Modal AndAlso Abierta.Visible AndAlso Not Vistas.Contains(Abierta) Then
                                           Vistas.Add(Abierta)
                                           Pendientes.Dequeue()(Abierta)
                                           Exit For
                                       End If
                                   Next
                               End Sub
        Relojes.Add(Reloj)
        Reloj.Start()
        Return Pendientes
    End Function

    ''' <summary>Answer that writes Archivo as the file name of a file dialog and accepts it.</summary>
    Function EligeArchivo(ByVal Archivo As String) As Action(Of Form)
        Return Sub(Dialogo)
                   For Each Nombre As ComboBox In Todos(Dialogo).OfType(Of ComboBox)()
                       If Nombre.DropDownStyle = ComboBoxStyle.DropDown Then Nombre.Text = Archivo
                   Next
                   CType(Dialogo.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    ''' <summary>Answer that accepts a dialog as it stands (its OK button).</summary>
    Public ReadOnly Acepta As Action(Of Form) = Sub(Dialogo) CType(Dialogo.AcceptButton, Button).PerformClick()

    ''' <summary>
    ''' Answer that adds the window's texts (its title, its controls' texts, and the message of a
    ''' message box) to Textos, then closes it with Resultado.
    ''' </summary>
    Function Lee(ByVal Textos As List(Of String), Optional ByVal Resultado As DialogResult = DialogResult.OK) As Action(Of Form)
        Return Sub(Dialogo)
                   Textos.Add(Dialogo.Text)
                   Textos.AddRange(Todos(Dialogo).Select(Function(c) c.Text))
                   Dim Mensaje As Reflection.FieldInfo = Dialogo.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                   If Mensaje IsNot Nothing Then Textos.Add(CStr(Mensaje.GetValue(Dialogo)))
                   Dialogo.DialogResult = Resultado
               End Sub
    End Function

    Function Todos(ByVal Raiz As Control) As List(Of Control)
        Dim Lista As New List(Of Control)
        For Each c As Control In Raiz.Controls
            Lista.Add(c)
            Lista.AddRange(Todos(c))
        Next
        Return Lista
    End Function

    ''' <summary>Double-clicks a control, as the user does on the file boxes.</summary>
    Sub DobleClic(ByVal c As Control)
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Sends Teclas to the first window whose title matches Titulo, in another program, until
    ''' Listo holds, up to five times: the window found first can be replaced by the program's
    ''' final one while the keys are sent. True when Listo holds.
    ''' </summary>
    Function Teclea(ByVal Titulo As String, ByVal Teclas As String, ByVal Listo As Func(Of Boolean)) As Boolean
        For Intento As Integer = 1 To 5
            Process.Start("xdotool", "search --sync --name """ & Titulo & """ windowfocus --sync sleep 1 key " & Teclas).WaitForExit(30000)
            Dim Limite As DateTime = Now.AddSeconds(6)
            While Not Listo() AndAlso Now < Limite
                Threading.Thread.Sleep(200)
            End While
            If Listo() Then Return True
        Next
        Return False
    End Function

    ''' <summary>The CtrlHecRas of the main window.</summary>
    Function HecDe(ByVal Ventana As Form1) As CtrlHecRas
        Return CType(GetType(Form1).GetProperty("Hec", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Ventana), CtrlHecRas)
    End Function

    Function Temporal(ByVal Extension As String) As String
        Return Path.Combine(Path.GetTempPath(), "prueba_" & Guid.NewGuid().ToString("N") & Extension)
    End Function

    ''' <summary>A rating curve (.qtr): discharges 100 to 800 m³/s with return periods 2 to 100 years.</summary>
    Function CurvaDeGastos() As String
        Dim Archivo As String = Temporal(".qtr")
        File.WriteAllText(Archivo, "4" & vbCrLf & "100, 2" & vbCrLf & "200, 5" & vbCrLf & "400, 25" & vbCrLf & "800, 100" & vbCrLf)
        Return Archivo
    End Function

End Module
