Namespace WELTEZO.FileTypes

    ''' <summary>
    ''' A grid of values over its header; every cell starts at 0. Cells are addressed by column i
    ''' (1..Nx, along x) and row j (1..Ny, along y, northwards). The files are Surfer ASCII grids:
    ''' <code>
    ''' DSAA
    ''' nx ny
    ''' xlo xhi
    ''' ylo yhi
    ''' zlo zhi
    ''' </code>
    ''' followed by ny rows of nx values each, from the southern row (y = ylo) to the northern one.
    ''' </summary>
    Public Class ModGRN
        Inherits GridHeader

        Private mvarZ(,) As Single = New Single(-1, -1) {}

        Public Sub New()
        End Sub

        ''' <summary>An empty grid for values of the given kind.</summary>
        Public Sub New(ByVal Tipo As TipoVariable)
        End Sub

        Public Sub New(ByVal Tipo As TipoVariable, ByVal Cabecera As GridHeader)
            Me.New(Tipo, Cabecera.Nx, Cabecera.Ny, Cabecera.Xlo, Cabecera.Xhi, Cabecera.Ylo, Cabecera.Yhi, Cabecera.Zlo, Cabecera.Zhi)
        End Sub

        Public Sub New(ByVal Tipo As TipoVariable, ByVal nx As Integer, ByVal ny As Integer, ByVal xlo As Double, ByVal xhi As Double, ByVal ylo As Double, ByVal yhi As Double, ByVal zlo As Double, ByVal zhi As Double)
            MyBase.New(nx, ny, xlo, xhi, ylo, yhi, zlo, zhi)
            ReDim mvarZ(nx - 1, ny - 1)
        End Sub

        ''' <summary>A separate copy of the grid, header and values.</summary>
        Friend Function Copia() As ModGRN
            Dim Otra As ModGRN = CType(MemberwiseClone(), ModGRN)
            Otra.mvarZ = CType(mvarZ.Clone(), Single(,))
            Return Otra
        End Function

        ''' <summary>A copy of the grid's header.</summary>
        Public ReadOnly Property MyGridHeader() As GridHeader
            Get
                Return SuperClon()
            End Get
        End Property

        ''' <summary>
        ''' Takes the extent and value range of h. The cell values stay when h has the same Nx and
        ''' Ny; otherwise the cells start again at 0.
        ''' </summary>
        Public Sub SetGridHeader(ByVal h As GridHeader)
            If h.Nx <> mvarNx Or h.Ny <> mvarNy Then ReDim mvarZ(h.Nx - 1, h.Ny - 1)
            mvarNx = h.Nx : mvarNy = h.Ny
            mvarXlo = h.Xlo : mvarXhi = h.Xhi
            mvarYlo = h.Ylo : mvarYhi = h.Yhi
            mvarZlo = h.Zlo : mvarZhi = h.Zhi
        End Sub

        Public Sub SetZlo(ByVal v As Double)
            mvarZlo = v
        End Sub

        Public Sub SetZhi(ByVal v As Double)
            mvarZhi = v
        End Sub

        ''' <summary>Value of cell (i, j); 0 for a cell outside the grid.</summary>
        Public Function GetZ(ByVal i As Integer, ByVal j As Integer) As Single
            If i < 1 Or j < 1 Or i > mvarNx Or j > mvarNy Then Return 0
            Return mvarZ(i - 1, j - 1)
        End Function

        ''' <summary>
        ''' Sets cell (i, j) and widens Zlo..Zhi to hold the value. A cell outside the grid is
        ''' ignored.
        ''' </summary>
        Public Sub SetZValue(ByVal i As Integer, ByVal j As Integer, ByVal v As Double)
            If i < 1 Or j < 1 Or i > mvarNx Or j > mvarNy Then Exit Sub
            mvarZ(i - 1, j - 1) = CSng(v)
            mvarZlo = Math.Min(mvarZlo, v)
            mvarZhi = Math.Max(mvarZhi, v)
        End Sub

        ''' <summary>Multiplies every value, and the value range, by f.</summary>
        Public Sub Escala(ByVal f As Double)
            For i As Integer = 0 To mvarNx - 1
                For j As Integer = 0 To mvarNy - 1
                    mvarZ(i, j) = CSng(mvarZ(i, j) * f)
                Next
            Next
            mvarZlo *= f
            mvarZhi *= f
        End Sub

        ''' <summary>Drops the values and the header, leaving an empty grid.</summary>
        Public Sub Clear()
            SetGridHeader(New GridHeader)
        End Sub

        ''' <summary>
        ''' Column (X) and row (Y), 1-based, of the node nearest to p, whose cell holds p. Points
        ''' outside the grid give indexes outside 1..Nx and 1..Ny.
        ''' </summary>
        Public Function SacaIndices(ByVal p As PointType, ByVal Modo As TipoInterpolacion) As System.Drawing.Point
            Return New System.Drawing.Point(CInt(Math.Round((p.x - mvarXlo) / Dx)) + 1, CInt(Math.Round((p.y - mvarYlo) / Dy)) + 1)
        End Function

        ''' <summary>
        ''' Value at p, interpolated as Interpolacion says. A point outside the extent takes the
        ''' value at the nearest point of the edge. NaN for a grid of fewer than 2 × 2 nodes.
        ''' </summary>
        Public Function GetZValue(ByVal p As PointType, Optional ByVal Interpolacion As TipoInterpolacion = TipoInterpolacion.Lineal) As Double
            If mvarNx < 2 Or mvarNy < 2 Then Return Double.NaN
            ' Continuous 0-based node indexes, held inside the grid.
            Dim fx As Double = Math.Max(0, Math.Min(mvarNx - 1, (p.x - mvarXlo) / Dx))
            Dim fy As Double = Math.Max(0, Math.Min(mvarNy - 1, (p.y - mvarYlo) / Dy))
            If Interpolacion = TipoInterpolacion.porCelda Then Return mvarZ(CInt(Math.Round(fx)), CInt(Math.Round(fy)))
            If Interpolacion = TipoInterpolacion.BICUADRATIC And mvarNx >= 3 And mvarNy >= 3 Then
                ' Lagrange quadratic over the 3 × 3 nodes around the nearest inner node.
                Dim cx As Integer = Math.Max(1, Math.Min(mvarNx - 2, CInt(Math.Round(fx))))
                Dim cy As Integer = Math.Max(1, Math.Min(mvarNy - 2, CInt(Math.Round(fy))))
                Dim Suma As Double = 0
                For a As Integer = -1 To 1
                    For b As Integer = -1 To 1
                        Suma += PesoCuadratico(a, fx - cx) * PesoCuadratico(b, fy - cy) * mvarZ(cx + a, cy + b)
                    Next
                Next
                Return Suma
            End If
            Dim i0 As Integer = Math.Min(mvarNx - 2, CInt(Math.Floor(fx)))
            Dim j0 As Integer = Math.Min(mvarNy - 2, CInt(Math.Floor(fy)))
            Dim tx As Double = fx - i0
            Dim ty As Double = fy - j0
            Return (1 - tx) * (1 - ty) * mvarZ(i0, j0) + tx * (1 - ty) * mvarZ(i0 + 1, j0) + (1 - tx) * ty * mvarZ(i0, j0 + 1) + tx * ty * mvarZ(i0 + 1, j0 + 1)
        End Function

        ''' <summary>Weight of node k (-1, 0, 1) at offset t from the middle node.</summary>
        Private Shared Function PesoCuadratico(ByVal k As Integer, ByVal t As Double) As Double
            If k = -1 Then Return t * (t - 1) / 2
            If k = 0 Then Return 1 - t * t
            Return t * (t + 1) / 2
        End Function

        ''' <summary>Reads a whole grid file. Returns "" on success, otherwise what is wrong.</summary>
        Public Function ReadGRNFromFile(ByVal Archivo As String) As String
            Return LeeArchivo(Archivo, False)
        End Function

        ''' <summary>
        ''' Reads and checks only the header of a grid file, which becomes this grid's header.
        ''' Returns "" on success, otherwise what is wrong.
        ''' </summary>
        Public Function ReadValidateHeaderFromFile(ByVal Archivo As String) As String
            Return LeeArchivo(Archivo, True)
        End Function

        Private Function LeeArchivo(ByVal Archivo As String, ByVal SoloCabecera As Boolean) As String
            Try
                If Not File.Exists(Archivo) Then Return "The file " & Archivo & " does not exist."
                Return LeeDSAA(File.ReadAllLines(Archivo), 0, SoloCabecera)
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Reads a DSAA grid that starts at Lineas(Pos) and leaves Pos on the line after it. The
        ''' values may be spread over lines in any way. Returns "" on success, otherwise what is
        ''' wrong.
        ''' </summary>
        Friend Function LeeDSAA(ByVal Lineas() As String, ByRef Pos As Integer, ByVal SoloCabecera As Boolean) As String
            If Pos >= Lineas.Length OrElse Lineas(Pos).Trim() <> "DSAA" Then Return "Not a Surfer ASCII grid: 'DSAA' expected at line " & (Pos + 1) & "."
            Pos += 1
            Dim Numeros As New List(Of Double)
            Dim Necesarios As Integer = 8
            Do While Numeros.Count < Necesarios
                If Pos >= Lineas.Length Then Return "The grid ends after " & Numeros.Count & " of its " & Necesarios & " numbers."
                For Each Texto As String In Lineas(Pos).Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                    Dim Valor As Double
                    If Not Double.TryParse(Texto, NumberStyles.Float, CultureInfo.InvariantCulture, Valor) Then Return "Line " & (Pos + 1) & ": '" & Texto & "' is not a number."
                    Numeros.Add(Valor)
                Next
                Pos += 1
                If Necesarios = 8 And Numeros.Count >= 8 Then
                    If Numeros(0) < 2 Or Numeros(1) < 2 Or Numeros(0) <> Math.Floor(Numeros(0)) Or Numeros(1) <> Math.Floor(Numeros(1)) Or Numeros(2) >= Numeros(3) Or Numeros(4) >= Numeros(5) Then
                        Return "Invalid grid header: nx and ny must be whole numbers of at least 2, with xlo < xhi and ylo < yhi."
                    End If
                    If Not SoloCabecera Then Necesarios = 8 + CInt(Numeros(0)) * CInt(Numeros(1))
                End If
            Loop
            SetGridHeader(New GridHeader(CInt(Numeros(0)), CInt(Numeros(1)), Numeros(2), Numeros(3), Numeros(4), Numeros(5), Numeros(6), Numeros(7)))
            If Not SoloCabecera Then
                For k As Integer = 0 To mvarNx * mvarNy - 1
                    mvarZ(k Mod mvarNx, k \ mvarNx) = CSng(Numeros(8 + k))
                Next
            End If
            Return ""
        End Function

        ''' <summary>Writes the grid as a Surfer ASCII grid (the only version there is).</summary>
        Public Sub WriteToFile(ByVal Archivo As String, ByVal Version As VersionesGRNSoportadas)
            Using Escritor As New StreamWriter(Archivo)
                EscribeDSAA(Escritor)
            End Using
        End Sub

        ''' <summary>Writes the grid in DSAA form, one row of values per line.</summary>
        Friend Sub EscribeDSAA(ByVal Escritor As TextWriter)
            Escritor.WriteLine("DSAA")
            Escritor.WriteLine(mvarNx & " " & mvarNy)
            Escritor.WriteLine(Texto(mvarXlo) & " " & Texto(mvarXhi))
            Escritor.WriteLine(Texto(mvarYlo) & " " & Texto(mvarYhi))
            Escritor.WriteLine(Texto(mvarZlo) & " " & Texto(mvarZhi))
            Dim Fila(mvarNx - 1) As String
            For j As Integer = 0 To mvarNy - 1
                For i As Integer = 0 To mvarNx - 1
                    Fila(i) = mvarZ(i, j).ToString("R", CultureInfo.InvariantCulture)
                Next
                Escritor.WriteLine(String.Join(" ", Fila))
            Next
        End Sub

        Private Shared Function Texto(ByVal Valor As Double) As String
            Return Valor.ToString("R", CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
