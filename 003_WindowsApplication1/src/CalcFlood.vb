' Simulates a two-dimensional flood on a regular grid with an explicit staggered scheme:
' ComputeFlood advances water depths at cell centres and velocities on the edges between
' neighbouring cells, step by step, up to a maximum time. Water enters through per-cell source
' rates q scaled by a parabolic hydrograph. Only cells in a growing list of wet cells are
' computed, and that list expands to the four neighbours of any cell whose depth is nonzero. The
' caller must set Z, q and g before ComputeFlood, because grid spacing, seeding and the momentum
' solve read them. Progress goes out through the shared Avance event; afterwards the state can be
' sampled through TiranteActual, VelocidadActual and Cruzados, and the GeneraTopo functions build
' synthetic terrain usable as Z.
Imports WELTEZO.FileTypes
Imports WELTEZO.FileTypes.Enumeraciones
Imports Crisis.Geometry
Imports WELTEZO.HECRAS
Imports Crisis.Graph2
Public Class Flood2D

    Public MallaCalculo As GridHeader
    Public MaxH As ModGRN
    Public MaxV As ModGRN
    ''' <summary>
    ''' Source rate per cell, as depth per unit time, indexed 1..Nx, 1..Ny; each step adds
    ''' FactorG*q*Dt to the depth, and nonzero entries seed the wet list.
    ''' </summary>
    Public q(,) As Double
    ''' <summary>
    ''' Depths from the previous step; GetU1, GetV1 and the continuity update all read this array,
    ''' never the one being filled, which keeps the step explicit.
    ''' </summary>
    Private H0(,) As Double
    ''' <summary>
    ''' U0(i,j) is the x velocity on the edge between cells i and i+1 from the previous step;
    ''' V0(i,j) is likewise on the edge to j+1.
    ''' </summary>
    Private U0(,) As Double
    Private V0(,) As Double
    Public Z As ModGRN
    Public Manning As ModGRN
    Public g As Double
    Public Dt As Double
    Public Gpic As GraficaWELTEZO
    Public Gz As GraficaWELTEZO
    ''' <summary>
    ''' Flags cells already in VecMojados, so AgregaMojado adds each cell once even when NewMojados
    ''' holds duplicates.
    ''' </summary>
    Private Mojados(,) As Boolean
    ''' <summary>
    ''' Active cell list; entries are added but never removed, so a cell stays computed after it
    ''' dries.
    ''' </summary>
    Private VecMojados As New ArrayList
    ''' <summary>
    ''' Candidate cells gathered during the depth update, possibly repeated; they are promoted only
    ''' after H0 has been refreshed.
    ''' </summary>
    Private NewMojados As New ArrayList
    ''' <summary>
    ''' Minimum wall-clock seconds between Avance events; the local TRef inside ComputeFlood shadows
    ''' it, hence the explicit Me.TRef there.
    ''' </summary>
    Public TRef As Double = 10
    Public cancelProcess As Boolean = False
    ''' <summary>
    ''' Shared, so handlers attach to the class and receive events from every Flood2D instance.
    ''' </summary>
    Public Shared Event Avance(st As Status)

    ' malla = Malla donde se guardan los datos de la simulación
    ' malla.Xlo, Ylo, Xhi, Yhi = Extensión geográfica de la malla
    ' DeltaT = Paso espacial de tiempo. SI se le da el valor 0, el programa lo calcula automáticamente.
    ' Tmax   = Tiempo máximo de cálculo.
    ' Tp     = Duración del hidrograma. El hidrograma crece de 0 a Tp/2 y decrece de Tp/2 a Tp
    ' DefManning = Coeficiente de Manning a usar en todos los puntos

    Public Function ComputeFlood(malla As GridHeader, DeltaT As Double, Tmax As Double, Tp As Double,
                                 DefManning As Double, width As Integer, height As Integer) As ArrayList
        Dim Errores As New ArrayList
        MallaCalculo = New GridHeader
        MallaCalculo = malla.SuperClon
        Dim bb As BoundingBox = MallaCalculo.ToBoundingBox.AjustaZoom(width, height)
        Gpic = New GraficaWELTEZO(bb, width, height, Color.White, New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular, GraphicsUnit.Point))
        Gpic.ClearBM()
        Gz = New GraficaWELTEZO(bb, width, height, Color.White, New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular, GraphicsUnit.Point))
        Gz.DibujaGRN(Me.Z, ColorStructure.CapraTopoStructure(128), 0)
        Dt = DeltaT
        Dim fijoDt As Boolean
        ' A non-positive DeltaT selects automatic stepping, starting from the step for a speed of
        ' 5; with dx = dy = 10 that is 0.025*10/5 = 0.05.
        If Dt <= 0 Then Dt = Me.DTMinimo(5) : fijoDt = False Else fijoDt = True : Dt = DeltaT

        ' Half of Dt/dx because the flux terms below multiply velocity by the sum of two depths
        ' rather than their mean.
        Dim eA As Double = Dt / 2 / DxEnMetros
        Dim eB As Double = Dt / 2 / DyEnMetros
        ReDim Mojados(Nx, Ny)
        VecMojados = New ArrayList
        MaxH = New ModGRN(TipoVariable.double, MallaCalculo) : MaxH.SetZlo(1.0E+20) : MaxH.SetZhi(-1.0E+20)
        ReDim U0(Nx, Ny)
        ReDim V0(Nx, Ny)
        ReDim H0(Nx, Ny)
        For i = 1 To MaxH.Nx
            For j = 1 To MaxH.Ny
                ' Only cells with a source start wet; every other cell joins later through
                ' neighbour spreading.
                If Math.Abs(q(i, j)) > 0 Then Me.AgregaMojado(i, j)
            Next
        Next
        Dim H(,) As Double
        ReDim H(Nx, Ny)
        Dim U(,) As Double
        ReDim U(Nx, Ny)
        Dim V(,) As Double
        ReDim V(Nx, Ny)
        Dim st As New Status
        Dim TRef As Double = 0
        Dim tInicio As Double = DateAndTime.Timer
        Dim tNow As Double = DateAndTime.Timer
        Dim GastoPico As Double = Math.Abs(Me.GetGastoPico())
        Dim VolAcumuladoEnt As Double = 0
        Dim VolAcumuladoCont As Double = 0
        Dim Continuidad As Double = 0
        Dim VolNeg As Double = 0
        Try

            Dim Tact As Double = 0
            Do
                Dim FactorG As Double = 0
                If Tact < Tp Then
                    ' Parabolic hydrograph, 0 at t = 0 and t = Tp and 1 at Tp/2; with Tp = 100 and
                    ' Tact = 25, FactorG = 1 - 4*0.0625 = 0.75.
                    FactorG = 1 - 4 * ((Tact - Tp / 2) / Tp) ^ 2
                Else
                    FactorG = 0
                End If
                ' Total inflow volume so far, used as the denominator of the continuity ratio.
                VolAcumuladoEnt += FactorG * GastoPico * Dt
                TRef = DateAndTime.Timer
                H.Initialize()
                U.Initialize()
                V.Initialize()
                Dim nMojados As Integer = VecMojados.Count
                For m = 1 To nMojados
                    Dim p As Punto = VecMojados.Item(m - 1)
                    ' Velocities come from H0 and U0 of the previous step, so the order of cells
                    ' in VecMojados does not affect the result.
                    U(p.I, p.J) = Me.GetU1(p.I, p.J, DefManning)
                    If U(p.I, p.J) <> 0 Then Me.AgregaNuevoMojado(p.I, p.J) : Me.AgregaNuevoMojado(p.I + 1, p.J)
                    V(p.I, p.J) = Me.GetV1(p.I, p.J, DefManning)
                    If V(p.I, p.J) <> 0 Then Me.AgregaNuevoMojado(p.I, p.J) : Me.AgregaNuevoMojado(p.I, p.J + 1)
                Next
                st.TiempoVelocidad += DateAndTime.Timer - TRef

                TRef = DateAndTime.Timer
                NewMojados = New ArrayList
                VolNeg = 0
                For m = 1 To VecMojados.Count
                    Dim p As Punto = VecMojados.Item(m - 1)
                    Dim A As Double
                    Dim B As Double
                    Dim B1 As Double
                    Dim B2 As Double
                    Dim A1 As Double
                    ' Face fluxes: A and B2 are outflow through the east and north edges, A1 and
                    ' B1 inflow through the west and south edges; faces on the grid border carry
                    ' zero flux, so the domain is closed.
                    If p.J = MallaCalculo.Ny Then B2 = 0 Else B2 = -V(p.I, p.J) * (H0(p.I, p.J + 1) + H0(p.I, p.J))
                    If p.J = 1 Then B1 = 0 Else B1 = +V(p.I, p.J - 1) * (H0(p.I, p.J - 1) + H0(p.I, p.J))
                    If p.I = 1 Then A1 = 0 Else A1 = +U(p.I - 1, p.J) * (H0(p.I - 1, p.J) + H0(p.I, p.J))
                    If p.I = MallaCalculo.Nx Then A = 0 Else A = -U(p.I, p.J) * (H0(p.I + 1, p.J) + H0(p.I, p.J))
                    Dim Ent As Double = FactorG * q(p.I, p.J) * Dt
                    VolAcumuladoCont += Ent
                    ' New depth equals old depth plus net face flux times Dt/dx or Dt/dy, plus the
                    ' source; e.g. U = 1, both depths 0.5, Dt = 1 and dx = 10 remove 0.05*(1+1)*1
                    ' = 0.1 through the east face.
                    B = H0(p.I, p.J) + eB * (B2 + B1) + eA * (A + A1) + Ent
                    ' Caught below, so the message ends up in the returned list instead of
                    ' propagating.
                    If Math.Abs(B) > 1.0E+10 Then Throw (New Exception("Inestabilidad en el cálculo. I,J,T = " & p.I & ", " & p.J & ", " & Tact))
                    ' Negative depths are kept and their sum is reported as SumaHNegativos.
                    If B < 0 Then VolNeg += B
                    H(p.I, p.J) = B
                    ' Any nonzero depth, negative included, nominates all four neighbours;
                    ' out-of-range ones are dropped by AgregaNuevoMojado.
                    If B <> 0 Then Me.AgregaNuevoMojado(p.I + 1, p.J) : Me.AgregaNuevoMojado(p.I - 1, p.J) : Me.AgregaNuevoMojado(p.I, p.J + 1) : Me.AgregaNuevoMojado(p.I, p.J - 1)
                    Me.MaxH.SetZValue(p.I, p.J, Math.Max(B, Me.MaxH.GetZ(p.I, p.J)))
                Next
                st.TiempoTirante += DateAndTime.Timer - TRef

                TRef = DateAndTime.Timer
                H0.Initialize()
                U0.Initialize()
                V0.Initialize()
                Continuidad = 0
                Dim xC As Integer = 0
                Dim VelMax As Double = 0
                For m = 1 To VecMojados.Count
                    Dim p As Punto = VecMojados.Item(m - 1)
                    xC = Math.Max(xC, p.I)
                    H0(p.I, p.J) = H(p.I, p.J)
                    U0(p.I, p.J) = U(p.I, p.J)
                    V0(p.I, p.J) = V(p.I, p.J)
                    VelMax = Math.Max(VelMax, Math.Abs(U(p.I, p.J)))
                    VelMax = Math.Max(VelMax, Math.Abs(V(p.I, p.J)))
                    Continuidad += H(p.I, p.J)
                Next

                ' Stored volume, the sum of depths times cell area.
                Continuidad = Continuidad * Me.DxEnMetros * Me.DyEnMetros

                ' New cells join after the copy to H0, so they enter the next step with zero depth
                ' and take water only through the upwind rule in GetU1 and GetV1.
                For i = 1 To NewMojados.Count
                    Dim p As Punto = NewMojados.Item(i - 1)
                    Me.AgregaMojado(p.I, p.J)
                Next
                If fijoDt = False And VelMax > 0 Then
                    ' The step shrinks at once but grows at most 10% per step; with dx = dy = 10
                    ' and VelMax = 2, DtNext = 0.125, and a previous Dt of 0.1 becomes 0.11. The
                    ' 0.2 floor bounds the step when flow is slow.
                    Dim DtNext As Double = Me.DTMinimo(Math.Max(0.2, VelMax))
                    If DtNext < Dt Then
                        Dt = DtNext
                    Else
                        Dt = Math.Min(DtNext, 1.1 * Dt)
                    End If
                    eA = Dt / 2 / DxEnMetros
                    eB = Dt / 2 / DyEnMetros
                End If
                st.TiempoCiCf += DateAndTime.Timer - TRef
                st.TiempoTranscurrido = DateAndTime.Timer - tInicio
                st.TiempoEtapa = DateAndTime.Timer - tNow
                TRef = DateAndTime.Timer
                ' Events are throttled by wall-clock time, not by simulated time.
                If st.TiempoEtapa > Me.TRef Then
                    st.Vmax = VelMax
                    ' The 1e-40 keeps the ratio finite before any inflow has entered.
                    st.Continuidad = Continuidad / (VolAcumuladoEnt + 1.0E-40)
                    st.Avance = Tact / Tmax
                    st.SumaHNegativos = VolNeg
                    st.NumMojados = VecMojados.Count
                    My.Application.DoEvents()
                    RaiseEvent Avance(st)
                    tNow = DateAndTime.Timer
                End If
                st.TiempoDibujo += DateAndTime.Timer - TRef
                Tact = Tact + Dt
                My.Application.DoEvents()
                ' The flag is reset, so the next run is not cancelled at once; it is checked once
                ' per step.
                If cancelProcess Then cancelProcess = False : Errores.Add("Process canceled by user") : Exit Do
            Loop While Tact <= Tmax

            st.TiempoTranscurrido = DateAndTime.Timer - tInicio
            st.Continuidad = Continuidad / (VolAcumuladoEnt + 1.0E-40)
            st.Avance = 1
            st.SumaHNegativos = VolNeg
            RaiseEvent Avance(st)
            ' Writes to a fixed name in the application folder, replacing any previous result.
            Me.MaxH.WriteToFile(My.Application.Info.DirectoryPath + "\Zona de estudio Maximos" + ".grd", VersionesGRNSoportadas.grnSgRegular)
            Return Errores
        Catch ex As Exception
            Errores.Add(ex.Message)
            Return Errores
        End Try
    End Function
    ''' <summary>
    ''' No bounds check; callers pass indices from the seeding loop or from NewMojados, which
    ''' AgregaNuevoMojado has filtered.
    ''' </summary>
    Private Sub AgregaMojado(i As Integer, j As Integer)
        If Me.Mojados(i, j) = False Then
            Dim p As New Punto(i, j)
            VecMojados.Add(p)
            Me.Mojados(i, j) = True
        End If
    End Sub
    Private Sub AgregaNuevoMojado(i As Integer, j As Integer)
        If i <= 0 Or i > Nx Then Exit Sub
        If j <= 0 Or j > Ny Then Exit Sub
        Dim p As New Punto(i, j)
        NewMojados.Add(p)
    End Sub
    ''' <summary>
    ''' Solves v|v|/A + v/(g*Dt) + Pend/dx - U0/(g*Dt) = 0, an implicit Manning friction balance
    ''' against the water-surface slope; the root is chosen so v has the opposite sign to C. With B
    ''' = 3 and C = -4, v = (-3 + 5)/2 = 1.
    ''' </summary>
    Private Function GetU1(i As Integer, j As Integer, DefManning As Double) As Double
        ' Calcula la velocidad en la ARISTA puntos i,j <---> i+1,j (Vel. en X)
        If i = 0 Or i = MallaCalculo.Nx Then Return 0
        Dim H1 As Double = Me.H0(i, j)
        Dim Z1 As Double = Me.Z.GetZ(i, j)
        Dim H2 As Double = Me.H0(i + 1, j)
        Dim Z2 As Double = Me.Z.GetZ(i + 1, j)
        Dim Pend As Double = H2 + Z2 - (H1 + Z1)
        ' Upwind rule: flow leaves the cell with the higher surface, and that cell must hold water
        ' or the edge carries none.
        If Pend > 0 Then
            If H2 <= 0 Then Return 0
        Else
            If H1 <= 0 Then Return 0
        End If
        ' Depth on the edge is the mean of both cells raised to 4/3, divided by n squared.
        Dim A As Double = (0.5 * (H1 + H2)) ^ 1.333333 / DefManning / DefManning
        Dim B As Double = A / g / Dt
        Dim C As Double = A * (Pend / DxEnMetros - U0(i, j) / g / Dt)
        Dim Vel As Double
        Select Case C
            Case 0 : Vel = 0
            Case Is < 0
                Vel = (-B + Math.Sqrt(B * B - 4 * C)) / 2
            Case Is > 0
                Vel = (B - Math.Sqrt(B * B + 4 * C)) / 2
        End Select
        Return Vel
    End Function
    ''' <summary>
    ''' Same solve as GetU1, along y, using DyEnMetros and V0.
    ''' </summary>
    Private Function GetV1(i As Integer, j As Integer, DefManning As Double) As Double
        ' Calcula la velocidad en la ARISTA puntos i,j <---> i,j+1 (Vel. en Y)
        If j = 0 Or j = MallaCalculo.Ny Then Return 0
        Dim H1 As Double = Me.H0(i, j)
        Dim Z1 As Double = Me.Z.GetZ(i, j)
        Dim H2 As Double = Me.H0(i, j + 1)
        Dim Z2 As Double = Me.Z.GetZ(i, j + 1)
        Dim Pend As Double = H2 + Z2 - (H1 + Z1)
        If Pend > 0 Then
            If H2 <= 0 Then Return 0
        Else
            If H1 <= 0 Then Return 0
        End If
        Dim A As Double = (0.5 * (H1 + H2)) ^ 1.333333 / DefManning / DefManning
        Dim B As Double = A / g / Dt
        Dim C As Double = A * (Pend / DyEnMetros - V0(i, j) / g / Dt)
        Dim Vel As Double
        Select Case C
            Case 0 : Vel = 0
            Case Is < 0
                Vel = (-B + Math.Sqrt(B * B - 4 * C)) / 2
            Case Is > 0
                Vel = (B - Math.Sqrt(B * B + 4 * C)) / 2
            Case Else

        End Select
        Return Vel
    End Function
    Public ReadOnly Property DxEnMetros As Double
        Get
            ' Divides by Z's column count, so Z must be assigned before any spacing is read.
            Return MallaCalculo.AnchoEnMetros / Z.Nx
        End Get
    End Property
    Public ReadOnly Property DyEnMetros As Double
        Get
            Return MallaCalculo.AltoEnMetros / Z.Ny
        End Get
    End Property
    Public ReadOnly Property Nx As Integer
        Get
            Return MallaCalculo.Nx
        End Get
    End Property
    Public ReadOnly Property Ny As Integer
        Get
            Return MallaCalculo.Ny
        End Get
    End Property
    ''' <summary>
    ''' Stable step for a given speed, 0.025*min(dx, dy)/Vmax; with dx = 10, dy = 20 and Vmax = 5 it
    ''' returns 0.05.
    ''' </summary>
    Default Public ReadOnly Property DTMinimo(Vmax As Double) As Double
        Get
            Return 0.025 * Math.Min(DxEnMetros, DyEnMetros) / Vmax
        End Get
    End Property
    ''' <summary>
    ''' Plane falling along x with slope s from the absolute x coordinate of each column, constant
    ''' along y; x = 200 and s = 0.01 give Zini - 2.
    ''' </summary>
    Public Function GeneraTopoLinealX(Gh As GridHeader, Zini As Double, s As Double) As ModGRN
        Dim Topo As New ModGRN(TipoVariable.double, Gh)
        For i = 1 To Topo.Nx
            Dim Pt As PointType = Topo.GetCoordinates(i, 1)
            Dim Z As Double = Zini - Pt.x * s
            For j = 1 To Topo.Ny
                Topo.SetZValue(i, j, Z)
            Next
        Next
        Return Topo
    End Function
    Public Function GeneraTopoParabolaX(Gh As GridHeader, Zini As Double, s As Double) As ModGRN
        ' El vértice del parabolóide está en el centro del eje X. Las pendientes en ese punto es horizontal.
        ' La pendiente s en los extremso corresponde a las coordenadas x sólo (en el eje Y la pendiente es 0)

        Dim Topo As New ModGRN(TipoVariable.double, Gh)
        Dim sA As Double = s * Topo.Ancho
        For i = 1 To Topo.Nx
            Dim Pt As PointType = Topo.GetCoordinates(i, 1)
            ' Z = Zini - s*x*(1 - x/Ancho), with x measured from the grid's lower x bound. With
            ' Ancho=100, s=0.01 and x=50, Z = Zini - 0.25.
            Dim Z As Double = Zini - s * Topo.Ancho * (Pt.x - Topo.Xlo) / Topo.Ancho * (1 - (Pt.x - Topo.Xlo) / Topo.Ancho)
            For j = 1 To Topo.Ny
                Topo.SetZValue(i, j, Z)
            Next
        Next
        Return Topo
    End Function
    ''' <summary>
    ''' Height depends only on distance D from the grid centre, giving a bowl whose height equals
    ''' Zini at D = Ancho/2; with Ancho = 100 and s = 1, R2 = 2500, za = 0, and the centre sits at
    ''' Zini - 50.
    ''' </summary>
    Public Function GeneraTopoEsfera(Gh As GridHeader, Zini As Double, s As Double) As ModGRN
        '  . . Si existe el punto central (A/2,B/2), ese punto tiene la altura Zini .
        '  . . Los puntos laterales tiene como máximo pendiente s.
        '  . . z=z0-sqrt(A^2(2-s)/4/s)-sqrt(R^2-(x-A/2)^2-(y-B/2)^2)
        '  . . donde za = zo - sqrt(A^2(2-s)/4/s) es la altura del borde
        '  . . el punto i,j tiene altura za - sqrt(R^2-(x-A/2)^2-(y-B/2)^2)
        Dim Topo As New ModGRN(TipoVariable.double, Gh)
        Dim R2 As Double = Math.Abs((Gh.Ancho ^ 2 * (2 - s) / 4 / s))
        Dim za As Double = -Math.Sqrt(R2 - Gh.Ancho * Gh.Ancho / 4)
        Dim Z0 As Double = Zini - za
        Dim A As New PointType(Topo.Xlo + Topo.Ancho / 2, Topo.Ylo + Topo.Alto / 2, 0)
        For i = 1 To Topo.Nx
            For j = 1 To Topo.Ny
                Dim Pt As PointType = Topo.GetCoordinates(i, j)
                Dim D As Double = (Pt - A).Magnitud
                Dim Z As Double = Z0 - Math.Sqrt(R2 - D ^ 2)
                Topo.SetZValue(i, j, Z)
            Next
        Next
        Return Topo
    End Function
    ''' <summary>
    ''' Same as GeneraTopoLinealX but falling along y and constant along x.
    ''' </summary>
    Public Function GeneraTopoLinealY(Gh As GridHeader, Zini As Double, s As Double) As ModGRN
        Dim Topo As New ModGRN(TipoVariable.double, Gh)
        For j = 1 To Topo.Ny
            Dim Pt As PointType = Topo.GetCoordinates(1, j)
            Dim Z As Double = Zini - Pt.y * s
            For i = 1 To Topo.Nx
                Topo.SetZValue(i, j, Z)
            Next
        Next
        Return Topo
    End Function
    ''' <summary>
    ''' Bounding box of the wet list in grid coordinates, with index 1 mapped to Xlo or Ylo; MinI =
    ''' 3, MaxI = 5, Dx = 10 and Xlo = 0 give x from 20 to 40 over 3 columns.
    ''' </summary>
    Public Function ZonaMojada() As GridHeader
        Dim MinI As Integer = 32000
        Dim MaxI As Integer = 0
        Dim MinJ As Integer = 32000
        Dim MaxJ As Integer = 0
        For i = 1 To VecMojados.Count
            Dim p As Punto = VecMojados.Item(i - 1)
            MinI = Math.Min(MinI, p.I)
            MaxI = Math.Max(MaxI, p.I)
            MinJ = Math.Min(MinJ, p.J)
            MaxJ = Math.Max(MaxJ, p.J)
        Next
        Dim Xlo As Double = (MinI - 1) * MallaCalculo.Dx + MallaCalculo.Xlo
        Dim Xhi As Double = (MaxI - 1) * MallaCalculo.Dx + MallaCalculo.Xlo
        Dim Ylo As Double = (MinJ - 1) * MallaCalculo.Dy + MallaCalculo.Ylo
        Dim Yhi As Double = (MaxJ - 1) * MallaCalculo.Dy + MallaCalculo.Ylo
        Return New GridHeader(MaxI - MinI + 1, MaxJ - MinJ + 1, Xlo, Xhi, Ylo, Yhi, 1.0E+20, -1.0E+20)
    End Function
    ''' <summary>
    ''' Sum of source rates times cell area, the inflow rate when FactorG equals 1.
    ''' </summary>
    Public Function GetGastoPico() As Double
        Dim Suma As Double = 0
        For i = 1 To Me.Nx
            For j = 1 To Me.Ny
                Suma = Suma + Me.q(i, j)
            Next
        Next
        Return Suma * Me.DxEnMetros * Me.DyEnMetros
    End Function
    Public Function TiranteActual() As ModGRN
        Dim T As New ModGRN(TipoVariable.double, MallaCalculo)
        T.SetZlo(1.0E+20) : T.SetZhi(-1.0E+20)
        For i = 1 To Me.Nx
            For j = 1 To Me.Ny
                T.SetZValue(i, j, Me.H0(i, j))
            Next
        Next
        Return T
    End Function
    Public Function VelocidadActual() As ModGRN
        Dim T As New ModGRN(TipoVariable.double, MallaCalculo)
        T.SetZlo(1.0E+20) : T.SetZhi(-1.0E+20)
        Dim U As Double
        Dim V As Double
        For i = 1 To Me.Nx
            For j = 1 To Me.Ny
                ' Cell speed from the mean of its two x edges and its two y edges; index 0 is
                ' never written by the solver, so first-row and first-column cells average against
                ' zero.
                U = (U0(i - 1, j) + U0(i, j)) / 2
                V = (V0(i, j - 1) + V0(i, j)) / 2
                T.SetZValue(i, j, Math.Sqrt(U * U + V * V))
            Next
        Next
        Return T
    End Function
    ''' <summary>
    ''' For cells 1..Nx-1 and 1..Ny-1, compares the convective terms (u du/dx + v du/dy)/g in each
    ''' direction with the central-difference water-surface slope, then stores the magnitude of the
    ''' two ratios; a direction with zero slope contributes 0.
    ''' </summary>
    Public Function Cruzados() As ModGRN
        Dim T As New ModGRN(TipoVariable.double, MallaCalculo)
        T.SetZlo(1.0E+20) : T.SetZhi(-1.0E+20)
        Dim U As Double
        Dim V As Double
        Dim DU_t, DU_x, DV_x, DV_y As Double
        Dim Dhdx As Double
        Dim Dhdy As Double
        Dim Isigma_x As Double
        Dim Isigma_y As Double
        Dim h_x As Double
        Dim h_y As Double
        Dim Sigma As Double
        For i = 1 To Me.Nx - 1
            For j = 1 To Me.Ny - 1
                U = 0.5 * (U0(i - 1, j) + U0(i, j))
                V = 0.5 * (V0(i, j - 1) + V0(i, j))
                DU_t = (U0(i, j) - U0(i - 1, j)) / Me.DxEnMetros
                DV_y = (V0(i, j) - V0(i, j - 1)) / Me.DyEnMetros
                Dim TEMP1 As Double = 0.5 * (U0(i, j + 1) + U0(i - 1, j + 1))
                Dim TEMP2 As Double = 0.5 * (U0(i, j - 1) + U0(i - 1, j - 1))
                DU_x = (TEMP1 - TEMP2) / 2 / Me.DyEnMetros
                Dim TEMP4 As Double = 0.5 * (V0(i + 1, j) + V0(i + 1, j - 1))
                Dim TEMP3 As Double = 0.5 * (V0(i - 1, j) + V0(i - 1, j - 1))
                DV_x = (TEMP4 - TEMP3) / 2 / Me.DxEnMetros
                Dhdx = (U * DU_t + V * DU_x) / g
                Dhdy = (U * DV_x + V * DV_y) / g
                Isigma_x = -((Me.H0(i + 1, j) + Me.Z.GetZ(i + 1, j)) - (Me.H0(i - 1, j) + Me.Z.GetZ(i - 1, j))) / 2 / Me.DxEnMetros
                Isigma_y = -((Me.H0(i, j + 1) + Me.Z.GetZ(i, j + 1)) - (Me.H0(i, j - 1) + Me.Z.GetZ(i, j - 1))) / 2 / Me.DyEnMetros
                h_x = 0
                h_y = 0
                If Isigma_x <> 0 Then h_x = Math.Abs(Dhdx / Isigma_x)
                If Isigma_y <> 0 Then h_y = Math.Abs(Dhdy / Isigma_y)
                Sigma = Math.Sqrt(h_x * h_x + h_y * h_y)
                T.SetZValue(i, j, Sigma)
            Next
        Next
        Return T
    End Function
End Class
''' <summary>
''' Es para facilitar la tranformación de los puntos mojados en un unico valor de código para insertarlos en un SortedList
''' </summary>
Public Class Punto
    Public I As Integer
    Public J As Integer
    Public Sub New()
        Me.I = 0 : Me.J = 0
    End Sub
    Public Sub New(I As Integer, J As Integer)
        Me.I = I : Me.J = J
    End Sub
    Public Function GetCode(Nx As Integer, Ny As Integer) As Integer
        Return (J - 1) * Nx + I
    End Function
End Class
''' <summary>
''' Progress snapshot passed to Avance; the Tiempo fields hold wall-clock seconds, accumulated per
''' phase of the step.
''' </summary>
Public Class Status
    Public TiempoTranscurrido As Double
    Public TiempoVelocidad As Double
    Public TiempoTirante As Double
    Public TiempoCiCf As Double
    Public TiempoDibujo As Double
    Public TiempoEtapa As Double
    ''' <summary>
    ''' Ratio of stored volume to inflow volume; a value near 1 means mass balance.
    ''' </summary>
    Public Continuidad As Double
    Public SumaHNegativos As Double
    ''' <summary>
    ''' Fraction of Tmax reached; it is set to 1 in the final event.
    ''' </summary>
    Public Avance As Double
    Public Vmax As Double
    Public NumMojados As Integer
End Class
