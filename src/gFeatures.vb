''' <summary>
''' Keeps one shared mailbox dialog, created when a file is first added and recreated after
''' disposal. Showing and hiding only change its window state, and closing clears the shared
''' reference. Errors are logged rather than thrown, except in CloseMailbox, which ignores them.
''' </summary>
Friend NotInheritable Class gFeatures

   Friend Shared WithEvents _dlgMail As dlgMailbox = Nothing

   Friend Shared Sub AddFileToMailbox(ByVal filePath As String)
      Try
         If _dlgMail Is Nothing Then
            _dlgMail = New dlgMailbox
         ElseIf _dlgMail.IsDisposed Then
            _dlgMail = New dlgMailbox
         End If

         _dlgMail.AddDocumentFileToList(filePath)
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
   End Sub

   Friend Shared Sub ShowMailbox()
      Try
         ' Does nothing until AddFileToMailbox has created the window.
         If _dlgMail IsNot Nothing Then
            _dlgMail.WindowState = FormWindowState.Normal
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
   End Sub

   Friend Shared Function HideMailbox() As Boolean
      Dim results As Boolean = False
      Try
         If _dlgMail IsNot Nothing Then
            _dlgMail.WindowState = FormWindowState.Minimized
            ' True only when a window existed and minimizing did not throw.
            results = True
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
         results = False
      End Try

      Return results
   End Function

   Friend Shared Sub CloseMailbox()
      ' Failures are skipped, so the reference is still cleared even if Close throws.
      On Error Resume Next
      If _dlgMail IsNot Nothing Then
         _dlgMail.Close()
         ' Cleared so the next AddFileToMailbox creates a fresh window instead of reusing the
         ' closed one.
         _dlgMail = Nothing
      End If
   End Sub

End Class
