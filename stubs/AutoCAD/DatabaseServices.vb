' Stand-in for the CAD host's drawing database (Autodesk.AutoCAD.DatabaseServices): only what the
' plug-in calls. A drawing file is plain UTF-8 text, one entity a line, its fields separated by
' ";" (the README gives the layout of each class); angles are in degrees there and in radians here.

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' Keeps a drawing as text lines parsed into Entity objects in one list, which the tables, the
    ''' model-space record, the editor's SelectAll and SaveAs all read. Unlike AutoCAD, nothing is
    ''' opened or locked. OpenMode has only ForRead, and an ObjectId just holds the object it stands
    ''' for.
    ''' </summary>
    Public Enum OpenMode
        ForRead
    End Enum

    Public Enum DwgVersion
        AC1024
    End Enum

    Public Enum AttachmentPoint
        TopLeft = 1
    End Enum

    Public Enum LineSpacingStyle
        AtLeast = 1
    End Enum

    ''' <summary>Accepted and passed on; the stand-in writes its one format unprotected.</summary>
    Public Class SecurityParameters
    End Class

    Public Class Database

        Friend ReadOnly Entities As New List(Of Entity)

        Public ReadOnly Property SecurityParameters As SecurityParameters
        Public ReadOnly Property TransactionManager As New TransactionManager
        Public ReadOnly Property Filename As String

        Friend Sub New(path As String, lines As IEnumerable(Of String))
            Filename = path
            For Each line In lines
                If line.Trim() <> "" Then Entities.Add(Entity.Parse(line))
            Next
        End Sub

        ''' <summary>Knows layer "0" and every layer the entities use.</summary>
        Public ReadOnly Property LayerTableId As ObjectId
            Get
                ' A new table is built on each call, so a layer is known here only while some
                ' entity lies on it. In AutoCAD a layer stays in the table whether or not anything
                ' uses it.
                Return New ObjectId(New LayerTable(Entities.Select(Function(e) e.Layer).Concat({"0"})))
            End Get
        End Property

        Public ReadOnly Property LinetypeTableId As ObjectId
            Get
                ' Fixed to the three linetypes every AutoCAD drawing holds. A linetype loaded into
                ' a real drawing beyond these gives False from Has here.
                Return New ObjectId(New LinetypeTable({"ByBlock", "ByLayer", "Continuous"}))
            End Get
        End Property

        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return New ObjectId(New BlockTable(Me))
            End Get
        End Property

        ''' <summary>Writes the drawing to the file and makes that its file; a write that fails throws.</summary>
        Public Sub SaveAs(path As String, bakAndRename As Boolean, version As DwgVersion, security As SecurityParameters)
            ' bakAndRename, version and security are ignored and the fields are written back as
            ' text. AutoCAD writes a binary DWG file of the given version.
            File.WriteAllLines(path, Entities.Select(Function(e) String.Join(";", e.Fields)))
            _Filename = path
        End Sub

    End Class

    Public Class TransactionManager
        Public Function StartTransaction() As Transaction
            Return New Transaction
        End Function
    End Class

    ''' <summary>The stand-in changes nothing in a transaction, so there is nothing to commit or undo.</summary>
    Public Class Transaction
        Implements IDisposable

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return id.GetObject(mode)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Structure ObjectId
        Private ReadOnly Target As DBObject

        Friend Sub New(target As DBObject)
            Me.Target = target
        End Sub

        ''' <summary>
        ''' An ObjectId that holds no object gives Nothing here, where AutoCAD throws for a null id.
        ''' </summary>
        Public Function GetObject(mode As OpenMode) As DBObject
            Return Target
        End Function
    End Structure

    Public Class DBObject
    End Class

    Public Class SymbolTable
        Inherits DBObject

        Private ReadOnly Names As HashSet(Of String)

        Friend Sub New(names As IEnumerable(Of String))
            Me.Names = New HashSet(Of String)(names, StringComparer.OrdinalIgnoreCase)
        End Sub

        Public Function Has(name As String) As Boolean
            Return Names.Contains(name)
        End Function
    End Class

    Public Class LayerTable
        Inherits SymbolTable

        Friend Sub New(names As IEnumerable(Of String))
            MyBase.New(names)
        End Sub
    End Class

    Public Class LinetypeTable
        Inherits SymbolTable

        Friend Sub New(names As IEnumerable(Of String))
            MyBase.New(names)
        End Sub
    End Class

    ''' <summary>The stand-in keeps no block definitions: every name gives model space.</summary>
    Public Class BlockTable
        Inherits DBObject

        Private ReadOnly Drawing As Database

        Friend Sub New(drawing As Database)
            Me.Drawing = drawing
        End Sub

        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Return New ObjectId(New BlockTableRecord(Drawing))
            End Get
        End Property
    End Class

    ''' <summary>Model space: enumerates the ObjectIds of all entities of the drawing.</summary>
    Public Class BlockTableRecord
        Inherits DBObject
        Implements IEnumerable

        Private ReadOnly Drawing As Database

        Friend Sub New(drawing As Database)
            Me.Drawing = drawing
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Drawing.Entities.Select(Function(e) New ObjectId(e)).GetEnumerator()
        End Function
    End Class

    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Integer
        Public ReadOnly Property Value As Object

        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = typeCode
            Me.Value = value
        End Sub
    End Structure

    Public Structure Extents3d
        Public ReadOnly Property MinPoint As Point3d
        Public ReadOnly Property MaxPoint As Point3d

        Public Sub New(minPoint As Point3d, maxPoint As Point3d)
            Me.MinPoint = minPoint
            Me.MaxPoint = maxPoint
        End Sub
    End Structure

    ''' <summary>
    ''' One line of the drawing file: the class name, the layer and the fields of the class, which
    ''' are written back as they were read when the drawing is saved.
    ''' </summary>
    Public Class Entity
        Inherits DBObject

        Friend ReadOnly Fields As String()

        Friend Sub New(values As String())
            Fields = values
        End Sub

        Friend Shared Function Parse(line As String) As Entity
            Dim values = line.Split(";"c)
            Select Case values(0)
                Case "AcDbLine" : Return New Line(values)
                Case "AcDbCircle" : Return New Circle(values)
                Case "AcDbArc" : Return New Arc(values)
                Case "AcDbPolyline" : Return New Polyline(values)
                Case "AcDb2dPolyline" : Return New Polyline2d(values)
                Case "AcDbText" : Return New DBText(line.Split({";"c}, 7))
                Case "AcDbMText" : Return New MText(line.Split({";"c}, 9))
                Case "AcDbBlockReference" : Return New BlockReference(values)
                Case Else : Return New Entity(values)
            End Select
        End Function

        Public ReadOnly Property Layer As String
            Get
                Return Fields(1)
            End Get
        End Property

        Public Function GetRXClass() As RXClass
            Return New RXClass(Fields(0))
        End Function

        ''' <summary>The box around the points that ExtentPoints gives; an entity with none throws.</summary>
        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim points = ExtentPoints().ToList()
                Return New Extents3d(New Point3d(points.Min(Function(p) p.X), points.Min(Function(p) p.Y), 0),
                                     New Point3d(points.Max(Function(p) p.X), points.Max(Function(p) p.Y), 0))
            End Get
        End Property

        Public Sub GetStretchPoints(points As Point3dCollection)
            points.AddRange(ExtentPoints())
        End Sub

        Protected Overridable Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {}
        End Function

        Protected Function Number(index As Integer) As Double
            Return Double.Parse(Fields(index), CultureInfo.InvariantCulture)
        End Function

        Protected Function Radians(index As Integer) As Double
            Return Number(index) * Math.PI / 180
        End Function

        Protected Function Point(index As Integer) As Point3d
            Return New Point3d(Number(index), Number(index + 1), 0)
        End Function

    End Class

    Public Class Line
        Inherits Entity

        Public ReadOnly Property StartPoint As Point3d
        Public ReadOnly Property EndPoint As Point3d

        Friend Sub New(values As String())
            MyBase.New(values)
            StartPoint = Point(2)
            EndPoint = Point(4)
        End Sub

        Protected Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {StartPoint, EndPoint}
        End Function
    End Class

    Public Class Circle
        Inherits Entity

        Public ReadOnly Property Center As Point3d
        Public ReadOnly Property Radius As Double

        Friend Sub New(values As String())
            MyBase.New(values)
            Center = Point(2)
            Radius = Number(4)
        End Sub

        Protected Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {New Point3d(Center.X - Radius, Center.Y - Radius, 0), New Point3d(Center.X + Radius, Center.Y + Radius, 0)}
        End Function
    End Class

    ''' <summary>
    ''' The angles run counter-clockwise from StartAngle to EndAngle in the plane of the normal: with
    ''' normal (0,0,-1) that plane's X axis is the world's -X, so the arc is mirrored in X.
    ''' </summary>
    Public Class Arc
        Inherits Entity

        Public ReadOnly Property Center As Point3d
        Public ReadOnly Property Radius As Double
        Public ReadOnly Property StartAngle As Double
        Public ReadOnly Property EndAngle As Double
        Public ReadOnly Property Normal As Vector3d

        Friend Sub New(values As String())
            MyBase.New(values)
            Center = Point(2)
            Radius = Number(4)
            StartAngle = Radians(5)
            EndAngle = Radians(6)
            Normal = New Vector3d(0, 0, If(values.Length > 7, Number(7), 1))
        End Sub

        Public ReadOnly Property Length As Double
            Get
                Return Radius * Turn(EndAngle - StartAngle)
            End Get
        End Property

        ''' <summary>The angle brought into 0 to below 2π.</summary>
        Private Shared Function Turn(angle As Double) As Double
            Return (angle Mod (2 * Math.PI) + 2 * Math.PI) Mod (2 * Math.PI)
        End Function

        ''' <summary>The end points and the quadrant points that the sweep passes.</summary>
        Protected Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim sweep = Turn(EndAngle - StartAngle)
            Dim angles = {0, 1, 2, 3}.Select(Function(k) k * Math.PI / 2).Where(Function(a) Turn(a - StartAngle) < sweep)
            Return angles.Concat({StartAngle, EndAngle}).Select(
                Function(a) New Point3d(Center.X + Normal.Z * Radius * Math.Cos(a), Center.Y + Radius * Math.Sin(a), 0))
        End Function
    End Class

    Public Class Polyline
        Inherits Entity

        Friend Sub New(values As String())
            MyBase.New(values)
        End Sub

        Public ReadOnly Property Closed As Boolean
            Get
                Return Fields(2) = "1"
            End Get
        End Property

        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return (Fields.Length - 3) \ 3
            End Get
        End Property

        Public Function GetBulgeAt(index As Integer) As Double
            Return Number(5 + 3 * index)
        End Function

        Protected Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Enumerable.Range(0, NumberOfVertices).Select(Function(i) Point(3 + 3 * i))
        End Function
    End Class

    Public Class Polyline2d
        Inherits Entity

        Friend Sub New(values As String())
            MyBase.New(values)
        End Sub

        Protected Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Enumerable.Range(0, (Fields.Length - 2) \ 2).Select(Function(i) Point(2 + 2 * i))
        End Function
    End Class

    ''' <summary>
    ''' Text gets no extent points here, so GeometricExtents throws and GetStretchPoints adds
    ''' nothing for it. In AutoCAD, text has extents.
    ''' </summary>
    Public Class DBText
        Inherits Entity

        Public ReadOnly Property Position As Point3d
        Public ReadOnly Property Height As Double
        Public ReadOnly Property Rotation As Double
        Public ReadOnly Property TextString As String

        Friend Sub New(values As String())
            MyBase.New(values)
            Position = Point(2)
            Height = Number(4)
            Rotation = Radians(5)
            TextString = values(6)
        End Sub
    End Class

    ''' <summary>Its location is the top left corner: the box runs Width to the right and Height down, turned about it.</summary>
    Public Class MText
        Inherits Entity

        Public ReadOnly Property TextStyleName As String
        Public ReadOnly Property Location As Point3d
        Public ReadOnly Property Height As Double
        Public ReadOnly Property Rotation As Double
        Public ReadOnly Property Width As Double
        Public ReadOnly Property Contents As String
        ''' <summary>
        ''' These three are fixed for every MText of the stub and never read from the file. In
        ''' AutoCAD they are the entity's own settings.
        ''' </summary>
        Public ReadOnly Property LineSpacingFactor As Double = 1
        Public ReadOnly Property Attachment As AttachmentPoint = AttachmentPoint.TopLeft
        Public ReadOnly Property LineSpacingStyle As LineSpacingStyle = LineSpacingStyle.AtLeast

        Friend Sub New(values As String())
            MyBase.New(values)
            TextStyleName = values(2)
            Location = Point(3)
            Height = Number(5)
            Rotation = Radians(6)
            Width = Number(7)
            Contents = values(8)
        End Sub

        Protected Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim across = New Vector3d(Width * Math.Cos(Rotation), Width * Math.Sin(Rotation), 0)
            Dim down = New Vector3d(Height * Math.Sin(Rotation), -Height * Math.Cos(Rotation), 0)
            Return {Location,
                    New Point3d(Location.X + across.X, Location.Y + across.Y, 0),
                    New Point3d(Location.X + down.X, Location.Y + down.Y, 0),
                    New Point3d(Location.X + across.X + down.X, Location.Y + across.Y + down.Y, 0)}
        End Function
    End Class

    ''' <summary>The stand-in keeps no block definitions, so the extents are the insertion point.</summary>
    Public Class BlockReference
        Inherits Entity

        Public ReadOnly Property Name As String
        Public ReadOnly Property Position As Point3d
        Public ReadOnly Property Rotation As Double
        Public ReadOnly Property ScaleFactors As Scale3d

        Friend Sub New(values As String())
            MyBase.New(values)
            Name = values(2)
            Position = Point(3)
            Rotation = Radians(5)
            ScaleFactors = New Scale3d(Number(6), Number(7))
        End Sub

        Protected Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position}
        End Function
    End Class

End Namespace
