<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgPrefs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgPrefs))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnOK = New System.Windows.Forms.ToolStripButton()
        Me.sepSave = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCancel = New System.Windows.Forms.ToolStripButton()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtProjectName = New System.Windows.Forms.TextBox()
        Me.btnProjectName = New System.Windows.Forms.Button()
        Me.lstColor = New System.Windows.Forms.ListBox()
        Me.chkZip = New System.Windows.Forms.CheckBox()
        Me.chkOutlook = New System.Windows.Forms.CheckBox()
        Me.chkCopy1 = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnMove = New System.Windows.Forms.Button()
        Me.btnZip = New System.Windows.Forms.Button()
        Me.txtCurrentPath = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnCleanup = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnLinkPwd = New System.Windows.Forms.Button()
        Me.chkLinks = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnOK, Me.sepSave, Me.btnCancel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(794, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnOK
        '
        Me.btnOK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnOK.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnOK.ForeColor = System.Drawing.Color.Green
        Me.btnOK.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(120, 22)
        Me.btnOK.Text = "Save Info / Continue"
        '
        'sepSave
        '
        Me.sepSave.Name = "sepSave"
        Me.sepSave.Size = New System.Drawing.Size(6, 25)
        '
        'btnCancel
        '
        Me.btnCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnCancel.ForeColor = System.Drawing.Color.Red
        Me.btnCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(92, 22)
        Me.btnCancel.Text = "Cancel / Close"
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPrompt.AutoSize = True
        Me.lblPrompt.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrompt.Location = New System.Drawing.Point(3, 84)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(127, 15)
        Me.lblPrompt.TabIndex = 1
        Me.lblPrompt.Text = "Select a color theme:"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel2.ColumnCount = 7
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblPrompt, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.txtProjectName, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnProjectName, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lstColor, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.chkZip, 5, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.chkOutlook, 5, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.chkCopy1, 5, 8)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 4, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.txtCurrentPath, 4, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 4, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.Label4, 4, 7)
        Me.TableLayoutPanel2.Controls.Add(Me.btnCleanup, 0, 10)
        Me.TableLayoutPanel2.Controls.Add(Me.Label5, 4, 9)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 5, 10)
        Me.TableLayoutPanel2.ForeColor = System.Drawing.Color.Black
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(27, 40)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 12
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(755, 407)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(166, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "What do I call 'My Projects'?"
        '
        'txtProjectName
        '
        Me.txtProjectName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtProjectName.BackColor = System.Drawing.Color.White
        Me.txtProjectName.ForeColor = System.Drawing.Color.Black
        Me.txtProjectName.Location = New System.Drawing.Point(3, 43)
        Me.txtProjectName.Name = "txtProjectName"
        Me.txtProjectName.Size = New System.Drawing.Size(202, 21)
        Me.txtProjectName.TabIndex = 0
        '
        'btnProjectName
        '
        Me.btnProjectName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnProjectName.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnProjectName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnProjectName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnProjectName.Location = New System.Drawing.Point(221, 39)
        Me.btnProjectName.Name = "btnProjectName"
        Me.btnProjectName.Size = New System.Drawing.Size(75, 28)
        Me.btnProjectName.TabIndex = 1
        Me.btnProjectName.Text = "<< Reset"
        Me.btnProjectName.UseVisualStyleBackColor = False
        '
        'lstColor
        '
        Me.lstColor.BackColor = System.Drawing.Color.White
        Me.lstColor.ForeColor = System.Drawing.Color.Black
        Me.lstColor.FormattingEnabled = True
        Me.lstColor.ItemHeight = 15
        Me.lstColor.Location = New System.Drawing.Point(3, 110)
        Me.lstColor.Name = "lstColor"
        Me.TableLayoutPanel2.SetRowSpan(Me.lstColor, 6)
        Me.lstColor.Size = New System.Drawing.Size(202, 199)
        Me.lstColor.TabIndex = 2
        '
        'chkZip
        '
        Me.chkZip.AutoSize = True
        Me.chkZip.Location = New System.Drawing.Point(352, 155)
        Me.chkZip.Name = "chkZip"
        Me.chkZip.Size = New System.Drawing.Size(203, 19)
        Me.chkZip.TabIndex = 6
        Me.chkZip.Text = "Add Date/Time to .Zip File Name"
        Me.chkZip.UseVisualStyleBackColor = True
        '
        'chkOutlook
        '
        Me.chkOutlook.AutoSize = True
        Me.chkOutlook.Location = New System.Drawing.Point(352, 225)
        Me.chkOutlook.Name = "chkOutlook"
        Me.chkOutlook.Size = New System.Drawing.Size(247, 19)
        Me.chkOutlook.TabIndex = 7
        Me.chkOutlook.Text = "Check this to enable all Outlook features"
        Me.chkOutlook.UseVisualStyleBackColor = True
        '
        'chkCopy1
        '
        Me.chkCopy1.AutoSize = True
        Me.chkCopy1.Location = New System.Drawing.Point(352, 285)
        Me.chkCopy1.Name = "chkCopy1"
        Me.chkCopy1.Size = New System.Drawing.Size(331, 19)
        Me.chkCopy1.TabIndex = 8
        Me.chkCopy1.Text = "Include Links to Outlook messages and Clipboard Files"
        Me.chkCopy1.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 7
        Me.TableLayoutPanel2.SetColumnSpan(Me.TableLayoutPanel1, 2)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.btnOpen, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnNew, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnMove, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnZip, 6, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(332, 112)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(402, 34)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'btnOpen
        '
        Me.btnOpen.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOpen.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnOpen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpen.Location = New System.Drawing.Point(3, 3)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(87, 28)
        Me.btnOpen.TabIndex = 0
        Me.btnOpen.Text = "Open"
        Me.btnOpen.UseVisualStyleBackColor = False
        '
        'btnNew
        '
        Me.btnNew.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnNew.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNew.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNew.Location = New System.Drawing.Point(106, 3)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(87, 28)
        Me.btnNew.TabIndex = 1
        Me.btnNew.Text = "New"
        Me.btnNew.UseVisualStyleBackColor = False
        '
        'btnMove
        '
        Me.btnMove.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnMove.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnMove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMove.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMove.Location = New System.Drawing.Point(209, 3)
        Me.btnMove.Name = "btnMove"
        Me.btnMove.Size = New System.Drawing.Size(87, 28)
        Me.btnMove.TabIndex = 2
        Me.btnMove.Text = "Move"
        Me.btnMove.UseVisualStyleBackColor = False
        '
        'btnZip
        '
        Me.btnZip.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnZip.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnZip.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZip.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZip.Location = New System.Drawing.Point(312, 3)
        Me.btnZip.Name = "btnZip"
        Me.btnZip.Size = New System.Drawing.Size(87, 28)
        Me.btnZip.TabIndex = 3
        Me.btnZip.Text = "Zip (Backup)"
        Me.btnZip.UseVisualStyleBackColor = False
        '
        'txtCurrentPath
        '
        Me.txtCurrentPath.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel2.SetColumnSpan(Me.txtCurrentPath, 2)
        Me.txtCurrentPath.ForeColor = System.Drawing.Color.Black
        Me.txtCurrentPath.Location = New System.Drawing.Point(332, 33)
        Me.txtCurrentPath.Multiline = True
        Me.txtCurrentPath.Name = "txtCurrentPath"
        Me.txtCurrentPath.Size = New System.Drawing.Size(397, 41)
        Me.txtCurrentPath.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.Label2, 2)
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(332, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(155, 15)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "My Current Binder Is Here:"
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.Label3, 2)
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(332, 199)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(232, 15)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "If Outlook is installed on this computer..."
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label4.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.Label4, 2)
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(332, 259)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 15)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "When copying a Project..."
        '
        'btnCleanup
        '
        Me.btnCleanup.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCleanup.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnCleanup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCleanup.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCleanup.Location = New System.Drawing.Point(18, 349)
        Me.btnCleanup.Name = "btnCleanup"
        Me.btnCleanup.Size = New System.Drawing.Size(172, 28)
        Me.btnCleanup.TabIndex = 3
        Me.btnCleanup.Text = "Cleanup Orphan Clipboard Files"
        Me.btnCleanup.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label5.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.Label5, 2)
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(332, 319)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(135, 15)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Protect my WebLinks! "
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.Controls.Add(Me.btnLinkPwd, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.chkLinks, 0, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(352, 345)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(382, 37)
        Me.TableLayoutPanel3.TabIndex = 9
        '
        'btnLinkPwd
        '
        Me.btnLinkPwd.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnLinkPwd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnLinkPwd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLinkPwd.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLinkPwd.Location = New System.Drawing.Point(272, 4)
        Me.btnLinkPwd.Name = "btnLinkPwd"
        Me.btnLinkPwd.Size = New System.Drawing.Size(87, 28)
        Me.btnLinkPwd.TabIndex = 1
        Me.btnLinkPwd.Text = "Set Password"
        Me.btnLinkPwd.UseVisualStyleBackColor = False
        '
        'chkLinks
        '
        Me.chkLinks.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkLinks.AutoSize = True
        Me.chkLinks.Location = New System.Drawing.Point(3, 9)
        Me.chkLinks.Name = "chkLinks"
        Me.chkLinks.Size = New System.Drawing.Size(244, 19)
        Me.chkLinks.TabIndex = 0
        Me.chkLinks.Text = "Require A Password to Open Web Links"
        Me.chkLinks.UseVisualStyleBackColor = True
        '
        'dlgPrefs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(794, 459)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(810, 449)
        Me.Name = "dlgPrefs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Your Preferences"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents btnOK As ToolStripButton
    Friend WithEvents sepSave As ToolStripSeparator
    Friend WithEvents btnCancel As ToolStripButton
    Friend WithEvents lblPrompt As Label
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents Label1 As Label
    Friend WithEvents txtProjectName As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents chkOutlook As CheckBox
    Friend WithEvents btnProjectName As Button
    Friend WithEvents btnMove As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents btnZip As Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents txtCurrentPath As TextBox
    Friend WithEvents lstColor As ListBox
    Friend WithEvents chkZip As CheckBox
    Friend WithEvents btnNew As Button
    Friend WithEvents btnOpen As Button
    Friend WithEvents chkCopy1 As CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents btnCleanup As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents chkLinks As CheckBox
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents btnLinkPwd As Button
End Class
