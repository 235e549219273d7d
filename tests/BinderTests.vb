Public Class BinderTests

    <Fact>
    Public Sub FirstStartSavesSettingsAndSampleProjectInTheNewBinder()
        Dim defaultBinder As String = gData.AppDefaultDatabase()
        If Directory.Exists(Path.GetDirectoryName(defaultBinder)) Then Directory.Delete(Path.GetDirectoryName(defaultBinder), True)
        gData.CurrentDatabase = ""
        Dim workFolder As String = Directory.GetCurrentDirectory()

        Assert.True(gApp.RestartApplication(False))

        Assert.Equal(defaultBinder, gData.CurrentDatabase)
        Assert.Equal("1", gSettings.ReadSystemSetting("CopyFilesToDB"))
        Assert.NotEqual("", gSettings.ReadSystemSetting("Application Project Title"))
        Assert.Single(TableRecords(defaultBinder, gApp.TBL_BaseTable))
        Assert.Equal(12, TableRecords(defaultBinder, gApp.TBL_ItemTable).Length)
        Assert.Empty(Directory.GetDirectories(workFolder).Where(Function(d) d.Contains(gApp.TBL_Settings)))
    End Sub

    <Fact>
    Public Sub AfterSwitchingBinderEverySaveLandsInTheNewOne()
        Dim firstBinder As String = OpenNewBinder("First")
        Dim secondBinder As String = OpenNewBinder("Second")

        Assert.True(gSettings.SaveSystemSetting("Switched", "yes"))
        Assert.True(gTimeclock.AddTimeEntry("Design", Date.Today, "00:10:00", Date.Now, Date.Now))

        Assert.Contains(TableRecords(secondBinder, gApp.TBL_Settings), Function(r) r.Contains("Setting_Name=Switched"))
        Assert.Single(TableRecords(secondBinder, gApp.TBL_Timeclock))
        Assert.Empty(TableRecords(firstBinder, gApp.TBL_Settings))
        Assert.Empty(TableRecords(firstBinder, gApp.TBL_Timeclock))
    End Sub

End Class
