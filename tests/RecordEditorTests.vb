''' <summary>
''' Drives the record editor (a ctrlForm hosted in dialogs) from the time clock, the item table, the
''' settings list, Preferences and the calendar, mostly in a fresh binder made by OpenNewBinder.
''' Modal dialogs are answered by a Dialogs scope. The lambda given to that scope receives each form
''' as it opens, fills fields through the editor and clicks a button. The scope also records errors
''' and message captions for the assertions. Outcomes are checked by reading rows back through gData
''' or by inspecting a list dialog that is still open.
''' </summary>
Public Class RecordEditorTests

    Private Shared Function Editor(f As Form) As ctrlForm
        ' Single throws unless the dialog hosts exactly one ctrlForm among its top-level controls.
        Return f.Controls.OfType(Of ctrlForm).Single()
    End Function

    Private Shared Function TimeEntry(taskName As String) As DataRow
        ' Rows(0) takes the first matching entry and throws when none matches.
        Return gData.ReadDataTable(gData.CurrentConnectionString, gApp.TBL_Timeclock, "", "", "Task_Name = '" & taskName & "'", "", False).Rows(0)
    End Function

    <Fact>
    Public Sub NewTimeEntryFromAllTimeEntriesIsListed()
        OpenNewBinder("NewEntry")
        Using answers As New Dialogs(DialogResult.OK, Sub(f)
                                                          Editor(f).SetFieldValue("Task_Name", "Review")
                                                          Editor(f).SetFieldValue("Total_Hours", "1")
                                                          Editor(f).SetFieldValue("Total_Minutes", "15")
                                                          Editor(f).SetFieldValue("Total_Seconds", "0")
                                                          Editor(f).btnOK.PerformClick()
                                                      End Sub)
            gTimeclock.ShowDataList()
            Dim list As dlgTable = Application.OpenForms.OfType(Of dlgTable).Last()
            ' New opens the editor, which the lambda above fills and confirms. The list must then
            ' show the new record without being reopened.
            list.btnNew.PerformClick()
            Assert.False(answers.ErrorShown)
            ' The totals of 1 h, 15 min and 0 s are shown as "01:15:00" after the task name.
            Assert.Contains(list.lstRecords.Items.Cast(Of Object), Function(i) i.ToString.EndsWith("Review - 01:15:00"))
            list.Close()
        End Using
    End Sub

    <Fact>
    Public Sub EditedTotalsAreKeptWhileTimerEntriesComeFromTheirTimeText()
        OpenNewBinder("EditEntry")
        ' The time text "00:00:04" is stored as totals, giving Total_Seconds = 4.
        Assert.True(gTimeclock.AddTimeEntry("Design", Date.Today, "00:00:04", Date.Now, Date.Now))
        Dim entry As DataRow = TimeEntry("Design")
        Assert.Equal(4, CInt(entry("Total_Seconds")))

        Using answers As New Dialogs(DialogResult.OK, Sub(f)
                                                          ' Only hours and seconds are edited, and minutes
                                                          ' keep their stored 0.
                                                          Editor(f).SetFieldValue("Total_Hours", "2")
                                                          Editor(f).SetFieldValue("Total_Seconds", "30")
                                                          Editor(f).btnOK.PerformClick()
                                                      End Sub)
            ' A non-empty return means the edit was saved.
            Assert.NotEqual("", gTimeclock.AddEditRecord(entry(FLD_KEYID).ToString, False, False))
        End Using
        entry = TimeEntry("Design")
        ' The edited totals 2/0/30 are kept rather than recomputed from the old "00:00:04".
        ' Time_Text and the record ID are rebuilt from them as "02:00:30".
        Assert.Equal({2, 0, 30}, {CInt(entry("Total_Hours")), CInt(entry("Total_Minutes")), CInt(entry("Total_Seconds"))})
        Assert.Equal("02:00:30", entry("Time_Text").ToString)
        Assert.EndsWith("Design - 02:00:30", entry(FLD_RECORDID).ToString)
    End Sub

    <Fact>
    Public Sub AddCategoryKeepsTheCategoryList()
        OpenNewBinder("Categories")
        gProjectList.CreateSampleProject()
        gTreeview.LoadData("Food for Thought", True)
        Dim categories As String() = Nothing
        ' Called for each dialog in turn: first the item editor, then the input box that the
        ' category button opens.
        Dim editFileInfo = Sub(f As Form)
                               If TypeOf f Is dlgForm Then
                                   ' The button beside Document_Category asks for a new category,
                                   ' which the Else branch answers with "Receipts".
                                   CType(Editor(f).FindMyControl("Document_Category_0"), Button).PerformClick()
                                   categories = CType(Editor(f).FindMyControl("Document_Category"), ComboBox).Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray
                                   ' Cancel discards the item edit, so the category list read just
                                   ' before holds what the button alone produced.
                                   Editor(f).btnCancel.PerformClick()
                               Else
                                   Dialogs.AnswerInputBox(f, "Receipts")
                               End If
                           End Sub
        Using answers As New Dialogs(DialogResult.OK, editFileInfo)
            Dim apples As String = gData.ReadDataRow(gData.CurrentConnectionString, gApp.TBL_ItemTable, "", "Document_Name = 'Apples'")(FLD_KEYID).ToString
            gApp.AddEditRecord(apples, gApp.TBL_ItemTable, False)
        End Using
        ' The expected list has a blank first entry and the remaining categories sorted, with the
        ' new one in its alphabetical place and all existing categories kept.
        Assert.Equal({"", "Breads", "Desserts", "Fruit", "Receipts", "Vegetables"}, categories)
    End Sub

    ''' <summary>Picks a field in the list's Filter By box, as a user does with the mouse.</summary>
    Private Shared Sub PickFilter(list As dlgTable, fieldLabel As String)
        list.cboFilter.SelectedItem = fieldLabel
        ' Opening and closing the drop-down replays a mouse pick, so handlers tied to the
        ' drop-down run as well as the selection change.
        list.cboFilter.ComboBox.DroppedDown = True
        list.cboFilter.ComboBox.DroppedDown = False
    End Sub

    <Fact>
    Public Sub FilterOnAnEmptyListShowsNoError()
        OpenNewBinder("EmptyFilter")
        Using answers As New Dialogs(DialogResult.OK)
            gTimeclock.ShowDataList()
            Dim list As dlgTable = Application.OpenForms.OfType(Of dlgTable).Last()
            PickFilter(list, "Task Date")
            ' Picking a filter field on an empty list must raise no message box at all.
            Assert.Empty(answers.MessageCaptions)
            list.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SystemSettingsFilterNarrowsByItsOwnFields()
        OpenNewBinder("SettingsFilter")
        ' Two settings exist, so a filter that works leaves exactly one.
        gSettings.SaveSystemSetting("CopyFilesToDB", "1")
        gSettings.SaveSystemSetting("Application Project Title", "Filtered")
        Using answers As New Dialogs(DialogResult.OK, Sub(f)
                                                          Dim pick As dlgInfo = CType(f, dlgInfo)
                                                          ' Filtering on Setting Name opens a dlgInfo of
                                                          ' values, and one value is chosen from it.
                                                          pick.lstSelect.SelectedItem = "CopyFilesToDB"
                                                          pick.btnOK.PerformClick()
                                                      End Sub)
            gSettings.ShowDataList()
            Dim list As dlgTable = Application.OpenForms.OfType(Of dlgTable).Last()
            PickFilter(list, "Setting Name")
            Assert.Single(list.lstRecords.Items)
            list.Close()
        End Using
    End Sub

    <Fact>
    Public Sub PreferencesShowTheSavedProjectTitle()
        OpenNewBinder("Title")
        gSettings.SaveSystemSetting("Application Project Title", "Client Work")
        Dim shownTitle As String = ""
        Using answers As New Dialogs(DialogResult.OK, Sub(f)
                                                          ' The title is read while the dialog is open, then
                                                          ' Cancel closes it.
                                                          shownTitle = CType(f, dlgPrefs).txtProjectName.Text
                                                          CType(f, dlgPrefs).btnCancel.PerformClick()
                                                      End Sub)
            ' ShowPreferences returns False when the dialog is cancelled.
            Assert.False(New dlgPrefs().ShowPreferences())
        End Using
        Assert.Equal("Client Work", shownTitle)
    End Sub

    <Fact>
    Public Sub CalendarCancelKeepsTheDateAndContinueTakesTheSelection()
        Dim dateBox As New TextBox With {.Text = "01/15/2026"}
        Using answers As New Dialogs(DialogResult.OK, Sub(f) CType(f, dlgCalendar).btnCancel.PerformClick())
            ' OpenCalendar is an event handler and receives the text box as its sender.
            Call New ctrlForm().OpenCalendar(dateBox, EventArgs.Empty)
        End Using
        Assert.Equal("01/15/2026", dateBox.Text)

        Using answers As New Dialogs(DialogResult.OK, Sub(f)
                                                          CType(f, dlgCalendar).MonthCalendar1.SetDate(#3/2/2026#)
                                                          CType(f, dlgCalendar).btnOK.PerformClick()
                                                      End Sub)
            Call New ctrlForm().OpenCalendar(dateBox, EventArgs.Empty)
        End Using
        ' The text is converted with CDate, so only the date value is compared, not its format.
        Assert.Equal(#3/2/2026#, CDate(dateBox.Text))
    End Sub

End Class
