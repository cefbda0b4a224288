' Stand-in for the host's ArcObjects library, namespaces ESRI.ArcGIS.Framework,
' ESRI.ArcGIS.ArcMapUI and ESRI.ArcGIS.ADF.CATIDs: the running application (AppRef) with its
' document, command bars and status bar, the property page contract, and the registration of
' element property pages. The host program itself is not rebuilt.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Framework

    Public Interface IComPropertyPageSite
        Sub PageChanged()
    End Interface

    Public Interface IComPropertyPage
        Function Activate() As Integer
        Function Applies(ByVal objects As ISet) As Boolean
        Sub Apply()
        Sub Cancel()
        Sub Deactivate()
        ReadOnly Property Height As Integer
        ReadOnly Property HelpContextID(ByVal controlID As Integer) As Integer
        ReadOnly Property HelpFile As String
        Sub Hide()
        ReadOnly Property IsPageDirty As Boolean
        WriteOnly Property PageSite As IComPropertyPageSite
        Property Priority As Integer
        Sub SetObjects(ByVal objects As ISet)
        Sub Show()
        Property Title As String
        ReadOnly Property Width As Integer
    End Interface

    Public Interface ICommandItem
        Sub Execute()
    End Interface

    Public Interface ICommandBars
        Function Find(ByVal identifier As Object) As ICommandItem
    End Interface

    ''' <summary>Finds a command by the ProgId in the UID; Nothing when no loaded class has it.</summary>
    Public Class CommandBars
        Implements ICommandBars

        ''' <summary>
        ''' This stub builds a new instance of the class named by the UID's Value, unlike ArcMap,
        ''' which returns the item already on its command bars. Any failure gives Nothing.
        ''' </summary>
        Public Function Find(ByVal identifier As Object) As ICommandItem Implements ICommandBars.Find
            Try
                Return TryCast(CreateObject(CStr(DirectCast(identifier, IUID).Value)), ICommandItem)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Class

    Public Interface IDocument
        ReadOnly Property CommandBars As ICommandBars
    End Interface

    Public Interface IAnimationProgressor
        Sub Show()
        Sub Hide()
        Sub Play(ByVal startFrame As Integer, ByVal endFrame As Integer, ByVal repeat As Integer)
        Sub [Stop]()
    End Interface

    Public Class AnimationProgressor
        Implements IAnimationProgressor

        Public Property Visible As Boolean
        Public Property Playing As Boolean

        Public Sub Show() Implements IAnimationProgressor.Show
            Visible = True
        End Sub

        Public Sub Hide() Implements IAnimationProgressor.Hide
            Visible = False
        End Sub

        ''' <summary>
        ''' The frame range and repeat count are ignored and only the Playing flag changes, whereas
        ''' ArcMap plays those frames of the status bar animation.
        ''' </summary>
        Public Sub Play(ByVal startFrame As Integer, ByVal endFrame As Integer, ByVal repeat As Integer) Implements IAnimationProgressor.Play
            Playing = True
        End Sub

        Public Sub [Stop]() Implements IAnimationProgressor.Stop
            Playing = False
        End Sub
    End Class

    Public Interface IStatusBar
        Property Message(ByVal pane As Integer) As String
        ReadOnly Property ProgressAnimation As IAnimationProgressor
    End Interface

    ''' <summary>Holds each pane's message; History keeps every message shown, in order.</summary>
    Public Class StatusBar
        Implements IStatusBar

        Private ReadOnly m_messages As New Dictionary(Of Integer, String)
        Public ReadOnly History As New List(Of String)

        Public Property Message(ByVal pane As Integer) As String Implements IStatusBar.Message
            Get
                Dim s As String = Nothing
                m_messages.TryGetValue(pane, s)
                Return s
            End Get
            Set(ByVal value As String)
                m_messages(pane) = value
                History.Add(value)
            End Set
        End Property

        Public ReadOnly Property ProgressAnimation As IAnimationProgressor = New AnimationProgressor Implements IStatusBar.ProgressAnimation
    End Class

    Public Interface IApplication
        ReadOnly Property Document As IDocument
        ReadOnly Property StatusBar As IStatusBar
    End Interface

    ''' <summary>
    ''' Answers with the running application: the document and status bar that the host (the
    ''' example, or a test) set up.
    ''' </summary>
    <ProgId("esriFramework.AppRef")> _
    Public Class AppRef
        Implements IApplication

        Public Shared Property RunningDocument As IDocument
        Public Shared Property RunningStatusBar As New StatusBar

        Public ReadOnly Property Document As IDocument Implements IApplication.Document
            Get
                Return RunningDocument
            End Get
        End Property

        Public ReadOnly Property StatusBar As IStatusBar Implements IApplication.StatusBar
            Get
                Return RunningStatusBar
            End Get
        End Property
    End Class

    Public Interface IMouseCursor
        Sub SetCursor(ByVal cursor As Object)
    End Interface

    ''' <summary>Cursor 2 is the hourglass.</summary>
    Public Class MouseCursorClass
        Implements IMouseCursor

        Public Sub SetCursor(ByVal cursor As Object) Implements IMouseCursor.SetCursor
            ' Any number but 2 shows the default arrow here, while the framework maps other
            ' standard cursor numbers to their own shapes.
            System.Windows.Forms.Cursor.Current = If(CInt(cursor) = 2, System.Windows.Forms.Cursors.WaitCursor, System.Windows.Forms.Cursors.Default)
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxDocument
        ReadOnly Property PageLayout As IPageLayout
        ReadOnly Property ActiveView As IActiveView
        ReadOnly Property Maps As IMaps
        Sub UpdateContents()
    End Interface

    Public Class MxDocument
        Implements IMxDocument, Framework.IDocument

        Private ReadOnly m_layout As New PageLayout
        Private ReadOnly m_maps As New Maps
        Private ReadOnly m_commandBars As New Framework.CommandBars

        Public ReadOnly Property PageLayout As IPageLayout Implements IMxDocument.PageLayout
            Get
                Return m_layout
            End Get
        End Property

        ''' <summary>The layout view.</summary>
        Public ReadOnly Property ActiveView As IActiveView Implements IMxDocument.ActiveView
            Get
                ' Always the page layout in this stub, whereas ArcMap returns whichever of the
                ' data view and the layout view is active.
                Return m_layout
            End Get
        End Property

        Public ReadOnly Property Maps As IMaps Implements IMxDocument.Maps
            Get
                Return m_maps
            End Get
        End Property

        Public ReadOnly Property CommandBars As Framework.ICommandBars Implements Framework.IDocument.CommandBars
            Get
                Return m_commandBars
            End Get
        End Property

        ''' <summary>The table of contents is not rebuilt; there is nothing to refresh.</summary>
        Public Sub UpdateContents() Implements IMxDocument.UpdateContents
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.ADF.CATIDs

    ''' <summary>Lists a class in the element property pages category of the registry.</summary>
    Public Class ElementPropertyPages

        Public Const CATID As String = "{6A8E2F14-5C1B-4E3D-9F07-2B4C8D1E6A93}"

        Private Shared Function CategoryKey(ByVal regKey As String) As String
            Return regKey.Substring(regKey.IndexOf("\"c) + 1) & "\Implemented Categories\" & CATID
        End Function

        Public Shared Sub Register(ByVal regKey As String)
            Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(CategoryKey(regKey)).Close()
        End Sub

        Public Shared Sub Unregister(ByVal regKey As String)
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKey(CategoryKey(regKey), False)
        End Sub
    End Class

End Namespace
