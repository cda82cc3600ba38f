Namespace Crisis.Graph2

    ''' <summary>A palette of colour steps from the lowest value to the highest.</summary>
    Public Class ColorStructure

        Private ReadOnly mvarColores() As Color

        Private Sub New(ByVal Pasos As Integer, ByVal Anclas() As Color)
            ReDim mvarColores(Math.Max(2, Pasos) - 1)
            For k As Integer = 0 To mvarColores.Length - 1
                Dim t As Double = k / (mvarColores.Length - 1) * (Anclas.Length - 1)
                Dim a As Integer = Math.Min(Anclas.Length - 2, CInt(Math.Floor(t)))
                Dim f As Double = t - a
                mvarColores(k) = Color.FromArgb(CInt(Anclas(a).R + f * (CInt(Anclas(a + 1).R) - Anclas(a).R)), CInt(Anclas(a).G + f * (CInt(Anclas(a + 1).G) - Anclas(a).G)), CInt(Anclas(a).B + f * (CInt(Anclas(a + 1).B) - Anclas(a).B)))
            Next
        End Sub

        ''' <summary>n steps from blue through cyan, green and yellow to red.</summary>
        Public Shared Function DefaultStructure(ByVal n As Integer) As ColorStructure
            Return New ColorStructure(n, {Color.Blue, Color.Cyan, Color.Lime, Color.Yellow, Color.Red})
        End Function

        ''' <summary>n steps of terrain colours from green through yellow and brown to white.</summary>
        Public Shared Function CapraTopoStructure(ByVal n As Integer) As ColorStructure
            Return New ColorStructure(n, {Color.DarkGreen, Color.YellowGreen, Color.Khaki, Color.SaddleBrown, Color.White})
        End Function

        ''' <summary>The step for v on a scale from Minimo to Maximo.</summary>
        Friend Function ColorDe(ByVal v As Double, ByVal Minimo As Double, ByVal Maximo As Double) As Color
            Dim t As Double = If(Maximo > Minimo, (v - Minimo) / (Maximo - Minimo), 1)
            Return mvarColores(CInt(Math.Max(0, Math.Min(1, t)) * (mvarColores.Length - 1)))
        End Function

    End Class

End Namespace
