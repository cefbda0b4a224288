Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase

''' <summary>The manager as a caller uses it: store, check and draw a detail frame.</summary>
Public Class ManagerTests

    ''' <summary>
    ''' Rounds each corner to six decimals so that sums such as 0.5 + 0.1 compare equal to a written
    ''' 0.6. The order XMin, YMin, XMax, YMax matches Host.Box, so the expected arrays read like its
    ''' arguments.
    ''' </summary>
    Private Shared Function Corners(ByVal pEnv As IEnvelope) As Double()
        Return {Math.Round(pEnv.XMin, 6), Math.Round(pEnv.YMin, 6), Math.Round(pEnv.XMax, 6), Math.Round(pEnv.YMax, 6)}
    End Function

    ''' <summary>
    ''' Centre of a detail map's visible extent, rounded the same way. It is used where a fixed
    ''' scale sets the extent's size, so only its centre can be checked against the feature.
    ''' </summary>
    Private Shared Function Center(ByVal pFrame As IMapFrame) As Double()
        Dim pCenter As IPoint = DirectCast(DirectCast(pFrame.Map, IActiveView).Extent, IArea).Centroid
        Return {Math.Round(pCenter.X, 6), Math.Round(pCenter.Y, 6)}
    End Function

    Private Shared Function Extent(ByVal pFrame As IMapFrame) As Double()
        Return Corners(DirectCast(pFrame.Map, IActiveView).Extent)
    End Function

    <Fact>
    Public Sub PropertiesAreMadeAddedAndRemoved()
        ' A bare group element needs no host. The detail frame mark appears with
        ' AddDetailFrameProperties and goes with RemoveDetailFrameProperties.
        Dim pManager As New LorleDexManager
        Dim pGroup As IGroupElement = New GroupElement
        Assert.False(pManager.IsDetailFrameElement(pGroup))
        Dim pProps As IPropertySet = pManager.MakeDetailFrameProperties()
        Assert.Equal("<None>", pProps.GetProperty("DataFrameName"))
        pManager.AddDetailFrameProperties(pGroup, pProps)
        Assert.True(pManager.IsDetailFrameElement(pGroup))
        pManager.RemoveDetailFrameProperties(pGroup)
        Assert.False(pManager.IsDetailFrameElement(pGroup))
    End Sub

    <Fact>
    Public Sub DetailsCanBeDrawnOnlyWithFrameLayerAndRoomForOneDetail()
        Dim host As New Host
        Assert.True(host.Manager.CanDrawDetails(host.DetailFrame))
        ' A group layer's name does not count. Lower-case "names" is expected to find the Names
        ' layer nested inside that group, so the lookup ignores case and searches group layers.
        host.Stored.SetProperty("LayerName", "Labels")
        Assert.False(host.Manager.CanDrawDetails(host.DetailFrame))
        host.Stored.SetProperty("LayerName", "names")
        Assert.True(host.Manager.CanDrawDetails(host.DetailFrame))
        ' A detail 4.6 high cannot fit the envelope's 4.5 height, even before the 0.1 margins
        ' above and below.
        host.Stored.SetProperty("DetailHeight", 4.6)
        Assert.False(host.Manager.CanDrawDetails(host.DetailFrame))
        host.Stored.SetProperty("DetailHeight", 2.0)
        host.Stored.SetProperty("DataFrameName", "Other")
        Assert.False(host.Manager.CanDrawDetails(host.DetailFrame))
    End Sub

    <Fact>
    Public Sub RefreshDrawsOneZoomedDetailAndTitlePerFeatureInView()
        Dim host As New Host
        ' Cells are 2 + 0.1 + 0.1 = 2.2 wide and high, so the 7.5 by 4.5 envelope holds 3 across
        ' by 2 down. That is room for all four squares; D, at 950 to 1050, reaches past the
        ' extent's 1000 yet still counts.
        host.Draw("AddTitle", True, "TitleExpression", "[Name] $$DETAIL_NUMBER")
        ' The envelope stays first, and each detail map is followed by its own title element, with
        ' names spelt as they stand.
        Assert.Equal({"MLCFRAMEENVELOPE", "Main_Detail1", "DETIAL_TITLE", "Main_Detail2", "DETIAL_TITLE", "Main_Detail3", "DETIAL_TITLE", "Main_Detail4", "DETIAL_TITLE"}, host.DetailNames())
        Dim details As MapFrame() = host.Details()
        ' The first cell starts at the envelope's upper-left (0.5,5): left 0.5 + 0.1 = 0.6, top 5
        ' − 0.1 = 4.9, and 4.9 − 2 = 2.9. With no scale margin the 100-unit square fills the 2 by
        ' 2 detail exactly.
        Assert.Equal({0.6, 2.9, 2.6, 4.9}, Corners(details(0).Geometry.Envelope))
        Assert.Equal({100.0, 100, 200, 200}, Extent(details(0)))
        Assert.Equal({950.0, 300, 1050, 400}, Extent(details(3)))
        Assert.Equal({"A 1", "B 2", "C 3", "D 4"}, host.Titles().Select(Function(t) t.Text))
        Assert.Equal({"Creating detail maps...", ""}, ESRI.ArcGIS.Framework.AppRef.RunningStatusBar.History.Skip(ESRI.ArcGIS.Framework.AppRef.RunningStatusBar.History.Count - 2))
        ' A redraw replaces the details instead of adding to them.
        host.Draw()
        ' Old details are removed before drawing, and the data frame's own map gains no layers
        ' from the copies.
        Assert.Equal(4, host.Details().Length)
        Assert.Equal(3, host.Map.LayerCount)
    End Sub

    <Fact>
    Public Sub CellsFillFromTheChosenCornerAcrossOrDownFirst()
        Dim host As New Host
        Dim lowerLefts = Function() host.Details().Take(2).Select(Function(d) Corners(d.Geometry.Envelope).Take(2).ToArray()).ToArray()
        host.Draw()
        ' From the upper-left, across first: the second map sits at 0.5 + 2.2 + 0.1 = 2.8.
        Assert.Equal({New Double() {0.6, 2.9}, New Double() {2.8, 2.9}}, lowerLefts())
        host.Draw("DetailOrderAcrossFirst", False)
        ' Down first: the second row's cell spans 2.8 down to 0.6, so its map sits at 0.7.
        Assert.Equal({New Double() {0.6, 2.9}, New Double() {0.6, 0.7}}, lowerLefts())
        host.Draw("DetailOrderOption", 3)
        ' Option 3 anchors the grid at the lower-right. The rightmost cell starts at 8 − 2.2 =
        ' 5.8, so its map is at 5.9; the bottom map is at 0.5 + 0.1 = 0.6, and down-first climbs
        ' to 0.5 + 2.2 + 0.1 = 2.8. The spare 0.1 of the envelope ends up on the side away from
        ' the anchored corner.
        Assert.Equal({New Double() {5.9, 0.6}, New Double() {5.9, 2.8}}, lowerLefts())
        host.Draw("DetailOrderOption", 1, "DetailOrderAcrossFirst", True)
        ' Option 1 is the upper-right corner, and across first runs leftward: 5.8 − 2.2 + 0.1 =
        ' 3.7.
        Assert.Equal({New Double() {5.9, 2.9}, New Double() {3.7, 2.9}}, lowerLefts())
    End Sub

    <Fact>
    Public Sub MarginsWidenTheCellAndPlaceTheMapInIt()
        Dim host As New Host
        ' The cell grows to 0.3 + 2 + 0.1 = 2.4 by 0.1 + 2 + 0.2 = 2.3, while the map keeps its 2
        ' by 2 size. It moves in by the left margin to 0.5 + 0.3 = 0.8, and the next map starts at
        ' 0.5 + 2.4 + 0.3 = 3.2.
        host.Draw("DetailMarginLeft", 0.3, "DetailMarginBottom", 0.2)
        Assert.Equal({0.8, 2.9, 2.8, 4.9}, Corners(host.Details()(0).Geometry.Envelope))
        Assert.Equal({3.2, 2.9}, Corners(host.Details()(1).Geometry.Envelope).Take(2))
        ' Cells of 2.4 x 2.3 leave room for three across and one down.
        Assert.Equal(3, host.Details().Length)
    End Sub

    <Fact>
    Public Sub OnlyFeaturesThatTheSelectionOptionKeepsGetADetail()
        Dim host As New Host
        host.Draw("SelectionOption", 0)
        Assert.Equal(4, host.Details().Length)
        ' Option 1 drops one square. Of the four, only D crosses the map extent's edge (950 to
        ' 1050 against 1000).
        host.Draw("SelectionOption", 1)
        Assert.Equal(3, host.Details().Length)
        host.Draw("SelectionOption", 0)
        ' The layer's definition query applies too.
        host.Parcels.DefinitionExpression = "Name <> 'B'"
        host.Draw()
        Assert.Equal(3, host.Details().Length)
    End Sub

    <Fact>
    Public Sub MapSeriesOptionsSearchThePagePolygon()
        Dim host As New Host
        ' One page square from (0,0) to (450,450): A lies wholly inside it, B (400 to 500) crosses
        ' its edge, and C and D lie outside.
        Dim pPages As New FeatureLayer With {.Name = "Pages", .FeatureClass = New FeatureClass()}
        DirectCast(pPages.FeatureClass, FeatureClass).AddFeature(Host.Square(0, 0, 450))
        host.Map.AddLayer(pPages)
        Dim pSeries As IPropertySet = New PropertySet
        pSeries.SetProperty("IndexLayerName", "Pages")
        Dim pSelriNex As IPropertySet = New PropertySet
        pSelriNex.SetProperty("MapSeriesProperties", pSeries)
        Dim pCustom As IPropertySet = New PropertySet
        pCustom.SetProperty("SelriNexProperties", pSelriNex)
        ' The series settings sit on the data frame element, under the same SelriNexProperties key
        ' the detail frame uses.
        host.DataFrame.CustomProperty = pCustom

        ' Option 2 keeps A and B, the squares touching the page polygon; option 3 below keeps only
        ' A, the one wholly within it.
        host.Draw("SelectionOption", 2)
        Assert.Equal({100.0, 100, 200, 200}, Extent(host.Details()(0)))
        Assert.Equal(2, host.Details().Length)
        host.Draw("SelectionOption", 3)
        Assert.Single(host.Details())
        ' The copies are no series frames themselves.
        Assert.False(New FENDEVEXMapSeries.FENDEVEXMapSeriesManager().IsMapSeriesFrame(host.Details()(0)))
    End Sub

    <Fact>
    Public Sub ScaleOptionsFitRoundOrFixTheDetailScale()
        Dim host As New Host
        ' Percent is the default margin type. 10 percent of the 100-unit square is 10, split as 5
        ' on each side, so 100..200 becomes 95..205.
        host.Draw("ScaleMarginDistance", 10.0)
        Assert.Equal({95.0, 95, 205, 205}, Extent(host.Details()(0)))
        ' In map units, 50 is added on every side: 100 − 50 = 50 and 200 + 50 = 250.
        host.Draw("ScaleMarginType", "Map Units", "ScaleMarginDistance", 50.0)
        Assert.Equal({50.0, 50, 250, 250}, Extent(host.Details()(0)))
        ' 100 m on 2 inches is 1:1968.5, rounded up to 1:2000.
        host.Draw("ScaleMarginDistance", 0.0, "ScaleRounding", 1000.0)
        Assert.Equal(2000.0, Math.Round(host.Details()(0).Map.MapScale, 6))
        ' At 1:2000 the 2-inch detail covers 0.0508 m × 2000 = 101.6 m about the centre 150, so
        ' 150 ± 50.8 gives 99.2 to 200.8.
        Assert.Equal({99.2, 99.2, 200.8, 200.8}, Extent(host.Details()(0)).Select(Function(v) Math.Round(v, 1)))
        host.Draw("ScaleOption", 1, "ScaleFixedScale", 5000.0)
        Assert.Equal(5000.0, Math.Round(host.Details()(0).Map.MapScale, 6))
        Assert.Equal({150.0, 150.0}, Center(host.Details()(0)))
        ' A point has no size to fit: the detail is centred on it at a tenth of the scale.
        Dim pPoint As New PointClass With {.X = 300, .Y = 400}
        host.Parcels.FeatureClass = New FeatureClass("Name")
        DirectCast(host.Parcels.FeatureClass, FeatureClass).AddFeature(pPoint, "P")
        host.Draw("ScaleOption", 0, "ScaleFixedScale", 0.0)
        ' The expected 100 by 80 extent is a tenth of the data frame's 1000 by 800, placed around
        ' the point (300,400).
        Assert.Equal({250.0, 360, 350, 440}, Extent(host.Details()(0)))
        host.Draw("ScaleFixedScale", 1000.0)
        Assert.Equal(1000.0, Math.Round(host.Details()(0).Map.MapScale, 6))
    End Sub

    <Fact>
    Public Sub SavedLayerVisibilityAndTheNewLayerOptionDecideTheDetailLayers()
        Dim host As New Host
        ' Each layer, including the nested Names, gets the unique ID by which saved visibility is
        ' keyed.
        Host.Tag(host.Parcels, "{P}")
        Host.Tag(host.Roads, "{R}")
        Host.Tag(host.Labels, "{L}")
        Dim pNames As ILayerExtensions = host.Labels.Layer(0)
        Host.Tag(pNames, "{N}")
        Dim pSaved As IPropertySet = New PropertySet
        pSaved.SetProperty("{R}", True)
        pSaved.SetProperty("{N}", False)
        Dim layerNames = Function() Enumerable.Range(0, host.Details()(0).Map.LayerCount).Select(Function(i) host.Details()(0).Map.Layer(i).Name).ToArray()

        ' LayersOption 1 applies the saved settings: hidden Roads shows, Parcels (no setting)
        ' stays under the default new-layer option, and Labels is copied without its Names layer.
        host.Draw("LayersOption", 1, "SelectedLayers", pSaved)
        Assert.Equal({"Parcels", "Roads", "Labels"}, layerNames())
        Assert.Equal(0, DirectCast(host.Details()(0).Map.Layer(2), ICompositeLayer).Count)
        ' Layers without a saved setting are turned off, and so left out, under the option to turn them off.
        host.Draw("NewLayerOption", 1S)
        Assert.Equal({"Roads"}, layerNames())
        ' Under the option to turn them on, hidden Roads shows once it has no saved setting.
        Dim pNamesOnly As IPropertySet = New PropertySet
        pNamesOnly.SetProperty("{N}", False)
        ' With only Names keeping a setting, Parcels, Roads and Labels all count as new and are
        ' turned on.
        host.Draw("NewLayerOption", 2S, "SelectedLayers", pNamesOnly)
        Assert.Equal({"Parcels", "Roads", "Labels"}, layerNames())
        ' The data frame itself keeps its layers as they were.
        Assert.False(host.Roads.Visible)
        Assert.Equal(1, host.Labels.Count)
    End Sub

    <Fact>
    Public Sub TitlesSitOnTheChosenSideOfTheirCellAtTheOffset()
        Dim host As New Host
        Dim anchors As New List(Of Double())
        For lPosition As Integer = 0 To 3
            host.Draw("AddTitle", True, "TitlePositionOption", lPosition, "TitleOffset", 0.5)
            anchors.Add(Corners(host.Titles()(0).Geometry.Envelope).Take(2).ToArray())
        Next
        ' The first cell is (0.5,2.8)-(2.7,5) with margins of 0.1.
        Assert.Equal({New Double() {1.6, 5.4}, New Double() {1.6, 2.4}, New Double() {0.1, 3.9}, New Double() {3.1, 3.9}}, anchors)
        ' A rotation of 200 is expected back as 20, that is, 180 less.
        host.Draw("TitlePositionOption", 0, "TitleRotation", 200.0)
        Assert.Equal(20.0, Math.Round(host.Titles()(0).Angle, 6))
    End Sub

    <Fact>
    Public Sub DraftModeClearsTheDetailsAndResetForgetsTheFrame()
        Dim host As New Host
        host.Draw("AddTitle", True)
        DirectCast(host.DetailFrame, IBoundsProperties).FixedAspectRatio = True
        host.Manager.DraftMode()
        Assert.Equal({"MLCFRAMEENVELOPE"}, host.DetailNames())
        Assert.False(host.DetailFrame.FixedAspectRatio)

        host.Manager.Reset()
        ' Registered before the call, because the error box is modal and blocks RefreshDetailFrame
        ' until the timer closes it.
        Dim shown = Host.AnswerNextDialog(Sub(dlg) dlg.Close())
        host.Manager.RefreshDetailFrame()
        Assert.Contains("Error", shown())
        Assert.Equal({"MLCFRAMEENVELOPE"}, host.DetailNames())
        Assert.Throws(Of Exception)(Sub() host.Manager.DraftMode())
    End Sub

    <Fact>
    Public Sub GeometryHelpersConvertBetweenPageAndMap()
        Dim host As New Host
        Dim pManager As New LorleDexManager
        Dim pPolygon As IPolygon = pManager.Env2Polygon(Host.Box(1, 5, 7, 10))
        Assert.Equal({1.0, 5, 7, 10}, Corners(pPolygon.Envelope))
        Assert.Equal(Math.PI / 2, pManager.Deg2Rad(90), 12)
        ' The factor is 0.0254, so one page inch gives 0.0254 map metres.
        Assert.Equal(0.0254, pManager.PageUnitsToMapUnits(host.Document.PageLayout, host.Map), 12)
        ' The frame's page box, turned into map units about the map's centre at its scale.
        Dim pMapBox As IPolygon = pManager.TransformRotatedPageUnitsToMapUnits(pPolygon, host.Document.PageLayout, host.DataFrame)
        ' The 6 by 5 inch frame shows the 1000 by 800 extent. The width sets the scale at 1000/6
        ' per inch, so the 5-inch height covers 833.33 about y 400: 400 ± 416.67 gives −16.67 to
        ' 816.67.
        Assert.Equal({0.0, -16.666667, 1000, 816.666667}, Corners(pMapBox.Envelope))
    End Sub

End Class
