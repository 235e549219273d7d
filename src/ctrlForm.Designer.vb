<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlForm
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlForm))
        Me.pnlForm = New System.Windows.Forms.Panel()
        Me.picArrowUp = New System.Windows.Forms.PictureBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnOK = New System.Windows.Forms.ToolStripButton()
        Me.btnCollapse = New System.Windows.Forms.ToolStripButton()
        Me.sepCollapse = New System.Windows.Forms.ToolStripSeparator()
        Me.btnExpand = New System.Windows.Forms.ToolStripButton()
        Me.sepCancel = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCancel = New System.Windows.Forms.ToolStripButton()
        Me.picArrowDown = New System.Windows.Forms.PictureBox()
        Me.pnlForm.SuspendLayout()
        CType(Me.picArrowUp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.picArrowDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlForm
        '
        Me.pnlForm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlForm.AutoScroll = True
        Me.pnlForm.AutoScrollMargin = New System.Drawing.Size(24, 24)
        Me.pnlForm.BackColor = System.Drawing.Color.White
        Me.pnlForm.Controls.Add(Me.picArrowUp)
        Me.pnlForm.ForeColor = System.Drawing.Color.Black
        Me.pnlForm.Location = New System.Drawing.Point(3, 30)
        Me.pnlForm.Name = "pnlForm"
        Me.pnlForm.Size = New System.Drawing.Size(278, 209)
        Me.pnlForm.TabIndex = 1
        '
        'picArrowUp
        '
        Me.picArrowUp.BackgroundImage = CType(resources.GetObject("picArrowUp.BackgroundImage"), System.Drawing.Image)
        Me.picArrowUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picArrowUp.Location = New System.Drawing.Point(142, 0)
        Me.picArrowUp.Name = "picArrowUp"
        Me.picArrowUp.Size = New System.Drawing.Size(29, 26)
        Me.picArrowUp.TabIndex = 0
        Me.picArrowUp.TabStop = False
        Me.picArrowUp.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnOK, Me.btnCollapse, Me.sepCollapse, Me.btnExpand, Me.sepCancel, Me.btnCancel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(284, 25)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnOK
        '
        Me.btnOK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnOK.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnOK.ForeColor = System.Drawing.Color.Green
        Me.btnOK.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(61, 22)
        Me.btnOK.Text = "Continue"
        '
        'btnCollapse
        '
        Me.btnCollapse.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnCollapse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCollapse.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnCollapse.Image = CType(resources.GetObject("btnCollapse.Image"), System.Drawing.Image)
        Me.btnCollapse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCollapse.Name = "btnCollapse"
        Me.btnCollapse.Size = New System.Drawing.Size(23, 22)
        Me.btnCollapse.ToolTipText = "Collapse All"
        '
        'sepCollapse
        '
        Me.sepCollapse.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.sepCollapse.Name = "sepCollapse"
        Me.sepCollapse.Size = New System.Drawing.Size(6, 25)
        '
        'btnExpand
        '
        Me.btnExpand.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnExpand.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnExpand.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnExpand.Image = CType(resources.GetObject("btnExpand.Image"), System.Drawing.Image)
        Me.btnExpand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(23, 22)
        Me.btnExpand.ToolTipText = "Expand All"
        '
        'sepCancel
        '
        Me.sepCancel.Name = "sepCancel"
        Me.sepCancel.Size = New System.Drawing.Size(6, 25)
        '
        'btnCancel
        '
        Me.btnCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnCancel.ForeColor = System.Drawing.Color.Red
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(50, 22)
        Me.btnCancel.Text = "Cancel"
        '
        'picArrowDown
        '
        Me.picArrowDown.BackgroundImage = CType(resources.GetObject("picArrowDown.BackgroundImage"), System.Drawing.Image)
        Me.picArrowDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picArrowDown.Location = New System.Drawing.Point(180, 30)
        Me.picArrowDown.Name = "picArrowDown"
        Me.picArrowDown.Size = New System.Drawing.Size(25, 26)
        Me.picArrowDown.TabIndex = 3
        Me.picArrowDown.TabStop = False
        Me.picArrowDown.Visible = False
        '
        'ctrlForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.picArrowDown)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.pnlForm)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "ctrlForm"
        Me.Size = New System.Drawing.Size(284, 242)
        Me.pnlForm.ResumeLayout(False)
        CType(Me.picArrowUp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.picArrowDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlForm As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnOK As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCollapse As System.Windows.Forms.ToolStripButton
    Friend WithEvents sepCollapse As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnExpand As System.Windows.Forms.ToolStripButton
    Friend WithEvents picArrowUp As System.Windows.Forms.PictureBox
    Friend WithEvents picArrowDown As System.Windows.Forms.PictureBox
    Friend WithEvents sepCancel As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnCancel As System.Windows.Forms.ToolStripButton

End Class
