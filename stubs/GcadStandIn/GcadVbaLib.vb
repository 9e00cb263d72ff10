' Stand-in for the CAD host's COM API (GcadVbaLib), so that the plug-in runs outside the host.
' It keeps a plain in-memory drawing: entities with handles, layers, blocks, linetypes, xdata and
' selection sets, with the geometry the plug-in relies on. Where the host would wait for the user,
' it prints the prompt and reads one line of standard input (see shared/cad-standin.md).
Imports System.Collections

Namespace GcadVbaLib

    Public Enum GcSelect
        gcSelectionSetAll = 5
        gcSelectionSetCrossingPolygon = 7
    End Enum

    Public Enum GcExtendOption
        gcExtendNone = 0
    End Enum

    Public Interface IGcadApplication
        ReadOnly Property Application As IGcadApplication
        ReadOnly Property Caption As String
        ReadOnly Property Name As String
        ReadOnly Property ActiveDocument As GcadDocument
        Sub ZoomCenter(Center As Object, Magnify As Double)
    End Interface

    ''' <summary>The host application with its one open document.</summary>
    Public Class GcadApplication
        Implements IGcadApplication

        Private ReadOnly document As GcadDocument

        Public Sub New(drawingPath As String)
            document = New GcadDocument(Me, drawingPath)
        End Sub

        Public ReadOnly Property Application As IGcadApplication Implements IGcadApplication.Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Caption As String Implements IGcadApplication.Caption
            Get
                Return "GstarCAD 2022 - [" & document.Name & "]"
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IGcadApplication.Name
            Get
                Return "GstarCAD"
            End Get
        End Property

        Public ReadOnly Property ActiveDocument As GcadDocument Implements IGcadApplication.ActiveDocument
            Get
                Return document
            End Get
        End Property

        Public Sub ZoomCenter(Center As Object, Magnify As Double) Implements IGcadApplication.ZoomCenter
            document.SetVariable("VIEWCTR", New Double() {Center(0), Center(1), 0})
            document.SetVariable("VIEWSIZE", Magnify)
        End Sub
    End Class

    Public Class GcadDocument
        Private ReadOnly variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"VIEWCTR", New Double() {0, 0, 0}}, {"VIEWSIZE", 100.0}, {"SCREENSIZE", New Double() {1600, 900}},
            {"HPMAXLINES", 1000000}, {"MAXSORT", 1000}, {"MTJIGSTRING", "abc"}}
        Private nextHandle As Integer = &H100

        Public ReadOnly Property Application As IGcadApplication
        Public ReadOnly Property FullName As String
        Public ReadOnly Property ModelSpace As New GcadModelSpace(Me)
        Public ReadOnly Property Utility As New GcadUtility
        Public ReadOnly Property SelectionSets As New GcadSelectionSets(Me)
        Public ReadOnly Property Layers As New GcadLayers(Me)
        Public ReadOnly Property Blocks As New GcadBlocks
        Public ReadOnly Property Linetypes As New GcadLinetypes
        ''' <summary>Every command text sent with SendCommand, in order.</summary>
        Public ReadOnly Property SentCommands As New List(Of String)

        Public Sub New(app As IGcadApplication, drawingPath As String)
            Application = app
            FullName = drawingPath
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(FullName)
            End Get
        End Property

        Friend Function NewHandle() As String
            nextHandle += 1
            Return Hex(nextHandle)
        End Function

        ''' <summary>
        ''' Only model space entities are searched, so a handle of a layer, block, linetype or any
        ''' other non-entity object throws here, whereas the host resolves a handle to any object in
        ''' the drawing database.
        ''' </summary>
        Public Function HandleToObject(Handle As String) As Object
            For Each entity As GcadObject In ModelSpace
                If String.Equals(entity.Handle, Handle, StringComparison.OrdinalIgnoreCase) Then Return entity
            Next
            Throw New ArgumentException("Unknown handle: " & Handle)
        End Function

        ''' <summary>
        ''' Only the six system variables seeded in the dictionary above exist here, and any other
        ''' name throws, whereas the host knows many more.
        ''' </summary>
        Public Function GetVariable(Name As String) As Object
            If Not variables.ContainsKey(Name) Then Throw New ArgumentException("Unknown system variable: " & Name)
            Dim value = variables(Name)
            If TypeOf value Is Array Then Return DirectCast(value, Array).Clone()
            Return value
        End Function

        Public Sub SetVariable(Name As String, Value As Object)
            If Not variables.ContainsKey(Name) Then Throw New ArgumentException("Unknown system variable: " & Name)
            variables(Name) = Value
        End Sub

        ''' <summary>Records and echoes the command; the stand-in does not interpret it.</summary>
        Public Sub SendCommand(Command As String)
            SentCommands.Add(Command)
            Console.WriteLine("Command: " & Command.Replace(vbCr, "<Enter>"))
        End Sub
    End Class

    ''' <summary>The user: prompts go to standard output, answers come from standard input.</summary>
    Public Class GcadUtility
        Public Sub Prompt(Message As String)
            Console.WriteLine(Message)
        End Sub

        Private Function Answer(prompt As Object) As String
            If prompt IsNot Nothing Then Console.WriteLine(prompt)
            Dim line = Console.In.ReadLine()
            If line Is Nothing Then Throw New InvalidOperationException("No input (Esc)")
            Return line.Trim()
        End Function

        Public Function GetPoint(Optional Point As Object = Nothing, Optional Prompt As Object = Nothing) As Object
            Dim parts = Answer(Prompt).Split(","c)
            If parts.Length < 2 OrElse parts.Length > 3 Then Throw New InvalidOperationException("Point expected (Esc)")
            Dim result(2) As Double
            For i As Integer = 0 To parts.Length - 1
                result(i) = Double.Parse(parts(i), Globalization.CultureInfo.InvariantCulture)
            Next
            Return result
        End Function

        Public Function GetString(HasSpaces As Integer, Optional Prompt As Object = Nothing) As String
            Dim line = Answer(Prompt)
            If HasSpaces = 0 AndAlso line.Contains(" ") Then line = line.Substring(0, line.IndexOf(" "c))
            Return line
        End Function

        Public Function GetInteger(Optional Prompt As Object = Nothing) As Integer
            Return Integer.Parse(Answer(Prompt), Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class GcadAcCmColor
        Public Property ColorIndex As Integer = 7
        Public Property Red As Integer = 255
        Public Property Green As Integer = 255
        Public Property Blue As Integer = 255

        Public Sub SetRGB(Red As Integer, Green As Integer, Blue As Integer)
            If Red < 0 Or Red > 255 Or Green < 0 Or Green > 255 Or Blue < 0 Or Blue > 255 Then Throw New ArgumentException("RGB out of range")
            Me.Red = Red
            Me.Green = Green
            Me.Blue = Blue
            ColorIndex = 256
        End Sub

        Friend Function Copy() As GcadAcCmColor
            Return DirectCast(MemberwiseClone(), GcadAcCmColor)
        End Function
    End Class

    ''' <summary>Base of every entity in the drawing.</summary>
    Public MustInherit Class GcadObject
        Friend Document As GcadDocument
        Private loadedLinetype As String = "ByLayer"
        Private color As New GcadAcCmColor With {.ColorIndex = 256}
        Private xdata As New Dictionary(Of String, Object())(StringComparer.OrdinalIgnoreCase)

        Public Property Handle As String
        Public Property Layer As String = "0"
        Public MustOverride ReadOnly Property ObjectName As String

        Public Property Linetype As String
            Get
                Return loadedLinetype
            End Get
            Set(value As String)
                loadedLinetype = Document.Linetypes.Item(value).Name
            End Set
        End Property

        Public Property TrueColor As GcadAcCmColor
            Get
                Return color.Copy()
            End Get
            Set(value As GcadAcCmColor)
                color = value.Copy()
            End Set
        End Property

        Public Sub Delete()
            Document.ModelSpace.Remove(Me)
        End Sub

        ''' <summary>A copy with its own handle, added to model space.</summary>
        Public Function Copy() As Object
            Dim twin = DirectCast(MemberwiseClone(), GcadObject)
            twin.xdata = New Dictionary(Of String, Object())(xdata, StringComparer.OrdinalIgnoreCase)
            twin.CopyGeometry()
            Return Document.ModelSpace.Add(twin)
        End Function

        ''' <summary>Gives the copy its own arrays.</summary>
        Protected Overridable Sub CopyGeometry()
        End Sub

        ''' <summary>Points that describe the entity: vertices, corners, insertion point.</summary>
        Friend MustOverride Function Points() As List(Of Double())

        ''' <summary>Straight pieces of the entity, each a pair of points.</summary>
        Friend Overridable Function Segments() As List(Of Double()())
            Return New List(Of Double()())
        End Function

        Public Overridable Sub Rotate(BasePoint As Object, RotationAngle As Double)
            For Each p In Points()
                Dim turned = Geometry.Turn(p, BasePoint, RotationAngle)
                p(0) = turned(0)
                p(1) = turned(1)
            Next
        End Sub

        Public Sub GetBoundingBox(ByRef MinPoint As Object, ByRef MaxPoint As Object)
            Dim low() As Double = {Double.MaxValue, Double.MaxValue, Double.MaxValue}
            Dim high() As Double = {Double.MinValue, Double.MinValue, Double.MinValue}
            For Each p In Points()
                For i As Integer = 0 To 2
                    Dim v = If(i < p.Length, p(i), 0)
                    low(i) = Math.Min(low(i), v)
                    high(i) = Math.Max(high(i), v)
                Next
            Next
            MinPoint = low
            MaxPoint = high
        End Sub

        ''' <summary>The first value names the application (1001); replaces that application's data.</summary>
        Public Sub SetXData(XDataType As Object, XDataValue As Object)
            Dim types As Short() = CType(XDataType, Array).Cast(Of Object).Select(Function(t) CShort(t)).ToArray()
            Dim values As Object() = CType(XDataValue, Array).Cast(Of Object).ToArray()
            xdata(CStr(values(0))) = New Object() {types, values}
        End Sub

        ''' <summary>No data for that application: both come back Nothing.</summary>
        Public Sub GetXData(AppName As String, ByRef XDataType As Object, ByRef XDataValue As Object)
            XDataType = Nothing
            XDataValue = Nothing
            If Not xdata.ContainsKey(AppName) Then Exit Sub
            XDataType = DirectCast(xdata(AppName)(0), Short()).Clone()
            XDataValue = DirectCast(xdata(AppName)(1), Object()).Clone()
        End Sub

        ''' <summary>Crossing points as a flat x,y,z array; empty when there are none.</summary>
        Public Function IntersectWith(IntersectObject As Object, ExtendOption As GcExtendOption) As Object
            ' ExtendOption is ignored, and a circle yields no segments, so a circle calling this
            ' method finds nothing. Two circles also find nothing. The host returns the
            ' intersection points whichever entity makes the call, circle-to-circle crossings
            ' included.
            Dim found As New List(Of Double)
            Dim other = DirectCast(IntersectObject, GcadObject)
            Dim circle = TryCast(other, GcadCircle)
            For Each s In Segments()
                If circle IsNot Nothing Then
                    found.AddRange(Geometry.SegmentCircle(s, circle.Center, circle.Radius))
                Else
                    For Each t In other.Segments()
                        found.AddRange(Geometry.SegmentSegment(s, t))
                    Next
                End If
            Next
            Return found.ToArray()
        End Function
    End Class

    Public Class GcadLine
        Inherits GcadObject
        Public Property StartPoint As Object
        Public Property EndPoint As Object

        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AcDbLine"
            End Get
        End Property

        Public ReadOnly Property Angle As Double
            Get
                Dim a = Math.Atan2(EndPoint(1) - StartPoint(1), EndPoint(0) - StartPoint(0))
                Return If(a < 0, a + 2 * Math.PI, a)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Geometry.Distance(StartPoint, EndPoint)
            End Get
        End Property

        Protected Overrides Sub CopyGeometry()
            StartPoint = Geometry.Point3(StartPoint)
            EndPoint = Geometry.Point3(EndPoint)
        End Sub

        Friend Overrides Function Points() As List(Of Double())
            Return New List(Of Double()) From {StartPoint, EndPoint}
        End Function

        Friend Overrides Function Segments() As List(Of Double()())
            Return New List(Of Double()()) From {New Double()() {StartPoint, EndPoint}}
        End Function
    End Class

    ''' <summary>Common part of the 2D (x,y) and 3D (x,y,z) polylines.</summary>
    Public MustInherit Class GcadPolylineBase
        Inherits GcadObject
        Protected vertices As List(Of Double())
        Public Property Closed As Boolean

        Protected MustOverride ReadOnly Property Dimensions As Integer

        Public Property Coordinates As Object
            Get
                Return vertices.SelectMany(Function(v) v.Take(Dimensions)).ToArray()
            End Get
            Set(value As Object)
                Dim flat = CType(value, Array).Cast(Of Object).Select(Function(v) CDbl(v)).ToArray()
                vertices = New List(Of Double())
                For i As Integer = 0 To flat.Length - Dimensions Step Dimensions
                    vertices.Add(New Double() {flat(i), flat(i + 1), If(Dimensions = 3, flat(i + 2), 0)})
                Next
            End Set
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Segments().Sum(Function(s) Geometry.Distance(s(0), s(1)))
            End Get
        End Property

        Protected Overrides Sub CopyGeometry()
            vertices = vertices.Select(Function(v) DirectCast(v.Clone(), Double())).ToList()
        End Sub

        Friend Overrides Function Points() As List(Of Double())
            Return vertices
        End Function

        Friend Overrides Function Segments() As List(Of Double()())
            Dim result As New List(Of Double()())
            For i As Integer = 0 To vertices.Count - 2
                result.Add(New Double()() {vertices(i), vertices(i + 1)})
            Next
            If Closed AndAlso vertices.Count > 2 Then result.Add(New Double()() {vertices(vertices.Count - 1), vertices(0)})
            Return result
        End Function
    End Class

    Public Class GcadLWPolyline
        Inherits GcadPolylineBase
        Public Property Elevation As Double
        ' Kept and copied, but not drawn: the stand-in's segments stay straight.
        Private bulges As New Dictionary(Of Integer, Double)

        ''' <summary>The bulge of the segment that starts at the vertex (0: straight).</summary>
        Public Function GetBulge(Index As Integer) As Double
            Dim bulge As Double
            bulges.TryGetValue(Index, bulge)
            Return bulge
        End Function

        Public Sub SetBulge(Index As Integer, bulge As Double)
            bulges(Index) = bulge
        End Sub

        Protected Overrides Sub CopyGeometry()
            MyBase.CopyGeometry()
            bulges = New Dictionary(Of Integer, Double)(bulges)
        End Sub

        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AcDbPolyline"
            End Get
        End Property

        Protected Overrides ReadOnly Property Dimensions As Integer
            Get
                Return 2
            End Get
        End Property

        ''' <summary>New polylines at the given distance, added to model space: positive to the
        ''' right of the direction of travel (outwards for a counter-clockwise closed one).</summary>
        Public Function Offset(Distance As Double) As Object
            Dim result = DirectCast(Copy(), GcadLWPolyline)
            Dim shifted As New List(Of Double())
            Dim pieces = Segments()
            If pieces.Count = 0 OrElse pieces.Any(Function(s) Geometry.Distance(s(0), s(1)) = 0) Then
                result.Delete()
                Throw New InvalidOperationException("Cannot offset this polyline")
            End If
            Dim lines = pieces.Select(Function(s) Geometry.Shift(s, Distance)).ToList()
            For i As Integer = 0 To vertices.Count - 1
                Dim before = If(i > 0, i - 1, If(Closed, lines.Count - 1, -1))
                Dim after = If(i < lines.Count, i, -1)
                If before < 0 Then
                    shifted.Add(lines(after)(0))
                ElseIf after < 0 Then
                    shifted.Add(lines(before)(1))
                Else
                    shifted.Add(Geometry.LineLine(lines(before), lines(after)))
                End If
            Next
            result.vertices = shifted
            Return New Object() {result}
        End Function
    End Class

    Public Class Gcad3DPolyline
        Inherits GcadPolylineBase

        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AcDb3dPolyline"
            End Get
        End Property

        Protected Overrides ReadOnly Property Dimensions As Integer
            Get
                Return 3
            End Get
        End Property
    End Class

    Public Class GcadCircle
        Inherits GcadObject
        Public Property Center As Object
        Public Property Radius As Double

        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AcDbCircle"
            End Get
        End Property

        Protected Overrides Sub CopyGeometry()
            Center = Geometry.Point3(Center)
        End Sub

        Friend Overrides Function Points() As List(Of Double())
            Return New List(Of Double()) From {Center,
                New Double() {Center(0) - Radius, Center(1) - Radius, Center(2)},
                New Double() {Center(0) + Radius, Center(1) + Radius, Center(2)}}
        End Function

        Public Overrides Sub Rotate(BasePoint As Object, RotationAngle As Double)
            Center = Geometry.Turn(Center, BasePoint, RotationAngle)
        End Sub
    End Class

    Public Class GcadPoint
        Inherits GcadObject
        Public Property Coordinates As Object

        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AcDbPoint"
            End Get
        End Property

        Protected Overrides Sub CopyGeometry()
            Coordinates = Geometry.Point3(Coordinates)
        End Sub

        Friend Overrides Function Points() As List(Of Double())
            Return New List(Of Double()) From {Coordinates}
        End Function
    End Class

    ''' <summary>Common part of entities placed at a point with a rotation.</summary>
    Public MustInherit Class GcadPlacedObject
        Inherits GcadObject
        Public Property InsertionPoint As Object
        Public Property Rotation As Double

        Protected Overrides Sub CopyGeometry()
            InsertionPoint = Geometry.Point3(InsertionPoint)
        End Sub

        Public Overrides Sub Rotate(BasePoint As Object, RotationAngle As Double)
            InsertionPoint = Geometry.Turn(InsertionPoint, BasePoint, RotationAngle)
            Rotation = (Rotation + RotationAngle) Mod (2 * Math.PI)
            If Rotation < 0 Then Rotation += 2 * Math.PI
        End Sub

        ''' <summary>Corners of a width × height box from the insertion point, turned by Rotation.</summary>
        Protected Function Box(width As Double, height As Double) As List(Of Double())
            Dim p = Geometry.Point3(InsertionPoint)
            Return New List(Of Double()) From {p,
                Geometry.Turn(New Double() {p(0) + width, p(1), p(2)}, p, Rotation),
                Geometry.Turn(New Double() {p(0) + width, p(1) + height, p(2)}, p, Rotation),
                Geometry.Turn(New Double() {p(0), p(1) + height, p(2)}, p, Rotation)}
        End Function
    End Class

    Public Class GcadText
        Inherits GcadPlacedObject
        Public Property TextString As String
        Public Property Height As Double

        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AcDbText"
            End Get
        End Property

        ''' <summary>Each character is taken as 0.8 × the height wide.</summary>
        Friend Overrides Function Points() As List(Of Double())
            ' The box width depends only on the number of characters, whereas the host measures
            ' the text with its font.
            Return Box(Len(TextString) * Height * 0.8, Height)
        End Function
    End Class

    Public Class GcadMText
        Inherits GcadText

        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AcDbMText"
            End Get
        End Property
    End Class

    Public Class GcadBlockReference
        Inherits GcadPlacedObject
        Public Property Name As String
        Public Property XScaleFactor As Double = 1
        Public Property YScaleFactor As Double = 1
        Public Property ZScaleFactor As Double = 1

        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AcDbBlockReference"
            End Get
        End Property

        ''' <summary>
        ''' Only the insertion point is reported, so the bounding box of a block reference collapses
        ''' to that point and a crossing selection catches it only there. The host uses the extents
        ''' of the block's geometry.
        ''' </summary>
        Friend Overrides Function Points() As List(Of Double())
            Return New List(Of Double()) From {Geometry.Point3(InsertionPoint)}
        End Function
    End Class

    Public Class GcadRasterImage
        Inherits GcadPlacedObject
        Public Property ImageFile As String
        Public Property ImageWidth As Double
        Public Property ImageHeight As Double

        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AcDbRasterImage"
            End Get
        End Property

        Friend Overrides Function Points() As List(Of Double())
            Return Box(ImageWidth, ImageHeight)
        End Function
    End Class

    Public Class GcadModelSpace
        Implements IEnumerable
        Private ReadOnly document As GcadDocument
        Private ReadOnly entities As New List(Of GcadObject)

        Friend Sub New(document As GcadDocument)
            Me.document = document
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return entities.ToList().GetEnumerator()
        End Function

        Friend Function Add(entity As GcadObject) As GcadObject
            entity.Document = document
            entity.Handle = document.NewHandle()
            entities.Add(entity)
            Return entity
        End Function

        Friend Sub Remove(entity As GcadObject)
            If Not entities.Remove(entity) Then Throw New InvalidOperationException("Object already deleted")
        End Sub

        Public Function AddLine(StartPoint As Object, EndPoint As Object) As GcadLine
            Return Add(New GcadLine With {.StartPoint = Geometry.Point3(StartPoint), .EndPoint = Geometry.Point3(EndPoint)})
        End Function

        Public Function AddLightWeightPolyline(VerticesList As Object) As GcadLWPolyline
            Return Add(New GcadLWPolyline With {.Coordinates = VerticesList})
        End Function

        Public Function Add3DPoly(PointsArray As Object) As Gcad3DPolyline
            Return Add(New Gcad3DPolyline With {.Coordinates = PointsArray})
        End Function

        Public Function AddText(TextString As String, InsertionPoint As Object, Height As Double) As GcadText
            Return Add(New GcadText With {.TextString = TextString, .InsertionPoint = Geometry.Point3(InsertionPoint), .Height = Height})
        End Function

        ''' <summary>For setting up a drawing.</summary>
        Public Function AddMText(InsertionPoint As Object, Width As Double, Text As String) As GcadMText
            ' Width is ignored and the height is always 2.5, whereas the host uses the given width
            ' for the text's wrapping box.
            Return Add(New GcadMText With {.TextString = Text, .InsertionPoint = Geometry.Point3(InsertionPoint), .Height = 2.5})
        End Function

        Public Function AddCircle(Center As Object, Radius As Double) As GcadCircle
            Return Add(New GcadCircle With {.Center = Geometry.Point3(Center), .Radius = Radius})
        End Function

        Public Function AddPoint(Point As Object) As GcadPoint
            Return Add(New GcadPoint With {.Coordinates = Geometry.Point3(Point)})
        End Function

        ''' <summary>A name that is no block definition throws.</summary>
        Public Function InsertBlock(InsertionPoint As Object, Name As String, Xscale As Double, Yscale As Double, Zscale As Double, Rotation As Double, Optional Password As Object = Nothing) As GcadBlockReference
            Dim definition = document.Blocks.Item(Name)
            Return Add(New GcadBlockReference With {.Name = definition.Name, .InsertionPoint = Geometry.Point3(InsertionPoint),
                .XScaleFactor = Xscale, .YScaleFactor = Yscale, .ZScaleFactor = Zscale, .Rotation = Rotation})
        End Function

        ''' <summary>The image is ScaleFactor wide; a missing file throws.</summary>
        Public Function AddRaster(imageFileName As String, InsertionPoint As Object, ScaleFactor As Double, RotationAngle As Double) As GcadRasterImage
            Dim height As Double
            Using picture = Drawing.Image.FromFile(imageFileName)
                height = ScaleFactor * picture.Height / picture.Width
            End Using
            Return Add(New GcadRasterImage With {.ImageFile = imageFileName, .InsertionPoint = Geometry.Point3(InsertionPoint),
                .ImageWidth = ScaleFactor, .ImageHeight = height, .Rotation = RotationAngle})
        End Function
    End Class

    Public Class GcadLayer
        Friend Document As GcadDocument
        Private color As New GcadAcCmColor
        Private loadedLinetype As String = "Continuous"

        Public Property Name As String
        ''' <summary>
        ''' This flag is only stored: entities on a locked layer can still be moved, changed or
        ''' deleted here, whereas the host refuses edits to them.
        ''' </summary>
        Public Property Lock As Boolean

        Public Property TrueColor As GcadAcCmColor
            Get
                Return color.Copy()
            End Get
            Set(value As GcadAcCmColor)
                color = value.Copy()
            End Set
        End Property

        ''' <summary>The linetype must be loaded in the drawing.</summary>
        Public Property Linetype As String
            Get
                Return loadedLinetype
            End Get
            Set(value As String)
                loadedLinetype = Document.Linetypes.Item(value).Name
            End Set
        End Property
    End Class

    ''' <summary>A named table of the drawing; names compare without case.</summary>
    Public Class GcadTable(Of T As Class)
        Implements IEnumerable
        Protected ReadOnly items As New List(Of T)
        Private ReadOnly nameSelector As Func(Of T, String)

        Friend Sub New(nameSelector As Func(Of T, String))
            Me.nameSelector = nameSelector
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        ''' <summary>By index or by name; an unknown name throws.</summary>
        Public Function Item(Index As Object) As T
            If TypeOf Index Is String Then
                Dim found = Find(CStr(Index))
                If found Is Nothing Then Throw New ArgumentException("Not in the drawing: " & CStr(Index))
                Return found
            End If
            Return items(CInt(Index))
        End Function

        Protected Function Find(name As String) As T
            Return items.FirstOrDefault(Function(i) String.Equals(nameSelector(i), name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.ToList().GetEnumerator()
        End Function
    End Class

    Public Class GcadLayers
        Inherits GcadTable(Of GcadLayer)
        Private ReadOnly document As GcadDocument

        Friend Sub New(document As GcadDocument)
            MyBase.New(Function(l) l.Name)
            Me.document = document
            Add("0")
        End Sub

        ''' <summary>Returns the existing layer when there is one.</summary>
        Public Function Add(Name As String) As GcadLayer
            Dim layer = Find(Name)
            If layer Is Nothing Then
                layer = New GcadLayer With {.Name = Name, .Document = document}
                items.Add(layer)
            End If
            Return layer
        End Function
    End Class

    Public Class GcadBlock
        Public Property Name As String
    End Class

    Public Class GcadBlocks
        Inherits GcadTable(Of GcadBlock)

        Friend Sub New()
            MyBase.New(Function(b) b.Name)
            Add(New Double() {0, 0, 0}, "*Model_Space")
            Add(New Double() {0, 0, 0}, "*Paper_Space")
        End Sub

        ''' <summary>For setting up a drawing.</summary>
        Public Function Add(InsertionPoint As Object, Name As String) As GcadBlock
            Dim block = Find(Name)
            If block Is Nothing Then
                block = New GcadBlock With {.Name = Name}
                items.Add(block)
            End If
            Return block
        End Function
    End Class

    Public Class GcadLinetype
        Public Property Name As String
    End Class

    Public Class GcadLinetypes
        Inherits GcadTable(Of GcadLinetype)

        Friend Sub New()
            MyBase.New(Function(l) l.Name)
            Add("ByBlock")
            Add("ByLayer")
            Add("Continuous")
        End Sub

        ''' <summary>For setting up a drawing.</summary>
        Public Function Add(Name As String) As GcadLinetype
            Dim definition = Find(Name)
            If definition Is Nothing Then
                definition = New GcadLinetype With {.Name = Name}
                items.Add(definition)
            End If
            Return definition
        End Function
    End Class

    Public Class GcadSelectionSets
        Inherits GcadTable(Of GcadSelectionSet)
        Private ReadOnly document As GcadDocument

        Friend Sub New(document As GcadDocument)
            MyBase.New(Function(s) s.Name)
            Me.document = document
        End Sub

        ''' <summary>A name in use throws.</summary>
        Public Function Add(Name As String) As GcadSelectionSet
            If Find(Name) IsNot Nothing Then Throw New ArgumentException("Selection set exists: " & Name)
            Dim selection As New GcadSelectionSet(document, Name)
            items.Add(selection)
            Return selection
        End Function

        Friend Sub Remove(selection As GcadSelectionSet)
            items.Remove(selection)
        End Sub
    End Class

    Public Interface IGcadSelectionSet
        Inherits IEnumerable
        ReadOnly Property Name As String
        ReadOnly Property Count As Integer
        Function Item(Index As Object) As GcadObject
        Sub Delete()
        Sub SelectOnScreen(Optional FilterType As Object = Nothing, Optional FilterData As Object = Nothing)
    End Interface

    Public Class GcadSelectionSet
        Implements IGcadSelectionSet
        Private ReadOnly document As GcadDocument
        Private ReadOnly picked As New List(Of GcadObject)

        Friend Sub New(document As GcadDocument, name As String)
            Me.document = document
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String Implements IGcadSelectionSet.Name

        Public ReadOnly Property Count As Integer Implements IGcadSelectionSet.Count
            Get
                Return picked.Count
            End Get
        End Property

        Public Function Item(Index As Object) As GcadObject Implements IGcadSelectionSet.Item
            Return picked(CInt(Index))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return picked.ToList().GetEnumerator()
        End Function

        Public Sub Delete() Implements IGcadSelectionSet.Delete
            document.SelectionSets.Remove(Me)
        End Sub

        Private Sub Take(candidates As IEnumerable(Of GcadObject), filterType As Object, filterData As Object)
            For Each entity In candidates
                If Not picked.Contains(entity) AndAlso Geometry.Matches(entity, filterType, filterData) Then picked.Add(entity)
            Next
        End Sub

        Public Sub [Select](Mode As GcSelect, Optional Point1 As Object = Nothing, Optional Point2 As Object = Nothing, Optional FilterType As Object = Nothing, Optional FilterData As Object = Nothing)
            ' Mode and both points are ignored, so every mode picks all model space entities that
            ' pass the filter, whereas the host picks by window, crossing, last, previous and so
            ' on, according to Mode.
            Take(document.ModelSpace.Cast(Of GcadObject), FilterType, FilterData)
        End Sub

        ''' <summary>Crossing polygon: the entities inside the polygon or crossing its edges.</summary>
        Public Sub SelectByPolygon(Mode As GcSelect, PointsList As Object, Optional FilterType As Object = Nothing, Optional FilterData As Object = Nothing)
            Dim flat = CType(PointsList, Array).Cast(Of Object).Select(Function(v) CDbl(v)).ToArray()
            Dim corners As New List(Of Double())
            For i As Integer = 0 To flat.Length - 3 Step 3
                corners.Add(New Double() {flat(i), flat(i + 1), flat(i + 2)})
            Next
            Take(document.ModelSpace.Cast(Of GcadObject).Where(Function(e) Geometry.Crosses(e, corners)), FilterType, FilterData)
        End Sub

        ''' <summary>The user types entity handles separated by spaces, or ALL.</summary>
        Public Sub SelectOnScreen(Optional FilterType As Object = Nothing, Optional FilterData As Object = Nothing) Implements IGcadSelectionSet.SelectOnScreen
            Take(Geometry.ReadPick(document), FilterType, FilterData)
        End Sub
    End Class

    ''' <summary>Plane geometry and filters behind the entities and selection sets.</summary>
    Friend Module Geometry
        Friend Function Point3(p As Object) As Double()
            Dim a = CType(p, Array)
            Return New Double() {CDbl(a.GetValue(0)), CDbl(a.GetValue(1)), If(a.Length > 2, CDbl(a.GetValue(2)), 0)}
        End Function

        Friend Function Distance(a As Object, b As Object) As Double
            Return Math.Sqrt((b(0) - a(0)) ^ 2 + (b(1) - a(1)) ^ 2)
        End Function

        Friend Function Turn(p As Object, center As Object, angle As Double) As Double()
            Dim dx = p(0) - center(0), dy = p(1) - center(1)
            Return New Double() {center(0) + dx * Math.Cos(angle) - dy * Math.Sin(angle),
                                 center(1) + dx * Math.Sin(angle) + dy * Math.Cos(angle), Point3(p)(2)}
        End Function

        ''' <summary>The segment moved by d to the right of its direction.</summary>
        Friend Function Shift(s As Double()(), d As Double) As Double()()
            Dim length = Distance(s(0), s(1))
            Dim nx = (s(1)(1) - s(0)(1)) / length * d, ny = -(s(1)(0) - s(0)(0)) / length * d
            Return {New Double() {s(0)(0) + nx, s(0)(1) + ny, s(0)(2)}, New Double() {s(1)(0) + nx, s(1)(1) + ny, s(1)(2)}}
        End Function

        ''' <summary>Where the two infinite lines meet; parallel lines give the second's start.</summary>
        Friend Function LineLine(a As Double()(), b As Double()()) As Double()
            Dim t As Double
            If Not Cross(a, b, t, Nothing) Then Return b(0)
            Return New Double() {a(0)(0) + t * (a(1)(0) - a(0)(0)), a(0)(1) + t * (a(1)(1) - a(0)(1)), a(0)(2)}
        End Function

        Private Function Cross(a As Double()(), b As Double()(), ByRef t As Double, ByRef u As Double) As Boolean
            Dim rx = a(1)(0) - a(0)(0), ry = a(1)(1) - a(0)(1)
            Dim sx = b(1)(0) - b(0)(0), sy = b(1)(1) - b(0)(1)
            Dim denominator = rx * sy - ry * sx
            If Math.Abs(denominator) < 0.000000000001 Then Return False
            Dim qx = b(0)(0) - a(0)(0), qy = b(0)(1) - a(0)(1)
            t = (qx * sy - qy * sx) / denominator
            u = (qx * ry - qy * rx) / denominator
            Return True
        End Function

        Friend Function SegmentSegment(a As Double()(), b As Double()()) As Double()
            Dim t, u As Double
            Const e = 0.000000001
            If Not Cross(a, b, t, u) OrElse t < -e OrElse t > 1 + e OrElse u < -e OrElse u > 1 + e Then Return New Double() {}
            Return LineLine(a, b)
        End Function

        Friend Function SegmentCircle(s As Double()(), center As Object, radius As Double) As Double()
            Dim found As New List(Of Double)
            Dim dx = s(1)(0) - s(0)(0), dy = s(1)(1) - s(0)(1)
            Dim fx = s(0)(0) - center(0), fy = s(0)(1) - center(1)
            Dim a = dx * dx + dy * dy, b = 2 * (fx * dx + fy * dy), c = fx * fx + fy * fy - radius * radius
            Dim discriminant = b * b - 4 * a * c
            If a = 0 OrElse discriminant < 0 Then Return found.ToArray()
            For Each t In {(-b - Math.Sqrt(discriminant)) / (2 * a), (-b + Math.Sqrt(discriminant)) / (2 * a)}.Distinct()
                If t >= 0 AndAlso t <= 1 Then found.AddRange({s(0)(0) + t * dx, s(0)(1) + t * dy, s(0)(2)})
            Next
            Return found.ToArray()
        End Function

        ''' <summary>Inside the polygon, or crossing one of its edges.</summary>
        Friend Function Crosses(entity As GcadObject, corners As List(Of Double())) As Boolean
            Dim edges As New List(Of Double()())
            For i As Integer = 0 To corners.Count - 1
                edges.Add({corners(i), corners((i + 1) Mod corners.Count)})
            Next
            If entity.Points().Any(Function(p) Inside(p, corners)) Then Return True
            Dim circle = TryCast(entity, GcadCircle)
            If circle IsNot Nothing Then Return edges.Any(Function(e) SegmentCircle(e, circle.Center, circle.Radius).Length > 0)
            Return entity.Segments().Any(Function(s) edges.Any(Function(e) SegmentSegment(s, e).Length > 0))
        End Function

        Private Function Inside(p As Double(), corners As List(Of Double())) As Boolean
            Dim result = False
            Dim j = corners.Count - 1
            For i As Integer = 0 To corners.Count - 1
                If (corners(i)(1) > p(1)) <> (corners(j)(1) > p(1)) AndAlso
                    p(0) < (corners(j)(0) - corners(i)(0)) * (p(1) - corners(i)(1)) / (corners(j)(1) - corners(i)(1)) + corners(i)(0) Then
                    result = Not result
                End If
                j = i
            Next
            Return result
        End Function

        ''' <summary>One line of standard input: handles separated by spaces, or ALL.</summary>
        Friend Function ReadPick(document As GcadDocument) As List(Of GcadObject)
            Dim line = Console.In.ReadLine()
            Dim result As New List(Of GcadObject)
            If line Is Nothing Then Return result
            If line.Trim().ToUpperInvariant() = "ALL" Then Return document.ModelSpace.Cast(Of GcadObject).ToList()
            For Each handle In line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                result.Add(DirectCast(document.HandleToObject(handle), GcadObject))
            Next
            Return result
        End Function

        Private ReadOnly DxfNames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"AcDbLine", "LINE"}, {"AcDbPolyline", "LWPOLYLINE"}, {"AcDb3dPolyline", "POLYLINE"},
            {"AcDbBlockReference", "INSERT"}, {"AcDbText", "TEXT"}, {"AcDbMText", "MTEXT"},
            {"AcDbCircle", "CIRCLE"}, {"AcDbPoint", "POINT"}, {"AcDbRasterImage", "IMAGE"}}

        ''' <summary>Group codes 0 (type), 2 (block name) and 8 (layer); "&lt;OR" … "OR&gt;" joins
        ''' the conditions between them; the rest must all hold. A value may list names with
        ''' commas and use wildcards.</summary>
        Friend Function Matches(entity As GcadObject, filterType As Object, filterData As Object) As Boolean
            If filterType Is Nothing Then Return True
            Dim codes = CType(filterType, Array).Cast(Of Object).ToArray()
            Dim data = CType(filterData, Array).Cast(Of Object).ToArray()
            Dim inOr = False, anyOr = False
            For i As Integer = 0 To codes.Length - 1
                Dim value = CStr(data(i))
                If CInt(codes(i)) = -4 Then
                    If value.ToUpperInvariant() = "<OR" Then
                        inOr = True
                        anyOr = False
                    ElseIf value.ToUpperInvariant() = "OR>" Then
                        inOr = False
                        If Not anyOr Then Return False
                    End If
                    Continue For
                End If
                ' Any group code other than 0, 2 or 8 is compared against an empty string, so such
                ' a condition fails for almost every value. The host filters on those codes,
                ' colour and linetype among them.
                Dim actual As String = ""
                Select Case CInt(codes(i))
                    Case 0 : actual = DxfNames(entity.ObjectName)
                    Case 2 : actual = If(TypeOf entity Is GcadBlockReference, DirectCast(entity, GcadBlockReference).Name, "")
                    Case 8 : actual = entity.Layer
                End Select
                Dim ok = value.Split(","c).Any(Function(n) actual.ToUpperInvariant() Like n.Trim().ToUpperInvariant())
                If inOr Then
                    anyOr = anyOr Or ok
                ElseIf Not ok Then
                    Return False
                End If
            Next
            Return True
        End Function
    End Module

End Namespace
