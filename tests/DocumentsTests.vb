''' <summary>
''' Checks document handling in a binder holding the sample project "Food for Thought". The cases
''' cover copying added files into the project folder, removing orphan folders, renaming and
''' deleting a project whose name has an apostrophe, and recategorizing. They also cover opening
''' through the desktop opener, copying a document or a project, and moving a binder. The helpers
''' build a fresh binder with the sample loaded into the tree, write files to unique folders outside
''' it and read item rows by filter. Tests that raise dialogs run inside a Dialogs scope that
''' answers them.
''' </summary>
Public Class DocumentsTests

    Private Const Sample As String = "Food for Thought"

    Private Function NewBinderWithSampleProject(name As String) As String
        Dim binderPath As String = OpenNewBinder(name)
        gProjectList.CreateSampleProject()
        gTreeview.LoadData(Sample, True)
        Return binderPath
    End Function

    Private Function WriteOutsideFile(fileName As String) As String
        ' A fresh GUID folder for each call lets two outside files share a name, as the first test
        ' needs for two "Notes.txt".
        Dim filePath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"), fileName)
        Directory.CreateDirectory(Path.GetDirectoryName(filePath))
        File.WriteAllText(filePath, fileName)
        Return filePath
    End Function

    Private Function Documents(filter As String) As DataRow()
        Return gData.ReadDataTable(gData.CurrentConnectionString, gApp.TBL_ItemTable, "", "", filter, "", False).Rows.Cast(Of DataRow).ToArray
    End Function

    <Fact>
    Public Sub AddedFilesAreCopiedIntoTheProjectFolderOnlyWhenCopyFilesToDBIsOn()
        NewBinderWithSampleProject("Storage")
        Dim projectFolder As String = gApp.AppFilesFolder(gTreeview.BaseKeyIDByName(Sample))
        Dim first As String = WriteOutsideFile("Notes.txt")
        Dim sameName As String = WriteOutsideFile("Notes.txt")
        Dim inside As String = projectFolder & "Inside.txt"
        File.WriteAllText(inside, "already stored")

        gSettings.SaveSystemSetting("CopyFilesToDB", "1")
        Assert.True(gApp.AddMultipleDocuments(New List(Of String) From {first, sameName, inside}, Sample, "Copied"))
        Dim stored As String() = Documents("Document_Category = 'Copied'").Select(Function(r) r("Document_Path").ToString).OrderBy(Function(p) p).ToArray
        ' Sorted, the expected paths are: the file already inside the project folder kept where it
        ' is, and the two outside "Notes.txt" copied in as "Notes.txt" and "Notes (2).txt".
        Assert.Equal({inside, projectFolder & "Notes (2).txt", projectFolder & "Notes.txt"}, stored)
        Assert.All(stored, Sub(p) Assert.True(File.Exists(p)))
        ' The outside originals must still exist after being copied.
        Assert.True(File.Exists(first) And File.Exists(sameName))

        gSettings.SaveSystemSetting("CopyFilesToDB", "0")
        Dim kept As String = WriteOutsideFile("Kept.txt")
        Assert.True(gApp.AddMultipleDocuments(New List(Of String) From {kept}, Sample, "Kept"))
        ' With CopyFilesToDB at "0" the stored path is expected to be the outside file's own path.
        Assert.Equal(kept, Documents("Document_Category = 'Kept'").Single()("Document_Path").ToString)
    End Sub

    <Fact>
    Public Sub CleanupRemovesOnlyOrphanFolders()
        NewBinderWithSampleProject("Cleanup")
        Dim projectFolder As String = gApp.AppFilesFolder(gTreeview.BaseKeyIDByName(Sample))
        ' The folder sits under the files root with a key no project has, so cleanup should treat
        ' it as an orphan.
        Dim orphanFolder As String = gApp.AppFilesFolder("", True) & "NOPROJECTHASTHISKEY"
        Directory.CreateDirectory(orphanFolder)
        gProjectList._connString = ""

        Using answers As New Dialogs(DialogResult.OK)
            gApp.CleanupOrphanFiles()
            ' Exactly one message box is expected, captioned "Cleanup Complete!".
            Assert.Equal({"Cleanup Complete!"}, answers.MessageCaptions)
        End Using

        Assert.False(Directory.Exists(orphanFolder))
        ' The sample project's folder must keep all 12 of its files.
        Assert.Equal(12, Directory.GetFiles(projectFolder).Length)
    End Sub

    <Fact>
    Public Sub ProjectWithApostropheIsRenamedWithItsDocumentsAndDeleted()
        OpenNewBinder("Rename")
        Dim newName As String = "Bob's Jobs"
        ' The handler fills Project_Name in the record editor and presses its OK button; message
        ' boxes are answered Yes.
        Dim fillProjectName = Sub(f As Form)
                                  Dim editor As ctrlForm = f.Controls.OfType(Of ctrlForm).Single()
                                  editor.SetFieldValue("Project_Name", newName)
                                  editor.btnOK.PerformClick()
                              End Sub
        Using answers As New Dialogs(DialogResult.Yes, fillProjectName)
            Assert.Equal(newName, gApp.AddEditRecord("", gApp.TBL_BaseTable, False))
            gTreeview.LoadData(newName, True)
            Assert.True(gApp.AddMultipleDocuments(New List(Of String) From {WriteOutsideFile("Plan.txt")}, newName, "Plans"))
            ' a document linked to its project by name only
            Dim plan As DataRow = Documents("Document_Name = 'Plan'").Single()
            ' With the parent key blanked the document is linked to its project by name only, and
            ' the rename is still expected to update its Project_Name.
            plan(FLD_PARENTKEY) = ""
            gData.SaveDataRow(plan, gData.CurrentConnectionString, gApp.TBL_ItemTable, "", "", False)

            newName = "Bob's New Jobs"
            Assert.Equal(newName, gApp.AddEditRecord("Bob's Jobs", gApp.TBL_BaseTable, False))
            Assert.Equal(newName, Documents("Document_Name = 'Plan'").Single()("Project_Name").ToString)

            ' The delete is expected to return "DELETED" without an error box, and the document
            ' row must be gone afterwards.
            Assert.Equal("DELETED", gApp.AddEditRecord(newName, gApp.TBL_BaseTable, True))
            Assert.False(answers.ErrorShown)
        End Using
        Assert.Empty(Documents("Document_Name = 'Plan'"))
    End Sub

    <Fact>
    Public Sub MovingFilesToACategoryWithNothingToMoveShowsNoError()
        NewBinderWithSampleProject("Recategorize")
        Using answers As New Dialogs(DialogResult.OK)
            ' Every document is first moved to "Fruit", so RecategorizeFiles has nothing left to
            ' move and must return False without any message box.
            For Each doc As DataRow In Documents("Document_Category <> 'Fruit'")
                gApp.DocumentMoved(doc(FLD_KEYID).ToString, "Fruit")
            Next
            Assert.False(gApp.RecategorizeFiles(gTreeview.BaseKeyIDByName(Sample), "Fruit"))
            Assert.Empty(answers.MessageCaptions)
        End Using
    End Sub

    <Fact>
    Public Sub DocumentItsFolderAndAWebsiteOpenThroughTheDesktopOpener()
        NewBinderWithSampleProject("Open")
        Dim apples As DataRow = Documents("Document_Name = 'Apples'").Single()
        Dim openerLog As String = Environment.GetEnvironmentVariable("XDG_OPEN_LOG")
        Dim opened As New List(Of String) From {apples("Document_Path").ToString, Path.GetDirectoryName(apples("Document_Path").ToString) & "\", "http://example.com"}
        If File.Exists(openerLog) Then opened.InsertRange(0, File.ReadAllLines(openerLog))

        gApp.OpenEmailMailboxDocument(apples(FLD_KEYID).ToString, False, False, False)
        ' The two calls differ only in the last flag, and the expected list holds both the
        ' document and its folder.
        gApp.OpenEmailMailboxDocument(apples(FLD_KEYID).ToString, False, False, True)
        gUtils.OpenWebSite("example.com")

        ' The opener runs as a separate process, so the test polls up to 50 times at 100 ms, about
        ' 5 seconds, until the log has at least as many lines as expected.
        For waited As Integer = 1 To 50
            If File.Exists(openerLog) AndAlso File.ReadAllLines(openerLog).Length >= opened.Count Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' Both sides are sorted because the order in which the opened entries reach the log is not
        ' fixed.
        Assert.Equal(opened.OrderBy(Function(l) l), File.ReadAllLines(openerLog).OrderBy(Function(l) l))
    End Sub

    <Fact>
    Public Sub CopyFileFromTheDocumentMenuAddsACopyWithItsOwnFile()
        NewBinderWithSampleProject("CopyDoc")
        Dim apples As DataRow = Documents("Document_Name = 'Apples'").Single()
        Dim tree As ctrlTreeview = Global.baseCode8a.My.MyProject.Forms.fMain.Controls.OfType(Of ctrlTreeview).Single()
        ' The tree node is found by the document's KeyID, and the menu item then acts on that
        ' selection.
        tree.TreeView1.SelectedNode = tree.TreeView1.Nodes.Find(apples(FLD_KEYID).ToString, True).First()

        tree.miN1CopyDoc.PerformClick()

        Dim copy As DataRow = Documents("Document_Name = 'Apples (COPY)'").Single()
        ' The copy must point at a different file, and that file must exist.
        Assert.NotEqual(apples("Document_Path").ToString, copy("Document_Path").ToString)
        Assert.True(File.Exists(copy("Document_Path").ToString))
    End Sub

    <Fact>
    Public Sub CopiedProjectKeepsItsDocumentsAfterTheOriginalIsDeletedAndCleanedUp()
        NewBinderWithSampleProject("CopyProject")
        gSettings.SaveSystemSetting("CopyFilesToDB", "0")
        Dim outside As String = WriteOutsideFile("Linked.txt")
        Assert.True(gApp.AddMultipleDocuments(New List(Of String) From {outside}, Sample, "Outside"))
        ' Confirmations are answered Yes, and the input box gets "Second Helping" as the copy's
        ' name.
        Using answers As New Dialogs(DialogResult.Yes, Sub(f) Dialogs.AnswerInputBox(f, "Second Helping"))
            Assert.Equal("Second Helping", gApp.CopyBaseRecord(Sample))
            Assert.Equal("DELETED", gApp.AddEditRecord(Sample, gApp.TBL_BaseTable, True))
            gApp.CleanupOrphanFiles()
            Assert.False(answers.ErrorShown)
        End Using

        Dim copied As DataRow() = Documents("Project_Name = 'Second Helping'")
        ' 13 is the 12 sample documents plus the linked outside file; all must still exist after
        ' the original is deleted and cleanup runs, and the outside link keeps its path.
        Assert.Equal(13, copied.Length)
        Assert.All(copied, Sub(d) Assert.True(File.Exists(d("Document_Path").ToString)))
        Assert.Equal(outside, copied.Single(Function(d) d("Document_Category").ToString = "Outside")("Document_Path").ToString)
    End Sub

    <Fact>
    Public Sub MovedBinderPointsItsOwnDocumentsAtTheMovedFolder()
        Dim binderPath As String = NewBinderWithSampleProject("Moving")
        Dim outside As String = WriteOutsideFile("Outside.txt")
        gSettings.SaveSystemSetting("CopyFilesToDB", "0")
        Assert.True(gApp.AddMultipleDocuments(New List(Of String) From {outside}, Sample, "Outside"))
        ' the folders as btnMove_Click has them: the binder's folder and the picked folder
        Dim oldFolder As String = Path.GetDirectoryName(binderPath) & "\"
        ' A fresh GUID folder keeps the moved copy apart from earlier runs.
        Dim newFolder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"), "Moved") & "\"
        Assert.True(gUtils.CopyDirectory(oldFolder, newFolder))
        Dim newBinder As String = newFolder & Path.GetFileName(binderPath)

        ' 12 paths are expected to be rewritten, which are the sample's documents under the old
        ' folder; the outside document is not among them.
        Assert.Equal(12, gProjectListItems.MoveDocumentPaths(gData.CreateConnectionString(newBinder), oldFolder, newFolder))

        gData.CurrentDatabase = newBinder
        ' After restarting on the moved binder, the outside document keeps its path, and the 12
        ' others must start with the new folder and exist there.
        Assert.True(gApp.RestartApplication(False))
        Assert.Equal(outside, Documents("Document_Category = 'Outside'").Single()("Document_Path").ToString)
        Dim moved As String() = Documents("Document_Category <> 'Outside'").Select(Function(d) d("Document_Path").ToString).ToArray
        Assert.Equal(12, moved.Length)
        Assert.All(moved, Sub(p) Assert.StartsWith(newFolder, p))
        Assert.All(moved, Sub(p) Assert.True(File.Exists(p)))
    End Sub

End Class
