<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateChamfer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCreateChamfer))
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtChamferParam2 = New System.Windows.Forms.TextBox()
        Me.txtChamferParam1 = New System.Windows.Forms.TextBox()
        Me.lblChamferParam2 = New System.Windows.Forms.Label()
        Me.lblChamferParam1 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkFace = New System.Windows.Forms.CheckBox()
        Me.chkEdge = New System.Windows.Forms.CheckBox()
        Me.lblFace = New System.Windows.Forms.Label()
        Me.lblEdge = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdD1D2 = New System.Windows.Forms.RadioButton()
        Me.rdDA = New System.Windows.Forms.RadioButton()
        Me.rdDD = New System.Windows.Forms.RadioButton()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtChamferParam2)
        Me.GroupBox4.Controls.Add(Me.txtChamferParam1)
        Me.GroupBox4.Controls.Add(Me.lblChamferParam2)
        Me.GroupBox4.Controls.Add(Me.lblChamferParam1)
        Me.GroupBox4.Location = New System.Drawing.Point(180, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(78, 127)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        '
        'txtChamferParam2
        '
        Me.txtChamferParam2.Location = New System.Drawing.Point(11, 77)
        Me.txtChamferParam2.Name = "txtChamferParam2"
        Me.txtChamferParam2.Size = New System.Drawing.Size(56, 20)
        Me.txtChamferParam2.TabIndex = 3
        '
        'txtChamferParam1
        '
        Me.txtChamferParam1.Location = New System.Drawing.Point(11, 31)
        Me.txtChamferParam1.Name = "txtChamferParam1"
        Me.txtChamferParam1.Size = New System.Drawing.Size(56, 20)
        Me.txtChamferParam1.TabIndex = 1
        '
        'lblChamferParam2
        '
        Me.lblChamferParam2.AutoSize = True
        Me.lblChamferParam2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblChamferParam2.Location = New System.Drawing.Point(8, 59)
        Me.lblChamferParam2.Name = "lblChamferParam2"
        Me.lblChamferParam2.Size = New System.Drawing.Size(34, 13)
        Me.lblChamferParam2.TabIndex = 2
        Me.lblChamferParam2.Text = "Angle"
        '
        'lblChamferParam1
        '
        Me.lblChamferParam1.AutoSize = True
        Me.lblChamferParam1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblChamferParam1.Location = New System.Drawing.Point(8, 15)
        Me.lblChamferParam1.Name = "lblChamferParam1"
        Me.lblChamferParam1.Size = New System.Drawing.Size(49, 13)
        Me.lblChamferParam1.TabIndex = 0
        Me.lblChamferParam1.Text = "Distance"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkFace)
        Me.GroupBox3.Controls.Add(Me.chkEdge)
        Me.GroupBox3.Controls.Add(Me.lblFace)
        Me.GroupBox3.Controls.Add(Me.lblEdge)
        Me.GroupBox3.Location = New System.Drawing.Point(70, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(100, 127)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        '
        'chkFace
        '
        Me.chkFace.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkFace.BackColor = System.Drawing.SystemColors.Control
        Me.chkFace.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.chkFace.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFace.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFace.Image = CType(resources.GetObject("chkFace.Image"), System.Drawing.Image)
        Me.chkFace.Location = New System.Drawing.Point(10, 70)
        Me.chkFace.Name = "chkFace"
        Me.chkFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFace.Size = New System.Drawing.Size(30, 30)
        Me.chkFace.TabIndex = 2
        Me.chkFace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkFace.UseVisualStyleBackColor = True
        '
        'chkEdge
        '
        Me.chkEdge.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkEdge.BackColor = System.Drawing.SystemColors.Control
        Me.chkEdge.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.chkEdge.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkEdge.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEdge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEdge.Image = CType(resources.GetObject("chkEdge.Image"), System.Drawing.Image)
        Me.chkEdge.Location = New System.Drawing.Point(10, 32)
        Me.chkEdge.Name = "chkEdge"
        Me.chkEdge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkEdge.Size = New System.Drawing.Size(30, 30)
        Me.chkEdge.TabIndex = 0
        Me.chkEdge.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkEdge.UseVisualStyleBackColor = True
        '
        'lblFace
        '
        Me.lblFace.AutoSize = True
        Me.lblFace.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFace.Location = New System.Drawing.Point(43, 80)
        Me.lblFace.Name = "lblFace"
        Me.lblFace.Size = New System.Drawing.Size(31, 13)
        Me.lblFace.TabIndex = 3
        Me.lblFace.Text = "Face"
        '
        'lblEdge
        '
        Me.lblEdge.AutoSize = True
        Me.lblEdge.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEdge.Location = New System.Drawing.Point(43, 42)
        Me.lblEdge.Name = "lblEdge"
        Me.lblEdge.Size = New System.Drawing.Size(32, 13)
        Me.lblEdge.TabIndex = 1
        Me.lblEdge.Text = "Edge"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdD1D2)
        Me.GroupBox1.Controls.Add(Me.rdDA)
        Me.GroupBox1.Controls.Add(Me.rdDD)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(50, 127)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'rdD1D2
        '
        Me.rdD1D2.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdD1D2.BackgroundImage = CType(resources.GetObject("rdD1D2.BackgroundImage"), System.Drawing.Image)
        Me.rdD1D2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.rdD1D2.Location = New System.Drawing.Point(10, 86)
        Me.rdD1D2.Name = "rdD1D2"
        Me.rdD1D2.Size = New System.Drawing.Size(30, 30)
        Me.rdD1D2.TabIndex = 2
        Me.rdD1D2.TabStop = True
        Me.ToolTip1.SetToolTip(Me.rdD1D2, "Two Distances")
        Me.rdD1D2.UseVisualStyleBackColor = True
        '
        'rdDA
        '
        Me.rdDA.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdDA.BackgroundImage = CType(resources.GetObject("rdDA.BackgroundImage"), System.Drawing.Image)
        Me.rdDA.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.rdDA.Location = New System.Drawing.Point(10, 51)
        Me.rdDA.Name = "rdDA"
        Me.rdDA.Size = New System.Drawing.Size(30, 30)
        Me.rdDA.TabIndex = 1
        Me.rdDA.TabStop = True
        Me.ToolTip1.SetToolTip(Me.rdDA, "Distance and Angle")
        Me.rdDA.UseVisualStyleBackColor = True
        '
        'rdDD
        '
        Me.rdDD.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdDD.BackgroundImage = CType(resources.GetObject("rdDD.BackgroundImage"), System.Drawing.Image)
        Me.rdDD.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.rdDD.Location = New System.Drawing.Point(10, 16)
        Me.rdDD.Name = "rdDD"
        Me.rdDD.Size = New System.Drawing.Size(30, 30)
        Me.rdDD.TabIndex = 0
        Me.rdDD.TabStop = True
        Me.ToolTip1.SetToolTip(Me.rdDD, "Distance")
        Me.rdDD.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(184, 143)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(104, 143)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmCreateChamfer
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(268, 177)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreateChamfer"
        Me.ShowInTaskbar = False
        Me.Text = "Create Chamfer"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtChamferParam2 As System.Windows.Forms.TextBox
    Friend WithEvents txtChamferParam1 As System.Windows.Forms.TextBox
    Friend WithEvents lblChamferParam2 As System.Windows.Forms.Label
    Friend WithEvents lblChamferParam1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents chkFace As System.Windows.Forms.CheckBox
    Public WithEvents chkEdge As System.Windows.Forms.CheckBox
    Friend WithEvents lblFace As System.Windows.Forms.Label
    Friend WithEvents lblEdge As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents rdDD As System.Windows.Forms.RadioButton
    Friend WithEvents rdD1D2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdDA As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
