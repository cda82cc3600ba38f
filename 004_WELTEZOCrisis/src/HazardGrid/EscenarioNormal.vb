Namespace WELTEZO.HazardGrid

    ''' <summary>
    ''' One scenario of a hazard file: a name, an annual frequency and one grid per intensity and
    ''' parameter, mvarGrids(intensity, parameter), both 1-based; parameter 1 is the mean and 2 the
    ''' dispersion.
    ''' </summary>
    Public Class EscenarioNormal

        Public mvarGrids(,) As ModGRN
        Friend ReadOnly Nombre As String
        Friend ReadOnly Frecuencia As Double

        ''' <summary>A scenario whose grids the caller puts in mvarGrids.</summary>
        Public Sub New(ByVal NumIntensidades As Integer, ByVal NumParametros As Integer, ByVal Frecuencia As Double, ByVal Nombre As String)
            ReDim mvarGrids(NumIntensidades, NumParametros)
            Me.Frecuencia = Frecuencia
            Me.Nombre = Nombre
        End Sub

        ''' <summary>A scenario with every grid made, all cells 0, over the given header.</summary>
        Public Sub New(ByVal NumIntensidades As Integer, ByVal NumParametros As Integer, ByVal Frecuencia As Double, ByVal Nombre As String, ByVal Cabecera As GridHeader, ByVal Tipo As TipoVariable)
            Me.New(NumIntensidades, NumParametros, Frecuencia, Nombre)
            For k As Integer = 1 To NumIntensidades
                For p As Integer = 1 To NumParametros
                    mvarGrids(k, p) = New ModGRN(Tipo, Cabecera)
                Next
            Next
        End Sub

    End Class

End Namespace
