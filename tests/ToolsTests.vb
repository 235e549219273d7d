''' <summary>
''' Checks trial licensing on first start, the time clock dialog, and the e-mail note fallback used
''' when Outlook is absent. The time clock tests open a fresh binder and inspect both the dialog's
''' lists and the record files on disk.
''' </summary>
Public Class ToolsTests

    <Fact>
    Public Sub FirstStartIsMarkedAsTrial()
        ' Answering No to the registration prompt must show exactly one message and leave an
        ' unexpired trial.
        Using answers As New Dialogs(DialogResult.No)
            gLicense.RegisterLicense()
            Assert.Single(answers.MessageCaptions)
        End Using
        Assert.True(gLicense.IsTrialVersion)
        Assert.False(gLicense.IsExpiredVersion)
    End Sub

    <Fact>
    Public Sub PickingATaskEnablesTheTimer()
        OpenNewBinder("Tasks")
        Dim clock As New dlgTimeclock
        clock.ShowTimeClock()
        clock.cboTasks.Items.Add("Design")
        Assert.False(clock.btnStart.Enabled)
        clock.cboTasks.SelectedItem = "Design"
        ' And, unlike AndAlso, evaluates both Enabled properties, and both must be True.
        Assert.True(clock.btnStart.Enabled And clock.btnRemove.Enabled)
        clock.Close()
    End Sub

    <Fact>
    Public Sub EntryWithAnApostropheIsDeleted()
        Dim binderPath As String = OpenNewBinder("Apostrophe")
        ' An apostrophe in the task name must not stop the entry from being deleted.
        Assert.True(gTimeclock.AddTimeEntry("O'Brien call", Date.Today, "00:10:00", Date.Now, Date.Now))
        Dim clock As New dlgTimeclock
        clock.ShowTimeClock()
        clock.lstTasks.SelectedIndex = 0
        Using answers As New Dialogs(DialogResult.Yes)
            clock.miDeleteEntry.PerformClick()
        End Using
        Assert.Empty(clock.lstTasks.Items)
        ' The record file is removed from disk, not only the item from the list.
        Assert.Empty(TableRecords(binderPath, gApp.TBL_Timeclock))
        clock.Close()
    End Sub

    <Fact>
    Public Sub EmailNoteWithoutOutlookKeepsItsWholeText()
        Dim openerLog As String = Environment.GetEnvironmentVariable("XDG_OPEN_LOG")
        gUtils.SendEmailNote("support@example.com", "Logs", "Tom & Jerry #1" & vbCrLf & "next line")
        ' The log is polled up to 50 times at 100 ms intervals, about 5 seconds in total, until it
        ' contains the mailto link.
        For waited As Integer = 1 To 50
            If File.Exists(openerLog) AndAlso File.ReadAllText(openerLog).Contains("mailto:support@example.com") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' Space, "&", "#" and CR LF must be percent-encoded as %20, %26, %23 and %0D%0A so that
        ' the whole body survives in the link.
        Assert.Contains("body=Tom%20%26%20Jerry%20%231%0D%0Anext%20line", File.ReadAllText(openerLog))
    End Sub

End Class
