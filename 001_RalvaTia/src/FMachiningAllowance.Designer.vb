<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FMachiningAllowance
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
        Me.rbtnFromLibrary = New System.Windows.Forms.RadioButton()
        Me.rbtnManual = New System.Windows.Forms.RadioButton()
        Me.lblLength = New System.Windows.Forms.Label()
        Me.lblWidth = New System.Windows.Forms.Label()
        Me.lblHeight = New System.Windows.Forms.Label()
        Me.txtMALength = New System.Windows.Forms.TextBox()
        Me.txtMAWidth = New System.Windows.Forms.TextBox()
        Me.txtMAHeight = New System.Windows.Forms.TextBox()
        Me.GrpAllowance = New System.Windows.Forms.GroupBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GrpAllowance.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'rbtnFromLibrary
        '
        Me.rbtnFromLibrary.AutoSize = True
        Me.rbtnFromLibrary.Checked = True
        Me.rbtnFromLibrary.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbtnFromLibrary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnFromLibrary.Location = New System.Drawing.Point(11, 15)
        Me.rbtnFromLibrary.Name = "rbtnFromLibrary"
        Me.rbtnFromLibrary.Size = New System.Drawing.Size(88, 18)
        Me.rbtnFromLibrary.TabIndex = 110
        Me.rbtnFromLibrary.TabStop = True
        Me.rbtnFromLibrary.Text = "From Library"
        Me.rbtnFromLibrary.UseVisualStyleBackColor = True
        '
        'rbtnManual
        '
        Me.rbtnManual.AutoSize = True
        Me.rbtnManual.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbtnManual.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnManual.Location = New System.Drawing.Point(106, 15)
        Me.rbtnManual.Name = "rbtnManual"
        Me.rbtnManual.Size = New System.Drawing.Size(66, 18)
        Me.rbtnManual.TabIndex = 111
        Me.rbtnManual.Text = "Manual"
        Me.rbtnManual.UseVisualStyleBackColor = True
        '
        'lblLength
        '
        Me.lblLength.AutoSize = True
        Me.lblLength.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLength.Location = New System.Drawing.Point(8, 43)
        Me.lblLength.Name = "lblLength"
        Me.lblLength.Size = New System.Drawing.Size(40, 13)
        Me.lblLength.TabIndex = 2
        Me.lblLength.Text = "Length"
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWidth.Location = New System.Drawing.Point(8, 73)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(35, 13)
        Me.lblWidth.TabIndex = 3
        Me.lblWidth.Text = "Width"
        '
        'lblHeight
        '
        Me.lblHeight.AutoSize = True
        Me.lblHeight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeight.Location = New System.Drawing.Point(8, 103)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(38, 13)
        Me.lblHeight.TabIndex = 4
        Me.lblHeight.Text = "Height"
        '
        'txtMALength
        '
        Me.txtMALength.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMALength.Location = New System.Drawing.Point(51, 40)
        Me.txtMALength.Name = "txtMALength"
        Me.txtMALength.Size = New System.Drawing.Size(55, 20)
        Me.txtMALength.TabIndex = 0
        '
        'txtMAWidth
        '
        Me.txtMAWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMAWidth.Location = New System.Drawing.Point(51, 70)
        Me.txtMAWidth.Name = "txtMAWidth"
        Me.txtMAWidth.Size = New System.Drawing.Size(55, 20)
        Me.txtMAWidth.TabIndex = 1
        '
        'txtMAHeight
        '
        Me.txtMAHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMAHeight.Location = New System.Drawing.Point(51, 100)
        Me.txtMAHeight.Name = "txtMAHeight"
        Me.txtMAHeight.Size = New System.Drawing.Size(55, 20)
        Me.txtMAHeight.TabIndex = 2
        '
        'GrpAllowance
        '
        Me.GrpAllowance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpAllowance.AutoSize = True
        Me.GrpAllowance.Controls.Add(Me.rbtnManual)
        Me.GrpAllowance.Controls.Add(Me.txtMAWidth)
        Me.GrpAllowance.Controls.Add(Me.rbtnFromLibrary)
        Me.GrpAllowance.Controls.Add(Me.txtMAHeight)
        Me.GrpAllowance.Controls.Add(Me.lblHeight)
        Me.GrpAllowance.Controls.Add(Me.txtMALength)
        Me.GrpAllowance.Controls.Add(Me.lblWidth)
        Me.GrpAllowance.Controls.Add(Me.lblLength)
        Me.GrpAllowance.Location = New System.Drawing.Point(10, 3)
        Me.GrpAllowance.Name = "GrpAllowance"
        Me.GrpAllowance.Size = New System.Drawing.Size(181, 139)
        Me.GrpAllowance.TabIndex = 1
        Me.GrpAllowance.TabStop = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(36, 148)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(116, 148)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.Controls.Add(Me.GrpAllowance)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(201, 182)
        Me.Panel1.TabIndex = 112
        '
        'FMachiningAllowance
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(201, 182)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FMachiningAllowance"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Machining Allowance"
        Me.GrpAllowance.ResumeLayout(False)
        Me.GrpAllowance.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbtnFromLibrary As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnManual As System.Windows.Forms.RadioButton
    Friend WithEvents lblLength As System.Windows.Forms.Label
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents txtMALength As System.Windows.Forms.TextBox
    Friend WithEvents txtMAWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtMAHeight As System.Windows.Forms.TextBox
    Friend WithEvents GrpAllowance As System.Windows.Forms.GroupBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
