' Plain stand-in for the HEC-RAS 4.1 controller (RAS41.HECRASController); it is not HEC-RAS.
' It starts no process and shows no window. Project_Open reads the project from disk: the .prj, its
' current plan, the plan's geometry and its steady (fNN) or unsteady (uNN) flow file. Compute_CurrentPlan
' reads them again and, for each profile, finds at every cross section the water surface that carries
' the section's flow by Manning's equation (n = 0.035, energy slope from the bed). Out-arrays are
' 1-based. There are no levees: levee stations and elevations are 0.

Public Class HECRASController

    Private Const Manning As Double = 0.035
    Private Const MinSlope As Double = 0.0001

    Private Class FlowLocation
        Public River, Reach, RS As String
        ''' <summary>Q(p) is the flow of profile p (1-based).</summary>
        Public Q As Double()
    End Class

    Private mGeom As New HECRASGeometry
    Private mPrj As String = ""
    Private mTitle As String = "", mPlan As String = "", mGeomFile As String = ""
    Private mSteady As String = "", mUnsteady As String = ""
    Private mErrors As New List(Of String)
    Private mProfiles As New List(Of String)
    Private mFlows As New List(Of FlowLocation)

    Public Sub ShowRas()
    End Sub

    Public Sub Compute_Cancel()
    End Sub

    Public Sub Project_Open(ByRef ProjectFileName As String)
        mPrj = NormalPath(ProjectFileName)
        Load()
    End Sub

    Public Function CurrentProjectTitle() As String
        Return mTitle
    End Function

    Public Function CurrentProjectFile() As String
        Return mPrj
    End Function

    Public Function CurrentGeomFile() As String
        Return mGeomFile
    End Function

    Public Function CurrentPlanFile() As String
        Return mPlan
    End Function

    Public Function CurrentSteadyFile() As String
        Return mSteady
    End Function

    Public Function CurrentUnSteadyFile() As String
        Return mUnsteady
    End Function

    Public ReadOnly Property Geometry As HECRASGeometry
        Get
            Return mGeom
        End Get
    End Property

    ''' <summary>Number of steady profiles; 0 when the current plan is unsteady.</summary>
    Public ReadOnly Property SteadyFlow_nProfile As Integer
        Get
            Return If(mSteady = "", 0, mProfiles.Count)
        End Get
    End Property

    Public Sub Geometry_GetRivers(ByRef nRiver As Integer, ByRef River As Array)
        nRiver = mGeom.Rivers.Count
        River = NewArray(GetType(String), nRiver)
        For i = 1 To nRiver
            River.SetValue(mGeom.Rivers(i - 1), i)
        Next
    End Sub

    Public Sub Geometry_GetReaches(ByRef riv As Integer, ByRef nReach As Integer, ByRef Reach As Array)
        Dim l = mGeom.ReachesOf(riv)
        nReach = l.Count
        Reach = NewArray(GetType(String), nReach)
        For i = 1 To nReach
            Reach.SetValue(l(i - 1).Name, i)
        Next
    End Sub

    ''' <summary>All nodes of a reach, structures included, upstream first. NodeType: "" for a cross
    ''' section, "Culv", "BR", "MO", "IS" or "LS".</summary>
    Public Sub Geometry_GetNodes(ByRef riv As Integer, ByRef rch As Integer, ByRef nRS As Integer, ByRef RS As Array, ByRef NodeType As Array)
        Dim r = mGeom.Reach(riv, rch)
        nRS = If(r Is Nothing, 0, r.Nodes.Count)
        RS = NewArray(GetType(String), nRS)
        NodeType = NewArray(GetType(String), nRS)
        For i = 1 To nRS
            RS.SetValue(r.Nodes(i - 1).RS, i)
            NodeType.SetValue(r.Nodes(i - 1).Type, i)
        Next
    End Sub

    ''' <summary>Steady: the profile names. Unsteady: "Max WS", then one profile per instantaneous
    ''' output time.</summary>
    Public Sub Output_GetProfiles(ByRef nProfile As Integer, ByRef ProfileName As Array)
        nProfile = mProfiles.Count
        ProfileName = NewArray(GetType(String), nProfile)
        For i = 1 To nProfile
            ProfileName.SetValue(mProfiles(i - 1), i)
        Next
    End Sub

    ''' <summary>One variable of one profile at every cross section of a reach (nodes with station and
    ''' elevation data only), downstream first. nVar: 2 water surface, 4 maximum channel depth,
    ''' 23 mean velocity, 201/202 levee elevations and 265/266 levee stations (always 0). Throws when
    ''' there are no results for that reach and profile, or for another nVar.</summary>
    Public Sub Output_ReachOutput(ByRef riv As Integer, ByRef rch As Integer, ByRef prof As Integer, ByRef nVar As Integer, ByRef nRS As Integer, ByRef RS As Array, ByRef ChannelDist As Array, ByRef value As Array)
        Dim r = mGeom.Reach(riv, rch)
        If r Is Nothing OrElse r.Out Is Nothing OrElse prof < 1 OrElse prof > r.Out.GetUpperBound(0) Then
            Throw New ArgumentException("No computed results for river " & riv & ", reach " & rch & ", profile " & prof)
        End If
        Dim v As Integer
        Select Case nVar
            Case 2 : v = 0
            Case 4 : v = 1
            Case 23 : v = 2
            Case 201, 202, 265, 266 : v = -1
            Case Else : Throw New ArgumentException("Variable " & nVar & " is not available")
        End Select
        Dim xs = CrossSections(r)
        nRS = xs.Count
        RS = NewArray(GetType(String), nRS)
        ChannelDist = NewArray(GetType(Single), nRS)
        value = NewArray(GetType(Single), nRS)
        For k = 1 To nRS
            RS.SetValue(r.Nodes(xs(nRS - k)).RS, k)
            ChannelDist.SetValue(r.Dist(k), k)
            value.SetValue(If(v < 0, 0.0F, r.Out(prof, v, k)), k)
        Next
    End Sub

    ''' <summary>Reads the project again and computes every profile. Returns False, with the reasons in
    ''' Msg, when a file it needs is missing or cannot be read.</summary>
    Public Function Compute_CurrentPlan(ByRef nmsg As Integer, ByRef Msg As Array) As Boolean
        Load()
        If mErrors.Count = 0 Then Compute()
        nmsg = mErrors.Count
        Msg = NewArray(GetType(String), nmsg)
        For i = 1 To nmsg
            Msg.SetValue(mErrors(i - 1), i)
        Next
        Return nmsg = 0
    End Function

    ' ---------------------------------------------------------------- reading

    Private Sub Load()
        mTitle = "" : mPlan = "" : mGeomFile = "" : mSteady = "" : mUnsteady = ""
        mGeom = New HECRASGeometry
        mErrors.Clear() : mProfiles.Clear() : mFlows.Clear()
        If mPrj = "" Then mErrors.Add("No project is open.") : Return

        Dim prj = ReadLines(mPrj)
        If prj Is Nothing Then Return
        Dim stem = Path.Combine(Path.GetDirectoryName(mPrj), Path.GetFileNameWithoutExtension(mPrj)) & "."
        mTitle = Value(prj, "Proj Title=")
        Dim planExt = Value(prj, "Current Plan=")
        If planExt = "" Then mErrors.Add("The project names no current plan: " & mPrj) : Return
        mPlan = stem & planExt
        Dim plan = ReadLines(mPlan)
        If plan Is Nothing Then Return

        Dim geomExt = Value(plan, "Geom File="), flowExt = Value(plan, "Flow File=")
        If geomExt <> "" Then mGeomFile = stem & geomExt
        If LCase(Left(flowExt, 1)) = "u" Then
            mUnsteady = stem & flowExt
        ElseIf flowExt <> "" Then
            mSteady = stem & flowExt
        End If
        If mGeomFile = "" Then mErrors.Add("The plan names no geometry file: " & mPlan)
        If flowExt = "" Then mErrors.Add("The plan names no flow file: " & mPlan)

        Dim current As String = mGeomFile
        Try
            If mGeomFile <> "" Then ReadGeometry()
            current = mSteady & mUnsteady
            If mSteady <> "" Then ReadSteady()
            If mUnsteady <> "" Then ReadUnsteady(plan)
        Catch ex As Exception
            mErrors.Add("Cannot read " & current & ": " & ex.Message)
        End Try
    End Sub

    Private Sub ReadGeometry()
        Dim lines = ReadLines(mGeomFile)
        If lines Is Nothing Then Return
        Dim r As RasReach = Nothing
        Dim n As RasNode = Nothing
        Dim i As Integer = 0
        Do While i < lines.Length
            Dim t = lines(i)
            If t.StartsWith("River Reach=") Then
                Dim f = Split(Mid(t, 13), ",")
                If mGeom.Rivers.IndexOf(Trim(f(0))) < 0 Then mGeom.Rivers.Add(Trim(f(0)))
                r = New RasReach With {.River = mGeom.Rivers.IndexOf(Trim(f(0))) + 1, .Name = Trim(f(1))}
                mGeom.Reaches.Add(r)
                n = Nothing
            ElseIf t.StartsWith("Type RM Length L Ch R =") AndAlso r IsNot Nothing Then
                ' Fields: node type, river station, left overbank, main channel and right overbank
                ' lengths to the next node downstream.
                Dim f = Split(Mid(t, 24), ",")
                Dim kinds() As String = {"", "", "Culv", "BR", "MO", "IS", "LS"}
                Dim k = CInt(Number(f(0)))
                n = New RasNode With {.Type = If(k >= 0 AndAlso k <= 6, kinds(k), ""), .RS = Trim(f(1))}
                If f.Length > 3 AndAlso Trim(f(3)) <> "" Then n.ChannelLength = Number(f(3))
                r.Nodes.Add(n)
            ElseIf t.StartsWith("XS GIS Cut Line=") AndAlso n IsNot Nothing Then
                n.CutPoints = CInt(Number(Mid(t, 17)))
            ElseIf t.StartsWith("#Sta/Elev=") AndAlso n IsNot Nothing Then
                Dim c = CInt(Number(Mid(t, 11)))
                Dim v = Fields(lines, i, 2 * c, 8, 10)
                ReDim n.Sta(c - 1), n.Elev(c - 1)
                For k = 0 To c - 1
                    n.Sta(k) = v(2 * k)
                    n.Elev(k) = v(2 * k + 1)
                Next
            End If
            i += 1
        Loop
    End Sub

    ''' <summary>Profile names and, for each "River Rch &amp; RM=" location, one flow per profile.</summary>
    Private Sub ReadSteady()
        Dim lines = ReadLines(mSteady)
        If lines Is Nothing Then Return
        Dim np = CInt(Number(Value(lines, "Number of Profiles=")))
        Dim names = Split(Value(lines, "Profile Names="), ",")
        For p = 1 To np
            mProfiles.Add(If(p <= names.Length AndAlso Trim(names(p - 1)) <> "", Trim(names(p - 1)), "PF " & p))
        Next
        Dim i As Integer = 0
        Do While i < lines.Length
            If lines(i).StartsWith("River Rch & RM=") Then
                Dim f = Split(Mid(lines(i), 16), ",")
                Dim v = Fields(lines, i, np, 8, 10)
                v.Insert(0, 0)
                mFlows.Add(New FlowLocation With {.River = Trim(f(0)), .Reach = Trim(f(1)), .RS = Trim(f(2)), .Q = v.ToArray()})
            End If
            i += 1
        Loop
    End Sub

    ''' <summary>Output times from the plan's simulation window and instantaneous interval; flows from the
    ''' first boundary that has a flow hydrograph, or none when that boundary reads a DSS file.</summary>
    Private Sub ReadUnsteady(plan As String())
        Dim lines = ReadLines(mUnsteady)
        If lines Is Nothing Then Return
        Dim w = Split(Value(plan, "Simulation Date="), ",")
        Dim dt = Hours(Value(plan, "Instantaneous Interval="))
        If w.Length < 4 OrElse dt <= 0 Then Throw New InvalidDataException("no simulation window or instantaneous interval in the plan")
        Dim t0 = Moment(w(0), w(1)), t1 = Moment(w(2), w(3))
        Dim nt = CInt(Math.Floor((t1 - t0).TotalHours / dt + 0.000001)) + 1
        If nt < 1 Then Throw New InvalidDataException("the simulation window ends before it starts")
        mProfiles.Add("Max WS")
        For k = 0 To nt - 1
            mProfiles.Add(UCase(t0.AddHours(k * dt).ToString("ddMMMyyyy HHmm", CultureInfo.InvariantCulture)))
        Next

        Dim loc() As String = Nothing, hyd As List(Of Double) = Nothing
        Dim interval As Double = 0, dss As Boolean = False
        Dim i As Integer = 0
        Do While i < lines.Length
            Dim t = lines(i)
            If t.StartsWith("Boundary Location=") Then
                If hyd IsNot Nothing Then Exit Do
                loc = Split(Mid(t, 19), ",") : interval = 0 : dss = False
            ElseIf loc IsNot Nothing Then
                If t.StartsWith("Interval=") Then interval = Hours(Mid(t, 10))
                If t.StartsWith("Use DSS=") Then dss = Trim(Mid(t, 9)) = "True"
                If t.StartsWith("Flow Hydrograph=") Then hyd = Fields(lines, i, CInt(Number(Mid(t, 17))), 8, 10)
            End If
            i += 1
        Loop
        If hyd Is Nothing Then Return
        If Not dss AndAlso hyd.Count > 0 AndAlso interval <= 0 Then Throw New InvalidDataException("the flow hydrograph has no Interval=")

        Dim q(nt + 1) As Double
        For k = 0 To nt - 1
            If dss OrElse hyd.Count = 0 Then Continue For
            Dim x = k * dt / interval
            Dim j = CInt(Math.Floor(x))
            q(k + 2) = If(j >= hyd.Count - 1, hyd(hyd.Count - 1), hyd(j) + (hyd(j + 1) - hyd(j)) * (x - j))
        Next
        mFlows.Add(New FlowLocation With {.River = Trim(loc(0)), .Reach = Trim(loc(1)), .RS = Trim(loc(2)), .Q = q})
    End Sub

    ' ---------------------------------------------------------------- computing

    Private Sub Compute()
        Dim first = If(mUnsteady <> "", 2, 1)
        Dim np = mProfiles.Count
        For Each r In mGeom.Reaches
            Dim xs = CrossSections(r)
            Dim m = xs.Count
            ' Bed (lowest ground) of each section, channel length to the next section and energy slope.
            Dim bed(m - 1), dist(m - 1), slope(m - 1) As Double
            For j = 0 To m - 1
                bed(j) = r.Nodes(xs(j)).Elev.Min()
                If j < m - 1 Then
                    For k = xs(j) To xs(j + 1) - 1
                        dist(j) += r.Nodes(k).ChannelLength
                    Next
                End If
            Next
            For j = 0 To m - 1
                If j < m - 1 AndAlso dist(j) > 0 Then
                    slope(j) = (bed(j) - bed(j + 1)) / dist(j)
                ElseIf j > 0 Then
                    slope(j) = slope(j - 1)
                End If
                slope(j) = Math.Max(slope(j), MinSlope)
            Next

            r.Out = New Single(np, 2, m) {}
            r.Dist = New Single(m) {}
            For j = 0 To m - 1
                Dim k = m - j
                r.Dist(k) = CSng(dist(j))
                Dim nd = r.Nodes(xs(j))
                For p = first To np
                    Dim q = FlowAt(r, xs(j), p), area As Double
                    Dim ws = WaterSurface(nd, q, slope(j), area)
                    r.Out(p, 0, k) = CSng(ws)
                    r.Out(p, 1, k) = CSng(ws - bed(j))
                    r.Out(p, 2, k) = If(area > 0, CSng(q / area), 0.0F)
                Next
                If first = 2 Then
                    ' "Max WS": the output time with the highest water surface at this section.
                    Dim best = 2
                    For p = 3 To np
                        If r.Out(p, 0, k) > r.Out(best, 0, k) Then best = p
                    Next
                    For v = 0 To 2
                        r.Out(1, v, k) = r.Out(best, v, k)
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>Flow of profile p at node n (0-based): that of the nearest flow location at or upstream
    ''' of the node in the same reach; 0 when there is none.</summary>
    Private Function FlowAt(r As RasReach, n As Integer, p As Integer) As Double
        Dim best = 0, q As Double = 0
        For Each f In mFlows
            If f.River <> mGeom.Rivers(r.River - 1) OrElse f.Reach <> r.Name Then Continue For
            Dim at = r.IndexOf(f.RS)
            If at > best AndAlso at <= n + 1 AndAlso p < f.Q.Length Then
                best = at
                q = f.Q(p)
            End If
        Next
        Return q
    End Function

    ''' <summary>Water level whose conveyance carries q at energy slope s, by bisection; area receives
    ''' the wetted area. With q &lt;= 0 it is the lowest ground.</summary>
    Private Shared Function WaterSurface(nd As RasNode, q As Double, s As Double, ByRef area As Double) As Double
        Dim lo = nd.Elev.Min(), hi = lo + 1
        area = 0
        If q <= 0 Then Return lo
        Do While Conveyance(nd, hi, area) * Math.Sqrt(s) < q AndAlso hi - lo < 1000
            hi = lo + 2 * (hi - lo)
        Loop
        For i = 1 To 60
            Dim mid = (lo + hi) / 2
            If Conveyance(nd, mid, area) * Math.Sqrt(s) < q Then lo = mid Else hi = mid
        Next
        Conveyance(nd, hi, area)
        Return hi
    End Function

    ''' <summary>Sum over the ground segments below ws of a·(a/p)^(2/3)/n, with a the wetted area above
    ''' the segment and p its wetted ground length. It grows with ws.</summary>
    Private Shared Function Conveyance(nd As RasNode, ws As Double, ByRef area As Double) As Double
        Dim k As Double = 0
        area = 0
        For i = 0 To nd.Sta.Length - 2
            Dim x1 = nd.Sta(i), x2 = nd.Sta(i + 1)
            Dim d1 = ws - nd.Elev(i), d2 = ws - nd.Elev(i + 1)
            If d1 <= 0 AndAlso d2 <= 0 Then Continue For
            If d1 < 0 Then
                x1 += (x2 - x1) * d1 / (d1 - d2) : d1 = 0
            ElseIf d2 < 0 Then
                x2 = x1 + (x2 - x1) * d1 / (d1 - d2) : d2 = 0
            End If
            Dim a = (x2 - x1) * (d1 + d2) / 2
            Dim p = Math.Sqrt((x2 - x1) ^ 2 + (d2 - d1) ^ 2)
            If a > 0 AndAlso p > 0 Then
                k += a * (a / p) ^ (2 / 3) / Manning
                area += a
            End If
        Next
        Return k
    End Function

    ' ---------------------------------------------------------------- helpers

    ''' <summary>0-based indexes of the nodes that have station and elevation data, upstream first.</summary>
    Private Shared Function CrossSections(r As RasReach) As List(Of Integer)
        Dim l As New List(Of Integer)
        For i = 0 To r.Nodes.Count - 1
            If r.Nodes(i).Sta IsNot Nothing Then l.Add(i)
        Next
        Return l
    End Function

    ''' <summary>Array with valid indexes 1..n.</summary>
    Private Shared Function NewArray(t As Type, n As Integer) As Array
        Return Array.CreateInstance(t, New Integer() {n}, New Integer() {1})
    End Function

    Private Shared Function NormalPath(p As String) As String
        If p Is Nothing OrElse Trim(p) = "" Then Return ""
        If Path.DirectorySeparatorChar <> "\"c Then p = p.Replace("\"c, Path.DirectorySeparatorChar)
        Return Path.GetFullPath(p)
    End Function

    ''' <summary>All lines of a file, or Nothing (with a message) when it is missing or unreadable.</summary>
    Private Function ReadLines(file As String) As String()
        Try
            Return IO.File.ReadAllLines(file)
        Catch ex As Exception
            mErrors.Add("Cannot read " & file & ": " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>Trimmed text after the first line that starts with key; "" when there is none.</summary>
    Private Shared Function Value(lines As String(), key As String) As String
        For Each t In lines
            If t.StartsWith(key) Then Return Trim(Mid(t, key.Length + 1))
        Next
        Return ""
    End Function

    ''' <summary>A number written with a point (or, as the current culture may write it, a comma).</summary>
    Private Shared Function Number(s As String) As Double
        Return Double.Parse(Trim(s).Replace(",", "."), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>count numbers from the rows after line i, perRow fields of width characters each, blank
    ''' fields skipped; i is left on the last row read.</summary>
    Private Shared Function Fields(lines As String(), ByRef i As Integer, count As Integer, width As Integer, perRow As Integer) As List(Of Double)
        Dim v As New List(Of Double)
        Do While v.Count < count
            i += 1
            If i >= lines.Length Then Throw New InvalidDataException("the file ends inside a block of numbers")
            For f = 0 To perRow - 1
                Dim s = Mid(lines(i), f * width + 1, width)
                If Trim(s) <> "" AndAlso v.Count < count Then v.Add(Number(s))
            Next
        Loop
        Return v
    End Function

    ''' <summary>Hours in an interval such as 15MIN, 1HOUR, 1DAY or 1WEEK; 0 when unknown.</summary>
    Private Shared Function Hours(text As String) As Double
        Dim t = UCase(Trim(text)), n = 0
        Do While n < t.Length AndAlso Char.IsDigit(t(n))
            n += 1
        Loop
        If n = 0 Then Return 0
        Dim f As Double
        Select Case t.Substring(n)
            Case "SEC" : f = 1 / 3600
            Case "MIN" : f = 1 / 60
            Case "HOUR" : f = 1
            Case "DAY" : f = 24
            Case "WEEK" : f = 168
            Case Else : Return 0
        End Select
        Return CInt(t.Substring(0, n)) * f
    End Function

    ''' <summary>Date and time as HEC-RAS writes them: 01FEB2014 and 0100 or 01:00 (2400 allowed).</summary>
    Private Shared Function Moment(d As String, t As String) As Date
        d = UCase(Trim(d))
        t = Trim(t).Replace(":", "")
        Dim month = "JANFEBMARAPRMAYJUNJULAUGSEPOCTNOVDEC".IndexOf(Mid(d, 3, 3))
        If d.Length <> 9 OrElse month < 0 OrElse month Mod 3 <> 0 OrElse t.Length <> 4 Then Throw New FormatException("bad date or time: " & d & " " & t)
        Return New Date(CInt(Mid(d, 6, 4)), month \ 3 + 1, CInt(Left(d, 2))).AddHours(CInt(Left(t, 2))).AddMinutes(CInt(Right(t, 2)))
    End Function

End Class
