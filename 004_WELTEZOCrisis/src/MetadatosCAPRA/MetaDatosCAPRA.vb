Namespace WELTEZO.MetadatosCAPRA

    ''' <summary>One intensity of a hazard file: what it measures, its units and its 1-based id.</summary>
    Public Structure Intensidad
        Public Descripcion As String
        Public Unidades As String
        Public id As Integer
    End Structure

    ''' <summary>
    ''' Metadata stored with a hazard (.ame) file: titles, contact data, geographic bounds in
    ''' degrees and the intensities, one per entry of mvarIntensidades (0-based).
    ''' </summary>
    Public Class MetaDatosCAPRA

        Public Property Title As String = ""
        Public Property Abstract As String = ""
        Public Property IndividualName As String = ""
        Public Property Organization As String = ""
        Public Property Phone As String = ""
        Public Property Address As String = ""
        Public Property City As String = ""
        Public Property Country As String = ""
        Public Property Email As String = ""
        Public Property KeyWord As String = ""
        Public Property AccessConstrains As String = ""
        Public Property UseConstrains As String = ""
        Public Property Language As String = ""
        Public Property CharacterSet As String = ""
        Public Property Url As String = ""
        Public Property NorthBound As Double
        Public Property SouthBound As Double
        Public Property WestBound As Double
        Public Property EastBound As Double

        Public NumInt As Integer
        Public mvarIntensidades() As Intensidad = New Intensidad() {}

        ''' <summary>
        ''' Shows the metadata in a window where the user can edit it; with Modal the call returns
        ''' when the window is closed.
        ''' </summary>
        Public Sub Display(ByVal Modal As Boolean)
            Dim Ventana As New Form With {.Text = "Metadata", .Size = New Size(520, 560), .StartPosition = FormStartPosition.CenterScreen}
            Dim Aceptar As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            Ventana.Controls.Add(New PropertyGrid With {.Dock = DockStyle.Fill, .SelectedObject = Me})
            Ventana.Controls.Add(Aceptar)
            Ventana.AcceptButton = Aceptar
            If Modal Then Ventana.ShowDialog() Else Ventana.Show()
        End Sub

        ''' <summary>
        ''' Writes one "Name=value" line per property; a text of several lines is written as
        ''' "Name Lines=n" followed by its n lines. Then "NumInt=n" and one
        ''' "Intensity=id|description|units" line per intensity.
        ''' </summary>
        Friend Sub Escribe(ByVal Escritor As TextWriter)
            For Each Propiedad As Reflection.PropertyInfo In GetType(MetaDatosCAPRA).GetProperties()
                Dim Valor As Object = Propiedad.GetValue(Me)
                If TypeOf Valor Is Double Then
                    Escritor.WriteLine(Propiedad.Name & "=" & CDbl(Valor).ToString("R", CultureInfo.InvariantCulture))
                Else
                    Dim Lineas() As String = Split(Replace(CStr(Valor), vbCrLf, vbLf), vbLf)
                    If Lineas.Length = 1 Then
                        Escritor.WriteLine(Propiedad.Name & "=" & Lineas(0))
                    Else
                        Escritor.WriteLine(Propiedad.Name & " Lines=" & Lineas.Length)
                        For Each Linea As String In Lineas
                            Escritor.WriteLine(Linea)
                        Next
                    End If
                End If
            Next
            Escritor.WriteLine("NumInt=" & NumInt)
            For Each Int As Intensidad In mvarIntensidades
                Escritor.WriteLine("Intensity=" & Int.id & "|" & Int.Descripcion & "|" & Int.Unidades)
            Next
        End Sub

        ''' <summary>
        ''' Reads what Escribe wrote, from Lineas(Pos) up to the first line that is not metadata,
        ''' and leaves Pos on that line.
        ''' </summary>
        Friend Sub Lee(ByVal Lineas() As String, ByRef Pos As Integer)
            Dim Intensidades As New List(Of Intensidad)
            Do While Pos < Lineas.Length AndAlso Lineas(Pos).Contains("=")
                Dim Clave As String = Lineas(Pos).Substring(0, Lineas(Pos).IndexOf("="c))
                Dim Valor As String = Lineas(Pos).Substring(Clave.Length + 1)
                Dim Propiedad As Reflection.PropertyInfo = GetType(MetaDatosCAPRA).GetProperty(Clave.Replace(" Lines", ""))
                If Clave = "NumInt" Then
                    NumInt = Integer.Parse(Valor, CultureInfo.InvariantCulture)
                ElseIf Clave = "Intensity" Then
                    Dim Partes() As String = Valor.Split("|"c)
                    Intensidades.Add(New Intensidad With {.id = Integer.Parse(Partes(0), CultureInfo.InvariantCulture), .Descripcion = Partes(1), .Unidades = Partes(2)})
                ElseIf Propiedad Is Nothing Then
                    Exit Do
                ElseIf Clave.EndsWith(" Lines") Then
                    Dim n As Integer = Integer.Parse(Valor, CultureInfo.InvariantCulture)
                    Propiedad.SetValue(Me, String.Join(vbCrLf, Lineas, Pos + 1, n))
                    Pos += n
                ElseIf Propiedad.PropertyType Is GetType(Double) Then
                    Propiedad.SetValue(Me, Double.Parse(Valor, CultureInfo.InvariantCulture))
                Else
                    Propiedad.SetValue(Me, Valor)
                End If
                Pos += 1
            Loop
            mvarIntensidades = Intensidades.ToArray()
        End Sub

    End Class

End Namespace
