Namespace WELTEZO.HazardGrid

    ''' <summary>Kind of hazard a hazard file holds.</summary>
    Public Enum TipoAmenaza
        Lluvia_Acumulada_24hrs
        Lluvia_Acumulada_6hrs
        Inundación
        GridHMS
        AME
        AMEG_NIVEL_INUNDACION_DETALLADO
        Caudal
        CaudalS2D
        Hidrogeologica
    End Enum

    ''' <summary>What every hazard file tells about itself.</summary>
    Public MustInherit Class AMEGeneral

        Protected mvarTipo As TipoAmenaza

        Public ReadOnly Property HazardType() As TipoAmenaza
            Get
                Return mvarTipo
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Hazard file (.ame) with any number of scenarios, each with NumInt × NumParam grids. The file
    ''' is plain text (UTF-8, numbers with a dot), described in the README:
    ''' <code>
    ''' AME
    ''' HazardType=Hidrogeologica
    ''' Intensities=2
    ''' Parameters=2
    ''' Distribution=Unvovariada
    ''' Variable=Z_var
    ''' (metadata: Title=..., Abstract Lines=n and its n lines, ..., NumInt=2, Intensity=1|Flood depth|m, ...)
    ''' Scenario=name
    ''' Frequency=0.01
    ''' Grid=1,1
    ''' (a Surfer DSAA grid)
    ''' Grid=1,2
    ''' ...
    ''' </code>
    ''' A file being written is complete after Close. OpenRead reads the whole file; ReadScenario
    ''' then loads one scenario's grids.
    ''' </summary>
    Public Class AMENormal
        Inherits AMEGeneral

        Private mvarNumInt As Integer
        Private mvarNumParam As Integer
        Private mvarDistribucion As TipoDistribucion
        Private mvarVariable As TipoVariable
        Private mvarMetadatos As New WELTEZO.MetadatosCAPRA.MetaDatosCAPRA

        Private mvarEscritor As StreamWriter
        Private mvarLineas() As String = New String() {}
        Private ReadOnly mvarInicios As New List(Of Integer)
        Private mvarActual As EscenarioNormal
        Private mvarIndiceActual As Integer

        ''' <summary>An instance for OpenRead.</summary>
        Public Sub New()
        End Sub

        ''' <summary>An instance that OpenWrite writes with this header and metadata.</summary>
        Public Sub New(ByVal Tipo As TipoAmenaza, ByVal NumIntensidades As Integer, ByVal NumParametros As Integer, ByVal Distribucion As TipoDistribucion, ByVal Variable As TipoVariable, ByVal Metadatos As WELTEZO.MetadatosCAPRA.MetaDatosCAPRA)
            mvarTipo = Tipo
            mvarNumInt = NumIntensidades
            mvarNumParam = NumParametros
            mvarDistribucion = Distribucion
            mvarVariable = Variable
            mvarMetadatos = Metadatos
        End Sub

        ''' <summary>The metadata written with, or read from, the file.</summary>
        Public ReadOnly Property Metadatos() As WELTEZO.MetadatosCAPRA.MetaDatosCAPRA
            Get
                Return mvarMetadatos
            End Get
        End Property

        ''' <summary>Creates the file and writes its header; AddScenario then appends scenarios.</summary>
        Public Sub OpenWrite(ByVal Archivo As String)
            Close()
            mvarEscritor = New StreamWriter(Archivo)
            mvarEscritor.WriteLine("AME")
            mvarEscritor.WriteLine("HazardType=" & mvarTipo.ToString())
            mvarEscritor.WriteLine("Intensities=" & mvarNumInt)
            mvarEscritor.WriteLine("Parameters=" & mvarNumParam)
            mvarEscritor.WriteLine("Distribution=" & mvarDistribucion.ToString())
            mvarEscritor.WriteLine("Variable=" & mvarVariable.ToString())
            mvarMetadatos.Escribe(mvarEscritor)
        End Sub

        Public Sub AddScenario(ByVal Escenario As EscenarioNormal)
            mvarEscritor.WriteLine("Scenario=" & Escenario.Nombre)
            mvarEscritor.WriteLine("Frequency=" & Escenario.Frecuencia.ToString("R", CultureInfo.InvariantCulture))
            For k As Integer = 1 To UBound(Escenario.mvarGrids, 1)
                For p As Integer = 1 To UBound(Escenario.mvarGrids, 2)
                    mvarEscritor.WriteLine("Grid=" & k & "," & p)
                    Escenario.mvarGrids(k, p).EscribeDSAA(mvarEscritor)
                Next
            Next
        End Sub

        ''' <summary>Finishes a file being written and forgets a file read; safe to call at any time.</summary>
        Public Sub Close()
            If mvarEscritor IsNot Nothing Then mvarEscritor.Close()
            mvarEscritor = Nothing
            mvarLineas = New String() {}
            mvarInicios.Clear()
            mvarActual = Nothing
            mvarIndiceActual = 0
        End Sub

        ''' <summary>
        ''' Reads a hazard file; False, with nothing read, when it is missing or not a hazard file.
        ''' </summary>
        Public Function OpenRead(ByVal Archivo As String) As Boolean
            Close()
            Try
                Dim Lineas() As String = File.ReadAllLines(Archivo)
                If Lineas.Length = 0 OrElse Lineas(0) <> "AME" Then Return False
                Dim Pos As Integer = 1
                mvarTipo = CType([Enum].Parse(GetType(TipoAmenaza), Campo(Lineas, Pos, "HazardType")), TipoAmenaza)
                mvarNumInt = Integer.Parse(Campo(Lineas, Pos, "Intensities"), CultureInfo.InvariantCulture)
                mvarNumParam = Integer.Parse(Campo(Lineas, Pos, "Parameters"), CultureInfo.InvariantCulture)
                mvarDistribucion = CType([Enum].Parse(GetType(TipoDistribucion), Campo(Lineas, Pos, "Distribution")), TipoDistribucion)
                mvarVariable = CType([Enum].Parse(GetType(TipoVariable), Campo(Lineas, Pos, "Variable")), TipoVariable)
                mvarMetadatos = New WELTEZO.MetadatosCAPRA.MetaDatosCAPRA
                mvarMetadatos.Lee(Lineas, Pos)
                For k As Integer = Pos To Lineas.Length - 1
                    If Lineas(k).StartsWith("Scenario=") Then mvarInicios.Add(k)
                Next
                mvarLineas = Lineas
                Return True
            Catch ex As Exception
                mvarInicios.Clear()
                Return False
            End Try
        End Function

        ''' <summary>Value of the line Lineas(Pos), which must read "Clave=value"; Pos moves on.</summary>
        Private Shared Function Campo(ByVal Lineas() As String, ByRef Pos As Integer, ByVal Clave As String) As String
            If Not Lineas(Pos).StartsWith(Clave & "=") Then Throw New FormatException("Line " & (Pos + 1) & ": " & Clave & "= expected.")
            Pos += 1
            Return Lineas(Pos - 1).Substring(Clave.Length + 1)
        End Function

        Public ReadOnly Property NumScenarios() As Integer
            Get
                Return mvarInicios.Count
            End Get
        End Property

        Public ReadOnly Property ScenarioName(ByVal i As Integer) As String
            Get
                Return Lectura(i, "Scenario", 0)
            End Get
        End Property

        Public ReadOnly Property Frequency(ByVal i As Integer) As Double
            Get
                Return Double.Parse(Lectura(i, "Frequency", 1), CultureInfo.InvariantCulture)
            End Get
        End Property

        Private Function Lectura(ByVal i As Integer, ByVal Clave As String, ByVal Desplazamiento As Integer) As String
            Return Campo(mvarLineas, mvarInicios(i - 1) + Desplazamiento, Clave)
        End Function

        ''' <summary>Reads the grids of scenario i (1-based), written from line Inicio on.</summary>
        Private Function LeeEscenario(ByVal i As Integer) As EscenarioNormal
            Dim Escenario As New EscenarioNormal(mvarNumInt, mvarNumParam, Frequency(i), ScenarioName(i))
            Dim Pos As Integer = mvarInicios(i - 1) + 2
            Do While Pos < mvarLineas.Length AndAlso mvarLineas(Pos).StartsWith("Grid=")
                Dim Indices() As String = mvarLineas(Pos).Substring(5).Split(","c)
                Dim Malla As New ModGRN
                Pos += 1
                Dim Err As String = Malla.LeeDSAA(mvarLineas, Pos, False)
                If Err <> "" Then Throw New FormatException(Err)
                Escenario.mvarGrids(CInt(Indices(0)), CInt(Indices(1))) = Malla
            Loop
            Return Escenario
        End Function

        ''' <summary>Makes scenario i (1-based) the current one.</summary>
        Public Sub ReadScenario(ByVal i As Integer)
            mvarActual = LeeEscenario(i)
            mvarIndiceActual = i
        End Sub

        Public ReadOnly Property currentScenarioName() As String
            Get
                Return mvarActual.Nombre
            End Get
        End Property

        Public ReadOnly Property currentScenarioFrequency() As Double
            Get
                Return mvarActual.Frecuencia
            End Get
        End Property

        ''' <summary>Header of grid (intensity, parameter) of the current scenario.</summary>
        Public Function CurrentScenarioGridHeader(Optional ByVal Intensidad As Integer = 1, Optional ByVal Parametro As Integer = 1) As GridHeader
            Return mvarActual.mvarGrids(Intensidad, Parametro).MyGridHeader
        End Function

        ''' <summary>Header of the first grid of scenario i, read without its values.</summary>
        Public Function GetOnlyScenarioGridHeader(ByVal i As Integer) As GridHeader
            Dim Malla As New ModGRN
            Dim Err As String = Malla.LeeDSAA(mvarLineas, mvarInicios(i - 1) + 3, True)
            If Err <> "" Then Throw New FormatException(Err)
            Return Malla.MyGridHeader
        End Function

        ''' <summary>
        ''' Value of grid (intensity, parameter) of scenario Escenario at p, interpolated; the
        ''' scenario becomes the current one.
        ''' </summary>
        Public Function GetIntensidad(ByVal Escenario As Integer, ByVal Intensidad As Integer, ByVal Parametro As Integer, ByVal p As PointType, Optional ByVal Interpolacion As TipoInterpolacion = TipoInterpolacion.Lineal) As Double
            If Escenario <> mvarIndiceActual Then ReadScenario(Escenario)
            Return mvarActual.mvarGrids(Intensidad, Parametro).GetZValue(p, Interpolacion)
        End Function

        ''' <summary>
        ''' A separate copy of grid (intensity, parameter) of scenario Escenario; the scenario
        ''' becomes the current one.
        ''' </summary>
        Public Function GetIntensityGRN(ByVal Escenario As Integer, ByVal Intensidad As Integer, ByVal Parametro As Integer) As ModGRN
            If Escenario <> mvarIndiceActual Then ReadScenario(Escenario)
            Return mvarActual.mvarGrids(Intensidad, Parametro).Copia()
        End Function

    End Class

End Namespace
