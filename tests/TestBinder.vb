''' <summary>
''' Opens a new, empty binder the way Preferences > New does (create, make current, restart).
''' </summary>
Friend Module TestBinder

    Friend Function OpenNewBinder(name As String) As String
        Dim binderPath As String = Path.Combine(Path.GetTempPath(), "binders-" & Guid.NewGuid.ToString("N"), name, name & ".bdf")
        ShowMainWindowTree()
        Assert.True(gDataBDF.CreateDatabase(binderPath, True, False))
        gData.CurrentDatabase = binderPath
        Assert.True(gApp.RestartApplication(True))
        Return binderPath
    End Function

    ''' <summary>The main window's project tree, set up as fMain.OpenPage does once the licence is checked.</summary>
    Friend Sub ShowMainWindowTree()
        Dim main As fMain = Global.baseCode8a.My.MyProject.Forms.fMain
        If main._isloaded Then Return
        gTreeview.InitializeTreeviewControl(main, "Project_Name", "Document_Category", "Document_Name", "Description", "Document_Type", "Document_Path", "My Projects", gApp.TBL_BaseTable, "Project_Name", gApp.TBL_ItemTable)
        main._isloaded = True
    End Sub

    ''' <summary>The record files of a table in a binder (the table's schema file left out).</summary>
    Friend Function TableRecords(binderPath As String, tableName As String) As String()
        Dim folder As String = Path.Combine(Path.GetDirectoryName(binderPath), "_Data", tableName)
        If Not Directory.Exists(folder) Then Return New String() {}
        Return Directory.GetFiles(folder).Where(Function(f) Not f.EndsWith("_schema.txt")).Select(Function(f) File.ReadAllText(f)).ToArray
    End Function

End Module
