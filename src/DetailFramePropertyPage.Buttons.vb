' Handles the detail frame property page's buttons. One opens an expression editor for the title
' text and offers the $$DETAIL_NUMBER token plus the chosen detail layer's table. The others set
' check states in the tvwLayers tree and then call UpdateProperties. The "select current" handler
' rebuilds the tree from the data frame's map, keying each node by GetUniqueLayerID. It recurses
' into group layers through PopulateGroupLayerVisibility, so nested nodes sit under their parent's
' key and are checked to match each layer's visibility.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Partial Public Class DetailFramePropertyPage
    Inherits System.Windows.Forms.UserControl
    Implements IComPropertyPage

    Private Sub cmdTitleText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTitleText.Click
        SSTabDetailFrameProperties.Focus()
        Dim pFeatureClass As IFeatureClass
        Dim pDisplayTable As IDisplayTable
        Dim pFeatureLayer As IFeatureLayer
        Dim pTable As ITable
        Dim colNumericField As Collection
        Dim colAlphaField As Collection
        colNumericField = New Collection
        colAlphaField = New Collection
        Dim sTitleExpression As String
        'Used for the FENDEVEX expression evaulator 


        If m_bValidDataFrame = False Then
            ' The handler returns without opening the editor when the page has flagged its data
            ' frame as invalid.
            Exit Sub
        End If

        ' The token goes in the numeric list, and its description goes in the alpha list keyed by
        ' the same token string; both collections are passed to every EditExpression call below.
        colNumericField.Add("$$DETAIL_NUMBER")
        colAlphaField.Add("The detail map number", "$$DETAIL_NUMBER")


        'determine what the current expression is. 
        'First check to see if there is a layer selected in the cmbDetailLayer.
        If cmbDetailLayer.Text <> "<None>" Then
            ' This assumes m_pDetailLayers is in the same order as the combo items, since it is
            ' indexed by SelectedIndex.
            pFeatureLayer = m_pDetailLayers(cmbDetailLayer.SelectedIndex)
            pFeatureClass = pFeatureLayer.FeatureClass
            ' The COM cast to IDisplayTable gives the editor the layer's display table rather than
            ' the bare feature class table.
            pDisplayTable = pFeatureLayer
            pTable = pDisplayTable.DisplayTable
            sTitleExpression = m_pExpressionBuilder.EditExpression(pTable, txtTitleText.Text, colNumericField, colAlphaField)
            ' An empty return leaves the existing title text unchanged.
            If sTitleExpression <> "" Then
                txtTitleText.Text = sTitleExpression
            End If
        Else
            ' With no detail layer selected, Nothing is passed as the table, so only the token
            ' collections are offered.
            sTitleExpression = m_pExpressionBuilder.EditExpression(Nothing, txtTitleText.Text, colNumericField, colAlphaField)
            If sTitleExpression <> "" Then
                txtTitleText.Text = sTitleExpression
            End If
        End If
    End Sub

    
    Private Sub BtnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectAll.Click
        Dim i As Object
        Dim colNode As Collection
        colNode = MakeNodeCollection(tvwLayers.Nodes)
        Dim pNode As TreeNode

        ' VB Collection indexes start at 1, so the loop runs from 1 to Count.
        For i = 1 To colNode.Count
            pNode = colNode.Item(i)
            pNode.Checked = True
        Next

        ' UpdateProperties is called after every node's check state has been set.
        UpdateProperties()

    End Sub
    Private Sub BtnSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectNone.Click

        Dim i As Object
        Dim colNode As Collection
        colNode = MakeNodeCollection(tvwLayers.Nodes)
        Dim pNode As TreeNode

        For i = 1 To colNode.Count
            pNode = colNode.Item(i)
            pNode.Checked = False
        Next
        UpdateProperties()

    End Sub
    Private Sub BtnSelectCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectCurrent.Click
        Dim i As Object
        Dim LoopNode As System.Windows.Forms.TreeNode
        Dim TempNode As System.Windows.Forms.TreeNode
        Dim TempNodea As System.Windows.Forms.TreeNode
        Dim TempNodeb As System.Windows.Forms.TreeNode
        Dim TempNodec As System.Windows.Forms.TreeNode
        Dim TempNoded As System.Windows.Forms.TreeNode
        Dim pLayer As ILayer
        Dim BaseKey As String

        Dim pMap As IMap

        ' The tree is rebuilt from the current data frame's map, not from the nodes already shown.
        pMap = m_pDataFrame.Map

        'Get a list of all visible layers 
        tvwLayers.Nodes.Clear()

        'Add the data frame
        For i = 0 To pMap.LayerCount - 1
            pLayer = pMap.Layer(i)


            ' Each node is keyed by GetUniqueLayerID, and the same key then finds the node again
            ' to copy the layer's Visible flag into Checked.
            tvwLayers.Nodes.Add(GetUniqueLayerID(pLayer), pLayer.Name)
            tvwLayers.Nodes(GetUniqueLayerID(pLayer)).Checked = pLayer.Visible

            If TypeOf pLayer Is IGroupLayer Then
                'Not sure why this is needed, but it fixes the apparent identity memory leak.
                'Workaround.
                BaseKey = GetUniqueLayerID(pLayer)
                ' Passing this layer's key lets the child nodes attach beneath this top-level
                ' node.
                PopulateGroupLayerVisibility(pLayer, BaseKey)
            End If

        Next

        ' These nested loops expand nodes down to six levels, so any deeper group levels stay
        ' collapsed.
        For Each LoopNode In tvwLayers.Nodes
            LoopNode.Expand()
            For Each TempNode In LoopNode.Nodes
                TempNode.Expand()
                For Each TempNodea In TempNode.Nodes
                    TempNodea.Expand()
                    For Each TempNodeb In TempNodea.Nodes
                        TempNodeb.Expand()
                        For Each TempNodec In TempNodeb.Nodes
                            TempNodec.Expand()
                            For Each TempNoded In TempNodec.Nodes
                                TempNoded.Expand()
                            Next
                        Next
                    Next
                Next
            Next
        Next
        If tvwLayers.Nodes.Count > 0 Then
            ' This scrolls the first top-level node into view after the rebuild.
            tvwLayers.Nodes(0).EnsureVisible()
        End If


        UpdateProperties()
    End Sub

    Private Sub PopulateGroupLayerVisibility(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer, ByRef BaseKey As String)
        Dim pCompLayer As ESRI.ArcGIS.Carto.ICompositeLayer
        Dim pSubLayer As ESRI.ArcGIS.Carto.ILayer
        Dim i As Object

        pCompLayer = pLayer
        For i = 0 To pCompLayer.Count - 1
            pSubLayer = pCompLayer.Layer(i)
            ' Find searches all levels for the parent's key, and (0) takes the first match, so the
            ' sublayer node is added under that parent.
            tvwLayers.Nodes.Find(BaseKey, True)(0).Nodes.Add(GetUniqueLayerID(pSubLayer), pSubLayer.Name)
            tvwLayers.Nodes.Find(GetUniqueLayerID(pSubLayer), True)(0).Checked = pSubLayer.Visible
            If TypeOf pSubLayer Is IGroupLayer Then
                ' Recursion handles groups nested inside groups, and each sublayer's own ID
                ' becomes the parent key for its children.
                PopulateGroupLayerVisibility(pSubLayer, GetUniqueLayerID(pSubLayer))
            End If
        Next

    End Sub
End Class
