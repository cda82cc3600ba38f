' Nests value types into a hierarchy: GeomData holds rivers, rivers hold reaches, reaches hold
' cross sections, and each section holds per-profile results plus unsteady scenarios. Every array
' field starts as Nothing, so each level needs ReDim before indexing. Copying a structure copies
' its array references, not the arrays themselves.
Imports Crisis.Geometry
Public Structure GeomData

    Public Rio() As Riverdata

End Structure


    Public Structure Riverdata

    Public RiverName As String
    Public Reach() As ReachData

    End Structure


    Public Structure ReachData

    Public ReachName As String
    Public RS() As RSData

    End Structure


    Public Structure RSData

    Public RSName As String

    Public Perfil() As RSResults
    Public LinePoint As Double(,)
    Public Stat_Elev As Double(,)
    Public XS_xyz As Double(,)
    Public XS_pt() As PointType

    Public RS_Polygono As Crisis.Geometry.Poligono

    ''' <summary>
    ''' Indexed by scenario; each entry keeps its own RSResults series indexed by time.
    ''' </summary>
    Public EscenarioUnsteady() As UnsteadyData


End Structure


Public Structure UnsteadyData

    Public TiempoUnsteady() As RSResults


End Structure


    Public Structure RSResults


    Public Tirante_xyz As Double(,)
    Public Tirante_PointType() As PointType
    Public VelMedia_PointType() As PointType
    Public Rs_Tri As List(Of Triangulo)

    Public CotaAgua As Double
    Public TiranteMax As Double
    Public VelMedia As Double
    Public EspejoAguaMI As PointType
    Public EspejoAguaMD As PointType

End Structure
