<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dlgTimeclock
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgTimeclock))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnClose = New System.Windows.Forms.ToolStripButton()
        Me.sepCopy = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCopy = New System.Windows.Forms.ToolStripDropDownButton()
        Me.miCopyEntries = New System.Windows.Forms.ToolStripMenuItem()
        Me.miCopyEntriesPlus = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepStart = New System.Windows.Forms.ToolStripSeparator()
        Me.btnStart = New System.Windows.Forms.ToolStripButton()
        Me.sepEnd = New System.Windows.Forms.ToolStripSeparator()
        Me.btnEnd = New System.Windows.Forms.ToolStripButton()
        Me.sepTask1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnAdd = New System.Windows.Forms.ToolStripButton()
        Me.sepRemove = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRemove = New System.Windows.Forms.ToolStripButton()
        Me.sepPin = New System.Windows.Forms.ToolStripSeparator()
        Me.btnPin = New System.Windows.Forms.ToolStripButton()
        Me.lstTasks = New System.Windows.Forms.ListBox()
        Me.picBox = New System.Windows.Forms.PictureBox()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.cboTasks = New System.Windows.Forms.ComboBox()
        Me.mnuList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miDeleteEntry = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnTable = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtPick = New System.Windows.Forms.DateTimePicker()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuList.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.White
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnClose, Me.sepCopy, Me.btnCopy, Me.sepStart, Me.btnStart, Me.sepEnd, Me.btnEnd, Me.sepTask1, Me.btnAdd, Me.sepRemove, Me.btnRemove, Me.sepPin, Me.btnPin})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(517, 25)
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
        'sepCopy
        '
        Me.sepCopy.Name = "sepCopy"
        Me.sepCopy.Size = New System.Drawing.Size(6, 25)
        '
        'btnCopy
        '
        Me.btnCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miCopyEntries, Me.miCopyEntriesPlus})
        Me.btnCopy.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopy.ForeColor = System.Drawing.Color.Maroon
        Me.btnCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(90, 22)
        Me.btnCopy.Text = "Copy Entries"
        Me.btnCopy.ToolTipText = "Copy Entries"
        '
        'miCopyEntries
        '
        Me.miCopyEntries.Name = "miCopyEntries"
        Me.miCopyEntries.Size = New System.Drawing.Size(189, 22)
        Me.miCopyEntries.Text = "Entries Only"
        '
        'miCopyEntriesPlus
        '
        Me.miCopyEntriesPlus.Name = "miCopyEntriesPlus"
        Me.miCopyEntriesPlus.Size = New System.Drawing.Size(189, 22)
        Me.miCopyEntriesPlus.Text = "Entries with Headers"
        '
        'sepStart
        '
        Me.sepStart.Name = "sepStart"
        Me.sepStart.Size = New System.Drawing.Size(6, 25)
        '
        'btnStart
        '
        Me.btnStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnStart.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStart.ForeColor = System.Drawing.Color.Green
        Me.btnStart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(71, 22)
        Me.btnStart.Text = "Start Timer"
        '
        'sepEnd
        '
        Me.sepEnd.Name = "sepEnd"
        Me.sepEnd.Size = New System.Drawing.Size(6, 25)
        '
        'btnEnd
        '
        Me.btnEnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnEnd.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnEnd.ForeColor = System.Drawing.Color.Purple
        Me.btnEnd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(68, 22)
        Me.btnEnd.Text = "End Timer"
        '
        'sepTask1
        '
        Me.sepTask1.Name = "sepTask1"
        Me.sepTask1.Size = New System.Drawing.Size(6, 25)
        '
        'btnAdd
        '
        Me.btnAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnAdd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdd.ForeColor = System.Drawing.Color.Blue
        Me.btnAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(61, 22)
        Me.btnAdd.Text = "Add Task"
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
        Me.btnRemove.Size = New System.Drawing.Size(86, 22)
        Me.btnRemove.Text = "Remove Task"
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
        'lstTasks
        '
        Me.lstTasks.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstTasks.BackColor = System.Drawing.Color.White
        Me.lstTasks.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTasks.ForeColor = System.Drawing.Color.Black
        Me.lstTasks.FormattingEnabled = True
        Me.lstTasks.ItemHeight = 15
        Me.lstTasks.Location = New System.Drawing.Point(126, 93)
        Me.lstTasks.Name = "lstTasks"
        Me.lstTasks.Size = New System.Drawing.Size(372, 124)
        Me.lstTasks.TabIndex = 2
        '
        'picBox
        '
        Me.picBox.BackColor = System.Drawing.Color.Transparent
        Me.picBox.BackgroundImage = CType(resources.GetObject("picBox.BackgroundImage"), System.Drawing.Image)
        Me.picBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picBox.Location = New System.Drawing.Point(10, 59)
        Me.picBox.Name = "picBox"
        Me.picBox.Size = New System.Drawing.Size(106, 94)
        Me.picBox.TabIndex = 5
        Me.picBox.TabStop = False
        '
        'lblTime
        '
        Me.lblTime.BackColor = System.Drawing.Color.White
        Me.lblTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTime.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTime.ForeColor = System.Drawing.Color.Red
        Me.lblTime.Location = New System.Drawing.Point(10, 29)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(106, 23)
        Me.lblTime.TabIndex = 5
        Me.lblTime.Text = "00:00:00"
        Me.lblTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboTasks
        '
        Me.cboTasks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTasks.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboTasks.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboTasks.BackColor = System.Drawing.Color.White
        Me.cboTasks.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTasks.ForeColor = System.Drawing.Color.Black
        Me.cboTasks.FormattingEnabled = True
        Me.cboTasks.Location = New System.Drawing.Point(126, 62)
        Me.cboTasks.Name = "cboTasks"
        Me.cboTasks.Size = New System.Drawing.Size(372, 23)
        Me.cboTasks.TabIndex = 1
        '
        'mnuList
        '
        Me.mnuList.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miDeleteEntry})
        Me.mnuList.Name = "mnuList"
        Me.mnuList.ShowImageMargin = False
        Me.mnuList.Size = New System.Drawing.Size(116, 26)
        '
        'miDeleteEntry
        '
        Me.miDeleteEntry.Name = "miDeleteEntry"
        Me.miDeleteEntry.Size = New System.Drawing.Size(115, 22)
        Me.miDeleteEntry.Text = "Delete Entry"
        '
        'btnTable
        '
        Me.btnTable.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnTable.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTable.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTable.Location = New System.Drawing.Point(10, 159)
        Me.btnTable.Name = "btnTable"
        Me.btnTable.Size = New System.Drawing.Size(106, 24)
        Me.btnTable.TabIndex = 3
        Me.btnTable.Text = "All Time Entries"
        Me.btnTable.UseVisualStyleBackColor = False
        '
        'btnExport
        '
        Me.btnExport.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExport.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExport.Location = New System.Drawing.Point(10, 189)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(106, 24)
        Me.btnExport.TabIndex = 4
        Me.btnExport.Text = "Export Entries"
        Me.btnExport.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(123, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 15)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Select Date"
        '
        'dtPick
        '
        Me.dtPick.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtPick.Location = New System.Drawing.Point(199, 32)
        Me.dtPick.Name = "dtPick"
        Me.dtPick.Size = New System.Drawing.Size(299, 21)
        Me.dtPick.TabIndex = 0
        '
        'dlgTimeclock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(517, 237)
        Me.ControlBox = False
        Me.Controls.Add(Me.dtPick)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnTable)
        Me.Controls.Add(Me.cboTasks)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.picBox)
        Me.Controls.Add(Me.lstTasks)
        Me.Controls.Add(Me.ToolStrip1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(533, 276)
        Me.Name = "dlgTimeclock"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Time Clock"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuList.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents btnClose As ToolStripButton
    Friend WithEvents sepStart As ToolStripSeparator
    Friend WithEvents btnAdd As ToolStripButton
    Friend WithEvents sepEnd As ToolStripSeparator
    Friend WithEvents btnStart As ToolStripButton
    Friend WithEvents sepTask1 As ToolStripSeparator
    Friend WithEvents btnEnd As ToolStripButton
    Friend WithEvents sepRemove As ToolStripSeparator
    Friend WithEvents btnRemove As ToolStripButton
    Friend WithEvents sepPin As ToolStripSeparator
    Friend WithEvents btnPin As ToolStripButton
    Friend WithEvents lstTasks As ListBox
    Friend WithEvents picBox As PictureBox
    Friend WithEvents lblTime As Label
    Friend WithEvents cboTasks As ComboBox
    Friend WithEvents mnuList As ContextMenuStrip
    Friend WithEvents miDeleteEntry As ToolStripMenuItem
    Friend WithEvents btnTable As Button
    Friend WithEvents btnExport As Button
    Friend WithEvents sepCopy As ToolStripSeparator
    Friend WithEvents btnCopy As ToolStripDropDownButton
    Friend WithEvents miCopyEntries As ToolStripMenuItem
    Friend WithEvents miCopyEntriesPlus As ToolStripMenuItem
    Friend WithEvents Label1 As Label
    Friend WithEvents dtPick As DateTimePicker
End Class
