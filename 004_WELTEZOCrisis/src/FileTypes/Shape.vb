Namespace WELTEZO.FileTypes

    ''' <summary>
    ''' An ESRI shapefile (.shp with its .dbf), read whole by the NetTopologySuite shapefile
    ''' reader. Records and fields are 1-based; record 1 is the current one after OpenRead.
    ''' </summary>
    Public Class Shape

        Private mvarTipo As Integer
        Private mvarCaja As BoundingBox
        Private ReadOnly mvarCampos As New List(Of String)
        Friend ReadOnly Registros As New List(Of SHPRecord)
        Private ReadOnly mvarAtributos As New List(Of DBFRecord)
        Private mvarActual As Integer

        ''' <summary>Reads the shapefile; False when it cannot be read.</summary>
        Public Function OpenRead(ByVal Archivo As String) As Boolean
            mvarCampos.Clear()
            Registros.Clear()
            mvarAtributos.Clear()
            Try
                Using Lector = NetTopologySuite.IO.Esri.Shapefile.OpenRead(Archivo)
                    mvarTipo = CInt(Lector.ShapeType)
                    mvarCaja = New BoundingBox(Lector.BoundingBox.MinX, Lector.BoundingBox.MaxX, Lector.BoundingBox.MinY, Lector.BoundingBox.MaxY)
                    For i As Integer = 0 To Lector.Fields.Count - 1
                        mvarCampos.Add(Lector.Fields(i).Name)
                    Next
                    While Lector.Read()
                        Registros.Add(New SHPRecord(Lector.Geometry))
                        mvarAtributos.Add(New DBFRecord(Lector.Fields.GetValues()))
                    End While
                End Using
            Catch ex As Exception
                Return False
            End Try
            mvarActual = 1
            Return True
        End Function

        ''' <summary>ESRI shape type code: 1 point, 3 polyline, 5 polygon, 8 multipoint.</summary>
        Public ReadOnly Property ShapeType() As Integer
            Get
                Return mvarTipo
            End Get
        End Property

        Public ReadOnly Property Bounds() As BoundingBox
            Get
                Return mvarCaja
            End Get
        End Property

        Public ReadOnly Property NumRecords() As Integer
            Get
                Return Registros.Count
            End Get
        End Property

        ''' <summary>Index of the attribute field with that name (any case), or 0 when there is none.</summary>
        Public Function GetFieldIndex(ByVal Nombre As String) As Integer
            Return mvarCampos.FindIndex(Function(c) String.Equals(c, Nombre, StringComparison.OrdinalIgnoreCase)) + 1
        End Function

        ''' <summary>Makes record n the current one.</summary>
        Public Sub LeeRecordSHP(ByVal n As Integer)
            mvarActual = n
        End Sub

        ''' <summary>Geometry of the current record.</summary>
        Public ReadOnly Property RecordSHP() As SHPRecord
            Get
                Return Registros(mvarActual - 1)
            End Get
        End Property

        ''' <summary>Attributes of the current record.</summary>
        Public ReadOnly Property RecordDBF() As DBFRecord
            Get
                Return mvarAtributos(mvarActual - 1)
            End Get
        End Property

    End Class

    ''' <summary>Geometry of one shapefile record; its points are numbered 1..NumPoints in file order.</summary>
    Public Class SHPRecord

        Friend ReadOnly Geometria As NTS.Geometry
        Private ReadOnly mvarPuntos() As NTS.Coordinate

        Friend Sub New(ByVal g As NTS.Geometry)
            Geometria = g
            mvarPuntos = g.Coordinates
        End Sub

        Public ReadOnly Property NumPoints() As Integer
            Get
                Return mvarPuntos.Length
            End Get
        End Property

        Public Function GetPoint(ByVal i As Integer) As PointType
            Return New PointType(mvarPuntos(i - 1).X, mvarPuntos(i - 1).Y, 0)
        End Function

        ''' <summary>True when p lies inside the record's polygon or on its outline.</summary>
        Public Function InsideShapePolygon(ByVal p As PointType) As Boolean
            Return Geometria.Covers(Geometria.Factory.CreatePoint(New NTS.Coordinate(p.x, p.y)))
        End Function

    End Class

    ''' <summary>Attribute values of one shapefile record, by 1-based field index.</summary>
    Public Class DBFRecord

        Private ReadOnly mvarValores() As Object

        Friend Sub New(ByVal Valores() As Object)
            mvarValores = Valores
        End Sub

        Public ReadOnly Property Valor(ByVal i As Integer) As Object
            Get
                Return mvarValores(i - 1)
            End Get
        End Property

    End Class

End Namespace
