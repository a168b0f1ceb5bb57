Partial Class ModifyBlockNew
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.FindXSectionNewBlock = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CmdAppIncement = New System.Windows.Forms.Button()
        Me.TextIncreamentValue = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtPosH = New System.Windows.Forms.TextBox()
        Me.NumericUpDownH = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.optAddH = New System.Windows.Forms.RadioButton()
        Me.optRemoveH = New System.Windows.Forms.RadioButton()
        Me.ScrollBarH = New System.Windows.Forms.HScrollBar()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.NumericUpDownL = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.optAddL = New System.Windows.Forms.RadioButton()
        Me.optRemoveL = New System.Windows.Forms.RadioButton()
        Me.ScrollBarL = New System.Windows.Forms.HScrollBar()
        Me.txtPosL = New System.Windows.Forms.TextBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.NumericUpDownW = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.optAddW = New System.Windows.Forms.RadioButton()
        Me.optRemoveW = New System.Windows.Forms.RadioButton()
        Me.ScrollBarW = New System.Windows.Forms.HScrollBar()
        Me.txtPosW = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkDepth = New System.Windows.Forms.CheckBox()
        Me.lblRawStock = New System.Windows.Forms.Label()
        Me.lblCrossSection = New System.Windows.Forms.Label()
        Me.lblThicness = New System.Windows.Forms.Label()
        Me.PnlPicture = New System.Windows.Forms.Panel()
        Me.txtL = New System.Windows.Forms.TextBox()
        Me.PctBoxBlock = New System.Windows.Forms.PictureBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ComboMountingFace = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ComboMaterialName = New System.Windows.Forms.ComboBox()
        Me.ComboMaterialSize = New System.Windows.Forms.ComboBox()
        Me.ComboDimension = New System.Windows.Forms.ComboBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LabelUnitName = New System.Windows.Forms.Label()
        Me.lbRawStockValue = New System.Windows.Forms.Label()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.txtW = New System.Windows.Forms.TextBox()
        Me.txtH = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnMachinngAllowance = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TextIncreamentValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.NumericUpDownH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        CType(Me.NumericUpDownL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericUpDownW, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlPicture.SuspendLayout()
        CType(Me.PctBoxBlock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.FindXSectionNewBlock)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox7)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.chkDepth)
        Me.SplitContainer1.Panel1MinSize = 0
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblRawStock)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblCrossSection)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblThicness)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PnlPicture)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label9)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ComboMountingFace)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label18)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label19)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ComboMaterialName)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ComboMaterialSize)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ComboDimension)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Frame1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lbRawStockValue)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Frame5)
        Me.SplitContainer1.Panel2MinSize = 392
        Me.SplitContainer1.Size = New System.Drawing.Size(629, 420)
        Me.SplitContainer1.SplitterDistance = 236
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 0
        Me.SplitContainer1.TabStop = False
        '
        'FindXSectionNewBlock
        '
        Me.FindXSectionNewBlock.BackColor = System.Drawing.SystemColors.Control
        Me.FindXSectionNewBlock.Cursor = System.Windows.Forms.Cursors.Default
        Me.FindXSectionNewBlock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FindXSectionNewBlock.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FindXSectionNewBlock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FindXSectionNewBlock.Location = New System.Drawing.Point(159, 332)
        Me.FindXSectionNewBlock.Name = "FindXSectionNewBlock"
        Me.FindXSectionNewBlock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FindXSectionNewBlock.Size = New System.Drawing.Size(75, 25)
        Me.FindXSectionNewBlock.TabIndex = 5
        Me.FindXSectionNewBlock.Text = "Find Bar"
        Me.FindXSectionNewBlock.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CmdAppIncement)
        Me.GroupBox1.Controls.Add(Me.TextIncreamentValue)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 364)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(223, 54)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dimension Increment"
        '
        'CmdAppIncement
        '
        Me.CmdAppIncement.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdAppIncement.Location = New System.Drawing.Point(138, 18)
        Me.CmdAppIncement.Name = "CmdAppIncement"
        Me.CmdAppIncement.Size = New System.Drawing.Size(75, 25)
        Me.CmdAppIncement.TabIndex = 1
        Me.CmdAppIncement.Text = "Apply"
        Me.CmdAppIncement.UseVisualStyleBackColor = True
        '
        'TextIncreamentValue
        '
        Me.TextIncreamentValue.DecimalPlaces = 3
        Me.TextIncreamentValue.Location = New System.Drawing.Point(10, 21)
        Me.TextIncreamentValue.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.TextIncreamentValue.Name = "TextIncreamentValue"
        Me.TextIncreamentValue.Size = New System.Drawing.Size(122, 20)
        Me.TextIncreamentValue.TabIndex = 0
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
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox5.Location = New System.Drawing.Point(10, 224)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(223, 101)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Height"
        '
        'txtPosH
        '
        Me.txtPosH.BackColor = System.Drawing.SystemColors.Window
        Me.txtPosH.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPosH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPosH.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPosH.Location = New System.Drawing.Point(125, 46)
        Me.txtPosH.MaxLength = 0
        Me.txtPosH.Name = "txtPosH"
        Me.txtPosH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPosH.Size = New System.Drawing.Size(87, 20)
        Me.txtPosH.TabIndex = 5
        Me.txtPosH.Text = "0"
        '
        'NumericUpDownH
        '
        Me.NumericUpDownH.DecimalPlaces = 3
        Me.NumericUpDownH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDownH.Location = New System.Drawing.Point(36, 19)
        Me.NumericUpDownH.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownH.Name = "NumericUpDownH"
        Me.NumericUpDownH.Size = New System.Drawing.Size(59, 20)
        Me.NumericUpDownH.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label5.Location = New System.Drawing.Point(8, 23)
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
        Me.optAddH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAddH.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAddH.Location = New System.Drawing.Point(108, 19)
        Me.optAddH.Name = "optAddH"
        Me.optAddH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAddH.Size = New System.Drawing.Size(50, 18)
        Me.optAddH.TabIndex = 3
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
        Me.optRemoveH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRemoveH.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRemoveH.Location = New System.Drawing.Point(161, 19)
        Me.optRemoveH.Name = "optRemoveH"
        Me.optRemoveH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optRemoveH.Size = New System.Drawing.Size(71, 18)
        Me.optRemoveH.TabIndex = 2
        Me.optRemoveH.Text = "Remove"
        Me.optRemoveH.UseVisualStyleBackColor = False
        '
        'ScrollBarH
        '
        Me.ScrollBarH.LargeChange = 1
        Me.ScrollBarH.Location = New System.Drawing.Point(11, 73)
        Me.ScrollBarH.Name = "ScrollBarH"
        Me.ScrollBarH.Size = New System.Drawing.Size(202, 17)
        Me.ScrollBarH.TabIndex = 6
        '
        'GroupBox6
        '
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(5, 130)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(240, 19)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Specify Position"
        Me.GroupBox6.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(114, 13)
        Me.Label4.TabIndex = 4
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
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox7.Location = New System.Drawing.Point(10, 8)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(223, 101)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Length"
        '
        'NumericUpDownL
        '
        Me.NumericUpDownL.DecimalPlaces = 3
        Me.NumericUpDownL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDownL.Location = New System.Drawing.Point(36, 19)
        Me.NumericUpDownL.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownL.Name = "NumericUpDownL"
        Me.NumericUpDownL.Size = New System.Drawing.Size(59, 20)
        Me.NumericUpDownL.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label8.Location = New System.Drawing.Point(8, 23)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(20, 13)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "ΔL"
        '
        'optAddL
        '
        Me.optAddL.AutoSize = True
        Me.optAddL.BackColor = System.Drawing.SystemColors.Control
        Me.optAddL.Checked = True
        Me.optAddL.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAddL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAddL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAddL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAddL.Location = New System.Drawing.Point(105, 20)
        Me.optAddL.Name = "optAddL"
        Me.optAddL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAddL.Size = New System.Drawing.Size(50, 18)
        Me.optAddL.TabIndex = 2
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
        Me.optRemoveL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRemoveL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRemoveL.Location = New System.Drawing.Point(161, 19)
        Me.optRemoveL.Name = "optRemoveL"
        Me.optRemoveL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optRemoveL.Size = New System.Drawing.Size(71, 18)
        Me.optRemoveL.TabIndex = 3
        Me.optRemoveL.Text = "Remove"
        Me.optRemoveL.UseVisualStyleBackColor = False
        '
        'ScrollBarL
        '
        Me.ScrollBarL.LargeChange = 1
        Me.ScrollBarL.Location = New System.Drawing.Point(11, 73)
        Me.ScrollBarL.Name = "ScrollBarL"
        Me.ScrollBarL.Size = New System.Drawing.Size(201, 17)
        Me.ScrollBarL.TabIndex = 6
        '
        'txtPosL
        '
        Me.txtPosL.BackColor = System.Drawing.SystemColors.Window
        Me.txtPosL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPosL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPosL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPosL.Location = New System.Drawing.Point(125, 46)
        Me.txtPosL.Name = "txtPosL"
        Me.txtPosL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPosL.Size = New System.Drawing.Size(87, 20)
        Me.txtPosL.TabIndex = 5
        Me.txtPosL.Text = "0"
        '
        'GroupBox8
        '
        Me.GroupBox8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox8.Location = New System.Drawing.Point(5, 130)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(240, 19)
        Me.GroupBox8.TabIndex = 0
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Specify Position"
        Me.GroupBox8.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(8, 49)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(114, 13)
        Me.Label7.TabIndex = 4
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
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(10, 116)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(223, 101)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Width"
        '
        'NumericUpDownW
        '
        Me.NumericUpDownW.DecimalPlaces = 3
        Me.NumericUpDownW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDownW.Location = New System.Drawing.Point(36, 19)
        Me.NumericUpDownW.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownW.Name = "NumericUpDownW"
        Me.NumericUpDownW.Size = New System.Drawing.Size(59, 20)
        Me.NumericUpDownW.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label3.Location = New System.Drawing.Point(8, 22)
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
        Me.optAddW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAddW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAddW.Location = New System.Drawing.Point(105, 20)
        Me.optAddW.Name = "optAddW"
        Me.optAddW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAddW.Size = New System.Drawing.Size(50, 18)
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
        Me.optRemoveW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRemoveW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRemoveW.Location = New System.Drawing.Point(161, 19)
        Me.optRemoveW.Name = "optRemoveW"
        Me.optRemoveW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optRemoveW.Size = New System.Drawing.Size(71, 18)
        Me.optRemoveW.TabIndex = 118
        Me.optRemoveW.Text = "Remove"
        Me.optRemoveW.UseVisualStyleBackColor = False
        '
        'ScrollBarW
        '
        Me.ScrollBarW.LargeChange = 1
        Me.ScrollBarW.Location = New System.Drawing.Point(11, 73)
        Me.ScrollBarW.Maximum = 109
        Me.ScrollBarW.Name = "ScrollBarW"
        Me.ScrollBarW.Size = New System.Drawing.Size(201, 17)
        Me.ScrollBarW.TabIndex = 6
        '
        'txtPosW
        '
        Me.txtPosW.BackColor = System.Drawing.SystemColors.Window
        Me.txtPosW.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPosW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPosW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPosW.Location = New System.Drawing.Point(125, 46)
        Me.txtPosW.Name = "txtPosW"
        Me.txtPosW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPosW.Size = New System.Drawing.Size(87, 20)
        Me.txtPosW.TabIndex = 5
        Me.txtPosW.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 49)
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
        Me.chkDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDepth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDepth.Location = New System.Drawing.Point(10, 337)
        Me.chkDepth.Name = "chkDepth"
        Me.chkDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDepth.Size = New System.Drawing.Size(119, 18)
        Me.chkDepth.TabIndex = 2
        Me.chkDepth.Text = "Update Drill Depth"
        Me.chkDepth.UseVisualStyleBackColor = False
        '
        'lblRawStock
        '
        Me.lblRawStock.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRawStock.AutoSize = True
        Me.lblRawStock.BackColor = System.Drawing.SystemColors.Control
        Me.lblRawStock.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRawStock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRawStock.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRawStock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRawStock.Location = New System.Drawing.Point(6, 389)
        Me.lblRawStock.Margin = New System.Windows.Forms.Padding(0)
        Me.lblRawStock.Name = "lblRawStock"
        Me.lblRawStock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRawStock.Size = New System.Drawing.Size(122, 13)
        Me.lblRawStock.TabIndex = 8
        Me.lblRawStock.Text = "Raw Stock (L x W x H) :"
        Me.lblRawStock.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCrossSection
        '
        Me.lblCrossSection.AutoSize = True
        Me.lblCrossSection.BackColor = System.Drawing.SystemColors.Control
        Me.lblCrossSection.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrossSection.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCrossSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCrossSection.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCrossSection.Location = New System.Drawing.Point(6, 43)
        Me.lblCrossSection.Name = "lblCrossSection"
        Me.lblCrossSection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCrossSection.Size = New System.Drawing.Size(72, 13)
        Me.lblCrossSection.TabIndex = 2
        Me.lblCrossSection.Text = "Cross Section"
        '
        'lblThicness
        '
        Me.lblThicness.AutoSize = True
        Me.lblThicness.Location = New System.Drawing.Point(31, 42)
        Me.lblThicness.Name = "lblThicness"
        Me.lblThicness.Size = New System.Drawing.Size(56, 13)
        Me.lblThicness.TabIndex = 18
        Me.lblThicness.Text = "Thickness"
        '
        'PnlPicture
        '
        Me.PnlPicture.Controls.Add(Me.txtL)
        Me.PnlPicture.Controls.Add(Me.PctBoxBlock)
        Me.PnlPicture.Location = New System.Drawing.Point(11, 97)
        Me.PnlPicture.Name = "PnlPicture"
        Me.PnlPicture.Size = New System.Drawing.Size(374, 286)
        Me.PnlPicture.TabIndex = 0
        '
        'txtL
        '
        Me.txtL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtL.Location = New System.Drawing.Point(69, 208)
        Me.txtL.Name = "txtL"
        Me.txtL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtL.Size = New System.Drawing.Size(59, 20)
        Me.txtL.TabIndex = 0
        Me.txtL.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PctBoxBlock
        '
        Me.PctBoxBlock.BackgroundImage = My.Resources.Resources.ManifoldImage1
        Me.PctBoxBlock.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PctBoxBlock.Location = New System.Drawing.Point(0, 2)
        Me.PctBoxBlock.Name = "PctBoxBlock"
        Me.PctBoxBlock.Size = New System.Drawing.Size(374, 282)
        Me.PctBoxBlock.TabIndex = 0
        Me.PctBoxBlock.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.Location = New System.Drawing.Point(286, 47)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 13)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Mounting Face"
        '
        'ComboMountingFace
        '
        Me.ComboMountingFace.BackColor = System.Drawing.SystemColors.Window
        Me.ComboMountingFace.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboMountingFace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMountingFace.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboMountingFace.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboMountingFace.Location = New System.Drawing.Point(286, 65)
        Me.ComboMountingFace.Name = "ComboMountingFace"
        Me.ComboMountingFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboMountingFace.Size = New System.Drawing.Size(97, 21)
        Me.ComboMountingFace.TabIndex = 7
        Me.ComboMountingFace.TabStop = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(39, 68)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(40, 13)
        Me.Label18.TabIndex = 3
        Me.Label18.Text = "Use as"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(35, 14)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(44, 13)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Material"
        '
        'ComboMaterialName
        '
        Me.ComboMaterialName.BackColor = System.Drawing.SystemColors.Window
        Me.ComboMaterialName.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboMaterialName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialName.DropDownWidth = 151
        Me.ComboMaterialName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboMaterialName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboMaterialName.Location = New System.Drawing.Point(89, 10)
        Me.ComboMaterialName.Name = "ComboMaterialName"
        Me.ComboMaterialName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboMaterialName.Size = New System.Drawing.Size(151, 21)
        Me.ComboMaterialName.TabIndex = 6
        '
        'ComboMaterialSize
        '
        Me.ComboMaterialSize.BackColor = System.Drawing.SystemColors.Window
        Me.ComboMaterialSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboMaterialSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialSize.DropDownWidth = 126
        Me.ComboMaterialSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboMaterialSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboMaterialSize.Location = New System.Drawing.Point(89, 38)
        Me.ComboMaterialSize.Name = "ComboMaterialSize"
        Me.ComboMaterialSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboMaterialSize.Size = New System.Drawing.Size(151, 21)
        Me.ComboMaterialSize.TabIndex = 5
        '
        'ComboDimension
        '
        Me.ComboDimension.BackColor = System.Drawing.SystemColors.Window
        Me.ComboDimension.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboDimension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDimension.Enabled = False
        Me.ComboDimension.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboDimension.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboDimension.Location = New System.Drawing.Point(89, 66)
        Me.ComboDimension.Name = "ComboDimension"
        Me.ComboDimension.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboDimension.Size = New System.Drawing.Size(151, 21)
        Me.ComboDimension.TabIndex = 4
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.LabelUnitName)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(286, 3)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(93, 37)
        Me.Frame1.TabIndex = 19
        Me.Frame1.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 14)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 14)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Unit:"
        '
        'LabelUnitName
        '
        Me.LabelUnitName.AutoSize = True
        Me.LabelUnitName.BackColor = System.Drawing.SystemColors.Control
        Me.LabelUnitName.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelUnitName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LabelUnitName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUnitName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelUnitName.Location = New System.Drawing.Point(45, 14)
        Me.LabelUnitName.Name = "LabelUnitName"
        Me.LabelUnitName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelUnitName.Size = New System.Drawing.Size(46, 13)
        Me.LabelUnitName.TabIndex = 0
        Me.LabelUnitName.Text = "Unitnam"
        '
        'lbRawStockValue
        '
        Me.lbRawStockValue.AutoSize = True
        Me.lbRawStockValue.BackColor = System.Drawing.SystemColors.Control
        Me.lbRawStockValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbRawStockValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbRawStockValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRawStockValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbRawStockValue.Location = New System.Drawing.Point(137, 389)
        Me.lbRawStockValue.MinimumSize = New System.Drawing.Size(50, 0)
        Me.lbRawStockValue.Name = "lbRawStockValue"
        Me.lbRawStockValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbRawStockValue.Size = New System.Drawing.Size(50, 13)
        Me.lbRawStockValue.TabIndex = 7
        Me.lbRawStockValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.Frame2)
        Me.Frame5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(13, 509)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(368, 110)
        Me.Frame5.TabIndex = 2587
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Material && Size"
        Me.Frame5.Visible = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(136, 190)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(93, 48)
        Me.Frame2.TabIndex = 2365
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Mounting Face"
        Me.Frame2.Visible = False
        '
        'txtW
        '
        Me.txtW.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtW.Location = New System.Drawing.Point(512, 328)
        Me.txtW.Name = "txtW"
        Me.txtW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtW.Size = New System.Drawing.Size(55, 20)
        Me.txtW.TabIndex = 1
        Me.txtW.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtH
        '
        Me.txtH.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtH.Location = New System.Drawing.Point(564, 213)
        Me.txtH.Name = "txtH"
        Me.txtH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtH.Size = New System.Drawing.Size(55, 20)
        Me.txtH.TabIndex = 2
        Me.txtH.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.btnMachinngAllowance)
        Me.Panel2.Controls.Add(Me.btnOK)
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnExpand)
        Me.Panel2.Location = New System.Drawing.Point(233, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(398, 36)
        Me.Panel2.TabIndex = 0
        '
        'btnMachinngAllowance
        '
        Me.btnMachinngAllowance.AutoSize = True
        Me.btnMachinngAllowance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMachinngAllowance.Location = New System.Drawing.Point(12, 2)
        Me.btnMachinngAllowance.Name = "btnMachinngAllowance"
        Me.btnMachinngAllowance.Size = New System.Drawing.Size(131, 25)
        Me.btnMachinngAllowance.TabIndex = 0
        Me.btnMachinngAllowance.Text = "Machining Allowance..."
        Me.btnMachinngAllowance.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOK.Location = New System.Drawing.Point(199, 2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(279, 2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnExpand
        '
        Me.btnExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExpand.BackColor = System.Drawing.SystemColors.Control
        Me.btnExpand.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnExpand.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnExpand.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExpand.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnExpand.Location = New System.Drawing.Point(359, 2)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnExpand.Size = New System.Drawing.Size(30, 25)
        Me.btnExpand.TabIndex = 5
        Me.btnExpand.Text = "<<"
        Me.btnExpand.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 425)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(631, 36)
        Me.Panel1.TabIndex = 56
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(5, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 95
        Me.Label2.Text = "Status:"
        Me.Label2.Visible = False
        '
        'ModifyBlockNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(631, 461)
        Me.Controls.Add(Me.txtW)
        Me.Controls.Add(Me.txtH)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ModifyBlockNew"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Modify Block"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.TextIncreamentValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.NumericUpDownH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.NumericUpDownL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.NumericUpDownW, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlPicture.ResumeLayout(False)
        Me.PnlPicture.PerformLayout()
        CType(Me.PctBoxBlock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame5.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
