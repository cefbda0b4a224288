<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DetailFramePropertyPage
    Inherits System.Windows.Forms.UserControl

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DetailFramePropertyPage))
        Me.Image2 = New System.Windows.Forms.PictureBox
        Me.lblTitle = New System.Windows.Forms.Label
        Me.SSTabDetailFrameProperties = New System.Windows.Forms.TabControl
        Me.TabPage0 = New System.Windows.Forms.TabPage
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.cmbDetailLayer = New System.Windows.Forms.ComboBox
        Me.cmbDataFrame = New System.Windows.Forms.ComboBox
        Me.cmbSelectionOptions = New System.Windows.Forms.ComboBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Label14 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.optDetailOrderUp = New System.Windows.Forms.RadioButton
        Me.optDetailOrderAcross = New System.Windows.Forms.RadioButton
        Me.Label13 = New System.Windows.Forms.Label
        Me.cmbDetailOrder = New System.Windows.Forms.ComboBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtDetailWidth = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.txtDetailHeight = New System.Windows.Forms.TextBox
        Me.txtTopMargin = New System.Windows.Forms.TextBox
        Me.txtBottomMargin = New System.Windows.Forms.TextBox
        Me.txtLeftMargin = New System.Windows.Forms.TextBox
        Me.txtRightMargin = New System.Windows.Forms.TextBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.txtRounding = New System.Windows.Forms.TextBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.optExtentAutomatic = New System.Windows.Forms.RadioButton
        Me.OptExtentFixed = New System.Windows.Forms.RadioButton
        Me.txtFixedScale = New System.Windows.Forms.TextBox
        Me.cmbMarginType = New System.Windows.Forms.ComboBox
        Me.txtMarginDistance = New System.Windows.Forms.TextBox
        Me.Label4_3 = New System.Windows.Forms.Label
        Me.Label4_2 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.BtnSelectCurrent = New System.Windows.Forms.Button
        Me.BtnSelectNone = New System.Windows.Forms.Button
        Me.BtnSelectAll = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.optNewLayersOn = New System.Windows.Forms.RadioButton
        Me.optNewLayersOff = New System.Windows.Forms.RadioButton
        Me.optNewLayersIgnore = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.optUseSelectedLayers = New System.Windows.Forms.RadioButton
        Me.optUseAllLayers = New System.Windows.Forms.RadioButton
        Me.tvwLayers = New System.Windows.Forms.TreeView
        Me.chkTurnLayersOn = New System.Windows.Forms.CheckBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.chkTitleDetail = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtTitleRotation = New System.Windows.Forms.NumericUpDown
        Me.txtTitleDistance = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Frame2 = New System.Windows.Forms.Panel
        Me.optTitleRight = New System.Windows.Forms.RadioButton
        Me.optTitleLeft = New System.Windows.Forms.RadioButton
        Me.optTitleBottom = New System.Windows.Forms.RadioButton
        Me.optTitleTop = New System.Windows.Forms.RadioButton
        Me.picTitleSymbol = New System.Windows.Forms.PictureBox
        Me.cmdTitleProps = New System.Windows.Forms.Button
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtTitleText = New System.Windows.Forms.TextBox
        Me.cmdTitleText = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkAllowFrameExpansion = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTabDetailFrameProperties.SuspendLayout()
        Me.TabPage0.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.txtTitleRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame2.SuspendLayout()
        CType(Me.picTitleSymbol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Image2
        '
        Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
        Me.Image2.Location = New System.Drawing.Point(8, 7)
        Me.Image2.Name = "Image2"
        Me.Image2.Size = New System.Drawing.Size(16, 16)
        Me.Image2.TabIndex = 14
        Me.Image2.TabStop = False
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitle.Location = New System.Drawing.Point(30, 7)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTitle.Size = New System.Drawing.Size(144, 17)
        Me.lblTitle.TabIndex = 13
        Me.lblTitle.Text = "Detail Frame Properties"
        '
        'SSTabDetailFrameProperties
        '
        Me.SSTabDetailFrameProperties.Controls.Add(Me.TabPage0)
        Me.SSTabDetailFrameProperties.Controls.Add(Me.TabPage1)
        Me.SSTabDetailFrameProperties.Controls.Add(Me.TabPage2)
        Me.SSTabDetailFrameProperties.Controls.Add(Me.TabPage3)
        Me.SSTabDetailFrameProperties.Controls.Add(Me.TabPage4)
        Me.SSTabDetailFrameProperties.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTabDetailFrameProperties.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTabDetailFrameProperties.Location = New System.Drawing.Point(8, 29)
        Me.SSTabDetailFrameProperties.Name = "SSTabDetailFrameProperties"
        Me.SSTabDetailFrameProperties.SelectedIndex = 0
        Me.SSTabDetailFrameProperties.Size = New System.Drawing.Size(463, 528)
        Me.SSTabDetailFrameProperties.TabIndex = 15
        '
        'TabPage0
        '
        Me.TabPage0.Controls.Add(Me.Label5)
        Me.TabPage0.Controls.Add(Me.Label1)
        Me.TabPage0.Controls.Add(Me.Label20)
        Me.TabPage0.Controls.Add(Me.Label11)
        Me.TabPage0.Controls.Add(Me.Label12)
        Me.TabPage0.Controls.Add(Me.Label32)
        Me.TabPage0.Controls.Add(Me.Label33)
        Me.TabPage0.Controls.Add(Me.cmbDetailLayer)
        Me.TabPage0.Controls.Add(Me.cmbDataFrame)
        Me.TabPage0.Controls.Add(Me.cmbSelectionOptions)
        Me.TabPage0.Location = New System.Drawing.Point(4, 22)
        Me.TabPage0.Name = "TabPage0"
        Me.TabPage0.Size = New System.Drawing.Size(455, 502)
        Me.TabPage0.TabIndex = 0
        Me.TabPage0.Text = "Detail Source"
        Me.TabPage0.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(10, 131)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(433, 48)
        Me.Label5.TabIndex = 106
        Me.Label5.Text = "The Detail Frame generates detail maps based on a polygon layer where each polygo" & _
            "n represents an area on the main map for which a detail map is needed.  "
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(10, 179)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(356, 17)
        Me.Label1.TabIndex = 105
        Me.Label1.Text = "Select layer showing areas that need detail maps:"
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(10, 10)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(433, 54)
        Me.Label20.TabIndex = 10
        Me.Label20.Text = resources.GetString("Label20.Text")
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(10, 71)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(161, 17)
        Me.Label11.TabIndex = 97
        Me.Label11.Text = "Select map:"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(10, 291)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(238, 17)
        Me.Label12.TabIndex = 102
        Me.Label12.Text = "Create detail maps for areas that:"
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.Color.Transparent
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label32.Location = New System.Drawing.Point(10, 336)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(433, 17)
        Me.Label32.TabIndex = 103
        Me.Label32.Text = "NOTE: Index polygon options only apply if selected data frame is a map series fra" & _
            "me."
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.Color.Transparent
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label33.Location = New System.Drawing.Point(10, 254)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(433, 33)
        Me.Label33.TabIndex = 104
        Me.Label33.Text = "You may select to create detail maps for only those areas that are entirely withi" & _
            "n the visible extent of the map or to include areas that are partially visible a" & _
            "s well."
        '
        'cmbDetailLayer
        '
        Me.cmbDetailLayer.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDetailLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDetailLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDetailLayer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDetailLayer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDetailLayer.Location = New System.Drawing.Point(10, 199)
        Me.cmbDetailLayer.Name = "cmbDetailLayer"
        Me.cmbDetailLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDetailLayer.Size = New System.Drawing.Size(425, 22)
        Me.cmbDetailLayer.TabIndex = 91
        '
        'cmbDataFrame
        '
        Me.cmbDataFrame.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDataFrame.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDataFrame.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataFrame.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDataFrame.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDataFrame.Location = New System.Drawing.Point(10, 90)
        Me.cmbDataFrame.Name = "cmbDataFrame"
        Me.cmbDataFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDataFrame.Size = New System.Drawing.Size(425, 22)
        Me.cmbDataFrame.TabIndex = 92
        '
        'cmbSelectionOptions
        '
        Me.cmbSelectionOptions.BackColor = System.Drawing.SystemColors.Window
        Me.cmbSelectionOptions.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbSelectionOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectionOptions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSelectionOptions.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbSelectionOptions.Location = New System.Drawing.Point(10, 313)
        Me.cmbSelectionOptions.Name = "cmbSelectionOptions"
        Me.cmbSelectionOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbSelectionOptions.Size = New System.Drawing.Size(425, 22)
        Me.cmbSelectionOptions.TabIndex = 101
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.Panel2)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.cmbDetailOrder)
        Me.TabPage1.Controls.Add(Me.Label24)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.txtDetailWidth)
        Me.TabPage1.Controls.Add(Me.Label23)
        Me.TabPage1.Controls.Add(Me.Label25)
        Me.TabPage1.Controls.Add(Me.Label26)
        Me.TabPage1.Controls.Add(Me.Label27)
        Me.TabPage1.Controls.Add(Me.Label28)
        Me.TabPage1.Controls.Add(Me.txtDetailHeight)
        Me.TabPage1.Controls.Add(Me.txtTopMargin)
        Me.TabPage1.Controls.Add(Me.txtBottomMargin)
        Me.TabPage1.Controls.Add(Me.txtLeftMargin)
        Me.TabPage1.Controls.Add(Me.txtRightMargin)
        Me.TabPage1.Controls.Add(Me.Label31)
        Me.TabPage1.Controls.Add(Me.txtRounding)
        Me.TabPage1.Controls.Add(Me.Label29)
        Me.TabPage1.Controls.Add(Me.optExtentAutomatic)
        Me.TabPage1.Controls.Add(Me.OptExtentFixed)
        Me.TabPage1.Controls.Add(Me.txtFixedScale)
        Me.TabPage1.Controls.Add(Me.cmbMarginType)
        Me.TabPage1.Controls.Add(Me.txtMarginDistance)
        Me.TabPage1.Controls.Add(Me.Label4_3)
        Me.TabPage1.Controls.Add(Me.Label4_2)
        Me.TabPage1.Controls.Add(Me.Label21)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(455, 502)
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "Detail Map Size/Scale"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(10, 176)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(177, 17)
        Me.Label14.TabIndex = 119
        Me.Label14.Text = "Add detail maps from: "
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.optDetailOrderUp)
        Me.Panel2.Controls.Add(Me.optDetailOrderAcross)
        Me.Panel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Panel2.Location = New System.Drawing.Point(74, 224)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel2.Size = New System.Drawing.Size(367, 63)
        Me.Panel2.TabIndex = 118
        '
        'optDetailOrderUp
        '
        Me.optDetailOrderUp.BackColor = System.Drawing.Color.Transparent
        Me.optDetailOrderUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDetailOrderUp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDetailOrderUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDetailOrderUp.Location = New System.Drawing.Point(13, 37)
        Me.optDetailOrderUp.Name = "optDetailOrderUp"
        Me.optDetailOrderUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDetailOrderUp.Size = New System.Drawing.Size(240, 17)
        Me.optDetailOrderUp.TabIndex = 71
        Me.optDetailOrderUp.TabStop = True
        Me.optDetailOrderUp.Text = "Move up or down first and then across"
        Me.optDetailOrderUp.UseVisualStyleBackColor = False
        '
        'optDetailOrderAcross
        '
        Me.optDetailOrderAcross.BackColor = System.Drawing.Color.Transparent
        Me.optDetailOrderAcross.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDetailOrderAcross.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDetailOrderAcross.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDetailOrderAcross.Location = New System.Drawing.Point(13, 13)
        Me.optDetailOrderAcross.Name = "optDetailOrderAcross"
        Me.optDetailOrderAcross.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDetailOrderAcross.Size = New System.Drawing.Size(240, 17)
        Me.optDetailOrderAcross.TabIndex = 70
        Me.optDetailOrderAcross.TabStop = True
        Me.optDetailOrderAcross.Text = "Move across first and then up or down"
        Me.optDetailOrderAcross.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(10, 134)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(431, 37)
        Me.Label13.TabIndex = 117
        Me.Label13.Text = "You can control the starting position and direction in which detail maps are added" & _
            " to the detail frame."
        '
        'cmbDetailOrder
        '
        Me.cmbDetailOrder.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDetailOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDetailOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDetailOrder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDetailOrder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDetailOrder.Location = New System.Drawing.Point(74, 196)
        Me.cmbDetailOrder.Name = "cmbDetailOrder"
        Me.cmbDetailOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDetailOrder.Size = New System.Drawing.Size(248, 22)
        Me.cmbDetailOrder.TabIndex = 116
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label24.Location = New System.Drawing.Point(178, 49)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(113, 17)
        Me.Label24.TabIndex = 98
        Me.Label24.Text = "Margins (Spacing):"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(10, 298)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(433, 32)
        Me.Label7.TabIndex = 110
        Me.Label7.Text = "The scale of detail maps can be set automatically based on the size of the detail" & _
            " polygon or to a fixed scale."
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(14, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(56, 17)
        Me.Label2.TabIndex = 108
        Me.Label2.Text = "Width:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDetailWidth
        '
        Me.txtDetailWidth.AcceptsReturn = True
        Me.txtDetailWidth.BackColor = System.Drawing.SystemColors.Window
        Me.txtDetailWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDetailWidth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDetailWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDetailWidth.Location = New System.Drawing.Point(74, 96)
        Me.txtDetailWidth.MaxLength = 0
        Me.txtDetailWidth.Name = "txtDetailWidth"
        Me.txtDetailWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDetailWidth.Size = New System.Drawing.Size(84, 20)
        Me.txtDetailWidth.TabIndex = 107
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.Location = New System.Drawing.Point(14, 68)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(56, 17)
        Me.Label23.TabIndex = 97
        Me.Label23.Text = "Height:"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label25.Location = New System.Drawing.Point(187, 93)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(49, 17)
        Me.Label25.TabIndex = 99
        Me.Label25.Text = "Bottom:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label26.Location = New System.Drawing.Point(187, 69)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(49, 17)
        Me.Label26.TabIndex = 100
        Me.Label26.Text = "Top:"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label27.Location = New System.Drawing.Point(325, 69)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(49, 17)
        Me.Label27.TabIndex = 101
        Me.Label27.Text = "Left:"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label28.Location = New System.Drawing.Point(325, 93)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(49, 17)
        Me.Label28.TabIndex = 102
        Me.Label28.Text = "Right:"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDetailHeight
        '
        Me.txtDetailHeight.AcceptsReturn = True
        Me.txtDetailHeight.BackColor = System.Drawing.SystemColors.Window
        Me.txtDetailHeight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDetailHeight.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDetailHeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDetailHeight.Location = New System.Drawing.Point(74, 68)
        Me.txtDetailHeight.MaxLength = 0
        Me.txtDetailHeight.Name = "txtDetailHeight"
        Me.txtDetailHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDetailHeight.Size = New System.Drawing.Size(84, 20)
        Me.txtDetailHeight.TabIndex = 96
        '
        'txtTopMargin
        '
        Me.txtTopMargin.AcceptsReturn = True
        Me.txtTopMargin.BackColor = System.Drawing.SystemColors.Window
        Me.txtTopMargin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTopMargin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTopMargin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTopMargin.Location = New System.Drawing.Point(238, 69)
        Me.txtTopMargin.MaxLength = 0
        Me.txtTopMargin.Name = "txtTopMargin"
        Me.txtTopMargin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTopMargin.Size = New System.Drawing.Size(65, 20)
        Me.txtTopMargin.TabIndex = 103
        '
        'txtBottomMargin
        '
        Me.txtBottomMargin.AcceptsReturn = True
        Me.txtBottomMargin.BackColor = System.Drawing.SystemColors.Window
        Me.txtBottomMargin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBottomMargin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBottomMargin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBottomMargin.Location = New System.Drawing.Point(238, 93)
        Me.txtBottomMargin.MaxLength = 0
        Me.txtBottomMargin.Name = "txtBottomMargin"
        Me.txtBottomMargin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBottomMargin.Size = New System.Drawing.Size(65, 20)
        Me.txtBottomMargin.TabIndex = 104
        '
        'txtLeftMargin
        '
        Me.txtLeftMargin.AcceptsReturn = True
        Me.txtLeftMargin.BackColor = System.Drawing.SystemColors.Window
        Me.txtLeftMargin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLeftMargin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLeftMargin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLeftMargin.Location = New System.Drawing.Point(376, 69)
        Me.txtLeftMargin.MaxLength = 0
        Me.txtLeftMargin.Name = "txtLeftMargin"
        Me.txtLeftMargin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLeftMargin.Size = New System.Drawing.Size(65, 20)
        Me.txtLeftMargin.TabIndex = 105
        '
        'txtRightMargin
        '
        Me.txtRightMargin.AcceptsReturn = True
        Me.txtRightMargin.BackColor = System.Drawing.SystemColors.Window
        Me.txtRightMargin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRightMargin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRightMargin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRightMargin.Location = New System.Drawing.Point(376, 93)
        Me.txtRightMargin.MaxLength = 0
        Me.txtRightMargin.Name = "txtRightMargin"
        Me.txtRightMargin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRightMargin.Size = New System.Drawing.Size(65, 20)
        Me.txtRightMargin.TabIndex = 106
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.Color.Transparent
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label31.Location = New System.Drawing.Point(227, 442)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(159, 17)
        Me.Label31.TabIndex = 95
        Me.Label31.Text = "(0 indicates no rounding)"
        '
        'txtRounding
        '
        Me.txtRounding.AcceptsReturn = True
        Me.txtRounding.BackColor = System.Drawing.SystemColors.Window
        Me.txtRounding.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRounding.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRounding.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRounding.Location = New System.Drawing.Point(229, 419)
        Me.txtRounding.MaxLength = 0
        Me.txtRounding.Name = "txtRounding"
        Me.txtRounding.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRounding.Size = New System.Drawing.Size(146, 20)
        Me.txtRounding.TabIndex = 93
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.Color.Transparent
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label29.Location = New System.Drawing.Point(84, 418)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(139, 17)
        Me.Label29.TabIndex = 94
        Me.Label29.Text = "Round scale to nearest:"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'optExtentAutomatic
        '
        Me.optExtentAutomatic.BackColor = System.Drawing.Color.Transparent
        Me.optExtentAutomatic.Cursor = System.Windows.Forms.Cursors.Default
        Me.optExtentAutomatic.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExtentAutomatic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optExtentAutomatic.Location = New System.Drawing.Point(13, 362)
        Me.optExtentAutomatic.Name = "optExtentAutomatic"
        Me.optExtentAutomatic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optExtentAutomatic.Size = New System.Drawing.Size(155, 17)
        Me.optExtentAutomatic.TabIndex = 90
        Me.optExtentAutomatic.TabStop = True
        Me.optExtentAutomatic.Text = "Automatic (best fit)"
        Me.optExtentAutomatic.UseVisualStyleBackColor = False
        '
        'OptExtentFixed
        '
        Me.OptExtentFixed.BackColor = System.Drawing.Color.Transparent
        Me.OptExtentFixed.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptExtentFixed.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptExtentFixed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptExtentFixed.Location = New System.Drawing.Point(13, 464)
        Me.OptExtentFixed.Name = "OptExtentFixed"
        Me.OptExtentFixed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptExtentFixed.Size = New System.Drawing.Size(123, 17)
        Me.OptExtentFixed.TabIndex = 89
        Me.OptExtentFixed.TabStop = True
        Me.OptExtentFixed.Text = "Fixed scale"
        Me.OptExtentFixed.UseVisualStyleBackColor = False
        '
        'txtFixedScale
        '
        Me.txtFixedScale.AcceptsReturn = True
        Me.txtFixedScale.BackColor = System.Drawing.SystemColors.Window
        Me.txtFixedScale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFixedScale.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFixedScale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFixedScale.Location = New System.Drawing.Point(229, 463)
        Me.txtFixedScale.MaxLength = 0
        Me.txtFixedScale.Name = "txtFixedScale"
        Me.txtFixedScale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFixedScale.Size = New System.Drawing.Size(147, 20)
        Me.txtFixedScale.TabIndex = 88
        '
        'cmbMarginType
        '
        Me.cmbMarginType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbMarginType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbMarginType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMarginType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMarginType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMarginType.Location = New System.Drawing.Point(229, 388)
        Me.cmbMarginType.Name = "cmbMarginType"
        Me.cmbMarginType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbMarginType.Size = New System.Drawing.Size(146, 22)
        Me.cmbMarginType.TabIndex = 87
        '
        'txtMarginDistance
        '
        Me.txtMarginDistance.AcceptsReturn = True
        Me.txtMarginDistance.BackColor = System.Drawing.SystemColors.Window
        Me.txtMarginDistance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMarginDistance.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMarginDistance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMarginDistance.Location = New System.Drawing.Point(229, 362)
        Me.txtMarginDistance.MaxLength = 0
        Me.txtMarginDistance.Name = "txtMarginDistance"
        Me.txtMarginDistance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMarginDistance.Size = New System.Drawing.Size(146, 20)
        Me.txtMarginDistance.TabIndex = 86
        '
        'Label4_3
        '
        Me.Label4_3.BackColor = System.Drawing.Color.Transparent
        Me.Label4_3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4_3.Location = New System.Drawing.Point(165, 361)
        Me.Label4_3.Name = "Label4_3"
        Me.Label4_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4_3.Size = New System.Drawing.Size(58, 17)
        Me.Label4_3.TabIndex = 92
        Me.Label4_3.Text = "Overlap:"
        Me.Label4_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4_2
        '
        Me.Label4_2.BackColor = System.Drawing.Color.Transparent
        Me.Label4_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4_2.Location = New System.Drawing.Point(178, 463)
        Me.Label4_2.Name = "Label4_2"
        Me.Label4_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4_2.Size = New System.Drawing.Size(45, 17)
        Me.Label4_2.TabIndex = 91
        Me.Label4_2.Text = "1:"
        Me.Label4_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(10, 340)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(121, 17)
        Me.Label21.TabIndex = 12
        Me.Label21.Text = "Detail map scale:"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(10, 10)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(433, 39)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "The detail frame is an area set aside on the layout for detail maps.  Multiple det" & _
            "ail maps can be displayed in the detail frame depending on the size and spacing."
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(10, 49)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(257, 17)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "Detail map size: "
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.BtnSelectCurrent)
        Me.TabPage2.Controls.Add(Me.BtnSelectNone)
        Me.TabPage2.Controls.Add(Me.BtnSelectAll)
        Me.TabPage2.Controls.Add(Me.Frame1)
        Me.TabPage2.Controls.Add(Me.Panel1)
        Me.TabPage2.Controls.Add(Me.tvwLayers)
        Me.TabPage2.Controls.Add(Me.chkTurnLayersOn)
        Me.TabPage2.Controls.Add(Me.Label18)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(455, 502)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Detail Map Layers"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'BtnSelectCurrent
        '
        Me.BtnSelectCurrent.BackColor = System.Drawing.Color.Transparent
        Me.BtnSelectCurrent.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnSelectCurrent.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSelectCurrent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnSelectCurrent.Image = CType(resources.GetObject("BtnSelectCurrent.Image"), System.Drawing.Image)
        Me.BtnSelectCurrent.Location = New System.Drawing.Point(421, 156)
        Me.BtnSelectCurrent.Name = "BtnSelectCurrent"
        Me.BtnSelectCurrent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnSelectCurrent.Size = New System.Drawing.Size(23, 23)
        Me.BtnSelectCurrent.TabIndex = 140
        Me.ToolTip1.SetToolTip(Me.BtnSelectCurrent, "Get current layer visibility")
        Me.BtnSelectCurrent.UseVisualStyleBackColor = False
        '
        'BtnSelectNone
        '
        Me.BtnSelectNone.BackColor = System.Drawing.Color.Transparent
        Me.BtnSelectNone.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnSelectNone.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSelectNone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnSelectNone.Image = CType(resources.GetObject("BtnSelectNone.Image"), System.Drawing.Image)
        Me.BtnSelectNone.Location = New System.Drawing.Point(421, 127)
        Me.BtnSelectNone.Name = "BtnSelectNone"
        Me.BtnSelectNone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnSelectNone.Size = New System.Drawing.Size(23, 23)
        Me.BtnSelectNone.TabIndex = 139
        Me.ToolTip1.SetToolTip(Me.BtnSelectNone, "Turn all layers off")
        Me.BtnSelectNone.UseVisualStyleBackColor = False
        '
        'BtnSelectAll
        '
        Me.BtnSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.BtnSelectAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnSelectAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSelectAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnSelectAll.Image = CType(resources.GetObject("BtnSelectAll.Image"), System.Drawing.Image)
        Me.BtnSelectAll.Location = New System.Drawing.Point(421, 98)
        Me.BtnSelectAll.Name = "BtnSelectAll"
        Me.BtnSelectAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnSelectAll.Size = New System.Drawing.Size(23, 23)
        Me.BtnSelectAll.TabIndex = 138
        Me.ToolTip1.SetToolTip(Me.BtnSelectAll, "Turn all layers on")
        Me.BtnSelectAll.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.Color.Transparent
        Me.Frame1.Controls.Add(Me.optNewLayersOn)
        Me.Frame1.Controls.Add(Me.optNewLayersOff)
        Me.Frame1.Controls.Add(Me.optNewLayersIgnore)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(30, 394)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(385, 94)
        Me.Frame1.TabIndex = 114
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "When a new layer is added to the map after layers have been selected:"
        '
        'optNewLayersOn
        '
        Me.optNewLayersOn.BackColor = System.Drawing.Color.Transparent
        Me.optNewLayersOn.Cursor = System.Windows.Forms.Cursors.Default
        Me.optNewLayersOn.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNewLayersOn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optNewLayersOn.Location = New System.Drawing.Point(16, 72)
        Me.optNewLayersOn.Name = "optNewLayersOn"
        Me.optNewLayersOn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optNewLayersOn.Size = New System.Drawing.Size(225, 17)
        Me.optNewLayersOn.TabIndex = 55
        Me.optNewLayersOn.TabStop = True
        Me.optNewLayersOn.Text = "Turn layer on"
        Me.optNewLayersOn.UseVisualStyleBackColor = False
        '
        'optNewLayersOff
        '
        Me.optNewLayersOff.BackColor = System.Drawing.Color.Transparent
        Me.optNewLayersOff.Cursor = System.Windows.Forms.Cursors.Default
        Me.optNewLayersOff.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNewLayersOff.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optNewLayersOff.Location = New System.Drawing.Point(16, 48)
        Me.optNewLayersOff.Name = "optNewLayersOff"
        Me.optNewLayersOff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optNewLayersOff.Size = New System.Drawing.Size(225, 17)
        Me.optNewLayersOff.TabIndex = 54
        Me.optNewLayersOff.TabStop = True
        Me.optNewLayersOff.Text = "Turn layer off"
        Me.optNewLayersOff.UseVisualStyleBackColor = False
        '
        'optNewLayersIgnore
        '
        Me.optNewLayersIgnore.BackColor = System.Drawing.Color.Transparent
        Me.optNewLayersIgnore.Cursor = System.Windows.Forms.Cursors.Default
        Me.optNewLayersIgnore.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNewLayersIgnore.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optNewLayersIgnore.Location = New System.Drawing.Point(16, 24)
        Me.optNewLayersIgnore.Name = "optNewLayersIgnore"
        Me.optNewLayersIgnore.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optNewLayersIgnore.Size = New System.Drawing.Size(225, 17)
        Me.optNewLayersIgnore.TabIndex = 53
        Me.optNewLayersIgnore.TabStop = True
        Me.optNewLayersIgnore.Text = "Ignore layer"
        Me.optNewLayersIgnore.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.optUseSelectedLayers)
        Me.Panel1.Controls.Add(Me.optUseAllLayers)
        Me.Panel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Panel1.Location = New System.Drawing.Point(3, 29)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel1.Size = New System.Drawing.Size(412, 63)
        Me.Panel1.TabIndex = 113
        '
        'optUseSelectedLayers
        '
        Me.optUseSelectedLayers.BackColor = System.Drawing.Color.Transparent
        Me.optUseSelectedLayers.Cursor = System.Windows.Forms.Cursors.Default
        Me.optUseSelectedLayers.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUseSelectedLayers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optUseSelectedLayers.Location = New System.Drawing.Point(10, 34)
        Me.optUseSelectedLayers.Name = "optUseSelectedLayers"
        Me.optUseSelectedLayers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optUseSelectedLayers.Size = New System.Drawing.Size(281, 25)
        Me.optUseSelectedLayers.TabIndex = 70
        Me.optUseSelectedLayers.Text = "Only include the following layers:"
        Me.optUseSelectedLayers.UseVisualStyleBackColor = False
        '
        'optUseAllLayers
        '
        Me.optUseAllLayers.BackColor = System.Drawing.Color.Transparent
        Me.optUseAllLayers.Checked = True
        Me.optUseAllLayers.Cursor = System.Windows.Forms.Cursors.Default
        Me.optUseAllLayers.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUseAllLayers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optUseAllLayers.Location = New System.Drawing.Point(10, 3)
        Me.optUseAllLayers.Name = "optUseAllLayers"
        Me.optUseAllLayers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optUseAllLayers.Size = New System.Drawing.Size(281, 25)
        Me.optUseAllLayers.TabIndex = 69
        Me.optUseAllLayers.TabStop = True
        Me.optUseAllLayers.Text = "Use the same layers as the main map"
        Me.optUseAllLayers.UseVisualStyleBackColor = False
        '
        'tvwLayers
        '
        Me.tvwLayers.CheckBoxes = True
        Me.tvwLayers.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwLayers.Indent = 1
        Me.tvwLayers.Location = New System.Drawing.Point(32, 98)
        Me.tvwLayers.Name = "tvwLayers"
        Me.tvwLayers.Size = New System.Drawing.Size(383, 263)
        Me.tvwLayers.TabIndex = 67
        '
        'chkTurnLayersOn
        '
        Me.chkTurnLayersOn.BackColor = System.Drawing.Color.Transparent
        Me.chkTurnLayersOn.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTurnLayersOn.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTurnLayersOn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTurnLayersOn.Location = New System.Drawing.Point(32, 367)
        Me.chkTurnLayersOn.Name = "chkTurnLayersOn"
        Me.chkTurnLayersOn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTurnLayersOn.Size = New System.Drawing.Size(383, 21)
        Me.chkTurnLayersOn.TabIndex = 6
        Me.chkTurnLayersOn.Text = "Turn on layer if it is not turned on (checked) in main map"
        Me.chkTurnLayersOn.UseVisualStyleBackColor = False
        Me.chkTurnLayersOn.Visible = False
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(10, 10)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(425, 39)
        Me.Label18.TabIndex = 66
        Me.Label18.Text = "Select the layers from the main map to be displayed in the detail map."
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.chkTitleDetail)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.txtTitleRotation)
        Me.TabPage3.Controls.Add(Me.txtTitleDistance)
        Me.TabPage3.Controls.Add(Me.Label8)
        Me.TabPage3.Controls.Add(Me.Label17)
        Me.TabPage3.Controls.Add(Me.Frame2)
        Me.TabPage3.Controls.Add(Me.picTitleSymbol)
        Me.TabPage3.Controls.Add(Me.cmdTitleProps)
        Me.TabPage3.Controls.Add(Me.Label16)
        Me.TabPage3.Controls.Add(Me.txtTitleText)
        Me.TabPage3.Controls.Add(Me.cmdTitleText)
        Me.TabPage3.Controls.Add(Me.Label4)
        Me.TabPage3.Controls.Add(Me.Label6)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(455, 502)
        Me.TabPage3.TabIndex = 3
        Me.TabPage3.Text = "Detail Map Title"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'chkTitleDetail
        '
        Me.chkTitleDetail.BackColor = System.Drawing.Color.Transparent
        Me.chkTitleDetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTitleDetail.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTitleDetail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTitleDetail.Location = New System.Drawing.Point(13, 57)
        Me.chkTitleDetail.Name = "chkTitleDetail"
        Me.chkTitleDetail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTitleDetail.Size = New System.Drawing.Size(333, 22)
        Me.chkTitleDetail.TabIndex = 84
        Me.chkTitleDetail.Text = "Place title for each detail map"
        Me.chkTitleDetail.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(29, 306)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(97, 17)
        Me.Label10.TabIndex = 83
        Me.Label10.Text = "Title position:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtTitleRotation
        '
        Me.txtTitleRotation.Location = New System.Drawing.Point(125, 390)
        Me.txtTitleRotation.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.txtTitleRotation.Name = "txtTitleRotation"
        Me.txtTitleRotation.Size = New System.Drawing.Size(57, 20)
        Me.txtTitleRotation.TabIndex = 82
        '
        'txtTitleDistance
        '
        Me.txtTitleDistance.AcceptsReturn = True
        Me.txtTitleDistance.BackColor = System.Drawing.SystemColors.Window
        Me.txtTitleDistance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTitleDistance.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTitleDistance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTitleDistance.Location = New System.Drawing.Point(125, 361)
        Me.txtTitleDistance.MaxLength = 0
        Me.txtTitleDistance.Name = "txtTitleDistance"
        Me.txtTitleDistance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTitleDistance.Size = New System.Drawing.Size(57, 20)
        Me.txtTitleDistance.TabIndex = 79
        Me.txtTitleDistance.Text = "Text1"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(21, 392)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(97, 17)
        Me.Label8.TabIndex = 81
        Me.Label8.Text = "Title rotation:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(21, 364)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(97, 17)
        Me.Label17.TabIndex = 80
        Me.Label17.Text = "Title offset:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.Color.Transparent
        Me.Frame2.Controls.Add(Me.optTitleRight)
        Me.Frame2.Controls.Add(Me.optTitleLeft)
        Me.Frame2.Controls.Add(Me.optTitleBottom)
        Me.Frame2.Controls.Add(Me.optTitleTop)
        Me.Frame2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(125, 288)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(177, 63)
        Me.Frame2.TabIndex = 77
        '
        'optTitleRight
        '
        Me.optTitleRight.BackColor = System.Drawing.Color.Transparent
        Me.optTitleRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.optTitleRight.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTitleRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optTitleRight.Location = New System.Drawing.Point(99, 35)
        Me.optTitleRight.Name = "optTitleRight"
        Me.optTitleRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optTitleRight.Size = New System.Drawing.Size(49, 18)
        Me.optTitleRight.TabIndex = 80
        Me.optTitleRight.TabStop = True
        Me.optTitleRight.Text = "Right"
        Me.optTitleRight.UseVisualStyleBackColor = False
        '
        'optTitleLeft
        '
        Me.optTitleLeft.BackColor = System.Drawing.Color.Transparent
        Me.optTitleLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.optTitleLeft.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTitleLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optTitleLeft.Location = New System.Drawing.Point(99, 16)
        Me.optTitleLeft.Name = "optTitleLeft"
        Me.optTitleLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optTitleLeft.Size = New System.Drawing.Size(49, 18)
        Me.optTitleLeft.TabIndex = 79
        Me.optTitleLeft.TabStop = True
        Me.optTitleLeft.Text = "Left"
        Me.optTitleLeft.UseVisualStyleBackColor = False
        '
        'optTitleBottom
        '
        Me.optTitleBottom.BackColor = System.Drawing.Color.Transparent
        Me.optTitleBottom.Cursor = System.Windows.Forms.Cursors.Default
        Me.optTitleBottom.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTitleBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optTitleBottom.Location = New System.Drawing.Point(8, 35)
        Me.optTitleBottom.Name = "optTitleBottom"
        Me.optTitleBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optTitleBottom.Size = New System.Drawing.Size(63, 18)
        Me.optTitleBottom.TabIndex = 78
        Me.optTitleBottom.TabStop = True
        Me.optTitleBottom.Text = "Bottom"
        Me.optTitleBottom.UseVisualStyleBackColor = False
        '
        'optTitleTop
        '
        Me.optTitleTop.BackColor = System.Drawing.Color.Transparent
        Me.optTitleTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.optTitleTop.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTitleTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optTitleTop.Location = New System.Drawing.Point(8, 16)
        Me.optTitleTop.Name = "optTitleTop"
        Me.optTitleTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optTitleTop.Size = New System.Drawing.Size(49, 18)
        Me.optTitleTop.TabIndex = 77
        Me.optTitleTop.TabStop = True
        Me.optTitleTop.Text = "Top"
        Me.optTitleTop.UseVisualStyleBackColor = False
        '
        'picTitleSymbol
        '
        Me.picTitleSymbol.BackColor = System.Drawing.SystemColors.Window
        Me.picTitleSymbol.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picTitleSymbol.Cursor = System.Windows.Forms.Cursors.Default
        Me.picTitleSymbol.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picTitleSymbol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picTitleSymbol.Location = New System.Drawing.Point(125, 171)
        Me.picTitleSymbol.Name = "picTitleSymbol"
        Me.picTitleSymbol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picTitleSymbol.Size = New System.Drawing.Size(177, 111)
        Me.picTitleSymbol.TabIndex = 61
        Me.picTitleSymbol.TabStop = False
        '
        'cmdTitleProps
        '
        Me.cmdTitleProps.BackColor = System.Drawing.Color.Transparent
        Me.cmdTitleProps.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTitleProps.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTitleProps.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTitleProps.Location = New System.Drawing.Point(309, 173)
        Me.cmdTitleProps.Name = "cmdTitleProps"
        Me.cmdTitleProps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTitleProps.Size = New System.Drawing.Size(101, 23)
        Me.cmdTitleProps.TabIndex = 60
        Me.cmdTitleProps.Text = "Edit Symbol..."
        Me.cmdTitleProps.UseVisualStyleBackColor = False
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(29, 173)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(97, 17)
        Me.Label16.TabIndex = 62
        Me.Label16.Text = "Title symbol:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtTitleText
        '
        Me.txtTitleText.AcceptsReturn = True
        Me.txtTitleText.BackColor = System.Drawing.SystemColors.Window
        Me.txtTitleText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTitleText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTitleText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTitleText.Location = New System.Drawing.Point(125, 100)
        Me.txtTitleText.MaxLength = 0
        Me.txtTitleText.Multiline = True
        Me.txtTitleText.Name = "txtTitleText"
        Me.txtTitleText.ReadOnly = True
        Me.txtTitleText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTitleText.Size = New System.Drawing.Size(177, 49)
        Me.txtTitleText.TabIndex = 56
        Me.txtTitleText.Text = "Text1"
        '
        'cmdTitleText
        '
        Me.cmdTitleText.BackColor = System.Drawing.Color.Transparent
        Me.cmdTitleText.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTitleText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTitleText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTitleText.Location = New System.Drawing.Point(309, 100)
        Me.cmdTitleText.Name = "cmdTitleText"
        Me.cmdTitleText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTitleText.Size = New System.Drawing.Size(101, 23)
        Me.cmdTitleText.TabIndex = 57
        Me.cmdTitleText.Text = "Edit Expression..."
        Me.cmdTitleText.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(10, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(403, 44)
        Me.Label4.TabIndex = 59
        Me.Label4.Text = "Each detail map can have a title placed next to it which helps identify the area " & _
            "on the main map."
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(12, 100)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(114, 25)
        Me.Label6.TabIndex = 58
        Me.Label6.Text = "Title expression:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label22)
        Me.TabPage4.Controls.Add(Me.Label15)
        Me.TabPage4.Controls.Add(Me.Label3)
        Me.TabPage4.Controls.Add(Me.chkAllowFrameExpansion)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(455, 502)
        Me.TabPage4.TabIndex = 4
        Me.TabPage4.Text = "Options"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(10, 10)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(417, 33)
        Me.Label22.TabIndex = 121
        Me.Label22.Text = "There are no additional options for detail frames at this time."
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(28, 160)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(399, 33)
        Me.Label15.TabIndex = 120
        Me.Label15.Text = "(Detail maps may overlap other layout items or expand beyond the printed page.)"
        Me.Label15.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(10, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(417, 33)
        Me.Label3.TabIndex = 118
        Me.Label3.Text = "If the detail frame area is not wide enough to fit all needed detail maps, the de" & _
            "tail frame area can be allowed to grow as needed."
        Me.Label3.Visible = False
        '
        'chkAllowFrameExpansion
        '
        Me.chkAllowFrameExpansion.BackColor = System.Drawing.Color.Transparent
        Me.chkAllowFrameExpansion.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAllowFrameExpansion.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllowFrameExpansion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllowFrameExpansion.Location = New System.Drawing.Point(13, 140)
        Me.chkAllowFrameExpansion.Name = "chkAllowFrameExpansion"
        Me.chkAllowFrameExpansion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAllowFrameExpansion.Size = New System.Drawing.Size(225, 17)
        Me.chkAllowFrameExpansion.TabIndex = 119
        Me.chkAllowFrameExpansion.Text = "Allow frame to expand as needed"
        Me.chkAllowFrameExpansion.UseVisualStyleBackColor = False
        Me.chkAllowFrameExpansion.Visible = False
        '
        'DetailFramePropertyPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.SSTabDetailFrameProperties)
        Me.Controls.Add(Me.Image2)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "DetailFramePropertyPage"
        Me.Size = New System.Drawing.Size(477, 560)
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTabDetailFrameProperties.ResumeLayout(False)
        Me.TabPage0.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.txtTitleRotation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        CType(Me.picTitleSymbol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtTitleRotation As System.Windows.Forms.NumericUpDown
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
