<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgMemoEditor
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
    Me.TextBox1 = New System.Windows.Forms.TextBox()
    Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
    Me.btnOK = New System.Windows.Forms.ToolStripButton()
    Me.sepCancel = New System.Windows.Forms.ToolStripSeparator()
    Me.btnCancel = New System.Windows.Forms.ToolStripButton()
    Me.sepBullets = New System.Windows.Forms.ToolStripSeparator()
    Me.btnBullets = New System.Windows.Forms.ToolStripButton()
    Me.sepFont = New System.Windows.Forms.ToolStripSeparator()
    Me.cboFont = New System.Windows.Forms.ToolStripComboBox()
    Me.cboSize = New System.Windows.Forms.ToolStripComboBox()
    Me.sepPrint = New System.Windows.Forms.ToolStripSeparator()
    Me.btnPrint = New System.Windows.Forms.ToolStripButton()
    Me.sepEmail = New System.Windows.Forms.ToolStripSeparator()
    Me.btnEmail = New System.Windows.Forms.ToolStripButton()
    Me.mnuDefaults = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.miDefaultSet = New System.Windows.Forms.ToolStripMenuItem()
    Me.baseSep1 = New System.Windows.Forms.ToolStripSeparator()
    Me.miDefaultClear = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStrip1.SuspendLayout()
    Me.mnuDefaults.SuspendLayout()
    Me.SuspendLayout()
    '
    'TextBox1
    '
    Me.TextBox1.AcceptsReturn = True
    Me.TextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TextBox1.BackColor = System.Drawing.Color.White
    Me.TextBox1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.TextBox1.ForeColor = System.Drawing.Color.Black
    Me.TextBox1.Location = New System.Drawing.Point(12, 28)
    Me.TextBox1.Multiline = True
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    Me.TextBox1.Size = New System.Drawing.Size(539, 220)
    Me.TextBox1.TabIndex = 0
    '
    'ToolStrip1
    '
    Me.ToolStrip1.BackColor = System.Drawing.Color.White
    Me.ToolStrip1.Font = New System.Drawing.Font("Arial", 9.0!)
    Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnOK, Me.sepCancel, Me.btnCancel, Me.sepBullets, Me.btnBullets, Me.sepFont, Me.cboFont, Me.cboSize, Me.sepPrint, Me.btnPrint, Me.sepEmail, Me.btnEmail})
    Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
    Me.ToolStrip1.Name = "ToolStrip1"
    Me.ToolStrip1.Size = New System.Drawing.Size(567, 25)
    Me.ToolStrip1.TabIndex = 6
    Me.ToolStrip1.Text = "ToolStrip1"
    '
    'btnOK
    '
    Me.btnOK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.btnOK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnOK.ForeColor = System.Drawing.Color.Green
    Me.btnOK.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(97, 22)
    Me.btnOK.Text = "Close/Continue"
    '
    'sepCancel
    '
    Me.sepCancel.Name = "sepCancel"
    Me.sepCancel.Size = New System.Drawing.Size(6, 25)
    '
    'btnCancel
    '
    Me.btnCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.btnCancel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnCancel.ForeColor = System.Drawing.Color.Red
    Me.btnCancel.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(50, 22)
    Me.btnCancel.Text = "Cancel"
    '
    'sepBullets
    '
    Me.sepBullets.Name = "sepBullets"
    Me.sepBullets.Size = New System.Drawing.Size(6, 25)
    '
    'btnBullets
    '
    Me.btnBullets.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.btnBullets.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnBullets.ForeColor = System.Drawing.Color.Blue
    Me.btnBullets.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.btnBullets.Name = "btnBullets"
    Me.btnBullets.Size = New System.Drawing.Size(49, 22)
    Me.btnBullets.Text = "Bullets"
    '
    'sepFont
    '
    Me.sepFont.Name = "sepFont"
    Me.sepFont.Size = New System.Drawing.Size(6, 25)
    '
    'cboFont
    '
    Me.cboFont.BackColor = System.Drawing.Color.White
    Me.cboFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboFont.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboFont.ForeColor = System.Drawing.Color.Black
    Me.cboFont.Name = "cboFont"
    Me.cboFont.Size = New System.Drawing.Size(121, 25)
    '
    'cboSize
    '
    Me.cboSize.BackColor = System.Drawing.Color.White
    Me.cboSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboSize.ForeColor = System.Drawing.Color.Black
    Me.cboSize.Name = "cboSize"
    Me.cboSize.Size = New System.Drawing.Size(80, 25)
    '
    'sepPrint
    '
    Me.sepPrint.Name = "sepPrint"
    Me.sepPrint.Size = New System.Drawing.Size(6, 25)
    '
    'btnPrint
    '
    Me.btnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.btnPrint.Font = New System.Drawing.Font("Arial", 9.0!)
    Me.btnPrint.ForeColor = System.Drawing.Color.Purple
    Me.btnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.btnPrint.Name = "btnPrint"
    Me.btnPrint.Size = New System.Drawing.Size(36, 22)
    Me.btnPrint.Text = "Print"
    '
    'sepEmail
    '
    Me.sepEmail.Name = "sepEmail"
    Me.sepEmail.Size = New System.Drawing.Size(6, 25)
    '
    'btnEmail
    '
    Me.btnEmail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.btnEmail.Font = New System.Drawing.Font("Arial", 9.0!)
    Me.btnEmail.ForeColor = System.Drawing.Color.DarkGoldenrod
    Me.btnEmail.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.btnEmail.Name = "btnEmail"
    Me.btnEmail.Size = New System.Drawing.Size(43, 22)
    Me.btnEmail.Text = "Email"
    '
    'mnuDefaults
    '
    Me.mnuDefaults.Font = New System.Drawing.Font("Arial", 9.0!)
    Me.mnuDefaults.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miDefaultSet, Me.baseSep1, Me.miDefaultClear})
    Me.mnuDefaults.Name = "mnuDefaults"
    Me.mnuDefaults.Size = New System.Drawing.Size(180, 54)
    '
    'miDefaultSet
    '
    Me.miDefaultSet.Name = "miDefaultSet"
    Me.miDefaultSet.Size = New System.Drawing.Size(179, 22)
    Me.miDefaultSet.Text = "Set Default Value"
    '
    'baseSep1
    '
    Me.baseSep1.Name = "baseSep1"
    Me.baseSep1.Size = New System.Drawing.Size(176, 6)
    '
    'miDefaultClear
    '
    Me.miDefaultClear.Name = "miDefaultClear"
    Me.miDefaultClear.Size = New System.Drawing.Size(179, 22)
    Me.miDefaultClear.Text = "Clear Default Value"
    '
    'dlgMemoEditor
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.ClientSize = New System.Drawing.Size(567, 268)
    Me.Controls.Add(Me.ToolStrip1)
    Me.Controls.Add(Me.TextBox1)
    Me.DoubleBuffered = True
    Me.Font = New System.Drawing.Font("Arial", 9.0!)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "dlgMemoEditor"
    Me.ShowIcon = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Text Editor"
    Me.ToolStrip1.ResumeLayout(False)
    Me.ToolStrip1.PerformLayout()
    Me.mnuDefaults.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
  Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
  Friend WithEvents btnOK As System.Windows.Forms.ToolStripButton
  Friend WithEvents btnCancel As System.Windows.Forms.ToolStripButton
  Friend WithEvents sepEmail As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents btnEmail As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDefaults As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miDefaultSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents baseSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miDefaultClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents sepCancel As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents sepBullets As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnBullets As System.Windows.Forms.ToolStripButton
    Friend WithEvents cboFont As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents sepFont As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cboSize As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents sepPrint As System.Windows.Forms.ToolStripSeparator
End Class
