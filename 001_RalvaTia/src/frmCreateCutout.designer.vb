<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateCutout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCreateCutout))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtDistanceCut = New System.Windows.Forms.TextBox()
        Me.rdThrough = New System.Windows.Forms.RadioButton()
        Me.rdDist = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtRadius = New System.Windows.Forms.TextBox()
        Me.lblRadius = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.chkRectRounded = New System.Windows.Forms.CheckBox()
        Me.chkRect = New System.Windows.Forms.CheckBox()
        Me.txtWidth = New System.Windows.Forms.TextBox()
        Me.txtLength = New System.Windows.Forms.TextBox()
        Me.lblCutoutParam2 = New System.Windows.Forms.Label()
        Me.lblCutoutParam1 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.chkDir1 = New System.Windows.Forms.CheckBox()
        Me.lblDir2R = New System.Windows.Forms.Label()
        Me.lblDir1R = New System.Windows.Forms.Label()
        Me.chkDir2 = New System.Windows.Forms.CheckBox()
        Me.txtDist2 = New System.Windows.Forms.TextBox()
        Me.lblDist2 = New System.Windows.Forms.Label()
        Me.txtDist1 = New System.Windows.Forms.TextBox()
        Me.lblDist1 = New System.Windows.Forms.Label()
        Me.chkSelectFace = New System.Windows.Forms.CheckBox()
        Me.lblFaceR = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.FrmScroll = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.FrmScroll.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtDistanceCut)
        Me.GroupBox2.Controls.Add(Me.rdThrough)
        Me.GroupBox2.Controls.Add(Me.rdDist)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 182)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(387, 51)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Extent"
        '
        'txtDistanceCut
        '
        Me.txtDistanceCut.Enabled = False
        Me.txtDistanceCut.Location = New System.Drawing.Point(65, 19)
        Me.txtDistanceCut.Name = "txtDistanceCut"
        Me.txtDistanceCut.Size = New System.Drawing.Size(50, 20)
        Me.txtDistanceCut.TabIndex = 2
        Me.txtDistanceCut.Text = "0"
        '
        'rdThrough
        '
        Me.rdThrough.AutoSize = True
        Me.rdThrough.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdThrough.Location = New System.Drawing.Point(241, 20)
        Me.rdThrough.Name = "rdThrough"
        Me.rdThrough.Size = New System.Drawing.Size(85, 18)
        Me.rdThrough.TabIndex = 0
        Me.rdThrough.TabStop = True
        Me.rdThrough.Text = "Through All"
        Me.rdThrough.UseVisualStyleBackColor = True
        '
        'rdDist
        '
        Me.rdDist.AutoSize = True
        Me.rdDist.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdDist.Location = New System.Drawing.Point(10, 20)
        Me.rdDist.Name = "rdDist"
        Me.rdDist.Size = New System.Drawing.Size(60, 18)
        Me.rdDist.TabIndex = 1
        Me.rdDist.TabStop = True
        Me.rdDist.Text = "Depth"
        Me.rdDist.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtRadius)
        Me.GroupBox5.Controls.Add(Me.lblRadius)
        Me.GroupBox5.Controls.Add(Me.GroupBox7)
        Me.GroupBox5.Controls.Add(Me.txtWidth)
        Me.GroupBox5.Controls.Add(Me.txtLength)
        Me.GroupBox5.Controls.Add(Me.lblCutoutParam2)
        Me.GroupBox5.Controls.Add(Me.lblCutoutParam1)
        Me.GroupBox5.Location = New System.Drawing.Point(251, 8)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(146, 167)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Type && Size"
        '
        'txtRadius
        '
        Me.txtRadius.Location = New System.Drawing.Point(85, 132)
        Me.txtRadius.Name = "txtRadius"
        Me.txtRadius.Size = New System.Drawing.Size(50, 20)
        Me.txtRadius.TabIndex = 6
        Me.txtRadius.Text = "0"
        '
        'lblRadius
        '
        Me.lblRadius.AutoSize = True
        Me.lblRadius.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRadius.Location = New System.Drawing.Point(8, 137)
        Me.lblRadius.Name = "lblRadius"
        Me.lblRadius.Size = New System.Drawing.Size(74, 13)
        Me.lblRadius.TabIndex = 5
        Me.lblRadius.Text = "Corner Radius"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.chkRectRounded)
        Me.GroupBox7.Controls.Add(Me.chkRect)
        Me.GroupBox7.Location = New System.Drawing.Point(10, 13)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(125, 59)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        '
        'chkRectRounded
        '
        Me.chkRectRounded.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkRectRounded.BackColor = System.Drawing.SystemColors.Control
        Me.chkRectRounded.BackgroundImage = My.Resources.RectOption2
        Me.chkRectRounded.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.chkRectRounded.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRectRounded.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRectRounded.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRectRounded.Location = New System.Drawing.Point(64, 16)
        Me.chkRectRounded.Name = "chkRectRounded"
        Me.chkRectRounded.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRectRounded.Size = New System.Drawing.Size(48, 32)
        Me.chkRectRounded.TabIndex = 1
        Me.chkRectRounded.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.chkRectRounded, "Rounded Rectangle")
        Me.chkRectRounded.UseVisualStyleBackColor = True
        '
        'chkRect
        '
        Me.chkRect.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkRect.BackColor = System.Drawing.SystemColors.Control
        Me.chkRect.BackgroundImage = CType(resources.GetObject("chkRect.BackgroundImage"), System.Drawing.Image)
        Me.chkRect.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.chkRect.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRect.Location = New System.Drawing.Point(13, 16)
        Me.chkRect.Name = "chkRect"
        Me.chkRect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRect.Size = New System.Drawing.Size(48, 32)
        Me.chkRect.TabIndex = 0
        Me.chkRect.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.chkRect, "Rectangle")
        Me.chkRect.UseVisualStyleBackColor = True
        '
        'txtWidth
        '
        Me.txtWidth.Location = New System.Drawing.Point(85, 105)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(50, 20)
        Me.txtWidth.TabIndex = 4
        Me.txtWidth.Text = "0"
        '
        'txtLength
        '
        Me.txtLength.Location = New System.Drawing.Point(85, 78)
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(50, 20)
        Me.txtLength.TabIndex = 2
        Me.txtLength.Text = "0"
        '
        'lblCutoutParam2
        '
        Me.lblCutoutParam2.AutoSize = True
        Me.lblCutoutParam2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCutoutParam2.Location = New System.Drawing.Point(7, 109)
        Me.lblCutoutParam2.Name = "lblCutoutParam2"
        Me.lblCutoutParam2.Size = New System.Drawing.Size(35, 13)
        Me.lblCutoutParam2.TabIndex = 3
        Me.lblCutoutParam2.Text = "Width"
        '
        'lblCutoutParam1
        '
        Me.lblCutoutParam1.AutoSize = True
        Me.lblCutoutParam1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCutoutParam1.Location = New System.Drawing.Point(7, 81)
        Me.lblCutoutParam1.Name = "lblCutoutParam1"
        Me.lblCutoutParam1.Size = New System.Drawing.Size(40, 13)
        Me.lblCutoutParam1.TabIndex = 1
        Me.lblCutoutParam1.Text = "Length"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.chkDir1)
        Me.GroupBox6.Controls.Add(Me.lblDir2R)
        Me.GroupBox6.Controls.Add(Me.lblDir1R)
        Me.GroupBox6.Controls.Add(Me.chkDir2)
        Me.GroupBox6.Location = New System.Drawing.Point(10, 117)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(230, 58)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Change Reference"
        '
        'chkDir1
        '
        Me.chkDir1.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkDir1.BackColor = System.Drawing.SystemColors.Control
        Me.chkDir1.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDir1.Enabled = False
        Me.chkDir1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDir1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDir1.Image = CType(resources.GetObject("chkDir1.Image"), System.Drawing.Image)
        Me.chkDir1.Location = New System.Drawing.Point(9, 18)
        Me.chkDir1.Name = "chkDir1"
        Me.chkDir1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDir1.Size = New System.Drawing.Size(30, 30)
        Me.chkDir1.TabIndex = 0
        Me.chkDir1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkDir1.UseVisualStyleBackColor = True
        '
        'lblDir2R
        '
        Me.lblDir2R.AutoSize = True
        Me.lblDir2R.Enabled = False
        Me.lblDir2R.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDir2R.Location = New System.Drawing.Point(187, 24)
        Me.lblDir2R.Name = "lblDir2R"
        Me.lblDir2R.Size = New System.Drawing.Size(36, 13)
        Me.lblDir2R.TabIndex = 3
        Me.lblDir2R.Text = "Y-Axis"
        '
        'lblDir1R
        '
        Me.lblDir1R.AutoSize = True
        Me.lblDir1R.Enabled = False
        Me.lblDir1R.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDir1R.Location = New System.Drawing.Point(43, 25)
        Me.lblDir1R.Name = "lblDir1R"
        Me.lblDir1R.Size = New System.Drawing.Size(36, 13)
        Me.lblDir1R.TabIndex = 1
        Me.lblDir1R.Text = "X-Axis"
        '
        'chkDir2
        '
        Me.chkDir2.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkDir2.BackColor = System.Drawing.SystemColors.Control
        Me.chkDir2.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDir2.Enabled = False
        Me.chkDir2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDir2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDir2.Image = CType(resources.GetObject("chkDir2.Image"), System.Drawing.Image)
        Me.chkDir2.Location = New System.Drawing.Point(153, 17)
        Me.chkDir2.Name = "chkDir2"
        Me.chkDir2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDir2.Size = New System.Drawing.Size(30, 30)
        Me.chkDir2.TabIndex = 2
        Me.chkDir2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkDir2.UseVisualStyleBackColor = True
        '
        'txtDist2
        '
        Me.txtDist2.Enabled = False
        Me.txtDist2.Location = New System.Drawing.Point(84, 46)
        Me.txtDist2.Name = "txtDist2"
        Me.txtDist2.Size = New System.Drawing.Size(50, 20)
        Me.txtDist2.TabIndex = 3
        Me.txtDist2.Text = "0"
        '
        'lblDist2
        '
        Me.lblDist2.AutoSize = True
        Me.lblDist2.Enabled = False
        Me.lblDist2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDist2.Location = New System.Drawing.Point(67, 49)
        Me.lblDist2.Name = "lblDist2"
        Me.lblDist2.Size = New System.Drawing.Size(14, 13)
        Me.lblDist2.TabIndex = 2
        Me.lblDist2.Text = "Y"
        '
        'txtDist1
        '
        Me.txtDist1.Enabled = False
        Me.txtDist1.Location = New System.Drawing.Point(84, 16)
        Me.txtDist1.Name = "txtDist1"
        Me.txtDist1.Size = New System.Drawing.Size(50, 20)
        Me.txtDist1.TabIndex = 1
        Me.txtDist1.Text = "0"
        '
        'lblDist1
        '
        Me.lblDist1.AutoSize = True
        Me.lblDist1.Enabled = False
        Me.lblDist1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDist1.Location = New System.Drawing.Point(67, 19)
        Me.lblDist1.Name = "lblDist1"
        Me.lblDist1.Size = New System.Drawing.Size(14, 13)
        Me.lblDist1.TabIndex = 0
        Me.lblDist1.Text = "X"
        '
        'chkSelectFace
        '
        Me.chkSelectFace.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkSelectFace.BackColor = System.Drawing.SystemColors.Control
        Me.chkSelectFace.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSelectFace.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSelectFace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSelectFace.Image = CType(resources.GetObject("chkSelectFace.Image"), System.Drawing.Image)
        Me.chkSelectFace.Location = New System.Drawing.Point(9, 39)
        Me.chkSelectFace.Name = "chkSelectFace"
        Me.chkSelectFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSelectFace.Size = New System.Drawing.Size(30, 30)
        Me.chkSelectFace.TabIndex = 0
        Me.chkSelectFace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkSelectFace.UseVisualStyleBackColor = True
        '
        'lblFaceR
        '
        Me.lblFaceR.AutoSize = True
        Me.lblFaceR.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFaceR.Location = New System.Drawing.Point(42, 46)
        Me.lblFaceR.Name = "lblFaceR"
        Me.lblFaceR.Size = New System.Drawing.Size(31, 13)
        Me.lblFaceR.TabIndex = 1
        Me.lblFaceR.Text = "Face"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(323, 245)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(243, 245)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'FrmScroll
        '
        Me.FrmScroll.BackColor = System.Drawing.SystemColors.Control
        Me.FrmScroll.Controls.Add(Me.PictureBox1)
        Me.FrmScroll.Controls.Add(Me.lblDist2)
        Me.FrmScroll.Controls.Add(Me.txtDist2)
        Me.FrmScroll.Controls.Add(Me.txtDist1)
        Me.FrmScroll.Controls.Add(Me.lblDist1)
        Me.FrmScroll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrmScroll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrmScroll.Location = New System.Drawing.Point(79, 13)
        Me.FrmScroll.Name = "FrmScroll"
        Me.FrmScroll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrmScroll.Size = New System.Drawing.Size(145, 77)
        Me.FrmScroll.TabIndex = 2
        Me.FrmScroll.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.BackgroundImage = My.Resources.PictureBox1
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PictureBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PictureBox1.Location = New System.Drawing.Point(6, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PictureBox1.Size = New System.Drawing.Size(56, 58)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 42
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.FrmScroll)
        Me.GroupBox1.Controls.Add(Me.lblFaceR)
        Me.GroupBox1.Controls.Add(Me.chkSelectFace)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(235, 102)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Face And Location"
        '
        'frmCreateCutout
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(407, 279)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox6)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreateCutout"
        Me.ShowInTaskbar = False
        Me.Text = "Create Cutout"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.FrmScroll.ResumeLayout(False)
        Me.FrmScroll.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblRadius As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDistanceCut As System.Windows.Forms.TextBox
    Friend WithEvents rdThrough As System.Windows.Forms.RadioButton
    Friend WithEvents rdDist As System.Windows.Forms.RadioButton
    Friend WithEvents txtRadius As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents lblCutoutParam2 As System.Windows.Forms.Label
    Friend WithEvents lblCutoutParam1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Public WithEvents chkDir1 As System.Windows.Forms.CheckBox
    Public WithEvents chkSelectFace As System.Windows.Forms.CheckBox
    Friend WithEvents lblDir2R As System.Windows.Forms.Label
    Public WithEvents chkDir2 As System.Windows.Forms.CheckBox
    Friend WithEvents lblDir1R As System.Windows.Forms.Label
    Friend WithEvents lblFaceR As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Public WithEvents chkRectRounded As System.Windows.Forms.CheckBox
    Public WithEvents chkRect As System.Windows.Forms.CheckBox
    Friend WithEvents txtDist1 As System.Windows.Forms.TextBox
    Friend WithEvents lblDist1 As System.Windows.Forms.Label
    Friend WithEvents txtDist2 As System.Windows.Forms.TextBox
    Friend WithEvents lblDist2 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents FrmScroll As System.Windows.Forms.GroupBox
    Public WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
