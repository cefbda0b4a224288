' Stand-in for the host's ArcObjects library, namespace ESRI.ArcGIS.Carto: layout elements
' (map frames, groups, text, rectangles), the page layout's graphics container, maps and layers.
' Only the members that LorleDex calls, plus what a host needs to build a document.
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    Public Interface IElement
        Property Geometry As IGeometry
        Sub QueryBounds(ByVal Display As IDisplay, ByVal Bounds As IEnvelope)
    End Interface

    Public Interface IElementProperties
        Property Name As String
        Property CustomProperty As Object
    End Interface

    Public Interface IFrameElement
        Property DraftMode As Boolean
    End Interface

    Public Interface IBoundsProperties
        Property FixedAspectRatio As Boolean
    End Interface

    Public Interface IGroupElement
        ReadOnly Property ElementCount As Integer
        ReadOnly Property Element(ByVal Index As Integer) As IElement
        Sub AddElement(ByVal Element As IElement)
        Sub DeleteElement(ByVal Element As IElement)
    End Interface

    Public Interface IEnumElement
        Sub Reset()
        Function [Next]() As IElement
    End Interface

    Public Interface IMapFrame
        Property Map As IMap
    End Interface

    Public Interface IMapGrid
    End Interface

    Public Interface IIndexGrid
        Inherits IMapGrid
        Property Visible As Boolean
    End Interface

    Public Interface IMapGrids
        ReadOnly Property MapGridCount As Integer
        ReadOnly Property MapGrid(ByVal Index As Integer) As IMapGrid
        Sub AddMapGrid(ByVal MapGrid As IMapGrid)
    End Interface

    Public Interface ITextElement
        Property Symbol As ITextSymbol
        Property Text As String
    End Interface

    Public Interface IGraphicsContainer
        Sub Reset()
        Function [Next]() As IElement
        Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer)
        Sub DeleteElement(ByVal Element As IElement)
        Sub MoveElementToGroup(ByVal Element As IElement, ByVal Group As IGroupElement)
        Sub MoveElementFromGroup(ByVal Group As IGroupElement, ByVal Element As IElement, ByVal zorder As Integer)
        Function FindFrame(ByVal frameObject As Object) As IFrameElement
    End Interface

    Public Interface IPage
        Property Units As esriUnits
    End Interface

    Public Interface IPageLayout
        ReadOnly Property Page As IPage
    End Interface

    Public Interface IActiveView
        Property Extent As IEnvelope
        ReadOnly Property ScreenDisplay As IScreenDisplay
    End Interface

    Public Interface ILayer
        Property Name As String
        Property Visible As Boolean
        ReadOnly Property Valid As Boolean
    End Interface

    Public Interface ILayerExtensions
        ReadOnly Property ExtensionCount As Integer
        ReadOnly Property Extension(ByVal Index As Integer) As Object
        Sub AddExtension(ByVal ext As Object)
    End Interface

    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass As IFeatureClass
    End Interface

    Public Interface IFeatureLayerDefinition
        Property DefinitionExpression As String
        Property DefinitionSelectionSet As ISelectionSet
    End Interface

    Public Interface IDisplayTable
        ReadOnly Property DisplayTable As ITable
    End Interface

    Public Interface ICompositeLayer
        ReadOnly Property Count As Integer
        ReadOnly Property Layer(ByVal Index As Integer) As ILayer
    End Interface

    Public Interface IGroupLayer
        Inherits ILayer
        Sub Add(ByVal Layer As ILayer)
    End Interface

    Public Interface IMap
        Property Name As String
        ReadOnly Property LayerCount As Integer
        ReadOnly Property Layer(ByVal Index As Integer) As ILayer
        Sub AddLayer(ByVal Layer As ILayer)
        Sub DeleteLayer(ByVal Layer As ILayer)
        Property SpatialReference As ISpatialReference
        Property MapUnits As esriUnits
        Property MapScale As Double
    End Interface

    Public Interface IMaps
        ReadOnly Property Count As Integer
        ReadOnly Property Item(ByVal Index As Integer) As IMap
        Sub Add(ByVal Map As IMap)
    End Interface

    ' ---------------------------------------------------------------- elements

    Public MustInherit Class ElementBase
        Implements IElement, IElementProperties, ITransform2D, IClone

        ''' <summary>The layout the element was added to, whose page places it on the screen.</summary>
        Friend Overridable Property Layout As PageLayout

        Public Overridable Property Geometry As IGeometry Implements IElement.Geometry
        Public Property Name As String = "" Implements IElementProperties.Name
        Public Property CustomProperty As Object Implements IElementProperties.CustomProperty

        ''' <summary>
        ''' Display is ignored and the bounds are only the geometry's envelope. A text element
        ''' placed at a point therefore gets a box with no width or height. In ArcObjects the bounds
        ''' come from the element as drawn on the given display, so its symbol is included.
        ''' </summary>
        Public Sub QueryBounds(ByVal Display As IDisplay, ByVal Bounds As IEnvelope) Implements IElement.QueryBounds
            Dim pEnv As IEnvelope = Geometry.Envelope
            Bounds.PutCoords(pEnv.XMin, pEnv.YMin, pEnv.XMax, pEnv.YMax)
        End Sub

        Public Overridable Sub Move(ByVal dx As Double, ByVal dy As Double) Implements ITransform2D.Move
            DirectCast(Geometry, ITransform2D).Move(dx, dy)
        End Sub

        Public Overridable Sub Scale(ByVal Origin As IPoint, ByVal sx As Double, ByVal sy As Double) Implements ITransform2D.Scale
            DirectCast(Geometry, ITransform2D).Scale(Origin, sx, sy)
        End Sub

        Public Overridable Sub Rotate(ByVal Origin As IPoint, ByVal rotationAngle As Double) Implements ITransform2D.Rotate
            DirectCast(Geometry, ITransform2D).Rotate(Origin, rotationAngle)
        End Sub

        Public Overridable Function Clone() As IClone Implements IClone.Clone
            Dim pCopy As ElementBase = DirectCast(MemberwiseClone(), ElementBase)
            If Geometry IsNot Nothing Then pCopy.Geometry = DirectCast(Geometry, IClone).Clone()
            pCopy.CustomProperty = ObjectCopy.CopyValue(CustomProperty)
            pCopy.Layout = Nothing
            Return pCopy
        End Function
    End Class

    Public Class RectangleElement
        Inherits ElementBase
    End Class

    Public Class TextElement
        Inherits ElementBase
        Implements ITextElement

        Public Property Symbol As ITextSymbol Implements ITextElement.Symbol
        Public Property Text As String Implements ITextElement.Text

        ''' <summary>Degrees the text is turned by, from the rotations applied to the element.</summary>
        Public Property Angle As Double

        Public Overrides Sub Rotate(ByVal Origin As IPoint, ByVal rotationAngle As Double)
            MyBase.Rotate(Origin, rotationAngle)
            Angle += rotationAngle * 180 / Math.PI
        End Sub
    End Class

    Public Class GroupElement
        Inherits ElementBase
        Implements IGroupElement, IFrameElement, IBoundsProperties

        Private m_elements As New List(Of IElement)

        Public Property DraftMode As Boolean Implements IFrameElement.DraftMode
        Public Property FixedAspectRatio As Boolean Implements IBoundsProperties.FixedAspectRatio

        Friend Overrides Property Layout As PageLayout
            Get
                Return MyBase.Layout
            End Get
            Set(ByVal value As PageLayout)
                MyBase.Layout = value
                For Each e As ElementBase In m_elements
                    e.Layout = value
                Next
            End Set
        End Property

        ''' <summary>The box around the members.</summary>
        Public Overrides Property Geometry As IGeometry
            Get
                Dim pEnv As New Envelope
                For Each e As IElement In m_elements
                    Dim b As IEnvelope = e.Geometry.Envelope
                    If pEnv.IsEmpty Then
                        pEnv.PutCoords(b.XMin, b.YMin, b.XMax, b.YMax)
                    Else
                        pEnv.PutCoords(Math.Min(pEnv.XMin, b.XMin), Math.Min(pEnv.YMin, b.YMin), Math.Max(pEnv.XMax, b.XMax), Math.Max(pEnv.YMax, b.YMax))
                    End If
                Next
                Return pEnv
            End Get
            Set(ByVal value As IGeometry)
            End Set
        End Property

        Public ReadOnly Property ElementCount As Integer Implements IGroupElement.ElementCount
            Get
                Return m_elements.Count
            End Get
        End Property

        Public ReadOnly Property Element(ByVal Index As Integer) As IElement Implements IGroupElement.Element
            Get
                Return m_elements(Index)
            End Get
        End Property

        Public Sub AddElement(ByVal Element As IElement) Implements IGroupElement.AddElement
            m_elements.Add(Element)
            DirectCast(Element, ElementBase).Layout = Layout
        End Sub

        Public Sub DeleteElement(ByVal Element As IElement) Implements IGroupElement.DeleteElement
            m_elements.Remove(Element)
        End Sub

        Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double)
            For Each e As ITransform2D In m_elements
                e.Move(dx, dy)
            Next
        End Sub

        Public Overrides Sub Scale(ByVal Origin As IPoint, ByVal sx As Double, ByVal sy As Double)
            For Each e As ITransform2D In m_elements
                e.Scale(Origin, sx, sy)
            Next
        End Sub

        Public Overrides Sub Rotate(ByVal Origin As IPoint, ByVal rotationAngle As Double)
            For Each e As ITransform2D In m_elements
                e.Rotate(Origin, rotationAngle)
            Next
        End Sub

        Public Overrides Function Clone() As IClone
            Dim pCopy As GroupElement = MyBase.Clone()
            pCopy.m_elements = m_elements.Select(Function(e) DirectCast(DirectCast(e, IClone).Clone(), IElement)).ToList()
            Return pCopy
        End Function
    End Class

    ''' <summary>A layout element that hands out other elements one by one.</summary>
    Public Class EnumElement
        Inherits ElementBase
        Implements IEnumElement

        Private ReadOnly m_elements As New ItemCursor(Of IElement)

        Public ReadOnly Property Elements As List(Of IElement)
            Get
                Return m_elements.Items
            End Get
        End Property

        Public Sub Reset() Implements IEnumElement.Reset
            m_elements.Reset()
        End Sub

        Public Function [Next]() As IElement Implements IEnumElement.Next
            Return m_elements.Next()
        End Function
    End Class

    Public Class MapFrame
        Inherits ElementBase
        Implements IMapFrame, IFrameElement, IMapGrids

        Private m_map As IMap
        Private m_grids As New List(Of IMapGrid)

        Public Property DraftMode As Boolean Implements IFrameElement.DraftMode

        Public Property Map As IMap Implements IMapFrame.Map
            Get
                Return m_map
            End Get
            Set(ByVal value As IMap)
                m_map = value
                DirectCast(value, Map).Frame = Me
            End Set
        End Property

        Public ReadOnly Property MapGridCount As Integer Implements IMapGrids.MapGridCount
            Get
                Return m_grids.Count
            End Get
        End Property

        Public ReadOnly Property MapGrid(ByVal Index As Integer) As IMapGrid Implements IMapGrids.MapGrid
            Get
                Return m_grids(Index)
            End Get
        End Property

        Public Sub AddMapGrid(ByVal MapGrid As IMapGrid) Implements IMapGrids.AddMapGrid
            m_grids.Add(MapGrid)
        End Sub

        Public Overrides Function Clone() As IClone
            Dim pCopy As MapFrame = MyBase.Clone()
            pCopy.m_grids = New List(Of IMapGrid)(m_grids)
            pCopy.Map = DirectCast(m_map, IClone).Clone()
            Return pCopy
        End Function
    End Class

    ' ---------------------------------------------------------------- layout

    Public Class Page
        Implements IPage

        Public Property Units As esriUnits = esriUnits.esriInches Implements IPage.Units
        Public Property Width As Double = 8.5
        Public Property Height As Double = 11
    End Class

    ''' <summary>Page units to device pixels at the transformation's resolution.</summary>
    Friend Class PageTransformation
        Inherits DisplayTransformation

        Private ReadOnly m_page As Page

        Public Sub New(ByVal pPage As Page)
            m_page = pPage
        End Sub

        Public Overrides Property Units As esriUnits
            Get
                Return m_page.Units
            End Get
            Set(ByVal value As esriUnits)
                m_page.Units = value
            End Set
        End Property

        Public Overrides Property VisibleBounds As IEnvelope
            Get
                Dim pEnv As New Envelope
                pEnv.PutCoords(0, 0, m_page.Width, m_page.Height)
                Return pEnv
            End Get
            Set(ByVal value As IEnvelope)
            End Set
        End Property

        Public Overrides Property DeviceFrame As tagRECT
            Get
                Dim dpu As Double = Resolution / New UnitConverter().ConvertUnits(1, esriUnits.esriInches, m_page.Units)
                Return New tagRECT With {.right = CInt(m_page.Width * dpu), .bottom = CInt(m_page.Height * dpu)}
            End Get
            Set(ByVal value As tagRECT)
            End Set
        End Property
    End Class

    Public Class PageLayout
        Implements IPageLayout, IGraphicsContainer, IActiveView

        Private ReadOnly m_page As New Page
        Private ReadOnly m_cursor As New ItemCursor(Of IElement)
        Private ReadOnly m_elements As List(Of IElement) = m_cursor.Items
        Private ReadOnly m_display As IScreenDisplay

        Public Sub New()
            m_display = New ScreenDisplay(New PageTransformation(m_page))
        End Sub

        Public ReadOnly Property Page As IPage Implements IPageLayout.Page
            Get
                Return m_page
            End Get
        End Property

        Public ReadOnly Property ScreenDisplay As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return m_display
            End Get
        End Property

        ''' <summary>
        ''' The getter always returns the whole page, from the origin to the page's width and
        ''' height, and the setter does nothing. In ArcObjects the extent of a layout view is the
        ''' part of the page in view, and setting it zooms or pans the layout.
        ''' </summary>
        Public Property Extent As IEnvelope Implements IActiveView.Extent
            Get
                Return m_display.DisplayTransformation.VisibleBounds
            End Get
            Set(ByVal value As IEnvelope)
            End Set
        End Property

        Public Sub Reset() Implements IGraphicsContainer.Reset
            m_cursor.Reset()
        End Sub

        Public Function [Next]() As IElement Implements IGraphicsContainer.Next
            Return m_cursor.Next()
        End Function

        ''' <summary>Z-order 0 puts the element on top, that is last in drawing order.</summary>
        Public Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer) Implements IGraphicsContainer.AddElement
            m_elements.Add(Element)
            DirectCast(Element, ElementBase).Layout = Me
        End Sub

        Public Sub DeleteElement(ByVal Element As IElement) Implements IGraphicsContainer.DeleteElement
            If Not m_elements.Remove(Element) Then Throw New ArgumentException("The element is not in the graphics container.")
        End Sub

        Public Sub MoveElementToGroup(ByVal Element As IElement, ByVal Group As IGroupElement) Implements IGraphicsContainer.MoveElementToGroup
            DeleteElement(Element)
            Group.AddElement(Element)
        End Sub

        Public Sub MoveElementFromGroup(ByVal Group As IGroupElement, ByVal Element As IElement, ByVal zorder As Integer) Implements IGraphicsContainer.MoveElementFromGroup
            Group.DeleteElement(Element)
            AddElement(Element, zorder)
        End Sub

        Public Function FindFrame(ByVal frameObject As Object) As IFrameElement Implements IGraphicsContainer.FindFrame
            Return FindFrameIn(m_elements, frameObject)
        End Function

        Private Shared Function FindFrameIn(ByVal elements As IEnumerable(Of IElement), ByVal frameObject As Object) As IFrameElement
            For Each e As IElement In elements
                If TypeOf e Is IMapFrame AndAlso DirectCast(e, IMapFrame).Map Is frameObject Then Return e
                If TypeOf e Is GroupElement Then
                    Dim pGroup As GroupElement = e
                    Dim found As IFrameElement = FindFrameIn(Enumerable.Range(0, pGroup.ElementCount).Select(Function(i) pGroup.Element(i)), frameObject)
                    If found IsNot Nothing Then Return found
                End If
            Next
            Return Nothing
        End Function
    End Class

    ' ---------------------------------------------------------------- maps

    ''' <summary>Maps the map's extent onto the device rectangle of its frame on the page.</summary>
    Friend Class MapTransformation
        Inherits DisplayTransformation

        Private ReadOnly m_map As Map

        Public Sub New(ByVal pMap As Map)
            m_map = pMap
        End Sub

        Public Overrides Property Units As esriUnits
            Get
                Return m_map.MapUnits
            End Get
            Set(ByVal value As esriUnits)
                m_map.MapUnits = value
            End Set
        End Property

        Public Overrides Property VisibleBounds As IEnvelope
            Get
                Return m_map.Extent
            End Get
            Set(ByVal value As IEnvelope)
                m_map.Extent = value
            End Set
        End Property

        Public Overrides Property DeviceFrame As tagRECT
            Get
                Dim rect As tagRECT
                If m_map.Frame Is Nothing Then Return rect
                Dim pPage As IActiveView = If(m_map.Frame.Layout, New PageLayout)
                pPage.ScreenDisplay.DisplayTransformation.TransformRect(m_map.Frame.Geometry.Envelope, rect, esriDisplayTransformationEnum.esriTransformPosition + esriDisplayTransformationEnum.esriTransformToDevice)
                Return rect
            End Get
            Set(ByVal value As tagRECT)
            End Set
        End Property
    End Class

    Public Class Map
        Implements IMap, IActiveView, IClone

        Private m_layers As New List(Of ILayer)
        Private m_extent As IEnvelope = New Envelope
        Private m_display As IScreenDisplay

        Public Sub New()
            m_display = New ScreenDisplay(New MapTransformation(Me))
        End Sub

        Friend Property Frame As MapFrame

        Public Property Name As String = "Layers" Implements IMap.Name
        Public Property SpatialReference As ISpatialReference Implements IMap.SpatialReference
        Public Property MapUnits As esriUnits = esriUnits.esriMeters Implements IMap.MapUnits

        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return m_layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal Index As Integer) As ILayer Implements IMap.Layer
            Get
                Return m_layers(Index)
            End Get
        End Property

        Public Sub AddLayer(ByVal Layer As ILayer) Implements IMap.AddLayer
            m_layers.Add(Layer)
        End Sub

        ''' <summary>Also finds the layer inside group layers.</summary>
        Public Sub DeleteLayer(ByVal Layer As ILayer) Implements IMap.DeleteLayer
            GroupLayer.RemoveFrom(m_layers, Layer)
        End Sub

        Public ReadOnly Property ScreenDisplay As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return m_display
            End Get
        End Property

        Public Property Extent As IEnvelope Implements IActiveView.Extent
            Get
                Return DirectCast(m_extent, IClone).Clone()
            End Get
            Set(ByVal value As IEnvelope)
                m_extent = value.Envelope
            End Set
        End Property

        ''' <summary>Map width over the frame's width on the page, both in meters.</summary>
        Private ReadOnly Property FrameWidthMeters As Double
            Get
                If Frame Is Nothing OrElse Frame.Geometry Is Nothing Then Return 0
                Dim pageUnits As esriUnits = If(Frame.Layout Is Nothing, esriUnits.esriInches, Frame.Layout.Page.Units)
                Return Frame.Geometry.Envelope.Width * UnitConverter.Meters(pageUnits)
            End Get
        End Property

        Public Property MapScale As Double Implements IMap.MapScale
            Get
                If FrameWidthMeters = 0 Then Return 0
                Return m_extent.Width * UnitConverter.Meters(MapUnits) / FrameWidthMeters
            End Get
            Set(ByVal value As Double)
                If FrameWidthMeters = 0 OrElse m_extent.Width = 0 Then Exit Property
                Dim ratio As Double = value / MapScale
                m_extent.Expand(ratio, ratio, True)
            End Set
        End Property

        Public Function Clone() As IClone Implements IClone.Clone
            Dim pCopy As Map = DirectCast(MemberwiseClone(), Map)
            pCopy.m_layers = m_layers.Select(Function(l) DirectCast(DirectCast(l, IClone).Clone(), ILayer)).ToList()
            pCopy.m_extent = DirectCast(m_extent, IClone).Clone()
            Dim pTransformation As New MapTransformation(pCopy)
            pTransformation.Rotation = m_display.DisplayTransformation.Rotation
            pCopy.m_display = New ScreenDisplay(pTransformation)
            pCopy.Frame = Nothing
            Return pCopy
        End Function
    End Class

    Public Class Maps
        Implements IMaps

        Private ReadOnly m_maps As New List(Of IMap)

        Public ReadOnly Property Count As Integer Implements IMaps.Count
            Get
                Return m_maps.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal Index As Integer) As IMap Implements IMaps.Item
            Get
                Return m_maps(Index)
            End Get
        End Property

        Public Sub Add(ByVal Map As IMap) Implements IMaps.Add
            m_maps.Add(Map)
        End Sub
    End Class

    ' ---------------------------------------------------------------- layers

    Public MustInherit Class LayerBase
        Implements ILayer, ILayerExtensions, IClone

        Private m_extensions As New List(Of Object)

        Public Property Name As String = "" Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible

        Public Overridable ReadOnly Property Valid As Boolean Implements ILayer.Valid
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property ExtensionCount As Integer Implements ILayerExtensions.ExtensionCount
            Get
                Return m_extensions.Count
            End Get
        End Property

        Public ReadOnly Property Extension(ByVal Index As Integer) As Object Implements ILayerExtensions.Extension
            Get
                Return m_extensions(Index)
            End Get
        End Property

        Public Sub AddExtension(ByVal ext As Object) Implements ILayerExtensions.AddExtension
            m_extensions.Add(ext)
        End Sub

        Public Overridable Function Clone() As IClone Implements IClone.Clone
            Dim pCopy As LayerBase = DirectCast(MemberwiseClone(), LayerBase)
            pCopy.m_extensions = m_extensions.Select(Function(x) ObjectCopy.CopyValue(x)).ToList()
            Return pCopy
        End Function
    End Class

    Public Class FeatureLayer
        Inherits LayerBase
        Implements IFeatureLayer, IFeatureLayerDefinition, IDisplayTable

        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
        Public Property DefinitionExpression As String = "" Implements IFeatureLayerDefinition.DefinitionExpression
        Public Property DefinitionSelectionSet As ISelectionSet Implements IFeatureLayerDefinition.DefinitionSelectionSet

        Public Overrides ReadOnly Property Valid As Boolean
            Get
                Return FeatureClass IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property DisplayTable As ITable Implements IDisplayTable.DisplayTable
            Get
                Return FeatureClass
            End Get
        End Property
    End Class

    Public Class GroupLayer
        Inherits LayerBase
        Implements IGroupLayer, ICompositeLayer

        Private m_layers As New List(Of ILayer)

        Public ReadOnly Property Count As Integer Implements ICompositeLayer.Count
            Get
                Return m_layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal Index As Integer) As ILayer Implements ICompositeLayer.Layer
            Get
                Return m_layers(Index)
            End Get
        End Property

        Public Sub Add(ByVal Layer As ILayer) Implements IGroupLayer.Add
            m_layers.Add(Layer)
        End Sub

        ''' <summary>Removes the layer from the list, or from the group layers in it.</summary>
        Friend Shared Sub RemoveFrom(ByVal layers As List(Of ILayer), ByVal Layer As ILayer)
            If Not layers.Remove(Layer) Then
                For Each pGroup As GroupLayer In layers.OfType(Of GroupLayer)()
                    RemoveFrom(pGroup.m_layers, Layer)
                Next
            End If
        End Sub

        Public Overrides Function Clone() As IClone
            Dim pCopy As GroupLayer = MyBase.Clone()
            pCopy.m_layers = m_layers.Select(Function(l) DirectCast(DirectCast(l, IClone).Clone(), ILayer)).ToList()
            Return pCopy
        End Function
    End Class

End Namespace
