<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMain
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMain))
		Me.lblDB = New System.Windows.Forms.ToolStripStatusLabel()
		Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
		Me.pnlToolbar = New System.Windows.Forms.Panel()
		Me.picLinks = New System.Windows.Forms.PictureBox()
		Me.picMailbox = New System.Windows.Forms.PictureBox()
		Me.picTimeclock = New System.Windows.Forms.PictureBox()
		Me.picOutlook = New System.Windows.Forms.PictureBox()
		Me.picPrefs = New System.Windows.Forms.PictureBox()
		Me.picLogo = New System.Windows.Forms.PictureBox()
		Me.mnuSupport = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.miSupportViewLogs = New System.Windows.Forms.ToolStripMenuItem()
		Me.miSupportEmail = New System.Windows.Forms.ToolStripMenuItem()
		Me.sepRegister = New System.Windows.Forms.ToolStripSeparator()
		Me.miSupportRegister = New System.Windows.Forms.ToolStripMenuItem()
		Me.miSupportWebsite = New System.Windows.Forms.ToolStripMenuItem()
		Me.miSystemSettings = New System.Windows.Forms.ToolStripMenuItem()
		Me.sepAbout = New System.Windows.Forms.ToolStripSeparator()
		Me.miSupportAbout = New System.Windows.Forms.ToolStripMenuItem()
		Me.StatusStrip1.SuspendLayout()
		Me.pnlToolbar.SuspendLayout()
		CType(Me.picLinks, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picMailbox, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picTimeclock, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picOutlook, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picPrefs, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.mnuSupport.SuspendLayout()
		Me.SuspendLayout()
		'
		'lblDB
		'
		Me.lblDB.BackColor = System.Drawing.SystemColors.Control
		Me.lblDB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
		Me.lblDB.LinkColor = System.Drawing.Color.Black
		Me.lblDB.Name = "lblDB"
		Me.lblDB.Size = New System.Drawing.Size(689, 17)
		Me.lblDB.Spring = True
		Me.lblDB.Text = "No Database Connection"
		Me.lblDB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'StatusStrip1
		'
		Me.StatusStrip1.Font = New System.Drawing.Font("Arial", 9.0!)
		Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblDB})
		Me.StatusStrip1.Location = New System.Drawing.Point(0, 539)
		Me.StatusStrip1.Name = "StatusStrip1"
		Me.StatusStrip1.Size = New System.Drawing.Size(704, 22)
		Me.StatusStrip1.TabIndex = 156
		Me.StatusStrip1.Text = "StatusStrip1"
		'
		'pnlToolbar
		'
		Me.pnlToolbar.BackColor = System.Drawing.Color.White
		Me.pnlToolbar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlToolbar.Controls.Add(Me.picLinks)
		Me.pnlToolbar.Controls.Add(Me.picMailbox)
		Me.pnlToolbar.Controls.Add(Me.picTimeclock)
		Me.pnlToolbar.Controls.Add(Me.picOutlook)
		Me.pnlToolbar.Controls.Add(Me.picPrefs)
		Me.pnlToolbar.Controls.Add(Me.picLogo)
		Me.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Left
		Me.pnlToolbar.ForeColor = System.Drawing.Color.Black
		Me.pnlToolbar.Location = New System.Drawing.Point(0, 0)
		Me.pnlToolbar.Name = "pnlToolbar"
		Me.pnlToolbar.Size = New System.Drawing.Size(88, 539)
		Me.pnlToolbar.TabIndex = 0
		'
		'picLinks
		'
		Me.picLinks.BackColor = System.Drawing.Color.Transparent
		Me.picLinks.BackgroundImage = CType(resources.GetObject("picLinks.BackgroundImage"), System.Drawing.Image)
		Me.picLinks.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
		Me.picLinks.Cursor = System.Windows.Forms.Cursors.Hand
		Me.picLinks.Location = New System.Drawing.Point(9, 256)
		Me.picLinks.Name = "picLinks"
		Me.picLinks.Size = New System.Drawing.Size(62, 56)
		Me.picLinks.TabIndex = 12
		Me.picLinks.TabStop = False
		'
		'picMailbox
		'
		Me.picMailbox.BackColor = System.Drawing.Color.Transparent
		Me.picMailbox.BackgroundImage = CType(resources.GetObject("picMailbox.BackgroundImage"), System.Drawing.Image)
		Me.picMailbox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
		Me.picMailbox.Cursor = System.Windows.Forms.Cursors.Hand
		Me.picMailbox.Location = New System.Drawing.Point(9, 398)
		Me.picMailbox.Name = "picMailbox"
		Me.picMailbox.Size = New System.Drawing.Size(62, 66)
		Me.picMailbox.TabIndex = 10
		Me.picMailbox.TabStop = False
		'
		'picTimeclock
		'
		Me.picTimeclock.BackColor = System.Drawing.Color.Transparent
		Me.picTimeclock.BackgroundImage = CType(resources.GetObject("picTimeclock.BackgroundImage"), System.Drawing.Image)
		Me.picTimeclock.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
		Me.picTimeclock.Cursor = System.Windows.Forms.Cursors.Hand
		Me.picTimeclock.Location = New System.Drawing.Point(9, 173)
		Me.picTimeclock.Name = "picTimeclock"
		Me.picTimeclock.Size = New System.Drawing.Size(63, 68)
		Me.picTimeclock.TabIndex = 11
		Me.picTimeclock.TabStop = False
		'
		'picOutlook
		'
		Me.picOutlook.BackColor = System.Drawing.Color.Transparent
		Me.picOutlook.BackgroundImage = CType(resources.GetObject("picOutlook.BackgroundImage"), System.Drawing.Image)
		Me.picOutlook.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
		Me.picOutlook.Cursor = System.Windows.Forms.Cursors.Hand
		Me.picOutlook.Location = New System.Drawing.Point(10, 327)
		Me.picOutlook.Name = "picOutlook"
		Me.picOutlook.Size = New System.Drawing.Size(62, 56)
		Me.picOutlook.TabIndex = 9
		Me.picOutlook.TabStop = False
		'
		'picPrefs
		'
		Me.picPrefs.BackColor = System.Drawing.Color.Transparent
		Me.picPrefs.BackgroundImage = CType(resources.GetObject("picPrefs.BackgroundImage"), System.Drawing.Image)
		Me.picPrefs.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
		Me.picPrefs.Cursor = System.Windows.Forms.Cursors.Hand
		Me.picPrefs.Location = New System.Drawing.Point(10, 102)
		Me.picPrefs.Name = "picPrefs"
		Me.picPrefs.Size = New System.Drawing.Size(62, 56)
		Me.picPrefs.TabIndex = 8
		Me.picPrefs.TabStop = False
		'
		'picLogo
		'
		Me.picLogo.BackColor = System.Drawing.Color.Transparent
		Me.picLogo.BackgroundImage = CType(resources.GetObject("picLogo.BackgroundImage"), System.Drawing.Image)
		Me.picLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
		Me.picLogo.Cursor = System.Windows.Forms.Cursors.Hand
		Me.picLogo.Location = New System.Drawing.Point(10, 10)
		Me.picLogo.Name = "picLogo"
		Me.picLogo.Size = New System.Drawing.Size(62, 77)
		Me.picLogo.TabIndex = 7
		Me.picLogo.TabStop = False
		'
		'mnuSupport
		'
		Me.mnuSupport.Font = New System.Drawing.Font("Arial", 9.0!)
		Me.mnuSupport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miSupportViewLogs, Me.miSupportEmail, Me.sepRegister, Me.miSupportRegister, Me.miSupportWebsite, Me.miSystemSettings, Me.sepAbout, Me.miSupportAbout})
		Me.mnuSupport.Name = "mnuNode1"
		Me.mnuSupport.ShowImageMargin = False
		Me.mnuSupport.Size = New System.Drawing.Size(172, 170)
		'
		'miSupportViewLogs
		'
		Me.miSupportViewLogs.Name = "miSupportViewLogs"
		Me.miSupportViewLogs.Size = New System.Drawing.Size(171, 22)
		Me.miSupportViewLogs.Text = "View Logs"
		'
		'miSupportEmail
		'
		Me.miSupportEmail.Name = "miSupportEmail"
		Me.miSupportEmail.Size = New System.Drawing.Size(171, 22)
		Me.miSupportEmail.Text = "Email Logs to Support"
		'
		'sepRegister
		'
		Me.sepRegister.Name = "sepRegister"
		Me.sepRegister.Size = New System.Drawing.Size(168, 6)
		'
		'miSupportRegister
		'
		Me.miSupportRegister.Name = "miSupportRegister"
		Me.miSupportRegister.Size = New System.Drawing.Size(171, 22)
		Me.miSupportRegister.Text = "Register License"
		'
		'miSupportWebsite
		'
		Me.miSupportWebsite.Name = "miSupportWebsite"
		Me.miSupportWebsite.Size = New System.Drawing.Size(171, 22)
		Me.miSupportWebsite.Text = "Visit Us Online"
		'
		'miSystemSettings
		'
		Me.miSystemSettings.Name = "miSystemSettings"
		Me.miSystemSettings.Size = New System.Drawing.Size(171, 22)
		Me.miSystemSettings.Text = "System Settings"
		'
		'sepAbout
		'
		Me.sepAbout.Name = "sepAbout"
		Me.sepAbout.Size = New System.Drawing.Size(168, 6)
		'
		'miSupportAbout
		'
		Me.miSupportAbout.Name = "miSupportAbout"
		Me.miSupportAbout.Size = New System.Drawing.Size(171, 22)
		Me.miSupportAbout.Text = "About FileJacket"
		'
		'fMain
		'
		Me.AllowDrop = True
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.BackColor = System.Drawing.Color.White
		Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.ClientSize = New System.Drawing.Size(704, 561)
		Me.Controls.Add(Me.pnlToolbar)
		Me.Controls.Add(Me.StatusStrip1)
		Me.DoubleBuffered = True
		Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MinimumSize = New System.Drawing.Size(720, 600)
		Me.Name = "fMain"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "FileJacket Project Manager"
		Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(41, Byte), Integer))
		Me.StatusStrip1.ResumeLayout(False)
		Me.StatusStrip1.PerformLayout()
		Me.pnlToolbar.ResumeLayout(False)
		CType(Me.picLinks, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picMailbox, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picTimeclock, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picOutlook, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picPrefs, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
		Me.mnuSupport.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents lblDB As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
	Friend WithEvents pnlToolbar As System.Windows.Forms.Panel
	Friend WithEvents picLogo As System.Windows.Forms.PictureBox
	Friend WithEvents mnuSupport As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents miSupportViewLogs As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents miSupportEmail As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents sepRegister As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents miSupportRegister As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents sepAbout As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents miSupportAbout As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents miSupportWebsite As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents miSystemSettings As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents picTimeclock As System.Windows.Forms.PictureBox
	Friend WithEvents picMailbox As System.Windows.Forms.PictureBox
	Friend WithEvents picOutlook As System.Windows.Forms.PictureBox
	Friend WithEvents picPrefs As System.Windows.Forms.PictureBox
	Friend WithEvents picLinks As System.Windows.Forms.PictureBox
End Class
