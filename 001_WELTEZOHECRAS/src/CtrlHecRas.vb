Imports System.IO
Imports System.Threading
Imports WELTEZO.FileTypes
Imports WELTEZO.FileTypes.Enumeraciones
Imports Crisis.Geometry
Imports WELTEZO.HazardGrid
Imports WELTEZO.RandomFunctions
Imports WELTEZO.MetadatosCAPRA

''' <summary>
''' An instance owns one controller: the constructor kills matching ras processes and starts a
''' visible controller, and later methods create a new one whenever a call on the current one
''' throws. Results of one run stay inside mvarGeometria until the next run rebuilds them.
''' </summary>
Public Class CtrlHecRas

    ''' <summary>
    ''' COM controller shared by every method. It is replaced rather than repaired: after a failed
    ''' call FinalreleaseObject kills the processes and a new instance is created and shown.
    ''' </summary>
    Dim hecras As RAS41.HECRASController

    ''' <summary>
    ''' River → reach → node tree, indexed from 1 like the controller's river, reach and node
    ''' numbers. Built in Inicializa; each run then stores per-profile or per-event results inside
    ''' its nodes.
    ''' </summary>
    Dim mvarGeometria As New GeomData
    ''' <summary>
    ''' Number of "River Rch &amp; RM=" lines in the steady flow file. Set by Inicializa only for
    ''' methods other than HMS; otherwise it keeps whatever value it had.
    ''' </summary>
    Dim mvarPuntosEntrada As Integer = 0

    ''' <summary>
    ''' Filled by Geometry_GetRivers in Inicializa; mvarNombreRios is read from index 1 in
    ''' CreaGeometria to name each river.
    ''' </summary>
    Dim mvarNumRios As Integer
    Dim mvarNombreRios As Array
    ''' <summary>
    ''' Totals summed over all rivers in Inicializa, reset to 0 on every call before summing.
    ''' </summary>
    Dim mvarNumeroTotalReaches As Integer
    Dim mvarNumTotalSecciones As Integer
    ''' <summary>
    ''' True only after Inicializa has built the geometry without any self-intersecting strip. The
    ''' run methods return an error and CalculaLimites does nothing while it is False.
    ''' </summary>
    Dim mvarInicializada As Boolean = False


    ''' <summary>
    ''' Grid size in cells for every result grid. Inicializa overwrites each only with a positive
    ''' value, so a rejected value leaves the previous one in place.
    ''' </summary>
    Dim mvarNxAME, mvarNyAME As Short

    ''' <summary>
    ''' Projection settings used by the UTM conversions until Inicializa replaces them.
    ''' mvarNombreDatum selects the ellipsoid in DatumData, mvarHemisferio decides the false
    ''' northing, and mvarZonaUTM fixes the central meridian at 6 × zone − 183 degrees.
    ''' </summary>
    Dim mvarNombreDatum As String = "WGS84"
    Dim mvarHemisferio As String = "Norte"
    Dim mvarZonaUTM As Integer = 10

    ''' <summary>
    ''' Project, geometry, plan and flow file paths cached from the controller in Inicializa. The
    ''' file-rewriting methods read and overwrite the plan and flow files through these cached
    ''' paths.
    ''' </summary>
    Dim mvarTitle As String
    Dim mvarProject As String
    Dim mvarGeometry As String
    Dim mvarPlan As String
    Dim mvarFlow As String
    Dim mvarUnsteadyFlow As String

    ''' <summary>
    ''' Scratch arrays passed by reference to the controller. Each Output_ReachOutput call refills
    ''' its target array, so a value is only meaningful right after the call that filled it; the
    ''' ArmaTirantes functions read them by the reverse index total − node + 1 + skipped nodes.
    ''' </summary>
    Private nomReach As Array
    Private nomSecc As Array
    Private seccType As Array
    Private mcomp As Array
    Private Letreros As Array
    Private Distancia As Array
    Private Tirante As Array
    Private CotaAgua As Array
    Private VelMedia As Array
    Private UnsteadyProfiles As Array
    Private LeveeElLeft As Array
    Private LeveeElRight As Array
    Private LeveeStaLeft As Array
    Private LeveeStaRight As Array
    Private Frec() As String
    Private NombrePerfil() As String

    ''' <summary>
    ''' Scenario name, frequency and discharge per profile or event, used from index 1.
    ''' ArmaArchivoPerfiles replaces it with the caller's array; EjecutarUnsteadyFlow sizes it to
    ''' nEscenarios + 1 slots and fills one slot per call.
    ''' </summary>
    Private mvarDatosAME() As DatosEscenario = New DatosEscenario() {}

    ''' <summary>
    ''' UTM bounds of every cut-line point of the nodes that have station data, set by
    ''' CalculaLimites. Every result grid spans this box, and until then it holds BoundingBox.Null.
    ''' </summary>
    Private mvarLimites As BoundingBox = BoundingBox.Null

    ''' <summary>
    ''' Localized message texts. The extraction methods also index it with a node number turned into
    ''' text, to title the message box for a self-intersecting strip.
    ''' </summary>
    Private mvarRecursos As New RecursosIdiomas

    ''' <summary>
    ''' Progress report for the caller. The first argument is a percentage in most calls, but the
    ''' unsteady path passes the event index minus one and, after the last event, nEscenarios.
    ''' </summary>
    Public Event Avance(ByVal porcentaje As Double, ByVal Mensaje As String)

    ''' <summary>
    ''' Header for scenario grids: mvarNxAME × mvarNyAME cells over the bounds converted to degrees
    ''' by Limites(True).
    ''' </summary>
    Public ReadOnly Property ScenarioGridHeader() As WELTEZO.FileTypes.GridHeader
        Get
            Dim box As BoundingBox
            box = Limites(True)
            Return New WELTEZO.FileTypes.GridHeader(mvarNxAME, mvarNyAME, box)
        End Get
    End Property

    ''' <summary>
    ''' With enGrados the two corners of the stored box are converted separately by TransformaUTM,
    ''' so x becomes longitude and y latitude, both in degrees; without it the stored UTM box is
    ''' returned as it is.
    ''' </summary>
    Public ReadOnly Property Limites(Optional ByVal enGrados As Boolean = False) As BoundingBox
        Get
            If enGrados Then
                Dim pt1 As New PointType(mvarLimites.Xmin, mvarLimites.Ymin, 0)
                Dim pt11 As PointType = TransformaUTM(pt1)
                Dim pt2 As New PointType(mvarLimites.Xmax, mvarLimites.Ymax, 0)
                Dim pt22 As PointType = TransformaUTM(pt2)

                ' The lower corner gives Xmin and Ymin and the upper corner Xmax and Ymax, in the
                ' x-min, x-max, y-min, y-max order used by every BoundingBox built in this class.
                Return New BoundingBox(pt11.x, pt22.x, pt11.y, pt22.y)
            Else
                Return mvarLimites
            End If
        End Get
    End Property


    Public ReadOnly Property PuntosEntrada() As Integer
        Get
            Return mvarPuntosEntrada
        End Get
    End Property

    Public ReadOnly Property SteadyFlowFile() As String
        Get
            Return mvarFlow
        End Get
    End Property

    Public ReadOnly Property UnsteadyFlowFile() As String
        Get
            Return mvarUnsteadyFlow
        End Get
    End Property

    Public ReadOnly Property PlanFile() As String
        Get
            Return mvarPlan
        End Get
    End Property

    Public ReadOnly Property EstaInicializada() As Boolean
        Get
            Return mvarInicializada
        End Get
    End Property

    Public ReadOnly Property NumeroDeRios() As Integer
        Get
            Return mvarNumRios
        End Get
    End Property

    Public ReadOnly Property ProjectTitle() As String
        Get
            Return mvarTitle
        End Get
    End Property

    Public ReadOnly Property ProjectFile() As String
        Get
            Return mvarProject
        End Get
    End Property

    ''' <summary>
    ''' Read live from the controller on each access, unlike the other file names, which are the
    ''' copies cached by Inicializa.
    ''' </summary>
    Public ReadOnly Property GeomFile() As String
        Get
            Return hecras.CurrentGeomFile
        End Get
    End Property

    ''' <summary>
    ''' Opens a project on the current controller. If that throws, for example because no controller
    ''' exists yet or it was released, the ras processes are killed, a new controller is shown and
    ''' the project is opened again; a failure on that second open is passed to the caller.
    ''' </summary>
    Public Sub AbrirHECRAS(ByVal Archivo As String)
        Try
            ' Only forces garbage collection; the controller reference itself is kept and used
            ' right after.
            releaseObject(hecras)

            hecras.Project_Open(Archivo)
        Catch ex As Exception
            FinalreleaseObject(hecras)
            hecras = New RAS41.HECRASController
            hecras.ShowRas()
            hecras.Project_Open(Archivo)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels any running computation and kills the first process named Ras. If no such process
    ''' exists, indexing the empty array raises and the empty Catch turns the call into a silent
    ''' no-op; every other failure is swallowed the same way.
    ''' </summary>
    Public Sub CerrarHECRAS()
        Try
            Dim p() As Process = Process.GetProcessesByName("Ras")

            If p(0).HasExited Or p.Length = 0 Then Exit Sub

            hecras.Compute_Cancel()
            p(0).Kill()
            p(0).Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Counts lines whose first 15 characters are "River Rch &amp; RM=" in the cached steady flow
    ''' file. ArmaArchivoPerfiles writes one block of discharges after each such line, so this is
    ''' also the number of blocks it writes.
    ''' </summary>
    Public Function CuentaPuntosEntrada() As Integer
        Dim fich As New StreamReader(SteadyFlowFile)

        Dim cont As Integer = 0
        Do While fich.EndOfStream = False
            Dim linea As String
            linea = fich.ReadLine
            If Mid(linea, 1, 15) = "River Rch & RM=" Then cont += 1
        Loop
        fich.Close()
        Return cont
    End Function


    ''' <summary>
    ''' Opens the project and checks the settings, returning localized error messages; an empty list
    ''' means success. Every input check runs before the first return, so the caller sees all input
    ''' problems at once, and the geometry is only read when they all pass. The project is opened
    ''' the same way as in AbrirHECRAS, with a new controller if the current one throws.
    ''' </summary>
    Public Function Inicializa(ByVal HecRasFileName As String, ByVal newNx As Short, ByVal newNy As Short, ByVal Datum As String, ByVal newHemisferio As String, ByVal newZonaUTM As Integer, ByVal Method As String, ByVal nEscenarios As Integer) As ArrayList

        ' Cleared first, so a call that fails leaves the instance unusable until a later call
        ' succeeds.
        mvarInicializada = False

        Try
            releaseObject(hecras)

            hecras.Project_Open(HecRasFileName)
        Catch ex As Exception
            FinalreleaseObject(hecras)
            hecras = New RAS41.HECRASController
            hecras.ShowRas()
            hecras.Project_Open(HecRasFileName)
        End Try

        Dim Errors As New ArrayList

        ' The file names are cached here. PlanFile, SteadyFlowFile and the file-rewriting methods
        ' use these copies rather than the controller's current values.
        mvarTitle = hecras.CurrentProjectTitle
        mvarProject = hecras.CurrentProjectFile()
        mvarGeometry = hecras.CurrentGeomFile()
        mvarPlan = hecras.CurrentPlanFile()
        mvarFlow = hecras.CurrentSteadyFile()
        mvarUnsteadyFlow = hecras.CurrentUnSteadyFile()

        If Trim(mvarGeometry) = "" Then : Errors.Add(mvarRecursos.InexistentGeometry) : End If
        If Trim(mvarPlan) = "" Then : Errors.Add(mvarRecursos.InexistentPlan) : End If
        ' HMS runs need an unsteady flow file; every other method needs a steady one.
        If Method = "HMS" Then
            If Trim(mvarUnsteadyFlow) = "" Then : Errors.Add(mvarRecursos.InexistentFlow) : End If
        Else
            If Trim(mvarFlow) = "" Then : Errors.Add(mvarRecursos.InexistentFlow) : End If
        End If

        ' Example: newNx = 0 adds ErrorNx and keeps the old mvarNxAME; the same holds for newNy
        ' below.
        If newNx <= 0 Then
            Errors.Add(mvarRecursos.ErrorNx)
        Else
            mvarNxAME = newNx
        End If

        If newNy <= 0 Then
            Errors.Add(mvarRecursos.ErrorNy)
        Else
            mvarNyAME = newNy
        End If


        mvarNombreDatum = Datum

        ' The stored hemisphere is later matched against "Sur" or "South" in the UTM conversions,
        ' so for southern zones the South resource text has to be one of those two words.
        If Trim(newHemisferio) <> mvarRecursos.North And newHemisferio <> mvarRecursos.South Then
            Errors.Add(mvarRecursos.InvalidHemis)
        Else
            mvarHemisferio = Trim(newHemisferio)
        End If

        If IsNumeric(newZonaUTM) Then
            ' Valid UTM zones run from 1 to 60. Zone 10, the default, puts the central meridian at
            ' 6 × 10 − 183 = −123 degrees in the conversions.
            If newZonaUTM > 60 Or newZonaUTM < 1 Then
                Errors.Add(mvarRecursos.InvalidZoneUTM)
            Else
                mvarZonaUTM = newZonaUTM
            End If
        Else
            Errors.Add(mvarRecursos.InvalidZoneUTM)
        End If

        ' Returns before touching the geometry, so rejected settings never reach the controller's
        ' geometry calls.
        If Errors.Count > 0 Then
            Return Errors
        End If

        ' Fills mvarNumRios and mvarNombreRios. In the loops below, nomReach, nomSecc and seccType
        ' are overwritten on each call and only the counts are kept.
        hecras.Geometry_GetRivers(mvarNumRios, mvarNombreRios)

        mvarNumeroTotalReaches = 0
        mvarNumTotalSecciones = 0

        For contRio = 1 To mvarNumRios
            Dim reaches As Integer = 0
            hecras.Geometry_GetReaches(contRio, reaches, nomReach)

            mvarNumeroTotalReaches += reaches

            For contReach = 1 To reaches
                Dim nodes As Integer = 0
                hecras.Geometry_GetNodes(contRio, contReach, nodes, nomSecc, seccType)

                mvarNumTotalSecciones += nodes
            Next
        Next

        ' Only steady projects have entry points to count; HMS runs work from the unsteady flow
        ' file.
        If Method <> "HMS" Then
            mvarPuntosEntrada = CuentaPuntosEntrada()
        End If

        Dim arrayCreaGeom As New ArrayList

        ' CreaGeometria replaces arrayCreaGeom with its own list of self-intersecting strips, and
        ' any entry in it blocks initialization.
        mvarGeometria = CreaGeometria(arrayCreaGeom)

        ' The bounds are only computed for a geometry without strip errors; otherwise those errors
        ' are added to the returned list.
        If arrayCreaGeom.Count = 0 Then
            mvarInicializada = True

            ' Must come after setting mvarInicializada, because CalculaLimites returns without
            ' doing anything while the flag is False.
            CalculaLimites(Method, nEscenarios)

        Else
            Errors.AddRange(arrayCreaGeom)
        End If

        ' The completion message is sent at 100 percent in both cases; only the text tells success
        ' from failure.
        If Errors.Count > 0 Then
            RaiseEvent Avance(100, "Con errores en la incialización")
        Else
            RaiseEvent Avance(100, "Sin errores en la incialización")
        End If

        Return Errors

    End Function

    ''' <summary>
    ''' Runs one unsteady event out of nEscenarios and, when AMEFileName is not empty, adds its
    ''' scenario to AMETarget, which the caller opens and keeps. Events are numbered from 1, and the
    ''' call with Escenario = nEscenarios also raises the final "AME created" message.
    ''' </summary>
    Public Function EjecutarUnsteadyFlow(ByVal Escenario As Integer, ByVal nEscenarios As Integer, ByVal AMETarget As AMENormal, ByVal Datos As DatosEscenario, ByVal md As WELTEZO.MetadatosCAPRA.MetaDatosCAPRA, Optional ByVal AMEFileName As String = "", Optional ByVal NomFileLog As String = "") As ArrayList

        Dim Errors As New ArrayList

        ' mvarDatosAME starts as an empty array with upper bound −1, so the first call always
        ' resizes it. ReDim without Preserve empties the array, so a call with a different
        ' nEscenarios discards the data stored by earlier calls.
        If mvarDatosAME Is Nothing Then
            ReDim mvarDatosAME(nEscenarios)
        Else
            If UBound(mvarDatosAME) <> nEscenarios Then
                ReDim mvarDatosAME(nEscenarios)
            End If
        End If
        ' Stored before the initialization check, so the event data is kept even when the call
        ' returns an error.
        mvarDatosAME(Escenario) = Datos

        If Not mvarInicializada Then
            Errors.Add(mvarRecursos.ProjectNotInitiated)
            Return Errors
        End If

        RaiseEvent Avance(Escenario - 1, mvarRecursos.LabelHECRASBegins & " (" & mvarRecursos.Scenario & " " & Escenario & "/" & nEscenarios & ")")

        ' Errors from the run stop the call before any result is read.
        Errors = Ejecutar(NomFileLog)

        If Errors.Count > 0 Then Return Errors

        ' AMEFileName is only tested for being empty on this path; the scenario goes into the
        ' already open AMETarget.
        Errors = ExtraeResultadosUnsteady(Escenario, nEscenarios, AMEFileName, AMETarget, md)

        Return Errors

    End Function

    ''' <summary>
    ''' Runs the current steady plan and writes one scenario per profile to AMEFileName.
    ''' ArmaArchivoPerfiles must have been called first, because ExtraeResultados reads the name,
    ''' frequency and discharge of each profile from mvarDatosAME by profile number.
    ''' </summary>
    Public Function EjecutarSteadyFlow(ByVal md As WELTEZO.MetadatosCAPRA.MetaDatosCAPRA, Optional ByVal AMEFileName As String = "", Optional ByVal NomFileLog As String = "") As ArrayList

        Dim Errors As New ArrayList

        If Not mvarInicializada Then
            Errors.Add(mvarRecursos.ProjectNotInitiated)
            Return Errors
        End If

        RaiseEvent Avance(0, mvarRecursos.LabelHECRASBegins)

        ' The end-of-run progress message is raised even when the run failed.
        Errors = Ejecutar(NomFileLog)

        RaiseEvent Avance(100, mvarRecursos.LabelHECRASEnds)

        If Errors.Count > 0 Then Return Errors

        ' With an empty AMEFileName the results are only kept in mvarGeometria and no file is
        ' written.
        Errors = ExtraeResultados(AMEFileName, md)


        Return Errors

    End Function

    ''' <summary>
    ''' Releases the controller, kills ras processes whose main module path contains the shown
    ''' folder fragment, and forces collections, twice over. obj is passed by value, so setting it
    ''' to Nothing does not clear the caller's field; the callers assign a new controller right
    ''' afterwards.
    ''' </summary>
    Private Sub FinalreleaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Two collect-and-wait rounds let the finalizers of released COM wrappers run before
            ' the processes are looked up.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try

        ' Only processes whose main module path contains the folder fragment are killed, and kill
        ' failures are ignored. The same scan runs a second time after another round of
        ' collections.
        Dim p() As Process = Process.GetProcessesByName("ras")
        For i As Integer = 0 To p.Length - 1
            If InStr(p(i).MainModule.FileName, "\4.1.0\ras.exe") > 0 Then
                Try
                    p(i).Kill()
                Catch ex As Exception

                End Try
            End If
        Next

        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()

        p = Process.GetProcessesByName("ras")
        For i As Integer = 0 To p.Length - 1
            If InStr(p(i).MainModule.FileName, "\4.1.0\ras.exe") > 0 Then
                Try
                    p(i).Kill()
                Catch ex As Exception

                End Try
            End If
        Next

        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()

    End Sub

    ''' <summary>
    ''' Runs two full collection and finalizer passes to free stray COM wrappers; the object passed
    ''' in is neither released nor changed.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Runs the current plan and returns localized messages, empty on success. A controller that
    ''' throws on a simple property read is replaced first; the project is then reopened from the
    ''' cached ProjectFile before computing.
    ''' </summary>
    Private Function Ejecutar(ByVal NomFileLog As String) As ArrayList
        Dim Errors As New ArrayList
        Dim Result As Boolean

        Try
            releaseObject(hecras)
            ' Cheap property read used only to test that the controller still answers.
            Dim val = hecras.SteadyFlow_nProfile
        Catch ex As Exception
            FinalreleaseObject(hecras)
            hecras = New RAS41.HECRASController
            hecras.ShowRas()
            releaseObject(hecras)
        End Try

        ' The monitor runs at below-normal priority only while Compute_CurrentPlan blocks, and is
        ' killed as soon as the call returns or throws.
        Dim ModuloMonitoreo As Process = Process.Start(AppDomain.CurrentDomain.BaseDirectory & "MonitorSOLRIDOR.exe", "/TMR 30 /LOG " & Chr(34) & NomFileLog & Chr(34))
        ModuloMonitoreo.PriorityClass = ProcessPriorityClass.BelowNormal

        Try
            releaseObject(hecras)
            hecras.ShowRas()
            ' Reopening the project makes the controller load the plan and flow files as they are
            ' on disk, after any rewrite by ArmaArchivoPerfiles or ArmaArchivosUnsteady.
            hecras.Project_Open(ProjectFile)

            ' mcomp receives the controller's messages for the run; on failure they are appended
            ' to the returned errors after ErrorSteadyFlowAnalysis.
            Result = hecras.Compute_CurrentPlan(1, mcomp)
        Finally
            ModuloMonitoreo.Kill()
        End Try

        ' A failed run kills the ras process and releases the controller. hecras still holds the
        ' released reference, so the next Ejecutar or open call throws on it and creates a new
        ' controller.
        If Not Result Then
            hecras.ShowRas()
            Errors.Add(mvarRecursos.ErrorSteadyFlowAnalysis)
            Errors.AddRange(mcomp)
            CerrarHECRAS()
            FinalreleaseObject(hecras)
        End If

        Return Errors
    End Function

    ''' <summary>
    ''' Reads the results of event Escenario for every reach and stores depths, plus per-time depths
    ''' when residence time is requested, in mvarGeometria. If AMEFileName is not empty it then
    ''' builds the grids for md's intensities and adds one scenario to AMETarget; NumeroTiempos from
    ''' the controller sizes the per-time arrays and is passed on to the residence-time grid.
    ''' </summary>
    Private Function ExtraeResultadosUnsteady(ByVal Escenario As Integer, ByVal nEscenarios As Integer, ByVal AMEFileName As String, ByVal AMETarget As AMENormal, ByVal md As WELTEZO.MetadatosCAPRA.MetaDatosCAPRA) As ArrayList

        Dim NumeroTiempos As Integer
        Dim total As Integer

        Dim Errors As New ArrayList

        ' indexEmpty is the last node without section points and contEmpty the number of such
        ' nodes since the last complete node; together they let a strip join the last complete
        ' node to the next one across a gap.
        Dim indexEmpty As Integer = 0
        Dim contEmpty As Integer = 0

        RaiseEvent Avance(Escenario - 1, mvarRecursos.LabelExtractingResults & " (" & mvarRecursos.Scenario & " " & Escenario & "/" & nEscenarios & ")")

        ' The loops follow the controller's counts while mvarGeometria is indexed the same way, so
        ' the geometry in the controller must not have changed since Inicializa built the tree.
        For contRio = 1 To hecras.Geometry.nRiver

            For contReach = 1 To hecras.Geometry.nReach(contRio)

                hecras.Geometry.nNode(contRio, contReach)

                For contNodo = 1 To hecras.Geometry.nNode(contRio, contReach)

                    ' Nodes without XS_xyz had no station-elevation data in CreaGeometria and get
                    ' no points, no strip and no results.
                    If mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).XS_xyz Is Nothing Then
                        indexEmpty = contNodo
                        contEmpty += 1
                    Else

                        ' Points and strips are rebuilt from LinePoint and Stat_Elev on every
                        ' extraction, the same way CreaGeometria built them.
                        mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).XS_xyz = ArmaXYZ(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).LinePoint, mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).Stat_Elev)
                        mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).XS_pt = ArmaXYZ_PT(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).XS_xyz)

                        If (contNodo > 1) Then
                            Dim ErrorPtos As String = ""

                            ' Example: nodes 1 and 2 complete, 3 and 4 empty, 5 complete. At node
                            ' 5 indexEmpty is 4 and contEmpty 2, so the strip is stored on node 5
                            ' − 2 − 1 = 2 and joins nodes 2 and 5.
                            If indexEmpty = contNodo - 1 Then
                                mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo - contEmpty - 1).RS_Polygono = ArmaPoligono(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo - contEmpty - 1).XS_pt, mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).XS_pt)

                                If mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo - contEmpty - 1).RS_Polygono.IsComplex(ErrorPtos) Then
                                    ' Here a self-intersecting strip only shows a message box; it
                                    ' is not added to the returned errors.
                                    MsgBox(ErrorPtos, MsgBoxStyle.OkOnly, mvarRecursos((contNodo - contEmpty - 1).ToString))
                                End If
                            Else
                                mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo - 1).RS_Polygono = ArmaPoligono(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo - 1).XS_pt, mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).XS_pt)

                                If mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo - 1).RS_Polygono.IsComplex(ErrorPtos) Then
                                    MsgBox(ErrorPtos, MsgBoxStyle.OkOnly, mvarRecursos((contNodo - 1).ToString))
                                End If
                            End If

                        End If

                        ' Perfil and EscenarioUnsteady get at least nEscenarios + 1 slots. ReDim
                        ' without Preserve clears the earlier events whenever one of these arrays
                        ' has to grow.
                        If mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).Perfil Is Nothing Then
                            ReDim mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).Perfil(nEscenarios)
                        Else
                            If UBound(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).Perfil) < nEscenarios Then
                                ReDim mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).Perfil(nEscenarios)
                            End If
                        End If

                        If mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).EscenarioUnsteady Is Nothing Then
                            ReDim mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).EscenarioUnsteady(nEscenarios)
                        Else
                            If UBound(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).EscenarioUnsteady) < nEscenarios Then
                                ReDim mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).EscenarioUnsteady(nEscenarios)
                            End If
                        End If

                        ' NumeroTiempos is the number of profiles, the maximum first and then the
                        ' output times. It sizes the per-time results and is later passed as
                        ' nTiempos for the residence-time grid.
                        hecras.Output_GetProfiles(NumeroTiempos, UnsteadyProfiles)

                        ' Slots 0 to NumeroTiempos, so times are used from 1. The array is
                        ' recreated on every call, which clears times stored for this event by a
                        ' previous call.
                        ReDim mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).EscenarioUnsteady(Escenario).TiempoUnsteady(NumeroTiempos)
                        ' A complete node ends the gap, so the next strip joins consecutive nodes
                        ' again.
                        contEmpty = 0

                    End If
                Next

                ' Test reads of the output codes that ArmaTirantesUnsteady later reads into
                ' CotaAgua, Tirante and VelMedia. A failure here ends extraction for the whole
                ' event with an error and closes the ras process.
                Try
                    hecras.Output_ReachOutput(contRio, contReach, 1, 2, total, Letreros, Distancia, CotaAgua)
                    hecras.Output_ReachOutput(contRio, contReach, 1, 4, total, Letreros, Distancia, CotaAgua)
                    hecras.Output_ReachOutput(contRio, contReach, 1, 23, total, Letreros, Distancia, CotaAgua)

                Catch ex As Exception
                    Errors.Add(mvarRecursos.ErrorExtractingResults)
                    CerrarHECRAS()
                    Return Errors
                End Try

                ' Per-time depths are only built when one of md's intensities is described exactly
                ' as "Residence time of the flood" after trimming, since CreaMallaTiempoResid is
                ' the only reader of them.
                Dim FindTimeVariable As Boolean = False
                For l = 0 To UBound(md.mvarIntensidades)
                    If Trim(md.mvarIntensidades(l).Descripcion) = "Residence time of the flood" Then FindTimeVariable = True
                Next

                ' ArmaTirantesUnsteady runs in both branches; it fills Perfil(Escenario), which
                ' the depth and velocity grids read.
                If FindTimeVariable Then
                    mvarGeometria = ArmaTirantesUnsteady(contRio, contReach, Escenario, mvarGeometria)
                    mvarGeometria = ArmaTirantesUnsteadyTiempo(contRio, contReach, Escenario, NumeroTiempos, mvarGeometria)
                Else
                    mvarGeometria = ArmaTirantesUnsteady(contRio, contReach, Escenario, mvarGeometria)
                End If

                RaiseEvent Avance(Escenario - 1, mvarRecursos.LabelExtractingResultsEnds & " (" & mvarRecursos.Scenario & " " & Escenario & "/" & nEscenarios & ")")

            Next

        Next

        RaiseEvent Avance(Escenario - 1, mvarRecursos.LabelExtractingResultsEnds & " (" & mvarRecursos.Scenario & " " & Escenario & "/" & nEscenarios & ")")

        ' Without an output file name the results stay in mvarGeometria and no grid is built.
        If AMEFileName = "" Then Return Errors

        ' md.NumInt is the number of intensities per scenario. With one, the grid is chosen by the
        ' trimmed description of the first intensity; with three, depth, velocity and residence
        ' time are always built in that order.
        Select Case md.NumInt

            Case 1

                Dim GridTirante As New ModGRN(TipoVariable.Z_var)

                If Trim(md.mvarIntensidades(0).Descripcion) = "Flood depth" Then
                    GridTirante = CreaMalla(Escenario, mvarGeometria)
                ElseIf Trim(md.mvarIntensidades(0).Descripcion) = "Flow mean velocity" Then
                    GridTirante = CreaMallaVelMedia(Escenario, mvarGeometria)
                ElseIf Trim(md.mvarIntensidades(0).Descripcion) = "Residence time of the flood" Then
                    GridTirante = CreaMallaTiempoResid(Escenario, NumeroTiempos, mvarGeometria)
                End If

                ' Only the grid header is moved to degrees; the cell values stay as they were
                ' interpolated in UTM.
                GridTirante = GRN_UTMaGeo(GridTirante)

                ' Name and frequency come from the data stored for this event by
                ' EjecutarUnsteadyFlow.
                Dim esc As EscenarioNormal = ArmaEscenario1(mvarDatosAME(Escenario).Nombre, mvarDatosAME(Escenario).Frec, GridTirante)

                AMETarget.AddScenario(esc)

            ' With two intensities the needed grids are built by description. If the first is
            ' "Flood depth", the second picks velocity or residence time; otherwise velocity and
            ' residence time are paired in that order.
            Case 2
                Dim Grid1 As New ModGRN(TipoVariable.Z_var)
                Dim Grid2 As New ModGRN(TipoVariable.Z_var)
                Dim Grid3 As New ModGRN(TipoVariable.Z_var)

                If Trim(md.mvarIntensidades(0).Descripcion) = "Flood depth" Or Trim(md.mvarIntensidades(1).Descripcion) = "Flood depth" Then Grid1 = CreaMalla(Escenario, mvarGeometria)
                If Trim(md.mvarIntensidades(0).Descripcion) = "Flow mean velocity" Or Trim(md.mvarIntensidades(1).Descripcion) = "Flow mean velocity" Then Grid2 = CreaMallaVelMedia(Escenario, mvarGeometria)
                If Trim(md.mvarIntensidades(0).Descripcion) = "Residence time of the flood" Or Trim(md.mvarIntensidades(1).Descripcion) = "Residence time of the flood" Then Grid3 = CreaMallaTiempoResid(Escenario, NumeroTiempos, mvarGeometria)

                Grid1 = GRN_UTMaGeo(Grid1)
                Grid2 = GRN_UTMaGeo(Grid2)
                Grid3 = GRN_UTMaGeo(Grid3)

                Dim esc2 As EscenarioNormal = Nothing


                If Trim(md.mvarIntensidades(0).Descripcion) = "Flood depth" Then


                    If Trim(md.mvarIntensidades(1).Descripcion) = "Flow mean velocity" Then

                        esc2 = ArmaEscenario2(mvarDatosAME(Escenario).Nombre, mvarDatosAME(Escenario).Frec, Grid1, Grid2)

                    ElseIf Trim(md.mvarIntensidades(1).Descripcion) = "Residence time of the flood" Then

                        esc2 = ArmaEscenario2(mvarDatosAME(Escenario).Nombre, mvarDatosAME(Escenario).Frec, Grid1, Grid3)

                    End If


                Else

                    esc2 = ArmaEscenario2(mvarDatosAME(Escenario).Nombre, mvarDatosAME(Escenario).Frec, Grid2, Grid3)

                End If

                AMETarget.AddScenario(esc2)

            ' With three intensities the descriptions are not checked; all three grids are built
            ' and passed in a fixed order.
            Case 3
                Dim Grid1 As New ModGRN(TipoVariable.Z_var)
                Dim Grid2 As New ModGRN(TipoVariable.Z_var)
                Dim Grid3 As New ModGRN(TipoVariable.Z_var)

                Grid1 = CreaMalla(Escenario, mvarGeometria)
                Grid2 = CreaMallaVelMedia(Escenario, mvarGeometria)
                Grid3 = CreaMallaTiempoResid(Escenario, NumeroTiempos, mvarGeometria)


                Grid1 = GRN_UTMaGeo(Grid1)
                Grid2 = GRN_UTMaGeo(Grid2)
                Grid3 = GRN_UTMaGeo(Grid3)

                Dim esc3 As EscenarioNormal = ArmaEscenario3(mvarDatosAME(Escenario).Nombre, mvarDatosAME(Escenario).Frec, Grid1, Grid2, Grid3)
                AMETarget.AddScenario(esc3)

        End Select


        ' AMETarget is not closed here; only the final progress message is raised after the last
        ' event.
        If Escenario = nEscenarios Then

            RaiseEvent Avance(nEscenarios, mvarRecursos.LabelAMECreated)

        End If

        Return Errors

    End Function

    ''' <summary>
    ''' Steady counterpart: reads every profile of every reach, then writes one scenario per profile
    ''' to a new file at AMEFileName, opened and closed here. mvarDatosAME must hold entries
    ''' 1..nTotalProfiles, as set by ArmaArchivoPerfiles.
    ''' </summary>
    Private Function ExtraeResultados(ByVal AMEFileName As String, ByVal md As WELTEZO.MetadatosCAPRA.MetaDatosCAPRA) As ArrayList

        Dim total As Integer

        Dim Errors As New ArrayList

        ' Profile count from the controller. Each node's Perfil array gets this many slots plus
        ' slot 0.
        Dim nTotalProfiles As Integer = hecras.SteadyFlow_nProfile

        Dim indexEmpty As Integer = 0
        Dim contEmpty As Integer = 0

        RaiseEvent Avance(0, mvarRecursos.LabelExtractingResults)

        For contRio = 1 To hecras.Geometry.nRiver

            For contReach = 1 To hecras.Geometry.nReach(contRio)

                For contNodo = 1 To hecras.Geometry.nNode(contRio, contReach)

                    ' Same gap handling as in the unsteady extraction: a strip crosses empty nodes
                    ' to join the last complete node to the next one.
                    If mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).XS_xyz Is Nothing Then
                        indexEmpty = contNodo
                        contEmpty += 1
                    Else

                        mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).XS_xyz = ArmaXYZ(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).LinePoint, mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).Stat_Elev)
                        mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).XS_pt = ArmaXYZ_PT(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).XS_xyz)

                        If (contNodo > 1) Then
                            Dim ErrorPtos As String = ""

                            If indexEmpty = contNodo - 1 Then
                                mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo - contEmpty - 1).RS_Polygono = ArmaPoligono(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo - contEmpty - 1).XS_pt, mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).XS_pt)

                                If mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo - contEmpty - 1).RS_Polygono.IsComplex(ErrorPtos) Then
                                    MsgBox(ErrorPtos, MsgBoxStyle.OkOnly, mvarRecursos((contNodo - contEmpty - 1).ToString))
                                End If
                            Else
                                mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo - 1).RS_Polygono = ArmaPoligono(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo - 1).XS_pt, mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).XS_pt)

                                If mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo - 1).RS_Polygono.IsComplex(ErrorPtos) Then
                                    MsgBox(ErrorPtos, MsgBoxStyle.OkOnly, mvarRecursos((contNodo - 1).ToString))
                                End If
                            End If

                        End If

                        ' A fresh array on each extraction, so results of earlier runs are
                        ' dropped; slots 1 to nTotalProfiles are then filled by ArmaTirantes.
                        mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).Perfil = New RSResults(nTotalProfiles) {}

                        contEmpty = 0

                    End If
                Next

                For contPerfil = 1 To nTotalProfiles

                    ' These three reads only test that the profile can be read; ArmaTirantes reads
                    ' the same codes again together with the levee data. A failure closes the ras
                    ' process and ends the whole extraction.
                    Try
                        hecras.Output_ReachOutput(contRio, contReach, contPerfil, 2, total, Letreros, Distancia, CotaAgua)
                        hecras.Output_ReachOutput(contRio, contReach, contPerfil, 4, total, Letreros, Distancia, CotaAgua)
                        hecras.Output_ReachOutput(contRio, contReach, contPerfil, 23, total, Letreros, Distancia, CotaAgua)

                    Catch ex As Exception
                        Errors.Add(mvarRecursos.ErrorExtractingResults)
                        CerrarHECRAS()
                        Return Errors
                    End Try

                    ' ArmaTirantes fills Perfil(contPerfil) for every complete node of this reach.
                    mvarGeometria = ArmaTirantes(contRio, contReach, contPerfil, mvarGeometria)
                Next

            Next

        Next

        RaiseEvent Avance(100, mvarRecursos.LabelExtractingResultsEnds)

        ' With an empty file name the per-profile results stay in mvarGeometria and no AME file is
        ' created.
        If AMEFileName = "" Then Return Errors

        Dim amehecras As AMENormal
        ' Each scenario carries md.NumInt intensities with two grids each, matching the value grid
        ' and the 0.4 × |value| grid built by ArmaEscenario1 and ArmaEscenario2.
        amehecras = New AMENormal(TipoAmenaza.Hidrogeologica, md.NumInt, 2, TipoDistribucion.Unvovariada, TipoVariable.Z_var, md)
        amehecras.OpenWrite(AMEFileName)

        For conta = 1 To nTotalProfiles

            Select Case md.NumInt
                Case 1
                    Dim GridTirante As New ModGRN(TipoVariable.Z_var)

                    ' A profile whose discharge is 0 or less gets an all-zero 2 × 2 grid over the
                    ' bounds instead of an interpolated one.
                    If mvarDatosAME(conta).Gasto <= 0 Then
                        GridTirante = CreaGRDCero(Limites(False))
                    ElseIf Trim(md.mvarIntensidades(0).Descripcion) = "Flood depth" Then
                        GridTirante = CreaMalla(conta, mvarGeometria)
                    ElseIf Trim(md.mvarIntensidades(0).Descripcion) = "Flow mean velocity" Then
                        GridTirante = CreaMallaVelMedia(conta, mvarGeometria)
                    End If

                    GridTirante = GRN_UTMaGeo(GridTirante)

                    Dim esc As EscenarioNormal = ArmaEscenario1(mvarDatosAME(conta).Nombre, mvarDatosAME(conta).Frec, GridTirante)

                    amehecras.AddScenario(esc)

                ' With two intensities the steady path always pairs depth then velocity, whatever
                ' their descriptions say.
                Case 2
                    Dim GridTirante As New ModGRN(TipoVariable.Z_var)
                    Dim GridVelMedia As New ModGRN(TipoVariable.Z_var)

                    If mvarDatosAME(conta).Gasto <= 0 Then
                        GridTirante = CreaGRDCero(Limites(False))
                        GridVelMedia = CreaGRDCero(Limites(False))
                    Else
                        GridTirante = CreaMalla(conta, mvarGeometria)
                        GridVelMedia = CreaMallaVelMedia(conta, mvarGeometria)
                    End If

                    GridTirante = GRN_UTMaGeo(GridTirante)
                    GridVelMedia = GRN_UTMaGeo(GridVelMedia)

                    Dim esc2 As EscenarioNormal = ArmaEscenario2(mvarDatosAME(conta).Nombre, mvarDatosAME(conta).Frec, GridTirante, GridVelMedia)
                    amehecras.AddScenario(esc2)

            End Select

            ' Example: profile 3 of 4 reports 75 percent.
            RaiseEvent Avance(conta / nTotalProfiles * 100, mvarRecursos.LabelCreatingScenario & conta)

        Next

        ' The AME file is opened and closed within this call, unlike the unsteady path, which
        ' writes to a target the caller keeps open.
        amehecras.Close()

        RaiseEvent Avance(100, mvarRecursos.LabelAMECreated)

        Return Errors

    End Function

    ''' <summary>
    ''' Prepares an HMS-driven run with one inflow: rewrites the plan so all run stages are switched
    ''' on with the given end of simulation, then rewrites the unsteady flow file so the boundary
    ''' block found for the first node of river 1, reach 1 reads its hydrograph from
    ''' ResultHMSDSSFile and ResultHMSDSSPath. Both files are read whole and then overwritten in
    ''' place.
    ''' </summary>
    Public Sub ArmaArchivosUnsteady(ByVal ResultHMSDSSFile As String, ByVal ResultHMSDSSPath As String, ByVal DiaFin As Integer, ByVal MesFin As String, ByVal HoraFin As String)
        Dim nombreper As String = mvarPlan

        ' The whole plan is read into memory first, because the same path is then opened for
        ' writing.
        Dim fichent As New StreamReader(nombreper)
        Dim colent As New ArrayList

        Do While fichent.EndOfStream = False
            colent.Add(fichent.ReadLine)
        Loop

        fichent.Close()

        ' Listed English month names become the three-letter upper-case codes written into the
        ' date field; any other text is written as given.
        Select Case MesFin
            Case Is = "February"
                MesFin = "FEB"
            Case Is = "March"
                MesFin = "MAR"
            Case Is = "April"
                MesFin = "APR"
            Case Is = "May"
                MesFin = "MAY"
            Case Is = "June"
                MesFin = "JUN"
            Case Is = "July"
                MesFin = "JUL"
            Case Is = "August"
                MesFin = "AUG"
            Case Is = "September"
                MesFin = "SEP"
            Case Is = "October"
                MesFin = "OCT"
            Case Is = "November"
                MesFin = "NOV"
            Case Is = "December"
                MesFin = "DEC"
        End Select

        ' Opened only after the reader is closed; creating the writer truncates the plan file.
        Dim fichsal As New StreamWriter(nombreper)

        For contdefi = 0 To colent.Count - 1
            ' The start of the simulation window is fixed by the literal; only the end day, month
            ' and hour vary. Example: DiaFin 7 and MesFin "March" end with 07MAR, then the fixed
            ' year and HoraFin; a day of 10 or more is written without padding.
            If Mid(colent.Item(contdefi), 1, 15) = "Simulation Date" Then
                If DiaFin < 10 Then
                    colent.Item(contdefi) = "Simulation Date=01FEB2014,01:00,0" & DiaFin & MesFin & "2014" & "," & HoraFin
                Else
                    colent.Item(contdefi) = "Simulation Date=01FEB2014,01:00," & DiaFin & MesFin & "2014" & "," & HoraFin
                End If
            ElseIf Mid(colent.Item(contdefi), 1, 8) = "Run HTab" Then
                colent.Item(contdefi) = "Run HTab= 1 "
            ElseIf Mid(colent.Item(contdefi), 1, 8) = "Run UNet" Then
                colent.Item(contdefi) = "Run UNet= 1 "
            ElseIf Mid(colent.Item(contdefi), 1, 15) = "Run PostProcess" Then
                colent.Item(contdefi) = "Run PostProcess= 1 "
            End If

            fichsal.WriteLine(colent.Item(contdefi))
        Next

        fichsal.Close()

        ' Buscamos contorno aguas arriba y aguas abajo

        Dim fichcntr As New StreamReader(mvarUnsteadyFlow)
        Dim colcntr As New ArrayList

        Do While fichcntr.EndOfStream = False
            colcntr.Add(fichcntr.ReadLine)
        Loop

        fichcntr.Close()

        Dim nnodos As Integer
        Dim Datum As Array = Nothing
        Dim DatumRS As Array = Nothing

        ' Only the node names are used here: the name at index 1 for river 1, reach 1 is the
        ' station looked for in the flow file.
        hecras.Geometry_GetNodes(1, 1, nnodos, Datum, DatumRS)

        Dim nombredatum As String = Trim(Datum.GetValue(1))

        Dim nd As Integer = 0
        Dim CondFrontera As Integer = 0
        Dim cont As Boolean = False
        Dim i As Integer = 1

        Dim DSS As Integer = 0
        Dim despues As Integer = 0

        ' nd becomes the 1-based number of the first line whose columns 53 to 60, trimmed, equal
        ' that station name.
        Do While i < colcntr.Count And cont = False
            If Trim(Mid(colcntr.Item(i - 1), 53, 8)) = nombredatum Then
                nd = i
                cont = True
            End If
            i += 1
        Loop

        i = nd + 1
        cont = False
        ' CondFrontera becomes the number of the line just before the next "Boundary Location="
        ' after nd, so lines nd to CondFrontera form the block rewritten below.
        Do While i < colcntr.Count And cont = False
            If Mid(colcntr.Item(i - 1), 1, 18) = "Boundary Location=" Then
                CondFrontera = i - 1
                cont = True
            End If
            i += 1
        Loop

        ' Without the station's boundary there is nothing to rewrite, and the file stays as it is.
        If nd = 0 Then Throw New InvalidDataException(mvarUnsteadyFlow & ": no boundary at river station " & nombredatum)

        ' The flow file is only truncated after the block has been located.
        Dim fich2 As New StreamWriter(mvarUnsteadyFlow)

        ' Lines before the block are copied unchanged.
        For j = 1 To nd - 1
            fich2.WriteLine(colcntr.Item(j - 1))
        Next

        i = nd
        cont = False
        DSS = 0
        Do While Not cont And i <= CondFrontera
            If Mid(colcntr.Item(i - 1), 1, 3) = "DSS" Then
                ' DSS is the line just before the block's first line starting with "DSS".
                ' If there is none it stays 0, and the copy loop below writes nothing.
                DSS = i - 1
                cont = True
            End If
            i += 1
        Loop

        For j = nd To DSS
            If Mid(colcntr.Item(j - 1), 1, 16) = "Flow Hydrograph=" Then
                fich2.WriteLine("Flow Hydrograph= 0 ")
            Else
                fich2.WriteLine(colcntr.Item(j - 1))
            End If
        Next

        ' These lines replace the block's own DSS settings with the given file and path and switch
        ' DSS use on.
        fich2.WriteLine("DSS File=" & ResultHMSDSSFile)
        fich2.WriteLine("DSS Path=" & ResultHMSDSSPath)
        fich2.WriteLine("Use DSS=True")
        fich2.WriteLine("CWMS InputPosition= 0 ")
        fich2.WriteLine("Use Fixed Start Time=False")

        cont = False
        i = DSS + 1
        Do While Not cont And i <= CondFrontera
            If Mid(colcntr.Item(i - 1), 1, 22) = "Fixed Start Date/Time=" Then
                despues = i
                cont = True
            End If
            i += 1
        Loop

        ' Copies from the fixed-start line to the end of the block.
        For j = despues To CondFrontera
            fich2.WriteLine(colcntr.Item(j - 1))
        Next

        ' Everything after the block is copied unchanged.
        For j = CondFrontera + 1 To colcntr.Count
            fich2.WriteLine(colcntr.Item(j - 1))
        Next

        fich2.Close()


    End Sub

    ''' <summary>
    ''' Multi-inflow variant: rewrites the plan as ArmaArchivosUnsteady does, then rewrites every
    ''' boundary block of the unsteady flow file, pointing the blocks named in row 0 of
    ''' MatrizResultHMSDSSPath at the DSS path in row 1 of the same column and copying all other
    ''' blocks as they are. Names must be given in the order their boundaries appear in the file.
    ''' </summary>
    Public Sub ArmaArchivosUnsteady2oMASEntradas(ByVal ResultHMSDSSFile As String, ByVal MatrizResultHMSDSSPath As String(,), ByVal DiaFin As Integer, ByVal MesFin As String, ByVal HoraFin As String)
        Dim nombreper As String = mvarPlan

        Dim fichent As New StreamReader(nombreper)
        Dim colent As New ArrayList

        Do While fichent.EndOfStream = False
            colent.Add(fichent.ReadLine)
        Loop

        fichent.Close()

        Select Case MesFin
            Case Is = "February"
                MesFin = "FEB"
            Case Is = "March"
                MesFin = "MAR"
            Case Is = "April"
                MesFin = "APR"
            Case Is = "May"
                MesFin = "MAY"
            Case Is = "June"
                MesFin = "JUN"
            Case Is = "July"
                MesFin = "JUL"
            Case Is = "August"
                MesFin = "AUG"
            Case Is = "September"
                MesFin = "SEP"
            Case Is = "October"
                MesFin = "OCT"
            Case Is = "November"
                MesFin = "NOV"
            Case Is = "December"
                MesFin = "DEC"
        End Select

        Dim fichsal As New StreamWriter(nombreper)

        For contdefi = 0 To colent.Count - 1
            If Mid(colent.Item(contdefi), 1, 15) = "Simulation Date" Then
                If DiaFin < 10 Then
                    colent.Item(contdefi) = "Simulation Date=01FEB2014,01:00,0" & DiaFin & MesFin & "2014" & "," & HoraFin
                Else
                    colent.Item(contdefi) = "Simulation Date=01FEB2014,01:00," & DiaFin & MesFin & "2014" & "," & HoraFin
                End If
            ElseIf Mid(colent.Item(contdefi), 1, 8) = "Run HTab" Then
                colent.Item(contdefi) = "Run HTab= 1 "
            ElseIf Mid(colent.Item(contdefi), 1, 8) = "Run UNet" Then
                colent.Item(contdefi) = "Run UNet= 1 "
            ElseIf Mid(colent.Item(contdefi), 1, 15) = "Run PostProcess" Then
                colent.Item(contdefi) = "Run PostProcess= 1 "
            End If

            fichsal.WriteLine(colent.Item(contdefi))
        Next

        fichsal.Close()

        ' Buscamos contorno aguas arriba y aguas abajo

        Dim fichcntr As New StreamReader(mvarUnsteadyFlow)
        Dim colcntr As New ArrayList

        Do While fichcntr.EndOfStream = False
            colcntr.Add(fichcntr.ReadLine)
        Loop

        fichcntr.Close()

        Dim nnodos As Integer
        Dim Datum As Array = Nothing
        Dim DatumRS As Array = Nothing

        Dim colnombredatum As New ArrayList

        Dim DSS As Integer = 0
        Dim despues As Integer = 0


        ' Collects the first node name of each river's first reach.
        For contRio = 1 To hecras.Geometry.nRiver

            Datum = Nothing
            hecras.Geometry_GetNodes(contRio, 1, nnodos, Datum, DatumRS)

            colnombredatum.Add(Trim(Datum.GetValue(1)))
        Next

        ' Poner todos los contornos aguas arriba y aguas abajo
        ' capturar los que tienen FIJA/NO FIJA y bucle para ir poniendo las condiciones de contorno.

        Dim MatrizContornos(,) As String = New String(1, 0) {}
        ' MatrizContornos row 0 holds the 1-based line number of each "Boundary Location=" line,
        ' row 1 whether that block is copied ("Fija") or redirected to DSS ("NoFija"). ReDim
        ' Preserve adds one column per boundary found.
        Dim i As Integer = 1
        Dim rangofijos As Integer = 1
        Dim contname As Integer = 1

        For i = 1 To colcntr.Count
            If Mid(colcntr.Item(i - 1), 1, 18) = "Boundary Location=" Then
                ReDim Preserve MatrizContornos(1, rangofijos - 1)
                MatrizContornos(0, rangofijos - 1) = i
                ' Length of a 2 × n array is 2n, so this is true while unmatched names remain.
                ' Example with n = 2: contname 1 and 2 pass (4 > 1, 4 > 3), contname 3 fails (4 >
                ' 5), and every later boundary is Fija.
                If MatrizResultHMSDSSPath.Length > (contname * 2) - 1 Then
                    ' Columns 19 to 68 of the boundary line are the same text
                    ' CreaListaPtosEntradaCaudal collects, so names taken from that list match
                    ' here. Only the next expected name is compared, so a name given out of file
                    ' order leaves the later ones unmatched.
                    If Mid(colcntr.Item(i - 1), 19, 50) = MatrizResultHMSDSSPath(0, contname - 1) Then
                        MatrizContornos(1, rangofijos - 1) = "NoFija"
                        contname += 1
                    Else
                        MatrizContornos(1, rangofijos - 1) = "Fija"
                    End If
                Else
                    MatrizContornos(1, rangofijos - 1) = "Fija"
                End If
                rangofijos += 1
            End If
        Next


        Dim fich2 As New StreamWriter(mvarUnsteadyFlow)

        Dim PrimeraLinea As Integer = 0
        Dim UltimaLinea As Integer = 0
        Dim nFijas As Integer = 0
        Dim cont1RS As Boolean = True
        Dim contfich As Integer = 4

        fich2.WriteLine(colcntr.Item(0))
        fich2.WriteLine(colcntr.Item(1))
        fich2.WriteLine(colcntr.Item(2))

        PrimeraLinea = 0
        Do While cont1RS = True
            If Mid(colcntr.Item(contfich - 1), 1, 17) = "Initial Flow Loc=" Then
                fich2.WriteLine(colcntr.Item(contfich - 1))
                contfich += 1
            Else
                cont1RS = False
            End If
        Loop

        ' Each block runs from its boundary line to the line before the next boundary, or to the
        ' end of the file for the last block.
        For fijos = 1 To MatrizContornos.GetLength(1)


            PrimeraLinea = MatrizContornos(0, fijos - 1)

            If fijos < MatrizContornos.GetLength(1) Then
                UltimaLinea = MatrizContornos(0, fijos) - 1
            ElseIf fijos = MatrizContornos.GetLength(1) Then
                UltimaLinea = colcntr.Count
            End If

            ' nFijas counts the copied blocks so far, which turns the block number into the index
            ' of the matching DSS path.
            If MatrizContornos(1, fijos - 1) = "Fija" Then
                nFijas += 1 'para recuperar nombres DSS
                For j = PrimeraLinea To UltimaLinea
                    fich2.WriteLine(colcntr.Item(j - 1))
                Next

            ElseIf MatrizContornos(1, fijos - 1) = "NoFija" Then
                ' A NoFija block is rewritten as the single block is in ArmaArchivosUnsteady,
                ' searching for the DSS and fixed-start lines only within this block.
                Dim cont As Boolean = False
                i = PrimeraLinea
                DSS = 0
                Do While Not cont And i <= UltimaLinea
                    If Mid(colcntr.Item(i - 1), 1, 3) = "DSS" Then
                        DSS = i - 1
                        cont = True
                    End If
                    i += 1
                Loop

                For j = PrimeraLinea To DSS
                    If Mid(colcntr.Item(j - 1), 1, 16) = "Flow Hydrograph=" Then
                        fich2.WriteLine("Flow Hydrograph= 0 ")
                    Else
                        fich2.WriteLine(colcntr.Item(j - 1))
                    End If
                Next

                fich2.WriteLine("DSS File=" & ResultHMSDSSFile)
                ' fijos - nFijas - 1 counts only the NoFija blocks seen so far. For blocks Fija,
                ' NoFija, Fija, NoFija, the two NoFija blocks use paths 0 and 1.
                fich2.WriteLine("DSS Path=" & MatrizResultHMSDSSPath(1, fijos - nFijas - 1))
                fich2.WriteLine("Use DSS=True")
                fich2.WriteLine("CWMS InputPosition= 0 ")
                fich2.WriteLine("Use Fixed Start Time=False")

                cont = False
                i = DSS + 1
                Do While Not cont And i <= UltimaLinea
                    If Mid(colcntr.Item(i - 1), 1, 22) = "Fixed Start Date/Time=" Then
                        despues = i
                        cont = True
                    End If
                    i += 1
                Loop

                For j = despues To UltimaLinea
                    fich2.WriteLine(colcntr.Item(j - 1))
                Next

            End If

        Next

        fich2.Close()

        ' Lines starting with "Initial Storage" that are not already in the rewritten file,
        ' compared as whole lines without regard to case, are appended at its end.
        For i = 0 To colcntr.Count - 1

            Dim numArchivo As Integer
            Dim raw As String

            If InStr(colcntr.Item(i).ToString, "Initial Storage") = 1 Then

                numArchivo = FreeFile()

                FileOpen(numArchivo, mvarUnsteadyFlow, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)

                ' The rewritten file is scanned from its start for each such line, and opened and
                ' closed once per line.
                Do Until EOF(numArchivo)

                    raw = LineInput(numArchivo)
                    If UCase(raw) = UCase(colcntr.Item(i).ToString) Then Exit Do

                Loop
                ' Reaching the end of the file is taken as not found; the file is then reopened
                ' for appending and the line written.
                If EOF(numArchivo) Then
                    FileClose(numArchivo)
                    FileOpen(numArchivo, mvarUnsteadyFlow, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
                    PrintLine(numArchivo, colcntr.Item(i).ToString)
                End If

                FileClose(numArchivo)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Rewrites the steady flow file so it holds one profile per entry of Datos from index 1: the
    ''' profile count, the names and, after every "River Rch &amp; RM=" line, the discharges of all
    ''' profiles. It then keeps Datos for ExtraeResultados and reopens the project.
    ''' </summary>
    Public Sub ArmaArchivoPerfiles(ByVal Datos() As DatosEscenario)

        Dim nombreper As String = SteadyFlowFile

        Dim fichent As New StreamReader(nombreper)
        Dim colent As New ArrayList

        Do While fichent.EndOfStream = False
            colent.Add(fichent.ReadLine)
        Loop

        fichent.Close()

        Dim i, j, ok, k As Integer
        ' Opened after the reader is closed; False overwrites the file.
        Dim fichsal As New StreamWriter(nombreper, False)

        ok = 0

        For i = 0 To colent.Count - 1
            If Mid(colent.Item(i), 1, 19) = "Number of Profiles=" Then
                Dim cadena As String = ""
                ' UBound of an array used from index 1 is its entry count: Datos(0..3) gives 3
                ' profiles.
                cadena = "Number of Profiles= " & UBound(Datos)
                fichsal.WriteLine(cadena)

            ElseIf Mid(colent.Item(i), 1, 14) = "Profile Names=" Then
                Dim cadena As String = ""

                ' Names are joined with commas starting from Datos(1); Datos(0) is not written.
                For j = 1 To UBound(Datos)
                    If j = 1 Then
                        cadena = cadena & "Profile Names=" & Datos(j).Nombre
                    Else
                        cadena = cadena & "," & Datos(j).Nombre
                    End If
                Next

                fichsal.WriteLine(cadena)

            Else

                ' The line right after each location header is skipped by advancing i, and any
                ' other line starting with a space or a digit is dropped, so the old discharge
                ' rows are replaced by the new ones. The same discharges are written under every
                ' location.
                If Mid(colent.Item(i), 1, 15) = "River Rch & RM=" Then
                    fichsal.WriteLine(colent.Item(i))
                    i += 1

                    ' GetVector gives one text per profile; FormatProfilesNames packs them ten to
                    ' a row in 8-character fields.
                    Dim FinalVector As String() = GetVector(Datos)
                    Dim sal As String() = FormatProfilesNames(FinalVector)

                    For k = 0 To UBound(sal)
                        fichsal.WriteLine(sal(k))
                    Next

                    ok += 1
                Else
                    ' Lines starting with a space or a digit are taken as old value rows and
                    ' dropped.
                    If Mid(colent.Item(i), 1, 1) = " " Or IsNumeric(Mid(colent.Item(i), 1, 1)) Then

                    Else
                        fichsal.WriteLine(colent.Item(i))
                    End If

                End If
            End If
        Next

        fichsal.Close()

        ' ExtraeResultados reads scenario names, frequencies and discharges from here by profile
        ' number.
        mvarDatosAME = Datos

        ' Reopened so the controller loads the rewritten flow file.
        hecras.Project_Open(ProjectFile)

    End Sub


    ''' <summary>
    ''' Reads the geometry text into a new tree, names rivers, reaches and nodes, turns each node's
    ''' station-elevation pairs into 3-D points along its cut line and builds the strip polygon
    ''' between consecutive complete nodes. Strips that intersect themselves are returned in errores
    ''' with both station names; empty nodes are bridged as in the extraction methods.
    ''' </summary>
    Private Function CreaGeometria(ByRef errores As ArrayList) As GeomData

        '---> Recuperamos el archivo de cauces
        Dim cauces As GeomData = LeeGeometria(hecras.CurrentGeomFile)

        '---> Sacamos los tiempos necesarios para analizar los cauces
        Dim indexEmpty As Integer = 0
        Dim contEmpty As Integer = 0
        Dim reaches As Integer = 0
        Dim contSeccions As Integer = 0
        Dim contSecc As Integer = 0
        ' errores is ByRef and replaced here, so the caller receives this new list rather than the
        ' one it passed.
        errores = New ArrayList
        Dim t0 As Date = Now


        ' The node loop runs at the highest thread priority, set back to Normal before returning.
        Thread.CurrentThread.Priority = ThreadPriority.Highest

        Dim t1 As Date

        '---> Bucle de Ríos
        For contRio As Integer = 1 To hecras.Geometry.nRiver
            ' Names come from arrays filled by Inicializa and by Geometry_GetReaches, both read
            ' from index 1.
            cauces.Rio(contRio).RiverName = Trim(mvarNombreRios.GetValue(contRio))

            '---> Bucle Reaches
            For contReach As Integer = 1 To hecras.Geometry.nReach(contRio)
                hecras.Geometry_GetReaches(contRio, reaches, nomReach)
                cauces.Rio(contRio).Reach(contReach).ReachName = Trim(nomReach.GetValue(contReach))

                '---> Sacamos los nodos del reach
                Dim nnodos As Integer = hecras.Geometry.nNode(contRio, contReach)

                '---> Recorremos las secciones disponibles en el reach
                For contNodo As Integer = 1 To nnodos

                    Dim porcntj As Double
                    '---> Calculo de Tiempos para barra de progreso
                    If (Now.ToOADate - t1.ToOADate) * 24 * 60 * 60 >= 10 Then
                        ' Progress is reported at most every 10 seconds. t1 starts at the default
                        ' Date, so the first node always reports. Example: with 2 rivers, river 2,
                        ' reach 1 of 1 and node 5 of 10 give 50 + 50 × (0 + 5 / 10) / 1 = 75 percent.
                        porcntj = (contRio - 1) * 100 / hecras.Geometry.nRiver + (100 / hecras.Geometry.nRiver) * (contReach - 1 + contNodo / hecras.Geometry.nNode(contRio, contReach)) / hecras.Geometry.nReach(contRio)
                        '---> Control de Valores Erróneos
                        If porcntj < 0 Then porcntj = 0
                        If porcntj > 100 Then porcntj = 0
                        Dim cadena As String = "Creando geometria, River: " & contRio & "/" & hecras.Geometry.nRiver() & ", Reach: " & contReach & "/" & hecras.Geometry.nReach(contRio) & ", Node: " & contNodo & "/" & hecras.Geometry.nNode(contRio, contReach) & " [" & Format(Date.FromOADate(Math.Abs(Now.ToOADate - t0.ToOADate)), "HH:mm:ss") & "]"

                        RaiseEvent Avance(porcntj, cadena)

                        t1 = Now
                    End If

                    '---> Si en alguna sección (nodo) no tenemos las elevaciones de las estaciones
                    If cauces.Rio(contRio).Reach(contReach).RS(contNodo).Stat_Elev Is Nothing Then
                        ' A node without a #Sta/Elev block in the geometry file keeps Stat_Elev
                        ' Nothing; it gets no points and is bridged by the next strip.
                        indexEmpty = contNodo
                        contEmpty += 1
                    Else

                        '---> Recuperamos los identificadores del sección 
                        hecras.Geometry_GetNodes(contRio, contReach, contSeccions, nomSecc, seccType)
                        ' Geometry_GetNodes refills the node names of this reach, read here by
                        ' node index.
                        cauces.Rio(contRio).Reach(contReach).RS(contNodo).RSName = Trim(nomSecc.GetValue(contNodo))

                        '---> Armamos la lista de coordenadas x, y, z
                        cauces.Rio(contRio).Reach(contReach).RS(contNodo).XS_xyz = ArmaXYZ(cauces.Rio(contRio).Reach(contReach).RS(contNodo).LinePoint, cauces.Rio(contRio).Reach(contReach).RS(contNodo).Stat_Elev)

                        contSecc = contNodo
                        cauces.Rio(contRio).Reach(contReach).RS(contNodo).XS_pt = ArmaXYZ_PT(cauces.Rio(contRio).Reach(contReach).RS(contNodo).XS_xyz)

                        '---> Bucle para secciones siguientes
                        If (contNodo > 1) Then
                            Dim ErrorPtos As String = ""

                            ' Same bridging as in the extraction methods: right after a gap, the
                            ' strip starts at the last complete node, contEmpty + 1 nodes back.
                            If indexEmpty = contNodo - 1 Then
                                '---> Si se está tratando con secciones desconsecutivas (i-i+1) con nodos perdidos

                                cauces.Rio(contRio).Reach(contReach).RS(contNodo - contEmpty - 1).RS_Polygono = ArmaPoligono(cauces.Rio(contRio).Reach(contReach).RS(contNodo - contEmpty - 1).XS_pt, cauces.Rio(contRio).Reach(contReach).RS(contNodo).XS_pt)

                                ' ErrorSection receives both station names and the node that holds
                                ' the strip.
                                If cauces.Rio(contRio).Reach(contReach).RS(contNodo - contEmpty - 1).RS_Polygono.IsComplex(ErrorPtos) Then
                                    Dim II As String = Trim(hecras.Geometry.NodeRS(contRio, contReach, contNodo - contEmpty - 1))
                                    Dim JJ As String = Trim(hecras.Geometry.NodeRS(contRio, contReach, contNodo))
                                    errores.Add(mvarRecursos.ErrorSection(II, JJ, (contNodo - contEmpty - 1).ToString))
                                End If

                            Else
                                '---> Si se está tratando con secciones consecutivas (i-i) sin nodos perdidos

                                cauces.Rio(contRio).Reach(contReach).RS(contNodo - 1).RS_Polygono = ArmaPoligono(cauces.Rio(contRio).Reach(contReach).RS(contNodo - 1).XS_pt, cauces.Rio(contRio).Reach(contReach).RS(contNodo).XS_pt)

                                If cauces.Rio(contRio).Reach(contReach).RS(contNodo - 1).RS_Polygono.IsComplex(ErrorPtos) Then
                                    Dim II As String = Trim(hecras.Geometry.NodeRS(contRio, contReach, contNodo - 1))
                                    Dim JJ As String = Trim(hecras.Geometry.NodeRS(contRio, contReach, contNodo))
                                    errores.Add(mvarRecursos.ErrorSection(II, JJ, (contNodo - 1).ToString))
                                End If

                            End If

                        End If

                        '---> Si ha encontrado un nodo completo, se elimina los vacios para armar la siguiente sección
                        contEmpty = 0

                    End If
                Next

            Next

        Next

        Thread.CurrentThread.Priority = ThreadPriority.Normal

        Return cauces

    End Function

    ''' <summary>
    ''' Rebuilds the 3-D points of one node from its cut line and station-elevation pairs, the same
    ''' way CreaGeometria does.
    ''' </summary>
    Private Sub ArmaGeomSecc(ByVal Rio As Integer, ByVal Reach As Integer, ByVal Rs As Integer, ByVal G As GeomData)

        G.Rio(Rio).Reach(Reach).RS(Rs).XS_xyz = ArmaXYZ(G.Rio(Rio).Reach(Reach).RS(Rs).LinePoint, G.Rio(Rio).Reach(Reach).RS(Rs).Stat_Elev)

        G.Rio(Rio).Reach(Reach).RS(Rs).XS_pt = ArmaXYZ_PT(G.Rio(Rio).Reach(Reach).RS(Rs).XS_xyz)

    End Sub

    ''' <summary>
    ''' Copies rows 1 to n of an (n + 1) × 3 array into points 1 to n; slot 0 stays Nothing,
    ''' matching the point arrays used from index 1 elsewhere.
    ''' </summary>
    Private Function ArmaXYZ_PT(ByVal XYZ As Double(,)) As PointType()

        Dim nPtosSec As Integer = UBound(XYZ, 1)

        Dim XYZ_PT(nPtosSec) As PointType

        For cont As Integer = 1 To nPtosSec
            XYZ_PT(cont) = New PointType

            XYZ_PT(cont).x = XYZ(cont, 0)
            XYZ_PT(cont).y = XYZ(cont, 1)
            XYZ_PT(cont).z = XYZ(cont, 2)
        Next

        Return XYZ_PT

    End Function

    ''' <summary>
    ''' Builds the closed strip between two sections: the points of Secc1 in order, then those of
    ''' Secc2 backwards, so the outline runs along one section and back along the other. Example
    ''' with 3 and 4 points: vertices 4 to 7 take Secc2 points 4, 3, 2 and 1.
    ''' </summary>
    Private Function ArmaPoligono(ByVal Secc1 As PointType(), ByVal Secc2 As PointType()) As Poligono

        Dim nPtosSec1 As Integer = UBound(Secc1, 1)
        Dim nPtosSec2 As Integer = UBound(Secc2, 1)

        Dim nTotalPtos As Integer = nPtosSec1 + nPtosSec2
        Dim pol As New Poligono(nTotalPtos)

        For cont As Integer = 1 To nTotalPtos
            If cont <= nPtosSec1 Then pol.SetVertex(cont, Secc1(cont))
            If cont > nPtosSec1 Then pol.SetVertex(cont, Secc2(nTotalPtos + 1 - cont))
        Next

        '---> Quitamos los puntos duplicados
        Dim cont1, cont2 As Integer
        cont1 = 0
        cont2 = 1
        ' QuitaDuplicados runs until the vertex count stops changing; cont1 and cont2 start
        ' unequal so it runs at least once.
        Do Until cont1 = cont2
            cont1 = pol.Nver
            pol.QuitaDuplicados(False)
            cont2 = pol.Nver
        Loop

        Return pol

    End Function

    ''' <summary>
    ''' Splits each section at its middle index n \ 2 and builds two strips, one per half; the split
    ''' point belongs to both halves. Example: 7 points split at 3 give halves 1–3 and 3–7. The
    ''' result is used from index 1.
    ''' </summary>
    Private Function ArmaPoligonos(ByVal Secc1 As PointType(), ByVal Secc2 As PointType()) As Poligono()

        Dim nPtosSec1 As Integer = UBound(Secc1, 1)
        Dim nPtosSec2 As Integer = UBound(Secc2, 1)

        Dim ptomaxZ1 As Double = -1.0E+20
        Dim contmaxZ1 As Integer = 0
        For cont1 = 1 To nPtosSec1
            If Secc1(cont1).z > ptomaxZ1 Then
                ptomaxZ1 = Secc1(cont1).z
                contmaxZ1 = cont1
            End If
        Next

        If contmaxZ1 = 1 Or contmaxZ1 = nPtosSec1 Then contmaxZ1 = nPtosSec1 \ 2
        contmaxZ1 = nPtosSec1 \ 2

        Dim ptomaxZ2 As Double = -1.0E+20
        Dim contmaxZ2 As Integer = 0
        For cont2 = 1 To nPtosSec2
            If Secc2(cont2).z > ptomaxZ2 Then
                ptomaxZ2 = ptomaxZ2
                contmaxZ2 = cont2
            End If
        Next

        If contmaxZ2 = 1 Or contmaxZ2 = nPtosSec2 Then contmaxZ2 = nPtosSec2 \ 2
        contmaxZ2 = nPtosSec2 \ 2

        Dim Secc1_1(contmaxZ1) As PointType
        Dim Secc1_2(nPtosSec1 - contmaxZ1 + 1) As PointType
        Dim Secc2_1(contmaxZ2) As PointType
        Dim Secc2_2(nPtosSec2 - contmaxZ2 + 1) As PointType

        For cont1 = 1 To contmaxZ1
            Secc1_1(cont1) = New PointType(Secc1(cont1))
        Next

        For cont1 = contmaxZ1 To nPtosSec1
            Secc1_2(cont1 - contmaxZ1 + 1) = New PointType(Secc1(cont1))
        Next

        For cont2 = 1 To contmaxZ2
            Secc2_1(cont2) = New PointType(Secc2(cont2))
        Next

        For cont2 = contmaxZ2 To nPtosSec2
            Secc2_2(cont2 - contmaxZ2 + 1) = New PointType(Secc2(cont2))
        Next

        Dim arres(2) As Poligono
        arres(0) = Nothing
        arres(1) = ArmaPoligono(Secc1_1, Secc2_1)
        arres(2) = ArmaPoligono(Secc1_2, Secc2_2)

        Return arres

    End Function

    ''' <summary>
    ''' Triangulates a strip and returns its triangles from index 1. When triangulation reports
    ''' errors, the vertices are written to Vertices.res in the application folder through file
    ''' number 1, and the triangles are returned anyway.
    ''' </summary>
    Private Function ArmaTriangulos(ByVal poly As Poligono) As Generic.List(Of Triangulo)
        Dim errores As New ArrayList
        Dim lista As New Generic.List(Of Triangulo)

        Dim M() As Triangulo = poly.Triangulate(errores)

        If errores.Count > 0 Then

            FileOpen(1, My.Application.Info.DirectoryPath & "\Vertices.res", OpenMode.Output)

            For i As Integer = 1 To poly.Nver
                PrintLine(1, poly.Vertice(i).x, poly.Vertice(i).y)
            Next

            FileClose(1)


        End If

        ' Triangles are taken from index 1 of the array returned by Triangulate.
        For i = 1 To UBound(M)
            lista.Add(M(i))
        Next

        Return lista

    End Function

    ''' <summary>
    ''' Parses the geometry text into a tree sized from the controller's counts. "River Reach=" and
    ''' "Type RM Length L Ch R =" lines select the river, reach and node by name, and the cut-line
    ''' and station-elevation blocks that follow fill that node.
    ''' </summary>
    Private Function LeeGeometria(ByVal Nomarch As String) As GeomData
        '---> Recupera la geometria de los ríos

        '---> Lectura de los datos de Geometria
        Dim geometria As New StreamReader(Nomarch)
        Dim errores As New ArrayList
        Dim cauces As New ArrayList
        Dim linea As String
        Dim datos() As String
        Dim nptos As Integer = 0
        Dim P1, P2, P3, P4 As String
        Dim PA1, PA2, PA3, PA4, PA5, PA6, PA7, PA8, PA9, PA10 As String
        Dim indRio, indReach, indNodo As Integer

        Dim Geom_ As New GeomData

        '---> Se dimensiona la geometria. Bucle de Ríos
        ReDim Geom_.Rio(hecras.Geometry.nRiver)

        ' Every node gets a LinePoint array sized to the controller's cut-line point count, used
        ' from row 1; Stat_Elev is only created for nodes that have a #Sta/Elev block.
        For rr = 1 To hecras.Geometry.nRiver

            '---> Bucle de Reaches
            ReDim Geom_.Rio(rr).Reach(hecras.Geometry.nReach(rr))

            For ll = 1 To hecras.Geometry.nReach(rr)

                '---> Bucle Nodos
                ReDim Geom_.Rio(rr).Reach(ll).RS(hecras.Geometry.nNode(rr, ll))

                For pp = 1 To hecras.Geometry.nNode(rr, ll)
                    ReDim Geom_.Rio(rr).Reach(ll).RS(pp).LinePoint(hecras.Geometry.NodeCutLine_nPoints(rr, ll, pp), 1)
                Next

            Next

        Next


        While geometria.EndOfStream = False

            linea = geometria.ReadLine


            If Mid(linea, 1, 12) = "River Reach=" Then '---Ayuda a encontrar en Geom los Rio y los Reach

                ' Text after the key, split at commas: river name, then reach name.
                datos = Split(Mid(linea, 13, linea.Length - 12), ",")
                indRio = hecras.Geometry.RiverIndex(datos(0))
                indReach = hecras.Geometry.ReachIndex(indRio, datos(1))

            End If


            If Mid(linea, 1, 23) = "Type RM Length L Ch R =" Then '---Ayuda a encontrar en Geom los nodos

                datos = Split(Mid(linea, 24, linea.Length - 23), ",")
                ' The second comma field is the river station, resolved to a node index within the
                ' current reach.
                indNodo = hecras.Geometry.NodeIndex(indRio, indReach, datos(1))

            End If



            If Mid(linea, 1, 16) = "XS GIS Cut Line=" Then
                ' The count after the key is the number of points. Each data line holds up to two
                ' x, y pairs in 16-character fields; 5 points take 3 lines, the last holding one
                ' point.
                Dim numlinea As Integer = Mid(linea, 17, linea.Length - 16)

                Dim cont As Integer = 1

                For i As Integer = 1 To Math.Ceiling(numlinea / 2)

                    linea = geometria.ReadLine

                    P1 = Mid(linea, 1, 16)
                    P2 = Mid(linea, 17, 16)
                    P3 = Mid(linea, 33, 16)
                    P4 = Mid(linea, 49, 16)

                    Geom_.Rio(indRio).Reach(indReach).RS(indNodo).LinePoint(cont, 0) = Val(P1)
                    Geom_.Rio(indRio).Reach(indReach).RS(indNodo).LinePoint(cont, 1) = Val(P2)
                    cont += 1

                    ' A second pair is stored only when both of its fields are non-blank.
                    If Trim(P3) <> "" And Trim(P4) <> "" Then
                        Geom_.Rio(indRio).Reach(indReach).RS(indNodo).LinePoint(cont, 0) = Val(P3)
                        Geom_.Rio(indRio).Reach(indReach).RS(indNodo).LinePoint(cont, 1) = Val(P4)
                        cont += 1
                    End If

                Next

            End If

            ' The count is the number of station-elevation pairs, read in up to five pairs of
            ' 8-character fields per line. Example: 12 pairs take 3 lines, the last holding two
            ' pairs.
            If Mid(linea, 1, 10) = "#Sta/Elev=" Then
                nptos = Mid(linea, 11, linea.Length - 10)
                Dim cont As Integer = 1
                ReDim Geom_.Rio(indRio).Reach(indReach).RS(indNodo).Stat_Elev(nptos, 1)

                For i As Integer = 1 To Math.Ceiling(nptos / 5)

                    linea = geometria.ReadLine

                    PA1 = Mid(linea, 1, 8)
                    PA2 = Mid(linea, 9, 8)
                    PA3 = Mid(linea, 17, 8)
                    PA4 = Mid(linea, 25, 8)
                    PA5 = Mid(linea, 33, 8)
                    PA6 = Mid(linea, 41, 8)
                    PA7 = Mid(linea, 49, 8)
                    PA8 = Mid(linea, 57, 8)
                    PA9 = Mid(linea, 65, 8)
                    PA10 = Mid(linea, 73, 8)

                    Geom_.Rio(indRio).Reach(indReach).RS(indNodo).Stat_Elev(cont, 0) = Val(PA1)
                    Geom_.Rio(indRio).Reach(indReach).RS(indNodo).Stat_Elev(cont, 1) = Val(PA2)
                    cont += 1

                    ' Pairs 3 to 5 are only read when pair 2 exists, each only when both its
                    ' fields are non-blank; Val reads a dot as decimal separator whatever the
                    ' culture.
                    If Trim(PA3) <> "" And Trim(PA4) <> "" Then
                        Geom_.Rio(indRio).Reach(indReach).RS(indNodo).Stat_Elev(cont, 0) = Val(PA3)
                        Geom_.Rio(indRio).Reach(indReach).RS(indNodo).Stat_Elev(cont, 1) = Val(PA4)
                        cont += 1

                        If Trim(PA5) <> "" And Trim(PA6) <> "" Then
                            Geom_.Rio(indRio).Reach(indReach).RS(indNodo).Stat_Elev(cont, 0) = Val(PA5)
                            Geom_.Rio(indRio).Reach(indReach).RS(indNodo).Stat_Elev(cont, 1) = Val(PA6)
                            cont += 1
                        End If

                        If Trim(PA7) <> "" And Trim(PA8) <> "" Then
                            Geom_.Rio(indRio).Reach(indReach).RS(indNodo).Stat_Elev(cont, 0) = Val(PA7)
                            Geom_.Rio(indRio).Reach(indReach).RS(indNodo).Stat_Elev(cont, 1) = Val(PA8)
                            cont += 1
                        End If

                        If Trim(PA9) <> "" And Trim(PA10) <> "" Then
                            Geom_.Rio(indRio).Reach(indReach).RS(indNodo).Stat_Elev(cont, 0) = Val(PA9)
                            Geom_.Rio(indRio).Reach(indReach).RS(indNodo).Stat_Elev(cont, 1) = Val(PA10)
                            cont += 1
                        End If

                    End If

                Next
            End If

        End While

        geometria.Close()

        Return Geom_

    End Function

    ''' <summary>
    ''' Places each station-elevation pair on the cut line: the station is taken as a distance along
    ''' the polyline XY, and the point is laid on the segment containing it. Rows are used from 1,
    ''' and each result row holds x, y and elevation.
    ''' </summary>
    Private Function ArmaXYZ(ByVal XY As Double(,), ByVal Z As Double(,)) As Double(,)
        Dim Bifur(UBound(XY, 1)) As Double
        Dim Curv(UBound(XY, 1)) As Double
        Dim coordX(UBound(XY, 1)) As Integer
        Dim coordY(UBound(XY, 1)) As Integer
        Dim indtramoZ(UBound(Z, 1)) As Integer
        Dim XY_len As Double = Z(UBound(Z, 1), 0)
        Dim trasfXY(UBound(Z, 1), 2) As Double
        '---> Calculamos la bifurcación y distancias de los tramos
        Bifur(1) = 0
        ' Bifur(i) is the cumulative length from point 1 to point i. For each segment Curv keeps
        ' the absolute angle and coordX, coordY the sign of its x and y steps; the last point
        ' repeats the values of the last segment.
        For i = 2 To UBound(XY, 1)
            If (i = 2) Then
                Bifur(i) = Math.Sqrt((XY(i, 0) - XY(i - 1, 0)) ^ 2 + (XY(i, 1) - XY(i - 1, 1)) ^ 2)
            Else
                Bifur(i) = Math.Sqrt((XY(i, 0) - XY(i - 1, 0)) ^ 2 + (XY(i, 1) - XY(i - 1, 1)) ^ 2) + Bifur(i - 1)
            End If
            ' Absolute angle plus separate signs keeps each step pointing the way the segment runs
            ' in x and y. A vertical segment gives infinity inside Atan, so the angle is π/2 and
            ' the x step sign is 0.
            Curv(i - 1) = (Math.Atan(((XY(i, 1) - XY(i - 1, 1)) / ((XY(i, 0) - XY(i - 1, 0))))))
            Curv(i - 1) = Math.Abs(Curv(i - 1))
            coordX(i - 1) = Math.Sign(XY(i, 0) - XY(i - 1, 0))
            coordY(i - 1) = Math.Sign(XY(i, 1) - XY(i - 1, 1))
            If (i = UBound(XY, 1)) Then
                Curv(i) = Curv(i - 1)
                coordX(i) = coordX(i - 1)
                coordY(i) = coordY(i - 1)
            End If
        Next
        '---> Calculamos la indexación de los tramos de X
        Dim Z_(UBound(Z, 1)) As Double
        For j = 1 To UBound(Z, 1)
            Z_(j) = Z(j, 0)
        Next
        Dim FactorX As Double = Bifur.Last / XY_len
        ' Stations are used as plain distances along the cut line, with no scaling to its length.
        FactorX = 1
        ' Example: cut line (0,0), (3,4), (3,10) gives Bifur 0, 5, 11. Station 2.5 lies on segment
        ' 1 at angle atan(4/3): x = 0.6 × 2.5 = 1.5, y = 0.8 × 2.5 = 2. Station 7 lies on the
        ' vertical segment 2, giving (3, 6).
        For i2 = 1 To UBound(Z, 1)
            indtramoZ(i2) = IndiceTramo(Bifur, Z_(i2))
            trasfXY(i2, 0) = Math.Cos(Curv(indtramoZ(i2))) * (Z(i2, 0) * FactorX - Bifur(indtramoZ(i2))) * coordX(indtramoZ(i2)) + XY(indtramoZ(i2), 0)
            trasfXY(i2, 1) = Math.Sin(Curv(indtramoZ(i2))) * (Z(i2, 0) * FactorX - Bifur(indtramoZ(i2))) * coordY(indtramoZ(i2)) + XY(indtramoZ(i2), 1)
            trasfXY(i2, 2) = Z(i2, 1)
        Next

        Return trasfXY

    End Function

    ''' <summary>
    ''' Returns the index k whose range from Valores_X(k) to Valores_X(k + 1) contains X, or the
    ''' last index when X is at or beyond the end. With 0, 5, 11: X = 7 gives 2, X = 5 gives 1 as
    ''' the first range holding it, X = 0 gives 1 and X ≥ 11 gives 3.
    ''' </summary>
    Private Function IndiceTramo(ByVal Valores_X() As Double, ByVal X As Double) As Integer
        Dim arres As Integer
        Dim D, L As Double

        If X >= Valores_X(UBound(Valores_X, 1)) Then
            arres = UBound(Valores_X, 1)
        Else
            For cont = 1 To UBound(Valores_X, 1)
                If Valores_X(cont) = X Then
                    arres = cont
                    Return arres
                Else
                    L = Valores_X(cont)
                    D = Valores_X(cont + 1)
                    If L <= X And D >= X Then

                        arres = cont
                        Return arres
                    End If
                End If
            Next
            arres = 0
        End If


        Return arres

    End Function

    ''' <summary>
    ''' Copies the discharges of M(1..n) into a 0-based array of n strings, with a dot for decimals
    ''' whatever the current culture.
    ''' </summary>
    Private Function GetVector(ByVal M() As DatosEscenario) As String()
        Dim VectorSalida(UBound(M) - 1) As String

        For i As Integer = 1 To UBound(M)

            VectorSalida(i - 1) = M(i).Gasto.ToString(Globalization.CultureInfo.InvariantCulture)

        Next

        Return VectorSalida

    End Function

    ''' <summary>
    ''' Reads the first profile of the unsteady results for one reach and turns it into per-vertex
    ''' depths and velocities in Perfil(Escenario) of each complete node. A failed read shows a
    ''' message box, closes the ras process and returns G as it was.
    ''' </summary>
    Private Function ArmaTirantesUnsteady(ByVal Rio As Integer, ByVal Reach As Integer, ByVal Escenario As Integer, ByVal G As GeomData) As GeomData
        Dim total, contv As Integer
        Dim valor As Double

        Dim cotaSecc As Single
        Dim bci As Single
        Dim tiranteY As Single
        Dim cvertices As Integer
        Dim Tvertices As PointType
        Dim Tgrid As GeomData

        ' Codes 2, 4 and 23 fill the water level, depth and velocity arrays; 201, 202, 265 and 266
        ' fill the left and right levee elevations and stations used to decide dry vertices.
        Try
            hecras.Output_ReachOutput(Rio, Reach, 1, 2, total, Letreros, Distancia, CotaAgua)
            hecras.Output_ReachOutput(Rio, Reach, 1, 4, total, Letreros, Distancia, Tirante)
            hecras.Output_ReachOutput(Rio, Reach, 1, 23, total, Letreros, Distancia, VelMedia)
            hecras.Output_ReachOutput(Rio, Reach, 1, 201, total, Letreros, Distancia, LeveeElLeft)
            hecras.Output_ReachOutput(Rio, Reach, 1, 202, total, Letreros, Distancia, LeveeElRight)
            hecras.Output_ReachOutput(Rio, Reach, 1, 265, total, Letreros, Distancia, LeveeStaLeft)
            hecras.Output_ReachOutput(Rio, Reach, 1, 266, total, Letreros, Distancia, LeveeStaRight)

        Catch ex As Exception
            hecras.Compute_Cancel()
            MsgBox(mvarRecursos.ErrorExtractingResults, vbCritical, "Error en el sistema")
            CerrarHECRAS()
            Return G
        End Try

        '---> Procesamos los resultados obtenidos y los transferimos a G
        Tvertices = New PointType

        Tgrid = G
        contv = 0
        ' contv counts nodes without station data so far. Output arrays run in reverse node order:
        ' with total 5, node 1 reads slot 5 and node 5 slot 1, and node 3 after one empty node
        ' reads 5 − 3 + 1 + 1 = 4.
        For ii = 1 To UBound(G.Rio(Rio).Reach(Reach).RS)
            If G.Rio(Rio).Reach(Reach).RS(ii).Stat_Elev Is Nothing Then
                contv += 1
            Else

                cotaSecc = CotaAgua.GetValue(total - ii + 1 + contv)
                G.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).CotaAgua = cotaSecc
                G.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).TiranteMax = Tirante.GetValue(total - ii + 1 + contv)
                G.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).VelMedia = VelMedia.GetValue(total - ii + 1 + contv)

                ' Tirante_xyz starts as a full copy of the section points; only its third column
                ' is then replaced by depth.
                cvertices = UBound(G.Rio(Rio).Reach(Reach).RS(ii).XS_xyz, 1)
                Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_xyz = New Double(cvertices, 2) {}

                Array.Copy(G.Rio(Rio).Reach(Reach).RS(ii).XS_xyz, Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_xyz, G.Rio(Rio).Reach(Reach).RS(ii).XS_xyz.Length)

                Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_PointType = New PointType(cvertices) {}
                Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).VelMedia_PointType = New PointType(cvertices) {}

                Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).EspejoAguaMD = New PointType
                Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).EspejoAguaMI = New PointType

                ' Depth at a vertex is water level minus bed, never below 0. Left of the left
                ' levee station, and right of a positive right levee station, the vertex stays at
                ' 0 while the water is below that levee's elevation. Example: water 102 over bed
                ' 100.5 gives 1.5; a vertex left of a levee at 103 gets 0.
                For cx = 1 To cvertices
                    bci = G.Rio(Rio).Reach(Reach).RS(ii).XS_xyz(cx, 2)
                    valor = G.Rio(Rio).Reach(Reach).RS(ii).Stat_Elev(cx, 0)

                    If valor < LeveeStaLeft.GetValue(total - ii + 1 + contv) Then
                        If cotaSecc < LeveeElLeft.GetValue(total - ii + 1 + contv) Then
                            Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_xyz(cx, 2) = 0.0
                        Else
                            tiranteY = Math.Max(cotaSecc - bci, 0.0F)
                            Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_xyz(cx, 2) = tiranteY
                        End If
                    ElseIf LeveeStaRight.GetValue(total - ii + 1 + contv) > 0 And valor > LeveeStaRight.GetValue(total - ii + 1 + contv) Then
                        If cotaSecc < LeveeElRight.GetValue(total - ii + 1 + contv) Then
                            Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_xyz(cx, 2) = 0.0
                        Else
                            tiranteY = Math.Max(cotaSecc - bci, 0.0F)
                            Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_xyz(cx, 2) = tiranteY
                        End If
                    Else
                        tiranteY = Math.Max(cotaSecc - bci, 0.0F)
                        Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_xyz(cx, 2) = tiranteY
                    End If

                    ' The same depth goes into Tirante_PointType, the point array that CreaMalla
                    ' interpolates.
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_PointType(cx) = New PointType
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_PointType(cx).x = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_xyz(cx, 0)
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_PointType(cx).y = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_xyz(cx, 1)
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_PointType(cx).z = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_xyz(cx, 2)

                    '---> Armamos la velocidad media
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).VelMedia_PointType(cx) = New PointType
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).VelMedia_PointType(cx).x = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_xyz(cx, 0)
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).VelMedia_PointType(cx).y = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_xyz(cx, 1)

                    ' Velocity is the section's mean velocity at wet vertices and 0 at dry ones,
                    ' so the velocity grid is 0 outside the wetted width.
                    If Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_PointType(cx).z > 0 Then
                        Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).VelMedia_PointType(cx).z = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).VelMedia
                    Else
                        Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).VelMedia_PointType(cx).z = 0
                    End If

                    If Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).EspejoAguaMD Is Tvertices And tiranteY > 0 Then Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).EspejoAguaMD = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_PointType(cx)
                    ' EspejoAguaMI ends as the point of the last vertex for which tiranteY is
                    ' positive.
                    If tiranteY > 0 Then Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).EspejoAguaMI = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Escenario).Tirante_PointType(cx)
                Next
            End If
        Next

        Return Tgrid

    End Function

    ''' <summary>
    ''' Same depth and velocity construction as ArmaTirantesUnsteady, repeated for every output time
    ''' 1 to nTiempos into EscenarioUnsteady(Escenario).TiempoUnsteady, which
    ''' ExtraeResultadosUnsteady sizes beforehand. The levee data come from the first profile and
    ''' are applied to every time.
    ''' </summary>
    Private Function ArmaTirantesUnsteadyTiempo(ByVal Rio As Integer, ByVal Reach As Integer, ByVal Escenario As Integer, ByVal nTiempos As Integer, ByVal G As GeomData) As GeomData
        Dim total, contv As Integer
        Dim valor As Double

        Dim cotaSecc As Single
        Dim bci As Single
        Dim tiranteY As Single
        Dim cvertices As Integer
        Dim Tvertices As PointType
        Dim Tgrid As GeomData

        '--- Obtengo la cota del agua, el tirante maximo, la velocidad media y las condiciones de vertido para la malla.
        Try

            hecras.Output_ReachOutput(Rio, Reach, 1, 2, total, Letreros, Distancia, CotaAgua)
            hecras.Output_ReachOutput(Rio, Reach, 1, 4, total, Letreros, Distancia, Tirante)
            hecras.Output_ReachOutput(Rio, Reach, 1, 23, total, Letreros, Distancia, VelMedia)
            hecras.Output_ReachOutput(Rio, Reach, 1, 201, total, Letreros, Distancia, LeveeElLeft)
            hecras.Output_ReachOutput(Rio, Reach, 1, 202, total, Letreros, Distancia, LeveeElRight)
            hecras.Output_ReachOutput(Rio, Reach, 1, 265, total, Letreros, Distancia, LeveeStaLeft)
            hecras.Output_ReachOutput(Rio, Reach, 1, 266, total, Letreros, Distancia, LeveeStaRight)

        Catch ex As Exception
            hecras.Compute_Cancel()
            MsgBox(mvarRecursos.ErrorExtractingResults, vbCritical, "Error en el sistema")
            CerrarHECRAS()
            Return G
        End Try

        '---> Procesamos los resultados obtenidos y los transferimos a G
        Tvertices = New PointType

        Tgrid = G
        contv = 0
        For ii = 1 To UBound(G.Rio(Rio).Reach(Reach).RS)
            If G.Rio(Rio).Reach(Reach).RS(ii).Stat_Elev Is Nothing Then
                contv += 1
            Else

                ' Water level, depth and velocity are read again for each time inside the node
                ' loop, so a reach with k complete nodes makes k × nTiempos × 3 controller calls.
                For Tiempos = 1 To nTiempos

                    Try
                        hecras.Output_ReachOutput(Rio, Reach, Tiempos, 2, total, Letreros, Distancia, CotaAgua)
                        hecras.Output_ReachOutput(Rio, Reach, Tiempos, 4, total, Letreros, Distancia, Tirante)
                        hecras.Output_ReachOutput(Rio, Reach, Tiempos, 23, total, Letreros, Distancia, VelMedia)

                    Catch ex As Exception
                        hecras.Compute_Cancel()
                        MsgBox(mvarRecursos.ErrorExtractingResults, vbCritical, "Error en el sistema")
                        CerrarHECRAS()
                        Return G
                    End Try

                    ' Same reverse index as in ArmaTirantesUnsteady, with contv skipping the empty
                    ' nodes.
                    cotaSecc = CotaAgua.GetValue(total - ii + 1 + contv)
                    G.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).CotaAgua = cotaSecc
                    G.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).TiranteMax = Tirante.GetValue(total - ii + 1 + contv)
                    G.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).VelMedia = VelMedia.GetValue(total - ii + 1 + contv)

                    cvertices = UBound(G.Rio(Rio).Reach(Reach).RS(ii).XS_xyz, 1)
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_xyz = New Double(cvertices, 2) {}

                    Array.Copy(G.Rio(Rio).Reach(Reach).RS(ii).XS_xyz, Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_xyz, G.Rio(Rio).Reach(Reach).RS(ii).XS_xyz.Length)

                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_PointType = New PointType(cvertices) {}
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).VelMedia_PointType = New PointType(cvertices) {}
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).EspejoAguaMD = New PointType
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).EspejoAguaMI = New PointType

                    For cx = 1 To cvertices
                        bci = G.Rio(Rio).Reach(Reach).RS(ii).XS_xyz(cx, 2)
                        valor = G.Rio(Rio).Reach(Reach).RS(ii).Stat_Elev(cx, 0)

                        If valor < LeveeStaLeft.GetValue(total - ii + 1 + contv) Then
                            If cotaSecc < LeveeElLeft.GetValue(total - ii + 1 + contv) Then
                                Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_xyz(cx, 2) = 0.0
                            Else
                                tiranteY = Math.Max(cotaSecc - bci, 0.0F)
                                Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_xyz(cx, 2) = tiranteY
                            End If
                        ElseIf LeveeStaRight.GetValue(total - ii + 1 + contv) > 0 And valor > LeveeStaRight.GetValue(total - ii + 1 + contv) Then
                            If cotaSecc < LeveeElRight.GetValue(total - ii + 1 + contv) Then
                                Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_xyz(cx, 2) = 0.0
                            Else
                                tiranteY = Math.Max(cotaSecc - bci, 0.0F)
                                Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_xyz(cx, 2) = tiranteY
                            End If
                        Else
                            tiranteY = Math.Max(cotaSecc - bci, 0.0F)
                            Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_xyz(cx, 2) = tiranteY
                        End If

                        Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_PointType(cx) = New PointType
                        Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_PointType(cx).x = Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_xyz(cx, 0)
                        Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_PointType(cx).y = Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_xyz(cx, 1)
                        Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_PointType(cx).z = Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_xyz(cx, 2)

                        Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).VelMedia_PointType(cx) = New PointType
                        Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).VelMedia_PointType(cx).x = Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_xyz(cx, 0)
                        Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).VelMedia_PointType(cx).y = Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_xyz(cx, 1)

                        If Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_PointType(cx).z > 0 Then
                            Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).VelMedia_PointType(cx).z = Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).VelMedia
                        Else
                            Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).VelMedia_PointType(cx).z = 0
                        End If

                        If Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).EspejoAguaMD Is Tvertices And tiranteY > 0 Then Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).EspejoAguaMD = Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_PointType(cx)
                        If tiranteY > 0 Then Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).EspejoAguaMI = Tgrid.Rio(Rio).Reach(Reach).RS(ii).EscenarioUnsteady(Escenario).TiempoUnsteady(Tiempos).Tirante_PointType(cx)
                    Next

                Next

            End If

        Next

        Return Tgrid

    End Function

    ''' <summary>
    ''' Steady counterpart of ArmaTirantesUnsteady: reads profile Prof of one reach and stores
    ''' depths and velocities in Perfil(Prof) of each complete node, which ExtraeResultados sized
    ''' beforehand.
    ''' </summary>
    Private Function ArmaTirantes(ByVal Rio As Integer, ByVal Reach As Integer, ByVal Prof As Integer, ByVal G As GeomData) As GeomData
        Dim total, contv As Integer
        Dim valor As Double

        Dim cotaSecc As Single
        Dim bci As Single
        Dim tiranteY As Single
        Dim cvertices As Integer
        Dim Tvertices As PointType
        Dim Tgrid As GeomData

        Try
            hecras.Output_ReachOutput(Rio, Reach, Prof, 2, total, Letreros, Distancia, CotaAgua)
            hecras.Output_ReachOutput(Rio, Reach, Prof, 4, total, Letreros, Distancia, Tirante)
            hecras.Output_ReachOutput(Rio, Reach, Prof, 23, total, Letreros, Distancia, VelMedia)
            hecras.Output_ReachOutput(Rio, Reach, Prof, 201, total, Letreros, Distancia, LeveeElLeft)
            hecras.Output_ReachOutput(Rio, Reach, Prof, 202, total, Letreros, Distancia, LeveeElRight)
            hecras.Output_ReachOutput(Rio, Reach, Prof, 265, total, Letreros, Distancia, LeveeStaLeft)
            hecras.Output_ReachOutput(Rio, Reach, Prof, 266, total, Letreros, Distancia, LeveeStaRight)
        Catch ex As Exception
            hecras.Compute_Cancel()
            MsgBox(mvarRecursos.ErrorExtractingResults, vbCritical, "Error en el sistema")
            CerrarHECRAS()
            Return G
        End Try

        '---> Procesamos los resultados obtenidos y los transferimos a G
        Tvertices = New PointType

        Tgrid = G
        contv = 0
        For ii = 1 To UBound(G.Rio(Rio).Reach(Reach).RS)
            If G.Rio(Rio).Reach(Reach).RS(ii).Stat_Elev Is Nothing Then
                contv += 1
            Else

                cotaSecc = CotaAgua.GetValue(total - ii + 1 + contv)
                G.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).CotaAgua = cotaSecc
                G.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).TiranteMax = Tirante.GetValue(total - ii + 1 + contv)
                G.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).VelMedia = VelMedia.GetValue(total - ii + 1 + contv)

                cvertices = UBound(G.Rio(Rio).Reach(Reach).RS(ii).XS_xyz, 1)
                Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_xyz = New Double(cvertices, 2) {}

                Array.Copy(G.Rio(Rio).Reach(Reach).RS(ii).XS_xyz, Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_xyz, G.Rio(Rio).Reach(Reach).RS(ii).XS_xyz.Length)

                Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_PointType = New PointType(cvertices) {}
                Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).VelMedia_PointType = New PointType(cvertices) {}

                Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).EspejoAguaMD = New PointType
                Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).EspejoAguaMI = New PointType

                For cx = 1 To cvertices
                    bci = G.Rio(Rio).Reach(Reach).RS(ii).XS_xyz(cx, 2)
                    valor = G.Rio(Rio).Reach(Reach).RS(ii).Stat_Elev(cx, 0)
                    If valor < LeveeStaLeft.GetValue(total - ii + 1 + contv) Then
                        If cotaSecc < LeveeElLeft.GetValue(total - ii + 1 + contv) Then
                            Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_xyz(cx, 2) = 0.0
                        Else
                            tiranteY = Math.Max(cotaSecc - bci, 0.0F)
                            Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_xyz(cx, 2) = tiranteY
                        End If
                    ElseIf LeveeStaRight.GetValue(total - ii + 1 + contv) > 0 And valor > LeveeStaRight.GetValue(total - ii + 1 + contv) Then
                        If cotaSecc < LeveeElRight.GetValue(total - ii + 1 + contv) Then
                            Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_xyz(cx, 2) = 0.0
                        Else
                            tiranteY = Math.Max(cotaSecc - bci, 0.0F)
                            Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_xyz(cx, 2) = tiranteY
                        End If
                    Else
                        tiranteY = Math.Max(cotaSecc - bci, 0.0F)
                        Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_xyz(cx, 2) = tiranteY
                    End If

                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_PointType(cx) = New PointType
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_PointType(cx).x = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_xyz(cx, 0)
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_PointType(cx).y = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_xyz(cx, 1)
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_PointType(cx).z = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_xyz(cx, 2)

                    '---> Armamos la velocidad media
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).VelMedia_PointType(cx) = New PointType
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).VelMedia_PointType(cx).x = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_xyz(cx, 0)
                    Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).VelMedia_PointType(cx).y = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_xyz(cx, 1)

                    If Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_PointType(cx).z > 0 Then
                        Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).VelMedia_PointType(cx).z = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).VelMedia
                    Else
                        Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).VelMedia_PointType(cx).z = 0
                    End If

                    If Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).EspejoAguaMD Is Tvertices And tiranteY > 0 Then Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).EspejoAguaMD = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_PointType(cx)
                    If tiranteY > 0 Then Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).EspejoAguaMI = Tgrid.Rio(Rio).Reach(Reach).RS(ii).Perfil(Prof).Tirante_PointType(cx)
                Next
            End If
        Next

        Return Tgrid

    End Function


    ''' <summary>
    ''' Builds a depth grid over the UTM bounds for profile or event Prof. Each strip sets the grid
    ''' points that fall inside it to a value interpolated between its two sections; points outside
    ''' every strip keep the grid's initial value.
    ''' </summary>
    Private Function CreaMalla(ByVal Prof As Integer, ByVal G As GeomData) As ModGRN
        Dim lim As BoundingBox = Limites(False)

        Dim p0 As New PointType

        Dim GridTirante As New ModGRN(TipoVariable.Z_var, mvarNxAME, mvarNyAME, lim.Xmin, lim.Xmax, lim.Ymin, lim.Ymax, 0, -1.0E+20)

        Dim nrios As Integer = hecras.Geometry.nRiver
        Dim ssimple As Boolean = True

        Dim indmas1 As Integer = 0

        For cont_rio = 1 To nrios

            For cont_reach = 1 To hecras.Geometry.nReach(cont_rio)

                Dim nsecc As Integer = hecras.Geometry.nNode(cont_rio, cont_reach)

                ' Strips are stored on the first node of each pair, so the last node never starts
                ' one.
                For cont_secc = 1 To nsecc - 1

                    If cont_secc < nsecc Then

                        Dim P_min As New PointType
                        Dim P_max As New PointType

                        If Not G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc).RS_Polygono Is Nothing Then

                            ssimple = True
                            indmas1 = 0

                            ' Finds the node that closes this strip: the next node holding a strip
                            ' of its own, or the last node. Example: strip on node 2, nodes 3 and
                            ' 4 without strips, node 5 with one gives indmas1 = 2 and pairs nodes
                            ' 2 and 5.
                            Do While ssimple
                                If G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc + 1 + indmas1).RS_Polygono Is Nothing And cont_secc + 1 + indmas1 < nsecc Then
                                    indmas1 += 1
                                Else
                                    ssimple = False
                                End If
                            Loop

                            ' The strip's bounding box is turned into grid indices, and the loops
                            ' run one index past the high end so edge cells are tested too.
                            G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc).RS_Polygono.GetBounds(P_min, P_max, True)
                            Dim lim2 As New BoundingBox(P_max.x, P_min.x, P_max.y, P_min.y)
                            Dim pMin As System.Drawing.Point = GridTirante.SacaIndices(New PointType(lim2.Xmin, lim2.Ymin, 0), TipoInterpolacion.porCelda)
                            Dim pMax As System.Drawing.Point = GridTirante.SacaIndices(New PointType(lim2.Xmax, lim2.Ymax, 0), TipoInterpolacion.porCelda)

                            For ty = pMin.Y To pMax.Y + 1

                                For tx = pMin.X To pMax.X + 1
                                    p0 = GridTirante.GetCoordinates(tx, ty)

                                    ' InterpolaSecciones blends the nearest depth on each of the
                                    ' two sections by inverse distance.
                                    If G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc).RS_Polygono.InsidePol(p0) Then
                                        Dim valor As Double = InterpolaSecciones(p0, G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc).Perfil(Prof).Tirante_PointType, G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc + 1 + indmas1).Perfil(Prof).Tirante_PointType)
                                        GridTirante.SetZValue(tx, ty, valor)
                                    End If

                                Next

                            Next

                        End If

                    End If

                Next

            Next

        Next

        Return GridTirante

    End Function

    ''' <summary>
    ''' Same procedure as CreaMalla, interpolating the velocity points instead of the depths.
    ''' </summary>
    Private Function CreaMallaVelMedia(ByVal Prof As Integer, ByVal G As GeomData) As ModGRN
        Dim lim As BoundingBox = Limites(False)

        Dim p0 As New PointType

        Dim GridVelMedia As New ModGRN(TipoVariable.Z_var, mvarNxAME, mvarNyAME, lim.Xmin, lim.Xmax, lim.Ymin, lim.Ymax, 0, -1.0E+20)

        Dim nrios As Integer = hecras.Geometry.nRiver
        Dim ssimple As Boolean = True

        Dim indmas1 As Integer = 0

        For cont_rio = 1 To nrios

            For cont_reach = 1 To hecras.Geometry.nReach(cont_rio)

                Dim nsecc As Integer = hecras.Geometry.nNode(cont_rio, cont_reach)

                For cont_secc = 1 To nsecc - 1

                    If cont_secc < nsecc Then

                        Dim P_min As New PointType
                        Dim P_max As New PointType

                        If Not G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc).RS_Polygono Is Nothing Then

                            ssimple = True
                            indmas1 = 0

                            Do While ssimple
                                If G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc + 1 + indmas1).RS_Polygono Is Nothing And cont_secc + 1 + indmas1 < nsecc Then
                                    indmas1 += 1
                                Else
                                    ssimple = False
                                End If
                            Loop

                            G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc).RS_Polygono.GetBounds(P_min, P_max, True)
                            Dim lim2 As New BoundingBox(P_max.x, P_min.x, P_max.y, P_min.y)
                            Dim pMin As System.Drawing.Point = GridVelMedia.SacaIndices(New PointType(lim2.Xmin, lim2.Ymin, 0), TipoInterpolacion.porCelda)
                            Dim pMax As System.Drawing.Point = GridVelMedia.SacaIndices(New PointType(lim2.Xmax, lim2.Ymax, 0), TipoInterpolacion.porCelda)

                            For ty = pMin.Y To pMax.Y + 1

                                For tx = pMin.X To pMax.X + 1
                                    p0 = GridVelMedia.GetCoordinates(tx, ty)

                                    If G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc).RS_Polygono.InsidePol(p0) Then
                                        Dim valor As Double = InterpolaSecciones(p0, G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc).Perfil(Prof).VelMedia_PointType, G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc + 1 + indmas1).Perfil(Prof).VelMedia_PointType)
                                        GridVelMedia.SetZValue(tx, ty, valor)
                                    End If

                                Next

                            Next

                        End If

                    End If

                Next

            Next

        Next

        Return GridVelMedia

    End Function

    ''' <summary>
    ''' Builds a grid of flood residence time in hours for one event: the output interval is read
    ''' from the plan file, and each grid point inside a strip counts its longest run of wet output
    ''' times.
    ''' </summary>
    Private Function CreaMallaTiempoResid(ByVal Escenario As Integer, ByVal nTiempos As Integer, ByVal G As GeomData) As ModGRN

        Dim lim As BoundingBox = Limites(False)

        Dim Ptest As New PointType

        Dim GridTiempoResid As New ModGRN(TipoVariable.Z_var, mvarNxAME, mvarNyAME, lim.Xmin, lim.Xmax, lim.Ymin, lim.Ymax, 0, -1.0E+20)


        Dim PlanFile As String = mvarPlan

        ' Reads the plan until the first "Instantaneous Interval" line; the inner loop scans that
        ' line for the first unit letter.
        Dim fichplan As New StreamReader(PlanFile)
        Dim linea As String = ""
        Dim cont As Boolean = False
        Dim ind As Integer = 25

        Do While cont = False And fichplan.EndOfStream = False
            linea = fichplan.ReadLine
            If Mid(linea, 1, 22) = "Instantaneous Interval" Then
                Do While cont = False
                    ' The number must be followed by one of S, M, H, D, W or Y. ind starts at 25, so
                    ' at least one digit is assumed.
                    If Mid(linea, ind, 1) = "S" Or Mid(linea, ind, 1) = "M" Or Mid(linea, ind, 1) = "H" Or Mid(linea, ind, 1) = "D" Or Mid(linea, ind, 1) = "W" Or Mid(linea, ind, 1) = "Y" Then
                        cont = True
                    Else
                        ind += 1
                    End If
                Loop
            End If
        Loop

        fichplan.Close()

        ' Example: "Instantaneous Interval=15MIN" has the number in columns 24 and 25 and the unit
        ' at 26, so ind = 26, Paso = 15 and Unidades = "MIN", giving 0.25 hours.
        Dim Paso As Double = CInt(Mid(linea, 24, ind - 24))
        Dim Unidades As String = Trim(Mid(linea, ind, 8))

        ' Paso ends up in hours. SEC divides by 3600, MIN by 60, DAY multiplies by 24 and WEEK
        ' by 168. Any other unit text, HOUR included, keeps the number as it is.
        If Unidades = "SEC" Then
            Paso = Paso / 3600
        ElseIf Unidades = "MIN" Then
            Paso = Paso / 60
        ElseIf Unidades = "DAY" Then
            Paso = Paso * 24
        ElseIf Unidades = "WEEK" Then
            Paso = Paso * 7 * 24
        End If

        Dim nrios As Integer = hecras.Geometry.nRiver
        Dim ssimple As Boolean = True

        Dim indmas1 As Integer = 0

        Dim cont_t As Integer
        Dim VecTiempos As Integer

        For cont_rio = 1 To nrios

            For cont_reach = 1 To hecras.Geometry.nReach(cont_rio)

                Dim nsecc As Integer = hecras.Geometry.nNode(cont_rio, cont_reach)

                ' Strips and their closing nodes are found as in CreaMalla.
                For cont_secc = 1 To nsecc - 1

                    If cont_secc < nsecc Then

                        Dim P_min As New PointType
                        Dim P_max As New PointType

                        If Not G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc).RS_Polygono Is Nothing Then

                            ssimple = True
                            indmas1 = 0

                            Do While ssimple
                                If G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc + 1 + indmas1).RS_Polygono Is Nothing And cont_secc + 1 + indmas1 < nsecc Then
                                    indmas1 += 1
                                Else
                                    ssimple = False
                                End If
                            Loop

                            G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc).RS_Polygono.GetBounds(P_min, P_max, True)
                            Dim lim2 As New BoundingBox(P_max.x, P_min.x, P_max.y, P_min.y)
                            Dim pMin As System.Drawing.Point = GridTiempoResid.SacaIndices(New PointType(lim2.Xmin, lim2.Ymin, 0), TipoInterpolacion.porCelda)
                            Dim pMax As System.Drawing.Point = GridTiempoResid.SacaIndices(New PointType(lim2.Xmax, lim2.Ymax, 0), TipoInterpolacion.porCelda)

                            For ty = pMin.Y To pMax.Y + 1

                                For tx = pMin.X To pMax.X + 1
                                    Ptest = GridTiempoResid.GetCoordinates(tx, ty)

                                    G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc).RS_Polygono.InsidePol(Ptest)
                                    If G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc).RS_Polygono.InsidePol(Ptest) Then
                                        VecTiempos = 0
                                        cont_t = 0

                                        ' Residence time is the longest run of consecutive output
                                        ' times with positive interpolated depth, multiplied by
                                        ' the step. Depths 0, 0.2, 0.4, 0.5, 0, 0.1 with Paso 0.25
                                        ' give a run of 3, which is 0.75 hours.
                                        ' Profile 1 is the maximum, so the output times start at profile 2.
                                        For cont_times = 2 To nTiempos

                                            ' Depth at the point for time cont_times, interpolated
                                            ' between the two sections the same way CreaMalla does
                                            ' for the first profile.
                                            If InterpolaSecciones(Ptest, G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc).EscenarioUnsteady(Escenario).TiempoUnsteady(cont_times).Tirante_PointType, G.Rio(cont_rio).Reach(cont_reach).RS(cont_secc + 1 + indmas1).EscenarioUnsteady(Escenario).TiempoUnsteady(cont_times).Tirante_PointType) > 0 Then
                                                VecTiempos += 1
                                            Else
                                                VecTiempos = 0
                                            End If
                                            cont_t = Math.Max(VecTiempos, cont_t)

                                        Next

                                        GridTiempoResid.SetZValue(tx, ty, cont_t * Paso)
                                    End If

                                Next

                            Next

                        End If

                    End If

                Next

            Next

        Next


        Return GridTiempoResid

    End Function

    ''' <summary>
    ''' Adds to the caller's list the name, columns 19 to 68 of the "Boundary Location=" line, of
    ''' each boundary with a flow or lateral inflow hydrograph on one of the next two lines; a
    ''' "Friction Slope=" line right after excludes it. These strings, in file order, are what
    ''' ArmaArchivosUnsteady2oMASEntradas compares.
    ''' </summary>
    Public Sub CreaListaPtosEntradaCaudal(ByRef PtosCondFronteraunsteady As ArrayList)

        Dim fich As New StreamReader(mvarUnsteadyFlow)

        Do While fich.EndOfStream = False
            Dim linea As String
            linea = fich.ReadLine
            If Mid(linea, 1, 18) = "Boundary Location=" Then
                Dim linea2 As String = fich.ReadLine
                If Mid(linea2, 1, 15) <> "Friction Slope=" Then
                    If Mid(linea2, 1, 26) = "Lateral Inflow Hydrograph=" Or Mid(linea2, 1, 16) = "Flow Hydrograph=" Then
                        PtosCondFronteraunsteady.Add(Mid(linea, 19, 50))
                    Else
                        linea2 = fich.ReadLine
                        If Mid(linea2, 1, 26) = "Lateral Inflow Hydrograph=" Or Mid(linea2, 1, 16) = "Flow Hydrograph=" Then
                            PtosCondFronteraunsteady.Add(Mid(linea, 19, 50))
                        End If
                    End If
                End If
            End If
        Loop

        fich.Close()

    End Sub

    ''' <summary>
    ''' Sets mvarLimites to the smallest and largest x and y of all cut-line points of nodes with
    ''' station data, in UTM. Example: points (10, 5) and (4, 9) give x from 4 to 10 and y from 5 to
    ''' 9.
    ''' </summary>
    Private Sub CalculaLimites(ByVal Method As String, ByVal nEscenarios As Integer)

        If Not mvarInicializada Then Exit Sub

        Dim minx As Double = 1.0E+20
        Dim maxx As Double = -1.0E+20
        Dim miny As Double = 1.0E+20
        Dim maxy As Double = -1.0E+20

        For contRio = 1 To hecras.Geometry.nRiver
            For contReach = 1 To hecras.Geometry.nReach(contRio)
                For contNodo = 1 To hecras.Geometry.nNode(contRio, contReach)

                    If Method <> "HMS" Then
                        Dim prof As Integer = hecras.SteadyFlow_nProfile
                    End If

                    For contPto = 1 To hecras.Geometry.NodeCutLine_nPoints(contRio, contReach, contNodo)
                        If Not mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).Stat_Elev Is Nothing Then
                            minx = Math.Min(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).LinePoint(contPto, 0), minx)
                            miny = Math.Min(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).LinePoint(contPto, 1), miny)

                            maxx = Math.Max(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).LinePoint(contPto, 0), maxx)
                            maxy = Math.Max(mvarGeometria.Rio(contRio).Reach(contReach).RS(contNodo).LinePoint(contPto, 1), maxy)

                        End If

                    Next

                Next

            Next

        Next

        mvarLimites = New BoundingBox(minx, maxx, miny, maxy)

    End Sub

    ''' <summary>
    ''' Interpolates between two sections: finds the nearest point on each polyline and weights each
    ''' one's z by the other's distance. Example: distances 10 and 30 with z 2 and 1 give 0.75 × 2 +
    ''' 0.25 × 1 = 1.75.
    ''' </summary>
    Private Function InterpolaSecciones(ByVal Punto As PointType, ByVal Secc1() As PointType, ByVal Secc2() As PointType) As Double

        Dim pt1 As PointType = PuntoMasCercano(Punto, Secc1)

        Dim pt2 As PointType = PuntoMasCercano(Punto, Secc2)

        Dim MD1 As Double = (pt1 - Punto).DistanceXY
        Dim MD2 As Double = (pt2 - Punto).DistanceXY
        Dim sumDM As Double = MD1 + MD2
        Dim PD1 As Double = MD2 / sumDM
        Dim PD2 As Double = MD1 / sumDM

        ' When both distances are 0 the plain average is used.
        If sumDM = 0 Then
            InterpolaSecciones = (pt1.z + pt2.z) / 2
        Else
            InterpolaSecciones = PD1 * pt1.z + PD2 * pt2.z
        End If

    End Function

    ''' <summary>
    ''' Returns the nearest point to Sitio in x, y on the polyline Seccion, points used from 1, with
    ''' z interpolated along the segment that holds it. A section with fewer than two points returns
    ''' a new default point.
    ''' </summary>
    Private Function PuntoMasCercano(ByVal Sitio As PointType, ByVal Seccion() As PointType) As PointType

        Dim DistMin As Double = 1.0E+20
        Dim PtoMasCercano As New PointType

        For cont = 1 To (UBound(Seccion) - 1)
            Dim M As New Segmento(Seccion(cont), Seccion(cont + 1))

            Dim PtoMasCercanoMD As New PointType
            Dim dist As Double = M.MinDistToSite(Sitio, PtoMasCercanoMD)

            If dist < DistMin Then
                DistMin = dist

                ' z is linear along the segment. Example: ends with z 0 and 2 and the nearest
                ' point a quarter of the way from the first end give weights 0.75 and 0.25, so z =
                ' 0.5. A zero-length segment uses the average.
                Dim dm1 As Double = (M.Vertice(1) - PtoMasCercanoMD).DistanceXY
                Dim dm2 As Double = (M.Vertice(2) - PtoMasCercanoMD).DistanceXY
                Dim sumdm As Double = dm1 + dm2
                Dim Peso1 As Double = dm2 / sumdm
                Dim Peso2 As Double = dm1 / sumdm
                If sumdm = 0 Then
                    PtoMasCercano.z = (M.Vertice(1).z + M.Vertice(2).z) / 2
                Else
                    PtoMasCercano.z = Peso1 * M.Vertice(1).z + Peso2 * M.Vertice(2).z
                End If

                PtoMasCercano.x = PtoMasCercanoMD.x
                PtoMasCercano.y = PtoMasCercanoMD.y

            End If

        Next

        Return PtoMasCercano

    End Function

    ''' <summary>
    ''' Builds a two-intensity scenario: intensity 1 from the first grid and intensity 2 from the
    ''' second, each stored as the value grid plus a grid of 0.4 times its absolute value. Cells are
    ''' copied over the first grid's Nx × Ny, so the second grid must be at least that size.
    ''' </summary>
    Private Function ArmaEscenario2(ByVal NameScen As String, ByVal Frecuencia As Double, ByVal GridTirante As ModGRN, ByVal GridVelMedia As ModGRN) As EscenarioNormal

        Dim HeaderTirante As GridHeader
        Dim HeaderVelMedia As GridHeader

        HeaderTirante = GridTirante.MyGridHeader
        HeaderVelMedia = GridVelMedia.MyGridHeader

        Dim esc As New EscenarioNormal(2, 2, Frecuencia, NameScen)

        esc.mvarGrids(1, 1) = New ModGRN(Enumeraciones.TipoVariable.Z_var, HeaderTirante)
        esc.mvarGrids(1, 2) = New ModGRN(Enumeraciones.TipoVariable.Z_var, HeaderTirante)
        esc.mvarGrids(2, 1) = New ModGRN(Enumeraciones.TipoVariable.Z_var, HeaderVelMedia)
        esc.mvarGrids(2, 2) = New ModGRN(Enumeraciones.TipoVariable.Z_var, HeaderVelMedia)


        For ty = 1 To GridTirante.Ny

            For tx = 1 To GridTirante.Nx
                Dim valor As Double = GridTirante.GetZ(tx, ty)
                esc.mvarGrids(1, 1).SetZValue(tx, ty, CSng(valor))
                ' Example: a value of 2.5 gives 1.0 in the second grid; both are stored as Single.
                esc.mvarGrids(1, 2).SetZValue(tx, ty, CSng(Math.Abs(0.4 * valor)))

                Dim valor2 As Double = GridVelMedia.GetZ(tx, ty)
                esc.mvarGrids(2, 1).SetZValue(tx, ty, CSng(valor2))
                esc.mvarGrids(2, 2).SetZValue(tx, ty, CSng(Math.Abs(0.4 * valor2)))

            Next

        Next

        Return esc

    End Function

    ''' <summary>
    ''' Three-intensity version of ArmaEscenario2, with the third grid as intensity 3; all grids are
    ''' read over the first grid's size.
    ''' </summary>
    Private Function ArmaEscenario3(ByVal NameScen As String, ByVal Frecuencia As Double, ByVal GridTirante As ModGRN, ByVal GridVelMedia As ModGRN, ByVal GridTiempoResid As ModGRN) As EscenarioNormal

        Dim HeaderTirante As GridHeader
        Dim HeaderVelMedia As GridHeader
        Dim HeaderTiempoResid As GridHeader

        HeaderTirante = GridTirante.MyGridHeader
        HeaderVelMedia = GridVelMedia.MyGridHeader
        HeaderTiempoResid = GridTiempoResid.MyGridHeader

        Dim esc As New EscenarioNormal(3, 2, Frecuencia, NameScen)

        esc.mvarGrids(1, 1) = New ModGRN(Enumeraciones.TipoVariable.Z_var, HeaderTirante)
        esc.mvarGrids(1, 2) = New ModGRN(Enumeraciones.TipoVariable.Z_var, HeaderTirante)
        esc.mvarGrids(2, 1) = New ModGRN(Enumeraciones.TipoVariable.Z_var, HeaderVelMedia)
        esc.mvarGrids(2, 2) = New ModGRN(Enumeraciones.TipoVariable.Z_var, HeaderVelMedia)
        esc.mvarGrids(3, 1) = New ModGRN(Enumeraciones.TipoVariable.Z_var, HeaderTiempoResid)
        esc.mvarGrids(3, 2) = New ModGRN(Enumeraciones.TipoVariable.Z_var, HeaderTiempoResid)


        For ty = 1 To GridTirante.Ny

            For tx = 1 To GridTirante.Nx
                Dim valor As Double = GridTirante.GetZ(tx, ty)
                esc.mvarGrids(1, 1).SetZValue(tx, ty, CSng(valor))
                esc.mvarGrids(1, 2).SetZValue(tx, ty, CSng(Math.Abs(0.4 * valor)))

                Dim valor2 As Double = GridVelMedia.GetZ(tx, ty)
                esc.mvarGrids(2, 1).SetZValue(tx, ty, CSng(valor2))
                esc.mvarGrids(2, 2).SetZValue(tx, ty, CSng(Math.Abs(0.4 * valor2)))

                Dim valor3 As Double = GridTiempoResid.GetZ(tx, ty)
                esc.mvarGrids(3, 1).SetZValue(tx, ty, CSng(valor3))
                esc.mvarGrids(3, 2).SetZValue(tx, ty, CSng(Math.Abs(0.4 * valor3)))

            Next

        Next

        Return esc

    End Function

    ''' <summary>
    ''' One-intensity version: the value grid plus the 0.4 × |value| grid, both with Grid's header.
    ''' </summary>
    Private Function ArmaEscenario1(ByVal NameScen As String, ByVal Frecuencia As Double, ByVal Grid As ModGRN) As EscenarioNormal

        Dim HeaderTirante As GridHeader

        HeaderTirante = Grid.MyGridHeader

        Dim esc As New EscenarioNormal(1, 2, Frecuencia, NameScen)

        esc.mvarGrids(1, 1) = New ModGRN(Enumeraciones.TipoVariable.Z_var, HeaderTirante)
        esc.mvarGrids(1, 2) = New ModGRN(Enumeraciones.TipoVariable.Z_var, HeaderTirante)


        For ty = 1 To Grid.Ny

            For tx = 1 To Grid.Nx
                Dim valor As Double = Grid.GetZ(tx, ty)
                esc.mvarGrids(1, 1).SetZValue(tx, ty, CSng(valor))
                esc.mvarGrids(1, 2).SetZValue(tx, ty, CSng(Math.Abs(0.4 * valor)))

            Next

        Next

        Return esc

    End Function

    ''' <summary>
    ''' Moves the grid header from UTM to degrees by converting its lower-left and upper-right
    ''' corners; Nx, Ny, the z range and the cell values are kept, so cells become evenly spaced in
    ''' degrees. G itself is changed and returned.
    ''' </summary>
    Private Function GRN_UTMaGeo(ByVal G As ModGRN) As ModGRN
        Dim limites1 As New PointType
        Dim limites2 As New PointType
        Dim utm As New PointType

        utm.x = G.Xlo
        utm.y = G.Ylo

        limites1 = TransformaUTM(utm)

        utm.x = G.Xhi
        utm.y = G.Yhi

        limites2 = TransformaUTM(utm)

        G.SetGridHeader(New GridHeader(G.Nx, G.Ny, limites1.x, limites2.x, limites1.y, limites2.y, G.Zlo, G.Zhi))

        Return G

    End Function

    ''' <summary>
    ''' Converts a UTM point to longitude (x) and latitude (y) in degrees with the stored datum,
    ''' hemisphere and zone; z is copied.
    ''' </summary>
    Private Function TransformaUTM(ByVal XY As PointType) As PointType

        Dim datum As DatosElipsoide = DatumData(mvarNombreDatum)

        Dim param() As Double = CalculaParamConversion(XY, datum)

        Dim PtoArres As New PointType()

        PtoArres.x = param(0)
        ' CalculaParamConversion returns longitude already in degrees and latitude in radians, so
        ' only y is converted here.
        PtoArres.y = param(1) * (180 / Math.PI)
        PtoArres.z = XY.z

        Return PtoArres

    End Function

    ''' <summary>
    ''' Returns semi-major axis a and semi-minor axis b in metres for a named ellipsoid, plus first
    ''' eccentricity e1 = √(a² − b²)/a, second eccentricity e2 = √(a² − b²)/b and polar radius of
    ''' curvature c = a²/b. Names are matched after trimming, several in both Spanish and English
    ''' forms.
    ''' </summary>
    Private Function DatumData(ByVal Datum As String) As DatosElipsoide
        Dim Datos As New DatosElipsoide

        Select Case Trim(Datum)
            Case Is = "Airy,1830"
                Datos.a = 6377563.396
                Datos.b = 6356256.91
            Case Is = "Airy Modificado,1965", "Airy Modified,1965"
                Datos.a = 6377340.189
                Datos.b = 6356034.4479
            Case Is = "Bessel,1841"
                Datos.a = 6377397.155
                Datos.b = 6356078.96284
            Case Is = "Clarke,1866"
                Datos.a = 6378206.4
                Datos.b = 6356583.8
            Case Is = "Clarke,1880"
                Datos.a = 6378249.145
                Datos.b = 6356514.86955
            Case Is = "Fischer,1960"
                Datos.a = 6378166
                Datos.b = 6356784.28
            Case Is = "Fischer,1968"
                Datos.a = 6378150
                Datos.b = 6356768.33
            Case Is = "GRS80"
                Datos.a = 6378137
                Datos.b = 6356752.31414
            Case Is = "Hayford,1909"
                Datos.a = 6378388
                Datos.b = 6356911.94613
            Case Is = "Helmert,1906"
                Datos.a = 6378200
                Datos.b = 6356818.17
            Case Is = "Hough,1960"
                Datos.a = 6378270
                Datos.b = 6356794.343479
            Case Is = "Internacional,1909", "International,1909"
                Datos.a = 6378388
                Datos.b = 6356911.94613
            Case Is = "Internacional,1924", "International,1924"
                Datos.a = 6378388
                Datos.b = 6356911.94613
            Case Is = "Krasovsky,1940"
                Datos.a = 6378245
                Datos.b = 6356863.0188
            Case Is = "Mercury,1960"
                Datos.a = 6378166
                Datos.b = 6356784.283666
            Case Is = "Mercury Modificado,1968", "Mercury Modified,1968"
                Datos.a = 6378150
                Datos.b = 6356768.337303
            Case Is = "Nuevo Internacional,1967", "New International,1967"
                Datos.a = 6378157.5
                Datos.b = 6356772.2
            Case Is = "Sudamericano,1969", "Southamerican,1969"
                Datos.a = 6378160
                Datos.b = 6356774.72
            Case Is = "Walbeck,1817"
                Datos.a = 6376896
                Datos.b = 6355834.8467
            Case Is = "WGS66"
                Datos.a = 6378145
                Datos.b = 6356759.769356
            Case Is = "WGS72"
                Datos.a = 6378135
                Datos.b = 6356750.519915
            Case Is = "WGS84"
                Datos.a = 6378137
                Datos.b = 6356752.314245
        End Select

        Datos.e1 = Math.Sqrt(Datos.a ^ 2 - Datos.b ^ 2) / Datos.a
        Datos.e2 = Math.Sqrt(Datos.a ^ 2 - Datos.b ^ 2) / Datos.b
        Datos.c = Datos.a ^ 2 / Datos.b


        Return Datos

    End Function

    ''' <summary>
    ''' Inverse UTM by series expansion, returning longitude in degrees and latitude in radians.
    ''' Every point first loses the 500,000 m false easting, and southern points also lose the
    ''' 10,000,000 m false northing.
    ''' </summary>
    Private Function CalculaParamConversion(ByVal XY As PointType, ByVal Datum As DatosElipsoide) As Double()

        Dim y As Double = XY.y

        ' Only "Sur" or "South" count as southern; any other stored hemisphere is treated as
        ' northern.
        If mvarHemisferio = "Sur" Or mvarHemisferio = "South" Then
            y = y - 10000000
        End If

        Dim x As Double = XY.x - 500000
        ' Central meridian of the zone in degrees; zone 10 gives −123.
        Dim meridOrg As Double = 6 * mvarZonaUTM - 183

        Dim datos As New Parametros

        '--- Calculo de la latitud
        datos.fi = y / 6363651.2449104

        ' The first latitude estimate fi divides the northing by the constant in the code; nu is
        ' the radius of curvature at that latitude scaled by the 0.9996 UTM factor.
        datos.nu = 0.9996 * Datum.c / (1 + (Datum.e2 ^ 2) * (Math.Cos(datos.fi) ^ 2)) ^ (1 / 2)

        datos.a = x / datos.nu

        datos.A1 = Math.Sin(2 * datos.fi)

        datos.A2 = datos.A1 * (Math.Cos(datos.fi) ^ 2)

        datos.J2 = datos.fi + datos.A1 / 2

        datos.J4 = (3 * datos.J2 + datos.A2) / 4

        datos.J6 = (5 * datos.J4 + datos.A2 * (Math.Cos(datos.fi) ^ 2)) / 3

        ' alfa, beta and gama are the e2-based coefficients of the meridian arc series; Bfi is the
        ' scaled arc length at fi.
        datos.alfa = (3 / 4) * (Datum.e2 ^ 2)

        datos.beta = (5 / 3) * datos.alfa ^ 2

        datos.gama = (35 / 27) * datos.alfa ^ 3

        datos.Bfi = 0.9996 * Datum.c * (datos.fi - datos.alfa * datos.J2 + datos.beta * datos.J4 - datos.gama * datos.J6)

        datos.b = (y - datos.Bfi) / datos.nu

        ' xi and eta are the corrected easting and northing terms; deltalambda, the longitude
        ' offset from the central meridian, comes from sinh(xi) and cos(eta).
        datos.zeta = ((Datum.e2 ^ 2) * (datos.a ^ 2)) / 2 * (Math.Cos(datos.fi) ^ 2)

        datos.xi = datos.a * (1 - datos.zeta / 3)

        datos.eta = datos.b * (1 - datos.zeta) + datos.fi

        datos.SenHxi = (Math.E ^ datos.xi - Math.E ^ (-datos.xi)) / 2

        datos.deltalambda = Math.Atan(datos.SenHxi / Math.Cos(datos.eta))

        datos.tau = Math.Atan(Math.Cos(datos.deltalambda) * Math.Tan(datos.eta))

        ' Longitude in degrees: the offset plus the central meridian.
        datos.lambda = datos.deltalambda * (180 / Math.PI) + meridOrg

        '--- Calculo de la latitud final
        datos.fi_final = datos.fi + (1 + (Datum.e2 ^ 2) * (Math.Cos(datos.fi) ^ 2) - (3 / 2) * (Datum.e2 ^ 2) * Math.Sin(datos.fi) * Math.Cos(datos.fi) * (datos.tau - datos.fi)) * (datos.tau - datos.fi)

        Dim Res(1) As Double
        Res(0) = datos.lambda
        Res(1) = datos.fi_final

        Return Res

    End Function

    ''' <summary>
    ''' Forward UTM from degrees, always with the WGS84 ellipsoid whatever mvarNombreDatum holds,
    ''' and with the stored zone and hemisphere. Scale factor 0.9996, false easting 500,000 m, false
    ''' northing 10,000,000 m in the south and 0 in the north.
    ''' </summary>
    Public Function TransformaGEOaUTM(ByVal GEO As PointType) As PointType

        Dim PtoArres As New PointType()

        Dim fi As Double = GEO.y * Math.PI / 180
        Dim lambda As Double = GEO.x * Math.PI / 180

        Dim datum As DatosElipsoide = DatumData("WGS84")
        Dim meridOrg As Double = 6 * mvarZonaUTM - 183
        Dim k0 As Double = 0.9996
        Dim X0 As Integer = 500000
        Dim Y0 As Integer
        If mvarHemisferio = "Sur" Or mvarHemisferio = "South" Then Y0 = 10000000

        ' n2 is the second eccentricity squared, ni the prime-vertical radius, T and C the tan²
        ' and n2·cos² terms, and A the longitude offset from the central meridian times
        ' cos(latitude), in radians.
        Dim n2 As Double = (datum.e1 ^ 2) / (1 - datum.e1 ^ 2)

        Dim ni As Double = datum.a / Math.Sqrt(1 - (datum.e1 ^ 2) * (Math.Sin(fi) ^ 2))
        Dim T As Double = (Math.Tan(fi)) ^ 2
        Dim C As Double = n2 * (Math.Cos(fi) ^ 2)

        Dim A As Double = (lambda - meridOrg * Math.PI / 180) * Math.Cos(fi)

        Dim M1 As Double = 1 - (datum.e1 ^ 2) / 4 - 3 * (datum.e1 ^ 4) / 64 - 5 * (datum.e1 ^ 6) / 256

        Dim M2 As Double = 3 * (datum.e1 ^ 2) / 8 + 3 * (datum.e1 ^ 4) / 32 + 45 * (datum.e1 ^ 6) / 1024

        Dim M3 As Double = 15 * (datum.e1 ^ 4) / 256 + 45 * (datum.e1 ^ 6) / 1024

        Dim M4 As Double = 35 * (datum.e1 ^ 6) / 3072

        ' M is the meridian arc length from the equator to the latitude.
        Dim M As Double = datum.a * (M1 * fi - M2 * Math.Sin(2 * fi) + M3 * Math.Sin(4 * fi) - M4 * Math.Sin(6 * fi))

        Dim M0 As Double = 0

        ' Easting from the series in A, plus the false easting.
        PtoArres.x = k0 * ni * (A + (1 - T + C) * (A ^ 3) / 6 + (5 - 18 * T + (T ^ 2) + 72 * C - 58 * n2) * (A ^ 5) / 120) + X0

        Dim y1 As Double = (A ^ 2) / 2

        Dim y2 As Double = (A ^ 4) / 24 * (5 - T + 9 * C + 4 * C ^ 2)

        Dim y3 As Double = (A ^ 6) / 720 * (61 - 58 * T + (T ^ 2) + 600 * C - 330 * n2)

        ' Northing from the arc length and the series in A, plus the false northing for the
        ' hemisphere.
        PtoArres.y = k0 * ((M - M0) + ni * Math.Tan(fi) * (y1 + y2 + y3)) + Y0

        Return PtoArres

    End Function

    ''' <summary>
    ''' Formats discharge texts into rows of ten right-aligned 8-character fields. Example: 12
    ''' values give 2 rows, of 80 and 16 characters. Elements of D are changed in place.
    ''' </summary>
    Private Function FormatProfilesNames(ByVal D As String()) As String()

        Dim DL As Integer = Math.Ceiling(D.Count / 10)
        Dim VectorColumns(DL - 1) As String
        Dim I As Integer = 0

        For J As Integer = 0 To (DL - 1)

            VectorColumns(J) = ""

            For C As Integer = 0 To 9

                If I > UBound(D) Then Exit For

                ' Longer texts are trimmed and cut to their first 8 characters: "1234.56789"
                ' becomes "1234.567".
                If D(I).Length > 8 Then
                    D(I) = Left(Trim(D(I)), 8)
                End If

                ' Zero or non-numeric text becomes "0.000001", so no written discharge is exactly
                ' zero.
                If Trim(D(I)) = "0" Or Not IsNumeric(Trim(D(I))) Then
                    D(I) = "0.000001"
                End If

                VectorColumns(J) &= D(I).PadLeft(8)
                I = I + 1
            Next

        Next

        Return VectorColumns

    End Function

    ''' <summary>
    ''' All-zero 2 × 2 grid over lim, used for profiles with no discharge.
    ''' </summary>
    Private Function CreaGRDCero(ByVal lim As BoundingBox) As ModGRN

        Dim Head As New GridHeader(2, 2, lim.Xmin, lim.Xmax, lim.Ymin, lim.Ymax, 0, 0)

        Dim G As New ModGRN(Enumeraciones.TipoVariable.Z_var, Head)

        For i2 = 1 To 2
            For j2 = 1 To 2
                G.SetZValue(j2, i2, 0)
            Next
        Next

        Return G

    End Function

    ''' <summary>
    ''' Writes the section points in UTM: per reach the node count, then per node its point count
    ''' followed by one x,y,z line per point. Numbers use the current culture's format.
    ''' </summary>
    Private Sub ImprimeSeccionesUTM(ByVal NomArch As String)

        Dim fich As New StreamWriter(NomArch, False)

        For cRio = 1 To UBound(mvarGeometria.Rio)
            For cReach = 1 To UBound(mvarGeometria.Rio(cRio).Reach)
                fich.WriteLine(UBound(mvarGeometria.Rio(cRio).Reach(cReach).RS).ToString)
                For cSecc = 1 To UBound(mvarGeometria.Rio(cRio).Reach(cReach).RS)
                    fich.WriteLine(UBound(mvarGeometria.Rio(cRio).Reach(cReach).RS(cSecc).XS_pt))
                    For cPto = 1 To UBound(mvarGeometria.Rio(cRio).Reach(cReach).RS(cSecc).XS_pt)
                        fich.WriteLine(mvarGeometria.Rio(cRio).Reach(cReach).RS(cSecc).XS_pt(cPto).x.ToString & "," & mvarGeometria.Rio(cRio).Reach(cReach).RS(cSecc).XS_pt(cPto).y.ToString & "," & mvarGeometria.Rio(cRio).Reach(cReach).RS(cSecc).XS_pt(cPto).z.ToString)
                    Next
                Next
            Next
        Next

        fich.Close()

    End Sub


    ''' <summary>
    ''' Same layout as ImprimeSeccionesUTM, with each point converted to longitude and latitude in
    ''' degrees.
    ''' </summary>
    Private Sub ImprimeSecciones(ByVal NomArch As String)
        Dim pUTM As New PointType

        Dim fich As New StreamWriter(NomArch, False)

        For cRio = 1 To UBound(mvarGeometria.Rio)
            For cReach = 1 To UBound(mvarGeometria.Rio(cRio).Reach)
                fich.WriteLine(UBound(mvarGeometria.Rio(cRio).Reach(cReach).RS).ToString)
                For cSecc = 1 To UBound(mvarGeometria.Rio(cRio).Reach(cReach).RS)
                    fich.WriteLine(UBound(mvarGeometria.Rio(cRio).Reach(cReach).RS(cSecc).XS_pt))
                    For cPto = 1 To UBound(mvarGeometria.Rio(cRio).Reach(cReach).RS(cSecc).XS_pt)
                        pUTM = TransformaUTM(mvarGeometria.Rio(cRio).Reach(cReach).RS(cSecc).XS_pt(cPto))
                        fich.WriteLine(pUTM.x.ToString & "," & pUTM.y.ToString & "," & pUTM.z.ToString)
                    Next
                Next
            Next
        Next

        fich.Close()

    End Sub


    ''' <summary>
    ''' Kills running ras processes from the matching folder, then creates and shows a new
    ''' controller and raises the first process named ras to high priority.
    ''' </summary>
    Public Sub New()

        '--- Matamos todos los procesos ras.exe que pudieran existir en el sistema.
        Dim p() As Process = Process.GetProcessesByName("ras")
        For i As Integer = 0 To p.Length - 1
            If InStr(p(i).MainModule.FileName, "\4.1.0\ras.exe") > 0 Then p(i).Kill()
        Next

        ' A second pass repeats the kills; its failures are ignored.
        Try
            '--- Matamos todos los procesos ras.exe que pudieran existir en el sistema.
            p = Process.GetProcessesByName("ras")
            For i As Integer = 0 To p.Length - 1
                If InStr(p(i).MainModule.FileName, "\4.1.0\ras.exe") > 0 Then p(i).Kill()
            Next
        Catch ex As Exception

        End Try

        '--- Inicializamos el controlador del HECRAS.
        FinalreleaseObject(hecras)
        ' The release call above receives Nothing, so only its process kills and collections take
        ' effect; a fresh controller is then created and shown.
        hecras = New RAS41.HECRASController
        hecras.ShowRas()

        '--- Ponemos maxima prioridad de ejecucion a HECRAS
        p = Process.GetProcessesByName("ras")

        ' Only the first process in the returned list is raised, and only when one exists.
        If p.Length > 0 Then p(0).PriorityClass = ProcessPriorityClass.High

    End Sub

End Class
