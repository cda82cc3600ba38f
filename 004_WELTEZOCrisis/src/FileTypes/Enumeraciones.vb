Namespace WELTEZO.FileTypes.Enumeraciones

    ''' <summary>What the values of a grid or of a hazard file stand for.</summary>
    Public Enum TipoVariable
        Z_var
        Topografía
        GridNormal
        GridInundacion
        ProfundidadOleaje
        VAR_RANDPER_ESC_NIVEL_INUND
        [Double]
    End Enum

End Namespace

Namespace WELTEZO.FileTypes

    ''' <summary>
    ''' How a grid value is taken at a point: the node of the cell that holds the point (porCelda),
    ''' bilinear between the four nodes around it (Lineal), or biquadratic over the nine nearest
    ''' nodes (BICUADRATIC).
    ''' </summary>
    Public Enum TipoInterpolacion
        Lineal
        BICUADRATIC
        porCelda
    End Enum

    ''' <summary>Grid file formats that WriteToFile writes: Surfer ASCII (DSAA).</summary>
    Public Enum VersionesGRNSoportadas
        grnSgRegular
    End Enum

End Namespace
