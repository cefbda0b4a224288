' Stand-in for the host's ArcObjects library, namespace ESRI.ArcGIS.Geodatabase: an in-memory
' feature class with attribute fields, rows, cursors and spatial filters. Spatial relations hand
' on to NetTopologySuite, where clauses to System.Data's expression evaluator.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Public Enum esriSpatialRelEnum
        esriSpatialRelUndefined = 0
        esriSpatialRelIntersects = 1
        esriSpatialRelEnvelopeIntersects = 2
        esriSpatialRelIndexIntersects = 3
        esriSpatialRelTouches = 4
        esriSpatialRelOverlaps = 5
        esriSpatialRelCrosses = 6
        esriSpatialRelWithin = 7
        esriSpatialRelContains = 8
    End Enum

    Public Interface IField
        ReadOnly Property Name As String
    End Interface

    Public Interface IFields
        ReadOnly Property FieldCount As Integer
        ReadOnly Property Field(ByVal Index As Integer) As IField
    End Interface

    Public Interface ITable
        ReadOnly Property Fields As IFields
        Function FindField(ByVal Name As String) As Integer
        Function GetRow(ByVal OID As Integer) As IRow
    End Interface

    Public Interface IRow
        ReadOnly Property OID As Integer
        Property Value(ByVal Index As Integer) As Object
    End Interface

    Public Interface IFeature
        Inherits IRow
        Property Shape As IGeometry
        ReadOnly Property ShapeCopy As IGeometry
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
    End Interface

    Public Interface IQueryFilter
        Property WhereClause As String
    End Interface

    Public Interface ISpatialFilter
        Inherits IQueryFilter
        Property Geometry As IGeometry
        Property GeometryField As String
        Property SpatialRel As esriSpatialRelEnum
    End Interface

    Public Interface IFeatureClass
        ReadOnly Property ShapeFieldName As String
        Function Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
    End Interface

    Public Interface ISelectionSet
        Sub Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean, ByRef Cursor As Object)
    End Interface

    ''' <summary>Marks a table made by a join.</summary>
    Public Interface IRelQueryTable
    End Interface

    Public Class SpatialFilter
        Implements ISpatialFilter
        Public Property WhereClause As String = "" Implements IQueryFilter.WhereClause
        Public Property Geometry As IGeometry Implements ISpatialFilter.Geometry
        Public Property GeometryField As String Implements ISpatialFilter.GeometryField
        Public Property SpatialRel As esriSpatialRelEnum Implements ISpatialFilter.SpatialRel
    End Class

    Public Class Field
        Implements IField
        Public Sub New(ByVal sName As String)
            Name = sName
        End Sub
        Public ReadOnly Property Name As String Implements IField.Name
    End Class

    Public Class Feature
        Implements IFeature

        Friend Sub New(ByVal lOID As Integer, ByVal pShape As IGeometry, ByVal values As Object())
            OID = lOID
            Shape = pShape
            m_values = values
        End Sub

        Private m_values As Object()
        Public ReadOnly Property OID As Integer Implements IRow.OID
        Public Property Shape As IGeometry Implements IFeature.Shape

        Public ReadOnly Property ShapeCopy As IGeometry Implements IFeature.ShapeCopy
            Get
                Return DirectCast(Shape, IClone).Clone()
            End Get
        End Property

        ''' <summary>Index 0 is the OID; the class's own fields follow.</summary>
        Public Property Value(ByVal Index As Integer) As Object Implements IRow.Value
            Get
                Return If(Index = 0, CObj(OID), m_values(Index - 1))
            End Get
            Set(ByVal v As Object)
                m_values(Index - 1) = v
            End Set
        End Property
    End Class

    Public Class FeatureCursor
        Implements IFeatureCursor

        Private ReadOnly m_features As Queue(Of IFeature)

        Public Sub New(ByVal features As IEnumerable(Of IFeature))
            m_features = New Queue(Of IFeature)(features)
        End Sub

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Return If(m_features.Count = 0, Nothing, m_features.Dequeue())
        End Function
    End Class

    ''' <summary>Features in OID order, with an OBJECTID field and the named attribute fields.</summary>
    Public Class FeatureClass
        Implements IFeatureClass, ITable, IFields

        ''' <summary>
        ''' The shape has no entry here, so FindField(ShapeFieldName) gives -1 and FieldCount leaves
        ''' it out, unlike a geodatabase feature class, whose shape is one of its fields.
        ''' </summary>
        Private ReadOnly m_fields As New List(Of String) From {"OBJECTID"}
        Private ReadOnly m_features As New List(Of Feature)

        Public Sub New(ByVal ParamArray fieldNames As String())
            m_fields.AddRange(fieldNames)
        End Sub

        Public Function AddFeature(ByVal pShape As IGeometry, ByVal ParamArray values As Object()) As IFeature
            Dim row(m_fields.Count - 2) As Object
            Array.Copy(values, row, Math.Min(values.Length, row.Length))
            Dim pFeature As New Feature(m_features.Count + 1, pShape, row)
            m_features.Add(pFeature)
            Return pFeature
        End Function

        Public ReadOnly Property ShapeFieldName As String = "Shape" Implements IFeatureClass.ShapeFieldName

        Public ReadOnly Property Fields As IFields Implements ITable.Fields
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer Implements IFields.FieldCount
            Get
                Return m_fields.Count
            End Get
        End Property

        Public ReadOnly Property Field(ByVal Index As Integer) As IField Implements IFields.Field
            Get
                Return New Field(m_fields(Index))
            End Get
        End Property

        Public Function FindField(ByVal Name As String) As Integer Implements ITable.FindField
            Return m_fields.FindIndex(Function(n) String.Equals(n, Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetRow(ByVal OID As Integer) As IRow Implements ITable.GetRow
            Dim pFeature As Feature = m_features.Find(Function(f) f.OID = OID)
            ' A missing OID throws ArgumentException here, where ArcObjects raises a COMException.
            If pFeature Is Nothing Then Throw New ArgumentException("No row has OID " & OID & ".")
            Return pFeature
        End Function

        Public Function Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            ' Recycling is ignored, and each feature handed out is the stored object itself, so a
            ' change to it shows in the class at once. A recycling ArcObjects cursor instead
            ' reuses one row object and writes nothing until the row is stored.
            Dim found As IEnumerable(Of Feature) = m_features
            If filter IsNot Nothing AndAlso Not String.IsNullOrEmpty(filter.WhereClause) Then
                ' The clause goes through DataTable.Select's expression syntax rather than the
                ' data source's SQL, so functions or quoting that the database accepts may fail or
                ' match differently here. Column types come from each field's first non-null
                ' value, and a field with none is compared as text.
                Dim passing As HashSet(Of Integer) = RowsWhere(filter.WhereClause)
                found = found.Where(Function(f) passing.Contains(f.OID))
            End If
            If TypeOf filter Is ISpatialFilter AndAlso DirectCast(filter, ISpatialFilter).Geometry IsNot Nothing Then
                Dim pFilter As ISpatialFilter = filter
                found = found.Where(Function(f) Meets(pFilter.Geometry, f.Shape, pFilter.SpatialRel))
            End If
            Return New FeatureCursor(found.Cast(Of IFeature)().ToList())
        End Function

        Private Function RowsWhere(ByVal whereClause As String) As HashSet(Of Integer)
            Dim table As New System.Data.DataTable
            For i As Integer = 0 To m_fields.Count - 1
                Dim sample As Object = m_features.Select(Function(f) f.Value(i)).FirstOrDefault(Function(v) v IsNot Nothing)
                table.Columns.Add(m_fields(i), If(sample Is Nothing, GetType(String), sample.GetType()))
            Next
            For Each pFeature As Feature In m_features
                table.Rows.Add(Enumerable.Range(0, m_fields.Count).Select(Function(i) If(pFeature.Value(i), DBNull.Value)).ToArray())
            Next
            Return New HashSet(Of Integer)(table.Select(whereClause).Select(Function(r) CInt(r(0))))
        End Function

        ''' <summary>The relation is read with the filter's geometry as the subject, as the host reads it.</summary>
        Private Shared Function Meets(ByVal pQuery As IGeometry, ByVal pShape As IGeometry, ByVal relation As esriSpatialRelEnum) As Boolean
            Dim a As NetTopologySuite.Geometries.Geometry = DirectCast(pQuery, GeometryBase).ToNts()
            Dim b As NetTopologySuite.Geometries.Geometry = DirectCast(pShape, GeometryBase).ToNts()
            Select Case relation
                Case esriSpatialRelEnum.esriSpatialRelIntersects : Return a.Intersects(b)
                Case esriSpatialRelEnum.esriSpatialRelEnvelopeIntersects, esriSpatialRelEnum.esriSpatialRelIndexIntersects
                    Return a.EnvelopeInternal.Intersects(b.EnvelopeInternal)
                Case esriSpatialRelEnum.esriSpatialRelTouches : Return a.Touches(b)
                Case esriSpatialRelEnum.esriSpatialRelOverlaps : Return a.Overlaps(b)
                Case esriSpatialRelEnum.esriSpatialRelCrosses : Return a.Crosses(b)
                Case esriSpatialRelEnum.esriSpatialRelWithin : Return a.Within(b)
                Case esriSpatialRelEnum.esriSpatialRelContains : Return a.Contains(b)
                Case Else : Return True
            End Select
        End Function
    End Class

End Namespace
