' Provides an ArcMap property page for layout group elements that carry detail frame properties.
' SetObjects picks the element from the host's selection and keeps a private copy of its property
' set, and Activate then calls SetupForActivation and clears the dirty flag. Apply writes a fresh
' copy of the working set back onto the element, then has a LorleDexManager either redraw the
' details or put the frame into draft mode. The dirty flag is shared by every interface member and
' reported to the page site through SetPageDirty, and Deactivate releases all held references and
' disposes the control.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports FENDEVEXMapSeries.DetailFrameManager
Imports ESRI.ArcGIS.Framework
Imports FENDEVEXThemes
Imports FENDEVEXKey
Imports FENDEVEXLocator
Imports FENDEVEXExceptionHandler

<Microsoft.VisualBasic.ComClass("CE34CA53-E001-4384-B34A-9CECDB927264", _
"F1E72465-DF77-4F7B-BF02-06A6AB8FEFF9", "7EEC81EB-A675-4CCA-AE11-9BC902B789D7"), _
System.Runtime.InteropServices.ProgId("LorleDex.DetailFramePropertyPage")> _
Partial Public Class DetailFramePropertyPage
    Inherits System.Windows.Forms.UserControl
    Implements IComPropertyPage

    ' COM Registration
    <System.Runtime.InteropServices.ComVisible(False), System.Runtime.InteropServices.ComRegisterFunctionAttribute()> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        'Required for ArcGIS Component Category Registration
        ArcGISCategoryRegistration(registerType)
    End Sub

    <System.Runtime.InteropServices.ComVisible(False), System.Runtime.InteropServices.ComUnregisterFunctionAttribute()> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        'Required for ArcGIS Component Category Unregistration
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Builds the class's CLSID registry key from its GUID, so a GUID g gives
    ''' "HKEY_CLASSES_ROOT\CLSID\{g}". The doubled braces in the format string escape to literal
    ''' braces around the substituted value.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ElementPropertyPages.Register(regKey)
    End Sub

    ''' <summary>
    ''' Removes the same key from the ElementPropertyPages category, built exactly as in
    ''' registration so both calls target one entry.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ElementPropertyPages.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        System.Windows.Forms.Application.EnableVisualStyles()

        ' Fixed caption returned by the Title property; the Title setter ignores assignments, so
        ' this value never changes.
        Me.m_pageTitle = "Detail Frame"

    End Sub

#End Region

#Region "Class Level Declarations"
    ''' <summary>
    ''' Working property set for the element being edited, set only in SetObjects and copied again
    ''' in Apply before it is stored.
    ''' </summary>
    Private m_DetailFrameProperties As ESRI.ArcGIS.esriSystem.IPropertySet
    ''' <summary>
    ''' Group element being edited; when several selected elements qualify, it is the last one
    ''' SetObjects finds.
    ''' </summary>
    Private m_DetailFrameElement As ESRI.ArcGIS.Carto.IGroupElement
    ''' <summary>
    ''' Changed only through SetPageDirty so the page site hears about every transition.
    ''' </summary>
    Private m_dirtyFlag As Boolean = False
    Private m_pageSite As ESRI.ArcGIS.Framework.IComPropertyPageSite
    Private m_bInitializing As Boolean = True
    Private m_pageTitle As String
    Private m_pDataFrames As Collection
    Private m_pDetailLayers As Collection


    Private m_pMapSeriesManager As FENDEVEXMapSeries.MapSeriesManager
    Private m_pExpressionBuilder As FENDEVEXExpressions.ExpressionEditor
    Private m_pTmpTitleFontSymbol As ESRI.ArcGIS.Display.ISimpleTextSymbol

    'Working copies of the detail frame properties, named as in LorleDexManager
    Private m_sDataFrameName As String
    Private m_sLayerName As String
    Private m_lSelectionOption As Integer
    Private m_dDetailHeight As Double
    Private m_dDetailWidth As Double
    Private m_dDetailMarginTop As Double
    Private m_dDetailMarginBottom As Double
    Private m_dDetailMarginLeft As Double
    Private m_dDetailMarginRight As Double
    Private m_lScaleOption As Integer
    Private m_sScaleMarginType As String
    Private m_dScaleMarginDistance As Double
    Private m_dScaleFixedScale As Double
    Private m_dScaleRounding As Double
    Private m_dScaleMinimum As Double
    Private m_dScaleMaximum As Double
    Private m_lLayersOption As Integer
    Private m_pSelectedLayers As ESRI.ArcGIS.esriSystem.IPropertySet
    Private m_bTurnOnLayers As Boolean
    Private m_iNewLayerOption As Short
    Private m_bAddTitle As Boolean
    Private m_sTitleExpression As String
    Private m_pTitleFontSymbol As ESRI.ArcGIS.Display.ISimpleTextSymbol
    Private m_lTitlePositionOption As Object
    Private m_dTitleOffset As Double
    Private m_dTitleRotation As Double
    Private m_lDetailOrderOption As Double
    Private m_bDetailOrderAcrossFirst As Boolean
    Private m_bAllowFrameExpansion As Boolean
    Private m_bCanDrawDetailFrame As Boolean
    Private m_bValidDataFrame As Boolean
    Private m_bValidLayer As Boolean
    Private m_bValidSizing As Boolean
    Private m_pDataFrame As ESRI.ArcGIS.Carto.IMapFrame
    Private m_pMapSeriesFrames As Collection

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Acts only when the value changes, so repeated calls with the same value do not raise
    ''' PageChanged again. The site check covers calls made before the host has assigned PageSite.
    ''' </summary>
    Private Sub SetPageDirty(ByVal dirty As Boolean)
        If Me.m_dirtyFlag <> dirty Then
            Me.m_dirtyFlag = dirty
            If m_pageSite Is Nothing = False Then
                Me.m_pageSite.PageChanged()
            End If
        End If
    End Sub

#End Region

#Region "IComPropertyPage Interface Implementation"
    ''' <summary>
    ''' Clears the dirty flag after setup so that filling the controls from the properties does not
    ''' leave the page marked as changed. The control's window handle is returned as an integer for
    ''' the host to embed.
    ''' </summary>
    Public Function Activate() As Integer Implements IComPropertyPage.Activate
        Me.SetupForActivation()
        Me.SetPageDirty(False)

        Return Me.Handle.ToInt32()
    End Function

    ''' <summary>
    ''' Returns True as soon as one selected object is a group element with detail frame properties.
    ''' A Nothing or empty set returns False without being enumerated.
    ''' </summary>
    Public Function Applies(ByVal objects As ESRI.ArcGIS.esriSystem.ISet) As Boolean Implements IComPropertyPage.Applies
        If objects Is Nothing = True Then Return False
        If objects.Count = 0 Then Return False

        Dim found As Boolean = False
        Dim obj As Object = Nothing
        ' Resets the enumerator first, because the set may still hold a cursor position left over
        ' from an earlier pass.
        objects.Reset()
        obj = objects.Next
        Do While obj Is Nothing = False
            If TypeOf obj Is ESRI.ArcGIS.Carto.IGroupElement = True Then
                Dim pGroupElement As ESRI.ArcGIS.Carto.IGroupElement = obj
                If General_Functions.HasDetailFrameProperties(pGroupElement) = True Then
                    found = True
                    Exit Do
                End If
            End If

            obj = objects.Next()
        Loop

        Return found
    End Function

    Public Sub Apply() Implements IComPropertyPage.Apply
        Try

            ' Nothing is written when the page has not been changed, so Apply on a clean page is a
            ' no-op.
            If Me.m_dirtyFlag = True Then
                '
                'get a copy of the propertyset object so that everything is set
                'need to call SetDetailFrameProperties
                'this makes sure that the detail frame is added such that layout obejct selections will work
                'but when set the propertySet object must be remade.  So it is remade and
                'set to everything gets set, AKA everything needs to be passed in twice
                '
                Dim pObjectCopy As ESRI.ArcGIS.esriSystem.IObjectCopy = New ESRI.ArcGIS.esriSystem.ObjectCopy
                ' Copies the working set so that the element receives its own set, while later
                ' edits on the page keep changing only the working copy until the next Apply.
                Dim pPropertySet As ESRI.ArcGIS.esriSystem.IPropertySet = pObjectCopy.Copy(Me.m_DetailFrameProperties)
                General_Functions.SetDetailFrameProperties(Me.m_DetailFrameElement, pPropertySet)

                'now you can draw that detail.
                Dim pDetailFrameManager As New LorleDexManager
                ' Binds the manager to the element that was just updated, so CanDrawDetails and
                ' DraftMode act on the new properties.
                pDetailFrameManager.SetDetailFrame(Me.m_DetailFrameElement)

                '
                'make sure everything is set, especially if invalid selections are present
                '
                If pDetailFrameManager.CanDrawDetails(Me.m_DetailFrameElement) = True Then
                    Dim pFrameElement As ESRI.ArcGIS.Carto.IFrameElement
                    pFrameElement = Me.m_DetailFrameElement
                    ' A frame already in draft mode gets the manager's draft drawing instead of a
                    ' full layout refresh.
                    If pFrameElement.DraftMode = True Then
                        pDetailFrameManager.DraftMode()
                    Else
                        Dim pCommand As ESRI.ArcGIS.Framework.ICommandItem
                        Dim obj As Object
                        Dim pApp As ESRI.ArcGIS.Framework.IApplication
                        ' Reaches the running application through AppRef and looks up the refresh
                        ' command by its UID. If the command is not loaded, no refresh happens.
                        obj = CreateObject("esriFramework.AppRef")
                        pApp = obj
                        Dim pID As ESRI.ArcGIS.esriSystem.IUID
                        pID = New ESRI.ArcGIS.esriSystem.UID
                        pID.Value = "FENDEVEXLayoutsCmds.RefreshLayout"
                        pCommand = pApp.Document.CommandBars.Find(pID)
                        If pCommand Is Nothing = False Then
                            pCommand.Execute()
                        End If
                    End If
                Else
                    ' When details cannot be drawn, the frame is forced into draft mode and the
                    ' user is told why, so invalid settings still reach the element.
                    pDetailFrameManager.DraftMode()
                    Dim pFrameElement As ESRI.ArcGIS.Carto.IFrameElement
                    pFrameElement = Me.m_DetailFrameElement
                    pFrameElement.DraftMode = True
                    MsgBox("Detail maps can not be drawn with current properties.", MsgBoxStyle.Information, "Properties Incomplete")
                End If


                ' Reached only when no exception was thrown; after a failure the page stays dirty
                ' and the user can apply again.
                Me.SetPageDirty(False)
            End If
        Catch ex As Exception
            ' Errors are reported in a dialog rather than rethrown to the host.
            HandledExceptionManager.ShowDialog("An error has occured while attempting to apply detail frame properties." + vbCrLf, "", "", ex, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, HandledExceptionManager.UserErrorDefaultButton.Default)
        End Try
    End Sub

    ''' <summary>
    ''' Only clears the flag. Page edits live in the working copy and never reached the element, so
    ''' nothing on the element needs restoring.
    ''' </summary>
    Public Sub Cancel() Implements IComPropertyPage.Cancel
        If Me.m_dirtyFlag = True Then
            'reset page flag
            Me.SetPageDirty(False)
        End If
    End Sub

    ''' <summary>
    ''' Drops every COM and helper reference held for the element and then disposes the control
    ''' itself.
    ''' </summary>
    Public Sub Deactivate() Implements IComPropertyPage.Deactivate
        m_DetailFrameProperties = Nothing
        m_DetailFrameElement = Nothing

        m_pDataFrames = Nothing
        m_pDetailLayers = Nothing
        m_pDataFrame = Nothing
        m_pMapSeriesManager = Nothing
        m_pExpressionBuilder = Nothing
        m_pTmpTitleFontSymbol = Nothing

        Me.Dispose(True)
    End Sub

    ''' <summary>
    ''' Named Height1 because UserControl already has a Height member; it simply forwards the
    ''' control's height, as Width1 does for width.
    ''' </summary>
    Public ReadOnly Property Height1() As Integer Implements IComPropertyPage.Height
        Get
            Height1 = Me.Height
        End Get
    End Property

    Public ReadOnly Property HelpContextID(ByVal controlID As Integer) As Integer Implements IComPropertyPage.HelpContextID
        Get
            ' Assigning Nothing to an Integer yields 0, so no help context is offered for any
            ' control.
            HelpContextID = Nothing
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements IComPropertyPage.HelpFile
        Get
            HelpFile = String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Hide1 and Show1 are empty implementations, named this way to avoid clashing with
    ''' Control.Hide and Control.Show.
    ''' </summary>
    Public Sub Hide1() Implements IComPropertyPage.Hide
    End Sub

    Public ReadOnly Property IsPageDirty() As Boolean Implements IComPropertyPage.IsPageDirty
        Get
            IsPageDirty = Me.m_dirtyFlag
        End Get
    End Property

    Public WriteOnly Property PageSite() As ESRI.ArcGIS.Framework.IComPropertyPageSite Implements IComPropertyPage.PageSite
        Set(ByVal Value As ESRI.ArcGIS.Framework.IComPropertyPageSite)
            m_pageSite = Value
        End Set
    End Property

    Public Property Priority() As Integer Implements IComPropertyPage.Priority
        Get
            ' Always reports priority 0; the setter discards assigned values.
            Priority = 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' A Nothing or empty set returns at once and leaves any earlier element and properties in
    ''' place. Otherwise the whole set is scanned without stopping, so the last qualifying element
    ''' wins.
    ''' </summary>
    Public Sub SetObjects(ByVal objects As ESRI.ArcGIS.esriSystem.ISet) Implements IComPropertyPage.SetObjects

        If objects Is Nothing = True Then Exit Sub
        If objects.Count = 0 Then Exit Sub

        Dim obj As Object = Nothing
        objects.Reset()
        obj = objects.Next
        Do While obj Is Nothing = False
            If TypeOf obj Is ESRI.ArcGIS.Carto.IGroupElement = True Then
                Dim pGroupElement As ESRI.ArcGIS.Carto.IGroupElement = obj
                If General_Functions.HasDetailFrameProperties(pGroupElement) = True Then
                    Me.m_DetailFrameElement = pGroupElement


                    Dim pTmpPropertySet As IPropertySet = General_Functions.GetDetailFrameProperties(pGroupElement)
                    'make a copy that can be modified with out modifying the original
                    Dim pObjectCopy As ESRI.ArcGIS.esriSystem.IObjectCopy = New ESRI.ArcGIS.esriSystem.ObjectCopy
                    ' The page edits this copy, so the element's stored properties stay untouched
                    ' until Apply.
                    Me.m_DetailFrameProperties = pObjectCopy.Copy(pTmpPropertySet)

                End If
            End If

            obj = objects.Next()
        Loop
    End Sub

    Public Sub Show1() Implements IComPropertyPage.Show
    End Sub

    Public Property Title() As String Implements IComPropertyPage.Title
        Get
            Title = Me.m_pageTitle
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Public ReadOnly Property Width1() As Integer Implements IComPropertyPage.Width
        Get
            Width1 = Me.Width
        End Get
    End Property

#End Region


End Class
