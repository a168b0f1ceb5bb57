<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectFace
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
        Me.frameShowPorts = New System.Windows.Forms.GroupBox()
        Me.cmbRotationAngle = New System.Windows.Forms.ComboBox()
        Me.chkFace = New System.Windows.Forms.CheckBox()
        Me.lblDegree = New System.Windows.Forms.Label()
        Me.LblRotationAngle = New System.Windows.Forms.Label()
        Me.lblCavity = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.frameShowPorts.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'frameShowPorts
        '
        Me.frameShowPorts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frameShowPorts.BackColor = System.Drawing.SystemColors.Control
        Me.frameShowPorts.Controls.Add(Me.cmbRotationAngle)
        Me.frameShowPorts.Controls.Add(Me.chkFace)
        Me.frameShowPorts.Controls.Add(Me.lblDegree)
        Me.frameShowPorts.Controls.Add(Me.LblRotationAngle)
        Me.frameShowPorts.Controls.Add(Me.lblCavity)
        Me.frameShowPorts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameShowPorts.Location = New System.Drawing.Point(6, 3)
        Me.frameShowPorts.Name = "frameShowPorts"
        Me.frameShowPorts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameShowPorts.Size = New System.Drawing.Size(199, 59)
        Me.frameShowPorts.TabIndex = 1
        Me.frameShowPorts.TabStop = False
        Me.frameShowPorts.Text = "Select"
        '
        'cmbRotationAngle
        '
        Me.cmbRotationAngle.FormattingEnabled = True
        Me.cmbRotationAngle.Items.AddRange(New Object() {"90", "180", "270"})
        Me.cmbRotationAngle.Location = New System.Drawing.Point(96, 66)
        Me.cmbRotationAngle.Name = "cmbRotationAngle"
        Me.cmbRotationAngle.Size = New System.Drawing.Size(41, 21)
        Me.cmbRotationAngle.TabIndex = 3
        Me.cmbRotationAngle.Text = "90"
        Me.cmbRotationAngle.Visible = False
        '
        'chkFace
        '
        Me.chkFace.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkFace.BackColor = System.Drawing.SystemColors.Control
        Me.chkFace.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.chkFace.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFace.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFace.Image = My.Resources.Resources.chkCavity_low
        Me.chkFace.Location = New System.Drawing.Point(9, 18)
        Me.chkFace.Name = "chkFace"
        Me.chkFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFace.Size = New System.Drawing.Size(30, 30)
        Me.chkFace.TabIndex = 0
        Me.chkFace.TabStop = False
        Me.chkFace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkFace.UseVisualStyleBackColor = True
        '
        'lblDegree
        '
        Me.lblDegree.AutoSize = True
        Me.lblDegree.BackColor = System.Drawing.SystemColors.Control
        Me.lblDegree.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDegree.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDegree.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDegree.Location = New System.Drawing.Point(143, 70)
        Me.lblDegree.Name = "lblDegree"
        Me.lblDegree.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDegree.Size = New System.Drawing.Size(47, 13)
        Me.lblDegree.TabIndex = 4
        Me.lblDegree.Text = "Degrees"
        Me.lblDegree.Visible = False
        '
        'LblRotationAngle
        '
        Me.LblRotationAngle.AutoSize = True
        Me.LblRotationAngle.BackColor = System.Drawing.SystemColors.Control
        Me.LblRotationAngle.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblRotationAngle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblRotationAngle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblRotationAngle.Location = New System.Drawing.Point(12, 70)
        Me.LblRotationAngle.Name = "LblRotationAngle"
        Me.LblRotationAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblRotationAngle.Size = New System.Drawing.Size(77, 13)
        Me.LblRotationAngle.TabIndex = 2
        Me.LblRotationAngle.Text = "Rotation Angle"
        Me.LblRotationAngle.Visible = False
        '
        'lblCavity
        '
        Me.lblCavity.AutoSize = True
        Me.lblCavity.BackColor = System.Drawing.SystemColors.Control
        Me.lblCavity.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCavity.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCavity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCavity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCavity.Location = New System.Drawing.Point(42, 25)
        Me.lblCavity.Name = "lblCavity"
        Me.lblCavity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCavity.Size = New System.Drawing.Size(31, 13)
        Me.lblCavity.TabIndex = 1
        Me.lblCavity.Text = "Face"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(131, 80)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.Controls.Add(Me.cmdCancel)
        Me.Panel1.Controls.Add(Me.frameShowPorts)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(216, 113)
        Me.Panel1.TabIndex = 4
        '
        'frmSelectFace
        '
        Me.AcceptButton = Me.cmdCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(216, 113)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectFace"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Select Face : Stretch Block"
        Me.frameShowPorts.ResumeLayout(False)
        Me.frameShowPorts.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents frameShowPorts As System.Windows.Forms.GroupBox
    Friend WithEvents cmbRotationAngle As System.Windows.Forms.ComboBox
    Public WithEvents chkFace As System.Windows.Forms.CheckBox
    Public WithEvents lblDegree As System.Windows.Forms.Label
    Public WithEvents LblRotationAngle As System.Windows.Forms.Label
    Public WithEvents lblCavity As System.Windows.Forms.Label
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
