' Stand-in for the OLE automation types (stdole) that LorleDex uses: IUnknown and the font
' object StdFont / IFontDisp. Only the members that the plug-in calls.
Namespace stdole

    Public Interface IUnknown
    End Interface

    Public Interface IFontDisp
        Property Name As String
        Property Size As Decimal
        Property Bold As Boolean
    End Interface

    Public Class StdFont
        Implements IFontDisp

        Public Property Name As String = "Arial" Implements IFontDisp.Name
        Public Property Size As Decimal = 8 Implements IFontDisp.Size
        Public Property Bold As Boolean Implements IFontDisp.Bold

    End Class

End Namespace
