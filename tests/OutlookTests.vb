''' <summary>
''' Runs the Outlook features through the global gOutlook, gApp and gFeatures objects against a mail
''' store whose root comes from the OUTLOOK_STORE environment variable. Results are checked through
''' files in that store. Drafts are found by taking a snapshot of the Drafts folder before an action
''' and then expecting exactly one new .eml file after it. Opened messages show up as lines in
''' displayed.log. The tests cover reading messages into a DataTable, filtered text search, adding a
''' message to a project, e-mailing a document, and e-mailing a mailbox of renamed files.
''' </summary>
Public Class OutlookTests

    Private ReadOnly _store As String = Environment.GetEnvironmentVariable("OUTLOOK_STORE")

    Private Function NewDrafts() As String()
        Dim drafts As String = Path.Combine(_store, "Drafts")
        ' An empty array is returned when Drafts does not exist yet, so the first snapshot still
        ' works and Except later yields only the new draft.
        If Not Directory.Exists(drafts) Then Return New String() {}
        Return Directory.GetFiles(drafts, "*.eml")
    End Function

    <Fact>
    Public Sub SelectedMessagesAreReadIntoTheTable()
        Dim messages As DataTable = gOutlook.CreateDataTableFromOutlook(False, True, True, True, "")

        ' Assert.Equal on sequences compares element by element, so the rows must come back in
        ' exactly this order.
        Assert.Equal({"Alice Smith", "Bob Jones", "Carol White"}, messages.Rows.Cast(Of DataRow).Select(Function(r) r("Sender_Name").ToString))
        Assert.Equal({"High", "Normal", "Low"}, messages.Rows.Cast(Of DataRow).Select(Function(r) r("Importance_Tag").ToString))
        Assert.Equal({"No", "Yes", "No"}, messages.Rows.Cast(Of DataRow).Select(Function(r) r("Read_Status").ToString))
        Dim budget As DataRow = messages.Rows(1)
        ' Outlook_KeyID holds the message's path inside the store, and the same value is used as
        ' the ID elsewhere.
        Assert.Equal("Inbox/02-budget.eml", budget("Outlook_KeyID").ToString)
        Assert.Contains("Bob Jones here: the Q3 budget is attached", budget("Email_Message").ToString)
        ' Each body check pairs a phrase that must be present with text from the same message that
        ' must be absent, so Email_Message holds only part of the message source.
        Assert.DoesNotContain("Finance Office", budget("Email_Message").ToString)
        ' Attachments are written to disk, and the column holds the path of an existing file.
        Assert.True(File.Exists(budget("Attached_Files").ToString))
        Assert.Contains("The kickoff meeting is on Monday", messages.Rows(0)("Email_Message").ToString)
        Assert.DoesNotContain("Acme Builders", messages.Rows(0)("Email_Message").ToString)
    End Sub

    <Fact>
    Public Sub TextSearchLooksInThePickedFolderAndItsSubfoldersWithTheFilters()
        Dim found As DataTable = gOutlook.SearchFoldersByTextValue("SURVEY")
        ' The search ignores case: this call uses "SURVEY" and later calls use "survey". Titles
        ' are sorted in descending order before comparing, so result order does not matter.
        Assert.Equal({"Site survey results", "Project kickoff"}, found.Rows.Cast(Of DataRow).Select(Function(r) r("Subject_Text").ToString).OrderByDescending(Function(s) s))

        ' Each extra argument is a filter that narrows the same search to one message: sender
        ' here, then importance, then a date condition.
        Assert.Single(gOutlook.SearchFoldersByTextValue("survey", "Dan Brown").Rows)
        Assert.Single(gOutlook.SearchFoldersByTextValue("survey", "", "", "High").Rows)
        ' The date filter is a comparison operator and a date joined by "|".
        Assert.Single(gOutlook.SearchFoldersByTextValue("survey", "", "", "", ">=|12/01/2026").Rows)
        Assert.Empty(gOutlook.SearchFoldersByTextValue("no such words").Rows)
    End Sub

    <Fact>
    Public Sub MessageIsAddedToAProjectAndOpensInOutlook()
        OpenNewBinder("Mail")
        gProjectList.CreateSampleProject()
        gTreeview.LoadData("Food for Thought", True)

        ' The project must exist in the loaded tree before the message can be added to it.
        Assert.True(gApp.AddOutlookMessages("Food for Thought", "", "Inbox/02-budget.eml"))

        ' Both the message row and the row for its saved attachment are filed under the "Outlook
        ' Messages" category.
        Dim added As DataRow() = gData.ReadDataTable(gData.CurrentConnectionString, gApp.TBL_ItemTable, "", "", "Document_Category = 'Outlook Messages'", "", False).Rows.Cast(Of DataRow).ToArray
        Dim message As DataRow = added.Single(Function(r) r("Document_Type").ToString = "Outlook")
        Assert.Equal("Inbox/02-budget.eml", message("Outlook_ID").ToString)
        Assert.Contains(added, Function(r) r("Document_Path").ToString.EndsWith("_Budget.csv") AndAlso File.Exists(r("Document_Path").ToString))

        ' OpenMailItem takes the item's key, not its Outlook_ID, and resolves the message from
        ' that key.
        gApp.OpenMailItem(message(FLD_KEYID).ToString)
        ' The store appends each displayed message ID plus a line feed, so EndsWith checks only
        ' the latest display.
        Assert.EndsWith("Inbox/02-budget.eml" & vbLf, File.ReadAllText(Path.Combine(_store, "displayed.log")))
    End Sub

    <Fact>
    Public Sub EmailingADocumentLeavesADraftWithItAttached()
        OpenNewBinder("EmailDoc")
        gProjectList.CreateSampleProject()
        Dim apples As DataRow = gData.ReadDataRow(gData.CurrentConnectionString, gApp.TBL_ItemTable, "", "Document_Name = 'Apples'")
        Dim before As String() = NewDrafts()

        gApp.OpenEmailMailboxDocument(apples(FLD_KEYID).ToString, True, False, False)

        ' Single fails when zero drafts or more than one draft were written.
        Dim draft As String = NewDrafts().Except(before).Single()
        Dim lines As String() = File.ReadAllLines(draft)
        Assert.Contains("Subject: Apples", lines)
        Assert.Contains(lines, Function(l) l.Contains("This file lists a number of ways to preserve Apples."))
        ' Substring(12) strips the 12-character "Attachment: " prefix, leaving a file name
        ' relative to the draft's folder.
        Dim attached As String = lines.Single(Function(l) l.StartsWith("Attachment: ")).Substring(12)
        Assert.Equal("Apples are best eaten fresh, but you can preserve Apples in a variety of ways.", File.ReadAllText(Path.Combine(Path.GetDirectoryName(draft), attached)))
    End Sub

    <Fact>
    Public Sub MailboxRenamesKeepEveryFileForTheEmail()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "mailbox-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        For Each fileName As String In {"Notes.txt", "Plan.txt", "README"}
            File.WriteAllText(Path.Combine(folder, fileName), fileName & " text")
        Next
        ' Closing first makes the mailbox start with only the three files added here.
        gFeatures.CloseMailbox()
        ' AddFileToMailbox takes several paths joined by "|".
        gFeatures.AddFileToMailbox(String.Join("|", {"Notes.txt", "Plan.txt", "README"}.Select(Function(f) Path.Combine(folder, f))))
        Dim box As dlgMailbox = gFeatures._dlgMail
        ' Renaming "Notes.txt" to "Notes" keeps the extension and gives "Notes.txt" again.
        ' Renaming "Plan.txt" to "Notes" would duplicate that name, so Plan.txt stays as it is.
        ' "README" has no extension and becomes "ReadMe2". None of these may show an error.
        For Each rename As String() In {({"Notes.txt", "Notes"}), ({"Plan.txt", "Notes"}), ({"README", "ReadMe2"})}
            box.lstFiles.SelectedItem = rename(0)
            Using answers As New Dialogs(DialogResult.OK, Sub(f) Dialogs.AnswerInputBox(f, rename(1)))
                box.miRename.PerformClick()
                Assert.False(answers.ErrorShown)
            End Using
        Next
        Assert.Equal({"Notes.txt", "Plan.txt", "ReadMe2"}, box.lstFiles.Items.Cast(Of String).OrderBy(Function(i) i))

        Dim before As String() = NewDrafts()
        box.btnEmail.PerformClick()
        Dim draft As String = NewDrafts().Except(before).Single()
        Dim attached As String() = File.ReadAllLines(draft).Where(Function(l) l.StartsWith("Attachment: ")).Select(Function(l) File.ReadAllText(Path.Combine(Path.GetDirectoryName(draft), l.Substring(12)))).ToArray
        ' Every original file's text must reach the draft, including the file whose rename was
        ' refused.
        Assert.Equal({"Notes.txt text", "Plan.txt text", "README text"}, attached.OrderBy(Function(t) t))
        gFeatures.CloseMailbox()
    End Sub

End Class
