' Stand-in for the host's ArcObjects library, namespace ESRI.ArcGIS.DisplayUI: the symbol
' selector, a small dialog that edits a text symbol's font name and size.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.DisplayUI

    Public Interface ISymbolSelector
        Function AddSymbol(ByVal sym As ISymbol) As Boolean
        Function SelectSymbol(ByVal hParentWnd As Integer) As Boolean
        Function GetSymbolAt(ByVal Index As Integer) As ISymbol
    End Interface

    Public Class SymbolSelectorClass
        Implements ISymbolSelector

        Private ReadOnly m_symbols As New List(Of ISymbol)

        ''' <summary>Works on a copy; only text symbols can be edited here.</summary>
        Public Function AddSymbol(ByVal sym As ISymbol) As Boolean Implements ISymbolSelector.AddSymbol
            If Not TypeOf sym Is ITextSymbol Then Return False
            m_symbols.Add(DirectCast(DirectCast(sym, IClone).Clone(), ISymbol))
            Return True
        End Function

        Public Function GetSymbolAt(ByVal Index As Integer) As ISymbol Implements ISymbolSelector.GetSymbolAt
            Return m_symbols(Index)
        End Function

        ''' <summary>True on OK, when the first symbol takes the chosen font name and size.</summary>
        Public Function SelectSymbol(ByVal hParentWnd As Integer) As Boolean Implements ISymbolSelector.SelectSymbol
            Dim pSymbol As ITextSymbol = m_symbols(0)
            Using dlg As New Form, txtFont As New TextBox, numSize As New NumericUpDown
                dlg.Text = "Symbol Selector"
                dlg.ClientSize = New System.Drawing.Size(260, 90)
                txtFont.Name = "txtFont"
                txtFont.SetBounds(10, 10, 170, 20)
                txtFont.Text = pSymbol.Font.Name
                numSize.Name = "numSize"
                numSize.SetBounds(190, 10, 60, 20)
                numSize.DecimalPlaces = 1
                numSize.Maximum = 1000
                numSize.Value = CDec(pSymbol.Size)
                If Not StubDialog.ShowOkCancel(dlg, txtFont, numSize) Then Return False
                pSymbol.Font.Name = txtFont.Text
                pSymbol.Size = CDbl(numSize.Value)
                Return True
            End Using
        End Function
    End Class

    ''' <summary>The stand-in dialogs' common part: OK and Cancel at the bottom right.</summary>
    Friend Module StubDialog

        Friend Function ShowOkCancel(ByVal dlg As Form, ByVal ParamArray fields As Control()) As Boolean
            Dim cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            cmdOK.SetBounds(dlg.ClientSize.Width - 170, dlg.ClientSize.Height - 35, 75, 25)
            cmdCancel.SetBounds(dlg.ClientSize.Width - 85, dlg.ClientSize.Height - 35, 75, 25)
            dlg.Controls.AddRange(fields)
            dlg.Controls.AddRange(New Control() {cmdOK, cmdCancel})
            dlg.AcceptButton = cmdOK
            dlg.CancelButton = cmdCancel
            Return dlg.ShowDialog() = DialogResult.OK
        End Function

    End Module

End Namespace
