' Moves a detail frame's settings between its stored property set and the controls of this
' property page. SetupForActivation copies each stored key into a member field and then calls
' PopulateForm. PopulateForm finds the data frames on the current page layout, fills the combos,
' option buttons, layer tree and title symbol preview, and enables the later tabs only when the
' stored data frame and layer are found. UpdateProperties goes the other way: it reads the
' controls, replaces non-numeric text with defaults, writes every key back and flags the page as
' changed. UpdateProperties returns at once while m_bInitializing is True, so it writes nothing
' back while PopulateForm is still filling controls.
Option Explicit On 

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display

Partial Public Class DetailFramePropertyPage
    Inherits System.Windows.Forms.UserControl
    Implements IComPropertyPage

#Region "Form Operations"
    ''' <summary>
    ''' Reads every stored key into its member field before PopulateForm runs, because PopulateForm
    ''' builds the controls from these fields rather than from the property set.
    ''' </summary>
    Private Sub SetupForActivation()
        'set form values to previously saved values
        Dim iVersion As Integer

        ' Raised before any control is touched, so that UpdateProperties exits early until the
        ' form is fully filled.
        m_bInitializing = True

        'retrieve stored properties from the element
        m_sDataFrameName = m_DetailFrameProperties.GetProperty("DataFrameName")
        m_sLayerName = m_DetailFrameProperties.GetProperty("LayerName")
        m_lSelectionOption = m_DetailFrameProperties.GetProperty("SelectionOption")
        m_dDetailHeight = m_DetailFrameProperties.GetProperty("DetailHeight")
        m_dDetailWidth = m_DetailFrameProperties.GetProperty("DetailWidth")
        m_dDetailMarginTop = m_DetailFrameProperties.GetProperty("DetailMarginTop")
        m_dDetailMarginBottom = m_DetailFrameProperties.GetProperty("DetailMarginBottom")
        m_dDetailMarginLeft = m_DetailFrameProperties.GetProperty("DetailMarginLeft")
        m_dDetailMarginRight = m_DetailFrameProperties.GetProperty("DetailMarginRight")
        m_lScaleOption = m_DetailFrameProperties.GetProperty("ScaleOption")
        m_sScaleMarginType = m_DetailFrameProperties.GetProperty("ScaleMarginType")
        m_dScaleMarginDistance = m_DetailFrameProperties.GetProperty("ScaleMarginDistance")
        m_dScaleFixedScale = m_DetailFrameProperties.GetProperty("ScaleFixedScale")
        m_dScaleRounding = m_DetailFrameProperties.GetProperty("ScaleRounding")
        m_dScaleMinimum = m_DetailFrameProperties.GetProperty("ScaleMinimum")
        m_dScaleMaximum = m_DetailFrameProperties.GetProperty("ScaleMaximum")
        m_lLayersOption = m_DetailFrameProperties.GetProperty("LayersOption")

        Dim pTmpPropSet As IPropertySet
        Dim pObjCopy As IObjectCopy

        ' The stored layer set is duplicated through IObjectCopy, so m_pSelectedLayers is a
        ' separate object from the one held in m_DetailFrameProperties.
        pTmpPropSet = m_DetailFrameProperties.GetProperty("SelectedLayers")
        pObjCopy = New ObjectCopyClass
        m_pSelectedLayers = pObjCopy.Copy(pTmpPropSet)

        m_bTurnOnLayers = m_DetailFrameProperties.GetProperty("TurnOnLayers")
        m_iNewLayerOption = m_DetailFrameProperties.GetProperty("NewLayerOption")
        m_bAddTitle = m_DetailFrameProperties.GetProperty("AddTitle")
        m_sTitleExpression = m_DetailFrameProperties.GetProperty("TitleExpression")
        m_pTitleFontSymbol = m_DetailFrameProperties.GetProperty("TitleFontSymbol")
        m_lTitlePositionOption = m_DetailFrameProperties.GetProperty("TitlePositionOption")
        m_dTitleOffset = m_DetailFrameProperties.GetProperty("TitleOffset")
        m_dTitleRotation = m_DetailFrameProperties.GetProperty("TitleRotation")
        m_lDetailOrderOption = m_DetailFrameProperties.GetProperty("DetailOrderOption")
        m_bDetailOrderAcrossFirst = m_DetailFrameProperties.GetProperty("DetailOrderAcrossFirst")
        m_bAllowFrameExpansion = m_DetailFrameProperties.GetProperty("AllowFrameExpansion")
        m_bCanDrawDetailFrame = m_DetailFrameProperties.GetProperty("CanDrawDetailFrame")

        iVersion = m_DetailFrameProperties.GetProperty("Version")
        Select Case iVersion
            Case 1

            Case 2

            Case Else

        End Select

        ' PopulateForm sets the data frame and layer flags from what it finds. The sizing flag
        ' stays False here, and UpdateProperties marks the frame drawable only when all three
        ' flags are True.
        m_bValidDataFrame = False
        m_bValidLayer = False
        m_bValidSizing = False

        Call PopulateForm()

        m_bInitializing = False

        ' The page always opens on the first tab, whichever tab was showing before.
        SSTabDetailFrameProperties.SelectedIndex = 0

        Dim bLicensed As Boolean
        Dim lLicenseLevel As Long
        ' A level below 3 disables the whole tab control. For example, level 2 leaves the settings
        ' visible but not editable, while level 3 or higher enables them.
        lLicenseLevel = LicenseLevel(bLicensed)
        If lLicenseLevel < 3 Then
            SSTabDetailFrameProperties.Enabled = False
        Else
            SSTabDetailFrameProperties.Enabled = True
        End If

        Me.Refresh()
        m_bInitializing = False
    End Sub

    ''' <summary>
    ''' Creates fresh helper objects and collections on each call, so data frames and layers from an
    ''' earlier activation are not carried into this one.
    ''' </summary>
    Private Sub PopulateForm()
        m_pMapSeriesManager = New FENDEVEXMapSeries.FENDEVEXMapSeriesManager
        m_pExpressionBuilder = New FENDEVEXExpressions.FENDEVEXExpressionEvaluator
        m_pDataFrames = New Collection
        m_pDetailLayers = New Collection

        ' A "<None>" entry sits at index 0 of both combos. Real data frames therefore start at
        ' combo index 1, which lines up with the 1-based Collection.
        cmbDataFrame.Items.Clear()
        cmbDataFrame.Items.Add("<None>")
        cmbDetailLayer.Items.Clear()
        cmbDetailLayer.Items.Add("<None>")
        cmbDataFrame.SelectedIndex = 0
        cmbDetailLayer.SelectedIndex = 0


        Dim i As Integer
        Dim bFound As Boolean
        Dim lIndex As Integer
        Dim pTmpElement As IElement
        Dim pTmpElementProps As IElementProperties
        Dim sName As String
        Dim pData As IMapFrame
        Dim pLayer As ILayer
        Dim pCompLayer As ICompositeLayer
        Dim pTmpApp As IApplication
        Dim obj As Object

        ' AppRef returns the running ArcMap application, and through it the open document whose
        ' page layout holds the data frames.
        obj = CreateObject("esriFramework.AppRef")
        pTmpApp = obj

        Dim pMxDoc As IMxDocument
        Dim pPageLayout As IPageLayout

        pMxDoc = pTmpApp.Document
        pPageLayout = pMxDoc.PageLayout

        ' The loop below reads m_pDataFrames right after this call, so the call must come before
        ' it.
        Call GetDataFrames(pPageLayout)

        bFound = False
        For i = 1 To m_pDataFrames.Count
            pData = m_pDataFrames(i)
            pTmpElement = pData
            pTmpElementProps = pTmpElement
            sName = pTmpElementProps.Name
            ' Frames are matched by element name. If several frames share the stored name, the
            ' last one wins, both as m_pDataFrame and as the selected combo index.
            If sName = m_sDataFrameName Then
                'make this one the selected one
                m_pDataFrame = pData
                Call UniqueLayerIdentifiers()
                bFound = True
                lIndex = i
            End If
            'add the item to the combo
            cmbDataFrame.Items.Add(sName)
        Next

        Dim n As Integer

        If bFound Then
            ' Because of the "<None>" offset, collection position equals combo index. For example,
            ' the third frame in m_pDataFrames is combo item 3.
            cmbDataFrame.SelectedIndex = lIndex
            m_bValidDataFrame = True
            ' Layers are added only when the stored frame was found. Feature layers and plain
            ' layers go straight to AddLayerToLists, and group-style composite layers are expanded
            ' through GetCompositeLayerLayers.
            For n = 0 To m_pDataFrame.Map.LayerCount - 1

                'add these layers to the detail layers and populate the layers tab
                If TypeOf m_pDataFrame.Map.Layer(n) Is IFeatureLayer Then
                    pLayer = m_pDataFrame.Map.Layer(n)
                    Call AddLayerToLists(pLayer)
                ElseIf TypeOf m_pDataFrame.Map.Layer(n) Is ICompositeLayer Then
                    'if it is a composite layer iterate through those layers
                    pCompLayer = m_pDataFrame.Map.Layer(n)
                    Call GetCompositeLayerLayers(pCompLayer)
                Else
                    pLayer = m_pDataFrame.Map.Layer(n)
                    Call AddLayerToLists(pLayer)
                End If

            Next
        End If

        Dim bLayerFound As Boolean
        bLayerFound = False
        ' Compares the stored layer name with every combo entry, including the "<None>"
        ' placeholder, so a stored "<None>" also counts as found.
        For n = 0 To cmbDetailLayer.Items.Count - 1
            sName = cmbDetailLayer.Items.Item(n).ToString
            If sName = m_sLayerName Then
                bLayerFound = True
                cmbDetailLayer.Text = sName
            End If
        Next

        m_bValidLayer = bLayerFound
        cmbDetailLayer.Enabled = True

        cmbSelectionOptions.Items.Clear()
        cmbSelectionOptions.Items.Add("Intersect map extent")
        cmbSelectionOptions.Items.Add("Are completely within map extent")
        cmbSelectionOptions.Items.Add("Intersect index polygon")
        cmbSelectionOptions.Items.Add("Are completely within index polygon")

        ' The stored selection option is used as an index into these four items, so it must be
        ' between 0 and 3. Any other value raises an error here.
        cmbSelectionOptions.Text = cmbSelectionOptions.Items(m_lSelectionOption).ToString
        cmbSelectionOptions.SelectedIndex = m_lSelectionOption

        txtDetailHeight.Text = m_dDetailHeight
        txtDetailWidth.Text = m_dDetailWidth
        txtTopMargin.Text = m_dDetailMarginTop
        txtBottomMargin.Text = m_dDetailMarginBottom
        txtLeftMargin.Text = m_dDetailMarginLeft
        txtRightMargin.Text = m_dDetailMarginRight

        cmbDetailOrder.Items.Clear()
        cmbDetailOrder.Items.Add("Upper Left to Lower Right")
        cmbDetailOrder.Items.Add("Upper Right to Lower Left")
        cmbDetailOrder.Items.Add("Lower Left to Upper Right")
        cmbDetailOrder.Items.Add("Lower Right to Upper Left")

        ' The stored order option must likewise be between 0 and 3, to index these four entries.
        cmbDetailOrder.Text = cmbDetailOrder.Items(m_lDetailOrderOption).ToString
        cmbDetailOrder.SelectedIndex = m_lDetailOrderOption

        If m_bDetailOrderAcrossFirst = True Then
            optDetailOrderAcross.Checked = True
        Else
            optDetailOrderUp.Checked = True
        End If

        ' Values other than 0 or 1 leave both extent options as they were.
        If m_lScaleOption = 0 Then
            optExtentAutomatic.Checked = True
        ElseIf m_lScaleOption = 1 Then
            OptExtentFixed.Checked = True
        End If

        cmbMarginType.Items.Clear()
        cmbMarginType.Items.Add("Percent")
        cmbMarginType.Items.Add("Map Units")

        ' The margin type is stored as display text, not as an index, so it is restored through
        ' Text. It must match "Percent" or "Map Units" to show as a list choice.
        cmbMarginType.Text = m_sScaleMarginType
        txtMarginDistance.Text = m_dScaleMarginDistance
        txtRounding.Text = m_dScaleRounding
        txtFixedScale.Text = m_dScaleFixedScale

        'populate Layers Tab
        If m_lLayersOption = 0 Then
            optUseAllLayers.Checked = True
        ElseIf m_lLayersOption = 1 Then
            optUseSelectedLayers.Checked = True
        End If

        tvwLayers.Nodes.Clear()

        ' The layer tree is built only when the data frame was found, because its layers come from
        ' m_pDataFrame.
        If bFound Then
            PopulateLayersTreeViews()
        End If

        'get the selected layers from the property set
        Dim sNames As Object
        Dim bStates As Object
        Dim j As Long
        Dim bState As Boolean
        Dim sLayerName As String
        Dim pNode As TreeNode

        ' Restores check states only when the stored detail layer exists. Each stored name is
        ' looked up by node key across the whole tree.
        If bLayerFound Then
            If m_pSelectedLayers.Count > 0 Then

                ' Returns two parallel arrays: names in sNames and check states in bStates, with
                ' matching positions.
                Call m_pSelectedLayers.GetAllProperties(sNames, bStates)

                For j = 0 To m_pSelectedLayers.Count - 1

                    sLayerName = sNames(j)
                    bState = bStates(j)

                    ' When Find matches no node it returns an empty array, and indexing it raises
                    ' an error. Resume Next skips that error, so pNode stays Nothing and that
                    ' stored name is ignored.
                    On Error Resume Next
                    pNode = Nothing
                    pNode = tvwLayers.Nodes.Find(sLayerName, True)(0)

                    If Not pNode Is Nothing Then
                        pNode.Checked = bState
                    End If

                Next
            End If
        End If

        If m_bTurnOnLayers = True Then
            chkTurnLayersOn.CheckState = Windows.Forms.CheckState.Checked
        Else
            chkTurnLayersOn.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        ' All three options are set explicitly, so the one stored value fully decides the
        ' new-layer behaviour. Values outside 0 to 2 leave the options unchanged.
        If m_iNewLayerOption = 0 Then
            optNewLayersIgnore.Checked = True
            optNewLayersOff.Checked = False
            optNewLayersOn.Checked = False
        ElseIf m_iNewLayerOption = 1 Then
            optNewLayersIgnore.Checked = False
            optNewLayersOff.Checked = True
            optNewLayersOn.Checked = False
        ElseIf m_iNewLayerOption = 2 Then
            optNewLayersIgnore.Checked = False
            optNewLayersOff.Checked = False
            optNewLayersOn.Checked = True
        End If

        If m_bAddTitle = True Then
            chkTitleDetail.CheckState = Windows.Forms.CheckState.Checked
        Else
            chkTitleDetail.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        txtTitleText.Text = m_sTitleExpression

        'make a copy of the symbol so if we need to change it, we don't do the actual one until we apply
        Dim pTmpObj As IClone
        pTmpObj = m_pTitleFontSymbol
        m_pTmpTitleFontSymbol = pTmpObj.Clone
        ' Renders the working copy of the symbol as a preview, sized to the picture box's client
        ' area.
        picTitleSymbol.Image = ImageFromSymbol(m_pTmpTitleFontSymbol, picTitleSymbol.ClientRectangle.Width, picTitleSymbol.ClientRectangle.Height)

        ' Positions 0 to 3 map to top, bottom, left and right. Each branch sets all four options
        ' so that exactly one is checked.
        If m_lTitlePositionOption = 0 Then
            optTitleTop.Checked = True
            optTitleBottom.Checked = False
            optTitleLeft.Checked = False
            optTitleRight.Checked = False
        ElseIf m_lTitlePositionOption = 1 Then
            optTitleTop.Checked = False
            optTitleBottom.Checked = True
            optTitleLeft.Checked = False
            optTitleRight.Checked = False
        ElseIf m_lTitlePositionOption = 2 Then
            optTitleTop.Checked = False
            optTitleBottom.Checked = False
            optTitleLeft.Checked = True
            optTitleRight.Checked = False
        ElseIf m_lTitlePositionOption = 3 Then
            optTitleTop.Checked = False
            optTitleBottom.Checked = False
            optTitleLeft.Checked = False
            optTitleRight.Checked = True
        End If

        txtTitleDistance.Text = m_dTitleOffset
        txtTitleRotation.Value = m_dTitleRotation

        If m_bAllowFrameExpansion = True Then
            chkAllowFrameExpansion.CheckState = Windows.Forms.CheckState.Checked
        Else
            chkAllowFrameExpansion.CheckState = Windows.Forms.CheckState.Unchecked
        End If

        ' Tabs 1 to 3 depend on a valid data frame and layer, so they stay disabled until both are
        ' found. Tab 0 stays usable so the user can choose them.
        If m_bValidDataFrame = False Or m_bValidLayer = False Then
            SSTabDetailFrameProperties.TabPages.Item(1).Enabled = False
            SSTabDetailFrameProperties.TabPages.Item(2).Enabled = False
            SSTabDetailFrameProperties.TabPages.Item(3).Enabled = False
        Else
            SSTabDetailFrameProperties.TabPages.Item(1).Enabled = True
            SSTabDetailFrameProperties.TabPages.Item(2).Enabled = True
            SSTabDetailFrameProperties.TabPages.Item(3).Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds every stored key from the current control values. Each call writes a brand-new
    ''' selected-layers set, so nothing from the earlier set survives.
    ''' </summary>
    Private Sub UpdateProperties()
        If m_bInitializing Then
            Exit Sub
        End If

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
        Dim dScaleRounding As Double
        Dim dScaleMinimum As Double
        Dim dScaleMaximum As Double
        Dim lLayersOption As Integer
        Dim pSelectedLayers As IPropertySet
        Dim bTurnOnLayers As Boolean
        Dim iNewLayerOption As Short
        Dim bAddTitle As Boolean
        Dim sTitleExpression As String
        Dim pTitleFontSymbol As ISimpleTextSymbol
        Dim lTitlePositionOption As Object
        Dim dTitleOffset As Double
        Dim dTitleRotation As Double
        Dim lDetailOrderOption As Double
        Dim bDetailOrderAcrossFirst As Boolean
        Dim bAllowFrameExpansion As Boolean
        Dim bCanDrawDetailFrame As Boolean

        Dim i As Object
        Dim pNode As TreeNode
        Dim sName As String
        Dim bState As Boolean
        Dim pTmpClone As IClone
        Dim pCollection As Collection

        ' The combo text is stored as it is, so choosing "<None>" stores the literal placeholder
        ' text.
        sDataFrameName = cmbDataFrame.Text
        sLayerName = cmbDetailLayer.Text
        lSelectionOption = cmbSelectionOptions.SelectedIndex

        ' Non-numeric size text falls back to 2, and non-numeric margin text falls back to 0.1.
        ' For example, a height of "abc" is stored as 2.
        If IsNumeric(txtDetailHeight.Text) Then
            dDetailHeight = CDbl(txtDetailHeight.Text)
        Else
            dDetailHeight = 2
        End If

        If IsNumeric(txtDetailWidth.Text) Then
            dDetailWidth = CDbl(txtDetailWidth.Text)
        Else
            dDetailWidth = 2
        End If

        If IsNumeric(txtTopMargin.Text) Then
            dDetailMarginTop = CDbl(txtTopMargin.Text)
        Else
            dDetailMarginTop = 0.1
        End If

        If IsNumeric(txtBottomMargin.Text) Then
            dDetailMarginBottom = CDbl(txtBottomMargin.Text)
        Else
            dDetailMarginBottom = 0.1
        End If

        If IsNumeric(txtLeftMargin.Text) Then
            dDetailMarginLeft = CDbl(txtLeftMargin.Text)
        Else
            dDetailMarginLeft = 0.1
        End If

        If IsNumeric(txtRightMargin.Text) Then
            dDetailMarginRight = CDbl(txtRightMargin.Text)
        Else
            dDetailMarginRight = 0.1
        End If

        lDetailOrderOption = cmbDetailOrder.SelectedIndex
        bDetailOrderAcrossFirst = optDetailOrderAcross.Checked

        If optExtentAutomatic.Checked Then
            lScaleOption = 0
        ElseIf OptExtentFixed.Checked Then
            lScaleOption = 1
        End If

        sScaleMarginType = cmbMarginType.Text

        ' Margin distance and fixed scale have no fallback. Non-numeric text leaves them at the
        ' Double default of 0.
        If IsNumeric(txtMarginDistance.Text) Then
            dScaleMarginDistance = CDbl(txtMarginDistance.Text)
        End If

        If IsNumeric(txtFixedScale.Text) Then
            dScaleFixedScale = CDbl(txtFixedScale.Text)
        End If

        If IsNumeric(txtRounding.Text) Then
            dScaleRounding = CDbl(txtRounding.Text)
        Else
            dScaleRounding = 0
        End If

        ' Minimum and maximum scale are always written as 0, replacing any stored values.
        dScaleMinimum = 0
        dScaleMaximum = 0

        If optUseAllLayers.Checked Then
            lLayersOption = 0
        ElseIf optUseSelectedLayers.Checked Then
            lLayersOption = 1
        End If

        pSelectedLayers = New PropertySet

        ' The nodes come flattened from the tree into a 1-based Collection, so nested layers are
        ' recorded too. Each node's Name key is the lookup that PopulateForm uses with Find.
        pCollection = MakeNodeCollection(tvwLayers.Nodes)

        For i = 1 To pCollection.Count
            pNode = pCollection.Item(i)
            sName = pNode.Name
            bState = pNode.Checked
            pSelectedLayers.SetProperty(sName, bState)
        Next

        bTurnOnLayers = chkTurnLayersOn.CheckState = Windows.Forms.CheckState.Checked

        If optNewLayersIgnore.Checked = True Then
            iNewLayerOption = 0
        ElseIf optNewLayersOff.Checked = True Then
            iNewLayerOption = 1
        ElseIf optNewLayersOn.Checked = True Then
            iNewLayerOption = 2
        End If

        bAddTitle = chkTitleDetail.CheckState = Windows.Forms.CheckState.Checked
        sTitleExpression = txtTitleText.Text

        ' Cloned again so the stored symbol stays separate from the page's working copy, which can
        ' still be edited after this call.
        pTmpClone = m_pTmpTitleFontSymbol
        pTitleFontSymbol = pTmpClone.Clone

        If optTitleTop.Checked Then
            lTitlePositionOption = 0
        ElseIf optTitleBottom.Checked Then
            lTitlePositionOption = 1
        ElseIf optTitleLeft.Checked Then
            lTitlePositionOption = 2
        ElseIf optTitleRight.Checked Then
            lTitlePositionOption = 3
        End If

        If IsNumeric(txtTitleDistance.Text) Then
            dTitleOffset = CDbl(txtTitleDistance.Text)
        Else
            dTitleOffset = 0
        End If

        ' Numeric text is checked first, but the number is taken from the control's Value.
        If IsNumeric(txtTitleRotation.Text) Then
            dTitleRotation = Convert.ToDouble(txtTitleRotation.Value)
        Else
            dTitleRotation = 0
        End If

        bAllowFrameExpansion = chkAllowFrameExpansion.CheckState = Windows.Forms.CheckState.Checked

        ' The frame is marked drawable only when the data frame, layer and sizing flags are all
        ' True.
        If m_bValidDataFrame = True And m_bValidLayer = True And m_bValidSizing = True Then
            bCanDrawDetailFrame = True
        Else
            bCanDrawDetailFrame = False
        End If

        'set these into the element's key
        m_DetailFrameProperties.SetProperty("DataFrameName", sDataFrameName)
        m_DetailFrameProperties.SetProperty("LayerName", sLayerName)
        m_DetailFrameProperties.SetProperty("SelectionOption", lSelectionOption)
        m_DetailFrameProperties.SetProperty("DetailHeight", dDetailHeight)
        m_DetailFrameProperties.SetProperty("DetailWidth", dDetailWidth)
        m_DetailFrameProperties.SetProperty("DetailMarginTop", dDetailMarginTop)
        m_DetailFrameProperties.SetProperty("DetailMarginBottom", dDetailMarginBottom)
        m_DetailFrameProperties.SetProperty("DetailMarginLeft", dDetailMarginLeft)
        m_DetailFrameProperties.SetProperty("DetailMarginRight", dDetailMarginRight)
        m_DetailFrameProperties.SetProperty("ScaleOption", lScaleOption)
        m_DetailFrameProperties.SetProperty("ScaleMarginType", sScaleMarginType)
        m_DetailFrameProperties.SetProperty("ScaleMarginDistance", dScaleMarginDistance)
        m_DetailFrameProperties.SetProperty("ScaleFixedScale", dScaleFixedScale)
        m_DetailFrameProperties.SetProperty("ScaleRounding", dScaleRounding)
        m_DetailFrameProperties.SetProperty("ScaleMinimum", dScaleMinimum)
        m_DetailFrameProperties.SetProperty("ScaleMaximum", dScaleMaximum)
        m_DetailFrameProperties.SetProperty("LayersOption", lLayersOption)
        m_DetailFrameProperties.SetProperty("SelectedLayers", pSelectedLayers)
        m_DetailFrameProperties.SetProperty("TurnOnLayers", bTurnOnLayers)
        m_DetailFrameProperties.SetProperty("NewLayerOption", iNewLayerOption)
        m_DetailFrameProperties.SetProperty("AddTitle", bAddTitle)
        m_DetailFrameProperties.SetProperty("TitleExpression", sTitleExpression)
        m_DetailFrameProperties.SetProperty("TitleFontSymbol", pTitleFontSymbol)
        m_DetailFrameProperties.SetProperty("TitlePositionOption", lTitlePositionOption)
        m_DetailFrameProperties.SetProperty("TitleOffset", dTitleOffset)
        m_DetailFrameProperties.SetProperty("TitleRotation", dTitleRotation)
        m_DetailFrameProperties.SetProperty("DetailOrderOption", lDetailOrderOption)
        m_DetailFrameProperties.SetProperty("DetailOrderAcrossFirst", bDetailOrderAcrossFirst)
        m_DetailFrameProperties.SetProperty("AllowFrameExpansion", bAllowFrameExpansion)
        m_DetailFrameProperties.SetProperty("CanDrawDetailFrame", bCanDrawDetailFrame)
        ' Version is always written as 1, whatever value was read on activation.
        m_DetailFrameProperties.SetProperty("Version", 1)

        Dim pFrameElm As IFrameElement
        ' The detail frame element is used through IFrameElement to reach its DraftMode setting.
        pFrameElm = m_DetailFrameElement
        'return to non-draft mode Next redraw
        pFrameElm.DraftMode = False

        'mark the dirty flag
        m_dirtyFlag = True

        ' PageChanged is called only when a page site has been supplied. Without one, only the
        ' dirty flag records the change.
        If m_pageSite Is Nothing = False Then
            'tell the page site that the properties have changed so it can enable the Apply button
            m_pageSite.PageChanged()
        End If
    End Sub

#End Region

End Class
