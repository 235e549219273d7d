<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgLinks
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgLinks))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnClose = New System.Windows.Forms.ToolStripButton()
        Me.sepStart = New System.Windows.Forms.ToolStripSeparator()
        Me.btnNew = New System.Windows.Forms.ToolStripButton()
        Me.sepEdit = New System.Windows.Forms.ToolStripSeparator()
        Me.btnEdit = New System.Windows.Forms.ToolStripButton()
        Me.sepDelete = New System.Windows.Forms.ToolStripSeparator()
        Me.btnDelete = New System.Windows.Forms.ToolStripButton()
        Me.sepPin = New System.Windows.Forms.ToolStripSeparator()
        Me.btnPin = New System.Windows.Forms.ToolStripButton()
        Me.lstLinks = New System.Windows.Forms.ListBox()
        Me.lblLoginName = New System.Windows.Forms.Label()
        Me.mnuList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miCopyPwd = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepName = New System.Windows.Forms.ToolStripSeparator()
        Me.miCopyName = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1.SuspendLayout()
        Me.mnuList.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.White
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnClose, Me.sepStart, Me.btnNew, Me.sepEdit, Me.btnEdit, Me.sepDelete, Me.btnDelete, Me.sepPin, Me.btnPin})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(279, 25)
        Me.ToolStrip1.TabIndex = 0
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
        'sepStart
        '
        Me.sepStart.Name = "sepStart"
        Me.sepStart.Size = New System.Drawing.Size(6, 25)
        '
        'btnNew
        '
        Me.btnNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnNew.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNew.ForeColor = System.Drawing.Color.Green
        Me.btnNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(36, 22)
        Me.btnNew.Text = "New"
        '
        'sepEdit
        '
        Me.sepEdit.Name = "sepEdit"
        Me.sepEdit.Size = New System.Drawing.Size(6, 25)
        '
        'btnEdit
        '
        Me.btnEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnEdit.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEdit.ForeColor = System.Drawing.Color.Blue
        Me.btnEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(32, 22)
        Me.btnEdit.Text = "Edit"
        '
        'sepDelete
        '
        Me.sepDelete.Name = "sepDelete"
        Me.sepDelete.Size = New System.Drawing.Size(6, 25)
        '
        'btnDelete
        '
        Me.btnDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnDelete.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnDelete.ForeColor = System.Drawing.Color.Red
        Me.btnDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(47, 22)
        Me.btnDelete.Text = "Delete"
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
        'lstLinks
        '
        Me.lstLinks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstLinks.BackColor = System.Drawing.Color.White
        Me.lstLinks.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLinks.ForeColor = System.Drawing.Color.Black
        Me.lstLinks.FormattingEnabled = True
        Me.lstLinks.ItemHeight = 15
        Me.lstLinks.Location = New System.Drawing.Point(12, 57)
        Me.lstLinks.Name = "lstLinks"
        Me.lstLinks.Size = New System.Drawing.Size(255, 214)
        Me.lstLinks.TabIndex = 1
        '
        'lblLoginName
        '
        Me.lblLoginName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblLoginName.AutoSize = True
        Me.lblLoginName.BackColor = System.Drawing.Color.Transparent
        Me.lblLoginName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoginName.ForeColor = System.Drawing.Color.Black
        Me.lblLoginName.Location = New System.Drawing.Point(12, 36)
        Me.lblLoginName.Name = "lblLoginName"
        Me.lblLoginName.Size = New System.Drawing.Size(78, 15)
        Me.lblLoginName.TabIndex = 3
        Me.lblLoginName.Text = "Login Name:"
        '
        'mnuList
        '
        Me.mnuList.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miCopyPwd, Me.sepName, Me.miCopyName})
        Me.mnuList.Name = "mnuList"
        Me.mnuList.ShowImageMargin = False
        Me.mnuList.Size = New System.Drawing.Size(149, 54)
        '
        'miCopyPwd
        '
        Me.miCopyPwd.Name = "miCopyPwd"
        Me.miCopyPwd.Size = New System.Drawing.Size(148, 22)
        Me.miCopyPwd.Text = "Copy Password"
        '
        'sepName
        '
        Me.sepName.Name = "sepName"
        Me.sepName.Size = New System.Drawing.Size(145, 6)
        '
        'miCopyName
        '
        Me.miCopyName.Name = "miCopyName"
        Me.miCopyName.Size = New System.Drawing.Size(148, 22)
        Me.miCopyName.Text = "Copy Login Name"
        '
        'dlgLinks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(279, 283)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblLoginName)
        Me.Controls.Add(Me.lstLinks)
        Me.Controls.Add(Me.ToolStrip1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(295, 299)
        Me.Name = "dlgLinks"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Web Links"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.mnuList.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents sepStart As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents sepDelete As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents sepPin As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnPin As System.Windows.Forms.ToolStripButton
    Friend WithEvents lstLinks As System.Windows.Forms.ListBox
    Friend WithEvents lblLoginName As System.Windows.Forms.Label
    Friend WithEvents btnEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents sepEdit As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miCopyPwd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepName As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miCopyName As System.Windows.Forms.ToolStripMenuItem
End Class
