<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlWait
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
    Me.pBar1 = New System.Windows.Forms.ProgressBar()
    Me.lblMessage = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'pBar1
    '
    Me.pBar1.BackColor = System.Drawing.SystemColors.Control
    Me.pBar1.Enabled = False
    Me.pBar1.Location = New System.Drawing.Point(3, 3)
    Me.pBar1.Name = "pBar1"
    Me.pBar1.Size = New System.Drawing.Size(116, 23)
    Me.pBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
    Me.pBar1.TabIndex = 0
    '
    'lblMessage
    '
    Me.lblMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblMessage.AutoEllipsis = True
    Me.lblMessage.ForeColor = System.Drawing.Color.MediumBlue
    Me.lblMessage.Location = New System.Drawing.Point(125, 7)
    Me.lblMessage.Name = "lblMessage"
    Me.lblMessage.Size = New System.Drawing.Size(179, 19)
    Me.lblMessage.TabIndex = 1
    Me.lblMessage.Text = "Message..."
    '
    'ctrlWait
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
    Me.BackColor = System.Drawing.Color.White
    Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.Controls.Add(Me.lblMessage)
    Me.Controls.Add(Me.pBar1)
    Me.Font = New System.Drawing.Font("Arial", 9.0!)
    Me.Name = "ctrlWait"
    Me.Size = New System.Drawing.Size(319, 30)
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents pBar1 As ProgressBar
  Friend WithEvents lblMessage As Label
End Class
