Friend Class ctrlWait
  Private _isInitialized As Boolean = False

#Region "Init and Show Wait"
  Friend Sub ShowWait(ByVal waitMessage As String)

    On Error Resume Next

    Dim _progressBar As ProgressBar

    If _isInitialized = False Then
      _progressBar = Me.pBar1
      With _progressBar
        .Style = ProgressBarStyle.Marquee
        .MarqueeAnimationSpeed = 10

        .Minimum = 1
        .Maximum = 100
        .UseWaitCursor = True
        .Enabled = False
        .Visible = False
      End With

    End If

    ' An empty or missing message hides the bar and the control and repaints the parent form. Any other text
    ' shows both and repaints at once, so it appears before long work starts.
    If Len(waitMessage) > 0 Then
      Me.pBar1.Enabled = True
      Me.pBar1.Visible = True

      Me.lblMessage.Text = waitMessage

      Me.Visible = True
      Me.Refresh()
    Else
      Me.pBar1.Enabled = False
      Me.pBar1.Visible = False
      Me.lblMessage.Text = ""
      Me.Visible = False
      Me.ParentForm.Refresh()
    End If
  End Sub
#End Region

End Class
