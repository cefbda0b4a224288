' The host's part for LorleDex, in one small program: it reads a document, makes it the running
' application's, registers the property page and opens it in a property sheet for the detail
' frame. After each Apply or Refresh Layout it prints what the detail frame holds.
'
'   Example.exe <document> [button ...]    the named sheet buttons are pressed in order once shown
'
' The document is plain text, one item a line; blank lines and lines starting with # are skipped.
' Sizes and boxes on the page are in inches, map extents in meters.
'   page <width> <height>
'   frame <name> <x1> <y1> <x2> <y2> <map x1> <map y1> <map x2> <map y2>    a data frame
'   layer <name>                              a polygon layer of the last data frame
'   feature <name> <WKT>                      a feature of the last layer, with its Name field
'   detail <x1> <y1> <x2> <y2> <frame> <layer>   the detail frame: its box, data frame and layer
'   title <expression>                        titles the detail maps with an expression
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

Module Example

    Private Function Box(ByVal p As String(), ByVal i As Integer) As Envelope
        Dim pEnv As New Envelope
        pEnv.PutCoords(Val(p(i)), Val(p(i + 1)), Val(p(i + 2)), Val(p(i + 3)))
        Return pEnv
    End Function

    Private Function Shape(ByVal sWkt As String) As IGeometry
        Dim pPolygon As New Polygon
        Dim ring = New NetTopologySuite.IO.WKTReader().Read(sWkt).Coordinates
        For Each c In ring.Take(ring.Length - 1)
            pPolygon.AddPoint(c.X, c.Y)
        Next
        Return pPolygon
    End Function

    ''' <summary>Builds the document, makes it the running one, and gives back its detail frame.</summary>
    Private Function ReadDocument(ByVal sPath As String) As IGroupElement
        Dim pDoc As New MxDocument
        Dim pLayout As IGraphicsContainer = pDoc.PageLayout
        Dim pMap As IMap = Nothing
        Dim pClass As FeatureClass = Nothing
        Dim pDetail As GroupElement = Nothing
        Dim pManager As New LorleDexManager
        For Each sLine As String In IO.File.ReadAllLines(sPath).Select(Function(l) l.Trim()).Where(Function(l) l <> "" And Not l.StartsWith("#"))
            Dim p As String() = sLine.Split(New Char() {" "c}, 3)
            Dim w As String() = sLine.Split(" "c)
            Select Case p(0)
                Case "page"
                    Dim pPage As Page = DirectCast(pDoc.PageLayout, IPageLayout).Page
                    pPage.Width = Val(w(1))
                    pPage.Height = Val(w(2))
                Case "frame"
                    pMap = New Map With {.Name = w(1), .Extent = Box(w, 6)}
                    pDoc.Maps.Add(pMap)
                    pLayout.AddElement(New MapFrame With {.Name = w(1), .Geometry = Box(w, 2), .Map = pMap}, 0)
                Case "layer"
                    pClass = New FeatureClass("Name")
                    pMap.AddLayer(New FeatureLayer With {.Name = p(1), .FeatureClass = pClass})
                Case "feature"
                    pClass.AddFeature(Shape(p(2)), p(1))
                Case "detail"
                    pDetail = New GroupElement
                    pDetail.AddElement(New RectangleElement With {.Name = "MLCFRAMEENVELOPE", .Geometry = Box(w, 1)})
                    pLayout.AddElement(pDetail, 0)
                    Dim pProps As IPropertySet = pManager.MakeDetailFrameProperties()
                    pProps.SetProperty("DataFrameName", w(5))
                    pProps.SetProperty("LayerName", w(6))
                    pManager.AddDetailFrameProperties(pDetail, pProps)
                Case "title"
                    Dim pProps As IPropertySet = DirectCast(pDetail.CustomProperty, IPropertySet).GetProperty("SelriNexProperties").GetProperty("DetailFrameProperties")
                    pProps.SetProperty("AddTitle", True)
                    pProps.SetProperty("TitleExpression", sLine.Substring(6))
            End Select
        Next
        AppRef.RunningDocument = pDoc
        Return pDetail
    End Function

    Public Sub Main(ByVal args As String())
        Dim pDetail As IGroupElement = ReadDocument(args(0))
        DetailFramePropertyPage.RegisterFunction(GetType(DetailFramePropertyPage))
        Application.Run(New PropertySheet(pDetail, args.Skip(1)))
    End Sub

End Module

''' <summary>The host's property sheet, holding the detail frame page.</summary>
Public Class PropertySheet
    Inherits Form
    Implements IComPropertyPageSite

    Private ReadOnly m_page As New DetailFramePropertyPage
    Private ReadOnly m_detail As IGroupElement
    Private ReadOnly m_press As IEnumerable(Of String)
    Private ReadOnly m_apply As New Button With {.Text = "Apply", .Enabled = False}
    Private ReadOnly m_buttons As Control

    Public Sub New(ByVal pDetail As IGroupElement, ByVal press As IEnumerable(Of String))
        m_detail = pDetail
        m_press = press
        Text = "Properties"
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        Dim cmdRefresh As New Button With {.Text = "Refresh Layout", .Width = 110}
        Dim cmdCancel As New Button With {.Text = "Cancel"}
        Dim cmdOK As New Button With {.Text = "OK"}
        buttons.Controls.AddRange(New Control() {m_apply, cmdCancel, cmdOK, cmdRefresh})
        m_buttons = buttons
        AddHandler m_apply.Click, Sub() ApplyPage()
        AddHandler cmdOK.Click, Sub()
                                    ApplyPage()
                                    Close()
                                End Sub
        AddHandler cmdCancel.Click, Sub()
                                        m_page.Cancel()
                                        Close()
                                    End Sub
        AddHandler cmdRefresh.Click, Sub() RefreshLayout()
        Controls.Add(m_page)
        Controls.Add(buttons)
        ClientSize = New Drawing.Size(m_page.Width, m_page.Height + buttons.Height)

        Dim pSet As ISet = New SetClass
        pSet.Add(pDetail)
        If m_page.Applies(pSet) Then
            m_page.PageSite = Me
            m_page.SetObjects(pSet)
            m_page.Activate()
            Console.WriteLine("Page """ & m_page.Title & """ opened on the detail frame.")
        End If
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        For Each sButton As String In m_press
            m_buttons.Controls.OfType(Of Button)().First(Function(b) b.Text = sButton).PerformClick()
        Next
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        m_page.Deactivate()
        MyBase.OnFormClosed(e)
    End Sub

    Public Sub PageChanged() Implements IComPropertyPageSite.PageChanged
        m_apply.Enabled = m_page.IsPageDirty
    End Sub

    Private Sub ApplyPage()
        m_page.Apply()
        m_apply.Enabled = m_page.IsPageDirty
        PrintDetailFrame("Apply")
    End Sub

    Private Sub RefreshLayout()
        Dim pApp As IApplication = New AppRef
        Dim pID As IUID = New UID With {.Value = "FENDEVEXLayoutsCmds.RefreshLayout"}
        Dim pCommand As ICommandItem = pApp.Document.CommandBars.Find(pID)
        If pCommand IsNot Nothing Then pCommand.Execute()
        PrintDetailFrame("Refresh Layout")
    End Sub

    Private Sub PrintDetailFrame(ByVal sAfter As String)
        Console.WriteLine("After " & sAfter & ", the detail frame holds:")
        For i As Integer = 0 To m_detail.ElementCount - 1
            Dim pElement As IElement = m_detail.Element(i)
            Dim pEnv As IEnvelope = pElement.Geometry.Envelope
            Dim sLine As String = String.Format("  {0,-18} ({1:0.##}, {2:0.##}) - ({3:0.##}, {4:0.##})", DirectCast(pElement, IElementProperties).Name, pEnv.XMin, pEnv.YMin, pEnv.XMax, pEnv.YMax)
            If TypeOf pElement Is ITextElement Then sLine &= "  """ & DirectCast(pElement, ITextElement).Text & """"
            Console.WriteLine(sLine)
        Next
    End Sub
End Class
