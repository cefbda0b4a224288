<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), _
 ComClass("CE34CA53-E001-4384-B34A-9CECDB927264", "F1E72465-DF77-4F7B-BF02-06A6AB8FEFF9", "7EEC81EB-A675-4CCA-AE11-9BC902B789D7"), _
 System.Runtime.InteropServices.ProgId("LorleDex.DetailFramePropertyPage")> _
Partial Class DetailFramePropertyPage
    Inherits System.Windows.Forms.UserControl
    Implements ESRI.ArcGIS.Framework.IComPropertyPage

    Public WithEvents Image2 As System.Windows.Forms.PictureBox
    Public WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents SSTabDetailFrameProperties As System.Windows.Forms.TabControl
    Public WithEvents TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents cmbDetailLayer As System.Windows.Forms.ComboBox
    Public WithEvents cmbDataFrame As System.Windows.Forms.ComboBox
    Public WithEvents cmbSelectionOptions As System.Windows.Forms.ComboBox
    Public WithEvents TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents chkTurnLayersOn As System.Windows.Forms.CheckBox
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents txtDetailWidth As System.Windows.Forms.TextBox
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents txtDetailHeight As System.Windows.Forms.TextBox
    Public WithEvents txtTopMargin As System.Windows.Forms.TextBox
    Public WithEvents txtBottomMargin As System.Windows.Forms.TextBox
    Public WithEvents txtLeftMargin As System.Windows.Forms.TextBox
    Public WithEvents txtRightMargin As System.Windows.Forms.TextBox
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents txtRounding As System.Windows.Forms.TextBox
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents optExtentAutomatic As System.Windows.Forms.RadioButton
    Public WithEvents OptExtentFixed As System.Windows.Forms.RadioButton
    Public WithEvents txtFixedScale As System.Windows.Forms.TextBox
    Public WithEvents cmbMarginType As System.Windows.Forms.ComboBox
    Public WithEvents txtMarginDistance As System.Windows.Forms.TextBox
    Public WithEvents Label4_3 As System.Windows.Forms.Label
    Public WithEvents Label4_2 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents tvwLayers As System.Windows.Forms.TreeView
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents txtTitleDistance As System.Windows.Forms.TextBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.Panel
    Public WithEvents optTitleRight As System.Windows.Forms.RadioButton
    Public WithEvents optTitleLeft As System.Windows.Forms.RadioButton
    Public WithEvents optTitleBottom As System.Windows.Forms.RadioButton
    Public WithEvents optTitleTop As System.Windows.Forms.RadioButton
    Public WithEvents picTitleSymbol As System.Windows.Forms.PictureBox
    Public WithEvents cmdTitleProps As System.Windows.Forms.Button
End Class
