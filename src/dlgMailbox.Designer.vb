<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgMailbox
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgMailbox))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuFile = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnClose = New System.Windows.Forms.ToolStripButton()
        Me.sepAdd = New System.Windows.Forms.ToolStripSeparator()
        Me.btnAdd = New System.Windows.Forms.ToolStripButton()
        Me.sepOpen = New System.Windows.Forms.ToolStripSeparator()
        Me.btnOpen = New System.Windows.Forms.ToolStripButton()
        Me.sepSave = New System.Windows.Forms.ToolStripSeparator()
        Me.btnSave = New System.Windows.Forms.ToolStripButton()
        Me.sepEmail = New System.Windows.Forms.ToolStripSeparator()
        Me.btnEmail = New System.Windows.Forms.ToolStripButton()
        Me.sepRemove = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRemove = New System.Windows.Forms.ToolStripButton()
        Me.sepClear = New System.Windows.Forms.ToolStripSeparator()
        Me.btnClear = New System.Windows.Forms.ToolStripButton()
        Me.sepPin = New System.Windows.Forms.ToolStripSeparator()
        Me.btnPin = New System.Windows.Forms.ToolStripButton()
        Me.lstFiles = New System.Windows.Forms.ListBox()
        Me.picBox = New System.Windows.Forms.PictureBox()
        Me.mnuFile.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnuFile
        '
        Me.mnuFile.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuFile.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.mnuFile.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miRename})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.ShowImageMargin = False
        Me.mnuFile.Size = New System.Drawing.Size(121, 26)
        '
        'miRename
        '
        Me.miRename.Name = "miRename"
        Me.miRename.Size = New System.Drawing.Size(120, 22)
        Me.miRename.Text = "Rename File"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.White
        Me.ToolStrip1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnClose, Me.sepAdd, Me.btnAdd, Me.sepOpen, Me.btnOpen, Me.sepSave, Me.btnSave, Me.sepEmail, Me.btnEmail, Me.sepRemove, Me.btnRemove, Me.sepClear, Me.btnClear, Me.sepPin, Me.btnPin})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(434, 25)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnClose
        '
        Me.btnClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnClose.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.Green
        Me.btnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(44, 22)
        Me.btnClose.Text = "Close"
        '
        'sepAdd
        '
        Me.sepAdd.Name = "sepAdd"
        Me.sepAdd.Size = New System.Drawing.Size(6, 25)
        '
        'btnAdd
        '
        Me.btnAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnAdd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdd.ForeColor = System.Drawing.Color.Blue
        Me.btnAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(32, 22)
        Me.btnAdd.Text = "Add"
        '
        'sepOpen
        '
        Me.sepOpen.Name = "sepOpen"
        Me.sepOpen.Size = New System.Drawing.Size(6, 25)
        '
        'btnOpen
        '
        Me.btnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnOpen.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpen.ForeColor = System.Drawing.Color.Purple
        Me.btnOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(41, 22)
        Me.btnOpen.Text = "Open"
        '
        'sepSave
        '
        Me.sepSave.Name = "sepSave"
        Me.sepSave.Size = New System.Drawing.Size(6, 25)
        '
        'btnSave
        '
        Me.btnSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnSave.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Green
        Me.btnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(38, 22)
        Me.btnSave.Text = "Save"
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
        Me.btnEmail.ForeColor = System.Drawing.Color.DarkMagenta
        Me.btnEmail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEmail.Name = "btnEmail"
        Me.btnEmail.Size = New System.Drawing.Size(43, 22)
        Me.btnEmail.Text = "Email"
        '
        'sepRemove
        '
        Me.sepRemove.Name = "sepRemove"
        Me.sepRemove.Size = New System.Drawing.Size(6, 25)
        '
        'btnRemove
        '
        Me.btnRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnRemove.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnRemove.ForeColor = System.Drawing.Color.Red
        Me.btnRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(57, 22)
        Me.btnRemove.Text = "Remove"
        '
        'sepClear
        '
        Me.sepClear.Name = "sepClear"
        Me.sepClear.Size = New System.Drawing.Size(6, 25)
        '
        'btnClear
        '
        Me.btnClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnClear.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnClear.ForeColor = System.Drawing.Color.Black
        Me.btnClear.Image = CType(resources.GetObject("btnClear.Image"), System.Drawing.Image)
        Me.btnClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(64, 22)
        Me.btnClear.Text = "Clear List"
        '
        'sepPin
        '
        Me.sepPin.Name = "sepPin"
        Me.sepPin.Size = New System.Drawing.Size(6, 25)
        '
        'btnPin
        '
        Me.btnPin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnPin.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnPin.ForeColor = System.Drawing.Color.Blue
        Me.btnPin.Image = CType(resources.GetObject("btnPin.Image"), System.Drawing.Image)
        Me.btnPin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPin.Name = "btnPin"
        Me.btnPin.Size = New System.Drawing.Size(29, 22)
        Me.btnPin.Text = "Pin"
        '
        'lstFiles
        '
        Me.lstFiles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstFiles.BackColor = System.Drawing.Color.White
        Me.lstFiles.ForeColor = System.Drawing.Color.Black
        Me.lstFiles.FormattingEnabled = True
        Me.lstFiles.ItemHeight = 15
        Me.lstFiles.Location = New System.Drawing.Point(129, 33)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.Size = New System.Drawing.Size(289, 154)
        Me.lstFiles.TabIndex = 3
        '
        'picBox
        '
        Me.picBox.BackColor = System.Drawing.Color.Transparent
        Me.picBox.BackgroundImage = CType(resources.GetObject("picBox.BackgroundImage"), System.Drawing.Image)
        Me.picBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picBox.Location = New System.Drawing.Point(0, 28)
        Me.picBox.Name = "picBox"
        Me.picBox.Size = New System.Drawing.Size(127, 156)
        Me.picBox.TabIndex = 4
        Me.picBox.TabStop = False
        '
        'dlgMailbox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(434, 202)
        Me.Controls.Add(Me.picBox)
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.ToolStrip1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(450, 241)
        Me.Name = "dlgMailbox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Mailbox"
        Me.mnuFile.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents mnuFile As ContextMenuStrip
    Friend WithEvents miRename As ToolStripMenuItem
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents btnClose As ToolStripButton
    Friend WithEvents sepAdd As ToolStripSeparator
    Friend WithEvents btnAdd As ToolStripButton
    Friend WithEvents sepOpen As ToolStripSeparator
    Friend WithEvents btnOpen As ToolStripButton
    Friend WithEvents sepSave As ToolStripSeparator
    Friend WithEvents btnSave As ToolStripButton
    Friend WithEvents sepEmail As ToolStripSeparator
    Friend WithEvents btnEmail As ToolStripButton
    Friend WithEvents sepRemove As ToolStripSeparator
    Friend WithEvents btnRemove As ToolStripButton
    Friend WithEvents sepClear As ToolStripSeparator
    Friend WithEvents btnClear As ToolStripButton
    Friend WithEvents sepPin As ToolStripSeparator
    Friend WithEvents btnPin As ToolStripButton
    Friend WithEvents lstFiles As ListBox
    Friend WithEvents picBox As PictureBox
End Class
