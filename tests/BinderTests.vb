''' <summary>
''' Checks the binder file layer through the program's global objects. The first test makes a first
''' start build a default binder with settings and a sample project. Others check that writes follow
''' a binder switch, that tables read directly and sorted, that line breaks and a cleared image are
''' stored, and that schema is read from queries. The current binder is shared global state, so each
''' test that writes opens a binder of its own first.
''' </summary>
Public Class BinderTests

    <Fact>
    Public Sub FirstStartSavesSettingsAndSampleProjectInTheNewBinder()
        Dim defaultBinder As String = gData.AppDefaultDatabase()
        ' Removing the default binder's folder and blanking CurrentDatabase leaves
        ' RestartApplication with no binder, so it must create the default one.
        If Directory.Exists(Path.GetDirectoryName(defaultBinder)) Then Directory.Delete(Path.GetDirectoryName(defaultBinder), True)
        gData.CurrentDatabase = ""
        Dim workFolder As String = Directory.GetCurrentDirectory()

        Assert.True(gApp.RestartApplication(False))

        Assert.Equal(defaultBinder, gData.CurrentDatabase)
        Assert.Equal("1", gSettings.ReadSystemSetting("CopyFilesToDB"))
        Assert.NotEqual("", gSettings.ReadSystemSetting("Application Project Title"))
        ' The sample project is expected as one project record with 12 item records.
        Assert.Single(TableRecords(defaultBinder, gApp.TBL_BaseTable))
        Assert.Equal(12, TableRecords(defaultBinder, gApp.TBL_ItemTable).Length)
        ' No folder whose name holds the settings table name may appear in the working directory,
        ' so settings are expected only inside the binder.
        Assert.Empty(Directory.GetDirectories(workFolder).Where(Function(d) d.Contains(gApp.TBL_Settings)))
    End Sub

    <Fact>
    Public Sub AfterSwitchingBinderEverySaveLandsInTheNewOne()
        Dim firstBinder As String = OpenNewBinder("First")
        ' The second binder is opened last and so is current; the assertions expect the two saves
        ' in it and nothing in the first binder's Settings or Timeclock.
        Dim secondBinder As String = OpenNewBinder("Second")

        Assert.True(gSettings.SaveSystemSetting("Switched", "yes"))
        Assert.True(gTimeclock.AddTimeEntry("Design", Date.Today, "00:10:00", Date.Now, Date.Now))

        Assert.Contains(TableRecords(secondBinder, gApp.TBL_Settings), Function(r) r.Contains("Setting_Name=Switched"))
        Assert.Single(TableRecords(secondBinder, gApp.TBL_Timeclock))
        Assert.Empty(TableRecords(firstBinder, gApp.TBL_Settings))
        Assert.Empty(TableRecords(firstBinder, gApp.TBL_Timeclock))
    End Sub

    <Fact>
    Public Sub TablesAreReadThroughTheBinderFileAndSortedWithoutAFilter()
        Dim binderPath As String = OpenNewBinder("Reads")
        Assert.True(gTimeclock.AddTimeEntry("Design", Date.Today, "00:10:00", Date.Now, Date.Now))
        Assert.True(gTimeclock.AddTimeEntry("Admin", Date.Today, "00:20:00", Date.Now, Date.Now))
        ' The binder path with backslashes in place of slashes is what gDataBDF is given to read
        ' table names, field names and an unfiltered table.
        Dim marker As String = binderPath.Replace("/", "\")
        Assert.Contains(gApp.TBL_Timeclock, gDataBDF.ReadTableNames(marker).Cast(Of String))
        Assert.NotEmpty(CType(gDataBDF.ReadFieldNames(marker, gApp.TBL_Timeclock), Object(,)))
        Assert.Equal(2, gDataBDF.ReadDataTable(marker, gApp.TBL_Timeclock, "", "", False).Rows.Count)

        Dim taskNames As Func(Of DataTable, String()) = Function(t) t.Rows.Cast(Of DataRow).Select(Function(r) r("Task_Name").ToString).ToArray
        ' The sort argument "Task_Name ASC" gives Admin then Design; a full query with ORDER BY
        ' DESC in the filter position, with no sort, is expected to give Design then Admin.
        Assert.Equal({"Admin", "Design"}, taskNames(gData.ReadDataTable(gData.CurrentConnectionString, gApp.TBL_Timeclock, "", "", "", "Task_Name ASC", False)))
        Assert.Equal({"Design", "Admin"}, taskNames(gData.ReadDataTable(gData.CurrentConnectionString, gApp.TBL_Timeclock, "", "", "SELECT * FROM Timeclock ORDER BY Task_Name DESC", "", False)))
    End Sub

    <Fact>
    Public Sub LineBreaksAndAClearedImageAreStoredAsGiven()
        OpenNewBinder("Values")
        Assert.True(gSettings.SaveSystemSetting("Address", "12 High St" & vbLf & "Leeds"))
        ' A value saved with a bare line feed is expected back with CR LF between the two lines.
        Assert.Equal("12 High St" & vbCrLf & "Leeds", gSettings.ReadSystemSetting("Address"))

        Dim pictures As New DataTable
        pictures.Columns.Add(FLD_KEYID)
        pictures.Columns.Add("Picture", GetType(Byte()))
        pictures.Columns.Add("EditDate")
        Dim picture As DataRow = pictures.Rows.Add("PICTURE1", New Byte() {1, 2, 3}, "1")
        ' The same KeyID is saved twice, each time affecting one row; the second save sets Picture
        ' to DBNull, and the read-back must hold DBNull rather than the first bytes.
        Assert.Equal(1, gData.SaveDataRow(picture, gData.CurrentConnectionString, "Pictures", "KeyID|Picture|EditDate", "VARCHAR|IMAGE|NUMERIC", False))
        picture("Picture") = DBNull.Value
        Assert.Equal(1, gData.SaveDataRow(picture, gData.CurrentConnectionString, "Pictures", "KeyID|Picture|EditDate", "VARCHAR|IMAGE|NUMERIC", False))
        Dim stored As DataTable = gData.ReadDataTable(gData.CurrentConnectionString, "Pictures", "KeyID|Picture|EditDate", "VARCHAR|IMAGE|NUMERIC", "", "", False)
        Assert.Equal(DBNull.Value, stored.Rows.Cast(Of DataRow).Single()("Picture"))
    End Sub

    <Fact>
    Public Sub SchemaIsReadFromQueriesInAnyCaseAndKeepsLongIntegers()
        Dim results As New DataTable
        results.Columns.Add("Task_Name")
        results.Columns.Add("Total_Seconds", GetType(Long))
        Dim names As String = "", types As String = "", lengths As String = ""
        ' Upper case, lower case with a WHERE, and bracketed column names must all be read without
        ' failure.
        For Each query As String In {"SELECT * FROM Timeclock", "select * from Timeclock where Task_Name = 'x'", "select [Timeclock].[Task_Name], [Timeclock].[Total_Seconds] from Timeclock"}
            Assert.True(mData.ReadSchemaFromTable(results, names, types, lengths, query, True), query)
        Next
        ' The second entry of types is for the Long column Total_Seconds and is expected to be
        ' BIGINT.
        Assert.Equal(FLDTYPE_BIGINT, types.Split("|"c)(1))
    End Sub

End Class
