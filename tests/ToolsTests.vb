Public Class ToolsTests

    <Fact>
    Public Sub FirstStartIsMarkedAsTrial()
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
        Assert.True(clock.btnStart.Enabled And clock.btnRemove.Enabled)
        clock.Close()
    End Sub

End Class
