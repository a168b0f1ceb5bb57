<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StretchManifold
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
        Me.components = New System.ComponentModel.Container
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblSelectedDim = New System.Windows.Forms.Label
        Me.lblUnit1 = New System.Windows.Forms.Label
        Me.chkSnapXSection = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtFinalDimension = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnCancel.Location = New System.Drawing.Point(87, 61)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnOK.FlatAppearance.BorderSize = 0
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(7, 61)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(0)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblSelectedDim
        '
        Me.lblSelectedDim.AutoSize = True
        Me.lblSelectedDim.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSelectedDim.Location = New System.Drawing.Point(5, 11)
        Me.lblSelectedDim.Name = "lblSelectedDim"
        Me.lblSelectedDim.Size = New System.Drawing.Size(40, 13)
        Me.lblSelectedDim.TabIndex = 0
        Me.lblSelectedDim.Text = "Length"
        '
        'lblUnit1
        '
        Me.lblUnit1.AutoSize = True
        Me.lblUnit1.BackColor = System.Drawing.SystemColors.Control
        Me.lblUnit1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUnit1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblUnit1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnit1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUnit1.Location = New System.Drawing.Point(103, 11)
        Me.lblUnit1.Name = "lblUnit1"
        Me.lblUnit1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUnit1.Size = New System.Drawing.Size(23, 14)
        Me.lblUnit1.TabIndex = 2
        Me.lblUnit1.Text = "mm"
        '
        'chkSnapXSection
        '
        Me.chkSnapXSection.AutoSize = True
        Me.chkSnapXSection.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSnapXSection.Location = New System.Drawing.Point(8, 34)
        Me.chkSnapXSection.Name = "chkSnapXSection"
        Me.chkSnapXSection.Size = New System.Drawing.Size(88, 18)
        Me.chkSnapXSection.TabIndex = 3
        Me.chkSnapXSection.Text = "Snap to Bar"
        Me.chkSnapXSection.UseVisualStyleBackColor = True
        '
        'txtFinalDimension
        '
        Me.txtFinalDimension.Location = New System.Drawing.Point(48, 8)
        Me.txtFinalDimension.Name = "txtFinalDimension"
        Me.txtFinalDimension.Size = New System.Drawing.Size(51, 20)
        Me.txtFinalDimension.TabIndex = 1
        Me.txtFinalDimension.Text = "0"
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.Controls.Add(Me.txtFinalDimension)
        Me.Panel1.Controls.Add(Me.lblSelectedDim)
        Me.Panel1.Controls.Add(Me.chkSnapXSection)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Controls.Add(Me.lblUnit1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(173, 97)
        Me.Panel1.TabIndex = 6
        '
        'StretchManifold
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(173, 97)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StretchManifold"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Stretch Block"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblSelectedDim As System.Windows.Forms.Label
    Public WithEvents lblUnit1 As System.Windows.Forms.Label
    Friend WithEvents chkSnapXSection As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtFinalDimension As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
