Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports FENDEVEXExceptionHandler
Imports FENDEVEXExpressions
Imports FENDEVEXKey
Imports FENDEVEXLocator
Imports FENDEVEXMapSeries
Imports FENDEVEXThemes

''' <summary>
''' The three Id constants are the COM class, interface and events GUIDs given to ComClass.
''' Changing any of them gives the class a new COM identity, so clients registered against the
''' old values no longer find it.
''' </summary>
<ComClass(LorleDexManager.ClassId, LorleDexManager.InterfaceId, LorleDexManager.EventsId), _
 ProgId("LorleDex.LorleDexManager")> _
Public Class LorleDexManager

    ' ** Class Constants **

    Public Const ClassId As String = "9340B0D4-5DBC-49D6-8683-5A2BFCB0F97C"
    Public Const InterfaceId As String = "E3D0EA12-0D16-47C3-94BF-7A3F3DFBF8BB"
    Public Const EventsId As String = "9A91121A-E91C-42DF-AA99-DB7E6C4CBAB2"

    ' ** Class Property and Method Variables **

    Private m_bDetailFrameSet As Boolean 'Flag
    Private m_pDetailFrame As IGroupElement 'GroupElement from (Control)
    Private m_pDetailFrameProperties As IPropertySet 'DetailFrame Properties Set
    Private m_pMapSeriesManager As FENDEVEXMapSeriesManager 'Instance of MapSeries Extension
    Private m_pExpressionEvaluator As FENDEVEXExpressionEvaluator 'Instance of Expression Evaluator
    Private m_pMapSeriesFrames As Collection 'Collection of MapSeries Frames
    Private m_pDataFrames As Collection 'Collection of Valid Data Frames
    Private m_pDetailLayers As Collection 'Collection of Valid Detail Layers

    'Detail Property variables
    Private m_pMapSeriesFrame As IMapFrame
    Private m_pDataFrame As IMapFrame
    Private m_pDetailLayer As ILayer
    Private m_sDataFrameName As String 'Stores Data Frame Name
    Private m_sLayerName As String 'Stores Source Layer Name
    Private m_lSelectionOption As Integer 'Stores Detail Selection Option
    Private m_dDetailHeight As Double 'Stores Detail Height
    Private m_dDetailWidth As Double 'Stores Detail Width
    Private m_dDetailMarginTop As Double 'Stores Detail Margin Top
    Private m_dDetailMarginBottom As Double 'Stores Detail Margin Bottom
    Private m_dDetailMarginLeft As Double 'Stores Detail Margin Left
    Private m_dDetailMarginRight As Double 'Stores Detail Margin Right
    Private m_lScaleOption As Integer 'Stores Detail Scale Option
    Private m_sScaleMarginType As String 'Stores Scale Margin Type
    Private m_dScaleMarginDistance As Double 'Stores Scale Margin Distance
    Private m_dScaleFixedScale As Double 'Stores Scale Fixed Scale
    Private m_dScaleRounding As Double 'Stores Scale Margin Rounding
    Private m_dScaleMinimum As Double 'Stores Scale Minimum Value
    Private m_dScaleMaximum As Double 'Stores Scale Maximum Value
    Private m_lLayersOption As Integer 'Stores Detail Layers Option
    Private m_pSelectedLayers As IPropertySet 'Stores Selected Layers Visibility
    Private m_bTurnOnLayers As Boolean 'Stores Detail Layers Turn On boolean
    Private m_iNewLayerOption As Short 'Stores New Layers Option
    Private m_bAddTitle As Boolean 'Stores Add Title boolean
    Private m_sTitleExpression As String 'Stores Title Expression
    Private m_pTitleFontSymbol As ISimpleTextSymbol 'Stores TitleFontSymbol
    Private m_lTitlePositionOption As Object 'Stores Title Position Option
    Private m_dTitleOffset As Double 'Stores Title Offset Option
    Private m_dTitleRotation As Double 'Stores Title Rotation Option
    Private m_lDetailOrderOption As Double 'Stores Detail Order Option
    Private m_bDetailOrderAcrossFirst As Boolean 'Stores Detail Across First Option
    Private m_bAllowFrameExpansion As Boolean 'Stores Detail Frame Expansion Option
    Private m_pTmpTitleFontSymbol As ISimpleTextSymbol 'Temp variable to store title font symbol
    Private m_bCanDrawDetailFrame As Boolean 'Flag for Detail Properties Validity
    Private m_bValidDataFrame As Boolean 'Flag for DataFrame Reference Validity
    Private m_bValidLayer As Boolean 'Flag for Detail Feature Layer Reference Validity
    Private m_bValidSizing As Boolean 'Flag for Detail Frame sizing Validity
    Private m_bValidMapSeriesFrame As Boolean 'Flag for Map Series extension validity
    Private m_pPageIndexShape As IGeometry 'Stores PageIndex Shape
    Private m_pNullBackgroundSymbol As ISymbol 'Stores Null Background Symbol
    Private m_pDetailFrameEnvelope As IEnvelope 'Stores Detail Frame Envelope
    Private m_dFrameWidth As Double 'Persists detail frame width value
    Private m_dFrameHeight As Double 'Persists detail frame height value
    Private m_lPageCount As Integer 'Persists page count value
    Private m_pPageUnits As esriUnits 'Persists page units

    ' ****************************************************************************

    ' ** COM Registration Function(s) **

    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As System.Type)

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As System.Type)

    End Sub

    ''' <summary>
    ''' The null background symbol has a null fill color and a null outline color, so it draws
    ''' neither fill nor border.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_bDetailFrameSet = False 'Initialize member variables
        m_pExpressionEvaluator = New FENDEVEXExpressionEvaluator 'Instantiate expression evaluator
        m_pMapSeriesManager = New FENDEVEXMapSeriesManager 'Instantiate new MapSeries

        'Set member null background symbol 'Pulled from Station
        Dim pRgbColor As IColor
        pRgbColor = New RgbColor
        'make black
        pRgbColor.RGB = Convert.ToUInt32(RGB(0, 0, 0))
        pRgbColor.NullColor = True

        Dim pFillSymbol As IFillSymbol
        pFillSymbol = New SimpleFillSymbol
        pFillSymbol.Color = pRgbColor

        Dim pLineSymbol As ILineSymbol
        pLineSymbol = New SimpleLineSymbol

        Dim pRgbColor2 As IColor
        pRgbColor2 = New RgbColor
        pRgbColor2.NullColor = True
        pRgbColor2.RGB = Convert.ToUInt32(RGB(0, 0, 0))
        pLineSymbol.Color = pRgbColor2

        pFillSymbol.Outline = pLineSymbol
        m_pNullBackgroundSymbol = pFillSymbol

    End Sub

    ' ** Class Properties and Methods **

    Public Sub Reset()

        'reinitialize members
        m_bDetailFrameSet = False
        ' After Reset, RefreshDetailFrame and DraftMode raise until SetDetailFrame runs again.
        ' The detail frame reference and the loaded settings are kept.
        m_pDataFrames = Nothing
        m_pDataFrame = Nothing
        m_pDetailLayer = Nothing
        m_pMapSeriesFrames = Nothing

    End Sub

    ' ******* Property SetDetailFrame Implementation *******

    Public Sub SetDetailFrame(ByRef DetailFrame As ESRI.ArcGIS.Carto.IGroupElement)
        ' Failures are shown in a dialog and not rethrown. m_bDetailFrameSet is set True only
        ' after every property has been read.
        Try

            'Get current application
            Dim pAppRef As Object
            ' The AppRef ProgID returns the running ArcMap application, so this works only
            ' inside the ArcMap process.
            pAppRef = CreateObject("esriFramework.AppRef")
            Dim pApplication As IApplication
            pApplication = pAppRef

            Dim pElement As IElement
            Dim pCustomPropertySet As IPropertySet
            Dim pElementProperties As IElementProperties
            Dim pSelriNexProperties As IPropertySet
            Dim pSelectedLayers As IPropertySet

            'Get ArcMap Document
            Dim pMxDoc As IMxDocument
            pMxDoc = pApplication.Document
            Dim pObjectCopy As IObjectCopy
            Dim pPageLayout As IPageLayout
            Dim pPage As IPage
            pPageLayout = pMxDoc.PageLayout
            pPage = pMxDoc.PageLayout.Page
            ' Page units are kept for GetTextSize, which converts point sizes into them.
            m_pPageUnits = pPage.Units
            'Set Display
            Dim pDisplay As IDisplay
            pDisplay = pMxDoc.ActiveView.ScreenDisplay

            'Verify that Detail Frame has properties
            If Not HasDetailFrameProperties(DetailFrame) Then
                Err.Raise(vbObjectError + 513, _
                    "LorleDexManager.SetDetailFrame", _
                    "Detail frame no longer has detail properties.")
            End If

            'Key Detail PropertySet off of given group element
            m_pDetailFrame = DetailFrame 'Set Global Variable

            'Capture DetailFrame's
            pElement = DetailFrame
            pElementProperties = pElement
            pCustomPropertySet = pElementProperties.CustomProperty
            ' Properties sit two levels deep, SelriNexProperties and then
            ' DetailFrameProperties. CheckDetailSizing and CheckElementProperties read the
            ' same path, so a renamed key must change in all three.
            pSelriNexProperties = pCustomPropertySet.GetProperty("SelriNexProperties")
            m_pDetailFrameProperties = pSelriNexProperties.GetProperty("DetailFrameProperties")

            'Organize property variables
            m_sDataFrameName = m_pDetailFrameProperties.GetProperty("DataFrameName")
            m_sLayerName = m_pDetailFrameProperties.GetProperty("LayerName")
            m_lSelectionOption = m_pDetailFrameProperties.GetProperty("SelectionOption")
            m_dDetailHeight = m_pDetailFrameProperties.GetProperty("DetailHeight")
            m_dDetailWidth = m_pDetailFrameProperties.GetProperty("DetailWidth")
            m_dDetailMarginTop = m_pDetailFrameProperties.GetProperty("DetailMarginTop")
            m_dDetailMarginBottom = m_pDetailFrameProperties.GetProperty("DetailMarginBottom")
            m_dDetailMarginLeft = m_pDetailFrameProperties.GetProperty("DetailMarginLeft")
            m_dDetailMarginRight = m_pDetailFrameProperties.GetProperty("DetailMarginRight")
            m_lScaleOption = m_pDetailFrameProperties.GetProperty("ScaleOption")
            m_sScaleMarginType = m_pDetailFrameProperties.GetProperty("ScaleMarginType")
            m_dScaleMarginDistance = m_pDetailFrameProperties.GetProperty("ScaleMarginDistance")
            m_dScaleFixedScale = m_pDetailFrameProperties.GetProperty("ScaleFixedScale")
            m_dScaleRounding = m_pDetailFrameProperties.GetProperty("ScaleRounding")
            m_dScaleMinimum = m_pDetailFrameProperties.GetProperty("ScaleMinimum")
            m_dScaleMaximum = m_pDetailFrameProperties.GetProperty("ScaleMaximum")
            m_lLayersOption = m_pDetailFrameProperties.GetProperty("LayersOption")
            pSelectedLayers = m_pDetailFrameProperties.GetProperty("SelectedLayers") 'PropertySet in case of dynamic layers option changes
            pObjectCopy = New ObjectCopy 'Copy Function
            ' ObjectCopy makes an independent copy, so visibility edits and the element's
            ' stored set never affect each other.
            m_pSelectedLayers = pObjectCopy.Copy(pSelectedLayers) 'Create new propertySet
            m_bTurnOnLayers = m_pDetailFrameProperties.GetProperty("TurnOnLayers")
            m_iNewLayerOption = m_pDetailFrameProperties.GetProperty("NewLayerOption")
            m_bAddTitle = m_pDetailFrameProperties.GetProperty("AddTitle")
            m_sTitleExpression = m_pDetailFrameProperties.GetProperty("TitleExpression")
            m_pTitleFontSymbol = m_pDetailFrameProperties.GetProperty("TitleFontSymbol")
            m_lTitlePositionOption = m_pDetailFrameProperties.GetProperty("TitlePositionOption")
            m_dTitleOffset = m_pDetailFrameProperties.GetProperty("TitleOffset")
            m_dTitleRotation = m_pDetailFrameProperties.GetProperty("TitleRotation")
            m_lDetailOrderOption = m_pDetailFrameProperties.GetProperty("DetailOrderOption")
            m_bDetailOrderAcrossFirst = m_pDetailFrameProperties.GetProperty("DetailOrderAcrossFirst")
            m_bAllowFrameExpansion = m_pDetailFrameProperties.GetProperty("AllowFrameExpansion")
            ' This stored value is replaced at the end of the method by a live check of the
            ' current document.
            m_bCanDrawDetailFrame = m_pDetailFrameProperties.GetProperty("CanDrawDetailFrame")
            Dim iVersion As Integer 'Version of the Detail Frame properties.
            iVersion = m_pDetailFrameProperties.GetProperty("Version")
            Select Case iVersion
                Case 1
                    'Do nothing yet
                Case Is >= 2
            End Select

            'Initialize Variables
            m_bValidDataFrame = False 'Flags
            m_bValidLayer = False
            m_bValidSizing = False
            m_pDataFrames = New Collection
            m_pDetailLayers = New Collection
            m_bDetailFrameSet = True
            ' Passing True makes the check store the data frame, layer, map series validity,
            ' frame size and envelope. DrawPage depends on all of them.
            m_bCanDrawDetailFrame = CheckElementProperties(DetailFrame, True) 'Verify if detail frame can be drawn

        Catch ex As Exception
            HandledExceptionManager.ShowDialog("An error has occured while attempting to initialize Detail Frame properties." & vbNewLine, "", "", ex, _
                System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, _
                HandledExceptionManager.UserErrorDefaultButton.Default)
        End Try

    End Sub

    ' ******* IsDetailFrameElement Implementation *******

    Public Function IsDetailFrameElement(ByRef GroupElement As ESRI.ArcGIS.Carto.IGroupElement) As Boolean

        'Check whether given GroupElement has Detail Frame properties
        IsDetailFrameElement = False 'Initialize Flag
        If HasDetailFrameProperties(GroupElement) Then IsDetailFrameElement = True

    End Function

    ' ******* Property CanDrawDetail Implementation *******

    Public Function CanDrawDetails(ByRef DetailFrameElement As ESRI.ArcGIS.Carto.IGroupElement) As Boolean

        ' Passing False leaves the manager's stored state untouched, so any element can be
        ' tested.
        CanDrawDetails = CheckElementProperties(DetailFrameElement, False) 'Do element properties check only

    End Function

    ' ******* Property RefreshDetailFrame Implementation *******

    Public Sub RefreshDetailFrame(Optional ByRef MapSeriesPageNumber As Integer = 0)
        ' Err.Raise inside this Try is caught by the Catch below. Callers only ever see the
        ' dialog, never an exception.
        Try

            Dim lPage As Integer
            lPage = MapSeriesPageNumber
            'Verify that detail frame has been set (i.e should have been set by SetDetailFrame)
            If Not m_bDetailFrameSet Then
                Err.Raise(vbObjectError + 513, _
                    "LorleDexManager.RefreshDetailFrame", _
                    "Detail Frame has not been set.")
            End If

            'Check to make sure properties are valid
            If Not m_bCanDrawDetailFrame Then
                Err.Raise(vbObjectError + 513, _
                    "LorleDexManager.RefreshDetailFrame", _
                    "Detail Frame properties have not been set.")
            End If

            'Draw Detail Page
            DrawPage(lPage)

        Catch ex As Exception
            HandledExceptionManager.ShowDialog("An error has occured while attempting to upate Detail Frame." & vbNewLine, "", "", ex, _
                System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, _
                HandledExceptionManager.UserErrorDefaultButton.Default)
        End Try

    End Sub

    ' ******* Function DraftMode Implementation *******

    Public Sub DraftMode()

        'Verify that detail frame has been set (it should have been set by SetDetailFrame)
        If Not m_bDetailFrameSet Then
            ' This raise is not caught here and reaches the caller.
            Err.Raise(vbObjectError + 513, _
                "LorleDexManager.DraftMode", _
                "Detail Frame has not been set.")
        End If

        'Delete detail map and map title elements and revert FixedAspectRatio back to false
        Dim i As Object
        Dim pBounds As IBoundsProperties
        Dim pTmpCollection As New Collection
        Dim pElement As IElement
        Dim pElementProps As IElementProperties
        Dim sName As String
        ' Matches are collected first and deleted afterwards, because deleting by index while
        ' looping would shift the indexes.
        For i = 0 To m_pDetailFrame.ElementCount - 1
            'Capture detail map frames, detail map titles
            pElement = m_pDetailFrame.Element(i)
            pElementProps = pElement
            sName = pElementProps.Name
            ' Only the detail maps and titles that DrawPage names "<data frame>_Detail<n>" and
            ' "DETIAL_TITLE" are removed. All others stay in the group.
            If sName Like "*_Detail#*" Or sName = "DETIAL_TITLE" Then pTmpCollection.Add(pElement)
        Next i

        'Delete all elements in temp collection
        For i = 1 To pTmpCollection.Count
            m_pDetailFrame.DeleteElement(pTmpCollection(i))
        Next i

        'Reset Variables
        pTmpCollection = Nothing

        'Revert Fixed Aspect Ratio back to False
        pBounds = m_pDetailFrame
        pBounds.FixedAspectRatio = False

    End Sub

    ' ******* Function MakeDetailFrameProperties Implementation *******

    Public Function MakeDetailFrameProperties() As IPropertySet

        'Call public function in module
        MakeDetailFrameProperties = NewDetailFrameProperties()

    End Function

    ' ******* Function AddDetailFrameProperties Implementation *******

    Public Sub AddDetailFrameProperties(ByRef GroupElement As ESRI.ArcGIS.Carto.IGroupElement, ByRef DetailFrameProperties As IPropertySet)

        ' A False result raises to the caller.
        If Not SetDetailFrameProperties(GroupElement, DetailFrameProperties) Then
            Err.Raise(vbObjectError + 513, _
                "LorleDexManager.AddDetailFrameProperties", _
                "Error attempting to set Detail Frame properties.")
        End If

    End Sub

    ' ******* Function RemoveDetailFrameProperties Implementation *******

    Public Sub RemoveDetailFrameProperties(ByRef GroupElement As ESRI.ArcGIS.Carto.IGroupElement)

        DeleteDetailFrameProperties(GroupElement)

    End Sub

    ' ******* Private Method DrawPage Implementation *******

    Private Sub DrawPage(ByRef PageNumber As Integer)
        ' Errors jump to ErrorHandler, which shows a dialog and returns normally, so callers
        ' are never told a draw failed.
        On Error GoTo ErrorHandler

        'Define Element Variables
        UpdateStatusBar("Creating detail maps...", False, False, True)

        'Get current application
        Dim pAppRef As Object
        pAppRef = CreateObject("esriFramework.AppRef")
        Dim pApplication As IApplication
        pApplication = pAppRef

        'Get ArcMap Document
        Dim pMxDoc As IMxDocument
        pMxDoc = pApplication.Document

        'Capture current map display
        Dim pActiveView As IActiveView
        pActiveView = pMxDoc.ActiveView
        Dim pDisplay As IDisplay
        pDisplay = pActiveView.ScreenDisplay

        'Capture Data Frame Map Properties
        Dim pMap As IMap
        pMap = m_pDataFrame.Map

        Dim pDFView As IActiveView
        Dim pDFDisplay As IDisplay
        pDFView = pMap
        pDFDisplay = pDFView.ScreenDisplay

        'Setup MapSeries AND Create pPageIndexShape
        Dim pMapSeries As New FENDEVEXMapSeriesManager
        Dim pMapSeriesFeature As IFeature
        Dim pKeyManager As New FENDEVEXSeriesKeyManager
        Dim pLocatorManager As New FENDEVEXSeriesLocatorManager
        Dim pThematicManager As New FENDEVEXThematicSeriesManager
        ' Options 2 and 3 take their search shape from the map series page feature, but only
        ' when the data frame checked as a drawable map series. Options 0 and 1 use the data
        ' frame's own footprint on the page, converted to map units.
        If m_lSelectionOption > 1 And m_bValidMapSeriesFrame = True Then
            pMapSeries = New FENDEVEXMapSeriesManager
            pMapSeries.Reset()
            pMapSeries.SetMapFrame(m_pDataFrame)
            ' A page number of 0 or less means the map series default page.
            If PageNumber > 0 Then
                pMapSeriesFeature = pMapSeries.GetPageFeature(PageNumber)
            Else
                pMapSeriesFeature = pMapSeries.GetPageFeature(pMapSeries.DefaultPage)
            End If
            Dim pPolySR As ISpatialReference, pPolyFeature As IGeometry
            Dim pMapSR As ISpatialReference
            ' ShapeCopy is used so that assigning and projecting a spatial reference never
            ' changes the stored feature geometry.
            pPolyFeature = pMapSeriesFeature.ShapeCopy
            pPolySR = pPolyFeature.SpatialReference
            pMapSR = m_pDataFrame.Map.SpatialReference
            m_pPageIndexShape = pPolyFeature
            ' The source spatial reference is set before Project, because projection needs a
            ' known source.
            m_pPageIndexShape.SpatialReference = pPolySR
            m_pPageIndexShape.Project(pMapSR)
        Else
            Dim pDFElement As IElement, pObjCopy As IClone
            pDFElement = m_pDataFrame 'Cast m_pDataFrame to IElement
            ' The frame's geometry is in page units. Cloning it keeps the in-place conversion
            ' below from moving the data frame itself.
            pObjCopy = pDFElement.Geometry.Envelope 'Get Box Extent in Page units
            Dim pBox As IEnvelope
            pBox = pObjCopy.Clone 'Create new copy of envelope
            Dim pPolygon As IGeometry

            ' An envelope cannot hold a rotated rectangle. A rotated data frame therefore goes
            ' through the polygon transform, which also turns it upright in map units.
            If pDFDisplay.DisplayTransformation.Rotation <> 0 Then
                pPolygon = Env2Polygon(pBox) 'Env.2 Polygon Conversion
                m_pPageIndexShape = TransformRotatedPageUnitsToMapUnits(pPolygon, pMxDoc.PageLayout, m_pDataFrame)
                m_pPageIndexShape.SpatialReference = m_pDataFrame.Map.SpatialReference
            Else
                'Transform incoming Envelope to Mapunits
                TransformRectFromPageToMapUnits(pBox, pMxDoc)
                pPolygon = Env2Polygon(pBox) 'Env.2 Polygon Conversion
                m_pPageIndexShape = pPolygon
            End If
        End If

        'REMOVE ALL DETAIL FRAME ELEMENTS EXCEPT THE FRAME ENVELOPE
        Dim pTmpCol As Collection
        Dim iterElement As Object
        Dim pElement As IElement
        Dim pElementProperties As IElementProperties
        Dim sTmpName As String
        pTmpCol = New Collection

        'Put all elements except the frame envelope into collection
        For iterElement = 0 To m_pDetailFrame.ElementCount - 1
            pElement = m_pDetailFrame.Element(iterElement)
            pElementProperties = pElement
            sTmpName = pElementProperties.Name
            ' MLCFRAMEENVELOPE is kept because the sizing check and the grid origin both come
            ' from it. Every other element in the group is removed on each redraw.
            If sTmpName <> "MLCFRAMEENVELOPE" Then pTmpCol.Add(pElement)
        Next iterElement

        'Move and delete all elements in temp collection
        For iterElement = 1 To pTmpCol.Count
            Dim pGraphicContainer As IGraphicsContainer
            pGraphicContainer = pMxDoc.PageLayout
            ' Each element is first moved out of the group into the layout, so the layout's
            ' graphics container can delete it.
            pGraphicContainer.MoveElementFromGroup(m_pDetailFrame, pTmpCol(iterElement), 0)
            pGraphicContainer.DeleteElement(pTmpCol(iterElement))
        Next iterElement

        'Reset Variables
        pTmpCol = Nothing
        pElementProperties = Nothing

        'Copy Title Font Symbol
        Dim pCloneSymbol2 As IClone
        pCloneSymbol2 = m_pTitleFontSymbol
        ' The symbol is cloned so these alignment changes never reach the symbol held in the
        ' detail frame's stored properties.
        m_pTmpTitleFontSymbol = pCloneSymbol2.Clone

        With m_pTmpTitleFontSymbol
            ' Positions are 0 top, 1 bottom, 2 middle left and 3 middle right. Each one picks
            ' the vertical alignment that lets the text grow away from its anchor on the cell
            ' edge. Rotation decides whether that alignment is flipped.
            Select Case m_lTitlePositionOption
                Case 0
                    .HorizontalAlignment = esriTextHorizontalAlignment.esriTHACenter
                    .VerticalAlignment = esriTextVerticalAlignment.esriTVABottom
                    If m_dTitleRotation >= 180 Then
                        .VerticalAlignment = esriTextVerticalAlignment.esriTVATop
                    Else
                        .VerticalAlignment = esriTextVerticalAlignment.esriTVABottom
                    End If
                Case 1
                    .HorizontalAlignment = esriTextHorizontalAlignment.esriTHACenter
                    .VerticalAlignment = esriTextVerticalAlignment.esriTVATop
                    If m_dTitleRotation >= 180 Then
                        .VerticalAlignment = esriTextVerticalAlignment.esriTVABottom
                    Else
                        .VerticalAlignment = esriTextVerticalAlignment.esriTVATop
                    End If
                Case 2
                    .HorizontalAlignment = esriTextHorizontalAlignment.esriTHACenter
                    .VerticalAlignment = esriTextVerticalAlignment.esriTVABottom
                    If m_dTitleRotation >= 180 Then
                        .VerticalAlignment = esriTextVerticalAlignment.esriTVATop
                    Else
                        .VerticalAlignment = esriTextVerticalAlignment.esriTVABottom
                    End If
                Case 3
                    .HorizontalAlignment = esriTextHorizontalAlignment.esriTHACenter
                    .VerticalAlignment = esriTextVerticalAlignment.esriTVABottom
                    If m_dTitleRotation <= 180 Then
                        .VerticalAlignment = esriTextVerticalAlignment.esriTVATop
                    Else
                        .VerticalAlignment = esriTextVerticalAlignment.esriTVABottom
                    End If
            End Select
        End With

        'Perform Spatial query
        Dim pGeometry As IGeometry
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeature As IFeature
        Dim pFeatureGeometry As IGeometry
        pGeometry = m_pPageIndexShape
        Dim sWhereClause As String
        Dim pFeatureLayer As IFeatureLayer
        Dim pFeatureLayerDefinition As IFeatureLayerDefinition
        pFeatureLayer = m_pDetailLayer
        pFeatureLayerDefinition = pFeatureLayer
        sWhereClause = ""
        sWhereClause = pFeatureLayerDefinition.DefinitionExpression
        ' The layer's definition expression is passed as the where clause, so details respect
        ' the layer's definition query.
        pFeatureCursor = SpatialQuery(pFeatureLayer, pGeometry, esriSpatialRelEnum.esriSpatialRelIntersects, sWhereClause)

        Dim pValueCollection As Collection
        Dim pAttributeCollection As Collection
        Dim sExpressionValue As String
        pValueCollection = New Collection
        pAttributeCollection = New Collection

        ' With no cursor, both collections stay empty, lMaxMaps becomes 0, and no maps are
        ' drawn.
        If pFeatureCursor Is Nothing Then
        Else
            Dim lFeatureCount As Long
            lFeatureCount = 0
            pFeature = pFeatureCursor.NextFeature
            While Not pFeature Is Nothing
                pFeatureGeometry = pFeature.ShapeCopy
                ' Empty shapes are skipped and use up no detail number.
                If pFeatureGeometry.IsEmpty = False Then
                    Dim pSR As ISpatialReference, pDFSR As ISpatialReference
                    pSR = pFeatureGeometry.SpatialReference
                    pDFSR = m_pDataFrame.Map.SpatialReference
                    ' Each feature is projected into the data frame's spatial reference so the
                    ' tests below compare it in the same coordinates as the page shape.
                    pFeatureGeometry.Project(pDFSR)
                    Dim bIsVisible As Boolean, bPassQuery As Boolean, CanIntersect As Boolean, bOverlaps As Boolean
                    Dim pRelOp As IRelationalOperator
                    Dim sKey As String
                    bPassQuery = True
                    pRelOp = m_pPageIndexShape
                    If m_lSelectionOption = 0 Or m_lSelectionOption = 2 Then 'Intersects
                        ' All three flags start as True. Under On Error Resume Next, a
                        ' relational test that raises leaves its flag True, so a feature whose
                        ' test fails with an error is still kept. The handler is restored
                        ' right after the three tests.
                        bIsVisible = True
                        CanIntersect = True
                        bOverlaps = True
                        On Error Resume Next
                        bIsVisible = pRelOp.Contains(pFeatureGeometry)
                        CanIntersect = pRelOp.Crosses(pFeatureGeometry)
                        bOverlaps = pRelOp.Overlaps(pFeatureGeometry)
                        On Error GoTo ErrorHandler
                        ' Selection options 0 and 2 keep a feature that lies inside the page
                        ' shape, crosses it or overlaps it. Options 1 and 3 keep only features
                        ' the shape fully contains. Any other option value leaves bPassQuery
                        ' True, so every feature passes.
                        If bIsVisible Or CanIntersect Or bOverlaps Then GoTo DoNothing
                        bPassQuery = False
                    ElseIf m_lSelectionOption = 1 Or m_lSelectionOption = 3 Then 'Contains
                        bIsVisible = pRelOp.Contains(pFeatureGeometry)
                        If bIsVisible Then GoTo DoNothing
                        bPassQuery = False
                    End If
DoNothing:
                    If bPassQuery = True Then
                        lFeatureCount = lFeatureCount + 1
                        ' Keys run "Detail1", "Detail2" and so on with no gaps, because only
                        ' features that pass increase the count. Detail n is later paired with
                        ' "Location" n and with its title under the same key.
                        sKey = "Detail" & lFeatureCount
                        pValueCollection.Add(pFeatureGeometry, sKey) 'Add part to part collection
                        If m_bAddTitle Then
                            Dim clItem As Collection
                            Dim pTable As ITable, pFeatureClass As IFeatureClass
                            Dim pDisplayTable As IDisplayTable
                            Dim pRow As IRow
                            clItem = New Collection
                            ' DETAIL_NUMBER lets a title expression refer to the detail's
                            ' sequence number.
                            clItem.Add(lFeatureCount, "DETAIL_NUMBER")
                            pFeatureClass = pFeatureLayer.FeatureClass
                            pDisplayTable = pFeatureLayer
                            ' For a joined layer, the row is read from the display table by
                            ' OID so joined fields are available to the title expression.
                            If TypeOf pDisplayTable.DisplayTable Is IRelQueryTable Then
                                pTable = pDisplayTable.DisplayTable
                                pRow = pTable.GetRow(pFeature.OID)
                            Else
                                pTable = pFeatureClass
                                pRow = pFeature
                            End If
                            sExpressionValue = m_pExpressionEvaluator.MakeLabel(pTable, pRow, m_sTitleExpression, clItem)
                            pAttributeCollection.Add(sExpressionValue, sKey)
                        End If
                    End If
                End If
                pFeature = pFeatureCursor.NextFeature
            End While
        End If

        'Get all available detail map locations
        Dim pLocations As Collection
        ' Locations depend only on the sizing values saved by CheckDetailSizing, not on the
        ' features found.
        pLocations = AvailableDetailMapLocations()

        'Check if locations returned
        If pLocations Is Nothing Then
        Else

            'Set max number of detail maps available for drawing
            Dim lMaxMaps As Long
            ' One detail map is drawn per location, up to the number of features that passed.
            ' Example: 9 features and 6 locations give 6 maps, and features 7 to 9 are dropped
            ' in cursor order.
            lMaxMaps = pValueCollection.Count

            'Test if number of detail maps > locations
            If lMaxMaps > pLocations.Count Then lMaxMaps = pLocations.Count

            Dim pDetailParentLayer As IMapFrame

            If lMaxMaps > 0 Then
                Dim pCopy As IObjectCopy

                '_____ Step1 - Copy data frame
                pCopy = New ObjectCopy
                ' The parent copy is prepared once for all details. Series properties are
                ' stripped, saved layer visibility is applied when LayersOption is 1, and
                ' hidden or invalid layers are then removed. Visibility must be applied before
                ' removal so that layers it switches off are dropped from every copy.
                pDetailParentLayer = pCopy.Copy(m_pDataFrame) 'Copy pDataFrame

                '_____ Step2 - REMOVE KEY, LOCATOR, THEMATIC AND MAP SERIES PROPERTIES
                If pKeyManager.IsSeriesKeyFrame(pDetailParentLayer) Then pKeyManager.RemoveKeyProperties(pDetailParentLayer)
                If pLocatorManager.IsSeriesLocatorFrame(pDetailParentLayer) Then pLocatorManager.RemoveLocatorProperties(pDetailParentLayer)
                If pThematicManager.IsThematicSeriesFrame(pDetailParentLayer) Then pThematicManager.RemoveSeriesProperties(pDetailParentLayer)
                ' Stripping series properties from the copy keeps it from acting as a key,
                ' locator, thematic or map series frame.
                If m_pMapSeriesManager.IsMapSeriesFrame(pDetailParentLayer) Then m_pMapSeriesManager.RemoveSeriesProperties(pDetailParentLayer)

                'SET LAYER VISIBILITIES
                If m_lLayersOption = 1 Then SetLayersVisibility(pDetailParentLayer)

                '_____ STEP 6 - REMOVE ALL NOT VISIBLE LAYERS AND GROUPLAYERS FROM NEW MAPFRAME
                RemoveUnnecessaryLayers(pDetailParentLayer)

                '____STEP 7 - Turn off index grids if available != -1
                Dim lParentIndexID As Integer
                If lParentIndexID <> -1 Then
                    Dim pMapGrids As IMapGrids, pMapGrid As IMapGrid
                    Dim pIndexGrid As IIndexGrid
                    Dim iterGrids As Object
                    pMapGrids = pDetailParentLayer
                    If pMapGrids.MapGridCount > 0 Then
                        For iterGrids = 0 To pMapGrids.MapGridCount - 1
                            pMapGrid = pMapGrids.MapGrid(iterGrids)
                            If TypeOf pMapGrid Is IIndexGrid Then
                                pIndexGrid = pMapGrid
                                pIndexGrid.Visible = False
                            End If
                        Next iterGrids
                    End If
                End If
            End If

            '____ Draw DetailMaps to New Location
            Dim lDetailFrameIterator As Long

            For lDetailFrameIterator = 1 To lMaxMaps

                '____ Step 1 - Copy parent data frame
                Dim pCopy2 As IObjectCopy
                Dim pNewMapFrame As IMapFrame
                pCopy2 = New ObjectCopy
                ' Every detail is a fresh copy of the prepared parent, so changes to one
                ' detail never reach another.
                pNewMapFrame = pCopy2.Copy(pDetailParentLayer)

                '____ STEP 2 - REMOVE UNIQUE SERIES PROPERTIES.
                'REMOVE KEY, LOCATOR, THEMATIC AND MAP SERIES PROPERTIES
                If pKeyManager.IsSeriesKeyFrame(pNewMapFrame) Then pKeyManager.RemoveKeyProperties(pNewMapFrame)
                If pLocatorManager.IsSeriesLocatorFrame(pNewMapFrame) Then pLocatorManager.RemoveLocatorProperties(pNewMapFrame)
                If pThematicManager.IsThematicSeriesFrame(pNewMapFrame) Then pThematicManager.RemoveSeriesProperties(pNewMapFrame)
                If m_pMapSeriesManager.IsMapSeriesFrame(pNewMapFrame) Then m_pMapSeriesManager.RemoveSeriesProperties(pNewMapFrame)

                '_____ STEP 3 - Set pNewMapFrame name
                Dim pNewMapFrameElement As IElement, pNewMapFramePElement As IElementProperties, sNewMapFrameName As String
                pNewMapFrameElement = pNewMapFrame
                pNewMapFramePElement = pNewMapFrameElement
                sNewMapFrameName = pNewMapFramePElement.Name 'Get old name
                ' Example: a data frame named Main produces Main_Detail1, Main_Detail2 and so
                ' on.
                sNewMapFrameName = sNewMapFrameName & "_Detail" & lDetailFrameIterator
                pNewMapFramePElement.Name = sNewMapFrameName

                '____ Step 4 - Resize to box size
                Dim pNewMapFrameEnv As IEnvelope
                Dim pNewMapFrameTransform2d As ITransform2D
                pNewMapFrameEnv = New Envelope
                pNewMapFrameElement.QueryBounds(pActiveView.ScreenDisplay, pNewMapFrameEnv)
                pNewMapFrameTransform2d = pNewMapFrameElement
                ' Scale factors come from the copy's current bounds. Example: bounds 4 x 3
                ' with DetailWidth 2 and DetailHeight 1.5 give 0.5 and 0.5. Scaling about the
                ' lower-left corner leaves that corner fixed, so the Move that follows puts it
                ' at (0,0).
                pNewMapFrameTransform2d.Scale(pNewMapFrameEnv.LowerLeft, m_dDetailWidth / pNewMapFrameEnv.Width, m_dDetailHeight / pNewMapFrameEnv.Height)
                pNewMapFrameTransform2d.Move(-pNewMapFrameEnv.LowerLeft.X, -pNewMapFrameEnv.LowerLeft.Y) 'Move Box To Origin (0,0)

                '_____ Step 5 - Move to new location
                Dim pLocationEnvelope As IEnvelope
                pLocationEnvelope = pLocations("Location" & lDetailFrameIterator)
                ' The frame is placed inside its cell, offset by the left and bottom margins.
                ' Example: a cell lower-left at (1, 2) with margins 0.1 and 0.2 puts the map's
                ' lower-left at (1.1, 2.2).
                pNewMapFrameTransform2d.Move(pLocationEnvelope.LowerLeft.X + m_dDetailMarginLeft, pLocationEnvelope.LowerLeft.Y + m_dDetailMarginBottom)

                '_____ Step 6 - Add to page layout
                Dim pNewMapFrameMap As IMap, pNewMapFrameActiveView As IActiveView, pPageLayoutGraphicsContainer As IGraphicsContainer
                pNewMapFrameMap = pNewMapFrame.Map
                pNewMapFrameActiveView = pNewMapFrameMap
                pPageLayoutGraphicsContainer = pMxDoc.PageLayout
                ' The frame must already be in the layout before its extent is set, as the
                ' comment below explains. It is then moved into the detail group.
                pPageLayoutGraphicsContainer.AddElement(pNewMapFrame, 0)
                pPageLayoutGraphicsContainer.MoveElementToGroup(pNewMapFrame, m_pDetailFrame)

                '_____ STEP 6 - Set map scale and extent
                '(Done after setting in page layout because layout sets frame back to data frame extent)
                Dim pCurrentDetailMapExtent As IEnvelope
                Dim pTmpDetailGeometry As IGeometry
                ' Geometry n is paired with location n, so the fill order of locations decides
                ' which feature lands in which cell.
                pTmpDetailGeometry = pValueCollection("Detail" & CStr(lDetailFrameIterator))
                Dim bIsSinglePointDetail As Boolean
                bIsSinglePointDetail = False
                ' A point has a zero-size envelope and cannot be fitted. Point details keep
                ' the current extent size, center it on the point, and then set a scale
                ' instead.
                If pTmpDetailGeometry.GeometryType = esriGeometryType.esriGeometryPoint Then bIsSinglePointDetail = True
                Select Case m_lScaleOption
                    Case 0 'Center On
                        If Not bIsSinglePointDetail Then
                            If m_dScaleMarginDistance <> 0 Then
                                Dim dblExpansionFactor As Double
                                pCurrentDetailMapExtent = pTmpDetailGeometry.Envelope
                                Select Case m_sScaleMarginType
                                    Case "Percent"
                                        ' In Percent mode the extent grows as a ratio about
                                        ' its center. Example: a margin of 10 gives factor
                                        ' 1.1, so a 500 wide envelope becomes 550 wide.
                                        dblExpansionFactor = 1 + (m_dScaleMarginDistance / 100)
                                        pCurrentDetailMapExtent.Expand(dblExpansionFactor, dblExpansionFactor, True)
                                    Case "Map Units"
                                        ' In Map Units mode the distance is added on each
                                        ' side. Example: a margin of 50 turns a 500 wide
                                        ' envelope into 600. Any other margin type string
                                        ' leaves the envelope unexpanded.
                                        pCurrentDetailMapExtent.Expand(m_dScaleMarginDistance, m_dScaleMarginDistance, False)
                                End Select
                                pNewMapFrameActiveView.Extent = pCurrentDetailMapExtent
                            Else
                                'Else use the feature extent.
                                pNewMapFrameActiveView.Extent = pTmpDetailGeometry.Envelope
                            End If
                            If m_dScaleRounding > 0 Then
                                Dim dOrigScale As Double, dNewScaleRounded As Double
                                dOrigScale = pNewMapFrameMap.MapScale
                                ' The scale is rounded up to the next multiple of
                                ' ScaleRounding, so the feature still fits. Example: 1:12,345
                                ' with rounding 1000 becomes 1:13,000. A scale that is already
                                ' a multiple stays unchanged.
                                dNewScaleRounded = Math.Ceiling(dOrigScale / m_dScaleRounding) * m_dScaleRounding
                                If dNewScaleRounded > dOrigScale Then pNewMapFrameMap.MapScale = dNewScaleRounded
                            End If
                        Else
                            pCurrentDetailMapExtent = pNewMapFrameActiveView.Extent.Envelope
                            pCurrentDetailMapExtent.CenterAt(pTmpDetailGeometry)
                            pNewMapFrameActiveView.Extent = pCurrentDetailMapExtent
                            ' When no fixed scale is given, the current scale is divided by
                            ' 10. Example: 1:50,000 becomes 1:5,000, a tenfold zoom in on the
                            ' point.
                            If m_dScaleFixedScale > 0 Then
                                pNewMapFrameMap.MapScale = m_dScaleFixedScale
                            Else
                                'Prevent pPaths error generation error
                                pNewMapFrameMap.MapScale = pNewMapFrameMap.MapScale / 10
                            End If
                        End If
                    ' In fixed scale mode the extent step only positions the view on the
                    ' feature. The fixed scale, or a tenth of the fitted scale, then replaces
                    ' the fitted scale.
                    Case 1 'Fixed Scale
                        If Not bIsSinglePointDetail Then
                            pNewMapFrameActiveView.Extent = pTmpDetailGeometry.Envelope
                        Else
                            pCurrentDetailMapExtent = pNewMapFrameActiveView.Extent.Envelope
                            pCurrentDetailMapExtent.CenterAt(pTmpDetailGeometry)
                            pNewMapFrameActiveView.Extent = pCurrentDetailMapExtent
                        End If
                        If m_dScaleFixedScale > 0 Then
                            pNewMapFrameMap.MapScale = m_dScaleFixedScale
                        Else
                            'Prevent pPaths error generation error
                            pNewMapFrameMap.MapScale = pNewMapFrameMap.MapScale / 10
                        End If
                End Select

                '_____ Add Title if m_bAddTitle option is true
                If m_bAddTitle Then
                    Dim pTitleFrameTextElement As ITextElement
                    Dim pTitleFrameElement As IElement, pTitleFramePElement As IElementProperties
                    Dim pTitleFrameTransform2d As ITransform2D
                    Dim pTitleFramePoint As IPoint
                    Dim dDetailTitlePointRotation As Double
                    ' Titles use the same Detail n key. They exist only when AddTitle was on
                    ' during the query, which is the same flag tested here.
                    sExpressionValue = pAttributeCollection("Detail" & CStr(lDetailFrameIterator))
                    pTitleFrameTextElement = New TextElement 'Create Text Element
                    pTitleFrameTextElement.Symbol = m_pTmpTitleFontSymbol 'Set Font Symbol (Temp so object is not changed)
                    pTitleFrameTextElement.Text = sExpressionValue
                    pTitleFrameElement = pTitleFrameTextElement
                    pTitleFramePoint = New PointClass
                    ' The factor is pi / 180. Example: 90 degrees becomes about 1.5708
                    ' radians.
                    dDetailTitlePointRotation = m_dTitleRotation * 0.017453292519943278 'Convert from degrees to radians
                    ' The radian value is turned back into degrees for the test. Angles
                    ' strictly between 90 and 270, or between -90 and -270, get 180 degrees
                    ' subtracted so titles do not read upside down. Example: 200 degrees
                    ' becomes 20.
                    If (180 * dDetailTitlePointRotation / 3.14159265358979 > 90 And _
                        180 * dDetailTitlePointRotation / 3.14159265358979 < 270) Or _
                        (180 * dDetailTitlePointRotation / 3.14159265358979 < -90 And _
                        180 * dDetailTitlePointRotation / 3.14159265358979 > -270) Then
                        dDetailTitlePointRotation = dDetailTitlePointRotation - 3.14159265358979
                    End If
                    pTitleFramePElement = pTitleFrameElement
                    pTitleFramePElement.Name = "DETIAL_TITLE"
                    If m_lTitlePositionOption = 0 Then 'Top Center
                        'Set ElementPoint
                        pTitleFramePoint.X = pLocationEnvelope.LowerLeft.X + (pLocationEnvelope.Width / 2)
                        pTitleFramePoint.Y = pLocationEnvelope.UpperLeft.Y
                        pTitleFrameElement.Geometry = pTitleFramePoint 'Use point representing text element locator
                        pTitleFrameTransform2d = pTitleFrameTextElement
                        pTitleFrameTransform2d.Rotate(pTitleFramePoint, dDetailTitlePointRotation)
                        ' The anchor starts on the cell's top edge and moves up by the offset
                        ' minus the top margin, so the offset is measured from the map frame's
                        ' top edge. Example: a margin of 0.2 and an offset of 0.3 put the
                        ' anchor 0.1 above the cell and 0.3 above the map.
                        pTitleFrameTransform2d.Move(0, m_dTitleOffset - m_dDetailMarginTop) 'Adjusts outside(inside extent based offset)
                    ElseIf m_lTitlePositionOption = 1 Then 'Bottom Center
                        'Set ElementPoint
                        pTitleFramePoint.X = pLocationEnvelope.LowerLeft.X + (pLocationEnvelope.Width / 2)
                        pTitleFramePoint.Y = pLocationEnvelope.LowerLeft.Y
                        pTitleFrameElement.Geometry = pTitleFramePoint 'Use point representing text element locator
                        pTitleFrameTransform2d = pTitleFrameTextElement
                        pTitleFrameTransform2d.Rotate(pTitleFramePoint, dDetailTitlePointRotation)
                        ' This mirrors the top case downward. The offset is measured from the
                        ' map frame's bottom edge, which sits one bottom margin above the
                        ' cell's bottom edge.
                        pTitleFrameTransform2d.Move(0, -(m_dTitleOffset - m_dDetailMarginBottom)) 'Adjusts outside(inside extent based offset)
                    ElseIf m_lTitlePositionOption = 2 Then 'Middle Left
                        'Set ElementPoint
                        pTitleFramePoint.X = pLocationEnvelope.LowerLeft.X
                        pTitleFramePoint.Y = pLocationEnvelope.LowerLeft.Y + (pLocationEnvelope.Height / 2)
                        pTitleFrameElement.Geometry = pTitleFramePoint 'Use point representing text element locator
                        pTitleFrameTransform2d = pTitleFrameTextElement
                        pTitleFrameTransform2d.Rotate(pTitleFramePoint, dDetailTitlePointRotation)
                        ' The offset is measured leftward from the map frame's left edge,
                        ' which sits one left margin inside the cell.
                        pTitleFrameTransform2d.Move(-(m_dTitleOffset - m_dDetailMarginLeft), 0) 'Adjusts outside(inside extent based offset)
                    ElseIf m_lTitlePositionOption = 3 Then 'Middle Right
                        'Set ElementPoint
                        pTitleFramePoint.X = pLocationEnvelope.LowerRight.X
                        pTitleFramePoint.Y = pLocationEnvelope.LowerLeft.Y + (pLocationEnvelope.Height / 2)
                        pTitleFrameElement.Geometry = pTitleFramePoint 'Use point representing text element locator
                        pTitleFrameTransform2d = pTitleFrameTextElement
                        pTitleFrameTransform2d.Rotate(pTitleFramePoint, dDetailTitlePointRotation)
                        ' The offset is measured rightward from the cell's right edge less the
                        ' right margin. The map frame has only DetailWidth plus the left
                        ' margin inside the cell, so this edge matches the map frame's right
                        ' edge only when both margins are equal.
                        pTitleFrameTransform2d.Move(m_dTitleOffset - m_dDetailMarginRight, 0) 'Adjusts outside(inside extent based offset)
                    End If
                    pPageLayoutGraphicsContainer.AddElement(pTitleFrameTextElement, 0)
                    pPageLayoutGraphicsContainer.MoveElementToGroup(pTitleFrameTextElement, m_pDetailFrame)
                End If
            Next lDetailFrameIterator
            pDetailParentLayer = Nothing
        End If

        'Turn off draft mode on the grouped detail frame
        Dim pFrameElement As IFrameElement
        pFrameElement = m_pDetailFrame
        ' Draft mode is switched off on the group frame so its contents draw in full.
        pFrameElement.DraftMode = False

        pMxDoc.UpdateContents()

        UpdateStatusBar("", False, True, False)

        'Prevent unneeded memory usage
        pAppRef = Nothing
        pApplication = Nothing

        'Run garbage collection
        System.GC.Collect()
        Exit Sub

' Both exits clear the status bar. Elements added before an error remain in the group until the
' next redraw removes them.
ErrorHandler:
        'Error Handling
        HandledExceptionManager.ShowDialog("An error has occured while attempting to create detail maps." & vbNewLine, "", "", Err.GetException(), _
            System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, _
            HandledExceptionManager.UserErrorDefaultButton.Default)

        UpdateStatusBar("", False, True, False)

    End Sub

    ' ******* Private Method AvailableDetailMapLocations Implementation *******

    Private Function AvailableDetailMapLocations() As Collection

        'The function returns a collection of the new starting positions of detail maps.
        'If Nothing ~ check that detail frame is big enough.

        '0 = Top To Bottom,Left To Right
        '1 = Top To Bottom,Right To Left
        '2 = Bottom To Top,Left To Right
        '3 = Bottom To Top,Right To Left
        'm_lDetailOrderOption
        'm_bDetailOrderAcrossFirst

        Dim pWorkingCol As New Collection 'Declare and instantiate Collection
        Dim dDetailFrameWidth As Double, dDetailFrameHeight As Double

        ' One cell is a detail map plus its four margins. The grid is built from these cells,
        ' not from bare detail sizes.
        dDetailFrameWidth = m_dDetailWidth + m_dDetailMarginLeft + m_dDetailMarginRight
        dDetailFrameHeight = m_dDetailHeight + m_dDetailMarginTop + m_dDetailMarginBottom

        Dim lMaxRows As Integer, lMaxColumns As Integer
        Dim dTransposePageX As Double, dTransposePageY As Double
        Dim pTransposePageY As Double, pTransposePageX As Double
        ' Int floors the ratio. Example: a 5 high frame with 2 high cells gives 2 rows, and a
        ' 7.5 wide frame with 2.5 wide cells gives 3 columns, for 6 locations.
        lMaxRows = Int(m_dFrameHeight / dDetailFrameHeight)
        lMaxColumns = Int(m_dFrameWidth / dDetailFrameWidth)

        Dim pClone As IClone
        Dim pEnv As IEnvelope
        Dim pTransform2D As ITransform2D

        ' A frame too small for a single cell, or one never sized, gives Nothing. DrawPage
        ' then draws no details but still turns draft mode off.
        If lMaxRows <= 0 Or lMaxColumns <= 0 Then
            AvailableDetailMapLocations = Nothing
            Exit Function
        End If

        Dim lCount As Long
        Dim lColumnIterator As Integer, lRowIterator As Integer

        lCount = 0
        ' Across-first numbers cells row by row. Otherwise they are numbered column by column.
        ' Either way the keys run Location1 to rows times columns.
        If m_bDetailOrderAcrossFirst = True Then
            For lRowIterator = 1 To lMaxRows
                For lColumnIterator = 1 To lMaxColumns
                    lCount = lCount + 1

                    'Create Geometry Key
                    Dim sKey As String
                    sKey = "Location" & lCount

                    'Setup Page Translation
                    If m_lDetailOrderOption = 0 Then
                        dTransposePageX = m_pDetailFrameEnvelope.UpperLeft.X
                        dTransposePageY = m_pDetailFrameEnvelope.UpperLeft.Y
                        pTransposePageX = dTransposePageX + ((lColumnIterator - 1) * dDetailFrameWidth)
                        ' Envelopes are placed by their lower-left corner. When filling from
                        ' the top, row 1 therefore starts one cell height below the frame top.
                        pTransposePageY = dTransposePageY - (lRowIterator * dDetailFrameHeight)
                    ElseIf m_lDetailOrderOption = 1 Then
                        dTransposePageX = m_pDetailFrameEnvelope.UpperRight.X
                        dTransposePageY = m_pDetailFrameEnvelope.UpperRight.Y
                        ' When filling from the right, column 1 starts one cell width left of
                        ' the frame's right edge.
                        pTransposePageX = dTransposePageX - (lColumnIterator * dDetailFrameWidth)
                        pTransposePageY = dTransposePageY - (lRowIterator * dDetailFrameHeight)
                    ElseIf m_lDetailOrderOption = 2 Then
                        dTransposePageX = m_pDetailFrameEnvelope.LowerLeft.X
                        dTransposePageY = m_pDetailFrameEnvelope.LowerLeft.Y
                        pTransposePageX = dTransposePageX + ((lColumnIterator - 1) * dDetailFrameWidth)
                        ' When filling from the bottom, row 1 sits on the frame's lower edge,
                        ' so the offset uses row minus 1.
                        pTransposePageY = dTransposePageY + ((lRowIterator - 1) * dDetailFrameHeight)
                    ElseIf m_lDetailOrderOption = 3 Then
                        dTransposePageX = m_pDetailFrameEnvelope.LowerRight.X
                        dTransposePageY = m_pDetailFrameEnvelope.LowerRight.Y
                        pTransposePageX = dTransposePageX - (lColumnIterator * dDetailFrameWidth)
                        pTransposePageY = dTransposePageY + ((lRowIterator - 1) * dDetailFrameHeight)
                    End If

                    pEnv = New Envelope
                    pEnv.PutCoords(0, 0, dDetailFrameWidth, dDetailFrameHeight)
                    pTransform2D = pEnv
                    pTransform2D.Move(pTransposePageX, pTransposePageY)
                    pClone = pEnv
                    pWorkingCol.Add(pClone.Clone, sKey)
                Next lColumnIterator
            Next lRowIterator
        Else
            For lColumnIterator = 1 To lMaxColumns
                For lRowIterator = 1 To lMaxRows
                    lCount = lCount + 1

                    'Create Geometry Key
                    Dim sKey2 As String
                    sKey2 = "Location" & lCount

                    'Setup Page Translation
                    If m_lDetailOrderOption = 0 Then
                        dTransposePageX = m_pDetailFrameEnvelope.UpperLeft.X
                        dTransposePageY = m_pDetailFrameEnvelope.UpperLeft.Y
                        pTransposePageX = dTransposePageX + ((lColumnIterator - 1) * dDetailFrameWidth)
                        pTransposePageY = dTransposePageY - (lRowIterator * dDetailFrameHeight)
                    ElseIf m_lDetailOrderOption = 1 Then
                        dTransposePageX = m_pDetailFrameEnvelope.UpperRight.X
                        dTransposePageY = m_pDetailFrameEnvelope.UpperRight.Y
                        pTransposePageX = dTransposePageX - (lColumnIterator * dDetailFrameWidth)
                        pTransposePageY = dTransposePageY - (lRowIterator * dDetailFrameHeight)
                    ElseIf m_lDetailOrderOption = 2 Then
                        dTransposePageX = m_pDetailFrameEnvelope.LowerLeft.X
                        dTransposePageY = m_pDetailFrameEnvelope.LowerLeft.Y
                        pTransposePageX = dTransposePageX + ((lColumnIterator - 1) * dDetailFrameWidth)
                        pTransposePageY = dTransposePageY + ((lRowIterator - 1) * dDetailFrameHeight)
                    ElseIf m_lDetailOrderOption = 3 Then
                        dTransposePageX = m_pDetailFrameEnvelope.LowerRight.X
                        dTransposePageY = m_pDetailFrameEnvelope.LowerRight.Y
                        pTransposePageX = dTransposePageX - (lColumnIterator * dDetailFrameWidth)
                        pTransposePageY = dTransposePageY + ((lRowIterator - 1) * dDetailFrameHeight)
                    End If

                    pEnv = New Envelope
                    pEnv.PutCoords(0, 0, dDetailFrameWidth, dDetailFrameHeight)
                    pTransform2D = pEnv
                    pTransform2D.Move(pTransposePageX, pTransposePageY)
                    pClone = pEnv
                    pWorkingCol.Add(pClone.Clone, sKey2)
                Next lRowIterator
            Next lColumnIterator
        End If

        'Set return variable
        AvailableDetailMapLocations = pWorkingCol

    End Function

    ' ******* Private Method CheckDetailSizing Implementation *******

    Private Function CheckDetailSizing(ByRef DetailFrame As ESRI.ArcGIS.Carto.IGroupElement, ByRef PersistValues As Boolean) As Boolean

        CheckDetailSizing = False 'Assume false
        Dim dFrameHeight As Double, dFrameWidth As Double, dDetailFrameHeight As Double, dDetailFrameWidth As Double 'variables
        Dim pEnv As IEnvelope
        Dim pElement As IElement
        Dim iIterElement As Object
        Dim pElementProperties As IElementProperties
        Dim pCustomProperties As IPropertySet
        Dim pSelriNexProperties As IPropertySet
        Dim pDetailFrameProperties As IPropertySet

        If Not HasDetailFrameProperties(DetailFrame) Then
            ' A missing property set returns False without touching any stored value.
            GoTo ErrorHandler
        End If

        'Capture DetailFrame's
        pElement = DetailFrame
        pElementProperties = pElement
        pCustomProperties = pElementProperties.CustomProperty
        pSelriNexProperties = pCustomProperties.GetProperty("SelriNexProperties")
        pDetailFrameProperties = pSelriNexProperties.GetProperty("DetailFrameProperties")
        ' Only the bare detail width and height are compared with the frame. Margins are left
        ' out, so a frame that passes here can still yield no locations once margins are
        ' added.
        dDetailFrameHeight = pDetailFrameProperties.GetProperty("DetailHeight")
        dDetailFrameWidth = pDetailFrameProperties.GetProperty("DetailWidth")

        'Get Frame Element Box Size
        For iIterElement = 0 To DetailFrame.ElementCount - 1
            pElement = DetailFrame.Element(iIterElement)
            pElementProperties = pElement
            ' The frame size comes from the element named MLCFRAMEENVELOPE. With none present,
            ' the size stays 0 and the check fails unless the detail size is also 0. With
            ' several present, the last one wins.
            If pElementProperties.Name = "MLCFRAMEENVELOPE" Then
                pEnv = pElement.Geometry.Envelope
                dFrameWidth = pEnv.Width
                dFrameHeight = pEnv.Height
            End If
        Next iIterElement

        'Verify that detail frame is big enough to do elements
        If dDetailFrameHeight <= dFrameHeight And dDetailFrameWidth <= dFrameWidth Then
            CheckDetailSizing = True 'Set true after crossing the hurdle
            If PersistValues Then
                m_dFrameWidth = dFrameWidth
                m_dFrameHeight = dFrameHeight
                ' This envelope is the origin for every grid location, so it must stay the one
                ' DrawPage keeps when clearing the group.
                m_pDetailFrameEnvelope = pEnv
                m_bValidSizing = True
            End If
        End If

        Exit Function
ErrorHandler:

    End Function

    ' ******* Private Method CheckElementProperties Implementation *******

    Private Function CheckElementProperties(ByRef DetailFrame As ESRI.ArcGIS.Carto.IGroupElement, ByRef PersistValues As Boolean) As Boolean

        CheckElementProperties = False 'Assume false

        If Not HasDetailFrameProperties(DetailFrame) Then GoTo ErrorHandler

        'Establish Variables
        Dim bValid As Boolean, bValidDF As Boolean, bValidLayer As Boolean, bValidSizing As Boolean, bLayerFound As Boolean 'Flag Variables
        Dim i As Integer, sDFID As String, sLayerID As String, bDFFound As Boolean 'Used to search for data frame
        Dim pDFFound As IMapFrame 'Used to capture found data frame
        Dim pDataFrame As IMapFrame
        Dim pFeatureLayer As IFeatureLayer
        Dim pElement As IElement
        Dim pElementProperties As IElementProperties
        Dim pCustomProperties As IPropertySet
        Dim pSelriNexProperties As IPropertySet
        Dim pDetailFrameProperties As IPropertySet

        'Get current application
        Dim pAppRef As Object
        pAppRef = CreateObject("esriFramework.AppRef")
        Dim pApplication As IApplication
        pApplication = pAppRef

        'Get ArcMap Document
        Dim pMxDoc As IMxDocument
        pMxDoc = pApplication.Document
        Dim pPageLayout As IPageLayout
        pPageLayout = pMxDoc.PageLayout

        'Key Detail PropertySet off of given group element
        pElement = DetailFrame
        pElementProperties = pElement
        pCustomProperties = pElementProperties.CustomProperty
        pSelriNexProperties = pCustomProperties.GetProperty("SelriNexProperties")
        pDetailFrameProperties = pSelriNexProperties.GetProperty("DetailFrameProperties")

        'Get Data Frame and Feature Layer
        sDFID = pDetailFrameProperties.GetProperty("DataFrameName")
        sLayerID = pDetailFrameProperties.GetProperty("LayerName")

        'Get detail selection option
        i = pDetailFrameProperties.GetProperty("SelectionOption")

        'Check whether Data Frame exists
        bValidDF = False
        bValidLayer = False
        bValidSizing = False
        bDFFound = False
        pDFFound = FindDataFrame(pMxDoc, sDFID)
        If pDFFound Is Nothing Then
            bDFFound = False
        Else
            pDataFrame = pDFFound
            bDFFound = True
        End If
        If bDFFound Then bValidDF = True

        'Check if Data frame is a MapSeries Frame and has valid MapSeries settings
        Dim bValidMapSeriesFrame As Boolean
        Dim pMapSeriesManager As FENDEVEXMapSeriesManager

        bValidMapSeriesFrame = False
        If bDFFound Then
            pMapSeriesManager = New FENDEVEXMapSeriesManager
            If pMapSeriesManager.IsMapSeriesFrame(pDataFrame) Then
                If pMapSeriesManager.CanDrawPages(pDataFrame) Then
                    bValidMapSeriesFrame = True
                End If
            End If
        End If

        'Check if Feature Layer exists
        bLayerFound = False
        If bValidDF Then 'If DataFrame was found do check
            Dim pLocLayer As ILayer
            pLocLayer = FindFeatureLayer(sLayerID, pDFFound.Map)
            ' Only a feature layer counts as valid. Other layer types with the matching name
            ' fail the check.
            If TypeOf pLocLayer Is IFeatureLayer Then
                bLayerFound = True
                pFeatureLayer = pLocLayer
            End If
        End If
        If bLayerFound Then bValidLayer = True
        ' Sizing is checked, and persisted when asked, even when the data frame or layer was
        ' not found.
        bValidSizing = CheckDetailSizing(DetailFrame, PersistValues)

        ' Map series validity does not affect the result. It only decides later whether
        ' DrawPage uses a series page.
        bValid = bValidDF And bValidLayer And bValidSizing
        CheckElementProperties = bValid

        If PersistValues Then
            m_bValidDataFrame = bValidDF
            m_bValidLayer = bValidLayer
            m_bValidMapSeriesFrame = bValidMapSeriesFrame
            ' If the data frame is not found, m_pDataFrame and m_pDetailLayer keep their
            ' previous values.
            If bValidDF Then
                m_pDataFrame = pDFFound
                m_pDetailLayer = pFeatureLayer
            End If
            If bValidLayer Then m_pDetailLayer = pFeatureLayer
        End If

        Exit Function
ErrorHandler:

    End Function

    ' ******* Private Method GetDataFrames Implementation *******
    'Data Frames: This extension does not support group layer data frames, and data frames that have other elements on top of them will not be considered data frames. This is part and parcel to drawing extents. If an element is on top of the map frame, the extent clipped would easily be considered as not the current extent. We should assume that the user does not want map series pages covered with elements.

    Private Function GetDataFrames(ByRef PageLayout As IPageLayout) As Collection

        Dim pDataFrames As Collection
        pDataFrames = New Collection

        Dim pElement As IElement
        Dim pEnumElement As IEnumElement

        Dim pGraphicContainer As IGraphicsContainer
        pGraphicContainer = PageLayout

        pGraphicContainer.Reset()
        pElement = pGraphicContainer.Next

        Dim i As Object
        Dim pGroupElement As IGroupElement, pTmpElement As IElement
        Dim pMapFrame As IMapFrame

        Do While Not pElement Is Nothing
            ' Map frames are found at the top level and one level inside groups or element
            ' enumerations. Deeper nesting is not searched.
            If TypeOf pElement Is IMapFrame Then
                pMapFrame = pElement
                pDataFrames.Add(pMapFrame)
            ElseIf TypeOf pElement Is IEnumElement Then
                pEnumElement = pElement
                pEnumElement.Reset()
                pTmpElement = pEnumElement.Next
                Do While Not pTmpElement Is Nothing
                    If TypeOf pTmpElement Is IMapFrame Then
                        pMapFrame = pTmpElement
                        pDataFrames.Add(pMapFrame)
                    End If
                    pTmpElement = pEnumElement.Next
                Loop
            ElseIf TypeOf pElement Is IGroupElement Then
                pGroupElement = pElement
                For i = 0 To pGroupElement.ElementCount - 1
                    pTmpElement = pGroupElement.Element(i)
                    If TypeOf pTmpElement Is IMapFrame Then
                        pMapFrame = pTmpElement
                        pDataFrames.Add(pMapFrame)
                    End If
                Next i
            End If
            pElement = pGraphicContainer.Next
        Loop

        GetDataFrames = pDataFrames
    End Function

    ' ******* Private Method GetTextSize Implementation *******

    Private Sub GetTextSize(ByVal pTextElement As ITextElement, ByRef dWidth As Double, ByRef dHeight As Double, ByRef Display As IDisplay)

        ' The display's device context is only valid between StartDrawing and FinishDrawing,
        ' so the text is measured inside that bracket.
        Display.StartDrawing(Display.hDC, -1)

        Dim lWidth As Double, lHeight As Double

        pTextElement.Symbol.GetTextSize(Display.hDC, Display.DisplayTransformation, pTextElement.Text, lWidth, lHeight)

        Display.FinishDrawing()

        ' Text size is in points, at 72 per inch. Example: 36 points is 0.5 inches or 1.27
        ' centimeters.
        If m_pPageUnits = esriUnits.esriPoints Then
            dWidth = lWidth
            dHeight = lHeight
        ElseIf m_pPageUnits = esriUnits.esriCentimeters Then
            dWidth = lWidth / 72 * 2.54
            dHeight = lHeight / 72 * 2.54
        Else
            ' Every page unit other than points and centimeters is treated as inches.
            dWidth = lWidth / 72
            dHeight = lHeight / 72
        End If

    End Sub

    Private Function GetElementHeight(ByRef pElement As IElement, ByRef Display As IDisplay)
        Dim pBounds As IEnvelope
        pBounds = New Envelope
        pElement.QueryBounds(Display, pBounds)
        GetElementHeight = pBounds.Height
    End Function

    Private Function GetElementWidth(ByRef pElement As IElement, ByRef Display As IDisplay)
        Dim pBounds As IEnvelope
        pBounds = New Envelope
        pElement.QueryBounds(Display, pBounds)
        GetElementWidth = pBounds.Width
    End Function

    Private Function SpatialQuery(ByRef pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef searchGeometry As ESRI.ArcGIS.Geometry.IGeometry, ByRef spatialRelation As ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum, Optional ByRef whereClause As String = "") As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        '****Function	: SpatialQuery(...)
        '****Purpose	: Query a Feature Layer based on Spatial Criteria and return a Feature Cursor
        '****Parameters: pFeatureLayer (ESRI.IFeatureLayer) - FeatureLayer to be queried
        '               : searchGeometry (ESRI.IGeometry) - Geometry to use as search Shape
        '               : spatialRelation (ESRI.esriSpatialRelEnum) - Spatial Relation to use when querying
        '               : whereClause (string) - (Optional) Where Clause to limit the input Feature Layer
        '****Returns	: esriFeatureCursor (ESRI.IFeatureCursor)
        '****Notes      : Is compatible in ArcMap projects only.
        '****Example	:
        '           : To find all the Schools from pSchoolLayer (ESRI.IFeatureLayer) in or on the edges of the PostalCodeGeometry (ESRI.IGeometry) :
        '          : Dim pFeatureCursor as ESRI.IFeatureCursor
        '          : pFeatureCursor = SpatialQuery(pSchoolLayer, PostalCodeGeometry, esriSpatialRelContains, "")
        '	       : Selects all the School features (spatially) contained in the PostalCodeGeometry (ESRI.IGeometry)
        '----------------------------------------------------------------

        Dim pFeatureCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor

        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        pFeatureClass = pFeatureLayer.FeatureClass

        'Create filter to specify conditions of search
        Dim pSpatialFilter As ESRI.ArcGIS.Geodatabase.ISpatialFilter
        pSpatialFilter = New ESRI.ArcGIS.Geodatabase.SpatialFilter

        With pSpatialFilter
            .Geometry = searchGeometry
            .GeometryField = pFeatureClass.ShapeFieldName
            .SpatialRel = spatialRelation
            .WhereClause = whereClause
        End With

        Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter
        pQueryFilter = pSpatialFilter

        'FEATURELAYER MUST BE CAST TO IFeatureLayerDefinition to access selectionset
        Dim pFeatureLayerDefinition As ESRI.ArcGIS.Carto.IFeatureLayerDefinition
        pFeatureLayerDefinition = pFeatureLayer

        ' With a definition selection set, the search covers only those features. Otherwise
        ' the whole feature class is searched.
        If Not pFeatureLayerDefinition.DefinitionSelectionSet Is Nothing Then
            Dim pSelectionSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
            pSelectionSet = pFeatureLayerDefinition.DefinitionSelectionSet
            ' A non-recycling cursor returns a separate object for each feature, so a feature
            ' stays usable after NextFeature moves on.
            pSelectionSet.Search(pQueryFilter, False, pFeatureCursor)
        Else
            'Feature Layer does not have a selection
            pFeatureCursor = pFeatureClass.Search(pQueryFilter, False)
        End If

        'Feature Cursor is now ready for use. To access next feature: pFeature = pFeatureCursor.NextFeature
        SpatialQuery = pFeatureCursor

    End Function

    Public Function Env2Polygon(ByRef pEnv As IEnvelope) As IPolygon
        Dim pSegmentCollection As ISegmentCollection, pPolygon As IPolygon
        pSegmentCollection = New Polygon 'Convert envelope to polygon

        ' SetRectangle builds a closed four-sided polygon from the envelope's corners.
        pSegmentCollection.SetRectangle(pEnv)
        pPolygon = pSegmentCollection

        Env2Polygon = pPolygon
    End Function

    Private Sub TransformRectFromPageToMapUnits(ByRef pEnv As IEnvelope, ByRef pMXDoc As IMxDocument)

        'Given a page based rectangle, returns a map-based rectangle
        Dim pDFView As IActiveView, pPageView As IActiveView, pDFMap As IMap
        Dim pTmpDisplay As IDisplayTransformation, pPageDisplay As IDisplayTransformation
        pDFMap = m_pDataFrame.Map
        pPageView = pMXDoc.PageLayout 'Used to capture layout rotation angle
        pDFView = pDFMap
        Dim tDeviceRect As tagRECT
        pPageDisplay = pPageView.ScreenDisplay.DisplayTransformation
        pTmpDisplay = pDFView.ScreenDisplay.DisplayTransformation
        ' The rectangle goes from page coordinates to device pixels through the layout's
        ' transformation, then back to map coordinates through the data frame's. The result
        ' overwrites pEnv.
        pPageDisplay.TransformRect(pEnv, tDeviceRect, esriDisplayTransformationEnum.esriTransformPosition + esriDisplayTransformationEnum.esriTransformToDevice) 'cast to new rotated to display coordinates
        pTmpDisplay.TransformRect(pEnv, tDeviceRect, esriDisplayTransformationEnum.esriTransformPosition + esriDisplayTransformationEnum.esriTransformToMap) 'convert from new rotated display coordinates back into map units

    End Sub

    Public Function TransformRotatedPageUnitsToMapUnits(ByRef pPolygon As IPolygon, ByRef pPageLayout As IPageLayout, ByRef pMapFrame As IMapFrame, _
         Optional ByRef IsIndexGrid As Boolean = False, Optional ByRef Row As Object = Nothing, Optional ByRef Col As Object = Nothing, Optional ByRef RowCount As Short = 0, Optional ByRef ColCount As Short = 0) As IPolygon
        '****Function : TransformRotatedPageUnitsToMapUnits(...)
        '****Purpose : This transforms a polygon from a rotated page
        '			  :   to map units (including upright the polygon)
        '			  : A rotated page is one where the page itself is turned
        '			  :   at an angle from 0 rotation.
        '****Parameters: pPolygon (IPolygon) - the polygon that must be transformed from rotated page coordinates to map coordinates
        '              : pPageLayout (IPageLayout) - the pageLayout where the page and thus the polygon taken from the page to transform resides
        '              : pMapFrame (IMapFrame) - the map frame for whose map we are doing the transformation
        '	           : IsIndexGrid documents if the pPolygon is from an indexgrid. Therefore the centroid of the new solution is calculated
        '				 differently, as it is deemed 4 pages at once, and not just 1
        '              : Row and Col. These are the row and col of the index page if the polygon is from an indexgrid
        '****Returns	: IPolygon - the normal, upright polygon representing the polygon in graphiccontainer/page units
        '               :          translated to the current viewed extent for the mapframe
        '****Notes     : This is suitable for both esriUnits and GCS(decimal degree) type polygons
        '****Logic    :
        'The center point/centroid of the polygon to be translated is caught
        'The angle of rotation is caught
        'all rotations of 90 degrees are normal:
        '90 deg - page is on its side pointing with its top to the left
        '180 deg - page is upside down
        '270 deg - page is on its side pointing with its top to the right
        '0 deg - page is normal
        '
        'Steps:
        '1. Get the centroid of the polygon
        '2. Use the "new" rotated polygon
        ' 2.1. Get the polygon's centroid
        ' 2.2. Move the polygon so its centroid is at (0,0) (origin) based.
        '      This way the point (0,0) will be the polygon's centroid
        ' 2.3. Move the polygon to the center of the page's new location
        ' 2.4. Scale the polygon to the scale of the MapFrame/Map by multiplying the polygon coordinates by the map frame's map scale
        ' 2.5. Rotate the polygon by minusAngle, which is the reverse of the RotAngle
        ' 2.6. Return the polygon

        Dim RotAngle As Double 'The distance to rotate. Create a new local variable for the angle of rotation
        Dim pNewPolyPoint As IArea 'represents the polygon for which coordinates can be obtained, but with rotation intact
        Dim center As IPoint 'for the centroid of the original polygon
        Dim pDFCentPoint As IPoint
        Dim pPageCentPoint As IPoint
        Dim pDFView As IActiveView
        Dim pCurrentDetailEnvelope As IEnvelope
        Dim pDetailMap As IMap
        Dim pTrans As ITransform2D

        TransformRotatedPageUnitsToMapUnits = Nothing
        pTrans = pPolygon 'Transform type providing solving
        pNewPolyPoint = pTrans 'Newly rotated polygon area with centroid.
        center = pNewPolyPoint.Centroid
        pDetailMap = pMapFrame.Map
        pDFView = pDetailMap
        pCurrentDetailEnvelope = pDFView.Extent
        pDFCentPoint = New PointClass
        pPageCentPoint = New PointClass

        'Get center point of data frame, and for index grids the center of the index page
        If IsIndexGrid Then
            pDFCentPoint.X = (pCurrentDetailEnvelope.LowerLeft.X + pCurrentDetailEnvelope.UpperRight.X) / 2
            pDFCentPoint.Y = (pCurrentDetailEnvelope.LowerLeft.Y + pCurrentDetailEnvelope.UpperRight.Y) / 2
            ' Columns count from the left and rows from the top, with each page center half a
            ' cell in. Example: Col 0 of 2 sits at 0.25 of the width. Row 0 of 2 sits at 0.75
            ' of the height above the bottom.
            pPageCentPoint.X = pCurrentDetailEnvelope.LowerLeft.X + (((pCurrentDetailEnvelope.UpperRight.X - pCurrentDetailEnvelope.LowerLeft.X)) * ((Col + 0.5) / ColCount))
            pPageCentPoint.Y = pCurrentDetailEnvelope.LowerLeft.Y + (((pCurrentDetailEnvelope.UpperRight.Y - pCurrentDetailEnvelope.LowerLeft.Y) * (((RowCount - Row) - 0.5) / RowCount)))
        Else 'if just a mapseries
            pPageCentPoint.X = (pCurrentDetailEnvelope.LowerLeft.X + pCurrentDetailEnvelope.UpperRight.X) / 2
            pPageCentPoint.Y = (pCurrentDetailEnvelope.LowerLeft.Y + pCurrentDetailEnvelope.UpperRight.Y) / 2
            'Get Rotated Page Point
            pDFCentPoint.X = (pCurrentDetailEnvelope.LowerLeft.X + pCurrentDetailEnvelope.UpperRight.X) / 2
            pDFCentPoint.Y = (pCurrentDetailEnvelope.LowerLeft.Y + pCurrentDetailEnvelope.UpperRight.Y) / 2
        End If
        RotAngle = Deg2Rad(pDFView.ScreenDisplay.DisplayTransformation.Rotation) 'Capture the distance to rotate the page by

        Dim multip As Double
        multip = PageUnitsToMapUnits(pPageLayout, pDetailMap)

        Dim pTransformTmp As ITransform2D 'Rather than using the graphicscontainer.pagelayout, use standard code to always translate to page units

        pTransformTmp = pTrans

        pTransformTmp.Move(-center.X, -center.Y) 'Move the polygon so its centroid is at the origin
        pTransformTmp.Move(pPageCentPoint.X, pPageCentPoint.Y)
        ' Page units times map scale give map units. Example: with page inches, map meters and
        ' 1:24,000, the factor is 0.0254 times 24,000, or 609.6 meters per page inch.
        pTransformTmp.Scale(pPageCentPoint, pMapFrame.Map.MapScale * multip, pMapFrame.Map.MapScale * multip) 'Scaling on top of same glue point creates a weird side effect
        '      while indexgrid on top of already moved detail page.
        pTransformTmp.Rotate(pDFCentPoint, -RotAngle)
        pTransformTmp = Nothing

        TransformRotatedPageUnitsToMapUnits = pTrans

    End Function

    ''' <summary>
    ''' Returns how many map units equal one page unit. Example: page inches and map meters give
    ''' 0.0254.
    ''' </summary>
    Public Function PageUnitsToMapUnits(ByRef pPageLayout As IPageLayout, ByRef pMap As IMap) As Double
        Dim pPageView As IActiveView, pDetailMapView As IActiveView
        pPageView = pPageLayout
        pDetailMapView = pMap
        Dim pUnitConverter As IUnitConverter 'Obtain the factor to multiply or divide by to convert the
        pUnitConverter = New UnitConverter 'current unit of the pPageLayout into the unit of the
        'pMapFrame.Map for which we are transforming the polygon
        PageUnitsToMapUnits = pUnitConverter.ConvertUnits(1, pPageView.ScreenDisplay.DisplayTransformation.Units, _
                              pDetailMapView.ScreenDisplay.DisplayTransformation.Units) 'for the new polygon's coordinates
    End Function

    Public Function Deg2Rad(ByRef dDeg As Double) As Double
        Dim dPi As Double
        ' Atan(1) is pi / 4, so this is pi. Example: 90 degrees gives pi / 2.
        dPi = Math.Atan(1) * 4
        Deg2Rad = (dDeg / 180) * dPi

    End Function

    Private Sub MoveElementY(ByRef pElement As IElement, ByRef Yshift As Object)

        Dim pTform2d As ITransform2D
        pTform2d = pElement
        ' A positive Yshift moves the element down.
        pTform2d.Move(0, 0 - Yshift)

    End Sub

    Private Sub MoveElementX(ByRef pElement As IElement, ByRef Xshift As Object)

        Dim pTform2d As ITransform2D
        pTform2d = pElement
        pTform2d.Move(Xshift, 0)

    End Sub

    Private Function IsInArray(vArray As Object, ByRef vSearchItem As Object) As Boolean
        Dim vDummy, iterArray
        IsInArray = False
        For iterArray = 0 To UBound(vArray)
            ' Items are rounded to whole numbers before comparing. Example: 2.6 matches 3.
            vDummy = FormatNumber(vArray(iterArray), 0) 'No decimal input
            If CInt(vDummy) = vSearchItem Then
                IsInArray = True
                Exit For
            End If
        Next iterArray
    End Function

    Private Function HasTags(ByRef sExpression As String) As Boolean

        HasTags = False

        ' The test is case-insensitive and checks only for an opening tag prefix.
        If InStr(1, sExpression, "<FNT", vbTextCompare) >= 1 _
           Or InStr(1, sExpression, "<CLR", vbTextCompare) >= 1 _
           Or InStr(1, sExpression, "<BOL", vbTextCompare) >= 1 _
           Or InStr(1, sExpression, "<ITA", vbTextCompare) >= 1 _
           Or InStr(1, sExpression, "<UND", vbTextCompare) >= 1 _
           Or InStr(1, sExpression, "<ACP", vbTextCompare) >= 1 _
           Or InStr(1, sExpression, "<SCP", vbTextCompare) >= 1 _
           Or InStr(1, sExpression, "<SUP", vbTextCompare) >= 1 _
           Or InStr(1, sExpression, "<SUB", vbTextCompare) >= 1 _
           Or InStr(1, sExpression, "<CHR", vbTextCompare) >= 1 _
           Or InStr(1, sExpression, "<WRD", vbTextCompare) >= 1 _
           Or InStr(1, sExpression, "<LIN", vbTextCompare) >= 1 _
           Then
            HasTags = True
        End If

    End Function

    Private Function StripTags(ByRef sExpression As String) As String

        Dim i, lLastLT
        Dim sTmp As String

        StripTags = sExpression
        i = 0
        sTmp = sExpression

        Do While InStr(1, sTmp, "<", vbTextCompare) >= 1 And InStr(1, sTmp, ">", vbTextCompare) >= 1
            i = i + 1 'Add one to increment
            Dim lLen, lLastGT
            lLen = Len(sTmp) 'Get length
            ' Each pass removes the text from the last "<" through the last ">". Example:
            ' "<BOL>Main</BOL>" becomes "<BOL>Main" and then "Main".
            lLastGT = InStrRev(sTmp, ">", , vbTextCompare) 'Last >
            lLastLT = InStrRev(sTmp, "<", , vbTextCompare) 'Last <

            If lLastGT >= 1 And lLastLT >= 1 Then
                If lLastGT > lLastLT Then
                    sTmp = Left(sTmp, lLastLT - 1) & Right(sTmp, lLen - lLastGT)
                End If
            End If
            ' If the last ">" comes before the last "<", as in "a>b<c", a pass removes
            ' nothing. This cap ends the loop after 1001 passes.
            If i > 1000 Then
                StripTags = sTmp
                Exit Function
            End If
        Loop

        StripTags = sTmp

    End Function

    Private Sub SetLayersVisibility(ByRef pMapframe As IMapFrame)

        'Function Code Grabbed From Station And Modified Slightly to Fit Mapside Function
        'Last Modified 4/23/2003

        Dim pTmp As ILayer, pPS As IPropertySet
        Dim iNewLayerOpt As Short, bVisiblePersistLayers As Boolean
        Dim i As Object

        'Determine visibility of layers
        pPS = m_pSelectedLayers
        '(m_iNewLayerOption = esriOptTurnOn, esriOptTurnOff, esriOptPersist)
        iNewLayerOpt = m_iNewLayerOption

        ' 1 turns layers without a saved setting off, 2 turns them on, and 0 leaves them
        ' unchanged.
        With pMapframe.Map
            For i = 0 To .LayerCount - 1
                pTmp = .Layer(i)
                Dim sID As String
                sID = GetUniqueLayerID(pTmp)
                If Len(sID) = 0 Then
                    If iNewLayerOpt = 1 Then
                        If pTmp.Visible = True Then pTmp.Visible = False
                    ElseIf iNewLayerOpt = 2 Then
                        If pTmp.Visible = False Then pTmp.Visible = True
                    End If
                Else
                    ' A layer with a saved setting takes the saved visibility. Layers without
                    ' an ID, or missing from the set, follow the new-layer rule.
                    bVisiblePersistLayers = ExistsInProperties(pPS, sID, True)
                    If bVisiblePersistLayers Then
                        If pTmp.Visible <> pPS.GetProperty(sID) Then pTmp.Visible = pPS.GetProperty(sID)
                    Else
                        'If Not in property set use current new layer option rule.
                        If iNewLayerOpt = 1 Then
                            If pTmp.Visible = True Then pTmp.Visible = False
                        ElseIf iNewLayerOpt = 2 Then
                            If pTmp.Visible = False Then pTmp.Visible = True
                        End If
                    End If

                End If

                'Perform recursive function for Group Layers
                If TypeOf pTmp Is IGroupLayer Then
                    ' Sublayers are processed whatever their group's own visibility is.
                    SetGroupLayersVisibility(pTmp, pPS, iNewLayerOpt)
                End If

            Next i
        End With

    End Sub

    Private Sub SetGroupLayersVisibility(ByRef pLayer As ILayer, ByRef pLayersVisibility As IPropertySet, ByRef iNewLayerOpt As Short)

        '(iNewLayerOpt = esriOptTurnOn, esriOptTurnOff, esriOptPersist)

        Dim pTmp As ILayer
        Dim i
        Dim pCLayer As ICompositeLayer
        pCLayer = pLayer
        With pCLayer
            For i = 0 To .Count - 1
                pTmp = .Layer(i)
                Dim sID As String
                ' Sublayers follow the same rules as top-level layers: a saved setting first,
                ' otherwise the new-layer rule.
                sID = GetUniqueLayerID(pTmp)

                'Set all sublayers visible regardless of whether visible by itself.
                If Len(sID) = 0 Then
                    If iNewLayerOpt = 1 Then
                        If pTmp.Visible = True Then pTmp.Visible = False
                    ElseIf iNewLayerOpt = 2 Then
                        If pTmp.Visible = False Then pTmp.Visible = True
                    End If
                Else
                    If ExistsInProperties(pLayersVisibility, sID, True) Then
                        If pTmp.Visible <> pLayersVisibility.GetProperty(sID) Then pTmp.Visible = pLayersVisibility.GetProperty(sID)
                    Else
                        'If visible property is not set in layersVisibility property set, then use the current new layer option rule.
                        If iNewLayerOpt = 1 Then
                            If pTmp.Visible = True Then pTmp.Visible = False
                        ElseIf iNewLayerOpt = 2 Then
                            If pTmp.Visible = False Then pTmp.Visible = True
                        End If
                    End If

                End If

                'Perform recursive function for Group Layers
                If TypeOf pTmp Is IGroupLayer Then SetGroupLayersVisibility(pTmp, pLayersVisibility, iNewLayerOpt)
            Next i
        End With

    End Sub

    Private Sub RemoveUnnecessaryLayers(ByRef pMapframe As IMapFrame)

        'Last Modified 4/23/2003
        'Code Pulled From Station And Modified slightly To fit Needs Of Mapside Function

        Dim pTmp As ILayer
        Dim pTmpCollection As New Collection

        'CANNOT USE FOR EACH SINCE LAYERS ARE BEING DELETED. ERROR WHEN INCORRECT NUMBER OF LAYERS

        Dim i As Object, pMap As IMap
        pMap = pMapframe.Map
        With pMap
            For i = 0 To .LayerCount - 1
                'Marks not visible or invalid layers for deletion
                pTmp = .Layer(i)
                ' A hidden or invalid top-level layer is marked for deletion. A hidden group
                ' is removed together with all of its sublayers.
                If Not pTmp.Visible Or Not pTmp.Valid Then 'Invalid check added
                    pTmpCollection.Add(pTmp)
                End If

                'If grouplayer do recursive function
                If TypeOf pTmp Is IGroupLayer Then Call RemoveUnnecessaryGroupLayers(pTmp, pMap) 'VIEWS THE GROUPLAYER
            Next i
        End With
        'Removes marked layers
        For i = 1 To pTmpCollection.Count
            pMap.DeleteLayer(pTmpCollection(i))
        Next i
        pTmpCollection = Nothing

    End Sub

    Private Sub RemoveUnnecessaryGroupLayers(ByRef pLayer As ILayer, ByVal pMap As IMap)

        'Last Modified 4/23/2003
        'Code Pulled From Station And Modified slightly To fit Needs Of Mapside Function

        Dim TempGroupLayer As ILayer
        Dim pTmpCollection As New Collection

        Dim i As Object, pCLayer As ICompositeLayer
        With pLayer
            pCLayer = pLayer
            For i = 0 To pCLayer.Count - 1
                TempGroupLayer = pCLayer.Layer(i)

                ' Sublayers are marked the same way and deleted through the map after their
                ' group has been scanned.
                If Not TempGroupLayer.Visible Or Not TempGroupLayer.Valid Then 'Invalid check added
                    pTmpCollection.Add(TempGroupLayer)
                End If

                If TypeOf TempGroupLayer Is IGroupLayer Then
                    Call RemoveUnnecessaryGroupLayers(TempGroupLayer, pMap)
                End If
            Next i
        End With

        'Removes marked layers
        Dim iterCollection
        For iterCollection = 1 To pTmpCollection.Count
            pMap.DeleteLayer(pTmpCollection(iterCollection))
        Next iterCollection

        pTmpCollection = Nothing
    End Sub

End Class
