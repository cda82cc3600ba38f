' Plain stand-in for the geometry object of the HEC-RAS 4.1 controller (RAS41); it is not HEC-RAS.
' It answers from what HECRASController read from the current geometry file. Indexes are 1-based,
' names are compared trimmed, and an unknown name or index gives 0 (or "").

Public Class HECRASGeometry

    Friend Rivers As New List(Of String)
    ''' <summary>Every reach in file order; RasReach.River is the 1-based river index.</summary>
    Friend Reaches As New List(Of RasReach)

    Friend Function ReachesOf(riv As Integer) As List(Of RasReach)
        Dim l As New List(Of RasReach)
        For Each r In Reaches
            If r.River = riv Then l.Add(r)
        Next
        Return l
    End Function

    Friend Function Reach(riv As Integer, rch As Integer) As RasReach
        Dim l = ReachesOf(riv)
        If rch < 1 OrElse rch > l.Count Then Return Nothing
        Return l(rch - 1)
    End Function

    Private Function Node(riv As Integer, rch As Integer, n As Integer) As RasNode
        Dim r = Reach(riv, rch)
        If r Is Nothing OrElse n < 1 OrElse n > r.Nodes.Count Then Return Nothing
        Return r.Nodes(n - 1)
    End Function

    Public Function nRiver() As Integer
        Return Rivers.Count
    End Function

    Public Function nReach(ByRef riv As Integer) As Integer
        Return ReachesOf(riv).Count
    End Function

    Public Function nNode(ByRef riv As Integer, ByRef rch As Integer) As Integer
        Dim r = Reach(riv, rch)
        Return If(r Is Nothing, 0, r.Nodes.Count)
    End Function

    Public Function NodeRS(ByRef riv As Integer, ByRef rch As Integer, ByRef n As Integer) As String
        Dim nd = Node(riv, rch, n)
        Return If(nd Is Nothing, "", nd.RS)
    End Function

    Public Function NodeCutLine_nPoints(ByRef riv As Integer, ByRef rch As Integer, ByRef n As Integer) As Integer
        Dim nd = Node(riv, rch, n)
        Return If(nd Is Nothing, 0, nd.CutPoints)
    End Function

    Public Function RiverIndex(ByRef RiverName As String) As Integer
        Return Rivers.IndexOf(Trim(RiverName)) + 1
    End Function

    Public Function ReachIndex(ByRef riv As Integer, ByRef ReachName As String) As Integer
        Dim l = ReachesOf(riv)
        For i = 0 To l.Count - 1
            If l(i).Name = Trim(ReachName) Then Return i + 1
        Next
        Return 0
    End Function

    Public Function NodeIndex(ByRef riv As Integer, ByRef rch As Integer, ByRef RS As String) As Integer
        Dim r = Reach(riv, rch)
        Return If(r Is Nothing, 0, r.IndexOf(RS))
    End Function

End Class

''' <summary>One reach: its nodes in file order (upstream first) and, after a computation, its results.</summary>
Friend Class RasReach
    Public River As Integer
    Public Name As String
    Public Nodes As New List(Of RasNode)
    ''' <summary>Out(profile, v, k): v = 0 water surface, 1 maximum depth, 2 mean velocity; k = 1 is the
    ''' downstream-most cross section.</summary>
    Public Out As Single(,,)
    ''' <summary>Dist(k): main-channel length from cross section k to the next one downstream.</summary>
    Public Dist As Single()

    ''' <summary>1-based node index of a river station, 0 if absent.</summary>
    Public Function IndexOf(rs As String) As Integer
        For i = 0 To Nodes.Count - 1
            If Nodes(i).RS = Trim(rs) Then Return i + 1
        Next
        Return 0
    End Function
End Class

''' <summary>One node of a reach. Sta and Elev stay Nothing for a node without "#Sta/Elev=".</summary>
Friend Class RasNode
    Public Type As String
    Public RS As String
    Public ChannelLength As Double
    Public CutPoints As Integer
    Public Sta, Elev As Double()
End Class
