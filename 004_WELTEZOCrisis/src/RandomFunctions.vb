Namespace WELTEZO.RandomFunctions

    ''' <summary>Probability distribution of a hazard file or of a random variable.</summary>
    Public Enum TipoDistribucion
        LogNormal
        Unvovariada
        D_No_Varia
        NodeterminisTsunami_mida
    End Enum

End Namespace
