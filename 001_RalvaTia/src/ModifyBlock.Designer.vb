Partial Class ModifyBlock
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ModifyBlock))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextIncreamentValue = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtPosH = New System.Windows.Forms.TextBox()
        Me.NumericUpDownH = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.optAddH = New System.Windows.Forms.RadioButton()
        Me.optRemoveH = New System.Windows.Forms.RadioButton()
        Me.ScrollBarH = New System.Windows.Forms.HScrollBar()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.RadioButton7 = New System.Windows.Forms.RadioButton()
        Me.RadioButton8 = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.NumericUpDownL = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.optAddL = New System.Windows.Forms.RadioButton()
        Me.optRemoveL = New System.Windows.Forms.RadioButton()
        Me.ScrollBarL = New System.Windows.Forms.HScrollBar()
        Me.txtPosL = New System.Windows.Forms.TextBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.RadioButton13 = New System.Windows.Forms.RadioButton()
        Me.RadioButton14 = New System.Windows.Forms.RadioButton()
        Me.RadioButton15 = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.NumericUpDownW = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.optAddW = New System.Windows.Forms.RadioButton()
        Me.optRemoveW = New System.Windows.Forms.RadioButton()
        Me.ScrollBarW = New System.Windows.Forms.HScrollBar()
        Me.txtPosW = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkDepth = New System.Windows.Forms.CheckBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LabelUnitName = New System.Windows.Forms.Label()
        Me.newBlockH = New System.Windows.Forms.Label()
        Me.LabelDeltaHShow = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.ComboMountingFace = New System.Windows.Forms.ComboBox()
        Me.newBlockW = New System.Windows.Forms.Label()
        Me.LabelDeltaWShow = New System.Windows.Forms.Label()
        Me.newBlockL = New System.Windows.Forms.Label()
        Me.LabelDeltaLShow = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lbRawStockValue = New System.Windows.Forms.Label()
        Me.lblRawStock = New System.Windows.Forms.Label()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.txtMAL = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtMAW = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtMAH = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.CommandApply = New System.Windows.Forms.Button()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.FindXSectionNewBlock = New System.Windows.Forms.Button()
        Me.ComboMaterialName = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ComboMaterialSize = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ComboDimension = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.CmdUpdateDimensions = New System.Windows.Forms.Button()
        Me.CmdAddMaterialSize = New System.Windows.Forms.Button()
        Me.txtH = New System.Windows.Forms.TextBox()
        Me.txtW = New System.Windows.Forms.TextBox()
        Me.txtL = New System.Windows.Forms.TextBox()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.optEnd = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.NumericUpDownH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.NumericUpDownL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericUpDownW, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame4.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Left
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TextIncreamentValue)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox7)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.chkDepth)
        Me.SplitContainer1.Panel1MinSize = 0
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lbRawStockValue)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblRawStock)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Frame4)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Frame5)
        Me.SplitContainer1.Panel2MinSize = 0
        Me.SplitContainer1.Size = New System.Drawing.Size(644, 396)
        Me.SplitContainer1.SplitterDistance = 262
        Me.SplitContainer1.TabIndex = 4
        Me.SplitContainer1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(9, 347)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Dimension Increment"
        '
        'TextIncreamentValue
        '
        Me.TextIncreamentValue.AcceptsReturn = True
        Me.TextIncreamentValue.BackColor = System.Drawing.SystemColors.Window
        Me.TextIncreamentValue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextIncreamentValue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextIncreamentValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextIncreamentValue.Location = New System.Drawing.Point(121, 344)
        Me.TextIncreamentValue.MaxLength = 7
        Me.TextIncreamentValue.Name = "TextIncreamentValue"
        Me.TextIncreamentValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextIncreamentValue.Size = New System.Drawing.Size(50, 20)
        Me.TextIncreamentValue.TabIndex = 5
        Me.TextIncreamentValue.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtPosH)
        Me.GroupBox5.Controls.Add(Me.NumericUpDownH)
        Me.GroupBox5.Controls.Add(Me.Label5)
        Me.GroupBox5.Controls.Add(Me.optAddH)
        Me.GroupBox5.Controls.Add(Me.optRemoveH)
        Me.GroupBox5.Controls.Add(Me.ScrollBarH)
        Me.GroupBox5.Controls.Add(Me.GroupBox6)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox5.Location = New System.Drawing.Point(11, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(244, 110)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Height"
        '
        'txtPosH
        '
        Me.txtPosH.AcceptsReturn = True
        Me.txtPosH.BackColor = System.Drawing.SystemColors.Window
        Me.txtPosH.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPosH.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPosH.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPosH.Location = New System.Drawing.Point(128, 57)
        Me.txtPosH.MaxLength = 0
        Me.txtPosH.Name = "txtPosH"
        Me.txtPosH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPosH.Size = New System.Drawing.Size(50, 20)
        Me.txtPosH.TabIndex = 3
        Me.txtPosH.Text = "0"
        '
        'NumericUpDownH
        '
        Me.NumericUpDownH.DecimalPlaces = 3
        Me.NumericUpDownH.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDownH.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NumericUpDownH.Location = New System.Drawing.Point(40, 20)
        Me.NumericUpDownH.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownH.Name = "NumericUpDownH"
        Me.NumericUpDownH.Size = New System.Drawing.Size(62, 20)
        Me.NumericUpDownH.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label5.Location = New System.Drawing.Point(11, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(22, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "ΔH"
        '
        'optAddH
        '
        Me.optAddH.AutoSize = True
        Me.optAddH.BackColor = System.Drawing.SystemColors.Control
        Me.optAddH.Checked = True
        Me.optAddH.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAddH.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAddH.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAddH.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAddH.Location = New System.Drawing.Point(118, 21)
        Me.optAddH.Name = "optAddH"
        Me.optAddH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAddH.Size = New System.Drawing.Size(51, 19)
        Me.optAddH.TabIndex = 1
        Me.optAddH.TabStop = True
        Me.optAddH.Text = "Add"
        Me.optAddH.UseVisualStyleBackColor = False
        '
        'optRemoveH
        '
        Me.optRemoveH.AutoSize = True
        Me.optRemoveH.BackColor = System.Drawing.SystemColors.Control
        Me.optRemoveH.Cursor = System.Windows.Forms.Cursors.Default
        Me.optRemoveH.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optRemoveH.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRemoveH.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRemoveH.Location = New System.Drawing.Point(173, 21)
        Me.optRemoveH.Name = "optRemoveH"
        Me.optRemoveH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optRemoveH.Size = New System.Drawing.Size(70, 19)
        Me.optRemoveH.TabIndex = 2
        Me.optRemoveH.Text = "Remove"
        Me.optRemoveH.UseVisualStyleBackColor = False
        '
        'ScrollBarH
        '
        Me.ScrollBarH.Location = New System.Drawing.Point(11, 83)
        Me.ScrollBarH.Maximum = 109
        Me.ScrollBarH.Name = "ScrollBarH"
        Me.ScrollBarH.Size = New System.Drawing.Size(223, 19)
        Me.ScrollBarH.TabIndex = 6
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RadioButton6)
        Me.GroupBox6.Controls.Add(Me.RadioButton7)
        Me.GroupBox6.Controls.Add(Me.RadioButton8)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(5, 130)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(240, 19)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Specify Position"
        Me.GroupBox6.Visible = False
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton6.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RadioButton6.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton6.Location = New System.Drawing.Point(186, 75)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton6.Size = New System.Drawing.Size(43, 18)
        Me.RadioButton6.TabIndex = 33
        Me.RadioButton6.Text = "End"
        Me.RadioButton6.UseVisualStyleBackColor = False
        '
        'RadioButton7
        '
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton7.Checked = True
        Me.RadioButton7.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton7.Location = New System.Drawing.Point(5, 75)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton7.Size = New System.Drawing.Size(48, 18)
        Me.RadioButton7.TabIndex = 32
        Me.RadioButton7.TabStop = True
        Me.RadioButton7.Text = "Start"
        Me.RadioButton7.UseVisualStyleBackColor = False
        '
        'RadioButton8
        '
        Me.RadioButton8.AutoSize = True
        Me.RadioButton8.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton8.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton8.Location = New System.Drawing.Point(103, 75)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton8.Size = New System.Drawing.Size(55, 18)
        Me.RadioButton8.TabIndex = 0
        Me.RadioButton8.Text = "Middle"
        Me.RadioButton8.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(11, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(114, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Cutting Plane Location"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.NumericUpDownL)
        Me.GroupBox7.Controls.Add(Me.Label8)
        Me.GroupBox7.Controls.Add(Me.optAddL)
        Me.GroupBox7.Controls.Add(Me.optRemoveL)
        Me.GroupBox7.Controls.Add(Me.ScrollBarL)
        Me.GroupBox7.Controls.Add(Me.txtPosL)
        Me.GroupBox7.Controls.Add(Me.GroupBox8)
        Me.GroupBox7.Controls.Add(Me.Label7)
        Me.GroupBox7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox7.Location = New System.Drawing.Point(11, 116)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(244, 110)
        Me.GroupBox7.TabIndex = 1
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Length"
        '
        'NumericUpDownL
        '
        Me.NumericUpDownL.DecimalPlaces = 3
        Me.NumericUpDownL.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDownL.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NumericUpDownL.Location = New System.Drawing.Point(40, 20)
        Me.NumericUpDownL.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownL.Name = "NumericUpDownL"
        Me.NumericUpDownL.Size = New System.Drawing.Size(62, 20)
        Me.NumericUpDownL.TabIndex = 123
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label8.Location = New System.Drawing.Point(11, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(20, 13)
        Me.Label8.TabIndex = 121
        Me.Label8.Text = "ΔL"
        '
        'optAddL
        '
        Me.optAddL.AutoSize = True
        Me.optAddL.BackColor = System.Drawing.SystemColors.Control
        Me.optAddL.Checked = True
        Me.optAddL.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAddL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAddL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAddL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAddL.Location = New System.Drawing.Point(118, 21)
        Me.optAddL.Name = "optAddL"
        Me.optAddL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAddL.Size = New System.Drawing.Size(51, 19)
        Me.optAddL.TabIndex = 119
        Me.optAddL.TabStop = True
        Me.optAddL.Text = "Add"
        Me.optAddL.UseVisualStyleBackColor = False
        '
        'optRemoveL
        '
        Me.optRemoveL.AutoSize = True
        Me.optRemoveL.BackColor = System.Drawing.SystemColors.Control
        Me.optRemoveL.Cursor = System.Windows.Forms.Cursors.Default
        Me.optRemoveL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optRemoveL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRemoveL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRemoveL.Location = New System.Drawing.Point(173, 21)
        Me.optRemoveL.Name = "optRemoveL"
        Me.optRemoveL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optRemoveL.Size = New System.Drawing.Size(70, 19)
        Me.optRemoveL.TabIndex = 118
        Me.optRemoveL.Text = "Remove"
        Me.optRemoveL.UseVisualStyleBackColor = False
        '
        'ScrollBarL
        '
        Me.ScrollBarL.Location = New System.Drawing.Point(11, 82)
        Me.ScrollBarL.Maximum = 109
        Me.ScrollBarL.Name = "ScrollBarL"
        Me.ScrollBarL.Size = New System.Drawing.Size(223, 19)
        Me.ScrollBarL.TabIndex = 116
        '
        'txtPosL
        '
        Me.txtPosL.AcceptsReturn = True
        Me.txtPosL.BackColor = System.Drawing.SystemColors.Window
        Me.txtPosL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPosL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPosL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPosL.Location = New System.Drawing.Point(128, 56)
        Me.txtPosL.MaxLength = 0
        Me.txtPosL.Name = "txtPosL"
        Me.txtPosL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPosL.Size = New System.Drawing.Size(50, 20)
        Me.txtPosL.TabIndex = 115
        Me.txtPosL.Text = "0"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.RadioButton13)
        Me.GroupBox8.Controls.Add(Me.RadioButton14)
        Me.GroupBox8.Controls.Add(Me.RadioButton15)
        Me.GroupBox8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox8.Location = New System.Drawing.Point(5, 130)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(240, 19)
        Me.GroupBox8.TabIndex = 0
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Specify Position"
        Me.GroupBox8.Visible = False
        '
        'RadioButton13
        '
        Me.RadioButton13.AutoSize = True
        Me.RadioButton13.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton13.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RadioButton13.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton13.Location = New System.Drawing.Point(186, 75)
        Me.RadioButton13.Name = "RadioButton13"
        Me.RadioButton13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton13.Size = New System.Drawing.Size(43, 18)
        Me.RadioButton13.TabIndex = 33
        Me.RadioButton13.Text = "End"
        Me.RadioButton13.UseVisualStyleBackColor = False
        '
        'RadioButton14
        '
        Me.RadioButton14.AutoSize = True
        Me.RadioButton14.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton14.Checked = True
        Me.RadioButton14.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton14.Location = New System.Drawing.Point(5, 75)
        Me.RadioButton14.Name = "RadioButton14"
        Me.RadioButton14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton14.Size = New System.Drawing.Size(48, 18)
        Me.RadioButton14.TabIndex = 32
        Me.RadioButton14.TabStop = True
        Me.RadioButton14.Text = "Start"
        Me.RadioButton14.UseVisualStyleBackColor = False
        '
        'RadioButton15
        '
        Me.RadioButton15.AutoSize = True
        Me.RadioButton15.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton15.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton15.Location = New System.Drawing.Point(103, 75)
        Me.RadioButton15.Name = "RadioButton15"
        Me.RadioButton15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton15.Size = New System.Drawing.Size(55, 18)
        Me.RadioButton15.TabIndex = 0
        Me.RadioButton15.Text = "Middle"
        Me.RadioButton15.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(11, 60)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(114, 13)
        Me.Label7.TabIndex = 117
        Me.Label7.Text = "Cutting Plane Location"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.NumericUpDownW)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.optAddW)
        Me.GroupBox2.Controls.Add(Me.optRemoveW)
        Me.GroupBox2.Controls.Add(Me.ScrollBarW)
        Me.GroupBox2.Controls.Add(Me.txtPosW)
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(11, 229)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(244, 110)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Width"
        '
        'NumericUpDownW
        '
        Me.NumericUpDownW.DecimalPlaces = 3
        Me.NumericUpDownW.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDownW.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NumericUpDownW.Location = New System.Drawing.Point(40, 23)
        Me.NumericUpDownW.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownW.Name = "NumericUpDownW"
        Me.NumericUpDownW.Size = New System.Drawing.Size(62, 20)
        Me.NumericUpDownW.TabIndex = 122
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label3.Location = New System.Drawing.Point(10, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(25, 13)
        Me.Label3.TabIndex = 121
        Me.Label3.Text = "ΔW"
        '
        'optAddW
        '
        Me.optAddW.AutoSize = True
        Me.optAddW.BackColor = System.Drawing.SystemColors.Control
        Me.optAddW.Checked = True
        Me.optAddW.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAddW.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAddW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAddW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAddW.Location = New System.Drawing.Point(118, 24)
        Me.optAddW.Name = "optAddW"
        Me.optAddW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAddW.Size = New System.Drawing.Size(51, 19)
        Me.optAddW.TabIndex = 119
        Me.optAddW.TabStop = True
        Me.optAddW.Text = "Add"
        Me.optAddW.UseVisualStyleBackColor = False
        '
        'optRemoveW
        '
        Me.optRemoveW.AutoSize = True
        Me.optRemoveW.BackColor = System.Drawing.SystemColors.Control
        Me.optRemoveW.Cursor = System.Windows.Forms.Cursors.Default
        Me.optRemoveW.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optRemoveW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRemoveW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRemoveW.Location = New System.Drawing.Point(173, 24)
        Me.optRemoveW.Name = "optRemoveW"
        Me.optRemoveW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optRemoveW.Size = New System.Drawing.Size(70, 19)
        Me.optRemoveW.TabIndex = 118
        Me.optRemoveW.Text = "Remove"
        Me.optRemoveW.UseVisualStyleBackColor = False
        '
        'ScrollBarW
        '
        Me.ScrollBarW.Location = New System.Drawing.Point(11, 83)
        Me.ScrollBarW.Maximum = 109
        Me.ScrollBarW.Name = "ScrollBarW"
        Me.ScrollBarW.Size = New System.Drawing.Size(223, 19)
        Me.ScrollBarW.TabIndex = 116
        '
        'txtPosW
        '
        Me.txtPosW.AcceptsReturn = True
        Me.txtPosW.BackColor = System.Drawing.SystemColors.Window
        Me.txtPosW.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPosW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPosW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPosW.Location = New System.Drawing.Point(128, 58)
        Me.txtPosW.MaxLength = 0
        Me.txtPosW.Name = "txtPosW"
        Me.txtPosW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPosW.Size = New System.Drawing.Size(50, 20)
        Me.txtPosW.TabIndex = 115
        Me.txtPosW.Text = "0"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Controls.Add(Me.RadioButton2)
        Me.GroupBox3.Controls.Add(Me.RadioButton3)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(5, 130)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(240, 19)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Specify Position"
        Me.GroupBox3.Visible = False
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RadioButton1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton1.Location = New System.Drawing.Point(186, 75)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton1.Size = New System.Drawing.Size(43, 18)
        Me.RadioButton1.TabIndex = 33
        Me.RadioButton1.Text = "End"
        Me.RadioButton1.UseVisualStyleBackColor = False
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton2.Location = New System.Drawing.Point(5, 75)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton2.Size = New System.Drawing.Size(48, 18)
        Me.RadioButton2.TabIndex = 32
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Start"
        Me.RadioButton2.UseVisualStyleBackColor = False
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton3.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton3.Location = New System.Drawing.Point(103, 75)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton3.Size = New System.Drawing.Size(55, 18)
        Me.RadioButton3.TabIndex = 31
        Me.RadioButton3.Text = "Middle"
        Me.RadioButton3.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(11, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(114, 13)
        Me.Label1.TabIndex = 117
        Me.Label1.Text = "Cutting Plane Location"
        '
        'chkDepth
        '
        Me.chkDepth.AutoSize = True
        Me.chkDepth.BackColor = System.Drawing.SystemColors.Control
        Me.chkDepth.Checked = True
        Me.chkDepth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDepth.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDepth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDepth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDepth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDepth.Location = New System.Drawing.Point(11, 371)
        Me.chkDepth.Name = "chkDepth"
        Me.chkDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDepth.Size = New System.Drawing.Size(117, 19)
        Me.chkDepth.TabIndex = 4
        Me.chkDepth.Text = "Update Drill Depth"
        Me.chkDepth.UseVisualStyleBackColor = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Frame1)
        Me.Panel3.Controls.Add(Me.newBlockH)
        Me.Panel3.Controls.Add(Me.LabelDeltaHShow)
        Me.Panel3.Controls.Add(Me.Frame2)
        Me.Panel3.Controls.Add(Me.newBlockW)
        Me.Panel3.Controls.Add(Me.LabelDeltaWShow)
        Me.Panel3.Controls.Add(Me.newBlockL)
        Me.Panel3.Controls.Add(Me.LabelDeltaLShow)
        Me.Panel3.Controls.Add(Me.PictureBox1)
        Me.Panel3.Location = New System.Drawing.Point(8, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(375, 198)
        Me.Panel3.TabIndex = 0
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.LabelUnitName)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(271, 4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(93, 44)
        Me.Frame1.TabIndex = 30
        Me.Frame1.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(11, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 14)
        Me.Label6.TabIndex = 47
        Me.Label6.Text = "Unit:"
        '
        'LabelUnitName
        '
        Me.LabelUnitName.AutoSize = True
        Me.LabelUnitName.BackColor = System.Drawing.SystemColors.Control
        Me.LabelUnitName.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelUnitName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LabelUnitName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUnitName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelUnitName.Location = New System.Drawing.Point(51, 20)
        Me.LabelUnitName.Name = "LabelUnitName"
        Me.LabelUnitName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelUnitName.Size = New System.Drawing.Size(23, 14)
        Me.LabelUnitName.TabIndex = 46
        Me.LabelUnitName.Text = "MM"
        '
        'newBlockH
        '
        Me.newBlockH.AutoSize = True
        Me.newBlockH.BackColor = System.Drawing.SystemColors.Control
        Me.newBlockH.Cursor = System.Windows.Forms.Cursors.Default
        Me.newBlockH.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.newBlockH.ForeColor = System.Drawing.SystemColors.ControlText
        Me.newBlockH.Location = New System.Drawing.Point(0, 56)
        Me.newBlockH.Margin = New System.Windows.Forms.Padding(0)
        Me.newBlockH.Name = "newBlockH"
        Me.newBlockH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.newBlockH.Size = New System.Drawing.Size(23, 14)
        Me.newBlockH.TabIndex = 135
        Me.newBlockH.Text = "H ="
        Me.newBlockH.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelDeltaHShow
        '
        Me.LabelDeltaHShow.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelDeltaHShow.BackColor = System.Drawing.SystemColors.Control
        Me.LabelDeltaHShow.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDeltaHShow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDeltaHShow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelDeltaHShow.Location = New System.Drawing.Point(-1, 53)
        Me.LabelDeltaHShow.Margin = New System.Windows.Forms.Padding(0)
        Me.LabelDeltaHShow.Name = "LabelDeltaHShow"
        Me.LabelDeltaHShow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDeltaHShow.Size = New System.Drawing.Size(71, 14)
        Me.LabelDeltaHShow.TabIndex = 136
        Me.LabelDeltaHShow.Text = "H = 888.8888"
        Me.LabelDeltaHShow.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.ComboMountingFace)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(271, 50)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(93, 48)
        Me.Frame2.TabIndex = 4
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Mounting Face"
        '
        'ComboMountingFace
        '
        Me.ComboMountingFace.BackColor = System.Drawing.SystemColors.Window
        Me.ComboMountingFace.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboMountingFace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMountingFace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboMountingFace.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboMountingFace.Location = New System.Drawing.Point(10, 20)
        Me.ComboMountingFace.Name = "ComboMountingFace"
        Me.ComboMountingFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboMountingFace.Size = New System.Drawing.Size(75, 22)
        Me.ComboMountingFace.TabIndex = 0
        '
        'newBlockW
        '
        Me.newBlockW.AutoSize = True
        Me.newBlockW.BackColor = System.Drawing.SystemColors.Control
        Me.newBlockW.Cursor = System.Windows.Forms.Cursors.Default
        Me.newBlockW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.newBlockW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.newBlockW.Location = New System.Drawing.Point(230, 172)
        Me.newBlockW.Margin = New System.Windows.Forms.Padding(0)
        Me.newBlockW.Name = "newBlockW"
        Me.newBlockW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.newBlockW.Size = New System.Drawing.Size(26, 14)
        Me.newBlockW.TabIndex = 129
        Me.newBlockW.Text = "W ="
        Me.newBlockW.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDeltaWShow
        '
        Me.LabelDeltaWShow.AutoSize = True
        Me.LabelDeltaWShow.BackColor = System.Drawing.SystemColors.Control
        Me.LabelDeltaWShow.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDeltaWShow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDeltaWShow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelDeltaWShow.Location = New System.Drawing.Point(230, 170)
        Me.LabelDeltaWShow.Name = "LabelDeltaWShow"
        Me.LabelDeltaWShow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDeltaWShow.Size = New System.Drawing.Size(74, 14)
        Me.LabelDeltaWShow.TabIndex = 130
        Me.LabelDeltaWShow.Text = "W = 888.8888"
        Me.LabelDeltaWShow.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'newBlockL
        '
        Me.newBlockL.AutoSize = True
        Me.newBlockL.BackColor = System.Drawing.SystemColors.Control
        Me.newBlockL.Cursor = System.Windows.Forms.Cursors.Default
        Me.newBlockL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.newBlockL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.newBlockL.Location = New System.Drawing.Point(55, 156)
        Me.newBlockL.Margin = New System.Windows.Forms.Padding(0)
        Me.newBlockL.Name = "newBlockL"
        Me.newBlockL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.newBlockL.Size = New System.Drawing.Size(22, 14)
        Me.newBlockL.TabIndex = 132
        Me.newBlockL.Text = "L ="
        Me.newBlockL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDeltaLShow
        '
        Me.LabelDeltaLShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelDeltaLShow.BackColor = System.Drawing.SystemColors.Control
        Me.LabelDeltaLShow.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDeltaLShow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDeltaLShow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelDeltaLShow.Location = New System.Drawing.Point(56, 156)
        Me.LabelDeltaLShow.Name = "LabelDeltaLShow"
        Me.LabelDeltaLShow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDeltaLShow.Size = New System.Drawing.Size(70, 14)
        Me.LabelDeltaLShow.TabIndex = 133
        Me.LabelDeltaLShow.Text = "L = 888.8888"
        Me.LabelDeltaLShow.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(25, -20)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(270, 231)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 125
        Me.PictureBox1.TabStop = False
        '
        'lbRawStockValue
        '
        Me.lbRawStockValue.AutoSize = True
        Me.lbRawStockValue.BackColor = System.Drawing.SystemColors.Control
        Me.lbRawStockValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbRawStockValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbRawStockValue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRawStockValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbRawStockValue.Location = New System.Drawing.Point(132, 204)
        Me.lbRawStockValue.Name = "lbRawStockValue"
        Me.lbRawStockValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbRawStockValue.Size = New System.Drawing.Size(166, 14)
        Me.lbRawStockValue.TabIndex = 127
        Me.lbRawStockValue.Text = "888.8888 x 888.8888 x 888.8888"
        '
        'lblRawStock
        '
        Me.lblRawStock.AutoSize = True
        Me.lblRawStock.BackColor = System.Drawing.SystemColors.Control
        Me.lblRawStock.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRawStock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRawStock.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRawStock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRawStock.Location = New System.Drawing.Point(10, 203)
        Me.lblRawStock.Margin = New System.Windows.Forms.Padding(0)
        Me.lblRawStock.Name = "lblRawStock"
        Me.lblRawStock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRawStock.Size = New System.Drawing.Size(124, 14)
        Me.lblRawStock.TabIndex = 126
        Me.lblRawStock.Text = "Raw Stock (L x W x H) :"
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.txtMAL)
        Me.Frame4.Controls.Add(Me.Label14)
        Me.Frame4.Controls.Add(Me.txtMAW)
        Me.Frame4.Controls.Add(Me.Label15)
        Me.Frame4.Controls.Add(Me.txtMAH)
        Me.Frame4.Controls.Add(Me.Label16)
        Me.Frame4.Controls.Add(Me.CommandApply)
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(5, 222)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(368, 54)
        Me.Frame4.TabIndex = 5
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Machining Allowance "
        '
        'txtMAL
        '
        Me.txtMAL.AcceptsReturn = True
        Me.txtMAL.BackColor = System.Drawing.SystemColors.Window
        Me.txtMAL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMAL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMAL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMAL.Location = New System.Drawing.Point(50, 21)
        Me.txtMAL.MaxLength = 7
        Me.txtMAL.Name = "txtMAL"
        Me.txtMAL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMAL.Size = New System.Drawing.Size(50, 20)
        Me.txtMAL.TabIndex = 136
        Me.txtMAL.Text = "0"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(10, 24)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(40, 14)
        Me.Label14.TabIndex = 137
        Me.Label14.Text = "Length"
        '
        'txtMAW
        '
        Me.txtMAW.AcceptsReturn = True
        Me.txtMAW.BackColor = System.Drawing.SystemColors.Window
        Me.txtMAW.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMAW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMAW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMAW.Location = New System.Drawing.Point(147, 21)
        Me.txtMAW.MaxLength = 7
        Me.txtMAW.Name = "txtMAW"
        Me.txtMAW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMAW.Size = New System.Drawing.Size(50, 20)
        Me.txtMAW.TabIndex = 134
        Me.txtMAW.Text = "0"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(113, 24)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(34, 14)
        Me.Label15.TabIndex = 135
        Me.Label15.Text = "Width"
        '
        'txtMAH
        '
        Me.txtMAH.AcceptsReturn = True
        Me.txtMAH.BackColor = System.Drawing.SystemColors.Window
        Me.txtMAH.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMAH.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMAH.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMAH.Location = New System.Drawing.Point(250, 21)
        Me.txtMAH.MaxLength = 7
        Me.txtMAH.Name = "txtMAH"
        Me.txtMAH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMAH.Size = New System.Drawing.Size(50, 20)
        Me.txtMAH.TabIndex = 132
        Me.txtMAH.Text = "0"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(213, 24)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(37, 14)
        Me.Label16.TabIndex = 133
        Me.Label16.Text = "Height"
        '
        'CommandApply
        '
        Me.CommandApply.BackColor = System.Drawing.SystemColors.Control
        Me.CommandApply.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CommandApply.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommandApply.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandApply.Location = New System.Drawing.Point(311, 19)
        Me.CommandApply.Name = "CommandApply"
        Me.CommandApply.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandApply.Size = New System.Drawing.Size(50, 25)
        Me.CommandApply.TabIndex = 131
        Me.CommandApply.Text = "Apply"
        Me.CommandApply.UseVisualStyleBackColor = True
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.FindXSectionNewBlock)
        Me.Frame5.Controls.Add(Me.ComboMaterialName)
        Me.Frame5.Controls.Add(Me.Label19)
        Me.Frame5.Controls.Add(Me.ComboMaterialSize)
        Me.Frame5.Controls.Add(Me.Label17)
        Me.Frame5.Controls.Add(Me.ComboDimension)
        Me.Frame5.Controls.Add(Me.Label18)
        Me.Frame5.Controls.Add(Me.CmdUpdateDimensions)
        Me.Frame5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(5, 279)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(368, 110)
        Me.Frame5.TabIndex = 6
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Material && Size"
        '
        'FindXSectionNewBlock
        '
        Me.FindXSectionNewBlock.BackColor = System.Drawing.SystemColors.Control
        Me.FindXSectionNewBlock.Cursor = System.Windows.Forms.Cursors.Default
        Me.FindXSectionNewBlock.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FindXSectionNewBlock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FindXSectionNewBlock.Location = New System.Drawing.Point(245, 18)
        Me.FindXSectionNewBlock.Name = "FindXSectionNewBlock"
        Me.FindXSectionNewBlock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FindXSectionNewBlock.Size = New System.Drawing.Size(117, 37)
        Me.FindXSectionNewBlock.TabIndex = 3
        Me.FindXSectionNewBlock.Text = "Find X-Section"
        Me.FindXSectionNewBlock.UseVisualStyleBackColor = True
        '
        'ComboMaterialName
        '
        Me.ComboMaterialName.BackColor = System.Drawing.SystemColors.Window
        Me.ComboMaterialName.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboMaterialName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboMaterialName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboMaterialName.Location = New System.Drawing.Point(122, 19)
        Me.ComboMaterialName.Name = "ComboMaterialName"
        Me.ComboMaterialName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboMaterialName.Size = New System.Drawing.Size(116, 22)
        Me.ComboMaterialName.TabIndex = 138
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(82, 23)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(34, 14)
        Me.Label19.TabIndex = 139
        Me.Label19.Text = "Name"
        '
        'ComboMaterialSize
        '
        Me.ComboMaterialSize.BackColor = System.Drawing.SystemColors.Window
        Me.ComboMaterialSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboMaterialSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboMaterialSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboMaterialSize.Location = New System.Drawing.Point(122, 47)
        Me.ComboMaterialSize.Name = "ComboMaterialSize"
        Me.ComboMaterialSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboMaterialSize.Size = New System.Drawing.Size(116, 22)
        Me.ComboMaterialSize.TabIndex = 136
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(15, 51)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(80, 14)
        Me.Label17.TabIndex = 137
        Me.Label17.Text = "Raw X-Section"
        '
        'ComboDimension
        '
        Me.ComboDimension.BackColor = System.Drawing.SystemColors.Window
        Me.ComboDimension.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboDimension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDimension.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboDimension.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboDimension.Location = New System.Drawing.Point(122, 75)
        Me.ComboDimension.Name = "ComboDimension"
        Me.ComboDimension.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboDimension.Size = New System.Drawing.Size(116, 22)
        Me.ComboDimension.TabIndex = 134
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(4, 79)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(91, 14)
        Me.Label18.TabIndex = 135
        Me.Label18.Text = "Use X-Section as"
        '
        'CmdUpdateDimensions
        '
        Me.CmdUpdateDimensions.BackColor = System.Drawing.SystemColors.Control
        Me.CmdUpdateDimensions.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdUpdateDimensions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdUpdateDimensions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdUpdateDimensions.Location = New System.Drawing.Point(245, 61)
        Me.CmdUpdateDimensions.Name = "CmdUpdateDimensions"
        Me.CmdUpdateDimensions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdUpdateDimensions.Size = New System.Drawing.Size(117, 37)
        Me.CmdUpdateDimensions.TabIndex = 132
        Me.CmdUpdateDimensions.Text = "Update Block"
        Me.CmdUpdateDimensions.UseVisualStyleBackColor = True
        '
        'CmdAddMaterialSize
        '
        Me.CmdAddMaterialSize.BackColor = System.Drawing.SystemColors.Control
        Me.CmdAddMaterialSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdAddMaterialSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAddMaterialSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdAddMaterialSize.Location = New System.Drawing.Point(7, 3)
        Me.CmdAddMaterialSize.Name = "CmdAddMaterialSize"
        Me.CmdAddMaterialSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdAddMaterialSize.Size = New System.Drawing.Size(126, 25)
        Me.CmdAddMaterialSize.TabIndex = 133
        Me.CmdAddMaterialSize.Text = "Edit Material Library"
        Me.CmdAddMaterialSize.UseVisualStyleBackColor = True
        '
        'txtH
        '
        Me.txtH.AcceptsReturn = True
        Me.txtH.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtH.BackColor = System.Drawing.SystemColors.Window
        Me.txtH.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtH.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtH.Location = New System.Drawing.Point(296, 56)
        Me.txtH.MaxLength = 0
        Me.txtH.Name = "txtH"
        Me.txtH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtH.Size = New System.Drawing.Size(48, 20)
        Me.txtH.TabIndex = 0
        Me.txtH.Visible = False
        '
        'txtW
        '
        Me.txtW.AcceptsReturn = True
        Me.txtW.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.txtW.BackColor = System.Drawing.SystemColors.Window
        Me.txtW.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtW.Location = New System.Drawing.Point(530, 172)
        Me.txtW.MaxLength = 0
        Me.txtW.Name = "txtW"
        Me.txtW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtW.Size = New System.Drawing.Size(48, 20)
        Me.txtW.TabIndex = 2
        Me.txtW.Visible = False
        '
        'txtL
        '
        Me.txtL.AcceptsReturn = True
        Me.txtL.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtL.BackColor = System.Drawing.SystemColors.Window
        Me.txtL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtL.Location = New System.Drawing.Point(350, 156)
        Me.txtL.MaxLength = 0
        Me.txtL.Name = "txtL"
        Me.txtL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtL.Size = New System.Drawing.Size(48, 20)
        Me.txtL.TabIndex = 1
        Me.txtL.Visible = False
        '
        'RadioButton9
        '
        Me.RadioButton9.AutoSize = True
        Me.RadioButton9.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton9.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton9.Location = New System.Drawing.Point(333, 13)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton9.Size = New System.Drawing.Size(64, 18)
        Me.RadioButton9.TabIndex = 26
        Me.RadioButton9.Text = "Remove"
        Me.RadioButton9.UseVisualStyleBackColor = False
        '
        'optEnd
        '
        Me.optEnd.AutoSize = True
        Me.optEnd.BackColor = System.Drawing.SystemColors.Control
        Me.optEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.optEnd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optEnd.Location = New System.Drawing.Point(209, 45)
        Me.optEnd.Name = "optEnd"
        Me.optEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optEnd.Size = New System.Drawing.Size(43, 18)
        Me.optEnd.TabIndex = 0
        Me.optEnd.Text = "End"
        Me.optEnd.UseVisualStyleBackColor = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnOK)
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnExpand)
        Me.Panel2.Controls.Add(Me.CmdAddMaterialSize)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(269, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(380, 36)
        Me.Panel2.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOK.Location = New System.Drawing.Point(219, 4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOK.Size = New System.Drawing.Size(60, 25)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(284, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCancel.Size = New System.Drawing.Size(60, 25)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnExpand
        '
        Me.btnExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExpand.BackColor = System.Drawing.SystemColors.Control
        Me.btnExpand.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnExpand.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnExpand.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExpand.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnExpand.Location = New System.Drawing.Point(349, 4)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnExpand.Size = New System.Drawing.Size(23, 25)
        Me.btnExpand.TabIndex = 2
        Me.btnExpand.Text = "<<"
        Me.btnExpand.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 396)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(649, 36)
        Me.Panel1.TabIndex = 3
        '
        'ModifyBlock
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(649, 432)
        Me.Controls.Add(Me.txtW)
        Me.Controls.Add(Me.txtL)
        Me.Controls.Add(Me.txtH)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.optEnd)
        Me.Controls.Add(Me.RadioButton9)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ModifyBlock"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Modify Block"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.NumericUpDownH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.NumericUpDownL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.NumericUpDownW, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        Me.Frame5.ResumeLayout(False)
        Me.Frame5.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
