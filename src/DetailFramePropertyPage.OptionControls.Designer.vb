Partial Class DetailFramePropertyPage
#Region "Windows Form Designer generated code "

    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents txtTitleText As System.Windows.Forms.TextBox
    Public WithEvents cmdTitleText As System.Windows.Forms.Button
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents optUseSelectedLayers As System.Windows.Forms.RadioButton
    Public WithEvents optUseAllLayers As System.Windows.Forms.RadioButton
    Public WithEvents chkTitleDetail As System.Windows.Forms.CheckBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents optNewLayersOn As System.Windows.Forms.RadioButton
    Public WithEvents optNewLayersOff As System.Windows.Forms.RadioButton
    Public WithEvents optNewLayersIgnore As System.Windows.Forms.RadioButton
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents optDetailOrderUp As System.Windows.Forms.RadioButton
    Public WithEvents optDetailOrderAcross As System.Windows.Forms.RadioButton
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents cmbDetailOrder As System.Windows.Forms.ComboBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents chkAllowFrameExpansion As System.Windows.Forms.CheckBox
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents BtnSelectCurrent As System.Windows.Forms.Button
    Public WithEvents BtnSelectNone As System.Windows.Forms.Button
    Public WithEvents BtnSelectAll As System.Windows.Forms.Button
#End Region
End Class
