' Stand-ins for the maker's libraries that LorleDex calls: the map series, key, locator and
' thematic managers, the expression evaluator and its editor, the exception dialog and the
' licence check. Small working replacements of the called members only.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem

Namespace FENDEVEXSeries

    ''' <summary>
    ''' A frame's series settings live in its custom properties as "SelriNexProperties" →
    ''' a named set, as the detail frame's do.
    ''' </summary>
    Public Module SeriesProperties

        Public Function SeriesSet(ByVal pFrame As IMapFrame, ByVal sName As String) As IPropertySet
            Dim pProps As IPropertySet = TryCast(DirectCast(pFrame, IElementProperties).CustomProperty, IPropertySet)
            If pProps Is Nothing Then Return Nothing
            Try
                Return TryCast(DirectCast(pProps.GetProperty("SelriNexProperties"), IPropertySet).GetProperty(sName), IPropertySet)
            Catch ex As ArgumentException
                Return Nothing
            End Try
        End Function

        Public Sub RemoveSeriesSet(ByVal pFrame As IMapFrame, ByVal sName As String)
            If SeriesSet(pFrame, sName) Is Nothing Then Exit Sub
            Dim pProps As IPropertySet = DirectCast(pFrame, IElementProperties).CustomProperty
            DirectCast(pProps.GetProperty("SelriNexProperties"), IPropertySet).RemoveProperty(sName)
        End Sub

    End Module

End Namespace

Namespace FENDEVEXMapSeries

    Public Interface MapSeriesManager
        Function IsMapSeriesFrame(ByVal pMapFrame As IMapFrame) As Boolean
        Function CanDrawPages(ByVal pMapFrame As IMapFrame) As Boolean
    End Interface

    ''' <summary>
    ''' A map series frame holds a "MapSeriesProperties" set whose "IndexLayerName" names a
    ''' polygon layer of its map; page n is that layer's n-th feature.
    ''' </summary>
    Public Class FENDEVEXMapSeriesManager
        Implements MapSeriesManager

        Private m_pMapFrame As IMapFrame

        Public Function IsMapSeriesFrame(ByVal pMapFrame As IMapFrame) As Boolean Implements MapSeriesManager.IsMapSeriesFrame
            Return FENDEVEXSeries.SeriesSet(pMapFrame, "MapSeriesProperties") IsNot Nothing
        End Function

        Private Function IndexLayer(ByVal pMapFrame As IMapFrame) As IFeatureLayer
            Dim pSeries As IPropertySet = FENDEVEXSeries.SeriesSet(pMapFrame, "MapSeriesProperties")
            If pSeries Is Nothing Then Return Nothing
            Dim sName As String = pSeries.GetProperty("IndexLayerName")
            For i As Integer = 0 To pMapFrame.Map.LayerCount - 1
                If TypeOf pMapFrame.Map.Layer(i) Is IFeatureLayer AndAlso pMapFrame.Map.Layer(i).Name = sName Then Return pMapFrame.Map.Layer(i)
            Next
            Return Nothing
        End Function

        Public Function CanDrawPages(ByVal pMapFrame As IMapFrame) As Boolean Implements MapSeriesManager.CanDrawPages
            Return IndexLayer(pMapFrame) IsNot Nothing
        End Function

        Public Sub Reset()
            m_pMapFrame = Nothing
        End Sub

        Public Sub SetMapFrame(ByVal pMapFrame As IMapFrame)
            m_pMapFrame = pMapFrame
        End Sub

        Public ReadOnly Property DefaultPage As Integer
            Get
                Return 1
            End Get
        End Property

        Public Function GetPageFeature(ByVal lPage As Integer) As IFeature
            Dim pCursor As IFeatureCursor = IndexLayer(m_pMapFrame).FeatureClass.Search(Nothing, False)
            Dim pFeature As IFeature = Nothing
            For i As Integer = 1 To lPage
                pFeature = pCursor.NextFeature()
            Next
            Return pFeature
        End Function

        Public Sub RemoveSeriesProperties(ByVal pMapFrame As IMapFrame)
            FENDEVEXSeries.RemoveSeriesSet(pMapFrame, "MapSeriesProperties")
        End Sub
    End Class

End Namespace

Namespace FENDEVEXKey

    Public Class FENDEVEXSeriesKeyManager

        Public Function IsSeriesKeyFrame(ByVal pMapFrame As IMapFrame) As Boolean
            Return FENDEVEXSeries.SeriesSet(pMapFrame, "SeriesKeyProperties") IsNot Nothing
        End Function

        Public Sub RemoveKeyProperties(ByVal pMapFrame As IMapFrame)
            FENDEVEXSeries.RemoveSeriesSet(pMapFrame, "SeriesKeyProperties")
        End Sub
    End Class

End Namespace

Namespace FENDEVEXLocator

    Public Class FENDEVEXSeriesLocatorManager

        Public Function IsSeriesLocatorFrame(ByVal pMapFrame As IMapFrame) As Boolean
            Return FENDEVEXSeries.SeriesSet(pMapFrame, "SeriesLocatorProperties") IsNot Nothing
        End Function

        Public Sub RemoveLocatorProperties(ByVal pMapFrame As IMapFrame)
            FENDEVEXSeries.RemoveSeriesSet(pMapFrame, "SeriesLocatorProperties")
        End Sub
    End Class

End Namespace

Namespace FENDEVEXThemes

    Public Class FENDEVEXThematicSeriesManager

        Public Function IsThematicSeriesFrame(ByVal pMapFrame As IMapFrame) As Boolean
            Return FENDEVEXSeries.SeriesSet(pMapFrame, "ThematicSeriesProperties") IsNot Nothing
        End Function

        Public Sub RemoveSeriesProperties(ByVal pMapFrame As IMapFrame)
            FENDEVEXSeries.RemoveSeriesSet(pMapFrame, "ThematicSeriesProperties")
        End Sub
    End Class

End Namespace

Namespace FENDEVEXExpressions

    Public Interface ExpressionEditor
        Function EditExpression(ByVal pTable As ITable, ByVal sExpression As String, ByVal colNumericFields As Collection, ByVal colAlphaFields As Collection) As String
    End Interface

    ''' <summary>Expressions mix text, [FIELD] tokens for the row's values and $$NAME tokens for extra items.</summary>
    Public Class FENDEVEXExpressionEvaluator
        Implements ExpressionEditor

        Public Function MakeLabel(ByVal pTable As ITable, ByVal pRow As IRow, ByVal sExpression As String, ByVal colItems As Collection) As String
            Dim sLabel As String = System.Text.RegularExpressions.Regex.Replace(sExpression, "\$\$(\w+)", _
                Function(m) If(colItems.Contains(m.Groups(1).Value), CStr(colItems(m.Groups(1).Value)), m.Value))
            Return System.Text.RegularExpressions.Regex.Replace(sLabel, "\[([^\]]+)\]", _
                Function(m) If(pTable.FindField(m.Groups(1).Value) < 0, m.Value, CStr(pRow.Value(pTable.FindField(m.Groups(1).Value)))))
        End Function

        ''' <summary>
        ''' Lists the table's fields and the extra tokens; a double click inserts one. Returns the
        ''' edited text, or "" on Cancel.
        ''' </summary>
        Public Function EditExpression(ByVal pTable As ITable, ByVal sExpression As String, ByVal colNumericFields As Collection, ByVal colAlphaFields As Collection) As String Implements ExpressionEditor.EditExpression
            Using dlg As New Form, lstFields As New ListBox, txtExpression As New TextBox
                dlg.Text = "Expression"
                dlg.ClientSize = New System.Drawing.Size(300, 220)
                lstFields.Name = "lstFields"
                lstFields.SetBounds(10, 10, 280, 110)
                If pTable IsNot Nothing Then
                    For i As Integer = 0 To pTable.Fields.FieldCount - 1
                        lstFields.Items.Add("[" & pTable.Fields.Field(i).Name & "]")
                    Next
                End If
                For Each sToken As String In colNumericFields
                    lstFields.Items.Add(sToken)
                Next
                txtExpression.Name = "txtExpression"
                txtExpression.SetBounds(10, 130, 280, 20)
                txtExpression.Text = sExpression
                AddHandler lstFields.DoubleClick, Sub() If lstFields.SelectedItem IsNot Nothing Then txtExpression.SelectedText = lstFields.SelectedItem.ToString()
                If Not ESRI.ArcGIS.DisplayUI.StubDialog.ShowOkCancel(dlg, lstFields, txtExpression) Then Return ""
                Return txtExpression.Text
            End Using
        End Function
    End Class

End Namespace

Namespace FENDEVEXExceptionHandler

    Public Class HandledExceptionManager

        Public Enum UserErrorDefaultButton
            [Default] = 0
            Button1 = 1
            Button2 = 2
            Button3 = 3
        End Enum

        ''' <summary>A message box with the text and the exception's message.</summary>
        Public Shared Function ShowDialog(ByVal strWhatHappened As String, ByVal strHowUserAffected As String, ByVal strWhatUserCanDo As String, _
                ByVal objException As Exception, ByVal Buttons As MessageBoxButtons, ByVal Icon As MessageBoxIcon, _
                ByVal DefaultButton As UserErrorDefaultButton) As DialogResult
            Dim sText As String = strWhatHappened & If(objException Is Nothing, "", objException.Message)
            Return MessageBox.Show(sText, "Error", Buttons, Icon)
        End Function
    End Class

End Namespace

Namespace FENDEVEXLicensing

    ''' <summary>The licence server cannot be reached here: every check is refused.</summary>
    Public Module LicenseCheck

        Public Function LicenseLevel(ByRef bLicensed As Boolean) As Integer
            bLicensed = False
            Return 0
        End Function

    End Module

End Namespace

Namespace FENDEVEXLayoutsCmds

    ''' <summary>
    ''' The layout refresh command: redraws every detail frame group of the running document's
    ''' layout through the LorleDex manager.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("FENDEVEXLayoutsCmds.RefreshLayout")> _
    Public Class RefreshLayout
        Implements ESRI.ArcGIS.Framework.ICommandItem

        Public Sub Execute() Implements ESRI.ArcGIS.Framework.ICommandItem.Execute
            Dim pApp As ESRI.ArcGIS.Framework.IApplication = CreateObject("esriFramework.AppRef")
            Dim pContainer As IGraphicsContainer = DirectCast(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).PageLayout
            Dim groups As New List(Of IGroupElement)
            pContainer.Reset()
            Dim pElement As IElement = pContainer.Next()
            Do Until pElement Is Nothing
                If TypeOf pElement Is IGroupElement Then groups.Add(pElement)
                pElement = pContainer.Next()
            Loop
            For Each pGroup As IGroupElement In groups
                Dim pManager As Object = CreateObject("LorleDex.LorleDexManager")
                If pManager.IsDetailFrameElement(pGroup) Then
                    pManager.SetDetailFrame(pGroup)
                    pManager.RefreshDetailFrame()
                End If
            Next
        End Sub
    End Class

End Namespace
