Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports FENDEVEXExpressions.FENDEVEXQueryExpressions
Imports FENDEVEXExceptionHandler.FENDEVEXExceptionHandler


<ComClass("CE34CA53-E001-4384-B34A-9CECDB927264", "F1E72465-DF77-4F7B-BF02-06A6AB8FEFF9", "7EEC81EB-A675-4CCA-AE11-9BC902B789D7")> _
<System.Runtime.InteropServices.ProgId("LorleDex.DetailFramePropertyPage")> _
Partial Public Class DetailFramePropertyPage
    Implements ESRI.ArcGIS.Framework.IComPropertyPage

    ''' <summary>
    ''' This page edits one detail frame element. AddObject fills the controls from it, and Apply
    ''' writes them back inside an edit operation.
    ''' </summary>
    Private Const c_sModuleFileName As String = "DetailFramePropertyPage.vb"

    Private m_fColor As IColor
    Private m_bIsMapOpen As Boolean

    Private m_clsQueryExpr As IQueryExpression
    Private m_clsDetailFrameElement As IDetailFrameElement

    Private m_clsSymFormat As stdole.IFont

    Private m_clsPictureSymbolTitle As IPictureTextProperties

    ''' <summary>
    ''' SelectionChanged sets this flag. It is cleared after a load and after a successful Apply.
    ''' </summary>
    Private m_bDirty As Boolean

#Region "IPropertyPage Members - Name Property"
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Framework.IComPropertyPage.Name
        Get
            Name = "Properties"
        End Get
    End Property
#End Region

#Region "IPropertyPage Members - Help File Path"
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Framework.IComPropertyPage.HelpFile
        Get
            HelpFile = ""
        End Get
    End Property
#End Region

#Region "IPropertyPage Members - Help Context ID"
    Public ReadOnly Property HelpContextID(ByVal Controlid As Integer) As Integer Implements ESRI.ArcGIS.Framework.IComPropertyPage.HelpContextID
        Get
            HelpContextID = 0
        End Get
    End Property
#End Region

#Region "IPropertyPage Members - Hwnd"
    Public ReadOnly Property Hwnd() As Integer Implements ESRI.ArcGIS.Framework.IComPropertyPage.Hwnd
        Get
            ' Reading Handle creates the window if it does not exist yet. In a 64-bit process,
            ' ToInt32 throws OverflowException for a handle value outside the Int32 range.
            Hwnd = Me.Handle.ToInt32
        End Get
    End Property
#End Region

#Region "IPropertyPage Members - Apply Changes Made to Property Page"
    Public Sub Apply() Implements ESRI.ArcGIS.Framework.IComPropertyPage.Apply

        'Applies all data to the global map frame
        Const c_sPROCEDURE As String = "Apply()"

        Dim sDetailFrameName As String
        Dim clsDetailFrameElement As IDetailFrameElement
        Dim clsElement As IElement
        Dim clsElementProperties As IElementProperties
        Dim iItem As Integer

        Dim clsMapFrameElement As IMapFrameElement
        Dim clsMapFrame As IMapFrame
        Dim clsMap As IMap

        Dim clsSearchQueries As ISearchQueries
        Dim clsChosenQueryExpr As IQueryExpression
        Dim clsGISResource As IGISResource
        Dim clsDisplayName As IDisplayName
        Dim clsName As IName

        Try
            '  Purpose:  Applies Changes to Given Instance of Map


            ' Check field validity before permitting apply
            If ValidCheck = False Then
                Exit Sub
            End If


            clsDetailFrameElement = m_clsDetailFrameElement

            ' Maps are read-only - if current map is read only, no changes are possible
            ' so just return
            If Not MapIsNotReadOnly() Then
                Return
            End If

            MapDocument.StartEditOperation()

            'Initialize query expression object
            clsChosenQueryExpr = Nothing

            ' These interface casts need the detail frame element to also implement
            ' IMapFrameElement and IGISResource. An InvalidCastException ends in the Catch below.
            clsMapFrameElement = clsDetailFrameElement
            clsMapFrame = clsMapFrameElement.MapFrame
            clsMap = clsMapFrame.Map

            clsSearchQueries = New SearchQueries

            ' Set Display Text 
            clsGISResource = clsDetailFrameElement
            clsName = clsGISResource.ResourceName
            clsDisplayName = clsName
            sDetailFrameName = clsDisplayName.GetDisplayName

            'Get selected query expression
            clsSearchQueries.SearchQuery.Add(clsFinalQueryExpr)

            If clsSearchQueries.SearchQuery.Count > 0 Then
                For iItem = 0 To clsSearchQueries.SearchQuery.Count - 1
                    If clsSearchQueries.SearchQuery.Element(iItem).Name = _
                            clsFinalQueryExpr.Name Then
                        clsChosenQueryExpr = _
                            clsSearchQueries.SearchQuery.Element(iItem)
                        Exit For
                    End If
                Next
            End If


            ' Set Detail Frame Properties
            With clsDetailFrameElement
                'Set data frame properties
                .OverviewMapFrame = clsDataFramesCollection.GetMapFrame(LTrim(cmbDataFrame.GetItemText(cmbDataFrame.SelectedItem)))
                ' Index 0 of cmbDetailLayer is the "(Layer)" entry, and choosing it passes that
                ' text to GetDataLayer.
                .DetailLayer = clsDataLayersCollection.GetDataLayer(LTrim(cmbDetailLayer.GetItemText(cmbDetailLayer.SelectedItem)))
                .SelectionOption = CShort(cmbSelectionOptions.SelectedIndex)

                'Set the detail frame extent data
                Select Case True
                    Case optExtentAutomatic.Checked
                        .ExtentType = esriDetailFrameExtentType.esriDFAutoScale
                        ' CDbl and CShort throw on text that is empty or not numeric. Properties
                        ' assigned before the failing line stay set on the element, the Catch
                        ' shows the message, and m_bDirty stays True.
                        .MarginDistance = CDbl(txtMarginDistance.Text)
                        ' The index maps straight to the margin type value, so the order of
                        ' MarginTypes must match that enumeration.
                        .MarginType = CShort(cmbMarginType.SelectedIndex)
                    Case OptExtentFixed.Checked
                        .ExtentType = esriDetailFrameExtentType.esriDFFixedScale
                        .FixedScale = CDbl(txtFixedScale.Text)
                End Select

                'Set detail frame margin
                .Rounding = CShort(txtRounding.Text)
                ' The margins were loaded through GetMeasurementDistance but are parsed back with
                ' CDbl alone. The box text must therefore be a plain number in the current
                ' culture.
                .TopMargin = CDbl(txtTopMargin.Text)
                .BottomMargin = CDbl(txtBottomMargin.Text)
                .LeftMargin = CDbl(txtLeftMargin.Text)
                .RightMargin = CDbl(txtRightMargin.Text)

                'Set the data layer properties 
                .MapIdentifier = If(optDetailOrderUp.Checked, 1, 0)
                .DetailDirection = cmbDetailOrder.SelectedIndex
                ' SelectionOption is written a second time from the same index, and this later
                ' assignment is the one that stays.
                .SelectionOption = cmbSelectionOptions.SelectedIndex

                If chkTitleDetail.Checked = True Then

                    .PlaceTitleForEachDetailMap = True

                    'Set title properties 
                    .DetailTitleSymbol = clsPictureSymbolTitle
                    .TitleDistance = CDbl(txtTitleDistance.Text)
                    .TitleRotation = CDbl(txtTitleRotation.Value)

                    .DetailTitlePosition = CInt(Me.SelectedTitleOption)

                    .DetailTitleExpressionText = txtTitleText.Text
                    .DetailTitleFont = SymFont

                Else

                    ' With titles off, only the expression and symbol are cleared. Distance,
                    ' rotation, position and font keep their earlier values.
                    .PlaceTitleForEachDetailMap = False
                    .DetailTitleExpressionText = vbNullString
                    .DetailTitleSymbol = Nothing

                End If


                clsElement = clsDetailFrameElement
                clsElementProperties = clsElement

                clsElementProperties.Name = sDetailFrameName

                m_clsDetailFrameElement = clsDetailFrameElement

            End With ' clsDetailFrameElement

            MapDocument.StopEditOperation()

            m_clsQueryExpr = clsChosenQueryExpr

            ' The dirty flag is cleared only when every assignment above has succeeded.
            m_bDirty = False

        Catch ex As Exception

            ' The exception is not rethrown, so the host sees Apply return normally.
            MsgBox(ex.Message)

        Finally

            'Map is read-only - only update if map is editable
            If (MapIsNotReadOnly) Then
                ' This closes an edit operation left open when an exception skipped the
                ' StopEditOperation call in the Try, but only for an editable map.
                If MapDocument.InEditOperation Then
                    MapDocument.StopEditOperation()
                End If

            End If

            'Clean up
            clsChosenQueryExpr = Nothing

            clsElement = Nothing
            clsElementProperties = Nothing

            clsMapFrameElement = Nothing
            clsMapFrame = Nothing

            clsMap = Nothing

            clsSearchQueries = Nothing

            clsDetailFrameElement = Nothing

            clsGISResource = Nothing
            clsDisplayName = Nothing
            clsName = Nothing

        End Try

    End Sub
#End Region

#Region "IPropertyPage Members - Penalty Property"
    Public ReadOnly Property Penalty() As ESRI.ArcGIS.Framework.ESRIMPTFReason Implements ESRI.ArcGIS.Framework.IComPropertyPage.Penalty
        Get
            Penalty = ESRI.ArcGIS.Framework.ESRIMPTFReason.eESRIMPTFNone
        End Get
    End Property
#End Region

#Region "IPropertyPage Members - Print Property Page Code"
    Private Sub PrintPage()

        'Print the Properties Dialog to the Printer
        Const c_sPROCEDURE As String = "PrintPage()"

        Static bIAmWorking As Boolean
        Dim X As Integer
        Dim Y As Integer
        Dim W As Integer
        Dim h As Integer

        Try
            'Do nothing if print properties is already working
            'This happens if the project properties dialog is resized
            'after the user has clicked "Print Properties".
            If bIAmWorking Then
                Exit Sub
            End If
            bIAmWorking = True
            Me.CreateGraphics().Dispose()
            X = 1
            Y = 1
            W = SSTabDetailFrameProperties.ClientRectangle.Width
            h = SSTabDetailFrameProperties.ClientRectangle.Height
        Catch exc As Exception

        End Try

    End Sub
#End Region

    Public Sub PrintProperties()
        PrintPage()
    End Sub

#Region "IPropertyPage Members - Selection Changes Code"
    Public Sub SelectionChanged() Implements ESRI.ArcGIS.Framework.IComPropertyPage.SelectionChanged
        'Set IsPageDirty to indicate changes have been made
        m_bDirty = True

    End Sub
#End Region

#Region " DetailLayer Property "
    Private m_clsDetailLayer As ILayer
    Public Property DetailLayer() As ILayer

        Get
            Return m_clsDetailLayer
        End Get
        Set(ByVal Value As ILayer)
            m_clsDetailLayer = Value
        End Set

    End Property
#End Region

#Region "IPropertyPage Members - Set Object Property"
    ''' <summary>
    ''' The element to edit arrives through the rhs argument. The setter body of AddObjectRef reads
    ''' rhs and never Value.
    ''' </summary>
    Public WriteOnly Property AddObject(ByVal rhs As Object)
        Set(ByVal Value As Object)
            AddObjectRef(rhs) = Value

        End Set
    End Property

    Private WriteOnly Property AddObjectRef(ByVal rhs As Object)
        Set(ByVal Value As Object)
            'All code to initialize property page to an instance of map
            'frame object

            Const c_sPROCEDURE As String = "AddObjectRef(ByVal rhs As Object)"

            Dim clsQueryExpr As IQueryExpression
            Dim clsQueryFilter As IQueryFilter
            Dim clsREVersion As IREVersion

            Dim lCount As Integer

            Dim clsDataLayersCollection As IDataLayersCollection
            Dim clsLocalDataLayersCollection As IDataLayersCollection

            Dim clsDataFramesCollection As IDataFramesCollection
            Dim clsLocalDataFramesCollection As IDataFramesCollection

            Dim clsGISResource As IGISResource
            Dim clsDisplayName As IDisplayName
            Dim clsName As IName

            Dim clsLayer As ILayer

            Dim clsDetailFrameElement As IDetailFrameElement

            Try

                'Type cast object to a frame object
                m_clsDetailFrameElement = TryCast(rhs, IDetailFrameElement)

                If m_clsDetailFrameElement Is Nothing Then

                    MsgBox("No detail frame selected in layout view.  " & _
                        "This error should not occur.  Please contact " & _
                        "support if this condition is not prevented or handled in your code.", _
                        MsgBoxStyle.Information)

                    GoTo NoDetailFrame

                End If


                'Get Global Variables Used by Question Responder
                MapDocument = CType(m_clsApplication.Document, IMxDocument)


                SetMapEditStatus(MapDocument)


                'Initialize DataFrame and DataLayer Name Controls

                clsDataFramesCollection = New DataFramesCollection 'from LocatorUtilities

                'Get a list of all dataframes in the document and put them into
                'a combo box
                For lCount = 0 To MapDocument.FocusMap.LayerCount - 1

                    Dim clsMapFramesArray As Object
                    Dim clsMapFramesList As IList

                    'Go get all of the dataframes in this map and put them into
                    'and array in the order that they appear on the pagelayout.
                    clsMapFramesArray = SortMapFramesByPageLayoutOrder(MapDocument.PageLayout)

                    'Make array a list so it will allow a collection to be
                    'created from it.
                    clsMapFramesList = CType(clsMapFramesArray, IList)

                    'Create a new collection and initialize with list of map frames
                    clsLocalDataFramesCollection = New DataFramesCollection(clsMapFramesList)

                    'Add or return item
                    clsDataFramesCollection.Add(clsLocalDataFramesCollection, 0)

                    clsLocalDataFramesCollection.Add(m_clsApplication, 0)

                Next

                'Add properties to collection
                With clsDataFramesCollection

                    .Add(MapElement, whichMapFrame.InsideMapFrame)
                    .Add(m_clsApplication, whichMapFrame.InsideViewFrame)

                End With

                ' The combo box is filled from this workspace-derived collection, not from the one
                ' built above.
                clsLocalDataFramesCollection = _
                    clsDataFramesCollection.DatabaseWorkspaceToDataFrameCollection(m_clsDetailFrameElement.FicdbWorkspace)

                'Populate combobox with all map frames containing the
                'specified field.
                cmbDataFrame.Items.Clear()

                ' Reset rewinds the enumerator so Next starts at the first frame. Count is read
                ' before the loop.
                clsLocalDataFramesCollection.Reset()

                For lCount = 0 To clsLocalDataFramesCollection.Count - 1

                    clsGISResource = CType(clsLocalDataFramesCollection.Next(), IMapFrame)
                    clsName = clsGISResource.fullname
                    clsDisplayName = CType(clsName, IDisplayName)

                    cmbDataFrame.Items.Add(clsDisplayName.GetDisplayName)

                    ' Is compares object references, so an entry is preselected only if it is the
                    ' very object the element holds. With no match, SelectedIndex stays -1 after
                    ' the Clear.
                    If clsGISResource Is m_clsDetailFrameElement.OverviewMapFrame Then
                        cmbDataFrame.SelectedIndex = cmbDataFrame.Items.Count - 1
                    End If


                    ReleaseComObject(clsDisplayName)
                    ReleaseComObject(clsName)

                Next

                clsDataLayersCollection = New DataLayersCollection
                clsLocalDataLayersCollection = _
                    clsDataLayersCollection.DatabaseWorkspaceToDataLayerCollection( _
                    m_clsDetailFrameElement.FicdbWorkspace)

                'Add a NULL to the beginning of the combo box
                cmbDetailLayer.Items.Add("(Layer)")

                clsLocalDataLayersCollection.Reset()

                For lCount = 0 To clsLocalDataLayersCollection.Count - 1

                    clsLayer = CType(clsLocalDataLayersCollection.Next(), ILayer)
                    clsGISResource = CType(clsLayer, IGISResource)
                    clsName = clsGISResource.fullname
                    clsDisplayName = CType(clsName, IDisplayName)

                    cmbDetailLayer.Items.Add(clsDisplayName.GetDisplayName)

                    'If object has a data layer already assigned,
                    'select it in the combo box
                    If clsGISResource Is m_clsDetailFrameElement.DetailLayer Then
                        cmbDetailLayer.SelectedIndex = cmbDetailLayer.Items.Count - 1
                    End If

                    ReleaseComObject(clsDisplayName)
                    ReleaseComObject(clsName)

                Next

                'Get query expression associated with detail frame element object
                clsQueryExpr = m_clsDetailFrameElement.QueryExpr

                clsQueryFilter = New QueryFilter
                clsREVersion = m_clsDetailFrameElement.FICDBWorkspace
                ' Single quotes are doubled so the name stays inside one SQL string literal. For
                ' example, a name of Lot's area gives the clause Name = 'Lot''s area'.
                clsQueryFilter.WhereClause = "Name = " & "'" & Replace(clsQueryExpr.getName, "'", "''") & "'"


                'Set properties based on detail frame element object
                With m_clsDetailFrameElement

                    cmbSelectionOptions.Items.AddRange(SelectionOptions)
                    ' SelectionOption must be a valid index into SelectionOptions, or
                    ' ArgumentOutOfRangeException ends the load.
                    cmbSelectionOptions.SelectedIndex = .SelectionOption

                    ' The margin distance and type are filled for every frame, so a fixed-scale
                    ' frame switched to automatic still has both to apply.
                    'Margin Distance - double less than 1
                    txtMarginDistance.Text = CStr(m_clsDetailFrameElement.MarginDistance)

                    'Margin Type - select predefined units
                    cmbMarginType.Items.AddRange(MarginTypes)
                    cmbMarginType.SelectedIndex = CInt(m_clsDetailFrameElement.MarginType)

                    Select Case .ExtentType

                        Case esriDetailFrameExtentType.esriDFAutoScale
                            optExtentAutomatic.Checked = True

                        Case esriDetailFrameExtentType.esriDFFixedScale
                            OptExtentFixed.Checked = True

                            'Fixed scale
                            txtFixedScale.Text = _
                                CStr(m_clsDetailFrameElement.FixedScale)

                    End Select


                    'Rounding
                    txtRounding.Text = CStr(m_clsDetailFrameElement.Rounding)

                    'Detail Frame Width / Detail Frame Height
                    txtDetailWidth.Text = _
                        GetMeasurementDistance(CStr(m_clsDetailFrameElement.DetailFrameWidth))
                    txtDetailHeight.Text = _
                        GetMeasurementDistance(CStr(m_clsDetailFrameElement.DetailFrameHeight))

                    'Bottom / Left / Right / Top Margin
                    txtTopMargin.Text = _
                        GetMeasurementDistance(CStr(m_clsDetailFrameElement.TopMargin))
                    txtBottomMargin.Text = _
                        GetMeasurementDistance(CStr(m_clsDetailFrameElement.BottomMargin))
                    txtLeftMargin.Text = _
                        GetMeasurementDistance(CStr(m_clsDetailFrameElement.LeftMargin))
                    txtRightMargin.Text = _
                        GetMeasurementDistance(CStr(m_clsDetailFrameElement.RightMargin))

                    'Map Identifer
                    optDetailOrderAcross.Checked = (.MapIdentifier = 0)
                    optDetailOrderUp.Checked = (.MapIdentifier = 1)

                    'Populates the Detail Options Order Drop Down Options

                    cmbDetailOrder.Items.AddRange(DetailFrameDirectionOptions)

                    ' If the returned string is not among the items, the selection stays
                    ' unchanged.
                    cmbDetailOrder.SelectedItem = DetailMapStartLocationString( _
                        DetailFrameDirectionOptions, .DetailDirection)

                    ' get Detail Frame Element to run
                    clsDetailFrameElement = m_clsDetailFrameElement

                    ' examine Detail Frame Element Title Characteristics 
                    ' and set form elements ...

                    chkTitleDetail.Checked = clsDetailFrameElement.PlaceTitleForEachDetailMap


                    txtTitleText.Text = clsDetailFrameElement.DetailTitleExpressionText

                    ' TitlePosition Option Group ...
                    ' get TitlePosition property value
                    Select Case clsDetailFrameElement.DetailTitlePosition
                        Case esriDataFrameTitle.esriDataFrameTitleBottom
                            optTitleBottom.Checked = True
                        Case esriDataFrameTitle.esriDataFrameTitleLeft
                            optTitleLeft.Checked = True
                        Case esriDataFrameTitle.esriDataFrameTitleRight
                            optTitleRight.Checked = True
                        Case Else
                            optTitleTop.Checked = True
                    End Select

                    ' set TitleDistance and TitleRotation properties 
                    clsDetailFrameElement = m_clsDetailFrameElement

                    txtTitleDistance.Text = clsDetailFrameElement.TitleDistance.ToString


                    ' TitleRotation
                    txtTitleRotation.Value = CDec(clsDetailFrameElement.TitleRotation)


                    ' Get font of current title if set as expected.
                    If Not IsNothing(clsDetailFrameElement.DetailTitleFont) Then

                        SymFont = clsDetailFrameElement.DetailTitleFont

                    Else

                        SymFont = Nothing

                    End If


                    ' set Detail Title Symbol characteristics
                    If IsNothing(clsDetailFrameElement.DetailTitleSymbol) Then

                        ' A frame without a title symbol gets the default one, so the preview
                        ' always has something to draw.
                        clsPictureSymbolTitle = GetDefaultPictureSymbolTitle()

                    Else

                        clsPictureSymbolTitle = clsDetailFrameElement.DetailTitleSymbol

                    End If

                    ' draw symbol in picture box
                    DrawSymbol(clsPictureSymbolTitle, Me.Handle.ToInt32, Me.picTitleSymbol.Handle.ToInt32)


                End With


                'Initialize layer window
                'The calling page GUID is to save the last layers selected for the
                'current page type to a buffer.
                Me.MapLayers = New MapLayers(MapDocument, m_clsDetailFrameElement.PageGUID())

                m_fColor = m_clsDetailFrameElement.BackgroundColor

                GoTo Exit_Procedure

NoDetailFrame:

Exit_Procedure:

            Catch exc As Exception

                ' A failed load is shown, as Apply shows its errors.
                MsgBox(exc.Message)

            Finally

                ' Maps are read-only - If map is read-only, set properties page to read-only
                If Not MapIsNotReadOnly() Then
                    MakePropertyPageReadOnly(Me)
                End If

                'Set IsPageDirty to False as this is the initial load
                'of the dialog
                m_bDirty = False

            End Try

        End Set
    End Property
#End Region

#Region "IPropertyPage Members - IsPageDirty Property"
    Public ReadOnly Property IsPageDirty() As Boolean Implements ESRI.ArcGIS.Framework.IComPropertyPage.IsPageDirty
        Get
            'Return True if changes have been made (dirty)
            IsPageDirty = m_bDirty
        End Get
    End Property
#End Region

#Region "IPropertyPage Members - ValidCheck Function"
    Public Function ValidCheck() As Boolean Implements ESRI.ArcGIS.Framework.IComPropertyPage.ValidCheck

        '  Description:  Checks Validity of UserInput

        ValidCheck = True

    End Function
#End Region

#Region "IPropertyPage Members - Dispose Function"
    ''' <summary>
    ''' This only drops references held by the page. It does not call the UserControl Dispose path,
    ''' and any error is ignored.
    ''' </summary>
    Public Overloads Sub Dispose() Implements ESRI.ArcGIS.Framework.IComPropertyPage.Dispose
        Try

            m_clsApplication = Nothing
            MapDocument = Nothing

            m_clsDataLayersCollection = Nothing
            m_clsLocalDataLayersCollection = Nothing

            m_clsDataFramesCollection = Nothing
            m_clsLocalDataFramesCollection = Nothing

            m_clsPictureSymbolTitle = Nothing
            m_fColor = Nothing

            m_clsQueryExpr = Nothing
            m_clsDetailFrameElement = Nothing

            Me.DetailLayer = Nothing

            MapLayers = Nothing

        Catch

        Finally

        End Try

    End Sub
#End Region

End Class
