' Stand-in for the host's ArcObjects library, namespaces ESRI.ArcGIS.Display and
' ESRI.ArcGIS.DisplayUI: display transformations, colours, symbols and the symbol selector
' dialog. The renderer is not rebuilt: symbols hold their settings and draw nothing.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Display

    Public Structure tagRECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    <Flags()> Public Enum esriDisplayTransformationEnum
        esriTransformPosition = 1
        esriTransformSize = 2
        esriTransformToMap = 4
        esriTransformToDevice = 8
    End Enum

    Public Enum esriTextHorizontalAlignment
        esriTHALeft = 0
        esriTHACenter = 1
        esriTHARight = 2
        esriTHAFull = 3
    End Enum

    Public Enum esriTextVerticalAlignment
        esriTVATop = 0
        esriTVACenter = 1
        esriTVABaseline = 2
        esriTVABottom = 3
    End Enum

    Public Interface ITransformation
    End Interface

    Public Interface IDisplayTransformation
        Inherits ITransformation
        Property VisibleBounds As IEnvelope
        Property Bounds As IEnvelope
        Property DeviceFrame As tagRECT
        Property Resolution As Double
        Property Rotation As Double
        Property Units As esriUnits
        Sub TransformRect(ByVal mapRect As IEnvelope, ByRef deviceRect As tagRECT, ByVal options As Integer)
    End Interface

    ''' <summary>Maps VisibleBounds linearly onto DeviceFrame, device y running downwards.</summary>
    Public Class DisplayTransformation
        Implements IDisplayTransformation

        Public Overridable Property VisibleBounds As IEnvelope Implements IDisplayTransformation.VisibleBounds
        Public Property Bounds As IEnvelope Implements IDisplayTransformation.Bounds
        Public Overridable Property DeviceFrame As tagRECT Implements IDisplayTransformation.DeviceFrame
        Public Property Resolution As Double = 96 Implements IDisplayTransformation.Resolution
        Public Property Rotation As Double Implements IDisplayTransformation.Rotation
        Public Overridable Property Units As esriUnits Implements IDisplayTransformation.Units

        ''' <summary>
        ''' Rotation and Resolution play no part here, and only the esriTransformToDevice bit of
        ''' options is read, so any other value maps the device rectangle back into mapRect; the
        ''' host's transformation also takes the display rotation into account.
        ''' </summary>
        Public Sub TransformRect(ByVal mapRect As IEnvelope, ByRef deviceRect As tagRECT, ByVal options As Integer) Implements IDisplayTransformation.TransformRect
            Dim pBounds As IEnvelope = VisibleBounds
            Dim frame As tagRECT = DeviceFrame
            Dim sx As Double = (frame.right - frame.left) / pBounds.Width
            Dim sy As Double = (frame.bottom - frame.top) / pBounds.Height
            If (options And esriDisplayTransformationEnum.esriTransformToDevice) <> 0 Then
                deviceRect.left = CInt(frame.left + (mapRect.XMin - pBounds.XMin) * sx)
                deviceRect.right = CInt(frame.left + (mapRect.XMax - pBounds.XMin) * sx)
                deviceRect.top = CInt(frame.top + (pBounds.YMax - mapRect.YMax) * sy)
                deviceRect.bottom = CInt(frame.top + (pBounds.YMax - mapRect.YMin) * sy)
            Else
                mapRect.PutCoords(pBounds.XMin + (deviceRect.left - frame.left) / sx, _
                                  pBounds.YMax - (deviceRect.bottom - frame.top) / sy, _
                                  pBounds.XMin + (deviceRect.right - frame.left) / sx, _
                                  pBounds.YMax - (deviceRect.top - frame.top) / sy)
            End If
        End Sub
    End Class

    Public Interface IDisplay
        ReadOnly Property hDC As Integer
        ReadOnly Property DisplayTransformation As IDisplayTransformation
        Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short)
        Sub FinishDrawing()
    End Interface

    Public Interface IScreenDisplay
        Inherits IDisplay
    End Interface

    Public Class ScreenDisplay
        Implements IScreenDisplay

        Public Sub New(ByVal transformation As IDisplayTransformation)
            DisplayTransformation = transformation
        End Sub

        ''' <summary>
        ''' hDC stays 0 in this stub, and StartDrawing and FinishDrawing below do nothing, whereas
        ''' the host's display gives a real device context between those two calls.
        ''' </summary>
        Public ReadOnly Property hDC As Integer Implements IDisplay.hDC
        Public ReadOnly Property DisplayTransformation As IDisplayTransformation Implements IDisplay.DisplayTransformation

        Public Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short) Implements IDisplay.StartDrawing
        End Sub

        Public Sub FinishDrawing() Implements IDisplay.FinishDrawing
        End Sub
    End Class

    Public Interface IColor
        Property RGB As Integer
        Property NullColor As Boolean
    End Interface

    Public Class RgbColor
        Implements IColor
        Public Property RGB As Integer Implements IColor.RGB
        Public Property NullColor As Boolean Implements IColor.NullColor
    End Class

    Public Interface ISymbol
        Sub SetupDC(ByVal hDC As Integer, ByVal Transformation As ITransformation)
        Sub Draw(ByVal Geometry As IGeometry)
        Sub ResetDC()
    End Interface

    Public Interface IMarkerSymbol
        Inherits ISymbol
    End Interface

    Public Interface ILineSymbol
        Inherits ISymbol
        Property Color As IColor
    End Interface

    Public Interface IFillSymbol
        Inherits ISymbol
        Property Color As IColor
        Property Outline As ILineSymbol
    End Interface

    Public Interface ITextSymbol
        Inherits ISymbol
        Property Font As stdole.IFontDisp
        Property Color As IColor
        Property Text As String
        Property Size As Double
        Property HorizontalAlignment As esriTextHorizontalAlignment
        Property VerticalAlignment As esriTextVerticalAlignment
        Sub GetTextSize(ByVal hDC As Integer, ByVal Transformation As ITransformation, ByVal Text As String, ByRef xSize As Double, ByRef ySize As Double)
    End Interface

    Public Interface ISimpleTextSymbol
        Inherits ITextSymbol
    End Interface

    ''' <summary>No renderer: drawing is a no-op.</summary>
    Public MustInherit Class SymbolBase
        Implements ISymbol

        Public Sub SetupDC(ByVal hDC As Integer, ByVal Transformation As ITransformation) Implements ISymbol.SetupDC
        End Sub

        Public Sub Draw(ByVal Geometry As IGeometry) Implements ISymbol.Draw
        End Sub

        Public Sub ResetDC() Implements ISymbol.ResetDC
        End Sub
    End Class

    Public Class SimpleLineSymbol
        Inherits SymbolBase
        Implements ILineSymbol
        Public Property Color As IColor Implements ILineSymbol.Color
    End Class

    Public Class SimpleFillSymbol
        Inherits SymbolBase
        Implements IFillSymbol
        Public Property Color As IColor Implements IFillSymbol.Color
        Public Property Outline As ILineSymbol Implements IFillSymbol.Outline
    End Class

    ''' <summary>The size is the font's size, as on the host.</summary>
    Public Class TextSymbol
        Inherits SymbolBase
        Implements ISimpleTextSymbol, IClone

        Private m_font As stdole.IFontDisp = New stdole.StdFont

        Public Property Font As stdole.IFontDisp Implements ITextSymbol.Font
            Get
                Return m_font
            End Get
            Set(ByVal value As stdole.IFontDisp)
                m_font = value
            End Set
        End Property

        Public Property Size As Double Implements ITextSymbol.Size
            Get
                Return CDbl(m_font.Size)
            End Get
            Set(ByVal value As Double)
                m_font.Size = CDec(value)
            End Set
        End Property

        Public Property Color As IColor Implements ITextSymbol.Color
        Public Property Text As String Implements ITextSymbol.Text
        Public Property HorizontalAlignment As esriTextHorizontalAlignment Implements ITextSymbol.HorizontalAlignment
        Public Property VerticalAlignment As esriTextVerticalAlignment Implements ITextSymbol.VerticalAlignment

        ''' <summary>An estimate in points, since there is no renderer to measure with.</summary>
        Public Sub GetTextSize(ByVal hDC As Integer, ByVal Transformation As ITransformation, ByVal Text As String, ByRef xSize As Double, ByRef ySize As Double) Implements ITextSymbol.GetTextSize
            ' hDC and Transformation are ignored, so "Hello" at size 10 gives 5 × 10 × 0.6 = 30 by
            ' 10, while the host measures the text on the given device context.
            xSize = Len(Text) * Size * 0.6
            ySize = Size
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            ' Only the font's name, size and bold flag reach the copy's new font, and Color stays
            ' shared with the original through MemberwiseClone, whereas the host's Clone gives a
            ' full independent copy.
            Dim pCopy As TextSymbol = DirectCast(MemberwiseClone(), TextSymbol)
            Dim pFont As New stdole.StdFont
            pFont.Name = m_font.Name
            pFont.Size = m_font.Size
            pFont.Bold = m_font.Bold
            pCopy.m_font = pFont
            Return pCopy
        End Function
    End Class

End Namespace
