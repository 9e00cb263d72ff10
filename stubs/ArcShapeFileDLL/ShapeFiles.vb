' Stand-in replacement for the ArcShapeFileDLL shapefile reader that the plug-in calls. Only the
' members the plug-in uses are here; the reading itself is handed on to the NuGet package
' NetTopologySuite.IO.Esri.Shapefile (.shp geometry and .dbf fields of real files).
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Shapefiles.Readers

Namespace ArcShapeFileDLL

    ''' <summary>A shapefile opened for reading, positioned on one record at a time.</summary>
    Public Class ShapeFiles
        Implements IDisposable

        Public Enum eReadMode
            rmEnable = 1
            ALLDATA = 2
        End Enum

        Public Enum eNew
            ReadMode = 0
            ALL = 1
        End Enum

        Public Enum eShapeType
            shpNullShape = 0
            shpPoint = 1
            shpPolyLine = 3
            shpPolygon = 5
            shpMultiPoint = 8
        End Enum

        Private reader As ShapefileReader

        ''' <summary>Fields and vertices are always read with the record; kept for the callers.</summary>
        Public Property ReadDataOnMove As Boolean
        Public ReadOnly Property ShapeFields As New List(Of ShapeField)
        Public ReadOnly Property Parts As New ShapeParts
        Public ReadOnly Property Vertices As New ShapeVertices

        Public ReadOnly Property RecordCount As Integer
            Get
                Return reader.RecordCount
            End Get
        End Property

        Public ReadOnly Property ShapeType As eShapeType
            Get
                If reader.ShapeType.IsPolygon Then Return eShapeType.shpPolygon
                If reader.ShapeType.IsPolyLine Then Return eShapeType.shpPolyLine
                If reader.ShapeType.IsMultiPoint Then Return eShapeType.shpMultiPoint
                If reader.ShapeType.IsPoint Then Return eShapeType.shpPoint
                Return eShapeType.shpNullShape
            End Get
        End Property

        ''' <summary>Opens the file and positions on its first record. A file that names no code page
        ''' (no .cpg beside it, no language byte in its DBF header) is read as ISO-8859-2, like the
        ''' plug-in's own tables; a code page that the file names wins.</summary>
        Public Sub OpenShape(path As String, Optional mode As eNew = eNew.ReadMode)
            Dispose()
            Dim options As New ShapefileReaderOptions
            If Not IO.File.Exists(IO.Path.ChangeExtension(path, ".cpg")) AndAlso LanguageByte(path) = 0 Then options.Encoding = Text.Encoding.GetEncoding("ISO-8859-2")
            reader = Shapefile.OpenRead(path, options)
            MoveNext()
        End Sub

        Private Shared Function LanguageByte(path As String) As Integer
            Using dbf = IO.File.OpenRead(IO.Path.ChangeExtension(path, ".dbf"))
                dbf.Position = 29
                Return dbf.ReadByte()
            End Using
        End Function

        ''' <summary>Reads the next record's fields and vertices; past the last record they are empty.</summary>
        Public Sub MoveNext()
            ShapeFields.Clear()
            Parts.Clear()
            Vertices.Clear()
            If Not reader.Read() Then Exit Sub
            For i As Integer = 0 To reader.Fields.Count - 1
                ShapeFields.Add(New ShapeField(reader.Fields(i).Name, reader.Fields(i).Value))
            Next
            AddParts(reader.Geometry)
        End Sub

        Private Sub AddParts(geometry As Geometry)
            If geometry Is Nothing Then Exit Sub
            If TypeOf geometry Is Polygon Then
                Dim polygon = DirectCast(geometry, Polygon)
                AddPart(polygon.ExteriorRing.Coordinates)
                For Each hole In polygon.InteriorRings
                    AddPart(hole.Coordinates)
                Next
            ElseIf TypeOf geometry Is GeometryCollection Then
                For i As Integer = 0 To geometry.NumGeometries - 1
                    AddParts(geometry.GetGeometryN(i))
                Next
            Else
                AddPart(geometry.Coordinates)
            End If
        End Sub

        Private Sub AddPart(coordinates As Coordinate())
            Dim begins As Integer = Vertices.Count + 1
            For Each c In coordinates
                Vertices.Add(New ShapeVertex(c.X, c.Y))
            Next
            Parts.Add(New ShapePart(begins, Vertices.Count))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If reader IsNot Nothing Then reader.Dispose()
            reader = Nothing
        End Sub
    End Class

    Public Class ShapeField
        Public ReadOnly Property FieldName As String
        Public ReadOnly Property Value As Object

        Public Sub New(name As String, value As Object)
            FieldName = name
            Me.Value = value
        End Sub
    End Class

    ''' <summary>One part of a record: Begins and Ends are numbers of its first and last vertex.</summary>
    Public Class ShapePart
        Public ReadOnly Property Begins As Integer
        Public ReadOnly Property Ends As Integer

        Public Sub New(begins As Integer, ends As Integer)
            Me.Begins = begins
            Me.Ends = ends
        End Sub
    End Class

    Public Class ShapeVertex
        Public ReadOnly Property X_Cord As Double
        Public ReadOnly Property Y_Cord As Double

        Public Sub New(x As Double, y As Double)
            X_Cord = x
            Y_Cord = y
        End Sub
    End Class

    ''' <summary>The record's parts, numbered from 1.</summary>
    Public Class ShapeParts
        Inherits List(Of ShapePart)

        Default Public Overloads ReadOnly Property Item(number As Integer) As ShapePart
            Get
                Return MyBase.Item(number - 1)
            End Get
        End Property
    End Class

    ''' <summary>The record's vertices, numbered from 1.</summary>
    Public Class ShapeVertices
        Inherits List(Of ShapeVertex)

        Default Public Overloads ReadOnly Property Item(number As Integer) As ShapeVertex
            Get
                Return MyBase.Item(number - 1)
            End Get
        End Property
    End Class

End Namespace
