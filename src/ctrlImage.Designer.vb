<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlImage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlImage))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnTools = New System.Windows.Forms.ToolStripDropDownButton()
        Me.miBrowseImg = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.miPasteImg = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.miDetachImg = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.miDeleteImg = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnShowClipper = New System.Windows.Forms.ToolStripDropDownButton()
        Me.miImageCrop = New System.Windows.Forms.ToolStripMenuItem()
        Me.miImageClip = New System.Windows.Forms.ToolStripMenuItem()
        Me.picImage = New System.Windows.Forms.PictureBox()
        Me.picMeasure = New System.Windows.Forms.PictureBox()
        Me.mnuMarker = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miDeleteMarker = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.miScanImg = New System.Windows.Forms.ToolStripMenuItem()
        Me.miScanImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.miSelectScanner = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMeasure, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuMarker.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnTools, Me.ToolStripSeparator4, Me.btnShowClipper})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(468, 27)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnTools
        '
        Me.btnTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miBrowseImg, Me.miScanImg, Me.ToolStripSeparator1, Me.miPasteImg, Me.ToolStripSeparator2, Me.miDetachImg, Me.ToolStripSeparator3, Me.miDeleteImg})
        Me.btnTools.Image = CType(resources.GetObject("btnTools.Image"), System.Drawing.Image)
        Me.btnTools.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnTools.Name = "btnTools"
        Me.btnTools.Size = New System.Drawing.Size(75, 24)
        Me.btnTools.Text = "Tools"
        '
        'miBrowseImg
        '
        Me.miBrowseImg.Name = "miBrowseImg"
        Me.miBrowseImg.Size = New System.Drawing.Size(240, 26)
        Me.miBrowseImg.Text = "Browse"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(237, 6)
        '
        'miPasteImg
        '
        Me.miPasteImg.Name = "miPasteImg"
        Me.miPasteImg.Size = New System.Drawing.Size(240, 26)
        Me.miPasteImg.Text = "Paste from Clipboard"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(237, 6)
        '
        'miDetachImg
        '
        Me.miDetachImg.Name = "miDetachImg"
        Me.miDetachImg.Size = New System.Drawing.Size(240, 26)
        Me.miDetachImg.Text = "Detach/Save"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(237, 6)
        '
        'miDeleteImg
        '
        Me.miDeleteImg.Name = "miDeleteImg"
        Me.miDeleteImg.Size = New System.Drawing.Size(240, 26)
        Me.miDeleteImg.Text = "Clear/Delete Image"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 27)
        '
        'btnShowClipper
        '
        Me.btnShowClipper.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miImageCrop, Me.miImageClip})
        Me.btnShowClipper.Image = CType(resources.GetObject("btnShowClipper.Image"), System.Drawing.Image)
        Me.btnShowClipper.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnShowClipper.Name = "btnShowClipper"
        Me.btnShowClipper.Size = New System.Drawing.Size(87, 24)
        Me.btnShowClipper.Text = "Clipper"
        '
        'miImageCrop
        '
        Me.miImageCrop.Name = "miImageCrop"
        Me.miImageCrop.Size = New System.Drawing.Size(163, 26)
        Me.miImageCrop.Text = "Crop Image"
        '
        'miImageClip
        '
        Me.miImageClip.Name = "miImageClip"
        Me.miImageClip.Size = New System.Drawing.Size(163, 26)
        Me.miImageClip.Text = "Get Clip"
        '
        'picImage
        '
        Me.picImage.BackColor = System.Drawing.Color.White
        Me.picImage.Location = New System.Drawing.Point(4, 38)
        Me.picImage.Margin = New System.Windows.Forms.Padding(4)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(459, 319)
        Me.picImage.TabIndex = 4
        Me.picImage.TabStop = False
        '
        'picMeasure
        '
        Me.picMeasure.BackColor = System.Drawing.Color.White
        Me.picMeasure.Location = New System.Drawing.Point(4, 38)
        Me.picMeasure.Margin = New System.Windows.Forms.Padding(4)
        Me.picMeasure.Name = "picMeasure"
        Me.picMeasure.Size = New System.Drawing.Size(202, 135)
        Me.picMeasure.TabIndex = 3
        Me.picMeasure.TabStop = False
        Me.picMeasure.Visible = False
        '
        'mnuMarker
        '
        Me.mnuMarker.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuMarker.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuMarker.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miDeleteMarker})
        Me.mnuMarker.Name = "mnuScan"
        Me.mnuMarker.ShowImageMargin = False
        Me.mnuMarker.Size = New System.Drawing.Size(141, 26)
        '
        'miDeleteMarker
        '
        Me.miDeleteMarker.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.miDeleteMarker.Name = "miDeleteMarker"
        Me.miDeleteMarker.Size = New System.Drawing.Size(140, 22)
        Me.miDeleteMarker.Text = "Delete Marker"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(396, 88)
        Me.txtFileName.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(14, 23)
        Me.txtFileName.TabIndex = 5
        Me.txtFileName.Visible = False
        '
        'miScanImg
        '
        Me.miScanImg.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miScanImage, Me.miSelectScanner})
        Me.miScanImg.Name = "miScanImg"
        Me.miScanImg.Size = New System.Drawing.Size(240, 26)
        Me.miScanImg.Text = "Scanner/Digital Camera"
        '
        'miScanImage
        '
        Me.miScanImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.miScanImage.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.miScanImage.Name = "miScanImage"
        Me.miScanImage.Size = New System.Drawing.Size(224, 26)
        Me.miScanImage.Text = "Scan Image"
        '
        'miSelectScanner
        '
        Me.miSelectScanner.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.miSelectScanner.Name = "miSelectScanner"
        Me.miSelectScanner.Size = New System.Drawing.Size(224, 26)
        Me.miSelectScanner.Text = "Select Scanner"
        '
        'ctrlImage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.picMeasure)
        Me.Controls.Add(Me.picImage)
        Me.Controls.Add(Me.txtFileName)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "ctrlImage"
        Me.Size = New System.Drawing.Size(468, 360)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMeasure, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuMarker.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents picImage As System.Windows.Forms.PictureBox
    Friend WithEvents btnTools As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents miBrowseImg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miPasteImg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDetachImg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miDeleteImg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents picMeasure As System.Windows.Forms.PictureBox
    Friend WithEvents mnuMarker As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miDeleteMarker As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnShowClipper As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents miImageCrop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miImageClip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miScanImg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miScanImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miSelectScanner As System.Windows.Forms.ToolStripMenuItem

End Class
