' Stand-in for the host's ArcObjects library, namespace ESRI.ArcGIS.esriSystem: property sets,
' object copies, UIDs, sets and unit conversion. Only the members that LorleDex calls.
Namespace ESRI.ArcGIS.esriSystem

    Public Enum esriUnits
        esriUnknownUnits = 0
        esriInches = 1
        esriPoints = 2
        esriFeet = 3
        esriYards = 4
        esriMiles = 5
        esriNauticalMiles = 6
        esriMillimeters = 7
        esriCentimeters = 8
        esriMeters = 9
        esriKilometers = 10
        esriDecimalDegrees = 11
        esriDecimeters = 12
    End Enum

    Public Interface IClone
        Function Clone() As IClone
    End Interface

    Public Interface IPropertySet
        ReadOnly Property Count As Integer
        Function GetProperty(ByVal Name As String) As Object
        Sub SetProperty(ByVal Name As String, ByVal Value As Object)
        Sub RemoveProperty(ByVal Name As String)
        Sub GetAllProperties(ByRef Names As Object, ByRef Values As Object)
    End Interface

    ''' <summary>Named values in the order they were first set; names compare without case.</summary>
    Public Class PropertySet
        Implements IPropertySet, IClone, stdole.IUnknown

        Private m_names As New List(Of String)
        Private m_values As New List(Of Object)

        Public ReadOnly Property Count As Integer Implements IPropertySet.Count
            Get
                Return m_names.Count
            End Get
        End Property

        Private Function IndexOf(ByVal Name As String) As Integer
            Return m_names.FindIndex(Function(n) String.Equals(n, Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetProperty(ByVal Name As String) As Object Implements IPropertySet.GetProperty
            Dim i As Integer = IndexOf(Name)
            If i < 0 Then Throw New ArgumentException("The property set has no property named " & Name & ".")
            Return m_values(i)
        End Function

        Public Sub SetProperty(ByVal Name As String, ByVal Value As Object) Implements IPropertySet.SetProperty
            Dim i As Integer = IndexOf(Name)
            If i < 0 Then
                m_names.Add(Name)
                m_values.Add(Value)
            Else
                m_values(i) = Value
            End If
        End Sub

        Public Sub RemoveProperty(ByVal Name As String) Implements IPropertySet.RemoveProperty
            Dim i As Integer = IndexOf(Name)
            If i < 0 Then Throw New ArgumentException("The property set has no property named " & Name & ".")
            m_names.RemoveAt(i)
            m_values.RemoveAt(i)
        End Sub

        Public Sub GetAllProperties(ByRef Names As Object, ByRef Values As Object) Implements IPropertySet.GetAllProperties
            Names = m_names.Cast(Of Object).ToArray()
            Values = m_values.ToArray()
        End Sub

        ''' <summary>A deep copy: values that can be cloned are cloned too.</summary>
        Public Function Clone() As IClone Implements IClone.Clone
            Dim pCopy As New PropertySet
            pCopy.m_names.AddRange(m_names)
            For Each v As Object In m_values
                pCopy.m_values.Add(ObjectCopy.CopyValue(v))
            Next
            Return pCopy
        End Function
    End Class

    Public Interface IObjectCopy
        Function Copy(ByVal pInObject As Object) As Object
    End Interface

    Public Class ObjectCopy
        Implements IObjectCopy

        Friend Shared Function CopyValue(ByVal v As Object) As Object
            If TypeOf v Is IClone Then Return DirectCast(v, IClone).Clone()
            Return v
        End Function

        ''' <summary>
        ''' This stub copies only objects that implement IClone, through their Clone, and throws for
        ''' any other object. ArcObjects' ObjectCopy copies through persistence streams instead, so
        ''' an object that persists but does not clone is refused here.
        ''' </summary>
        Public Function Copy(ByVal pInObject As Object) As Object Implements IObjectCopy.Copy
            If Not TypeOf pInObject Is IClone Then Throw New ArgumentException("The object cannot be copied.")
            Return CopyValue(pInObject)
        End Function
    End Class

    Public Class ObjectCopyClass
        Inherits ObjectCopy
    End Class

    Public Interface IUID
        Property Value As Object
        Sub Generate()
    End Interface

    Public Class UID
        Implements IUID

        Public Property Value As Object Implements IUID.Value

        Public Sub Generate() Implements IUID.Generate
            Value = "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}"
        End Sub
    End Class

    Public Interface ISet
        ReadOnly Property Count As Integer
        Sub Add(ByVal unk As Object)
        Sub Reset()
        Function [Next]() As Object
    End Interface

    ''' <summary>A list handed out one item at a time from Reset on, as the host's enumerations are.</summary>
    Public Class ItemCursor(Of T As Class)
        Public ReadOnly Items As New List(Of T)
        Private m_position As Integer

        Public Sub Reset()
            m_position = 0
        End Sub

        Public Function [Next]() As T
            If m_position >= Items.Count Then Return Nothing
            m_position += 1
            Return Items(m_position - 1)
        End Function
    End Class

    Public Class SetClass
        Implements ISet

        Private ReadOnly m_items As New ItemCursor(Of Object)

        Public ReadOnly Property Count As Integer Implements ISet.Count
            Get
                Return m_items.Items.Count
            End Get
        End Property

        Public Sub Add(ByVal unk As Object) Implements ISet.Add
            m_items.Items.Add(unk)
        End Sub

        Public Sub Reset() Implements ISet.Reset
            m_items.Reset()
        End Sub

        Public Function [Next]() As Object Implements ISet.Next
            Return m_items.Next()
        End Function
    End Class

    Public Interface IUnitConverter
        Function ConvertUnits(ByVal dValue As Double, ByVal inUnits As esriUnits, ByVal outUnits As esriUnits) As Double
    End Interface

    Public Class UnitConverter
        Implements IUnitConverter

        ''' <summary>Meters in one unit; a decimal degree is taken at the equator.</summary>
        Friend Shared Function Meters(ByVal units As esriUnits) As Double
            Select Case units
                Case esriUnits.esriInches : Return 0.0254
                Case esriUnits.esriPoints : Return 0.0254 / 72
                Case esriUnits.esriFeet : Return 0.3048
                Case esriUnits.esriYards : Return 0.9144
                Case esriUnits.esriMiles : Return 1609.344
                Case esriUnits.esriNauticalMiles : Return 1852
                Case esriUnits.esriMillimeters : Return 0.001
                Case esriUnits.esriCentimeters : Return 0.01
                Case esriUnits.esriDecimeters : Return 0.1
                Case esriUnits.esriKilometers : Return 1000
                Case esriUnits.esriDecimalDegrees : Return 6378137 * Math.PI / 180
                Case Else : Return 1
            End Select
        End Function

        Public Function ConvertUnits(ByVal dValue As Double, ByVal inUnits As esriUnits, ByVal outUnits As esriUnits) As Double Implements IUnitConverter.ConvertUnits
            Return dValue * Meters(inUnits) / Meters(outUnits)
        End Function
    End Class

End Namespace
