<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FMaterialSize
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.grpMaterial = New System.Windows.Forms.GroupBox()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.ComboMaterialName = New System.Windows.Forms.ComboBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.LabelMaterialType = New System.Windows.Forms.Label()
        Me.btnRemoveMaterial = New System.Windows.Forms.Button()
        Me.grpNewMaterial = New System.Windows.Forms.GroupBox()
        Me.lblNewMaterial = New System.Windows.Forms.Label()
        Me.txtNewMaterial = New System.Windows.Forms.TextBox()
        Me.ComboNewMaterialType = New System.Windows.Forms.ComboBox()
        Me.btnAddMaterial = New System.Windows.Forms.Button()
        Me.grpSizes = New System.Windows.Forms.GroupBox()
        Me.lblUnit = New System.Windows.Forms.Label()
        Me.LabelUnitName = New System.Windows.Forms.Label()
        Me.ListSizes = New System.Windows.Forms.ListView()
        Me.colSide1 = New System.Windows.Forms.ColumnHeader()
        Me.colSide2 = New System.Windows.Forms.ColumnHeader()
        Me.colAllowance1 = New System.Windows.Forms.ColumnHeader()
        Me.colAllowance2 = New System.Windows.Forms.ColumnHeader()
        Me.lblSide1 = New System.Windows.Forms.Label()
        Me.lblSide2 = New System.Windows.Forms.Label()
        Me.lblAllowance1 = New System.Windows.Forms.Label()
        Me.lblAllowance2 = New System.Windows.Forms.Label()
        Me.txtSide1 = New System.Windows.Forms.TextBox()
        Me.txtSide2 = New System.Windows.Forms.TextBox()
        Me.txtAllowance1 = New System.Windows.Forms.TextBox()
        Me.txtAllowance2 = New System.Windows.Forms.TextBox()
        Me.btnAddSize = New System.Windows.Forms.Button()
        Me.btnRemoveSize = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpMaterial.SuspendLayout()
        Me.grpNewMaterial.SuspendLayout()
        Me.grpSizes.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpMaterial
        '
        Me.grpMaterial.Controls.Add(Me.lblMaterial)
        Me.grpMaterial.Controls.Add(Me.ComboMaterialName)
        Me.grpMaterial.Controls.Add(Me.lblType)
        Me.grpMaterial.Controls.Add(Me.LabelMaterialType)
        Me.grpMaterial.Controls.Add(Me.btnRemoveMaterial)
        Me.grpMaterial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMaterial.Location = New System.Drawing.Point(8, 4)
        Me.grpMaterial.Name = "grpMaterial"
        Me.grpMaterial.Size = New System.Drawing.Size(416, 48)
        Me.grpMaterial.TabIndex = 0
        Me.grpMaterial.TabStop = False
        Me.grpMaterial.Text = "Material"
        '
        'lblMaterial
        '
        Me.lblMaterial.AutoSize = True
        Me.lblMaterial.Location = New System.Drawing.Point(8, 21)
        Me.lblMaterial.Name = "lblMaterial"
        Me.lblMaterial.Size = New System.Drawing.Size(35, 13)
        Me.lblMaterial.TabIndex = 0
        Me.lblMaterial.Text = "Name"
        '
        'ComboMaterialName
        '
        Me.ComboMaterialName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialName.FormattingEnabled = True
        Me.ComboMaterialName.Location = New System.Drawing.Point(50, 17)
        Me.ComboMaterialName.Name = "ComboMaterialName"
        Me.ComboMaterialName.Size = New System.Drawing.Size(170, 21)
        Me.ComboMaterialName.TabIndex = 1
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(228, 21)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(31, 13)
        Me.lblType.TabIndex = 2
        Me.lblType.Text = "Type"
        '
        'LabelMaterialType
        '
        Me.LabelMaterialType.AutoSize = True
        Me.LabelMaterialType.Location = New System.Drawing.Point(262, 21)
        Me.LabelMaterialType.Name = "LabelMaterialType"
        Me.LabelMaterialType.Size = New System.Drawing.Size(0, 13)
        Me.LabelMaterialType.TabIndex = 3
        '
        'btnRemoveMaterial
        '
        Me.btnRemoveMaterial.Location = New System.Drawing.Point(310, 15)
        Me.btnRemoveMaterial.Name = "btnRemoveMaterial"
        Me.btnRemoveMaterial.Size = New System.Drawing.Size(98, 24)
        Me.btnRemoveMaterial.TabIndex = 4
        Me.btnRemoveMaterial.Text = "Remove Material"
        Me.ToolTip1.SetToolTip(Me.btnRemoveMaterial, "Remove the material and its stock sizes")
        Me.btnRemoveMaterial.UseVisualStyleBackColor = True
        '
        'grpNewMaterial
        '
        Me.grpNewMaterial.Controls.Add(Me.lblNewMaterial)
        Me.grpNewMaterial.Controls.Add(Me.txtNewMaterial)
        Me.grpNewMaterial.Controls.Add(Me.ComboNewMaterialType)
        Me.grpNewMaterial.Controls.Add(Me.btnAddMaterial)
        Me.grpNewMaterial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpNewMaterial.Location = New System.Drawing.Point(8, 56)
        Me.grpNewMaterial.Name = "grpNewMaterial"
        Me.grpNewMaterial.Size = New System.Drawing.Size(416, 48)
        Me.grpNewMaterial.TabIndex = 1
        Me.grpNewMaterial.TabStop = False
        Me.grpNewMaterial.Text = "New Material"
        '
        'lblNewMaterial
        '
        Me.lblNewMaterial.AutoSize = True
        Me.lblNewMaterial.Location = New System.Drawing.Point(8, 21)
        Me.lblNewMaterial.Name = "lblNewMaterial"
        Me.lblNewMaterial.Size = New System.Drawing.Size(35, 13)
        Me.lblNewMaterial.TabIndex = 0
        Me.lblNewMaterial.Text = "Name"
        '
        'txtNewMaterial
        '
        Me.txtNewMaterial.Location = New System.Drawing.Point(50, 17)
        Me.txtNewMaterial.Name = "txtNewMaterial"
        Me.txtNewMaterial.Size = New System.Drawing.Size(170, 20)
        Me.txtNewMaterial.TabIndex = 1
        '
        'ComboNewMaterialType
        '
        Me.ComboNewMaterialType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNewMaterialType.FormattingEnabled = True
        Me.ComboNewMaterialType.Items.AddRange(New Object() {"Bar", "Plate"})
        Me.ComboNewMaterialType.Location = New System.Drawing.Point(228, 17)
        Me.ComboNewMaterialType.Name = "ComboNewMaterialType"
        Me.ComboNewMaterialType.Size = New System.Drawing.Size(74, 21)
        Me.ComboNewMaterialType.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.ComboNewMaterialType, "A bar is bought by its cross section, a plate by its thickness")
        '
        'btnAddMaterial
        '
        Me.btnAddMaterial.Location = New System.Drawing.Point(310, 15)
        Me.btnAddMaterial.Name = "btnAddMaterial"
        Me.btnAddMaterial.Size = New System.Drawing.Size(98, 24)
        Me.btnAddMaterial.TabIndex = 3
        Me.btnAddMaterial.Text = "Add Material"
        Me.btnAddMaterial.UseVisualStyleBackColor = True
        '
        'grpSizes
        '
        Me.grpSizes.Controls.Add(Me.lblUnit)
        Me.grpSizes.Controls.Add(Me.LabelUnitName)
        Me.grpSizes.Controls.Add(Me.ListSizes)
        Me.grpSizes.Controls.Add(Me.lblSide1)
        Me.grpSizes.Controls.Add(Me.lblSide2)
        Me.grpSizes.Controls.Add(Me.lblAllowance1)
        Me.grpSizes.Controls.Add(Me.lblAllowance2)
        Me.grpSizes.Controls.Add(Me.txtSide1)
        Me.grpSizes.Controls.Add(Me.txtSide2)
        Me.grpSizes.Controls.Add(Me.txtAllowance1)
        Me.grpSizes.Controls.Add(Me.txtAllowance2)
        Me.grpSizes.Controls.Add(Me.btnAddSize)
        Me.grpSizes.Controls.Add(Me.btnRemoveSize)
        Me.grpSizes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSizes.Location = New System.Drawing.Point(8, 108)
        Me.grpSizes.Name = "grpSizes"
        Me.grpSizes.Size = New System.Drawing.Size(416, 258)
        Me.grpSizes.TabIndex = 2
        Me.grpSizes.TabStop = False
        Me.grpSizes.Text = "Stock Sizes"
        '
        'lblUnit
        '
        Me.lblUnit.AutoSize = True
        Me.lblUnit.Location = New System.Drawing.Point(8, 18)
        Me.lblUnit.Name = "lblUnit"
        Me.lblUnit.Size = New System.Drawing.Size(26, 13)
        Me.lblUnit.TabIndex = 0
        Me.lblUnit.Text = "Unit"
        '
        'LabelUnitName
        '
        Me.LabelUnitName.AutoSize = True
        Me.LabelUnitName.Location = New System.Drawing.Point(50, 18)
        Me.LabelUnitName.Name = "LabelUnitName"
        Me.LabelUnitName.Size = New System.Drawing.Size(23, 13)
        Me.LabelUnitName.TabIndex = 1
        Me.LabelUnitName.Text = "mm"
        '
        'ListSizes
        '
        Me.ListSizes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSide1, Me.colSide2, Me.colAllowance1, Me.colAllowance2})
        Me.ListSizes.FullRowSelect = True
        Me.ListSizes.HideSelection = False
        Me.ListSizes.Location = New System.Drawing.Point(8, 36)
        Me.ListSizes.MultiSelect = False
        Me.ListSizes.Name = "ListSizes"
        Me.ListSizes.Size = New System.Drawing.Size(400, 140)
        Me.ListSizes.TabIndex = 2
        Me.ListSizes.UseCompatibleStateImageBehavior = False
        Me.ListSizes.View = System.Windows.Forms.View.Details
        '
        'colSide1
        '
        Me.colSide1.Text = "Size 1"
        Me.colSide1.Width = 95
        '
        'colSide2
        '
        Me.colSide2.Text = "Size 2"
        Me.colSide2.Width = 95
        '
        'colAllowance1
        '
        Me.colAllowance1.Text = "Allowance 1"
        Me.colAllowance1.Width = 95
        '
        'colAllowance2
        '
        Me.colAllowance2.Text = "Allowance 2"
        Me.colAllowance2.Width = 95
        '
        'lblSide1
        '
        Me.lblSide1.AutoSize = True
        Me.lblSide1.Location = New System.Drawing.Point(8, 184)
        Me.lblSide1.Name = "lblSide1"
        Me.lblSide1.Size = New System.Drawing.Size(36, 13)
        Me.lblSide1.TabIndex = 3
        Me.lblSide1.Text = "Size 1"
        '
        'lblSide2
        '
        Me.lblSide2.AutoSize = True
        Me.lblSide2.Location = New System.Drawing.Point(90, 184)
        Me.lblSide2.Name = "lblSide2"
        Me.lblSide2.Size = New System.Drawing.Size(36, 13)
        Me.lblSide2.TabIndex = 4
        Me.lblSide2.Text = "Size 2"
        '
        'lblAllowance1
        '
        Me.lblAllowance1.AutoSize = True
        Me.lblAllowance1.Location = New System.Drawing.Point(172, 184)
        Me.lblAllowance1.Name = "lblAllowance1"
        Me.lblAllowance1.Size = New System.Drawing.Size(63, 13)
        Me.lblAllowance1.TabIndex = 5
        Me.lblAllowance1.Text = "Allowance 1"
        '
        'lblAllowance2
        '
        Me.lblAllowance2.AutoSize = True
        Me.lblAllowance2.Location = New System.Drawing.Point(254, 184)
        Me.lblAllowance2.Name = "lblAllowance2"
        Me.lblAllowance2.Size = New System.Drawing.Size(63, 13)
        Me.lblAllowance2.TabIndex = 6
        Me.lblAllowance2.Text = "Allowance 2"
        '
        'txtSide1
        '
        Me.txtSide1.Location = New System.Drawing.Point(8, 200)
        Me.txtSide1.Name = "txtSide1"
        Me.txtSide1.Size = New System.Drawing.Size(74, 20)
        Me.txtSide1.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.txtSide1, "First side of a bar, or the thickness of a plate")
        '
        'txtSide2
        '
        Me.txtSide2.Location = New System.Drawing.Point(90, 200)
        Me.txtSide2.Name = "txtSide2"
        Me.txtSide2.Size = New System.Drawing.Size(74, 20)
        Me.txtSide2.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.txtSide2, "Second side of a bar")
        '
        'txtAllowance1
        '
        Me.txtAllowance1.Location = New System.Drawing.Point(172, 200)
        Me.txtAllowance1.Name = "txtAllowance1"
        Me.txtAllowance1.Size = New System.Drawing.Size(74, 20)
        Me.txtAllowance1.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txtAllowance1, "Machining allowance on size 1 (empty is 0)")
        '
        'txtAllowance2
        '
        Me.txtAllowance2.Location = New System.Drawing.Point(254, 200)
        Me.txtAllowance2.Name = "txtAllowance2"
        Me.txtAllowance2.Size = New System.Drawing.Size(74, 20)
        Me.txtAllowance2.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.txtAllowance2, "Machining allowance on size 2 (empty is 0)")
        '
        'btnAddSize
        '
        Me.btnAddSize.Location = New System.Drawing.Point(334, 198)
        Me.btnAddSize.Name = "btnAddSize"
        Me.btnAddSize.Size = New System.Drawing.Size(74, 24)
        Me.btnAddSize.TabIndex = 11
        Me.btnAddSize.Text = "Add Size"
        Me.btnAddSize.UseVisualStyleBackColor = True
        '
        'btnRemoveSize
        '
        Me.btnRemoveSize.Location = New System.Drawing.Point(310, 228)
        Me.btnRemoveSize.Name = "btnRemoveSize"
        Me.btnRemoveSize.Size = New System.Drawing.Size(98, 24)
        Me.btnRemoveSize.TabIndex = 12
        Me.btnRemoveSize.Text = "Remove Size"
        Me.ToolTip1.SetToolTip(Me.btnRemoveSize, "Remove the stock size selected in the list")
        Me.btnRemoveSize.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(268, 374)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "Save"
        Me.ToolTip1.SetToolTip(Me.btnOK, "Save the changes to the material library and close")
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(349, 374)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FMaterialSize
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(432, 406)
        Me.Controls.Add(Me.grpMaterial)
        Me.Controls.Add(Me.grpNewMaterial)
        Me.Controls.Add(Me.grpSizes)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FMaterialSize"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Material Library"
        Me.grpMaterial.ResumeLayout(False)
        Me.grpMaterial.PerformLayout()
        Me.grpNewMaterial.ResumeLayout(False)
        Me.grpNewMaterial.PerformLayout()
        Me.grpSizes.ResumeLayout(False)
        Me.grpSizes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents grpMaterial As System.Windows.Forms.GroupBox
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
    Friend WithEvents ComboMaterialName As System.Windows.Forms.ComboBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents LabelMaterialType As System.Windows.Forms.Label
    Friend WithEvents btnRemoveMaterial As System.Windows.Forms.Button
    Friend WithEvents grpNewMaterial As System.Windows.Forms.GroupBox
    Friend WithEvents lblNewMaterial As System.Windows.Forms.Label
    Friend WithEvents txtNewMaterial As System.Windows.Forms.TextBox
    Friend WithEvents ComboNewMaterialType As System.Windows.Forms.ComboBox
    Friend WithEvents btnAddMaterial As System.Windows.Forms.Button
    Friend WithEvents grpSizes As System.Windows.Forms.GroupBox
    Friend WithEvents lblUnit As System.Windows.Forms.Label
    Friend WithEvents LabelUnitName As System.Windows.Forms.Label
    Friend WithEvents ListSizes As System.Windows.Forms.ListView
    Friend WithEvents colSide1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSide2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAllowance1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAllowance2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblSide1 As System.Windows.Forms.Label
    Friend WithEvents lblSide2 As System.Windows.Forms.Label
    Friend WithEvents lblAllowance1 As System.Windows.Forms.Label
    Friend WithEvents lblAllowance2 As System.Windows.Forms.Label
    Friend WithEvents txtSide1 As System.Windows.Forms.TextBox
    Friend WithEvents txtSide2 As System.Windows.Forms.TextBox
    Friend WithEvents txtAllowance1 As System.Windows.Forms.TextBox
    Friend WithEvents txtAllowance2 As System.Windows.Forms.TextBox
    Friend WithEvents btnAddSize As System.Windows.Forms.Button
    Friend WithEvents btnRemoveSize As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
