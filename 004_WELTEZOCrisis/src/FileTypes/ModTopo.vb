Namespace WELTEZO.FileTypes

    ''' <summary>
    ''' Topography made of one or more meshes (grids). The topography file (.dat) lists one mesh
    ''' grid file (.grd) per line, by absolute path or relative to the folder of the .dat; blank
    ''' lines are skipped.
    ''' </summary>
    Public Class ModTopo

        Private ReadOnly mvarMallas As New List(Of ModGRN)

        ''' <summary>
        ''' Reads the topography file and every mesh it lists. Returns the problems found, one
        ''' text each; an empty list means the topography is ready.
        ''' </summary>
        Public Function IniciaTopo(ByVal Archivo As String) As ArrayList
            Dim Errores As New ArrayList
            mvarMallas.Clear()
            Try
                For Each Linea As String In File.ReadAllLines(Archivo)
                    If Linea.Trim() = "" Then Continue For
                    Dim Ruta As String = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(Archivo)), Linea.Trim())
                    Dim Malla As New ModGRN
                    Dim Err As String = Malla.ReadGRNFromFile(Ruta)
                    If Err = "" Then mvarMallas.Add(Malla) Else Errores.Add(Ruta & ": " & Err)
                Next
            Catch ex As Exception
                Errores.Add(ex.Message)
            End Try
            If mvarMallas.Count = 0 And Errores.Count = 0 Then Errores.Add("The topography file " & Archivo & " lists no mesh.")
            Return Errores
        End Function

        Public ReadOnly Property NumMallas() As Integer
            Get
                Return mvarMallas.Count
            End Get
        End Property

        ''' <summary>Header of mesh k, 1-based.</summary>
        Public ReadOnly Property GridHeader(ByVal k As Integer) As WELTEZO.FileTypes.GridHeader
            Get
                Return mvarMallas(k - 1).MyGridHeader
            End Get
        End Property

        ''' <summary>Header over the union of all meshes, at the finest mesh spacing.</summary>
        Public ReadOnly Property GeneralHeader() As WELTEZO.FileTypes.GridHeader
            Get
                Dim Caja As BoundingBox = BoundingBox.Null()
                Dim Dx As Double = Double.MaxValue
                Dim Dy As Double = Double.MaxValue
                For Each Malla As ModGRN In mvarMallas
                    Caja.JoinWith(Malla.ToBoundingBox())
                    Dx = Math.Min(Dx, Malla.Dx)
                    Dy = Math.Min(Dy, Malla.Dy)
                Next
                Return New WELTEZO.FileTypes.GridHeader(CInt(Caja.Ancho / Dx) + 1, CInt(Caja.Alto / Dy) + 1, Caja)
            End Get
        End Property

        ''' <summary>
        ''' Elevation at p from the first mesh whose extent holds it; NaN outside every mesh.
        ''' </summary>
        Public Function SacaAltitud(ByVal p As PointType, ByVal Interpolacion As TipoInterpolacion) As Double
            For Each Malla As ModGRN In mvarMallas
                If Malla.InsideGrid(p) Then Return Malla.GetZValue(p, Interpolacion)
            Next
            Return Double.NaN
        End Function

    End Class

End Namespace
