<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlTreeview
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlTreeview))
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.btnExpand = New System.Windows.Forms.PictureBox()
        Me.btnCollapse = New System.Windows.Forms.PictureBox()
        Me.btnRefresh = New System.Windows.Forms.PictureBox()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnColors = New System.Windows.Forms.PictureBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblDrop = New System.Windows.Forms.Label()
        Me.mnuNode1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miN1AddMultDoc = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepImage1 = New System.Windows.Forms.ToolStripSeparator()
        Me.miClipboard = New System.Windows.Forms.ToolStripMenuItem()
        Me.miClipBrdImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.miClipBrdText = New System.Windows.Forms.ToolStripMenuItem()
        Me.miClipBrdFiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.miAddOutlookMsg = New System.Windows.Forms.ToolStripMenuItem()
        Me.miN1OpenMsg = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepFile1 = New System.Windows.Forms.ToolStripSeparator()
        Me.miUpdateCategory = New System.Windows.Forms.ToolStripMenuItem()
        Me.miUpdateDesc = New System.Windows.Forms.ToolStripMenuItem()
        Me.miN1EditDoc = New System.Windows.Forms.ToolStripMenuItem()
        Me.miN1CopyDoc = New System.Windows.Forms.ToolStripMenuItem()
        Me.miN1MoveCats = New System.Windows.Forms.ToolStripMenuItem()
        Me.miN1RemoveDoc = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepFile2 = New System.Windows.Forms.ToolStripSeparator()
        Me.miN1EmailDoc = New System.Windows.Forms.ToolStripMenuItem()
        Me.miN1Mailbox = New System.Windows.Forms.ToolStripMenuItem()
        Me.miFileLocation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuColors = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miClrBase = New System.Windows.Forms.ToolStripMenuItem()
        Me.miClrCat = New System.Windows.Forms.ToolStripMenuItem()
        Me.miClrDoc = New System.Windows.Forms.ToolStripMenuItem()
        Me.miClrDesc = New System.Windows.Forms.ToolStripMenuItem()
        Me.sepDocColors = New System.Windows.Forms.ToolStripSeparator()
        Me.miDocColors = New System.Windows.Forms.ToolStripMenuItem()
        Me.cboBase = New System.Windows.Forms.ComboBox()
        Me.btnBase = New System.Windows.Forms.PictureBox()
        Me.mnuBase = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miBaseNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.miBaseEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.miBaseCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.miBaseDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkNewCat = New System.Windows.Forms.CheckBox()
        CType(Me.btnExpand, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCollapse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.btnColors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuNode1.SuspendLayout()
        Me.mnuColors.SuspendLayout()
        CType(Me.btnBase, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuBase.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.AllowDrop = True
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.BackColor = System.Drawing.Color.White
        Me.TreeView1.ForeColor = System.Drawing.Color.Black
        Me.TreeView1.FullRowSelect = True
        Me.TreeView1.Location = New System.Drawing.Point(3, 75)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(569, 247)
        Me.TreeView1.TabIndex = 0
        '
        'btnExpand
        '
        Me.btnExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExpand.BackgroundImage = CType(resources.GetObject("btnExpand.BackgroundImage"), System.Drawing.Image)
        Me.btnExpand.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnExpand.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExpand.Location = New System.Drawing.Point(427, 5)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(28, 28)
        Me.btnExpand.TabIndex = 25
        Me.btnExpand.TabStop = False
        '
        'btnCollapse
        '
        Me.btnCollapse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCollapse.BackgroundImage = CType(resources.GetObject("btnCollapse.BackgroundImage"), System.Drawing.Image)
        Me.btnCollapse.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnCollapse.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCollapse.Location = New System.Drawing.Point(461, 5)
        Me.btnCollapse.Name = "btnCollapse"
        Me.btnCollapse.Size = New System.Drawing.Size(28, 28)
        Me.btnCollapse.TabIndex = 27
        Me.btnCollapse.TabStop = False
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.BackgroundImage = CType(resources.GetObject("btnRefresh.BackgroundImage"), System.Drawing.Image)
        Me.btnRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnRefresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefresh.Location = New System.Drawing.Point(495, 5)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(28, 28)
        Me.btnRefresh.TabIndex = 29
        Me.btnRefresh.TabStop = False
        '
        'lblCount
        '
        Me.lblCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCount.BackColor = System.Drawing.Color.Transparent
        Me.lblCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCount.Location = New System.Drawing.Point(306, 11)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(115, 19)
        Me.lblCount.TabIndex = 31
        Me.lblCount.Text = "0 Documents"
        Me.lblCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.btnColors)
        Me.Panel2.Controls.Add(Me.btnRefresh)
        Me.Panel2.Controls.Add(Me.lblCount)
        Me.Panel2.Controls.Add(Me.btnExpand)
        Me.Panel2.Controls.Add(Me.btnCollapse)
        Me.Panel2.Controls.Add(Me.lblName)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(575, 40)
        Me.Panel2.TabIndex = 1
        '
        'btnColors
        '
        Me.btnColors.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnColors.BackgroundImage = CType(resources.GetObject("btnColors.BackgroundImage"), System.Drawing.Image)
        Me.btnColors.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnColors.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnColors.Location = New System.Drawing.Point(529, 5)
        Me.btnColors.Name = "btnColors"
        Me.btnColors.Size = New System.Drawing.Size(28, 28)
        Me.btnColors.TabIndex = 32
        Me.btnColors.TabStop = False
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.Color.Black
        Me.lblName.Location = New System.Drawing.Point(14, 11)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(48, 18)
        Me.lblName.TabIndex = 167
        Me.lblName.Text = "Name"
        '
        'lblDrop
        '
        Me.lblDrop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDrop.BackColor = System.Drawing.Color.White
        Me.lblDrop.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDrop.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDrop.ForeColor = System.Drawing.Color.Gray
        Me.lblDrop.Location = New System.Drawing.Point(429, 43)
        Me.lblDrop.Name = "lblDrop"
        Me.lblDrop.Size = New System.Drawing.Size(130, 26)
        Me.lblDrop.TabIndex = 4
        Me.lblDrop.Text = "Drop Files Here"
        Me.lblDrop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mnuNode1
        '
        Me.mnuNode1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.mnuNode1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miN1AddMultDoc, Me.sepImage1, Me.miClipboard, Me.miAddOutlookMsg, Me.miN1OpenMsg, Me.sepFile1, Me.miUpdateCategory, Me.miUpdateDesc, Me.miN1EditDoc, Me.miN1CopyDoc, Me.miN1MoveCats, Me.miN1RemoveDoc, Me.sepFile2, Me.miN1EmailDoc, Me.miN1Mailbox, Me.miFileLocation})
        Me.mnuNode1.Name = "mnuNode1"
        Me.mnuNode1.ShowImageMargin = False
        Me.mnuNode1.Size = New System.Drawing.Size(236, 308)
        '
        'miN1AddMultDoc
        '
        Me.miN1AddMultDoc.Name = "miN1AddMultDoc"
        Me.miN1AddMultDoc.Size = New System.Drawing.Size(235, 22)
        Me.miN1AddMultDoc.Text = "Browse for File(s)"
        '
        'sepImage1
        '
        Me.sepImage1.Name = "sepImage1"
        Me.sepImage1.Size = New System.Drawing.Size(232, 6)
        '
        'miClipboard
        '
        Me.miClipboard.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miClipBrdImage, Me.miClipBrdText, Me.miClipBrdFiles})
        Me.miClipboard.Name = "miClipboard"
        Me.miClipboard.Size = New System.Drawing.Size(235, 22)
        Me.miClipboard.Text = "Add from Clipboard"
        '
        'miClipBrdImage
        '
        Me.miClipBrdImage.Name = "miClipBrdImage"
        Me.miClipBrdImage.Size = New System.Drawing.Size(160, 22)
        Me.miClipBrdImage.Text = "Image"
        '
        'miClipBrdText
        '
        Me.miClipBrdText.Name = "miClipBrdText"
        Me.miClipBrdText.Size = New System.Drawing.Size(160, 22)
        Me.miClipBrdText.Text = "Text Only"
        '
        'miClipBrdFiles
        '
        Me.miClipBrdFiles.Name = "miClipBrdFiles"
        Me.miClipBrdFiles.Size = New System.Drawing.Size(160, 22)
        Me.miClipBrdFiles.Text = "Selected File(s)"
        '
        'miAddOutlookMsg
        '
        Me.miAddOutlookMsg.Name = "miAddOutlookMsg"
        Me.miAddOutlookMsg.Size = New System.Drawing.Size(235, 22)
        Me.miAddOutlookMsg.Text = "Add Selected Outlook Message(s)"
        '
        'miN1OpenMsg
        '
        Me.miN1OpenMsg.Name = "miN1OpenMsg"
        Me.miN1OpenMsg.Size = New System.Drawing.Size(235, 22)
        Me.miN1OpenMsg.Text = "Open Message in Outlook"
        '
        'sepFile1
        '
        Me.sepFile1.Name = "sepFile1"
        Me.sepFile1.Size = New System.Drawing.Size(232, 6)
        '
        'miUpdateCategory
        '
        Me.miUpdateCategory.Name = "miUpdateCategory"
        Me.miUpdateCategory.Size = New System.Drawing.Size(235, 22)
        Me.miUpdateCategory.Text = "Edit Category"
        '
        'miUpdateDesc
        '
        Me.miUpdateDesc.Name = "miUpdateDesc"
        Me.miUpdateDesc.Size = New System.Drawing.Size(235, 22)
        Me.miUpdateDesc.Text = "Edit Description"
        '
        'miN1EditDoc
        '
        Me.miN1EditDoc.Name = "miN1EditDoc"
        Me.miN1EditDoc.Size = New System.Drawing.Size(235, 22)
        Me.miN1EditDoc.Text = "Edit File Info"
        '
        'miN1CopyDoc
        '
        Me.miN1CopyDoc.Name = "miN1CopyDoc"
        Me.miN1CopyDoc.Size = New System.Drawing.Size(235, 22)
        Me.miN1CopyDoc.Text = "Copy File"
        '
        'miN1MoveCats
        '
        Me.miN1MoveCats.Name = "miN1MoveCats"
        Me.miN1MoveCats.Size = New System.Drawing.Size(235, 22)
        Me.miN1MoveCats.Text = "Move File(s) to this Category"
        '
        'miN1RemoveDoc
        '
        Me.miN1RemoveDoc.Name = "miN1RemoveDoc"
        Me.miN1RemoveDoc.Size = New System.Drawing.Size(235, 22)
        Me.miN1RemoveDoc.Text = "Remove File"
        '
        'sepFile2
        '
        Me.sepFile2.Name = "sepFile2"
        Me.sepFile2.Size = New System.Drawing.Size(232, 6)
        '
        'miN1EmailDoc
        '
        Me.miN1EmailDoc.Name = "miN1EmailDoc"
        Me.miN1EmailDoc.Size = New System.Drawing.Size(235, 22)
        Me.miN1EmailDoc.Text = "Email File"
        '
        'miN1Mailbox
        '
        Me.miN1Mailbox.Name = "miN1Mailbox"
        Me.miN1Mailbox.Size = New System.Drawing.Size(235, 22)
        Me.miN1Mailbox.Text = "Add File to Mailbox"
        '
        'miFileLocation
        '
        Me.miFileLocation.Name = "miFileLocation"
        Me.miFileLocation.Size = New System.Drawing.Size(235, 22)
        Me.miFileLocation.Text = "Open File Location"
        '
        'mnuColors
        '
        Me.mnuColors.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.mnuColors.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miClrBase, Me.miClrCat, Me.miClrDoc, Me.miClrDesc, Me.sepDocColors, Me.miDocColors})
        Me.mnuColors.Name = "mnuNode1"
        Me.mnuColors.ShowImageMargin = False
        Me.mnuColors.Size = New System.Drawing.Size(191, 120)
        '
        'miClrBase
        '
        Me.miClrBase.Name = "miClrBase"
        Me.miClrBase.Size = New System.Drawing.Size(190, 22)
        Me.miClrBase.Text = "Top-Level"
        '
        'miClrCat
        '
        Me.miClrCat.Name = "miClrCat"
        Me.miClrCat.Size = New System.Drawing.Size(190, 22)
        Me.miClrCat.Text = "Category"
        '
        'miClrDoc
        '
        Me.miClrDoc.Name = "miClrDoc"
        Me.miClrDoc.Size = New System.Drawing.Size(190, 22)
        Me.miClrDoc.Text = "File Name"
        '
        'miClrDesc
        '
        Me.miClrDesc.Name = "miClrDesc"
        Me.miClrDesc.Size = New System.Drawing.Size(190, 22)
        Me.miClrDesc.Text = "Description"
        '
        'sepDocColors
        '
        Me.sepDocColors.Name = "sepDocColors"
        Me.sepDocColors.Size = New System.Drawing.Size(187, 6)
        '
        'miDocColors
        '
        Me.miDocColors.Name = "miDocColors"
        Me.miDocColors.Size = New System.Drawing.Size(190, 22)
        Me.miDocColors.Text = "ENABLE Doc-Type Colors"
        '
        'cboBase
        '
        Me.cboBase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboBase.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboBase.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboBase.BackColor = System.Drawing.Color.White
        Me.cboBase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBase.ForeColor = System.Drawing.Color.Black
        Me.cboBase.FormattingEnabled = True
        Me.cboBase.Location = New System.Drawing.Point(14, 46)
        Me.cboBase.Name = "cboBase"
        Me.cboBase.Size = New System.Drawing.Size(252, 23)
        Me.cboBase.TabIndex = 2
        '
        'btnBase
        '
        Me.btnBase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBase.BackColor = System.Drawing.Color.Transparent
        Me.btnBase.BackgroundImage = CType(resources.GetObject("btnBase.BackgroundImage"), System.Drawing.Image)
        Me.btnBase.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnBase.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBase.Location = New System.Drawing.Point(272, 41)
        Me.btnBase.Name = "btnBase"
        Me.btnBase.Size = New System.Drawing.Size(28, 28)
        Me.btnBase.TabIndex = 173
        Me.btnBase.TabStop = False
        '
        'mnuBase
        '
        Me.mnuBase.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.mnuBase.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miBaseNew, Me.miBaseEdit, Me.miBaseCopy, Me.ToolStripSeparator1, Me.miBaseDelete})
        Me.mnuBase.Name = "mnuNode1"
        Me.mnuBase.ShowImageMargin = False
        Me.mnuBase.Size = New System.Drawing.Size(99, 98)
        '
        'miBaseNew
        '
        Me.miBaseNew.Name = "miBaseNew"
        Me.miBaseNew.Size = New System.Drawing.Size(98, 22)
        Me.miBaseNew.Text = "Add New"
        '
        'miBaseEdit
        '
        Me.miBaseEdit.Name = "miBaseEdit"
        Me.miBaseEdit.Size = New System.Drawing.Size(98, 22)
        Me.miBaseEdit.Text = "Edit"
        '
        'miBaseCopy
        '
        Me.miBaseCopy.Name = "miBaseCopy"
        Me.miBaseCopy.Size = New System.Drawing.Size(98, 22)
        Me.miBaseCopy.Text = "Copy"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(95, 6)
        '
        'miBaseDelete
        '
        Me.miBaseDelete.Name = "miBaseDelete"
        Me.miBaseDelete.Size = New System.Drawing.Size(98, 22)
        Me.miBaseDelete.Text = "Delete"
        '
        'chkNewCat
        '
        Me.chkNewCat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkNewCat.AutoSize = True
        Me.chkNewCat.ForeColor = System.Drawing.Color.Black
        Me.chkNewCat.Location = New System.Drawing.Point(314, 48)
        Me.chkNewCat.Name = "chkNewCat"
        Me.chkNewCat.Size = New System.Drawing.Size(103, 19)
        Me.chkNewCat.TabIndex = 3
        Me.chkNewCat.Text = "New Category"
        Me.chkNewCat.UseVisualStyleBackColor = True
        '
        'ctrlTreeview
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.chkNewCat)
        Me.Controls.Add(Me.lblDrop)
        Me.Controls.Add(Me.btnBase)
        Me.Controls.Add(Me.cboBase)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.TreeView1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(575, 325)
        Me.Name = "ctrlTreeview"
        Me.Size = New System.Drawing.Size(575, 325)
        CType(Me.btnExpand, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCollapse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRefresh, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.btnColors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuNode1.ResumeLayout(False)
        Me.mnuColors.ResumeLayout(False)
        CType(Me.btnBase, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuBase.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TreeView1 As TreeView
    Friend WithEvents btnExpand As PictureBox
    Friend WithEvents btnCollapse As PictureBox
    Friend WithEvents btnRefresh As PictureBox
    Friend WithEvents lblCount As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents mnuNode1 As ContextMenuStrip
    Friend WithEvents sepFile1 As ToolStripSeparator
    Friend WithEvents miN1EmailDoc As ToolStripMenuItem
    Friend WithEvents miN1AddMultDoc As ToolStripMenuItem
    Friend WithEvents miN1EditDoc As ToolStripMenuItem
    Friend WithEvents miN1CopyDoc As ToolStripMenuItem
    Friend WithEvents miN1RemoveDoc As ToolStripMenuItem
    Friend WithEvents sepFile2 As ToolStripSeparator
    Friend WithEvents btnColors As PictureBox
    Friend WithEvents mnuColors As ContextMenuStrip
    Friend WithEvents miClrBase As ToolStripMenuItem
    Friend WithEvents miClrCat As ToolStripMenuItem
    Friend WithEvents miClrDoc As ToolStripMenuItem
    Friend WithEvents miClrDesc As ToolStripMenuItem
    Friend WithEvents sepDocColors As ToolStripSeparator
    Friend WithEvents miDocColors As ToolStripMenuItem
    Friend WithEvents miN1Mailbox As ToolStripMenuItem
    Friend WithEvents lblDrop As Label
    Friend WithEvents lblName As Label
    Friend WithEvents cboBase As ComboBox
    Friend WithEvents miN1OpenMsg As ToolStripMenuItem
    Friend WithEvents btnBase As PictureBox
    Friend WithEvents mnuBase As ContextMenuStrip
    Friend WithEvents miBaseNew As ToolStripMenuItem
    Friend WithEvents miBaseEdit As ToolStripMenuItem
    Friend WithEvents miBaseCopy As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents miBaseDelete As ToolStripMenuItem
    Friend WithEvents miClipboard As ToolStripMenuItem
    Friend WithEvents sepImage1 As ToolStripSeparator
    Friend WithEvents miClipBrdImage As ToolStripMenuItem
    Friend WithEvents miClipBrdFiles As ToolStripMenuItem
    Friend WithEvents miClipBrdText As ToolStripMenuItem
    Friend WithEvents miUpdateCategory As ToolStripMenuItem
    Friend WithEvents miFileLocation As ToolStripMenuItem
    Friend WithEvents miUpdateDesc As ToolStripMenuItem
    Friend WithEvents miAddOutlookMsg As ToolStripMenuItem
    Friend WithEvents miN1MoveCats As ToolStripMenuItem
    Friend WithEvents chkNewCat As CheckBox
End Class
