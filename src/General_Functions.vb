' Shared helpers for an ArcMap add-in: status bar updates, drawing a symbol into a bitmap, finding
' maps, frames and feature layers by name, and keeping settings on elements and IDs on layers.
' ImageFromSymbol gets a device context from a GDI+ bitmap, builds a transformation with
' CreateTransFromDC and a geometry with CreateSymShape, and has the symbol draw itself. Detail
' frame settings live in a property set nested in an element's CustomProperty.
' HasDetailFrameProperties guards the Get and Delete routines, SetDetailFrameProperties builds any
' missing container, and NewDetailFrameProperties supplies a full set of defaults.
' SetUniqueLayerID attaches a generated ID to a layer as an extension, and GetUniqueLayerID reads
' it back.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports System.Windows.Forms
Imports System.Drawing
Imports stdole

Partial Module General_Functions

    ''' <summary>
    ''' Win32 call that CreateTransFromDC uses to read the resolution of the device context it is
    ''' handed.
    ''' </summary>
    Public Declare Function GetDeviceCaps Lib "gdi32" (ByVal hDC As Integer, ByVal nIndex As Integer) As Integer

    ''' <summary>
    ''' ClearStatusBar takes priority over AnimationOnly, and in both of those cases sMessage is
    ''' ignored. HourGlass is applied after either branch, whatever the other flags are.
    ''' </summary>
    Public Sub UpdateStatusBar(ByVal sMessage As String, Optional ByVal AnimationOnly As Boolean = False, Optional ByVal ClearStatusBar As Boolean = False, Optional ByVal HourGlass As Boolean = False)
        'Upadate the Status bar if present
        On Error Resume Next

        Dim objApp As Object
        Dim pApp As IApplication

        ' AppRef hands back the running application, so its status bar is the one being updated.
        objApp = New AppRef
        pApp = objApp
        If ClearStatusBar Then
            pApp.StatusBar.Message(0) = ""
            pApp.StatusBar.ProgressAnimation.Stop()
            pApp.StatusBar.ProgressAnimation.Hide()
        ElseIf AnimationOnly Then
            pApp.StatusBar.ProgressAnimation.Show()
            pApp.StatusBar.ProgressAnimation.Play(0, -1, -1)
        Else
            pApp.StatusBar.Message(0) = sMessage
        End If

        ' Pumps pending window messages so the new text or animation is painted now, even while a
        ' long operation keeps the thread busy.
        System.Windows.Forms.Application.DoEvents()

        'show hourglass
        If HourGlass Then
            Dim pMouseCursor As IMouseCursor
            pMouseCursor = New MouseCursorClass()
            pMouseCursor.SetCursor(2)
        End If
    End Sub

    ''' <summary>
    ''' The bitmap is returned even when nothing was drawn. If GetHdc yields a zero handle, the
    ''' result is an empty image of width by height.
    ''' </summary>
    Public Function ImageFromSymbol(ByVal symbol As ISymbol, ByVal width As Integer, ByVal height As Integer) As System.Drawing.Image
        'Create a new Drawing.Bitmap
        Dim bmp As New System.Drawing.Bitmap(width, height)

        'Get the Graphics from the Bitmap
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)

        'Get a handle to the Device Context
        Dim hDC As IntPtr = g.GetHdc

        Dim pGeom As IGeometry
        pGeom = Nothing
        Dim pad As Integer
        ' With pad at 0 every envelope below starts on the image edge. A larger pad would shrink
        ' it on all sides.
        pad = 0

        Try
            If hDC <> IntPtr.Zero Then
                'create the envelope to draw the geometry into
                Dim pEnv As IEnvelope
                pEnv = New Envelope
                ' Marker symbols use the whole image area, so the marker sits at its centre. Text and
                ' line symbols get only the upper half: for width 40 and height 21 with pad 0, the
                ' envelope is (0, 10.5)-(40, 21), because "/" here is floating-point division.
                If TypeOf symbol Is IMarkerSymbol Then
                    pEnv.PutCoords(pad, pad, width - pad, height - pad)
                ElseIf TypeOf symbol Is ITextSymbol Then
                    pEnv.PutCoords(pad, (height - pad) / 2, width - pad, height - pad)
                ElseIf TypeOf symbol Is ILineSymbol Or TypeOf symbol Is ITextSymbol Then
                    pEnv.PutCoords(pad, (height - pad) / 2, width - pad, height - pad)
                Else
                    pEnv.PutCoords(pad, pad, width - pad, height - pad)
                End If

                'create the display transformation
                Dim pDispTrans As ITransformation
                ' The transformation maps one map unit to one pixel, so the envelope coordinates
                ' above are pixel positions in the bitmap.
                pDispTrans = CreateTransFromDC(CInt(hDC), width, height)

                'get a geometry for the symbol
                pGeom = CreateSymShape(symbol, pEnv)

                ' Err.Raise here still passes through the Finally block, so the device context is
                ' released before the error reaches the caller and no bitmap is returned.
                If pDispTrans IsNot Nothing And pGeom IsNot Nothing Then
                    'ok good to draw
                    'setup the dc for the symbol being drawn
                    symbol.SetupDC(CInt(hDC), pDispTrans)

                    'draw the symbol to the dc
                    symbol.Draw(pGeom)

                    'reset the dc as were finished drawing the symbol
                    symbol.ResetDC()
                Else
                    'the symbol could not be drawn raise an error
                    Err.Raise(vbObjectError + 7008, "basDrawSymbol.DrawToDC", "Could not create required Transformation or Geometry for this draw operation.")
                End If
            End If

        Finally
            'Release the device context
            g.ReleaseHdc(hDC)

            'cleanup
            g.Dispose()
        End Try

        'return the new image
        Return bmp
    End Function
    ''' <summary>
    ''' Example for a line symbol from ImageFromSymbol with width 40 and height 21: the envelope is
    ''' (0, 10.5)-(40, 21), so the line runs from (0, 10.5) to (40, 10.5), across the middle of the
    ''' image.
    ''' </summary>
    Public Function CreateSymShape(ByVal pSymbol As ISymbol, ByVal pEnvelope As IEnvelope) As IGeometry
        Dim pGeom As IGeometry
        pGeom = Nothing

        If TypeOf pSymbol Is IMarkerSymbol Then
            Dim pArea As IArea
            pArea = pEnvelope
            ' A marker is drawn at one point, so the envelope's centroid places it in the middle
            ' of the area.
            pGeom = pArea.Centroid
        ElseIf TypeOf pSymbol Is ILineSymbol Or TypeOf pSymbol Is ITextSymbol Then
            Dim pPolyLine As IPolyline
            pPolyLine = New Polyline
            ' Only the bottom edge of the envelope is used. This is why ImageFromSymbol raises the
            ' lower bound of the envelope for line and text symbols.
            pPolyLine.FromPoint = pEnvelope.LowerLeft
            pPolyLine.ToPoint = pEnvelope.LowerRight
            pGeom = pPolyLine
        Else
            ' Fill and other symbols paint the whole rectangle.
            pGeom = pEnvelope
        End If

        Return pGeom
    End Function

    ''' <summary>
    ''' Settings are nested as CustomProperty → "SelriNexProperties" → "DetailFrameProperties".
    ''' Raises error vbObjectError + 513 when they are absent, so call HasDetailFrameProperties
    ''' first if absence is expected.
    ''' </summary>
    Public Function GetDetailFrameProperties(ByRef GroupElement As IGroupElement) As IPropertySet
        ' The check guarantees that both GetProperty calls below find their keys and get property
        ' sets.
        If HasDetailFrameProperties(GroupElement) Then
            Dim pProps As IPropertySet
            Dim pElement As IElement
            Dim pElemProps As IElementProperties
            Dim pMapLogProps As IPropertySet
            Dim pDetailFrameProps As IPropertySet

            pElement = GroupElement
            pElemProps = pElement
            pProps = pElemProps.CustomProperty
            pMapLogProps = pProps.GetProperty("SelriNexProperties")
            pDetailFrameProps = pMapLogProps.GetProperty("DetailFrameProperties")

            GetDetailFrameProperties = pDetailFrameProps
        Else
            'No detail frame properties
            Err.Raise(vbObjectError + 513, "DetailFrameProperties.GetDetailFrameProperties", "Group Element has no Detail Frame properties.")
        End If
    End Function

    ''' <summary>
    ''' Returns True only when "SelriNexProperties" exists as a property set and holds a
    ''' "DetailFrameProperties" entry that is also a property set.
    ''' </summary>
    Public Function HasDetailFrameProperties(ByRef GroupElement As IGroupElement) As Boolean
        HasDetailFrameProperties = False
        Dim pElement As IElement
        pElement = GroupElement
        ' The container check comes first, so the GetProperty call for "SelriNexProperties" below
        ' cannot fail.
        If HasSelriNexProperties(pElement) Then
            Dim pElemProps As IElementProperties
            Dim pProps As IPropertySet
            Dim pMapLogProps As IPropertySet
            Dim pDetailFrameProps As IPropertySet
            pElemProps = pElement
            pProps = pElemProps.CustomProperty
            pMapLogProps = pProps.GetProperty("SelriNexProperties")
            ' From here on, a missing "DetailFrameProperties" key or a value that cannot be cast
            ' is skipped, leaving pDetailFrameProps as Nothing and the result False.
            On Error Resume Next
            pDetailFrameProps = pMapLogProps.GetProperty("DetailFrameProperties")
            If TypeName(pDetailFrameProps) <> "Nothing" Then
                ' A second, typed check rejects a stored value that is not a property set.
                If TypeOf pMapLogProps.GetProperty("DetailFrameProperties") Is IPropertySet Then
                    HasDetailFrameProperties = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' False when CustomProperty is Nothing, is not a property set, or lacks a "SelriNexProperties"
    ''' entry that is itself a property set.
    ''' </summary>
    Private Function HasSelriNexProperties(ByRef pElement As IElement) As Boolean
        HasSelriNexProperties = False
        Dim pElemProps As IElementProperties
        Dim pProps As IPropertySet
        Dim pMapLogProps As IPropertySet
        pElemProps = pElement
        ' An element with no custom property cannot hold the container, so it returns False before
        ' any lookup.
        If IsNothing(pElemProps.CustomProperty) Then Exit Function
        If TypeOf pElemProps.CustomProperty Is IPropertySet Then
            pProps = pElemProps.CustomProperty
            ' A missing "SelriNexProperties" key raises an error in GetProperty. Skipping it
            ' leaves pMapLogProps as Nothing, which the test below turns into False.
            On Error Resume Next
            pMapLogProps = pProps.GetProperty("SelriNexProperties")
            If TypeName(pMapLogProps) <> "Nothing" Then
                If TypeOf pProps.GetProperty("SelriNexProperties") Is IPropertySet Then
                    HasSelriNexProperties = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Resolves the name to a map first, then asks the page layout for the frame that shows that
    ''' map. Nothing is returned when the layout yields no frame.
    ''' </summary>
    Public Function FindDataFrame(ByRef pMXDoc As IMxDocument, ByRef sDataFrameName As String) As IMapFrame
        Dim pGraphCont As IGraphicsContainer
        Dim pMap As IMap
        Dim pElement As IFrameElement
        pGraphCont = pMXDoc.PageLayout()
        pMap = FindMap(pMXDoc, sDataFrameName)
        ' The page layout is used as a graphics container, so only frames placed on the layout are
        ' found.
        pElement = pGraphCont.FindFrame(pMap)
        If pElement Is Nothing Then
            FindDataFrame = Nothing
        Else
            FindDataFrame = pElement
        End If
    End Function

    ''' <summary>
    ''' Names are compared exactly, including case. The first map with a matching name is returned,
    ''' and Nothing when none matches.
    ''' </summary>
    Public Function FindMap(ByRef pDoc As IMxDocument, ByRef sFrameName As String) As IMap
        Dim i As Integer
        Dim pMapTarget As IMap
        For i = 0 To pDoc.Maps.Count - 1
            If pDoc.Maps.Item(i).Name = sFrameName Then
                pMapTarget = pDoc.Maps.Item(i)
                Exit For
            End If
        Next

        If pMapTarget Is Nothing Then
            FindMap = Nothing
            Exit Function
        Else
            FindMap = pMapTarget
        End If
    End Function

    ''' <summary>
    ''' Searches depth first in layer order and returns the first feature layer whose name matches,
    ''' ignoring case, including layers nested in group layers. Returns Nothing when none matches.
    ''' </summary>
    Public Function FindFeatureLayer(ByRef sLayerName As String, ByRef pMap As IMap) As IFeatureLayer
        Dim j As Short
        Dim pComLayer As ICompositeLayer
        Dim pFLayer As IFeatureLayer
        For j = 0 To pMap.LayerCount - 1
            ' A feature layer is tested by name. A composite layer is searched recursively. Any
            ' other layer type is passed over.
            If TypeOf pMap.Layer(j) Is IFeatureLayer Then
                pFLayer = pMap.Layer(j)
                If UCase(pFLayer.Name) = UCase(sLayerName) Then
                    FindFeatureLayer = pFLayer
                    Exit Function
                End If
            ElseIf TypeOf pMap.Layer(j) Is ICompositeLayer Then
                pComLayer = pMap.Layer(j)
                pFLayer = FindFeatureLayerInComposite(pComLayer, sLayerName)
                If Not pFLayer Is Nothing Then
                    FindFeatureLayer = pFLayer
                    Exit Function
                End If
            End If
        Next j

        'could not find it so return nothing
        FindFeatureLayer = Nothing
    End Function

    ''' <summary>
    ''' Same rules as FindFeatureLayer, applied to one composite layer. Each nested composite layer
    ''' is searched through a recursive call before the loop moves on to the next sibling.
    ''' </summary>
    Private Function FindFeatureLayerInComposite(ByRef pCompLayer As ICompositeLayer, ByRef sLayerName As String) As IFeatureLayer
        Dim j As Integer
        Dim pComLayer As ICompositeLayer
        Dim pFLayer As IFeatureLayer
        For j = 0 To pCompLayer.Count - 1
            If TypeOf pCompLayer.Layer(j) Is IFeatureLayer Then
                pFLayer = pCompLayer.Layer(j)
                If UCase(pFLayer.Name) = UCase(sLayerName) Then
                    FindFeatureLayerInComposite = pFLayer
                    Exit Function
                End If
            ElseIf TypeOf pCompLayer.Layer(j) Is ICompositeLayer Then
                pComLayer = pCompLayer.Layer(j)
                pFLayer = FindFeatureLayerInComposite(pComLayer, sLayerName)
                If Not pFLayer Is Nothing Then
                    FindFeatureLayerInComposite = pFLayer
                    Exit Function
                End If
            End If
        Next

        'could not find it so return nothing
        FindFeatureLayerInComposite = Nothing
    End Function

    ''' <summary>
    ''' Builds the default detail frame settings that SetDetailFrameProperties stores. Later readers
    ''' look the settings up by these exact key names.
    ''' </summary>
    Public Function NewDetailFrameProperties() As IPropertySet
        Dim pProps As IPropertySet
        pProps = New PropertySet
        Dim sDataFrameName As String
        Dim sLayerName As String
        Dim lSelectionOption As Integer
        Dim dDetailHeight As Double
        Dim dDetailWidth As Double
        Dim dDetailMarginTop As Double
        Dim dDetailMarginBottom As Double
        Dim dDetailMarginLeft As Double
        Dim dDetailMarginRight As Double
        Dim lScaleOption As Integer
        Dim sScaleMarginType As String
        Dim dScaleMarginDistance As Double
        Dim dScaleFixedScale As Double
        Dim dScaleMinimum As Double
        Dim dScaleMaximum As Double
        Dim dScaleRounding As Double
        Dim lLayersOption As Integer
        Dim pSelectLayers As IPropertySet
        Dim bTurnOnLayers As Boolean
        Dim bNewLayerOption As Boolean
        Dim bAddTitle As Boolean
        Dim sTitleText As String
        Dim pTitleFontSymbol As ISimpleTextSymbol
        Dim pFont As stdole.IFontDisp
        Dim pColor As IColor
        Dim pTextSymbol As ITextSymbol
        Dim iTitlePositionOption As Object
        Dim dTitleOffset As Double
        Dim dTitleRotation As Double
        Dim iOrderOption As Double
        Dim bDetailOrderAcrossFirst As Boolean
        Dim bAllowFrameExpansion As Boolean
        Dim bCanDrawDetailFrame As Boolean

        ' "<None>" means no data frame or layer has been chosen yet.
        sDataFrameName = "<None>"
        sLayerName = "<None>"
        lSelectionOption = 0

        ' Each detail starts as 2 by 2 with a margin of 0.1 on every side.
        dDetailHeight = 2
        dDetailWidth = 2
        dDetailMarginTop = 0.1
        dDetailMarginBottom = 0.1
        dDetailMarginLeft = 0.1
        dDetailMarginRight = 0.1

        lScaleOption = 0
        sScaleMarginType = "Percent"
        dScaleMarginDistance = 0.0
        dScaleFixedScale = 0.0
        dScaleRounding = 0.0
        dScaleMaximum = 0.0
        dScaleMinimum = 0.0


        lLayersOption = 0
        ' An empty property set is kept for the layer choices, so the entry exists even before any
        ' layer is picked.
        pSelectLayers = New PropertySet
        bTurnOnLayers = False
        bNewLayerOption = False
        bAddTitle = False
        sTitleText = "Detail $$DETAIL_NUMBER"

        pFont = New stdole.StdFont
        pFont.Size = 12
        pFont.Name = "Helvetica"
        pFont.Bold = True

        pColor = New RgbColor
        ' RGB(0, 0, 0) is black, converted to the unsigned value the color property takes.
        pColor.RGB = System.Convert.ToUInt32(RGB(0, 0, 0))

        pTextSymbol = New TextSymbol
        pTextSymbol.Font = pFont
        pTextSymbol.Color = pColor
        ' The sample text joins the font name and size. Str puts a leading space before a
        ' non-negative number, so two spaces end up between them.
        pTextSymbol.Text = pFont.Name & " " & Str(pTextSymbol.Size)
        pTextSymbol.VerticalAlignment = esriTextVerticalAlignment.esriTVACenter
        pTextSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
        pTitleFontSymbol = pTextSymbol

        iTitlePositionOption = 0
        dTitleOffset = 0.1
        dTitleRotation = 0

        ' False converts to 0 in the Double, so DetailOrderOption is stored as the number 0.
        iOrderOption = False
        bDetailOrderAcrossFirst = True
        bAllowFrameExpansion = False
        bCanDrawDetailFrame = False

        pProps.SetProperty("DataFrameName", sDataFrameName)
        pProps.SetProperty("LayerName", sLayerName)

        pProps.SetProperty("SelectionOption", lSelectionOption)

        pProps.SetProperty("DetailHeight", dDetailHeight)
        pProps.SetProperty("DetailWidth", dDetailWidth)
        pProps.SetProperty("DetailMarginTop", dDetailMarginTop)
        pProps.SetProperty("DetailMarginBottom", dDetailMarginBottom)
        pProps.SetProperty("DetailMarginLeft", dDetailMarginLeft)
        pProps.SetProperty("DetailMarginRight", dDetailMarginRight)

        pProps.SetProperty("ScaleOption", lScaleOption)
        pProps.SetProperty("ScaleMarginType", sScaleMarginType)
        pProps.SetProperty("ScaleMarginDistance", dScaleMarginDistance)
        pProps.SetProperty("ScaleFixedScale", dScaleFixedScale)
        pProps.SetProperty("ScaleRounding", dScaleRounding)
        pProps.SetProperty("ScaleMinimum", dScaleMinimum)
        pProps.SetProperty("ScaleMaximum", dScaleMaximum)

        pProps.SetProperty("LayersOption", lLayersOption)
        pProps.SetProperty("SelectedLayers", pSelectLayers)
        pProps.SetProperty("TurnOnLayers", bTurnOnLayers)
        pProps.SetProperty("NewLayerOption", bNewLayerOption)

        pProps.SetProperty("AddTitle", bAddTitle)
        pProps.SetProperty("TitleExpression", sTitleText)
        pProps.SetProperty("TitleFontSymbol", pTitleFontSymbol)
        pProps.SetProperty("TitlePositionOption", iTitlePositionOption)
        pProps.SetProperty("TitleOffset", dTitleOffset)
        pProps.SetProperty("TitleRotation", dTitleRotation)

        pProps.SetProperty("DetailOrderOption", iOrderOption)
        pProps.SetProperty("DetailOrderAcrossFirst", bDetailOrderAcrossFirst)
        pProps.SetProperty("AllowFrameExpansion", bAllowFrameExpansion)
        pProps.SetProperty("CanDrawDetailFrame", bCanDrawDetailFrame)

        ' Stores the number 1 under "Version" with the other settings.
        pProps.SetProperty("Version", 1)

        NewDetailFrameProperties = pProps
    End Function

    ''' <summary>
    ''' Creates the "SelriNexProperties" container when it is missing. A CustomProperty that is not a
    ''' property set is replaced, and its old value is lost. Other keys in an existing container are
    ''' kept. Calling this again overwrites "DetailFrameProperties". Returns True unless an error is
    ''' raised first.
    ''' </summary>
    Public Function SetDetailFrameProperties(ByRef pGroupElement As IGroupElement, ByRef pProperties As IPropertySet) As Boolean
        SetDetailFrameProperties = False
        Dim pElement As IElement
        Dim pElemProps As IElementProperties
        Dim pProps As IPropertySet
        Dim pMapLogProps As IPropertySet
        pElement = pGroupElement
        pElemProps = pElement
        ' When the container is missing, a usable CustomProperty set is found or created first,
        ' and then a new empty container is added to it.
        If Not HasSelriNexProperties(pElement) Then
            If IsNothing(pElemProps.CustomProperty) Then
                pProps = New PropertySet
                pElemProps.CustomProperty = pProps
            ElseIf Not TypeOf pElemProps.CustomProperty Is IPropertySet Then
                pProps = New PropertySet
                pElemProps.CustomProperty = pProps
            Else
                pProps = pElemProps.CustomProperty
            End If
            pMapLogProps = New PropertySet
            pProps.SetProperty("SelriNexProperties", pMapLogProps)
        Else
            pProps = pElemProps.CustomProperty
            pMapLogProps = pProps.GetProperty("SelriNexProperties")
        End If

        ' Adding the key again replaces any earlier detail frame settings in the container.
        pMapLogProps.SetProperty("DetailFrameProperties", pProperties)
        SetDetailFrameProperties = True
    End Function

    ''' <summary>
    ''' Does nothing when no settings exist. The "SelriNexProperties" container stays in place even
    ''' if it becomes empty.
    ''' </summary>
    Public Sub DeleteDetailFrameProperties(ByRef pGroupElement As IGroupElement)
        Dim pElement As IElement
        Dim pElemProps As IElementProperties
        Dim pProps As IPropertySet
        Dim pMapLogProps As IPropertySet
        pElement = pGroupElement
        pElemProps = pElement
        ' The check makes sure the container and the key exist, so GetProperty and RemoveProperty
        ' below do not raise.
        If HasDetailFrameProperties(pGroupElement) Then
            pProps = pElemProps.CustomProperty
            pMapLogProps = pProps.GetProperty("SelriNexProperties")
            pMapLogProps.RemoveProperty("DetailFrameProperties")
        End If
    End Sub

    ''' <summary>
    ''' Idempotent: a layer whose extensions already carry a non-empty "SelriNexUniqueID" is left
    ''' unchanged. Layers that do not implement ILayerExtensions are skipped silently.
    ''' </summary>
    Public Sub SetUniqueLayerID(ByRef pLayer As ILayer)
        Dim lCount As Integer
        Dim udtID As UID
        Dim pPropSet As IPropertySet
        Dim bNotFound As Boolean
        Dim pUnknown As IUnknown
        Dim sPuid As String
        Dim pExtensions As ILayerExtensions

        bNotFound = False

        ' All errors are skipped from here on. A layer that cannot be cast to ILayerExtensions
        ' leaves pExtensions as Nothing and ends the routine below.
        On Error Resume Next

        pExtensions = pLayer

        If pExtensions Is Nothing Then Exit Sub

        ' Scans the extensions for one that already holds a non-empty ID. bNotFound is set to True
        ' when one is found, which stops the scan and skips creating a new ID.
        For lCount = 0 To pExtensions.ExtensionCount - 1
            pUnknown = pExtensions.Extension(lCount)

            If TypeOf pUnknown Is IPropertySet Then
                pPropSet = pUnknown
                On Error Resume Next
                ' Appending "" turns a null value into an empty string. A missing key raises an
                ' error that is skipped, so sPuid keeps its last value, which stays empty because
                ' the loop exits on any non-empty one.
                sPuid = pPropSet.GetProperty("SelriNexUniqueID") & ""
                If Len(sPuid) > 0 Then
                    bNotFound = True
                    Exit For
                End If
            End If
        Next lCount

        If Not bNotFound Then
            ' Generate gives the UID a new unique value, and its Value string becomes the layer's
            ' ID.
            udtID = New UID
            udtID.Generate()
            pPropSet = New PropertySet
            pPropSet.SetProperty("SelriNexUniqueID", udtID.Value)
            pUnknown = pPropSet

            ' The ID is stored in its own new property set, added as one more extension of the
            ' layer.
            pExtensions.AddExtension(pUnknown)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same scan as SetUniqueLayerID and returns the first non-empty "SelriNexUniqueID"
    ''' found. It returns "" when the layer has no extensions or no ID, or when it cannot be cast to
    ''' ILayerExtensions.
    ''' </summary>
    Public Function GetUniqueLayerID(ByRef pLayer As ILayer) As String
        GetUniqueLayerID = ""
        Dim lCount As Integer
        Dim pPropSet As IPropertySet
        Dim bNotFound As Boolean
        Dim pUnknown As IUnknown
        Dim sPuid As String
        Dim pExtensions As ILayerExtensions

        bNotFound = False

        On Error Resume Next

        pExtensions = pLayer

        If pExtensions Is Nothing Then Exit Function

        For lCount = 0 To pExtensions.ExtensionCount - 1
            pUnknown = pExtensions.Extension(lCount)

            If TypeOf pUnknown Is IPropertySet Then
                pPropSet = pUnknown
                On Error Resume Next
                sPuid = pPropSet.GetProperty("SelriNexUniqueID") & ""
                If Len(sPuid) > 0 Then
                    bNotFound = True
                    Exit For
                End If
            End If
        Next lCount

        If bNotFound Then
            GetUniqueLayerID = sPuid
        End If
    End Function

    ''' <summary>
    ''' AsKey chooses whether pItem is looked for among the keys or among the values. An empty set
    ''' returns False.
    ''' </summary>
    Public Function ExistsInProperties(ByRef pPropertySet As IPropertySet, ByRef pItem As Object, ByRef AsKey As Boolean) As Boolean
        ExistsInProperties = False
        Dim lCount As Object
        Dim vKeys As Object
        Dim vItems As Object
        ' GetAllProperties fills two parallel arrays, so index lCount refers to the same entry in
        ' vKeys and in vItems.
        pPropertySet.GetAllProperties(vKeys, vItems)

        For lCount = 0 To pPropertySet.Count - 1
            If AsKey Then
                ' With Option Strict Off, "=" is a late-bound comparison of the variant contents.
                ' The first match ends the search.
                If vKeys(lCount) = pItem Then
                    ExistsInProperties = True
                    Exit For
                End If
            Else
                If vItems(lCount) = pItem Then
                    ExistsInProperties = True
                    Exit For
                End If
            End If
        Next lCount
    End Function

    ''' <summary>
    ''' Maps a width×height area one to one onto the device context, at the context's resolution.
    ''' Where gdi32 has no GetDeviceCaps (under Mono it maps to libgdiplus), the screen's resolution
    ''' is taken instead.
    ''' </summary>
    Public Function CreateTransFromDC(ByVal hDC As Integer, ByVal lWidth As Integer, ByVal lHeight As Integer) As IDisplayTransformation
        ' LOGPIXELSX is the GetDeviceCaps index for logical pixels per inch along the horizontal
        ' axis.
        Const LOGPIXELSX As Integer = 88
        Dim pEnv As IEnvelope = New Envelope
        ' Example: for a 40 by 21 image both the bounds and the visible bounds are (0, 0)-(40,
        ' 21). The device frame has left and top at 0 by default and right 40, bottom 21, so one
        ' map unit equals one pixel.
        pEnv.PutCoords(0, 0, lWidth, lHeight)
        Dim deviceRect As tagRECT
        deviceRect.right = lWidth
        deviceRect.bottom = lHeight

        Dim pDispTrans As IDisplayTransformation = New DisplayTransformation
        pDispTrans.VisibleBounds = pEnv
        pDispTrans.Bounds = pEnv
        pDispTrans.DeviceFrame = deviceRect
        Try
            pDispTrans.Resolution = GetDeviceCaps(hDC, LOGPIXELSX)
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException Or TypeOf ex Is DllNotFoundException
            Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                pDispTrans.Resolution = g.DpiX
            End Using
        End Try
        Return pDispTrans
    End Function

End Module
