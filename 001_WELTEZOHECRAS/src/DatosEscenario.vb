''' <summary>
''' One scenario handed to HEC-RAS: its profile name, its annual frequency and its discharge in
''' m³/s. Arrays of scenarios are used from index 1.
''' </summary>
Public Class DatosEscenario
    Public Nombre As String
    Public Frec As Double
    Public Gasto As Double
End Class
