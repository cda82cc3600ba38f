Namespace WELTEZO.RandomFunctions

    ''' <summary>Probability distribution of a hazard file or of a random variable.</summary>
    Public Enum TipoDistribucion
        LogNormal
        Unvovariada
        D_No_Varia
        NodeterminisTsunami_mida
    End Enum

    ''' <summary>A random variable described by its distribution.</summary>
    Public Class VariableAleatoria
        Public Tipo As TipoDistribucion
    End Class

End Namespace
