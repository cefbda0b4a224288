' Stand-in for the host's ArcObjects library, namespace ESRI.ArcGIS.Geometry: points, envelopes,
' polylines and polygons with their 2D transforms. The relational tests hand on to
' NetTopologySuite; Project keeps the coordinates, since no projection engine is rebuilt.
Imports NetTopologySuite.Geometries
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
    End Enum

    Public Interface ISpatialReference
        Property Name As String
    End Interface

    Public Class SpatialReference
        Implements ISpatialReference
        Public Property Name As String Implements ISpatialReference.Name
    End Class

    Public Interface IGeometry
        ReadOnly Property GeometryType As esriGeometryType
        ReadOnly Property IsEmpty As Boolean
        ReadOnly Property Envelope As IEnvelope
        Property SpatialReference As ISpatialReference
        Sub Project(ByVal newReferenceSystem As ISpatialReference)
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        Property X As Double
        Property Y As Double
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        ReadOnly Property XMin As Double
        ReadOnly Property YMin As Double
        ReadOnly Property XMax As Double
        ReadOnly Property YMax As Double
        ReadOnly Property Width As Double
        ReadOnly Property Height As Double
        ReadOnly Property LowerLeft As IPoint
        ReadOnly Property LowerRight As IPoint
        ReadOnly Property UpperLeft As IPoint
        ReadOnly Property UpperRight As IPoint
        Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double)
        Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean)
        Sub CenterAt(ByVal p As IPoint)
    End Interface

    Public Interface IPolyline
        Inherits IGeometry
        Property FromPoint As IPoint
        Property ToPoint As IPoint
    End Interface

    Public Interface IPolygon
        Inherits IGeometry
    End Interface

    Public Interface ISegmentCollection
        Sub SetRectangle(ByVal Envelope As IEnvelope)
    End Interface

    Public Interface IArea
        ReadOnly Property Centroid As IPoint
    End Interface

    Public Interface IRelationalOperator
        Function Contains(ByVal other As IGeometry) As Boolean
        Function Crosses(ByVal other As IGeometry) As Boolean
        Function Overlaps(ByVal other As IGeometry) As Boolean
    End Interface

    Public Interface ITransform2D
        Sub Move(ByVal dx As Double, ByVal dy As Double)
        Sub Scale(ByVal Origin As IPoint, ByVal sx As Double, ByVal sy As Double)
        Sub Rotate(ByVal Origin As IPoint, ByVal rotationAngle As Double)
    End Interface

    ''' <summary>Every geometry here is a list of vertices; the kinds differ in how they read them.</summary>
    Public MustInherit Class GeometryBase
        Implements IGeometry, IClone, ITransform2D, IRelationalOperator

        Protected Friend Xs As New List(Of Double)
        Protected Friend Ys As New List(Of Double)

        Public MustOverride ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Xs.Count = 0
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim pEnv As New Envelope
                If Not IsEmpty Then pEnv.PutCoords(Xs.Min, Ys.Min, Xs.Max, Ys.Max)
                pEnv.SpatialReference = SpatialReference
                Return pEnv
            End Get
        End Property

        Public Sub Project(ByVal newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            SpatialReference = newReferenceSystem
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            Dim pCopy As GeometryBase = DirectCast(MemberwiseClone(), GeometryBase)
            pCopy.Xs = New List(Of Double)(Xs)
            pCopy.Ys = New List(Of Double)(Ys)
            Return pCopy
        End Function

        Public Sub Move(ByVal dx As Double, ByVal dy As Double) Implements ITransform2D.Move
            For i As Integer = 0 To Xs.Count - 1
                Xs(i) += dx
                Ys(i) += dy
            Next
        End Sub

        Public Overridable Sub Scale(ByVal Origin As IPoint, ByVal sx As Double, ByVal sy As Double) Implements ITransform2D.Scale
            For i As Integer = 0 To Xs.Count - 1
                Xs(i) = Origin.X + (Xs(i) - Origin.X) * sx
                Ys(i) = Origin.Y + (Ys(i) - Origin.Y) * sy
            Next
        End Sub

        Public Overridable Sub Rotate(ByVal Origin As IPoint, ByVal rotationAngle As Double) Implements ITransform2D.Rotate
            Dim c As Double = Math.Cos(rotationAngle), s As Double = Math.Sin(rotationAngle)
            For i As Integer = 0 To Xs.Count - 1
                Dim dx As Double = Xs(i) - Origin.X, dy As Double = Ys(i) - Origin.Y
                Xs(i) = Origin.X + dx * c - dy * s
                Ys(i) = Origin.Y + dx * s + dy * c
            Next
        End Sub

        Protected Function Coordinates(ByVal closed As Boolean) As Coordinate()
            Dim pts As New List(Of Coordinate)
            For i As Integer = 0 To Xs.Count - 1
                pts.Add(New Coordinate(Xs(i), Ys(i)))
            Next
            If closed AndAlso pts.Count > 0 Then pts.Add(pts(0).Copy())
            Return pts.ToArray()
        End Function

        Friend MustOverride Function ToNts() As NetTopologySuite.Geometries.Geometry

        Private Shared Function Nts(ByVal other As IGeometry) As NetTopologySuite.Geometries.Geometry
            Return DirectCast(other, GeometryBase).ToNts()
        End Function

        Public Function Contains(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Contains
            Return ToNts().Contains(Nts(other))
        End Function

        Public Function Crosses(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Crosses
            Return ToNts().Crosses(Nts(other))
        End Function

        Public Function Overlaps(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Overlaps
            Return ToNts().Overlaps(Nts(other))
        End Function

        Friend Shared ReadOnly Factory As New GeometryFactory()

        Friend Shared Function At(ByVal x As Double, ByVal y As Double) As PointClass
            Dim p As New PointClass
            p.X = x
            p.Y = y
            Return p
        End Function
    End Class

    Public Class Point
        Inherits GeometryBase
        Implements IPoint

        Public Sub New()
            ' A new point starts at 0,0 and is never empty here, whereas a new ArcObjects point is
            ' empty and its coordinates are NaN until set.
            Xs.Add(0)
            Ys.Add(0)
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property

        Public Property X As Double Implements IPoint.X
            Get
                Return Xs(0)
            End Get
            Set(ByVal value As Double)
                Xs(0) = value
            End Set
        End Property

        Public Property Y As Double Implements IPoint.Y
            Get
                Return Ys(0)
            End Get
            Set(ByVal value As Double)
                Ys(0) = value
            End Set
        End Property

        Friend Overrides Function ToNts() As NetTopologySuite.Geometries.Geometry
            Return Factory.CreatePoint(New Coordinate(X, Y))
        End Function
    End Class

    Public Class PointClass
        Inherits Point
    End Class

    ''' <summary>Held as its lower-left and upper-right corners.</summary>
    Public Class Envelope
        Inherits GeometryBase
        Implements IEnvelope, IArea

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property

        Public Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double) Implements IEnvelope.PutCoords
            Xs = New List(Of Double) From {Math.Min(XMin, XMax), Math.Max(XMin, XMax)}
            Ys = New List(Of Double) From {Math.Min(YMin, YMax), Math.Max(YMin, YMax)}
        End Sub

        Public ReadOnly Property XMin As Double Implements IEnvelope.XMin
            Get
                ' On an empty envelope this throws InvalidOperationException, and so do the corner
                ' and Centroid getters that read it, whereas ArcObjects returns NaN for an empty
                ' envelope's bounds.
                Return Xs.Min
            End Get
        End Property

        Public ReadOnly Property YMin As Double Implements IEnvelope.YMin
            Get
                Return Ys.Min
            End Get
        End Property

        Public ReadOnly Property XMax As Double Implements IEnvelope.XMax
            Get
                Return Xs.Max
            End Get
        End Property

        Public ReadOnly Property YMax As Double Implements IEnvelope.YMax
            Get
                Return Ys.Max
            End Get
        End Property

        Public ReadOnly Property Width As Double Implements IEnvelope.Width
            Get
                Return If(IsEmpty, 0, XMax - XMin)
            End Get
        End Property

        Public ReadOnly Property Height As Double Implements IEnvelope.Height
            Get
                Return If(IsEmpty, 0, YMax - YMin)
            End Get
        End Property

        Public ReadOnly Property LowerLeft As IPoint Implements IEnvelope.LowerLeft
            Get
                Return At(XMin, YMin)
            End Get
        End Property

        Public ReadOnly Property LowerRight As IPoint Implements IEnvelope.LowerRight
            Get
                Return At(XMax, YMin)
            End Get
        End Property

        Public ReadOnly Property UpperLeft As IPoint Implements IEnvelope.UpperLeft
            Get
                Return At(XMin, YMax)
            End Get
        End Property

        Public ReadOnly Property UpperRight As IPoint Implements IEnvelope.UpperRight
            Get
                Return At(XMax, YMax)
            End Get
        End Property

        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Return At((XMin + XMax) / 2, (YMin + YMax) / 2)
            End Get
        End Property

        ''' <summary>As a ratio, each side is multiplied about the centre; otherwise dx and dy are added on each side.</summary>
        Public Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean) Implements IEnvelope.Expand
            If asRatio Then
                Scale(Centroid, dx, dy)
            Else
                PutCoords(XMin - dx, YMin - dy, XMax + dx, YMax + dy)
            End If
        End Sub

        Public Sub CenterAt(ByVal p As IPoint) Implements IEnvelope.CenterAt
            Dim c As IPoint = Centroid
            Move(p.X - c.X, p.Y - c.Y)
        End Sub

        Public Overrides Sub Scale(ByVal Origin As IPoint, ByVal sx As Double, ByVal sy As Double)
            MyBase.Scale(Origin, sx, sy)
            PutCoords(Xs(0), Ys(0), Xs(1), Ys(1))
        End Sub

        ''' <summary>An envelope stays upright: a rotated one becomes the box around its turned corners.</summary>
        Public Overrides Sub Rotate(ByVal Origin As IPoint, ByVal rotationAngle As Double)
            Dim pPolygon As Polygon = Polygon.FromEnvelope(Me)
            pPolygon.Rotate(Origin, rotationAngle)
            PutCoords(pPolygon.Xs.Min, pPolygon.Ys.Min, pPolygon.Xs.Max, pPolygon.Ys.Max)
        End Sub

        Friend Overrides Function ToNts() As NetTopologySuite.Geometries.Geometry
            Return Polygon.FromEnvelope(Me).ToNts()
        End Function
    End Class

    Public Class Polyline
        Inherits GeometryBase
        Implements IPolyline

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property

        Private Sub SetEnd(ByVal index As Integer, ByVal p As IPoint)
            Do While Xs.Count < 2
                Xs.Add(p.X)
                Ys.Add(p.Y)
            Loop
            Dim i As Integer = If(index = 0, 0, Xs.Count - 1)
            Xs(i) = p.X
            Ys(i) = p.Y
        End Sub

        Public Property FromPoint As IPoint Implements IPolyline.FromPoint
            Get
                Return At(Xs(0), Ys(0))
            End Get
            Set(ByVal value As IPoint)
                SetEnd(0, value)
            End Set
        End Property

        Public Property ToPoint As IPoint Implements IPolyline.ToPoint
            Get
                Return At(Xs(Xs.Count - 1), Ys(Ys.Count - 1))
            End Get
            Set(ByVal value As IPoint)
                SetEnd(1, value)
            End Set
        End Property

        Friend Overrides Function ToNts() As NetTopologySuite.Geometries.Geometry
            Return Factory.CreateLineString(Coordinates(False))
        End Function
    End Class

    ''' <summary>One ring, its vertices held without repeating the first.</summary>
    Public Class Polygon
        Inherits GeometryBase
        Implements IPolygon, ISegmentCollection, IArea

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property

        Friend Shared Function FromEnvelope(ByVal pEnv As IEnvelope) As Polygon
            Dim pPolygon As New Polygon
            pPolygon.SetRectangle(pEnv)
            Return pPolygon
        End Function

        Public Sub AddPoint(ByVal x As Double, ByVal y As Double)
            Xs.Add(x)
            Ys.Add(y)
        End Sub

        Public Sub SetRectangle(ByVal Envelope As IEnvelope) Implements ISegmentCollection.SetRectangle
            Xs = New List(Of Double) From {Envelope.XMin, Envelope.XMin, Envelope.XMax, Envelope.XMax}
            Ys = New List(Of Double) From {Envelope.YMin, Envelope.YMax, Envelope.YMax, Envelope.YMin}
            SpatialReference = Envelope.SpatialReference
        End Sub

        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Dim c As Coordinate = ToNts().Centroid.Coordinate
                Return At(c.X, c.Y)
            End Get
        End Property

        Friend Overrides Function ToNts() As NetTopologySuite.Geometries.Geometry
            Return Factory.CreatePolygon(Coordinates(True))
        End Function
    End Class

End Namespace
