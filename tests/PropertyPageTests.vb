Imports System.Windows.Forms
Imports Microsoft.Win32

''' <summary>The property page as the host calls it: Applies, SetObjects, Activate, edits, Apply.</summary>
Public Class PropertyPageTests

    <Fact>
    Public Sub RegistrationListsThePageInTheElementPropertyPagesCategory()
        ' The expected registry key is the page's class GUID in braces under CLSID, with the
        ' element property page category below Implemented Categories. Both calls act on the
        ' machine's real HKEY_CLASSES_ROOT.
        Dim sKey As String = "CLSID\{" & GetType(DetailFramePropertyPage).GUID.ToString() & "}\Implemented Categories\" & ESRI.ArcGIS.ADF.CATIDs.ElementPropertyPages.CATID
        DetailFramePropertyPage.RegisterFunction(GetType(DetailFramePropertyPage))
        Assert.NotNull(Registry.ClassesRoot.OpenSubKey(sKey))
        DetailFramePropertyPage.UnregisterFunction(GetType(DetailFramePropertyPage))
        Assert.Null(Registry.ClassesRoot.OpenSubKey(sKey))
    End Sub

    <Fact>
    Public Sub AppliesOnlyToAGroupElementWithDetailFrameProperties()
        Dim host As New Host
        Dim pWith As ISet = New SetClass
        ' The detail frame anywhere in the set is enough; a rectangle before it does not stop the
        ' match.
        pWith.Add(New RectangleElement)
        pWith.Add(host.DetailFrame)
        Dim pWithout As ISet = New SetClass
        ' A group element without stored properties is refused, and so is an empty set below.
        pWithout.Add(New GroupElement)

        Using page As New DetailFramePropertyPage
            Assert.True(page.Applies(pWith))
            Assert.False(page.Applies(pWithout))
            Assert.False(page.Applies(New SetClass))
        End Using
    End Sub

    <Fact>
    Public Sub OpeningThePageFillsEveryTabFromTheElement()
        Dim host As New Host
        ' OpenPage gives the page its site and a set holding the detail frame, then activates it.
        Using page As DetailFramePropertyPage = host.OpenPage()
            Assert.Equal({"<None>", "Main"}, page.cmbDataFrame.Items.Cast(Of String)())
            Assert.Equal("Main", page.cmbDataFrame.Text)
            ' Only feature layers are listed, after "<None>": the group Labels is left out, while
            ' its nested Names is included.
            Assert.Equal({"<None>", "Parcels", "Roads", "Names"}, page.cmbDetailLayer.Items.Cast(Of String)())
            Assert.Equal("Parcels", page.cmbDetailLayer.Text)
            ' The remaining controls show defaults from MakeDetailFrameProperties, since Host
            ' stores only the frame and layer names.
            Assert.Equal("Intersect map extent", page.cmbSelectionOptions.Text)
            Assert.Equal("2", page.txtDetailHeight.Text)
            Assert.Equal("0.1", page.txtTopMargin.Text)
            Assert.Equal("Upper Left to Lower Right", page.cmbDetailOrder.Text)
            Assert.True(page.optDetailOrderAcross.Checked)
            Assert.True(page.optExtentAutomatic.Checked)
            Assert.Equal("Percent", page.cmbMarginType.Text)
            Assert.True(page.optUseAllLayers.Checked)
            Assert.True(page.optNewLayersIgnore.Checked)
            Assert.Equal("Detail $$DETAIL_NUMBER", page.txtTitleText.Text)
            Assert.NotNull(page.picTitleSymbol.Image)
            Assert.True(page.optTitleTop.Checked)
            Assert.False(page.chkAllowFrameExpansion.Checked)

            ' The layer tree: one node per layer, keyed by the layer's new unique ID, checked as
            ' the layer is visible.
            Assert.Equal({"Parcels", "Roads", "Labels"}, page.tvwLayers.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            ' Opening writes a SelriNexUniqueID onto each layer's extensions, and each node's Name
            ' is that ID; different layers get different IDs.
            Assert.Equal(host.Parcels.Extension(0).GetProperty("SelriNexUniqueID"), page.tvwLayers.Nodes(0).Name)
            Assert.NotEqual(page.tvwLayers.Nodes(0).Name, page.tvwLayers.Nodes(1).Name)
            ' Checks follow layer visibility, so hidden Roads starts unchecked.
            Assert.Equal({True, False, True}, page.tvwLayers.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Checked))
            ' A group layer becomes a parent node, with its own layers as children.
            Assert.Equal("Names", page.tvwLayers.Nodes(2).Nodes(0).Text)

            ' TabEnabled reads each tab's own flag, because the refused licence keeps the tab
            ' control as a whole disabled.
            Assert.True(Host.TabEnabled(page, 1))
            Assert.True(Host.TabEnabled(page, 3))
            ' Filling the controls marks nothing dirty and never calls the site's PageChanged.
            Assert.False(page.IsPageDirty)
            Assert.Equal(0, host.PageChanges)
        End Using
    End Sub

    <Fact>
    Public Sub DataFramesAreListedFromTheLayoutGroupsAndElementEnumerations()
        Dim host As New Host
        Dim pGrouped As New GroupElement
        ' A data frame nested in a group element.
        pGrouped.AddElement(New MapFrame With {.Name = "Inset", .Geometry = Host.Box(0, 0, 1, 1), .Map = New Map With {.Name = "Inset"}})
        host.Layout.AddElement(pGrouped, 0)
        Dim pEnum As New EnumElement
        ' Another data frame, reached through an element enumeration. Both new frames are listed
        ' after Main, in the order added.
        pEnum.Elements.Add(New MapFrame With {.Name = "Overview", .Geometry = Host.Box(0, 0, 1, 1), .Map = New Map With {.Name = "Overview"}})
        host.Layout.AddElement(pEnum, 0)
        Using page As DetailFramePropertyPage = host.OpenPage()
            Assert.Equal({"<None>", "Main", "Inset", "Overview"}, page.cmbDataFrame.Items.Cast(Of String)())
            page.cmbDataFrame.SelectedIndex = 3
            ' Overview's map has no layers, so only "<None>" is left.
            Assert.Equal({"<None>"}, page.cmbDetailLayer.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub TheRefusedLicenceLeavesTheTabsDisabled()
        Using page As DetailFramePropertyPage = New Host().OpenPage()
            ' The licence check at activation is expected to fail here, leaving the whole tab
            ' control disabled.
            Assert.False(page.SSTabDetailFrameProperties.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingADataFrameRebuildsItsLayersAndTheTabsFollow()
        Dim host As New Host
        Dim pInset As New Map With {.Name = "Inset"}
        ' A second map that also has a layer named Parcels.
        pInset.AddLayer(New FeatureLayer With {.Name = "Blocks", .FeatureClass = New ESRI.ArcGIS.Geodatabase.FeatureClass()})
        pInset.AddLayer(New FeatureLayer With {.Name = "Parcels", .FeatureClass = New ESRI.ArcGIS.Geodatabase.FeatureClass()})
        host.Layout.AddElement(New MapFrame With {.Name = "Inset", .Geometry = Host.Box(0, 0, 1, 1), .Map = pInset}, 0)
        Using page As DetailFramePropertyPage = host.OpenPage()
            ' Choosing "<None>" empties both the layer list and the tree, and turns tab 1 off.
            page.cmbDataFrame.SelectedIndex = 0
            Assert.False(Host.TabEnabled(page, 1))
            Assert.Equal({"<None>"}, page.cmbDetailLayer.Items.Cast(Of String)())
            Assert.Equal(0, page.tvwLayers.Nodes.Count)

            ' A data frame with a layer of the chosen name keeps that layer chosen.
            page.cmbDataFrame.SelectedIndex = 2
            ' Index 2 is Inset, because Main comes first in the list.
            Assert.Equal({"<None>", "Blocks", "Parcels"}, page.cmbDetailLayer.Items.Cast(Of String)())
            Assert.Equal(2, page.tvwLayers.Nodes.Count)
            Assert.Equal("Parcels", page.cmbDetailLayer.Text)
            Assert.True(Host.TabEnabled(page, 2))
            ' Changing the data frame counts as an edit.
            Assert.True(page.IsPageDirty)

            ' One without it leaves "<None>" and the tabs off.
            page.cmbDetailLayer.SelectedIndex = 1
            ' Blocks is chosen, then Main, which has no Blocks. Main's four entries and three top
            ' nodes come back, the layer falls to "<None>", and tab 2 turns off.
            page.cmbDataFrame.SelectedIndex = 1
            Assert.Equal(4, page.cmbDetailLayer.Items.Count)
            Assert.Equal(3, page.tvwLayers.Nodes.Count)
            Assert.Equal("<None>", page.cmbDetailLayer.Text)
            Assert.False(Host.TabEnabled(page, 2))
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingADetailLayerSetsItsValidityAndTheTabsFollow()
        Using page As DetailFramePropertyPage = New Host().OpenPage()
            ' With "<None>" chosen, tab 0 stays on so another layer can be picked, but tab 1 goes
            ' off. Index 2, Roads, turns it back on even though Roads is hidden.
            page.cmbDetailLayer.SelectedIndex = 0
            Assert.False(Host.TabEnabled(page, 1))
            Assert.True(Host.TabEnabled(page, 0))
            page.cmbDetailLayer.SelectedIndex = 2
            Assert.True(Host.TabEnabled(page, 1))
        End Using
    End Sub

    <Fact>
    Public Sub AnEditGoesToTheWorkingCopyAndMarksThePageDirty()
        Dim host As New Host
        Using page As DetailFramePropertyPage = host.OpenPage()
            ' Set first so the edit can be seen taking the element out of draft mode at once.
            host.DetailFrame.DraftMode = True
            ' Typing alone is the edit: the page sets dirty and calls PageChanged on its site.
            page.txtDetailWidth.Text = "2.5"
            Assert.True(page.IsPageDirty)
            Assert.True(host.PageChanges > 0)
            Assert.False(host.DetailFrame.DraftMode)
            ' The element keeps its own settings until Apply.
            Assert.Equal(2.0, host.Stored.GetProperty("DetailWidth"))
        End Using
    End Sub

    <Fact>
    Public Sub EditsOnEveryTabReachTheElementOnApply()
        Dim host As New Host
        Using page As DetailFramePropertyPage = host.OpenPage()
            page.cmbSelectionOptions.SelectedIndex = 1
            page.cmbDetailOrder.SelectedIndex = 3
            page.optDetailOrderUp.Checked = True
            page.OptExtentFixed.Checked = True
            page.txtFixedScale.Text = "5000"
            page.cmbMarginType.SelectedIndex = 1
            page.txtBottomMargin.Text = "0.3"
            page.optUseSelectedLayers.Checked = True
            page.chkTurnLayersOn.Checked = True
            page.optNewLayersOn.Checked = True
            page.optTitleLeft.Checked = True
            ' The rotation box is found by name and set through its NumericUpDown value.
            DirectCast(page.Controls.Find("txtTitleRotation", True)(0), NumericUpDown).Value = 45
            page.chkAllowFrameExpansion.Checked = True
            page.Apply()
        End Using
        Dim pStored As IPropertySet = host.Stored
        ' The expected values also pin each stored type, since boxed values are equal only with
        ' the same type. SelectionOption is an Integer, DetailOrderOption the Double 3.0, and
        ' NewLayerOption the Short 2S.
        Assert.Equal(1, pStored.GetProperty("SelectionOption"))
        Assert.Equal(3.0, pStored.GetProperty("DetailOrderOption"))
        Assert.False(pStored.GetProperty("DetailOrderAcrossFirst"))
        Assert.Equal(1, pStored.GetProperty("ScaleOption"))
        Assert.Equal(5000.0, pStored.GetProperty("ScaleFixedScale"))
        ' Margin type index 1 is stored as its text, "Map Units".
        Assert.Equal("Map Units", pStored.GetProperty("ScaleMarginType"))
        Assert.Equal(0.3, pStored.GetProperty("DetailMarginBottom"))
        Assert.Equal(1, pStored.GetProperty("LayersOption"))
        Assert.True(pStored.GetProperty("TurnOnLayers"))
        Assert.Equal(2S, pStored.GetProperty("NewLayerOption"))
        ' optTitleLeft is stored as position 2, the left position in the manager's title test.
        Assert.Equal(2, pStored.GetProperty("TitlePositionOption"))
        Assert.Equal(45.0, pStored.GetProperty("TitleRotation"))
        Assert.True(pStored.GetProperty("AllowFrameExpansion"))
        ' A fresh page reads the Short back into the matching option button.
        Using page As DetailFramePropertyPage = host.OpenPage()
            Assert.True(page.optNewLayersOn.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub UpdatePropertiesFallsBackWhereTheTextIsNoNumber()
        Dim host As New Host
        Using page As DetailFramePropertyPage = host.OpenPage()
            page.txtDetailHeight.Text = "3"
            ' Text that is no number raises no error. Width keeps 2.0 and the top margin 0.1; the
            ' scale margin, rounding and title distance come out 0.0; and the valid "3" is stored
            ' as the Double 3.0.
            page.txtDetailWidth.Text = "wide"
            page.txtTopMargin.Text = "x"
            page.txtMarginDistance.Text = "far"
            page.txtRounding.Text = "?"
            page.txtTitleDistance.Text = "-"
            page.Apply()
            Dim pStored As IPropertySet = host.Stored
            Assert.Equal(3.0, pStored.GetProperty("DetailHeight"))
            Assert.Equal(2.0, pStored.GetProperty("DetailWidth"))
            Assert.Equal(0.1, pStored.GetProperty("DetailMarginTop"))
            Assert.Equal(0.0, pStored.GetProperty("ScaleMarginDistance"))
            Assert.Equal(0.0, pStored.GetProperty("ScaleRounding"))
            Assert.Equal(0.0, pStored.GetProperty("TitleOffset"))
        End Using
    End Sub

    <Fact>
    Public Sub SavedLayerChecksAreRestoredIntoTheTree()
        Dim host As New Host
        Using page As DetailFramePropertyPage = host.OpenPage()
            ' Both checks go against the layers' visibility. Apply stores them by layer ID, and
            ' the second page puts them back, with Labels still checked.
            page.tvwLayers.Nodes(0).Checked = False
            page.tvwLayers.Nodes(1).Checked = True
            page.Apply()
        End Using
        Using page As DetailFramePropertyPage = host.OpenPage()
            Assert.Equal({False, True, True}, page.tvwLayers.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Checked))
        End Using
    End Sub

    <Fact>
    Public Sub TheLayerButtonsCheckAllNoneOrTheMapsVisibleLayers()
        Using page As DetailFramePropertyPage = New Host().OpenPage()
            ' Checks of the three top nodes, then of the nested Names node.
            Dim checks = Function() page.tvwLayers.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Checked).Append(page.tvwLayers.Nodes(2).Nodes(0).Checked).ToArray()
            ' Host.Click raises Click even on a button the refused licence leaves disabled.
            Host.Click(page.BtnSelectNone)
            Assert.Equal({False, False, False, False}, checks())
            Host.Click(page.BtnSelectAll)
            Assert.Equal({True, True, True, True}, checks())
            ' Select Current copies each layer's visibility, and only Roads is hidden.
            Host.Click(page.BtnSelectCurrent)
            Assert.Equal({True, False, True, True}, checks())
            Assert.True(page.IsPageDirty)
        End Using
    End Sub

    <Fact>
    Public Sub TheExpressionEditorReplacesTheTitleText()
        Using page As DetailFramePropertyPage = New Host().OpenPage()
            ' Set up before the click, because the editor opens modally and blocks until it is
            ' answered.
            Dim shown = Host.AnswerNextDialog(Sub(dlg)
                                                  Host.Find(Of TextBox)(dlg, "txtExpression").Text = "Parcel [Name]"
                                                  dlg.DialogResult = DialogResult.OK
                                              End Sub)
            Host.Click(page.cmdTitleText)
            Assert.Equal("Parcel [Name]", page.txtTitleText.Text)

            ' Cancel leaves the text as OK last set it.
            Host.AnswerNextDialog(Sub(dlg) dlg.DialogResult = DialogResult.Cancel)
            Host.Click(page.cmdTitleText)
            Assert.Equal("Parcel [Name]", page.txtTitleText.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TheExpressionEditorListsTheLayersFieldsAndTheDetailNumber()
        Using page As DetailFramePropertyPage = New Host().OpenPage()
            Dim items As String() = Nothing
            Host.AnswerNextDialog(Sub(dlg)
                                      ' Read inside the dialog, before it closes.
                                      items = Host.Find(Of ListBox)(dlg, "lstFields").Items.Cast(Of String)().ToArray()
                                      dlg.DialogResult = DialogResult.Cancel
                                  End Sub)
            Host.Click(page.cmdTitleText)
            ' The layer's fields in bracket form, OBJECTID first, followed by the detail number
            ' token.
            Assert.Equal({"[OBJECTID]", "[Name]", "$$DETAIL_NUMBER"}, items)
        End Using
    End Sub

    <Fact>
    Public Sub AClickInTheTitleTextOpensNothingWhileTheButtonIsDisabled()
        Using page As DetailFramePropertyPage = New Host().OpenPage()
            ' The click is raised directly on the title text while its editor button is disabled,
            ' and the text is expected to stay unchanged.
            GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                .Invoke(page.txtTitleText, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
            Assert.Equal("Detail $$DETAIL_NUMBER", page.txtTitleText.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TheSymbolSelectorsFontBecomesTheTitleSymbol()
        Dim host As New Host
        Using page As DetailFramePropertyPage = host.OpenPage()
            ' Kept so the test can see that choosing a symbol gives a new preview image.
            Dim before As Drawing.Image = page.picTitleSymbol.Image
            Host.AnswerNextDialog(Sub(dlg)
                                      Host.Find(Of TextBox)(dlg, "txtFont").Text = "Courier"
                                      Host.Find(Of NumericUpDown)(dlg, "numSize").Value = 20
                                      dlg.DialogResult = DialogResult.OK
                                  End Sub)
            Host.Click(page.cmdTitleProps)
            Assert.NotSame(before, page.picTitleSymbol.Image)
            ' The font reaches the stored TitleFontSymbol only through Apply. Its sample text is
            ' the font name, two spaces and the size.
            page.Apply()
            Dim pSymbol As ESRI.ArcGIS.Display.ITextSymbol = host.Stored.GetProperty("TitleFontSymbol")
            Assert.Equal("Courier", pSymbol.Font.Name)
            Assert.Equal(20.0, pSymbol.Size)
            Assert.Equal("Courier  20", pSymbol.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ApplyWritesTheSettingsAndRunsTheLayoutRefresh()
        Dim host As New Host
        Using page As DetailFramePropertyPage = host.OpenPage()
            page.chkTitleDetail.Checked = True
            ' Apply stores the settings, clears dirty and redraws, so the first detail map appears
            ' in the frame.
            page.Apply()
            Assert.False(page.IsPageDirty)
            Assert.True(host.Stored.GetProperty("AddTitle"))
            Assert.Contains("Main_Detail1", host.DetailNames())
        End Using
    End Sub

    <Fact>
    Public Sub ApplyWithIncompleteSettingsShowsTheMessageAndDraftMode()
        Dim host As New Host
        Using page As DetailFramePropertyPage = host.OpenPage()
            ' Without a detail layer the settings cannot be drawn.
            page.cmbDetailLayer.SelectedIndex = 0
            Dim shown = Host.AnswerNextDialog(Sub(dlg) dlg.Close())
            ' Apply still stores "<None>" and puts the element in draft mode. It shows the
            ' Properties Incomplete box, which the answer closes.
            page.Apply()
            Assert.Contains("Properties Incomplete", shown())
            Assert.True(host.DetailFrame.DraftMode)
            Assert.Equal("<None>", host.Stored.GetProperty("LayerName"))
        End Using
    End Sub

    <Fact>
    Public Sub CancelAndDeactivateEndThePage()
        Dim host As New Host
        ' Not in a Using block, because Deactivate itself is expected to dispose the page.
        Dim page As DetailFramePropertyPage = host.OpenPage()
        Assert.Equal("Detail Frame", page.Title)
        ' Assigning a priority is ignored, and it stays 0.
        page.Priority = 5
        Assert.Equal(0, page.Priority)
        Assert.Equal(String.Empty, page.HelpFile)
        page.txtDetailHeight.Text = "3"
        ' Cancel drops the unapplied height 3 and clears dirty, leaving the stored 2.0.
        page.Cancel()
        Assert.False(page.IsPageDirty)
        Assert.Equal(2.0, host.Stored.GetProperty("DetailHeight"))
        page.Deactivate()
        Assert.True(page.IsDisposed)
    End Sub

End Class
