' Keeps the Project_List table: it describes the table's schema, builds blank rows, and runs add,
' edit and delete through a dialog. It also copies a project along with its child item records,
' creates a sample project, and deletes file folders that match no project key. Every member
' shares the pipe-delimited field strings, the cached empty table, the connection string and the
' dialog field. AddEditRecord reads or creates a row, passes it to a new dlgForm, and saves it
' when the dialog returns text. If the RecordID changed, the child items are told the new parent
' name.
Imports System.IO

Friend NotInheritable Class gProjectList
    ''' <summary>
    ''' Template table whose schema comes from the field strings. CreateNewRow builds it on its
    ''' first call and reuses it after that; rows are only created from it, never added to it.
    ''' </summary>
    Private Shared _emptyTbl As DataTable = Nothing
    ''' <summary>
    ''' Set once when the type is first used; each public method reloads it from
    ''' gData.CurrentConnectionString if it is empty.
    ''' </summary>
    Friend Shared _connString As String = gData.CurrentConnectionString
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below get the dialog's events. It holds a form
    ''' only while AddEditRecord has the dialog open.
    ''' </summary>
    Private Shared WithEvents _dlgForm As dlgForm = Nothing
    Private Shared _tableName As String = "Project_List"
    ''' <summary>
    ''' Each _fld* string has six pipe-separated positions, and each position is the same field in
    ''' every string. For example, position 6 is RecordID: VARCHAR, length 255, calc [Project_Name].
    ''' Adding a field means adding one entry to every string.
    ''' </summary>
    Private Shared _fldNames As String = "KeyID|Project_Name|Description|IsActive|EditDate|RecordID"
    Private Shared _fldLabels As String = "System Key|Project Name|Description|This Is an ACTIVE Project|Edit Date|Record ID"
    Private Shared _fldTypes As String = "VARCHAR|VARCHAR|TEXT|VARCHAR|DATETIME|VARCHAR"
    ''' <summary>
    ''' A length of 0 is given for the TEXT and DATETIME fields, which have no fixed size.
    ''' </summary>
    Private Shared _fldLengths As String = "50|100|0|4|0|255"
    Private Shared _fldFormats As String = "sys||x|sys|dt|"
    Private Shared _fldRequired As String = "|x||||"
    ''' <summary>
    ''' "x" marks the fields shown: Project_Name, Description and IsActive. KeyID, EditDate and
    ''' RecordID are not shown.
    ''' </summary>
    Private Shared _fldVisible As String = "|x|x|x||"
    ''' <summary>
    ''' Only RecordID has a calc entry, and it names [Project_Name].
    ''' </summary>
    Private Shared _fldCalcs As String = "|||||[Project_Name]"
    Private Shared _fldControls As String = "txt|txt|txt-mm|chktxt|txt|txt"
    Private Shared _fldButtons As String = "|||||"
    Private Shared _fldWidths As String = "1|1|1|1|1|1"
    Private Shared _fldGroups As String = "|||||"
    Private Shared _fldSections As String = "|||||"
    Private Shared _defaultFormWidth As Integer = 400
    Private Shared _allowControlStretch As Boolean = True
    Private Shared _objectName As String = "Project"
    Private Shared _filterFields As String = ""
    ''' <summary>
    ''' CopyBaseRecord writes the copied project's new name into this column.
    ''' </summary>
    Private Shared _objectFldName As String = "Project_Name"
    ''' <summary>
    ''' Child item rows point to a project through FLD_PARENTKEY. Deleting a project deletes them by
    ''' that key.
    ''' </summary>
    Private Shared _childTable As String = "Project_List_Items"
    '''APP-SPECIFIC FUNCTIONS
    Friend Shared Function ReadDesign() As String
        ' The result is empty if the table fails validation or an exception is logged. Otherwise
        ' it is one "name = value" line per design string.
        Dim design As String = ""
        Try
            If gData.ValidateTable(_connString, _tableName, _fldNames, _fldTypes, _fldLengths, True) Then
                'read the properties into a textstring
                design = "tableName = " & _tableName &
                    ControlChars.CrLf & "fldNames = " & _fldNames &
                    ControlChars.CrLf & "fldLabels = " & _fldLabels &
                    ControlChars.CrLf & "fldTypes = " & _fldTypes &
                    ControlChars.CrLf & "fldLengths = " & _fldLengths &
                    ControlChars.CrLf & "fldFormats = " & _fldFormats &
                    ControlChars.CrLf & "fldRequired = " & _fldRequired &
                    ControlChars.CrLf & "fldVisible = " & _fldVisible &
                    ControlChars.CrLf & "fldCalcs = " & _fldCalcs &
                    ControlChars.CrLf & "fldControls = " & _fldControls &
                    ControlChars.CrLf & "fldButtons = " & _fldButtons &
                    ControlChars.CrLf & "fldWidths = " & _fldWidths &
                    ControlChars.CrLf & "fldGroupss = " & _fldGroups &
                    ControlChars.CrLf & "fldSections = " & _fldSections
            End If
        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
        Return design
    End Function
    ''' <summary>
    ''' Returns Nothing if the template table can't be built or an exception is logged. Callers
    ''' check for Nothing before using the row.
    ''' </summary>
    Friend Shared Function CreateNewRow(Optional ByVal addDefaultValues As Boolean = False) As DataRow
        Dim newRow As DataRow = Nothing
        Try
            ' If CreateEmptyTable returns Nothing, the cache stays empty and the next call tries
            ' again.
            If _emptyTbl Is Nothing Then
                _emptyTbl = mData.CreateEmptyTable(_fldNames, _fldTypes, _tableName, False)
            End If
            ' NewRow gives a detached row with the template's columns. Saving it is left to the
            ' caller.
            If _emptyTbl IsNot Nothing Then newRow = _emptyTbl.NewRow()
            If newRow IsNot Nothing And addDefaultValues = True Then
                ' Defaults for a new record: a fresh unique key, active set to "Yes", and the
                ' current time as the edit date.
                newRow(FLD_KEYID) = CreateUniqueID()
                newRow(FLD_ACTIVE) = "Yes"
                newRow(FLD_EDITDATE) = Date.Now()
            End If
        Catch ex As Exception
            WriteToLog(ex, False, "")
        End Try
        Return newRow
    End Function
    ''' <summary>
    ''' The return value is "DELETED", the saved record's RecordID, or an empty string if the user
    ''' cancels, nothing is saved, or an error occurs. recordKeyID is ByRef, so it is cleared on
    ''' delete and set to the saved key on save.
    ''' </summary>
    Friend Shared Function AddEditRecord(ByRef recordKeyID As String,
                                         ByRef isNewRecord As Boolean,
                                         ByVal deleteRecord As Boolean,
                                         Optional ByVal alternateFilter As String = "") As String
        AddEditRecord = ""
        Dim selectedRecord As DataRow = Nothing
        Dim dlgTitle As String = "Edit " & _objectName & " List"
        Dim priorRecordID As String = ""
        Try
            If _connString.Length = 0 Then _connString = gData.CurrentConnectionString
            If deleteRecord = True Then
                If MessageBox.Show("Are you sure you want to remove this " & _objectName & "? " &
                     "NOTE: NO FILES WILL BE DELETED; only the links.",
                     "Remove " & _objectName & ", Delete Links?",
                     MessageBoxButtons.YesNo,
                     MessageBoxIcon.Question) = DialogResult.Yes Then
                    'Code to remove the Base Record and any associated Item records
                    Dim countRecords As Integer = gData.DeleteByQueryOrKey(_connString, _tableName, "", recordKeyID, False)
                    If countRecords > 0 Then
                        ' Single quotes in the key are doubled so the value stays inside the SQL
                        ' string literal.
                        countRecords = gData.DeleteByQueryOrKey(_connString, _childTable, FLD_PARENTKEY & " = '" & recordKeyID.Replace("'", "''") & "'", "", False)
                        AddEditRecord = "DELETED"
                        recordKeyID = ""
                    End If
                End If
                ' Leaves whether or not the user confirmed; answering No returns an empty string
                ' and deletes nothing.
                Exit Function
            Else
                If isNewRecord = True Then
                    selectedRecord = CreateNewRow(True)
                    dlgTitle = "Add " & _objectName
                Else
                    ' An existing record is read by key, or by alternateFilter when the caller
                    ' gives one.
                    selectedRecord = gData.ReadDataRow(_connString, _tableName, recordKeyID, alternateFilter, False)
                End If
            End If
            If selectedRecord IsNot Nothing Then
                _dlgForm = New dlgForm
                ' The RecordID is captured before the dialog so a rename can be detected after
                ' saving.
                priorRecordID = selectedRecord.Item(FLD_RECORDID).ToString
                ' An empty result from the dialog means it was cancelled, so nothing is saved.
                AddEditRecord = _dlgForm.AddEditRecord(selectedRecord, isNewRecord, _tableName, dlgTitle, _defaultFormWidth, _allowControlStretch)
                If AddEditRecord.Length > 0 Then
                    Dim countRecords As Integer = gData.SaveDataRow(selectedRecord, _connString, _tableName, _fldNames, _fldTypes, isNewRecord, True)
                    If countRecords > 0 Then
                        AddEditRecord = selectedRecord.Item(FLD_RECORDID).ToString
                        recordKeyID = selectedRecord.Item(FLD_KEYID).ToString
                        ' Example: an existing project renamed from "Alpha" to "Beta" has prior
                        ' RecordID "Alpha" and new "Beta". The child items are then updated
                        ' through UpdateParentName(key, "Alpha", "Beta"). New records and
                        ' unchanged names skip this step.
                        If isNewRecord = False And priorRecordID.Length > 0 Then
                            If priorRecordID <> AddEditRecord Then gProjectListItems.UpdateParentName(recordKeyID, priorRecordID, AddEditRecord)
                        End If
                    End If
                End If
                ' Setting the WithEvents field to Nothing detaches the handlers until the next
                ' dialog is created.
                _dlgForm.Close()
                _dlgForm = Nothing
            End If
        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
    End Function
    ''' <summary>
    ''' Returns the new project name on success, or an empty string if the copy is refused,
    ''' cancelled or fails.
    ''' </summary>
    Friend Shared Function CopyBaseRecord(ByVal baseName As String) As String
        CopyBaseRecord = ""
        Dim selectedBaseRecord As DataRow = Nothing
        Try
            Dim selectSQL As String = ""
            Dim msgQuestion As String = ""
            Dim newBaseName As String = ""
            Dim selectedBaseID As String = ""
            Dim baseKeyID As String = ""
            If _connString.Length = 0 Then _connString = gData.CurrentConnectionString
            If baseName.Length > 0 Then
                ' The tree view's key for that name is tried first. Only if it gives no key is the
                ' row looked up by a RecordID equal to the name.
                selectedBaseID = gTreeview.BaseKeyIDByName(baseName)
                If selectedBaseID.Length = 0 Then selectSQL = FLD_RECORDID & " = '" & baseName.Replace("'", "''") & "'"
                selectedBaseRecord = gData.ReadDataRow(_connString, _tableName, selectedBaseID, selectSQL, False)
                If selectedBaseRecord IsNot Nothing Then
                    msgQuestion = "Do you want to copy '" & baseName & "' and any files linked to it?"
                    If MessageBox.Show(msgQuestion, "Copy This " & _objectName & "?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ' Asks again until the entered name matches no existing RecordID. An empty
                        ' entry, such as from Cancel, ends the loop only when no record has an
                        ' empty RecordID. Then the length check below skips the copy.
                        Do
                            newBaseName = InputBox("Please enter the new " & _objectName & " Name", "Copy " & baseName & " As...", newBaseName)
                            selectSQL = FLD_RECORDID & " = '" & newBaseName.Replace("'", "''") & "'"
                            Dim testRow As DataRow = gData.ReadDataRow(_connString, _tableName, "", selectSQL, False)
                            If testRow Is Nothing Then
                                Exit Do
                            Else
                                MessageBox.Show("This " & _objectName & ", '" & newBaseName & "', already exists. Please enter a new " & _objectName & " name.",
                                                "Duplicate Record", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Loop
                        If newBaseName.Length > 0 Then
                            ' The row just read is changed in place to get a new key and name. It
                            ' is then saved as a new record, so the source record in the table is
                            ' left unchanged.
                            selectedBaseRecord.BeginEdit()
                            baseKeyID = CreateUniqueID()
                            selectedBaseRecord.Item(FLD_KEYID) = baseKeyID
                            selectedBaseRecord.Item(_objectFldName) = newBaseName
                            selectedBaseRecord.EndEdit()
                            Dim countUpdated As Integer = ValidateAndSaveDataRow(selectedBaseRecord, True)
                            ' Child items are copied under the new key only when exactly one row
                            ' was saved. A return of 0 (failed validation) or -1 (error) leaves no
                            ' copy of the items.
                            If countUpdated = 1 Then 'the base copy was successful
                                Dim countItemsCreated As Integer = gProjectListItems.CopyItemRecordsByBaseKey(selectedBaseID, baseName, baseKeyID, newBaseName)
                                CopyBaseRecord = newBaseName
                            End If
                        End If
                        'DialogResult.No means do not copy the base or the associated files.
                    End If
                End If
            End If
        Catch ex As Exception
            WriteToLog(ex, True, "")
        Finally
            selectedBaseRecord = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Each subfolder of the app files folder is named after a project KeyID. A folder whose name
    ''' matches no KeyID in the table is deleted without asking, and then a count is reported.
    ''' </summary>
    Friend Shared Sub CleanupOrphanFiles()
        Dim filesFolder As String = gApp.AppFilesFolder("", True)
        Dim refTbl As DataTable = Nothing
        Dim saveFolders As New List(Of String)
        Dim confirmMsg As String = ""
        Dim arrayOrphans As Integer = 0
        Dim folderID As String = "" 'to hold the keyID, and then the folder name
        Dim x As Integer = 0
        Dim y As Integer = 0
        Try
            If _connString.Length = 0 Then _connString = gData.CurrentConnectionString
            If filesFolder.Length > 0 Then
                ' GetDirectories returns full paths of the direct subfolders only. The loop
                ' reduces each one to its last path segment.
                Dim appDirs As String() = Directory.GetDirectories(filesFolder)
                If appDirs IsNot Nothing Then
                    If appDirs.Length > 0 Then
                        x = appDirs.GetUpperBound(0)
                        y = 0
                        Do While y <= x
                            folderID = appDirs(y)
                            'should return the full path of a folder named after a record key
                            'strip out the trailing "\"
                            folderID = folderID.TrimEnd("\"c)
                            'keep only the folder's own name
                            folderID = IO.Path.GetFileName(folderID)
                            'This should have left us only the 32-bit key for the Table record.
                            saveFolders.Add(folderID)
                            y += 1
                        Loop
                        'by this point, we placed the ProjectID key for all folders into the array
                        If saveFolders.Count > 0 Then
                            ' The whole project table is read once, and each folder name is looked
                            ' up in memory.
                            refTbl = gData.ReadDataTable(_connString, _tableName, _fldNames, _fldTypes, "", "", True)
                            If refTbl IsNot Nothing Then
                                ' If the table exists but has no rows, no folder is marked to
                                ' keep, so every subfolder is treated as an orphan.
                                If refTbl.Rows.Count > 0 Then
                                    'RUN THRU ALL THE RECORDS, and remove any keyID where record exists
                                    x = saveFolders.Count - 1
                                    y = 0
                                    Do While y <= x
                                        ' Folders to keep are blanked rather than removed from the
                                        ' list, so indices stay in line with the fixed upper bound
                                        ' x.
                                        Dim testRows As DataRow() = refTbl.Select(FLD_KEYID & " = '" & saveFolders(y).Replace("'", "''") & "'")
                                        If testRows IsNot Nothing Then
                                            If testRows.Length > 0 Then
                                                'The project record exists, so keep the folder
                                                saveFolders(y) = ""
                                            End If
                                            testRows = Nothing
                                        End If
                                        y += 1
                                    Loop
                                End If
                            Else
                                ' Without the project list no folder is known to be an orphan.
                                saveFolders.Clear()
                            End If
                            x = saveFolders.Count - 1
                            y = 0
                            Do While y <= x
                                If saveFolders(y).Length > 0 Then 'this is a folder to delete
                                    ' The path is built by plain concatenation, which relies on
                                    ' filesFolder ending with a path separator.
                                    Dim noFolder As String = filesFolder & saveFolders(y) & "\"
                                    If Directory.Exists(noFolder) = True Then
                                        DeleteFolder(noFolder)
                                        ' A folder is counted only if it is really gone after
                                        ' DeleteFolder; a folder that could not be deleted keeps
                                        ' its name in the list.
                                        If Directory.Exists(noFolder) = False Then
                                            arrayOrphans += 1
                                            saveFolders(y) = ""
                                        End If
                                    End If
                                End If
                                y += 1
                            Loop
                        Else
                            arrayOrphans = -1
                        End If
                        ' Example: three folders removed gives "3 Orphan Project folders have been
                        ' deleted." No folders gives the none-found text. The message is shown
                        ' only when the files folder has at least one subfolder.
                        Select Case arrayOrphans
                            Case -1, 0 'no folders returned
                                confirmMsg = "No Orphan Project files were found."
                            Case 1
                                confirmMsg = "One Orphan Project folder has been deleted."
                            Case Else
                                confirmMsg = FormatNumber(arrayOrphans, 0) & " Orphan Project folders have been deleted."
                        End Select
                        If confirmMsg.Length > 0 Then
                            MessageBox.Show(confirmMsg, "Cleanup Complete!",
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' The tree is reloaded with the same base selected, so it no longer
                            ' shows deleted folders.
                            Dim selectedBaseName As String = gTreeview.SelectedBaseName()
                            gTreeview.LoadData(selectedBaseName, True)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteToLog(ex, True, "")
        Finally
            refTbl = Nothing
        End Try
    End Sub
    '''FORM EVENTS 
    Private Shared Sub FormButtonClicked(ByRef ctrlF As ctrlForm,
                                         ByVal fldName As String,
                                         ByVal btnText As String) Handles _dlgForm._ButtonClicked
        Dim selectedPos As Integer = 0
        Try
            Select Case fldName
            End Select
        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
    End Sub
    Private Shared Sub FormFieldValueChanged(ByRef ctrlFrm As ctrlForm,
                                             ByVal fldName As String,
                                             ByVal fldValue As String) _
                                             Handles _dlgForm._FieldValueChanged
        Try
            If ctrlFrm IsNot Nothing Then
            End If
        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
    End Sub
    Private Shared Sub FormFillLists(ByRef ctrlF As ctrlForm) Handles _dlgForm._FillLists
        'this event allows you to update control lists
        Dim selectedPos As Integer = 0
        Try
            If ctrlF IsNot Nothing Then
            End If
        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
    End Sub
    Private Shared Sub FormValidateInput(ByRef ctrlFrm As ctrlForm,
                                          ByRef recordValidated As Boolean,
                                          ByRef dRow As DataRow,
                                          isNewRecord As Boolean) Handles _dlgForm._ValidateInput
        'NOTE: This runs AFTER the base validation code
        Try
            ' Sets recordValidated from the shared row validation, called with the same design
            ' strings used for saving. The last argument here is True, while
            ' ValidateAndSaveDataRow passes False.
            recordValidated =
                gForms.ValidateRow(dRow, _fldNames, _fldLabels, _fldTypes, _fldFormats, _fldCalcs, _fldRequired, True)
        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
    End Sub
    'FORM FUNCTIONS
    Friend Shared Sub CreateSampleProject()
        'It creates a sample project
        Dim sampleName As String = "Food for Thought"
        Try
            ' The row starts with a new key, "Yes" for active and the current time, and is then
            ' given its name and description.
            Dim projRow As DataRow = CreateNewRow(True)
            If projRow IsNot Nothing Then
                projRow.Item("Project_Name") = sampleName
                projRow.Item("Description") = "This is an example of a Project record."
                Dim count As Integer = ValidateAndSaveDataRow(projRow, True)
                Dim baseID As String
                ' Sample items are created only after the project row saves, because they need its
                ' new key as their parent.
                If count > 0 Then
                    baseID = projRow.Item(FLD_KEYID).ToString()
                    If gProjectListItems.CreateSampleProjectItems(baseID, sampleName) Then
                        ' The sample name is stored as the tree view's last base name only when
                        ' the items were also created.
                        UserPrefSave("TreeviewPrefs", "LastBaseName", sampleName, False)
                    End If
                End If

            End If
        Catch ex As Exception
            WriteToLog(ex, False, "")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the SaveDataRow count when validation passes, 0 when validation fails, and -1 only
    ''' when an exception occurs. CopyBaseRecord needs exactly 1; CreateSampleProject needs any
    ''' value above 0.
    ''' </summary>
    Private Shared Function ValidateAndSaveDataRow(ByRef dRow As DataRow, ByVal isNewRecord As Boolean) As Integer
        'This function validates and saves the incoming record. 
        'It returns the record count if successful, or -1 if unsuccessful.
        Dim countRtn As Integer = 0
        Try
            If _connString.Length = 0 Then _connString = gData.CurrentConnectionString
            If gForms.ValidateRow(dRow, _fldNames, _fldLabels, _fldTypes, _fldFormats, _fldCalcs, _fldRequired, False) = True Then
                countRtn = gData.SaveDataRow(dRow, _connString, _tableName, _fldNames, _fldTypes, isNewRecord, False)
            End If
        Catch
            countRtn = -1
        End Try
        Return countRtn
    End Function
End Class
