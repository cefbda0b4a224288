Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays the host for a test: a layout with the data frame "Main" (page box (1,5)-(7,10), map
''' extent (0,0)-(1000,800)), its polygon layer "Parcels" with four squares, a hidden layer
''' "Roads" and a group "Labels", and a detail frame whose envelope is (0.5,0.5)-(8,5), made the
''' running document.
''' </summary>
Public Class Host
    Implements IComPropertyPageSite

    Public ReadOnly Document As New MxDocument
    Public ReadOnly Layout As IGraphicsContainer = Document.PageLayout
    Public ReadOnly Map As New Map With {.Name = "Main"}
    Public ReadOnly DataFrame As New MapFrame With {.Name = "Main"}
    Public ReadOnly Parcels As New FeatureLayer With {.Name = "Parcels", .FeatureClass = New FeatureClass("Name")}
    Public ReadOnly Roads As New FeatureLayer With {.Name = "Roads", .FeatureClass = New FeatureClass(), .Visible = False}
    Public ReadOnly Labels As New GroupLayer With {.Name = "Labels"}
    Public ReadOnly DetailFrame As New GroupElement
    Public ReadOnly Manager As New LorleDexManager
    Public PageChanges As Integer

    Public Sub New()
        Map.Extent = Box(0, 0, 1000, 800)
        DataFrame.Geometry = Box(1, 5, 7, 10)
        DataFrame.Map = Map
        Dim pParcels As FeatureClass = Parcels.FeatureClass
        pParcels.AddFeature(Square(100, 100, 100), "A")
        pParcels.AddFeature(Square(400, 100, 100), "B")
        pParcels.AddFeature(Square(700, 500, 100), "C")
        pParcels.AddFeature(Square(950, 300, 100), "D")
        Labels.Add(New FeatureLayer With {.Name = "Names", .FeatureClass = New FeatureClass()})
        Map.AddLayer(Parcels)
        Map.AddLayer(Roads)
        Map.AddLayer(Labels)
        Document.Maps.Add(Map)
        Layout.AddElement(DataFrame, 0)

        DetailFrame.AddElement(New RectangleElement With {.Name = "MLCFRAMEENVELOPE", .Geometry = Box(0.5, 0.5, 8, 5)})
        Layout.AddElement(DetailFrame, 0)
        Dim pProps As IPropertySet = Manager.MakeDetailFrameProperties()
        pProps.SetProperty("DataFrameName", "Main")
        pProps.SetProperty("LayerName", "Parcels")
        Manager.AddDetailFrameProperties(DetailFrame, pProps)
        AppRef.RunningDocument = Document
    End Sub

    ''' <summary>The settings stored on the detail frame element.</summary>
    Public ReadOnly Property Stored As IPropertySet
        Get
            Dim pProps As IPropertySet = DetailFrame.CustomProperty
            Return pProps.GetProperty("SelriNexProperties").GetProperty("DetailFrameProperties")
        End Get
    End Property

    Public Shared Function Box(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Envelope
        Dim pEnv As New Envelope
        pEnv.PutCoords(x1, y1, x2, y2)
        Return pEnv
    End Function

    Public Shared Function Square(ByVal x As Double, ByVal y As Double, ByVal size As Double) As Polygon
        Dim pPolygon As New Polygon
        pPolygon.SetRectangle(Box(x, y, x + size, y + size))
        Return pPolygon
    End Function

    ''' <summary>The page, given the detail frame, set up and activated as the host does it.</summary>
    Public Function OpenPage() As DetailFramePropertyPage
        Dim page As New DetailFramePropertyPage
        Dim pSet As ISet = New SetClass
        pSet.Add(DetailFrame)
        page.PageSite = Me
        page.SetObjects(pSet)
        page.Activate()
        Return page
    End Function

    Public Sub PageChanged() Implements IComPropertyPageSite.PageChanged
        PageChanges += 1
    End Sub

    ''' <summary>The names of the detail frame's elements, in order.</summary>
    Public Function DetailNames() As String()
        Return Enumerable.Range(0, DetailFrame.ElementCount).Select(Function(i) DirectCast(DetailFrame.Element(i), IElementProperties).Name).ToArray()
    End Function

    ''' <summary>Sets the stored settings given as name, value pairs, then draws through the manager.</summary>
    Public Sub Draw(ByVal ParamArray settings As Object())
        For i As Integer = 0 To settings.Length - 1 Step 2
            Stored.SetProperty(settings(i), settings(i + 1))
        Next
        Manager.SetDetailFrame(DetailFrame)
        Manager.RefreshDetailFrame()
    End Sub

    Public Function Details() As MapFrame()
        Return Enumerable.Range(0, DetailFrame.ElementCount).Select(Function(i) DetailFrame.Element(i)).OfType(Of MapFrame)().ToArray()
    End Function

    Public Function Titles() As TextElement()
        Return Enumerable.Range(0, DetailFrame.ElementCount).Select(Function(i) DetailFrame.Element(i)).OfType(Of TextElement)().ToArray()
    End Function

    ''' <summary>Gives a layer the unique ID that the page gives it.</summary>
    Public Shared Sub Tag(ByVal pLayer As ILayerExtensions, ByVal sID As String)
        Dim pID As IPropertySet = New PropertySet
        pID.SetProperty("SelriNexUniqueID", sID)
        pLayer.AddExtension(pID)
    End Sub

    ''' <summary>Raises a control's Click the way a user's click does, also where it is disabled.</summary>
    Public Shared Sub Click(ByVal control As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Runs answer on the next modal dialog, from inside that dialog's message loop, and gives
    ''' back the dialog's text as seen then.
    ''' </summary>
    Public Shared Function AnswerNextDialog(ByVal answer As Action(Of Form)) As Func(Of String)
        Dim seen As String = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim dlg As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                                   If dlg Is Nothing Then Exit Sub
                                   timer.Stop()
                                   seen = String.Join(" ", dlg.Controls.Cast(Of Control)().Select(Function(c) c.Text).Prepend(dlg.Text))
                                   answer(dlg)
                               End Sub
        timer.Start()
        Return Function() seen
    End Function

    ''' <summary>
    ''' Whether a tab page itself is enabled: its Enabled reads False while the refused licence
    ''' keeps the tab control disabled, so Mono's own flag is read.
    ''' </summary>
    Public Shared Function TabEnabled(ByVal page As DetailFramePropertyPage, ByVal index As Integer) As Boolean
        Return GetType(Control).GetField("is_enabled", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .GetValue(page.SSTabDetailFrameProperties.TabPages(index))
    End Function

    Public Shared Function Find(Of T As Control)(ByVal dlg As Form, ByVal name As String) As T
        Return DirectCast(dlg.Controls.Find(name, True).First(), T)
    End Function
End Class
