' Fills and responds to the detail-frame property page's lists. It gathers the page layout's map
' frames, lists the feature layers of the chosen data frame in a combo box, and mirrors that
' frame's layer hierarchy in a checkable tree keyed by each layer's unique ID. Choosing a data
' frame drives the chain: IDs are given to layers first, then the layer combo and tree are
' rebuilt, and a previously chosen detail layer is reselected by name. Nearly every control
' handler routes into UpdateProperties, but only while m_bInitializing is False; that shared flag
' mutes handlers during changes made in code. Tabs 1 to 3 are enabled only when both a data frame
' and a detail layer are valid.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DisplayUI
Imports telsaza.Arcgis.MLCMapSeries
Imports telsaza.Arcgis.MLCThemes
Imports telsaza.Arcgis.MLCExpressions
Imports telsaza.Common
Imports telsaza.Arcgis.MLCLocator
Imports telsaza.Arcgis.MLCKey.MLCKey

Partial Public Class DetailFramePropertyPage
	Inherits System.Windows.Forms.UserControl
	Implements ESRI.ArcGIS.Framework.IComPropertyPage

#Region "Private Methods"

    ''' <summary>
    ''' Flattens the tree into a Collection in pre-order, each parent before its children. For
    ''' example, root A with child B and grandchild C gives A, B, C. The nested loops reach six
    ''' levels, the given nodes plus five below them; nodes deeper than that are not added.
    ''' </summary>
    Private Function MakeNodeCollection(ByVal Nodes As TreeNodeCollection) As Collection
        Dim oNode As TreeNode
        Dim oRetCol As New Collection
        For Each oNode In Nodes
            oRetCol.Add(oNode)
            For Each oNewNode As TreeNode In oNode.Nodes
                oRetCol.Add(oNewNode)
                For Each oNewNode2 As TreeNode In oNewNode.Nodes
                    oRetCol.Add(oNewNode2)
                    For Each oNewNode3 As TreeNode In oNewNode2.Nodes
                        oRetCol.Add(oNewNode3)
                        For Each oNewNode4 As TreeNode In oNewNode3.Nodes
                            oRetCol.Add(oNewNode4)
                            For Each oNewNode5 As TreeNode In oNewNode4.Nodes
                                oRetCol.Add(oNewNode5)
                            Next
                        Next
                    Next
                Next
            Next
        Next
        Return oRetCol
    End Function

    ''' <summary>
    ''' Rebuilds tvwLayers from the current data frame's map. Each top-level layer with a unique ID
    ''' becomes a root node whose key is that ID and whose text is the layer name, and group layers
    ''' recurse through PopulateGroupLayerLayers. Layers without an ID are left out, so
    ''' UniqueLayerIdentifiers has to run first. Setting Checked raises AfterCheck, which calls
    ''' UpdateProperties unless m_bInitializing is set.
    ''' </summary>
    Private Sub PopulateLayersTreeViews()

        Dim i As Object
        Dim pLayer As ESRI.ArcGIS.Carto.ILayer
        Dim oNode As TreeNode
        Dim kidNode As TreeNode
        Dim kidNode2 As TreeNode
        Dim kidNode3 As TreeNode
        Dim kidNode4 As TreeNode
        Dim kidNode5 As TreeNode
        Dim pMap As IMap = m_pDataFrame.Map

        tvwLayers.Nodes.Clear()
        For i = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(i)
            If Len(General_Functions.GetUniqueLayerID(pLayer)) > 0 Then
                'Only deal with this layer if it has a unique ID - otherwise it is not valid
                tvwLayers.Nodes.Add(General_Functions.GetUniqueLayerID(pLayer), pLayer.Name)
                ' m_iNewLayerOption picks the initial check state: 0 copies the layer's current
                ' visibility, 1 unchecks and 2 checks. Any other value leaves the node at its
                ' default unchecked state.
                Select Case m_iNewLayerOption
                    Case 0          'esrToggle_NoChange
                        tvwLayers.Nodes.Item(General_Functions.GetUniqueLayerID(pLayer)).Checked = pLayer.Visible
                    Case 1          'esrToggle_TurnNewLayersOff
                        tvwLayers.Nodes.Item(General_Functions.GetUniqueLayerID(pLayer)).Checked = False
                    Case 2          'esrToggle_TurnNewLayersOn
                        tvwLayers.Nodes.Item(General_Functions.GetUniqueLayerID(pLayer)).Checked = True
                End Select
                ' Children are added only after the parent node exists, because
                ' PopulateGroupLayerLayers looks the parent up by this key.
                If TypeOf pLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                    PopulateGroupLayerLayers(pLayer, General_Functions.GetUniqueLayerID(pLayer))
                End If
            End If
        Next i

        ' Expands the first six levels so nested group layers show without clicking; deeper nodes
        ' stay collapsed.
        For Each oNode In tvwLayers.Nodes
            oNode.Expand()
            For Each kidNode In oNode.Nodes
                kidNode.Expand()
                For Each kidNode2 In kidNode.Nodes
                    kidNode2.Expand()
                    For Each kidNode3 In kidNode2.Nodes
                        kidNode3.Expand()
                        For Each kidNode4 In kidNode3.Nodes
                            kidNode4.Expand()
                            For Each kidNode5 In kidNode4.Nodes
                                kidNode5.Expand()
                            Next
                        Next
                    Next
                Next
            Next
        Next

        ' Scrolls back to the first root node; skipped when the map had no layers with IDs.
        If tvwLayers.Nodes.Count > 0 Then
            tvwLayers.Nodes.Item(0).EnsureVisible()
        End If

    End Sub

    ''' <summary>
    ''' Adds the sublayers of a group layer under the node whose key is BaseKey, recursing for
    ''' nested group layers. Nodes.Find searches the whole tree and the first match is used. The
    ''' parent must therefore already be present, since Find returns an empty array otherwise. If
    ''' two nodes share a key, the first one found receives the children.
    ''' </summary>
    Private Sub PopulateGroupLayerLayers(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer, ByRef BaseKey As String)

        Dim pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer
        pCompLayer = pLayer
        Dim index As Object
        Dim pSubLayer As ILayer

        For index = 0 To pCompLayer.Count - 1
            pSubLayer = pCompLayer.Layer(index)
            If Len(General_Functions.GetUniqueLayerID(pSubLayer)) > 0 Then
                'Only deal with this layer if it has a unique ID
                tvwLayers.Nodes.Find(BaseKey, True)(0).Nodes.Add(General_Functions.GetUniqueLayerID(pSubLayer), pSubLayer.Name)
                ' Same check-state rule as for top-level layers; the new node is found again by
                ' its own key so its Checked can be set.
                Select Case m_iNewLayerOption
                    Case 0          'esrToggle_NoChange
                        tvwLayers.Nodes.Find(General_Functions.GetUniqueLayerID(pSubLayer), True)(0).Checked = pSubLayer.Visible
                    Case 1          'esrToggle_TurnNewLayersOff
                        tvwLayers.Nodes.Find(General_Functions.GetUniqueLayerID(pSubLayer), True)(0).Checked = False
                    Case 2          'esrToggle_TurnNewLayersOn
                        tvwLayers.Nodes.Find(General_Functions.GetUniqueLayerID(pSubLayer), True)(0).Checked = True
                End Select
                If TypeOf pSubLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                    PopulateGroupLayerLayers(pSubLayer, General_Functions.GetUniqueLayerID(pSubLayer))
                End If
            End If
        Next index

    End Sub

    ''' <summary>
    ''' Adds a valid feature layer to the detail-layer combo and to m_pDetailLayers in the same
    ''' order; other layer types and invalid layers are ignored. When reached from
    ''' cmbDataFrame_SelectedIndexChanged, the combo already holds &lt;None&gt; at index 0, so combo
    ''' index n is the nth layer added to m_pDetailLayers.
    ''' </summary>
    Private Sub AddLayerToLists(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer)
        If Not pLayer.Valid Then
            Exit Sub
        End If

        If TypeOf pLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            cmbDetailLayer.Items.Add(pLayer.Name)
            m_pDetailLayers.Add(pLayer)
        End If

    End Sub

    ''' <summary>
    ''' Walks a composite layer depth-first and passes each valid non-composite sublayer to
    ''' AddLayerToLists. Feature layers inside nested groups therefore reach the combo, while the
    ''' group layers themselves do not. An invalid composite layer is skipped together with
    ''' everything inside it.
    ''' </summary>
    Private Sub GetCompositeLayerLayers(ByRef pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer)

        Dim iLay As Integer
        For iLay = 0 To pCompLayer.Count - 1
            If pCompLayer.Layer(iLay).Valid Then
                If TypeOf pCompLayer.Layer(iLay) Is ESRI.ArcGIS.Carto.ICompositeLayer Then
                    GetCompositeLayerLayers(pCompLayer.Layer(iLay))
                Else ' Layer is not a composite layer
                    AddLayerToLists(pCompLayer.Layer(iLay))
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Collects into m_pMapSeriesFrames the map frames that m_pMapSeriesManager reports as map
    ''' series frames able to draw pages. It checks top-level elements and the direct members of
    ''' enumerable or group elements. Map frames inside a group nested within another group are not
    ''' reached.
    ''' </summary>
    Private Sub GetMapSeriesFrames(ByRef PageLayout As IPageLayout)

        Dim pGraphicsContainer As ESRI.ArcGIS.Carto.IGraphicsContainer
        Dim pGroupElement As ESRI.ArcGIS.Carto.IGroupElement
        Dim pEnumElement As ESRI.ArcGIS.Carto.IEnumElement
        Dim pElement As ESRI.ArcGIS.Carto.IElement
        Dim pNEElement As ESRI.ArcGIS.Carto.IElement
        Dim pMapFrame As ESRI.ArcGIS.Carto.IMapFrame
        Dim index As Object
        pGraphicsContainer = PageLayout
        ' Reset puts the container's cursor back at the first element, so the walk covers the
        ' whole layout on every call.
        pGraphicsContainer.Reset()
        pElement = pGraphicsContainer.Next

        Do Until pElement Is Nothing
            If TypeOf pElement Is ESRI.ArcGIS.Carto.IMapFrame Then
                pMapFrame = pElement
                If m_pMapSeriesManager.IsMapSeriesFrame(pMapFrame) Then
                    If m_pMapSeriesManager.CanDrawPages(pMapFrame) Then
                        m_pMapSeriesFrames.Add(pMapFrame)
                    End If
                End If
            ElseIf TypeOf pElement Is ESRI.ArcGIS.Carto.IEnumElement Then
                pEnumElement = pElement
                ' Members of an enumerable element are read with Reset and Next until Next returns
                ' Nothing.
                pEnumElement.Reset()
                pNEElement = pEnumElement.Next
                Do Until pNEElement Is Nothing
                    If TypeOf pNEElement Is ESRI.ArcGIS.Carto.IMapFrame Then
                        pMapFrame = pNEElement
                        If m_pMapSeriesManager.IsMapSeriesFrame(pMapFrame) Then
                            If m_pMapSeriesManager.CanDrawPages(pMapFrame) Then
                                m_pMapSeriesFrames.Add(pMapFrame)
                            End If
                        End If
                    End If
                    pNEElement = pEnumElement.Next
                Loop
            ElseIf TypeOf pElement Is ESRI.ArcGIS.Carto.IGroupElement Then
                ' Members of a group element are read by index, one level deep only.
                pGroupElement = pElement
                For index = 0 To pGroupElement.ElementCount - 1
                    pNEElement = pGroupElement.Element(index)
                    If TypeOf pNEElement Is ESRI.ArcGIS.Carto.IMapFrame Then
                        pMapFrame = pNEElement
                        If m_pMapSeriesManager.IsMapSeriesFrame(pMapFrame) Then
                            If m_pMapSeriesManager.CanDrawPages(pMapFrame) Then
                                m_pMapSeriesFrames.Add(pMapFrame)
                            End If
                        End If
                    End If
                Next index
            End If
            pElement = pGraphicsContainer.Next
        Loop
    End Sub

    ''' <summary>
    ''' Same walk as GetMapSeriesFrames, but keeps every map frame found, in layout order, with no
    ''' map series test. That order matters because cmbDataFrame_SelectedIndexChanged reads
    ''' m_pDataFrames by the combo's SelectedIndex, so the combo entries must be filled to match
    ''' this list.
    ''' </summary>
    Private Sub GetDataFrames(ByRef PageLayout As IPageLayout)

        Dim pGraphicsContainer As ESRI.ArcGIS.Carto.IGraphicsContainer
        Dim pGroupElement As ESRI.ArcGIS.Carto.IGroupElement
        Dim pEnumElement As ESRI.ArcGIS.Carto.IEnumElement
        Dim pElement As ESRI.ArcGIS.Carto.IElement
        Dim pNEElement As ESRI.ArcGIS.Carto.IElement
        Dim pMapFrame As ESRI.ArcGIS.Carto.IMapFrame
        Dim index As Object
        pGraphicsContainer = PageLayout
        pGraphicsContainer.Reset()
        pElement = pGraphicsContainer.Next

        Do Until pElement Is Nothing
            If TypeOf pElement Is ESRI.ArcGIS.Carto.IMapFrame Then
                pMapFrame = pElement
                m_pDataFrames.Add(pMapFrame)
            ElseIf TypeOf pElement Is ESRI.ArcGIS.Carto.IEnumElement Then
                pEnumElement = pElement
                pEnumElement.Reset()
                pNEElement = pEnumElement.Next
                Do Until pNEElement Is Nothing
                    If TypeOf pNEElement Is ESRI.ArcGIS.Carto.IMapFrame Then
                        pMapFrame = pNEElement
                        m_pDataFrames.Add(pMapFrame)
                    End If
                    pNEElement = pEnumElement.Next
                Loop
            ElseIf TypeOf pElement Is ESRI.ArcGIS.Carto.IGroupElement Then
                pGroupElement = pElement
                For index = 0 To pGroupElement.ElementCount - 1
                    pNEElement = pGroupElement.Element(index)
                    If TypeOf pNEElement Is ESRI.ArcGIS.Carto.IMapFrame Then
                        pMapFrame = pNEElement
                        m_pDataFrames.Add(pMapFrame)
                    End If
                Next index
            End If
            pElement = pGraphicsContainer.Next
        Loop

    End Sub

#End Region

#Region "Control Events"
    ''' <summary>
    ''' Rebuilds everything that depends on the data frame: the detail-layer combo, m_pDetailLayers
    ''' and the layer tree. It then re-checks which tabs are usable and pushes the result through
    ''' UpdateProperties. m_sLayerName is kept across the change, so the same detail layer can be
    ''' reselected if the new frame has one of that name.
    ''' </summary>
    Private Sub cmbDataFrame_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDataFrame.SelectedIndexChanged
        If Me.m_bInitializing Then Exit Sub

        Dim strLayerName As String

        ' Guarded so that clearing the layer combo does not overwrite m_sLayerName, which the
        ' data-frame change below compares against.
        m_bInitializing = True
        cmbDetailLayer.Items.Clear()
        cmbDetailLayer.Items.Add("<None>")
        cmbDetailLayer.Text = "<None>"
        m_bInitializing = False
        ' The tree is cleared even when <None> is chosen, so no layers stay listed for a missing
        ' frame.
        tvwLayers.Nodes.Clear()

        m_sDataFrameName = cmbDataFrame.Text

        If cmbDataFrame.Text <> "<None>" Then
            m_bValidDataFrame = True
			' A fresh Collection keeps layers of the previous frame out of the list.
			m_pDetailLayers = New Collection
			' SelectedIndex is used as it stands to read m_pDataFrames, so the combo's item order
			' and the Item indexing of m_pDataFrames must line up.
			m_pDataFrame = m_pDataFrames.Item(cmbDataFrame.SelectedIndex)
            ' IDs are given out before the tree is built, because PopulateLayersTreeViews skips
            ' layers without one and uses the ID as the node key.
            UniqueLayerIdentifiers()

			' Top-level feature layers are added directly and composite layers are descended into.
			' The Else branch reaches AddLayerToLists, which adds only feature layers, so those
			' other layers are not listed.
			For i As Integer = 0 To m_pDataFrame.Map.LayerCount - 1
				If TypeOf m_pDataFrame.Map.Layer(i) Is IFeatureLayer Then
					AddLayerToLists(m_pDataFrame.Map.Layer(i))
				ElseIf TypeOf m_pDataFrame.Map.Layer(i) Is ICompositeLayer Then
					GetCompositeLayerLayers(m_pDataFrame.Map.Layer(i))
				Else
					AddLayerToLists(m_pDataFrame.Map.Layer(i))
				End If
			Next

            ' Runs with m_bInitializing False, so each node's Checked assignment raises AfterCheck
            ' and with it UpdateProperties.
            PopulateLayersTreeViews()
            Dim blnValidDetailLayer As Boolean = False
            ' Reselects the stored detail layer by name. If several layers share that name the
            ' loop keeps going and the last match wins; for example, two layers named Parcels
            ' leave the second one selected. No match leaves <None> shown and m_bValidLayer False.
            If m_sLayerName <> "<None>" Then
				For i2 As Integer = 0 To cmbDetailLayer.Items.Count - 1
                    strLayerName = cmbDetailLayer.Items.Item(i2).ToString
                    If strLayerName = m_sLayerName Then
                        blnValidDetailLayer = True
                        cmbDetailLayer.Text = strLayerName
                    End If
				Next
				m_bValidLayer = blnValidDetailLayer

            Else
                m_bValidLayer = False
            End If

        Else
            m_bValidDataFrame = False

        End If

        ' Tab 0 is never touched here; tabs 1 to 3 need both a data frame and a detail layer.
        ' Choosing <None> for the frame leaves m_bValidLayer as it was, but the Or still disables
        ' those tabs.
        If Me.m_bValidDataFrame = False Or Me.m_bValidLayer = False Then
            SSTabDetailFrameProperties.TabPages(1).Enabled = False
            SSTabDetailFrameProperties.TabPages(2).Enabled = False
            SSTabDetailFrameProperties.TabPages(3).Enabled = False
        Else
            SSTabDetailFrameProperties.TabPages(1).Enabled = True
            SSTabDetailFrameProperties.TabPages(2).Enabled = True
            SSTabDetailFrameProperties.TabPages(3).Enabled = True
        End If

        UpdateProperties()

    End Sub
    ''' <summary>
    ''' Records the chosen detail layer name, including &lt;None&gt;. Once &lt;None&gt; is picked, a
    ''' later data frame change will not bring back an earlier layer. The same tab rule as in the
    ''' data frame handler then applies.
    ''' </summary>
    Private Sub cmbDetailLayer_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDetailLayer.SelectedIndexChanged
        If m_bInitializing Then Exit Sub

        m_sLayerName = cmbDetailLayer.Text

        If cmbDetailLayer.Text <> "<None>" Then
            m_bValidLayer = True
            m_sLayerName = cmbDetailLayer.Text

        Else
            m_bValidLayer = False

        End If

        If Me.m_bValidDataFrame = False Or Me.m_bValidLayer = False Then
            SSTabDetailFrameProperties.TabPages(1).Enabled = False
            SSTabDetailFrameProperties.TabPages(2).Enabled = False
            SSTabDetailFrameProperties.TabPages(3).Enabled = False

        Else
            SSTabDetailFrameProperties.TabPages(1).Enabled = True
            SSTabDetailFrameProperties.TabPages(2).Enabled = True
            SSTabDetailFrameProperties.TabPages(3).Enabled = True

        End If

        UpdateProperties()

    End Sub

    ''' <summary>
    ''' Like most handlers below, it does nothing while m_bInitializing is True, so controls can be
    ''' filled in code without each change calling UpdateProperties.
    ''' </summary>
    Private Sub cmbSelectionOptions_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbSelectionOptions.SelectedIndexChanged
        If Me.m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    ''' <summary>
    ''' Gives each layer of the current data frame, including layers nested in group layers, a
    ''' unique ID when GetUniqueLayerID returns an empty string; layers that already have one keep
    ''' it. Only IGroupLayer children are visited, the same set the tree builder walks, so each
    ''' layer the tree looks up has a key.
    ''' </summary>
    Private Sub UniqueLayerIdentifiers()
        Dim i As Object
        Dim pLayer As ESRI.ArcGIS.Carto.ILayer

        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMap = m_pDataFrame.Map
        For i = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(i)
            If Len(General_Functions.GetUniqueLayerID(pLayer)) <= 0 Then
                General_Functions.SetUniqueLayerID(pLayer)
            End If
            If TypeOf pLayer Is IGroupLayer Then
                UniqueGroupLayerIdentifiers(pLayer)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Recursive step of UniqueLayerIdentifiers for one group layer. The assignment to
    ''' ICompositeLayer relies on callers passing only group layers, as both callers here do.
    ''' </summary>
    Private Sub UniqueGroupLayerIdentifiers(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer)
        Dim pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer
        pCompLayer = pLayer
        Dim index As Object
        Dim pSubLayer As ILayer

        For index = 0 To pCompLayer.Count - 1
            pSubLayer = pCompLayer.Layer(index)
            If Len(General_Functions.GetUniqueLayerID(pSubLayer)) <= 0 Then
                General_Functions.SetUniqueLayerID(pSubLayer)
            End If
            If TypeOf pSubLayer Is ESRI.ArcGIS.Carto.IGroupLayer Then
                UniqueGroupLayerIdentifiers(pSubLayer)
            End If
        Next index

    End Sub


    ''' <summary>
    ''' Each edit, even a partial number while typing, goes straight to UpdateProperties.
    ''' </summary>
    Private Sub txtDetailHeight_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDetailHeight.TextChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub txtDetailWidth_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDetailWidth.TextChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub txtTopMargin_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTopMargin.TextChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub txtBottomMargin_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtBottomMargin.TextChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub txtLeftMargin_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtLeftMargin.TextChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub txtRightMargin_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtRightMargin.TextChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub cmbDetailOrder_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbDetailOrder.SelectedIndexChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub optDetailOrderAcross_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optDetailOrderAcross.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub optDetailOrderUp_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optDetailOrderUp.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub optExtentAutomatic_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optExtentAutomatic.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub OptExtentFixed_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OptExtentFixed.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub txtMarginDistance_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtMarginDistance.TextChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub
 
    Private Sub cmbMarginType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbMarginType.SelectedIndexChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub
 
    Private Sub txtRounding_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtRounding.TextChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub txtFixedScale_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFixedScale.TextChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub optUseAllLayers_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optUseAllLayers.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub optUseSelectedLayers_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optUseSelectedLayers.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    ''' <summary>
    ''' AfterCheck also fires when Checked is set in code, so tree rebuilds reach this handler and
    ''' call UpdateProperties unless m_bInitializing is set.
    ''' </summary>
    Private Sub tvwLayers_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvwLayers.AfterCheck
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub chkTurnLayersOn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkTurnLayersOn.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub optNewLayersIgnore_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optNewLayersIgnore.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub optNewLayersOff_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optNewLayersOff.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub optNewLayersOn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optNewLayersOn.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub chkTitleDetail_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkTitleDetail.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    ''' <summary>
    ''' A click on the title text box opens the same editor as the button, but only while the button
    ''' is enabled, so disabling cmdTitleText also blocks this path.
    ''' </summary>
    Private Sub txtTitleText_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtTitleText.MouseClick
        If cmdTitleText.Enabled = True Then
            cmdTitleText_Click(cmdTitleText, New System.EventArgs())
        End If
    End Sub

    Private Sub txtTitleText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTitleText.TextChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    ''' <summary>
    ''' Clicking the preview picture acts as the properties button, under the same enabled check.
    ''' </summary>
    Private Sub picTitleSymbol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picTitleSymbol.Click
        If cmdTitleProps.Enabled Then
            cmdTitleProps_Click(cmdTitleProps, New System.EventArgs())
        End If
    End Sub

    Private Sub optTitleTop_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optTitleTop.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub optTitleBottom_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optTitleBottom.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub optTitleLeft_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optTitleLeft.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub optTitleRight_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optTitleRight.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub txtTitleDistance_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTitleDistance.TextChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub txtTitleRotation_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTitleRotation.ValueChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    Private Sub chkAllowFrameExpansion_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAllowFrameExpansion.CheckedChanged
        If m_bInitializing Then Exit Sub
        UpdateProperties()
    End Sub

    ''' <summary>
    ''' Lets the user edit the title text symbol in the symbol selector, working on
    ''' m_pTmpTitleFontSymbol. Nothing changes if there is no symbol, if the selector does not
    ''' accept it, or if the dialog is cancelled.
    ''' </summary>
    Private Sub cmdTitleProps_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTitleProps.Click
        SSTabDetailFrameProperties.Focus()

        If m_pTmpTitleFontSymbol Is Nothing Then Exit Sub

        Dim pSymbolList As ISymbolSelector
        pSymbolList = New SymbolSelectorClass
        If pSymbolList.AddSymbol(m_pTmpTitleFontSymbol) Then
            ' The page's window handle is passed as the dialog's parent; a True result is the
            ' user's confirmation.
            If pSymbolList.SelectSymbol(Me.Handle.ToInt32) Then
                ' The selector holds only the one symbol added above, so index 0 is the edited
                ' result.
                m_pTmpTitleFontSymbol = pSymbolList.GetSymbolAt(0)
                ' Sets the preview text to the font name and size. Str puts a leading space before
                ' positive numbers, so Arial at size 10 gives Arial followed by two spaces and 10.
                m_pTmpTitleFontSymbol.Text = m_pTmpTitleFontSymbol.Font.Name & " " & Str(m_pTmpTitleFontSymbol.Size)
                ' Redraws the preview at the picture box's current client size; UpdateProperties
                ' then runs as for any other edit.
                picTitleSymbol.Image = General_Functions.ImageFromSymbol(m_pTmpTitleFontSymbol, picTitleSymbol.ClientRectangle.Width, picTitleSymbol.ClientRectangle.Height)
                UpdateProperties()
            End If
        End If
    End Sub
#End Region

End Class
