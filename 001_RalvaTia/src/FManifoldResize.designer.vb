Partial Class FManifoldResize
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.CommandWPlus = New System.Windows.Forms.Button()
        Me.CommandWMinus = New System.Windows.Forms.Button()
        Me.CommandLPlus = New System.Windows.Forms.Button()
        Me.CommandLMinus = New System.Windows.Forms.Button()
        Me.CommandHPlus = New System.Windows.Forms.Button()
        Me.CommandHMinus = New System.Windows.Forms.Button()
        Me.CmdShowNearestXSection = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.txtDeltaW = New System.Windows.Forms.TextBox()
        Me.txtDeltaH = New System.Windows.Forms.TextBox()
        Me.txtDeltaL = New System.Windows.Forms.TextBox()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CommandApply = New System.Windows.Forms.Button()
        Me.txtMAH = New System.Windows.Forms.TextBox()
        Me.txtMAW = New System.Windows.Forms.TextBox()
        Me.txtMAL = New System.Windows.Forms.TextBox()
        Me.CmdUpdateDimensions = New System.Windows.Forms.Button()
        Me.CmdAddMaterialSize = New System.Windows.Forms.Button()
        Me.ImgBlock = New System.Windows.Forms.PictureBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.ComboMountingFace = New System.Windows.Forms.ComboBox()
        Me.CheckCavityLocation = New System.Windows.Forms.CheckBox()
        Me.HScrollW = New System.Windows.Forms.HScrollBar()
        Me.HScrollL = New System.Windows.Forms.HScrollBar()
        Me.HScrollH = New System.Windows.Forms.HScrollBar()
        Me.CheckWLeft = New System.Windows.Forms.CheckBox()
        Me.CheckWRight = New System.Windows.Forms.CheckBox()
        Me.CheckLRight = New System.Windows.Forms.CheckBox()
        Me.CheckLLeft = New System.Windows.Forms.CheckBox()
        Me.CheckHRight = New System.Windows.Forms.CheckBox()
        Me.CheckHLeft = New System.Windows.Forms.CheckBox()
        Me.txtRStockW = New System.Windows.Forms.TextBox()
        Me.txtRStockL = New System.Windows.Forms.TextBox()
        Me.txtRStockH = New System.Windows.Forms.TextBox()
        Me.FrameUpdateCavity = New System.Windows.Forms.GroupBox()
        Me.CheckCavityDepth = New System.Windows.Forms.CheckBox()
        Me.FrameIncrement = New System.Windows.Forms.GroupBox()
        Me.TextIncreamentValue = New System.Windows.Forms.TextBox()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.LabelUnitName = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.ComboMaterialName = New System.Windows.Forms.ComboBox()
        Me.ComboDimension = New System.Windows.Forms.ComboBox()
        Me.ComboMaterialSize = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.LabelStatus1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelDeltaWShow = New System.Windows.Forms.Label()
        Me.LabelDeltaLShow = New System.Windows.Forms.Label()
        Me.LabelDeltaHShow = New System.Windows.Forms.Label()
        Me.LabelRowStock = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LabelDeltaH = New System.Windows.Forms.Label()
        Me.LabelDeltaW = New System.Windows.Forms.Label()
        Me.LabelDeltaL = New System.Windows.Forms.Label()
        Me.lblHeight = New System.Windows.Forms.Label()
        Me.lblLength = New System.Windows.Forms.Label()
        Me.lblWidth = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.ImgBlock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame2.SuspendLayout()
        Me.FrameUpdateCavity.SuspendLayout()
        Me.FrameIncrement.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(270, 454)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(57, 25)
        Me.cmdHelp.TabIndex = 36
        Me.cmdHelp.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmdHelp, "Help")
        Me.cmdHelp.UseVisualStyleBackColor = True
        Me.cmdHelp.Visible = False
        '
        'CommandWPlus
        '
        Me.CommandWPlus.BackColor = System.Drawing.SystemColors.Control
        Me.CommandWPlus.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandWPlus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommandWPlus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandWPlus.Location = New System.Drawing.Point(536, 218)
        Me.CommandWPlus.Name = "CommandWPlus"
        Me.CommandWPlus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandWPlus.Size = New System.Drawing.Size(17, 21)
        Me.CommandWPlus.TabIndex = 27
        Me.CommandWPlus.TabStop = False
        Me.CommandWPlus.Text = "+"
        Me.ToolTip1.SetToolTip(Me.CommandWPlus, "Increase Width")
        Me.CommandWPlus.UseVisualStyleBackColor = True
        '
        'CommandWMinus
        '
        Me.CommandWMinus.BackColor = System.Drawing.SystemColors.Control
        Me.CommandWMinus.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandWMinus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommandWMinus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandWMinus.Location = New System.Drawing.Point(464, 218)
        Me.CommandWMinus.Name = "CommandWMinus"
        Me.CommandWMinus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandWMinus.Size = New System.Drawing.Size(17, 21)
        Me.CommandWMinus.TabIndex = 26
        Me.CommandWMinus.TabStop = False
        Me.CommandWMinus.Text = "--"
        Me.ToolTip1.SetToolTip(Me.CommandWMinus, "Decrease Width")
        Me.CommandWMinus.UseVisualStyleBackColor = True
        '
        'CommandLPlus
        '
        Me.CommandLPlus.BackColor = System.Drawing.SystemColors.Control
        Me.CommandLPlus.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandLPlus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommandLPlus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandLPlus.Location = New System.Drawing.Point(99, 202)
        Me.CommandLPlus.Name = "CommandLPlus"
        Me.CommandLPlus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandLPlus.Size = New System.Drawing.Size(17, 21)
        Me.CommandLPlus.TabIndex = 24
        Me.CommandLPlus.TabStop = False
        Me.CommandLPlus.Text = "+"
        Me.ToolTip1.SetToolTip(Me.CommandLPlus, "Increase Length")
        Me.CommandLPlus.UseVisualStyleBackColor = True
        '
        'CommandLMinus
        '
        Me.CommandLMinus.BackColor = System.Drawing.SystemColors.Control
        Me.CommandLMinus.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandLMinus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommandLMinus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandLMinus.Location = New System.Drawing.Point(27, 202)
        Me.CommandLMinus.Name = "CommandLMinus"
        Me.CommandLMinus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandLMinus.Size = New System.Drawing.Size(17, 21)
        Me.CommandLMinus.TabIndex = 23
        Me.CommandLMinus.TabStop = False
        Me.CommandLMinus.Text = "--"
        Me.ToolTip1.SetToolTip(Me.CommandLMinus, "Decrease Length")
        Me.CommandLMinus.UseVisualStyleBackColor = True
        '
        'CommandHPlus
        '
        Me.CommandHPlus.BackColor = System.Drawing.SystemColors.Control
        Me.CommandHPlus.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandHPlus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommandHPlus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandHPlus.Location = New System.Drawing.Point(99, 74)
        Me.CommandHPlus.Name = "CommandHPlus"
        Me.CommandHPlus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandHPlus.Size = New System.Drawing.Size(17, 21)
        Me.CommandHPlus.TabIndex = 7
        Me.CommandHPlus.TabStop = False
        Me.CommandHPlus.Text = "+"
        Me.ToolTip1.SetToolTip(Me.CommandHPlus, "Increase Height")
        Me.CommandHPlus.UseVisualStyleBackColor = True
        '
        'CommandHMinus
        '
        Me.CommandHMinus.BackColor = System.Drawing.SystemColors.Control
        Me.CommandHMinus.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandHMinus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommandHMinus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandHMinus.Location = New System.Drawing.Point(27, 74)
        Me.CommandHMinus.Name = "CommandHMinus"
        Me.CommandHMinus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandHMinus.Size = New System.Drawing.Size(17, 21)
        Me.CommandHMinus.TabIndex = 6
        Me.CommandHMinus.TabStop = False
        Me.CommandHMinus.Text = "--"
        Me.ToolTip1.SetToolTip(Me.CommandHMinus, "Decrease Height")
        Me.CommandHMinus.UseVisualStyleBackColor = True
        '
        'CmdShowNearestXSection
        '
        Me.CmdShowNearestXSection.BackColor = System.Drawing.SystemColors.Control
        Me.CmdShowNearestXSection.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdShowNearestXSection.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdShowNearestXSection.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdShowNearestXSection.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdShowNearestXSection.Location = New System.Drawing.Point(334, 454)
        Me.CmdShowNearestXSection.Name = "CmdShowNearestXSection"
        Me.CmdShowNearestXSection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdShowNearestXSection.Size = New System.Drawing.Size(91, 25)
        Me.CmdShowNearestXSection.TabIndex = 37
        Me.CmdShowNearestXSection.TabStop = False
        Me.CmdShowNearestXSection.Text = "Find X-Section"
        Me.ToolTip1.SetToolTip(Me.CmdShowNearestXSection, "Find X-Section")
        Me.CmdShowNearestXSection.UseVisualStyleBackColor = True
        '
        'CmdCancel
        '
        Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCancel.CausesValidation = False
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCancel.Location = New System.Drawing.Point(496, 454)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCancel.Size = New System.Drawing.Size(57, 25)
        Me.CmdCancel.TabIndex = 4
        Me.CmdCancel.TabStop = False
        Me.CmdCancel.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.CmdCancel, "Cancel")
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'txtDeltaW
        '
        Me.txtDeltaW.AcceptsReturn = True
        Me.txtDeltaW.BackColor = System.Drawing.SystemColors.Window
        Me.txtDeltaW.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDeltaW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDeltaW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDeltaW.Location = New System.Drawing.Point(480, 218)
        Me.txtDeltaW.MaxLength = 7
        Me.txtDeltaW.Name = "txtDeltaW"
        Me.txtDeltaW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDeltaW.Size = New System.Drawing.Size(57, 20)
        Me.txtDeltaW.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtDeltaW, "Enter change in length")
        '
        'txtDeltaH
        '
        Me.txtDeltaH.AcceptsReturn = True
        Me.txtDeltaH.BackColor = System.Drawing.SystemColors.Window
        Me.txtDeltaH.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDeltaH.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDeltaH.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDeltaH.Location = New System.Drawing.Point(43, 74)
        Me.txtDeltaH.MaxLength = 7
        Me.txtDeltaH.Name = "txtDeltaH"
        Me.txtDeltaH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDeltaH.Size = New System.Drawing.Size(57, 20)
        Me.txtDeltaH.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtDeltaH, "Enter change in height")
        '
        'txtDeltaL
        '
        Me.txtDeltaL.AcceptsReturn = True
        Me.txtDeltaL.BackColor = System.Drawing.SystemColors.Window
        Me.txtDeltaL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDeltaL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDeltaL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDeltaL.Location = New System.Drawing.Point(43, 202)
        Me.txtDeltaL.MaxLength = 7
        Me.txtDeltaL.Name = "txtDeltaL"
        Me.txtDeltaL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDeltaL.Size = New System.Drawing.Size(57, 20)
        Me.txtDeltaL.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.txtDeltaL, "Enter change in width")
        '
        'CmdOk
        '
        Me.CmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.CmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdOk.Location = New System.Drawing.Point(432, 454)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdOk.Size = New System.Drawing.Size(57, 25)
        Me.CmdOk.TabIndex = 3
        Me.CmdOk.TabStop = False
        Me.CmdOk.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.CmdOk, "Ok")
        Me.CmdOk.UseVisualStyleBackColor = True
        '
        'CommandApply
        '
        Me.CommandApply.BackColor = System.Drawing.SystemColors.Control
        Me.CommandApply.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandApply.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommandApply.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandApply.Location = New System.Drawing.Point(128, 48)
        Me.CommandApply.Name = "CommandApply"
        Me.CommandApply.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandApply.Size = New System.Drawing.Size(57, 33)
        Me.CommandApply.TabIndex = 6
        Me.CommandApply.TabStop = False
        Me.CommandApply.Text = "Apply"
        Me.ToolTip1.SetToolTip(Me.CommandApply, "Apply machining allowance")
        Me.CommandApply.UseVisualStyleBackColor = True
        '
        'txtMAH
        '
        Me.txtMAH.AcceptsReturn = True
        Me.txtMAH.BackColor = System.Drawing.SystemColors.Window
        Me.txtMAH.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMAH.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMAH.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMAH.Location = New System.Drawing.Point(64, 88)
        Me.txtMAH.MaxLength = 7
        Me.txtMAH.Name = "txtMAH"
        Me.txtMAH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMAH.Size = New System.Drawing.Size(57, 20)
        Me.txtMAH.TabIndex = 5
        Me.txtMAH.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtMAH, "Machining allowance for block height")
        '
        'txtMAW
        '
        Me.txtMAW.AcceptsReturn = True
        Me.txtMAW.BackColor = System.Drawing.SystemColors.Window
        Me.txtMAW.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMAW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMAW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMAW.Location = New System.Drawing.Point(64, 56)
        Me.txtMAW.MaxLength = 7
        Me.txtMAW.Name = "txtMAW"
        Me.txtMAW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMAW.Size = New System.Drawing.Size(57, 20)
        Me.txtMAW.TabIndex = 3
        Me.txtMAW.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtMAW, "Machining allowance for block lwidth")
        '
        'txtMAL
        '
        Me.txtMAL.AcceptsReturn = True
        Me.txtMAL.BackColor = System.Drawing.SystemColors.Window
        Me.txtMAL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMAL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMAL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMAL.Location = New System.Drawing.Point(64, 24)
        Me.txtMAL.MaxLength = 7
        Me.txtMAL.Name = "txtMAL"
        Me.txtMAL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMAL.Size = New System.Drawing.Size(57, 20)
        Me.txtMAL.TabIndex = 1
        Me.txtMAL.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtMAL, "Machining allowance for block length")
        '
        'CmdUpdateDimensions
        '
        Me.CmdUpdateDimensions.BackColor = System.Drawing.SystemColors.Control
        Me.CmdUpdateDimensions.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdUpdateDimensions.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdUpdateDimensions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdUpdateDimensions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdUpdateDimensions.Location = New System.Drawing.Point(248, 72)
        Me.CmdUpdateDimensions.Name = "CmdUpdateDimensions"
        Me.CmdUpdateDimensions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdUpdateDimensions.Size = New System.Drawing.Size(89, 41)
        Me.CmdUpdateDimensions.TabIndex = 7
        Me.CmdUpdateDimensions.TabStop = False
        Me.CmdUpdateDimensions.Text = "Update Block Dimensions"
        Me.ToolTip1.SetToolTip(Me.CmdUpdateDimensions, "Update block dimension to selected cross-section")
        Me.CmdUpdateDimensions.UseVisualStyleBackColor = True
        '
        'CmdAddMaterialSize
        '
        Me.CmdAddMaterialSize.BackColor = System.Drawing.SystemColors.Control
        Me.CmdAddMaterialSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdAddMaterialSize.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdAddMaterialSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAddMaterialSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdAddMaterialSize.Location = New System.Drawing.Point(248, 24)
        Me.CmdAddMaterialSize.Name = "CmdAddMaterialSize"
        Me.CmdAddMaterialSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdAddMaterialSize.Size = New System.Drawing.Size(89, 45)
        Me.CmdAddMaterialSize.TabIndex = 6
        Me.CmdAddMaterialSize.TabStop = False
        Me.CmdAddMaterialSize.Text = "Edit Material Library"
        Me.ToolTip1.SetToolTip(Me.CmdAddMaterialSize, "Edit material library")
        Me.CmdAddMaterialSize.UseVisualStyleBackColor = True
        '
        'ImgBlock
        '
        Me.ImgBlock.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ImgBlock.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ImgBlock.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImgBlock.ErrorImage = Nothing
        Me.ImgBlock.Image = My.Resources.Resources.ManifoldResize
        Me.ImgBlock.InitialImage = Nothing
        Me.ImgBlock.Location = New System.Drawing.Point(143, 0)
        Me.ImgBlock.Name = "ImgBlock"
        Me.ImgBlock.Size = New System.Drawing.Size(315, 251)
        Me.ImgBlock.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImgBlock.TabIndex = 64
        Me.ImgBlock.TabStop = False
        Me.ToolTip1.SetToolTip(Me.ImgBlock, "Set block dimensions")
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.ComboMountingFace)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.Location = New System.Drawing.Point(464, 52)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(93, 53)
        Me.Frame2.TabIndex = 21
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
        Me.ComboMountingFace.Items.AddRange(New Object() {"Front", "Top", "Bottom", "Left", "Right", "Back", "None"})
        Me.ComboMountingFace.Location = New System.Drawing.Point(8, 22)
        Me.ComboMountingFace.Name = "ComboMountingFace"
        Me.ComboMountingFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboMountingFace.Size = New System.Drawing.Size(75, 22)
        Me.ComboMountingFace.TabIndex = 0
        Me.ComboMountingFace.TabStop = False
        '
        'CheckCavityLocation
        '
        Me.CheckCavityLocation.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCavityLocation.Checked = True
        Me.CheckCavityLocation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckCavityLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCavityLocation.Enabled = False
        Me.CheckCavityLocation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckCavityLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckCavityLocation.Location = New System.Drawing.Point(504, 538)
        Me.CheckCavityLocation.Name = "CheckCavityLocation"
        Me.CheckCavityLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCavityLocation.Size = New System.Drawing.Size(81, 17)
        Me.CheckCavityLocation.TabIndex = 54
        Me.CheckCavityLocation.Text = "Location"
        Me.CheckCavityLocation.UseVisualStyleBackColor = False
        Me.CheckCavityLocation.Visible = False
        '
        'HScrollW
        '
        Me.HScrollW.Cursor = System.Windows.Forms.Cursors.Default
        Me.HScrollW.Enabled = False
        Me.HScrollW.LargeChange = 1
        Me.HScrollW.Location = New System.Drawing.Point(568, 554)
        Me.HScrollW.Maximum = 32766
        Me.HScrollW.Name = "HScrollW"
        Me.HScrollW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HScrollW.Size = New System.Drawing.Size(57, 17)
        Me.HScrollW.TabIndex = 52
        Me.HScrollW.TabStop = True
        Me.HScrollW.Value = 16000
        Me.HScrollW.Visible = False
        '
        'HScrollL
        '
        Me.HScrollL.Cursor = System.Windows.Forms.Cursors.Default
        Me.HScrollL.Enabled = False
        Me.HScrollL.LargeChange = 1
        Me.HScrollL.Location = New System.Drawing.Point(568, 538)
        Me.HScrollL.Maximum = 32766
        Me.HScrollL.Name = "HScrollL"
        Me.HScrollL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HScrollL.Size = New System.Drawing.Size(57, 17)
        Me.HScrollL.TabIndex = 51
        Me.HScrollL.TabStop = True
        Me.HScrollL.Value = 16000
        Me.HScrollL.Visible = False
        '
        'HScrollH
        '
        Me.HScrollH.Cursor = System.Windows.Forms.Cursors.Default
        Me.HScrollH.Enabled = False
        Me.HScrollH.LargeChange = 1
        Me.HScrollH.Location = New System.Drawing.Point(568, 522)
        Me.HScrollH.Maximum = 32766
        Me.HScrollH.Name = "HScrollH"
        Me.HScrollH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HScrollH.Size = New System.Drawing.Size(57, 17)
        Me.HScrollH.TabIndex = 50
        Me.HScrollH.TabStop = True
        Me.HScrollH.Value = 16000
        Me.HScrollH.Visible = False
        '
        'CheckWLeft
        '
        Me.CheckWLeft.BackColor = System.Drawing.SystemColors.Control
        Me.CheckWLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckWLeft.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckWLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckWLeft.Location = New System.Drawing.Point(373, 234)
        Me.CheckWLeft.Name = "CheckWLeft"
        Me.CheckWLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckWLeft.Size = New System.Drawing.Size(17, 17)
        Me.CheckWLeft.TabIndex = 16
        Me.CheckWLeft.TabStop = False
        Me.CheckWLeft.Text = "Check6"
        Me.CheckWLeft.UseVisualStyleBackColor = False
        '
        'CheckWRight
        '
        Me.CheckWRight.BackColor = System.Drawing.SystemColors.Control
        Me.CheckWRight.Checked = True
        Me.CheckWRight.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckWRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckWRight.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckWRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckWRight.Location = New System.Drawing.Point(437, 199)
        Me.CheckWRight.Name = "CheckWRight"
        Me.CheckWRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckWRight.Size = New System.Drawing.Size(17, 17)
        Me.CheckWRight.TabIndex = 19
        Me.CheckWRight.TabStop = False
        Me.CheckWRight.Text = "Check5"
        Me.CheckWRight.UseVisualStyleBackColor = False
        '
        'CheckLRight
        '
        Me.CheckLRight.BackColor = System.Drawing.SystemColors.Control
        Me.CheckLRight.Checked = True
        Me.CheckLRight.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckLRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckLRight.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckLRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckLRight.Location = New System.Drawing.Point(261, 234)
        Me.CheckLRight.Name = "CheckLRight"
        Me.CheckLRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckLRight.Size = New System.Drawing.Size(17, 17)
        Me.CheckLRight.TabIndex = 15
        Me.CheckLRight.TabStop = False
        Me.CheckLRight.Text = "Check4"
        Me.CheckLRight.UseVisualStyleBackColor = False
        '
        'CheckLLeft
        '
        Me.CheckLLeft.BackColor = System.Drawing.SystemColors.Control
        Me.CheckLLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckLLeft.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckLLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckLLeft.Location = New System.Drawing.Point(160, 175)
        Me.CheckLLeft.Name = "CheckLLeft"
        Me.CheckLLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckLLeft.Size = New System.Drawing.Size(17, 17)
        Me.CheckLLeft.TabIndex = 12
        Me.CheckLLeft.TabStop = False
        Me.CheckLLeft.Text = "Check3"
        Me.CheckLLeft.UseVisualStyleBackColor = False
        '
        'CheckHRight
        '
        Me.CheckHRight.BackColor = System.Drawing.SystemColors.Control
        Me.CheckHRight.Checked = True
        Me.CheckHRight.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckHRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckHRight.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckHRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckHRight.Location = New System.Drawing.Point(156, 111)
        Me.CheckHRight.Name = "CheckHRight"
        Me.CheckHRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckHRight.Size = New System.Drawing.Size(17, 17)
        Me.CheckHRight.TabIndex = 11
        Me.CheckHRight.TabStop = False
        Me.CheckHRight.Text = "Check2"
        Me.CheckHRight.UseVisualStyleBackColor = False
        '
        'CheckHLeft
        '
        Me.CheckHLeft.BackColor = System.Drawing.SystemColors.Control
        Me.CheckHLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckHLeft.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckHLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckHLeft.Location = New System.Drawing.Point(156, 37)
        Me.CheckHLeft.Name = "CheckHLeft"
        Me.CheckHLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckHLeft.Size = New System.Drawing.Size(17, 17)
        Me.CheckHLeft.TabIndex = 8
        Me.CheckHLeft.TabStop = False
        Me.CheckHLeft.Text = "Check1"
        Me.CheckHLeft.UseVisualStyleBackColor = False
        '
        'txtRStockW
        '
        Me.txtRStockW.AcceptsReturn = True
        Me.txtRStockW.BackColor = System.Drawing.SystemColors.Window
        Me.txtRStockW.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRStockW.Enabled = False
        Me.txtRStockW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRStockW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRStockW.Location = New System.Drawing.Point(568, 530)
        Me.txtRStockW.MaxLength = 0
        Me.txtRStockW.Name = "txtRStockW"
        Me.txtRStockW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRStockW.Size = New System.Drawing.Size(57, 20)
        Me.txtRStockW.TabIndex = 43
        Me.txtRStockW.Text = "0"
        Me.txtRStockW.Visible = False
        '
        'txtRStockL
        '
        Me.txtRStockL.AcceptsReturn = True
        Me.txtRStockL.BackColor = System.Drawing.SystemColors.Window
        Me.txtRStockL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRStockL.Enabled = False
        Me.txtRStockL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRStockL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRStockL.Location = New System.Drawing.Point(632, 546)
        Me.txtRStockL.MaxLength = 0
        Me.txtRStockL.Name = "txtRStockL"
        Me.txtRStockL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRStockL.Size = New System.Drawing.Size(57, 20)
        Me.txtRStockL.TabIndex = 42
        Me.txtRStockL.Text = "0"
        Me.txtRStockL.Visible = False
        '
        'txtRStockH
        '
        Me.txtRStockH.AcceptsReturn = True
        Me.txtRStockH.BackColor = System.Drawing.SystemColors.Window
        Me.txtRStockH.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRStockH.Enabled = False
        Me.txtRStockH.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRStockH.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRStockH.Location = New System.Drawing.Point(632, 522)
        Me.txtRStockH.MaxLength = 0
        Me.txtRStockH.Name = "txtRStockH"
        Me.txtRStockH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRStockH.Size = New System.Drawing.Size(57, 20)
        Me.txtRStockH.TabIndex = 41
        Me.txtRStockH.Text = "0"
        Me.txtRStockH.Visible = False
        '
        'FrameUpdateCavity
        '
        Me.FrameUpdateCavity.BackColor = System.Drawing.SystemColors.Control
        Me.FrameUpdateCavity.Controls.Add(Me.CheckCavityDepth)
        Me.FrameUpdateCavity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrameUpdateCavity.Location = New System.Drawing.Point(8, 254)
        Me.FrameUpdateCavity.Name = "FrameUpdateCavity"
        Me.FrameUpdateCavity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameUpdateCavity.Size = New System.Drawing.Size(89, 53)
        Me.FrameUpdateCavity.TabIndex = 28
        Me.FrameUpdateCavity.TabStop = False
        Me.FrameUpdateCavity.Text = "Update Cavity"
        '
        'CheckCavityDepth
        '
        Me.CheckCavityDepth.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCavityDepth.Checked = True
        Me.CheckCavityDepth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckCavityDepth.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCavityDepth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckCavityDepth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckCavityDepth.Location = New System.Drawing.Point(16, 30)
        Me.CheckCavityDepth.Name = "CheckCavityDepth"
        Me.CheckCavityDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCavityDepth.Size = New System.Drawing.Size(57, 17)
        Me.CheckCavityDepth.TabIndex = 0
        Me.CheckCavityDepth.TabStop = False
        Me.CheckCavityDepth.Text = "Depth"
        Me.CheckCavityDepth.UseVisualStyleBackColor = False
        '
        'FrameIncrement
        '
        Me.FrameIncrement.BackColor = System.Drawing.SystemColors.Control
        Me.FrameIncrement.Controls.Add(Me.TextIncreamentValue)
        Me.FrameIncrement.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrameIncrement.Location = New System.Drawing.Point(102, 254)
        Me.FrameIncrement.Name = "FrameIncrement"
        Me.FrameIncrement.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameIncrement.Size = New System.Drawing.Size(121, 53)
        Me.FrameIncrement.TabIndex = 29
        Me.FrameIncrement.TabStop = False
        Me.FrameIncrement.Text = "Dimension Increment"
        '
        'TextIncreamentValue
        '
        Me.TextIncreamentValue.AcceptsReturn = True
        Me.TextIncreamentValue.BackColor = System.Drawing.SystemColors.Window
        Me.TextIncreamentValue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextIncreamentValue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextIncreamentValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextIncreamentValue.Location = New System.Drawing.Point(32, 27)
        Me.TextIncreamentValue.MaxLength = 7
        Me.TextIncreamentValue.Name = "TextIncreamentValue"
        Me.TextIncreamentValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextIncreamentValue.Size = New System.Drawing.Size(57, 20)
        Me.TextIncreamentValue.TabIndex = 0
        Me.TextIncreamentValue.TabStop = False
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.CommandApply)
        Me.Frame4.Controls.Add(Me.txtMAH)
        Me.Frame4.Controls.Add(Me.txtMAW)
        Me.Frame4.Controls.Add(Me.txtMAL)
        Me.Frame4.Controls.Add(Me.Label16)
        Me.Frame4.Controls.Add(Me.Label15)
        Me.Frame4.Controls.Add(Me.Label14)
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.Location = New System.Drawing.Point(8, 314)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(193, 129)
        Me.Frame4.TabIndex = 32
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Machining Allowance "
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(16, 88)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(41, 17)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "Height"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(16, 56)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(41, 17)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Width"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(16, 24)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(41, 17)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Length"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.LabelUnitName)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.Location = New System.Drawing.Point(464, 2)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(93, 41)
        Me.Frame1.TabIndex = 20
        Me.Frame1.TabStop = False
        '
        'LabelUnitName
        '
        Me.LabelUnitName.BackColor = System.Drawing.SystemColors.Control
        Me.LabelUnitName.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelUnitName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUnitName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelUnitName.Location = New System.Drawing.Point(40, 16)
        Me.LabelUnitName.Name = "LabelUnitName"
        Me.LabelUnitName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelUnitName.Size = New System.Drawing.Size(41, 17)
        Me.LabelUnitName.TabIndex = 1
        Me.LabelUnitName.Text = "Unitnam"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(8, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(33, 17)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Unit: "
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.CmdUpdateDimensions)
        Me.Frame5.Controls.Add(Me.CmdAddMaterialSize)
        Me.Frame5.Controls.Add(Me.ComboMaterialName)
        Me.Frame5.Controls.Add(Me.ComboDimension)
        Me.Frame5.Controls.Add(Me.ComboMaterialSize)
        Me.Frame5.Controls.Add(Me.Label19)
        Me.Frame5.Controls.Add(Me.Label18)
        Me.Frame5.Controls.Add(Me.Label17)
        Me.Frame5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.Location = New System.Drawing.Point(208, 314)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(345, 129)
        Me.Frame5.TabIndex = 35
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Material && Size"
        '
        'ComboMaterialName
        '
        Me.ComboMaterialName.BackColor = System.Drawing.SystemColors.Window
        Me.ComboMaterialName.CausesValidation = False
        Me.ComboMaterialName.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboMaterialName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboMaterialName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboMaterialName.Location = New System.Drawing.Point(104, 24)
        Me.ComboMaterialName.Name = "ComboMaterialName"
        Me.ComboMaterialName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboMaterialName.Size = New System.Drawing.Size(129, 22)
        Me.ComboMaterialName.TabIndex = 1
        Me.ComboMaterialName.TabStop = False
        '
        'ComboDimension
        '
        Me.ComboDimension.BackColor = System.Drawing.SystemColors.Window
        Me.ComboDimension.CausesValidation = False
        Me.ComboDimension.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboDimension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDimension.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboDimension.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboDimension.Location = New System.Drawing.Point(104, 88)
        Me.ComboDimension.Name = "ComboDimension"
        Me.ComboDimension.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboDimension.Size = New System.Drawing.Size(129, 22)
        Me.ComboDimension.TabIndex = 5
        Me.ComboDimension.TabStop = False
        '
        'ComboMaterialSize
        '
        Me.ComboMaterialSize.BackColor = System.Drawing.SystemColors.Window
        Me.ComboMaterialSize.CausesValidation = False
        Me.ComboMaterialSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboMaterialSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboMaterialSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboMaterialSize.Location = New System.Drawing.Point(104, 56)
        Me.ComboMaterialSize.Name = "ComboMaterialSize"
        Me.ComboMaterialSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboMaterialSize.Size = New System.Drawing.Size(129, 22)
        Me.ComboMaterialSize.TabIndex = 3
        Me.ComboMaterialSize.TabStop = False
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(14, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(84, 17)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Name"
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(14, 88)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(84, 17)
        Me.Label18.TabIndex = 4
        Me.Label18.Text = "Use X-Section as"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(14, 56)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(84, 17)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Raw X-Section"
        '
        'LabelStatus1
        '
        Me.LabelStatus1.BackColor = System.Drawing.SystemColors.Control
        Me.LabelStatus1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelStatus1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelStatus1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelStatus1.Location = New System.Drawing.Point(56, 458)
        Me.LabelStatus1.Name = "LabelStatus1"
        Me.LabelStatus1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelStatus1.Size = New System.Drawing.Size(177, 17)
        Me.LabelStatus1.TabIndex = 34
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(10, 458)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(41, 17)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Status:"
        '
        'LabelDeltaWShow
        '
        Me.LabelDeltaWShow.AutoEllipsis = True
        Me.LabelDeltaWShow.BackColor = System.Drawing.SystemColors.Control
        Me.LabelDeltaWShow.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDeltaWShow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDeltaWShow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelDeltaWShow.Location = New System.Drawing.Point(364, 213)
        Me.LabelDeltaWShow.Name = "LabelDeltaWShow"
        Me.LabelDeltaWShow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDeltaWShow.Size = New System.Drawing.Size(74, 17)
        Me.LabelDeltaWShow.TabIndex = 17
        Me.LabelDeltaWShow.Text = "W = 888.8888"
        Me.LabelDeltaWShow.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelDeltaLShow
        '
        Me.LabelDeltaLShow.AutoEllipsis = True
        Me.LabelDeltaLShow.BackColor = System.Drawing.SystemColors.Control
        Me.LabelDeltaLShow.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDeltaLShow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDeltaLShow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelDeltaLShow.Location = New System.Drawing.Point(201, 205)
        Me.LabelDeltaLShow.Name = "LabelDeltaLShow"
        Me.LabelDeltaLShow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDeltaLShow.Size = New System.Drawing.Size(74, 17)
        Me.LabelDeltaLShow.TabIndex = 13
        Me.LabelDeltaLShow.Text = "L = 888.8888"
        Me.LabelDeltaLShow.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelDeltaHShow
        '
        Me.LabelDeltaHShow.AutoEllipsis = True
        Me.LabelDeltaHShow.BackColor = System.Drawing.SystemColors.Control
        Me.LabelDeltaHShow.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDeltaHShow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDeltaHShow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelDeltaHShow.Location = New System.Drawing.Point(130, 81)
        Me.LabelDeltaHShow.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LabelDeltaHShow.Name = "LabelDeltaHShow"
        Me.LabelDeltaHShow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDeltaHShow.Size = New System.Drawing.Size(74, 17)
        Me.LabelDeltaHShow.TabIndex = 9
        Me.LabelDeltaHShow.Text = "H = 888.8888"
        Me.LabelDeltaHShow.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelRowStock
        '
        Me.LabelRowStock.BackColor = System.Drawing.SystemColors.Control
        Me.LabelRowStock.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelRowStock.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelRowStock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelRowStock.Location = New System.Drawing.Point(406, 280)
        Me.LabelRowStock.Name = "LabelRowStock"
        Me.LabelRowStock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelRowStock.Size = New System.Drawing.Size(147, 17)
        Me.LabelRowStock.TabIndex = 31
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(312, 280)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(87, 16)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Raw Stock:"
        '
        'LabelDeltaH
        '
        Me.LabelDeltaH.BackColor = System.Drawing.SystemColors.Control
        Me.LabelDeltaH.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDeltaH.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDeltaH.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelDeltaH.Location = New System.Drawing.Point(150, 80)
        Me.LabelDeltaH.Name = "LabelDeltaH"
        Me.LabelDeltaH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDeltaH.Size = New System.Drawing.Size(51, 17)
        Me.LabelDeltaH.TabIndex = 10
        Me.LabelDeltaH.Text = "888.88888"
        Me.LabelDeltaH.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelDeltaH.Visible = False
        '
        'LabelDeltaW
        '
        Me.LabelDeltaW.BackColor = System.Drawing.SystemColors.Control
        Me.LabelDeltaW.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDeltaW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDeltaW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelDeltaW.Location = New System.Drawing.Point(384, 210)
        Me.LabelDeltaW.Name = "LabelDeltaW"
        Me.LabelDeltaW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDeltaW.Size = New System.Drawing.Size(51, 16)
        Me.LabelDeltaW.TabIndex = 18
        Me.LabelDeltaW.Text = "888.88888"
        Me.LabelDeltaW.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelDeltaW.Visible = False
        '
        'LabelDeltaL
        '
        Me.LabelDeltaL.BackColor = System.Drawing.SystemColors.Control
        Me.LabelDeltaL.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDeltaL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDeltaL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelDeltaL.Location = New System.Drawing.Point(224, 202)
        Me.LabelDeltaL.Name = "LabelDeltaL"
        Me.LabelDeltaL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelDeltaL.Size = New System.Drawing.Size(51, 17)
        Me.LabelDeltaL.TabIndex = 14
        Me.LabelDeltaL.Text = "888.88888"
        Me.LabelDeltaL.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelDeltaL.Visible = False
        '
        'lblHeight
        '
        Me.lblHeight.AutoSize = True
        Me.lblHeight.Location = New System.Drawing.Point(59, 50)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(24, 14)
        Me.lblHeight.TabIndex = 5
        Me.lblHeight.Text = "Δ H"
        '
        'lblLength
        '
        Me.lblLength.AutoSize = True
        Me.lblLength.Location = New System.Drawing.Point(59, 178)
        Me.lblLength.Name = "lblLength"
        Me.lblLength.Size = New System.Drawing.Size(23, 14)
        Me.lblLength.TabIndex = 22
        Me.lblLength.Text = "Δ L"
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.Location = New System.Drawing.Point(496, 194)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(27, 14)
        Me.lblWidth.TabIndex = 25
        Me.lblWidth.Text = "Δ W"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'FManifoldResize
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(563, 492)
        Me.Controls.Add(Me.lblWidth)
        Me.Controls.Add(Me.lblLength)
        Me.Controls.Add(Me.lblHeight)
        Me.Controls.Add(Me.CheckHLeft)
        Me.Controls.Add(Me.CheckWLeft)
        Me.Controls.Add(Me.CheckWRight)
        Me.Controls.Add(Me.CheckLRight)
        Me.Controls.Add(Me.CheckLLeft)
        Me.Controls.Add(Me.CheckHRight)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.CheckCavityLocation)
        Me.Controls.Add(Me.CommandWPlus)
        Me.Controls.Add(Me.CommandWMinus)
        Me.Controls.Add(Me.CommandLPlus)
        Me.Controls.Add(Me.CommandLMinus)
        Me.Controls.Add(Me.CommandHPlus)
        Me.Controls.Add(Me.CommandHMinus)
        Me.Controls.Add(Me.HScrollW)
        Me.Controls.Add(Me.HScrollL)
        Me.Controls.Add(Me.HScrollH)
        Me.Controls.Add(Me.CmdShowNearestXSection)
        Me.Controls.Add(Me.txtRStockW)
        Me.Controls.Add(Me.txtRStockL)
        Me.Controls.Add(Me.txtRStockH)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.txtDeltaW)
        Me.Controls.Add(Me.txtDeltaH)
        Me.Controls.Add(Me.txtDeltaL)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.FrameUpdateCavity)
        Me.Controls.Add(Me.FrameIncrement)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.LabelStatus1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelDeltaWShow)
        Me.Controls.Add(Me.LabelDeltaLShow)
        Me.Controls.Add(Me.LabelDeltaHShow)
        Me.Controls.Add(Me.LabelRowStock)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LabelDeltaH)
        Me.Controls.Add(Me.LabelDeltaW)
        Me.Controls.Add(Me.LabelDeltaL)
        Me.Controls.Add(Me.ImgBlock)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FManifoldResize"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Assigned runtime"
        CType(Me.ImgBlock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        Me.FrameUpdateCavity.ResumeLayout(False)
        Me.FrameIncrement.ResumeLayout(False)
        Me.FrameIncrement.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
