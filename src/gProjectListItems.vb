Imports System.Data.OleDb

''' <summary>
''' All state is shared, so only one edit dialog can be wired at a time: its events reach this
''' class through the single shared _dlgForm field.
''' </summary>
Friend NotInheritable Class gProjectListItems
    ' This class implements Code Library for a Table and form This code base is set up to work with a 
    ' secondary table. This code library uses two or three tables:
    ' Table 1: The primary table of the app.
    ' Table 2: The secondary (items) table that is linked to the primary table.
    ' Table 3 (Optional): A lookup table that contains a list (options) of parent items.
    ' Category values from the lookup list are used to categorize parent item records.
    ' IMPORTANT: Writes a valid data entry form for all these tables.
    ' When you create a blank form (in Designer) set Controls for all fields to "txt" and set visibility to False 
    ' for all fields that you do not want to be visible. Provide a label for all fields (for the 'translator pane').
    ' For fields that you set to be visible, you may later adjust field names, control types etc in this file.

    Private Shared _emptyTbl As DataTable = Nothing


    ''' <summary>
    ''' Read once when the class is first used; gApp.RestartApplication hands on the connection
    ''' of each binder opened later.
    ''' </summary>
    Friend Shared _connString As String = gData.CurrentConnectionString
    ''' <summary>
    ''' WithEvents on a shared field: the Handles clauses below attach to whatever instance is
    ''' assigned here, and they detach when the field is set to Nothing.
    ''' </summary>
    Private Shared WithEvents _dlgForm As dlgForm = Nothing

    ' Primary table Names and Labels
    ' Customize for your app as needed.
    Private Shared _tableName As String = "Project_List_Items"
    ''' <summary>
    ''' Every design string below is pipe-delimited, with one slot per field, in this order: 12
    ''' slots. Adding or removing a field means changing every string at the same position.
    ''' </summary>
    Private Shared _fldNames As String = "KeyID|Document_Category|Project_Name|Document_Path|Document_Name|" &
                                         "Description|Document_Type|EditDate|IsActive|" &
                                         "Outlook_ID|ParentKeyID|RecordID"

    Private Shared _fldLabels As String = "System Key|Main Category|Project List Name|Document Path|Document Name|" &
                                          "Description|Document Type|Last Edited|This is an ACTIVE document|" &
                                          "Outlook ID|Project Key|Record ID"

    Private Shared _fldTypes As String = "VARCHAR|VARCHAR|VARCHAR|TEXT|VARCHAR|" &
                                         "TEXT|VARCHAR|DATETIME|VARCHAR|" &
                                         "VARCHAR|VARCHAR|VARCHAR"

    ''' <summary>
    ''' A length of 0 is used for TEXT and DATETIME fields. IsActive is VARCHAR(4), which fits
    ''' the "Yes" set by CreateNewRow.
    ''' </summary>
    Private Shared _fldLengths As String = "50|100|100|0|100|" &
                                           "0|30|0|4|" &
                                           "100|50|255"

    ' Formatting of fields as "sys" determines the way the values are written.  
    Private Shared _fldFormats As String = "sys|||||||dt|sys|||"
    ''' <summary>
    ''' Required: Document_Category, Project_Name, Document_Path and Document_Name.
    ''' </summary>
    Private Shared _fldRequired As String = "|x|x|x|x|||||||"
    ''' <summary>
    ''' Visible: Document_Category through Description; the rest stay hidden.
    ''' </summary>
    Private Shared _fldVisible As String = "|x|x|x|x|x||||||"
    ''' <summary>
    ''' Only the last slot, RecordID, has a calc entry: [Document_Name].
    ''' </summary>
    Private Shared _fldCalcs As String = "|||||||||||" &
                                         "[Document_Name]"

    ' Note that the mData functions recognize certain key terms (sys, txt, cbo etc) in fldControls
    ' And parse the string to extract the information that mForms needs to write the controls
    ' sys = a system field that is disabled and does not save an explicit value - 
    '       Its value depends on something else like an ID or Date Serial
    ' txt = textbox
    ' txt-d = textbox for a date
    ' txt-m = textbox multiline
    ' cbo = combobox
    ' cbo-1 = combobox where user can enter a value that is not already on the list.
    Private Shared _fldControls As String = "txt|cbo|cbo|txt-m-ro|txt|" &
                                            "txt-m|txt|txt|txt|" &
                                            "txt|txt|txt"
    ''' <summary>
    ''' Button slots for Document_Category and Document_Path; FormButtonClicked handles them by
    ''' field name, so renaming a field means updating its Case label.
    ''' </summary>
    Private Shared _fldButtons As String = "|Add Category||Browse||||||||"


    ' Any fields with the same nonzero value in the Groups array are placed
    ' Close together on a row of the form. Any value is permitted to group fields
    ' (1, 2, 3 etc.) Just use the same value for all the fields that you want 
    ' included together in group. A zero value means that the field is placed
    ' On its own line. 
    Private Shared _fldWidths As String = "1|1|1|1|1|" &
                                          "1|1|0.5|1|1|" &
                                          "1|1"
    ''' <summary>
    ''' Group entries exist only for Document_Category and Project_Name.
    ''' </summary>
    Private Shared _fldGroups As String = "|1-2|2-2|||||||||"
    Private Shared _fldSections As String = "|||||||||||"

    Private Shared _defaultFormWidth As Integer = 600
    Private Shared _allowControlStretch As Boolean = False

    Private Shared _objectName As String = "Document"
    Private Shared _objectFldName As String = "Document_Name"
    Private Shared _filterFields As String = ""
    Private Shared _categoryFldName As String = "Document_Category"


    ' For related tables:
    Private Shared _parentFldName As String = "Project_Name"
    Private Shared _parentTable As String = "Project_List"


    Friend Shared Function ReadDesign() As String
        ' Checks the values in the Design (above) against the Validation criteria in the database
        ' and returns a string with the field attributes.
        ' The code writer can use this function to help create the Field Attributes 
        ' or to check that all attributes are consistent with the design. 
        Dim msg As String = ""
        Try
            ' Returns "" when validation fails or throws.
            If gData.ValidateTable(_connString, _tableName, _fldNames, _fldTypes, _fldLengths, True) Then
                msg = "tableName = " & _tableName &
                    vbCrLf & "fldNames = " & _fldNames &
                    vbCrLf & "fldLabels = " & _fldLabels &
                    vbCrLf & "fldTypes = " & _fldTypes &
                    vbCrLf & "fldLengths = " & _fldLengths &
                    vbCrLf & "fldFormats = " & _fldFormats &
                    vbCrLf & "fldRequired = " & _fldRequired &
                    vbCrLf & "fldVisible = " & _fldVisible &
                    vbCrLf & "fldCalcs = " & _fldCalcs &
                    vbCrLf & "fldControls = " & _fldControls &
                    vbCrLf & "fldButtons = " & _fldButtons &
                    vbCrLf & "fldWidths = " & _fldWidths &
                    vbCrLf & "fldGroupss = " & _fldGroups &
                    vbCrLf & "fldSections = " & _fldSections
            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
        Return msg
    End Function

    Friend Shared Function CreateNewRow(Optional ByVal addDefaultValues As Boolean = False) As DataRow
        Dim dRow As DataRow = Nothing
        Try
            If _emptyTbl Is Nothing Then
                ' Built once and reused. NewRow gives detached rows that share this schema.
                _emptyTbl = mData.CreateEmptyTable(_fldNames, _fldTypes, _tableName, False)
            End If
            If _emptyTbl IsNot Nothing Then
                dRow = _emptyTbl.NewRow
            End If
            If addDefaultValues Then
                ' Each call with defaults gets a new KeyID, IsActive "Yes" and the current
                ' time.
                dRow(mData.FLD_KEYID) = mData.CreateUniqueID()

                dRow(mData.FLD_ACTIVE) = "Yes"
                dRow(mData.FLD_EDITDATE) = DateTime.Now
                Dim parentName As String = gTreeview.SelectedBaseName()
                ' The project fields are filled only when the tree has a selection; otherwise
                ' they stay empty.
                If parentName IsNot Nothing Then
                    dRow(_parentFldName) = parentName
                    dRow(mData.FLD_PARENTKEY) = gTreeview.BaseKeyIDByName(parentName)
                End If
            End If


        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
        End Try
        Return dRow
    End Function


    Friend Shared Function AddEditRecord(ByRef recordKeyID As String, ByRef isNewRecord As Boolean, ByVal deleteRecord As Boolean,
                                         Optional alternateFilter As String = "") As String
        ' AddEditRecord displays the Edit Form and processes all user interaction with the form
        ' Returns a string value, usually the Record ID Value after user clicks Ok.
        ' In special cases, it could return other values.
        Dim msg As String = ""
        Dim dRow As DataRow = Nothing
        Dim fTitle As String = "Edit " & _objectName
        Try
            If deleteRecord Then

                ' A delete happens only after a Yes. The result is "DELETED", and recordKeyID
                ' is cleared only when at least one row was removed.
                Dim result As DialogResult = MessageBox.Show("Delete the Link to this " & _objectName & "?", "Remove Link?", MessageBoxButtons.YesNo,
                                                             MessageBoxIcon.Question)
                If result = DialogResult.Yes Then
                    Dim rowsAffected = gData.DeleteByQueryOrKey(_connString, _tableName, "", recordKeyID, False)
                    If rowsAffected > 0 Then
                        msg = "DELETED"
                        recordKeyID = ""
                    End If
                End If
            Else


                If isNewRecord Then
                    dRow = CreateNewRow(True)
                    fTitle = "Add " & _objectName
                Else
                    dRow = gData.ReadDataRow(_connString, _tableName, recordKeyID, alternateFilter, False)
                End If
                If dRow IsNot Nothing Then
                    ' A new dialog per call. Assigning it to _dlgForm hooks up FillLists,
                    ' ButtonClicked, FieldValueChanged and ValidateInput.
                    _dlgForm = New dlgForm

                    msg = _dlgForm.AddEditRecord(dRow, isNewRecord, _tableName, fTitle, _defaultFormWidth, _allowControlStretch)
                    ' An empty result from the dialog skips the save. If the save affects no
                    ' rows, msg keeps the dialog's own return value and recordKeyID is
                    ' unchanged.
                    If msg.Length > 0 Then
                        Dim rowsAffected As Integer = gData.SaveDataRow(dRow, _connString, _tableName, _fldNames, _fldTypes, isNewRecord, True)
                        If rowsAffected > 0 Then
                            msg = dRow(mData.FLD_RECORDID).ToString
                            recordKeyID = dRow(mData.FLD_KEYID).ToString
                        End If
                    End If
                    _dlgForm.Close()
                    _dlgForm = Nothing
                End If
            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
        Return msg
    End Function

    Private Shared Sub FormButtonClicked(ByRef ctrlF As ctrlForm, ByVal fldName As String, ByVal btnText As String)
        Dim fldNum As Integer = 0
        Try
            Select Case fldName
                Case "Document_Category"
                    Dim value As String = InputBox("Enter a New Category", "Add Category")
                    ' InputBox returns "" on Cancel, so Cancel leaves the list alone.
                    If value.Length > 0 Then
                        Dim items() As String = ctrlF.ReadAllControlListItems(fldName)
                        If items IsNot Nothing Then
                            ' Case-sensitive check, so "fruit" is added even when "Fruit" is
                            ' already listed. The typed value is selected either way.
                            If Not items.Contains(value) Then
                                fldNum = items.Length
                                ReDim Preserve items(fldNum)
                                items(fldNum) = value
                            End If
                        Else
                            ReDim items(0)
                            items(0) = value
                        End If
                        ctrlF.FillControlList(fldName, items, True)
                        ctrlF.SetFieldValue(fldName, value, "")
                    End If
                Case "Document_Path"
                    Dim previousPath As String = ""
                    Dim previousName As String = ""
                    Dim value As Object = ctrlF.GetFieldValue(fldName, False)
                    If value IsNot Nothing Then previousPath = value.ToString
                    value = ctrlF.GetFieldValue("Document_Name", False)
                    If value IsNot Nothing Then previousName = value.ToString
                    Dim path As String = gUtils.ShowOpenDialog("Select a File", "*.*", previousPath, False)
                    If path.Length > 0 Then
                        Dim fname As String = IO.Path.GetFileName(path)
                        Dim docType As String = gUtils.DocTypeByName(path)
                        Dim parentName As String = gTreeview.SelectedBaseName()
                        Dim parentKeyID As String = ""
                        If parentName.Length > 0 Then
                            parentKeyID = gTreeview.BaseKeyIDByName(parentName)
                        End If
                        ' CheckStorageFilepath copies the chosen file into the project's folder
                        ' when the CopyFilesToDB setting is on.
                        If parentKeyID.Length > 0 Then path = CheckStorageFilepath(parentKeyID, path)
                        ctrlF.SetFieldValue(fldName, path, "")
                        ' A name the user already typed is kept; only an empty Document_Name
                        ' is filled from the file name. Document_Type is always replaced.
                        If previousName.Length = 0 Then
                            fname = IO.Path.GetFileNameWithoutExtension(path)
                            ctrlF.SetFieldValue("Document_Name", fname, "")
                        End If
                        ctrlF.SetFieldValue("Document_Type", docType, "")
                    End If
                Case Else
                    ' do nothing
            End Select

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Shared Sub FormFieldValueChanged(ByRef ctrlFrm As ctrlForm, ByVal fldName As String, ByVal fldValue As String)
        Try
            If ctrlFrm IsNot Nothing Then
            End If


        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Shared Sub FormFillLists(ByRef ctrlF As ctrlForm)
        ' This event is triggered in the Form Designer just before the data entry form is 
        ' opened and used to fill the contents of dropdown lists.
        Dim lst() As String = Nothing
        Dim pos As Integer = 0
        Dim fldNum As Integer = 0
        Try
            If ctrlF IsNot Nothing Then
                Dim tbl As DataTable = gData.ReadDataTable(_connString, _parentTable, mData.FLD_RECORDID, mData.FLDTYPE_VARCHAR, "", "", False)

                ' Note: Use this approach when you are filtering out duplicate values that are
                ' Displayed on the combo list
                ReDim lst(0)
                ' The blank seed at index 0 makes any blank value seen before the first
                ' non-blank one count as a duplicate. Because pos starts at -1, the first new
                ' value then overwrites the seed. Example: rows "", "A", "", "B" give {"A",
                ' "", "B"}. With no rows the list is one blank entry. Matching is
                ' case-sensitive.
                lst(0) = ""
                pos = -1
                If tbl IsNot Nothing Then
                    For Each row As DataRow In tbl.Rows
                        Dim value As String = row(mData.FLD_RECORDID).ToString
                        If Not lst.Contains(value) Then
                            pos += 1
                            ReDim Preserve lst(pos)
                            lst(pos) = value
                        End If
                    Next
                End If
                ' Note that Indexes are disabled. Refer to gForms code library and modMain
                ' For some brief information about indexes.
                ctrlF.FillControlList(_parentFldName, lst, True)
                lst = Nothing
                tbl = Nothing

                tbl = gData.ReadDataTable(_connString, _tableName, "Document_Category", mData.FLDTYPE_VARCHAR, "", "", False)

                ' Note: Use this approach when you are filtering out duplicate values that are
                ' Displayed on the combo list
                ReDim lst(0)
                ' Same de-duplication as the project list, applied to the stored
                ' Document_Category values, with the same handling of the blank seed.
                lst(0) = ""
                pos = -1
                If tbl IsNot Nothing Then
                    For Each row As DataRow In tbl.Rows
                        Dim value As String = row("Document_Category").ToString
                        If Not lst.Contains(value) Then
                            pos += 1
                            ReDim Preserve lst(pos)
                            lst(pos) = value
                        End If
                    Next
                End If
                ' Note that Indexes are disabled. Refer to gForms code library and modMain
                ' For some brief information about indexes.
                ctrlF.FillControlList("Document_Category", lst, True)
                lst = Nothing
                tbl = Nothing

            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Shared Sub FormValidateInput(ByRef ctrlFrm As ctrlForm, ByRef recordValidated As Boolean, ByRef dRow As DataRow, isNewRecord As Boolean)
        ' This event is triggered when the user clicks the 'Ok' (close and Save) button on the
        ' Data entry form. It can be used to provide additional Validation of the table values.
        ' Example: Making sure that the value entered in one field is not a duplicate of a value
        ' entered in another field or of another field in another record.
        Try
            recordValidated = gForms.ValidateRow(dRow, _fldNames, _fldLabels, _fldTypes, _fldFormats, _fldCalcs, _fldRequired, True)
            If recordValidated Then
                ' ParentKeyID is filled from Project_Name only when it is empty. An existing
                ' key is kept even if the project name was changed in the form.
                If dRow(mData.FLD_PARENTKEY).ToString.Length = 0 Then
                    dRow.BeginEdit()
                    Dim selectedProjectName As String = dRow(_parentFldName).ToString
                    Dim projectKeyID As String = gTreeview.BaseKeyIDByName(selectedProjectName)
                    dRow(mData.FLD_PARENTKEY) = projectKeyID
                    dRow.EndEdit()
                End If
            End If


        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Shared Sub _dlgform__ButtonClicked(ByRef ctrlF As ctrlForm, fldName As String, btnText As String) Handles _dlgForm._ButtonClicked
        FormButtonClicked(ctrlF, fldName, btnText)
    End Sub

    Private Shared Sub _dlgForm__FieldValueChanged(ByRef ctrlFrm As ctrlForm, ByVal fldName As String, ByVal fldValue As String) Handles _dlgForm._FieldValueChanged
        FormFieldValueChanged(ctrlFrm, fldName, fldValue)
    End Sub

    Private Shared Sub _dlgForm__FillLists(ByRef ctrlF As ctrlForm) Handles _dlgForm._FillLists
        FormFillLists(ctrlF)
    End Sub

    Private Shared Sub _dlgForm__ValidateInput(ByRef ctrlFrm As ctrlForm, ByRef recordValidated As Boolean, ByRef dRow As DataRow, isNewRecord As Boolean) Handles _dlgForm._ValidateInput
        FormValidateInput(ctrlFrm, recordValidated, dRow, isNewRecord)
    End Sub


    Friend Shared Function CreateSampleProjectItems(ByVal parentKeyID As String, ByVal parentName As String) As Boolean
        Dim rtn As Boolean = False
        Dim cats() As String = "Fruit|Vegetables|Breads|Desserts".Split("|"c)
        Dim names() As String = "Apples#Oranges#Grapes|Peas#Beans#Carrots|Sandwich Bread#Wheat Buns#Rolls|Cake#Cookies#Pie".Split("|"c)
        Dim desc As String = "XXX are best eaten fresh, but you can preserve XXX in a variety of ways.|" &
                             "XXX are best eaten fresh, but you can preserve XXX in a variety of ways.|" &
                             "Bake your own XXX and enjoy them while they're warm!|" &
                             "XXX are best when still warm from the oven, but you can preserve XXX by freezing them for later."
        Dim descriptions() As String = desc.Split("|"c)
        Dim baseFolder As String = gApp.AppFilesFolder(parentKeyID, False)
        Dim iRows As Integer = 0
        Dim i As Integer = 0
        Dim j As Integer = 0
        Try
            For i = 0 To cats.GetUpperBound(0)
                ' The row is reused for every item in a category, and only KeyID and the
                ' per-item fields change. Project_Name and ParentKeyID from the tree selection
                ' are overwritten by the arguments.
                Dim dRow As DataRow = CreateNewRow(True)
                If dRow IsNot Nothing Then

                    dRow("Document_Category") = cats(i)
                    dRow("Project_Name") = parentName
                    dRow("ParentKeyID") = parentKeyID
                    dRow("Document_Type") = "Text"

                    ' cats, names and descriptions must stay index-aligned with four entries
                    ' each; names(i) holds the '#'-separated items for cats(i).
                    Dim items() As String = names(i).Split("#"c)
                    For j = 0 To items.GetUpperBound(0)
                        dRow(mData.FLD_KEYID) = mData.CreateUniqueID()
                        Dim docTitle As String = items(j)
                        ' The folder string is joined directly to the file name, so it must
                        ' end with a path separator.
                        dRow("Document_Path") = baseFolder & docTitle & ".txt"
                        dRow("Document_Name") = docTitle
                        dRow("Description") = "This file lists a number of ways to preserve " & items(j) & "."
                        Dim txt As String = descriptions(i)
                        ' Example: "XXX are best eaten fresh..." with item Apples gives
                        ' "Apples are best eaten fresh, but you can preserve Apples...".
                        txt = txt.Replace("XXX", items(j))
                        ' WriteAllText overwrites an existing file of the same name. The file
                        ' is written before the save, so it exists even if the row is not
                        ' saved.
                        IO.File.WriteAllText(baseFolder & docTitle & ".txt", txt)
                        Dim rows As Integer = ValidateAndSaveDataRow(dRow, True)
                        If rows > 0 Then iRows += 1
                    Next
                    items = Nothing
                End If
            Next
            ' True when at least one of the twelve sample rows was saved. An exception returns
            ' False without logging.
            rtn = (iRows > 0)
        Catch ex As Exception
            rtn = False
        Finally
            cats = Nothing
            names = Nothing
            descriptions = Nothing
        End Try
        Return rtn
    End Function

    Friend Shared Function ValidateAndSaveDataRow(ByRef dRow As DataRow, ByVal isNewRecord As Boolean) As Integer
        ' This routine implements the Validation and Save code that is normally in the ValidateInput event procedure of the AddEditRecord form
        ' This version is called in a situation where a data row is created without an entry form.
        Dim rowsAffected As Integer = 0
        Try
            ' Passes False where the form path passes True, to both ValidateRow and
            ' SaveDataRow. Any exception yields 0 and is not logged.
            Dim recordValidated As Boolean = gForms.ValidateRow(dRow, _fldNames, _fldLabels, _fldTypes, _fldFormats, _fldCalcs, _fldRequired, False)
            If recordValidated Then
                rowsAffected = gData.SaveDataRow(dRow, _connString, _tableName, _fldNames, _fldTypes, isNewRecord, False)
            End If
        Catch ex As Exception

        End Try
        Return rowsAffected
    End Function

    Friend Shared Sub UpdateParentName(ByVal parentKeyID As String, ByVal oldParentName As String, ByVal newParentName As String)
        'This only needs to be called if users are allowed to update (edit) the parent name
        'Pass the value "" for oldParentName when adding a new parent record.
        ' Called by the CopyClipBoard function on the main form.
        Dim tbl As DataTable = Nothing
        Dim filt As String = ""
        Dim rowsAffected As Integer = 0
        Dim i As Integer = 0
        Try
            ' Runs only when all three values are non-empty, so passing "" for oldParentName
            ' (a new parent) changes nothing.
            If parentKeyID.Length > 0 And oldParentName.Length > 0 And newParentName.Length > 0 Then
                ' Only run this code if we are updating the Parent Name
                If oldParentName <> newParentName Then
                    oldParentName = oldParentName.Replace("'", "''")
                    ' Selects rows whose Project_Name equals the old parent name or whose
                    ' ParentKeyID already equals the key. Each matched row gets the key, the
                    ' new name and a fresh EditDate.
                    filt = _parentFldName & " = '" & oldParentName & "' OR " & mData.FLD_PARENTKEY & " = '" & parentKeyID.Replace("'", "''") & "'"
                    tbl = gData.ReadDataTable(_connString, _tableName, _fldNames, _fldTypes, filt, "", False)
                    If tbl IsNot Nothing Then
                        If tbl.Rows.Count > 0 Then
                            For i = 0 To tbl.Rows.Count - 1
                                tbl.Rows(i).BeginEdit()
                                tbl.Rows(i)(mData.FLD_PARENTKEY) = parentKeyID
                                tbl.Rows(i)(_parentFldName) = newParentName
                                tbl.Rows(i)(mData.FLD_EDITDATE) = DateTime.Now
                                tbl.Rows(i).EndEdit()
                                rowsAffected = ValidateAndSaveDataRow(tbl.Rows(i), False)
                            Next
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
        Finally
            tbl = Nothing
        End Try
    End Sub

    Friend Shared Function AddMultipleDocuments(ByVal fileList As List(Of String), ByVal selectedProject As String, ByVal selectedCategory As String,
                                      Optional textFilesAreOutlookMsgs As Boolean = False) As Boolean
        ' This function is triggered in the Order form when multiple documents are dragged from the
        ' Mail item list to the Document List.
        Dim rtn As Boolean = False
        Dim parentKeyID As String = ""
        Dim rows As Integer = 0
        Dim i As Integer = 0
        Try
            If fileList IsNot Nothing Then
                ' An empty category is stored as "<New Category>", because Document_Category
                ' is required.
                If selectedCategory.Length = 0 Then selectedCategory = "<New Category>"
                parentKeyID = gTreeview.BaseKeyIDByName(selectedProject)
                ' Nothing is added unless the project name resolves to a key. Files that do
                ' not exist are skipped without notice.
                If parentKeyID.Length > 0 Then
                    ' We have a valid Project selected - OK to add documents
                    Dim dRow As DataRow = CreateNewRow(True)
                    For i = 0 To fileList.Count - 1
                        Dim filepath As String = fileList(i)
                        If IO.File.Exists(filepath) Then
                            'Verify that filepath is valid and points to an existing file
                            'parentKeyID = fKey of the order record that will point to the file information record
                            Dim name As String = IO.Path.GetFileNameWithoutExtension(filepath)
                            If textFilesAreOutlookMsgs = False Then
                                ' No need to reposition Outlook text files because they are listed by reference to the Outlook ID key.
                                ' Resolve the storage filepath for the file.
                                filepath = CheckStorageFilepath(parentKeyID, filepath)
                            End If
                            dRow.BeginEdit()
                            dRow(mData.FLD_KEYID) = mData.CreateUniqueID()
                            dRow(_parentFldName) = selectedProject
                            dRow("Document_Category") = selectedCategory
                            dRow("Document_Name") = name
                            dRow("Document_Path") = filepath
                            Dim docType As String = gUtils.DocTypeByName(filepath)
                            dRow("Description") = "File Added " & DateTime.Today.ToShortDateString
                            dRow("Document_Type") = docType
                            ' Reset on every pass because one row object is reused for all
                            ' files. Without this, an Outlook ID (and the "Outlook" type)
                            ' found in one file would carry over to the next file.
                            dRow("Outlook_ID") = ""


                            If textFilesAreOutlookMsgs Then
                                ' In the special use case of dragging from the Emap to a Project List, The identity of the OUTLOOK ID of the
                                ' message is stored as a line of text in the txt file.
                                If docType.ToLower = "text" Then
                                    Dim lines() As String = IO.File.ReadAllLines(filepath)
                                    If lines IsNot Nothing Then
                                        If lines.Length > 0 Then
                                            For Each line As String In lines
                                                ' Case-sensitive match at the start of a line.
                                                ' Example: "OUTLOOK ID:  AB12 " yields "AB12".
                                                If line.StartsWith("OUTLOOK ID:") Then
                                                    Dim outlookID As String = line.Replace("OUTLOOK ID:", "")
                                                    outlookID = outlookID.Trim
                                                    If outlookID.Length > 0 Then
                                                        dRow("Outlook_ID") = outlookID
                                                        dRow("Document_Type") = "Outlook"
                                                    End If
                                                    ' Stops at the first line with the prefix, even if
                                                    ' its ID is empty.
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        lines = Nothing
                                    End If
                                End If
                            End If
                            dRow.EndEdit()
                            rows = ValidateAndSaveDataRow(dRow, False)
                            ' True when any file was saved.
                            If rows > 0 Then rtn = True
                        End If
                    Next
                    dRow = Nothing
                End If

            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
        Return rtn
    End Function

    Private Shared Function CheckStorageFilepath(ByVal baseKeyID As String, ByVal filePath As String, Optional ByVal forceCopy As Boolean = False) As String
        ' Returns the file path to use for storing the document.
        ' With the system setting CopyFilesToDB = "1", or with forceCopy, a file from outside the
        ' project's folder is copied into it, numbered when another file there has the same name;
        ' otherwise the file is kept in its current location.
        Dim fpath As String = filePath
        Dim fileName As String = IO.Path.GetFileName(filePath)
        Dim projectFolder As String = gApp.AppFilesFolder(baseKeyID, False)
        Try
            Dim inProjectFolder As Boolean = String.Equals(IO.Path.GetDirectoryName(filePath).Replace("/", "\").TrimEnd("\"c), projectFolder.Replace("/", "\").TrimEnd("\"c), StringComparison.OrdinalIgnoreCase)
            Dim storageFile = (forceCopy Or gSettings.ReadSystemSetting("CopyFilesToDB") = "1") And projectFolder.Length > 0 And Not inProjectFolder
            If storageFile Then
                fpath = projectFolder & fileName
                Dim copyNum As Integer = 1
                Do While IO.File.Exists(fpath)
                    copyNum += 1
                    fpath = projectFolder & IO.Path.GetFileNameWithoutExtension(fileName) & " (" & copyNum.ToString & ")" & IO.Path.GetExtension(fileName)
                Loop
                IO.File.Copy(filePath, fpath)
            End If
        Catch ex As Exception
            fpath = filePath
            gUtils.WriteToLog(ex, True, "")
        End Try
        Return fpath
    End Function

    Friend Shared Function UpdateDescription(ByRef currentDescription As String, ByRef toolTipText As String,
                                             ByRef docType As String, ByVal recordKeyID As String) As Boolean
        Dim rtn As Boolean = False
        Dim oldDesc As String = ""
        Dim newDesc As String = ""
        Dim tbl As DataTable = Nothing
        Dim rows As Integer = 0
        Dim i As Integer = 0
        Try
            tbl = gData.ReadDataTable(_connString, _tableName, "", "", mData.FLD_KEYID & " = '" & recordKeyID.Replace("'", "''") & "'", "", False)
            If tbl IsNot Nothing Then
                ' Assumes a matching row. When there is none, Rows(0) throws, the exception is
                ' logged, and False is returned. docType is set before the editor opens, so
                ' the caller gets it even when nothing changes.
                docType = tbl.Rows(0)("Document_Type").ToString
                oldDesc = tbl.Rows(0)("Description").ToString
                newDesc = gUtils.ShowTextEditor(oldDesc, Nothing, 0, "Edit Description", False, True)
                ' The comparison is case-sensitive, so a change in case alone is saved. The
                ' ByRef outputs change only after a successful save.
                If oldDesc <> newDesc Then
                    tbl.Rows(0).BeginEdit()
                    tbl.Rows(0)("Description") = newDesc
                    tbl.Rows(0).EndEdit()
                    ' i is never changed from 0, so this saves the row edited above.
                    rows = gData.SaveDataRow(tbl.Rows(i), _connString, _tableName, _fldNames, _fldTypes, False, True)
                    If rows > 0 Then
                        rtn = True
                        toolTipText = newDesc
                        currentDescription = newDesc
                    End If
                End If
                tbl = Nothing
            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
        Return rtn
    End Function

    Friend Shared Function RecategorizeFiles(ByVal baseKeyID As String, ByVal currentCategory As String) As Boolean
        ' Called from RHC
        Dim rtn As Boolean = False
        Dim tbl As DataTable = Nothing
        Dim selectedItems As List(Of String) = Nothing
        Dim fields As List(Of String) = Nothing
        Dim filt As String = currentCategory.Replace("'", "''")
        Dim updates As Integer = 0
        Dim i As Integer = 0
        Try
            tbl = gData.ReadDataTable(_connString, _tableName, "", "", mData.FLD_PARENTKEY & " = '" & baseKeyID.Replace("'", "''") & "' AND Document_Category <> '" &
                                      filt & "'", "", False)
            If tbl IsNot Nothing Then
                If tbl.Rows.Count > 0 Then
                    fields = New List(Of String)
                    For Each row As DataRow In tbl.Rows
                        Dim recordID As String = row(mData.FLD_RECORDID).ToString
                        fields.Add(recordID)
                    Next
                    fields.Sort()
                    selectedItems = gUtils.ShowCheckListBox(fields, "Recategorize Records", "Choose Which Records To Move to '" & currentCategory & "'.")
                End If
                If selectedItems IsNot Nothing Then
                    If selectedItems.Count > 0 Then

                        For i = 0 To selectedItems.Count - 1
                            ' Match the recordID string to the list of index numbers selected by the user.
                            Dim recID As String = selectedItems(i)
                            ' The user picks by RecordID. If several rows share a RecordID,
                            ' only the first is moved. DataTable.Select uses the same
                            ' doubled-apostrophe quoting as SQL.
                            Dim dRows() As DataRow = tbl.Select(mData.FLD_RECORDID & " = '" & recID.Replace("'", "''") & "'")
                            If dRows IsNot Nothing Then
                                If dRows.Length > 0 Then
                                    dRows(0).BeginEdit()
                                    dRows(0)("Document_Category") = currentCategory
                                    dRows(0).EndEdit()
                                    Dim rows As Integer = gData.SaveDataRow(dRows(0), _connString, _tableName, _fldNames, _fldTypes, False, True)
                                    If rows > 0 Then updates += 1
                                End If
                                dRows = Nothing
                            End If
                        Next
                    End If
                End If
                tbl = Nothing
            End If
            rtn = (updates > 0)
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        Finally
            tbl = Nothing
            selectedItems = Nothing
            fields = Nothing
        End Try
        Return rtn
    End Function

    Friend Shared Function UpdateCategory(ByVal baseKeyID As String, ByVal currentCategory As String) As Boolean
        Dim rtn As Boolean = False
        Dim newCategory As String = ""
        Dim tbl As DataTable = Nothing
        Dim filt As String = currentCategory.Replace("'", "''")
        Dim updates As Integer = 0
        Dim i As Integer = 0
        Try
            tbl = gData.ReadDataTable(_connString, _tableName, "", "", mData.FLD_PARENTKEY & " = '" & baseKeyID.Replace("'", "''") & "' AND Document_Category = '" &
                                      filt & "'", "", False)
            If tbl IsNot Nothing Then
                ' InputBox returns "" on Cancel, which skips all updates.
                newCategory = InputBox("Enter the New Category", "Edit Category")
                If newCategory.Length > 0 Then
                    ' Only update the records if the user changed the category value. Compare ignoring case
                    If Not newCategory.ToLower = currentCategory.ToLower Then
                        For i = 0 To tbl.Rows.Count - 1
                            tbl.Rows(i).BeginEdit()
                            tbl.Rows(i)("Document_Category") = newCategory
                            tbl.Rows(i).EndEdit()
                            Dim rows As Integer = gData.SaveDataRow(tbl.Rows(i), _connString, _tableName, _fldNames, _fldTypes, False, True)
                            If rows > 0 Then updates += 1
                        Next
                    End If
                End If
                tbl = Nothing
            End If
            rtn = (updates > 0)
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
        Return rtn
    End Function

    Friend Shared Sub DocumentMoved(ByVal recordKeyID As String, ByVal targetCategory As String)
        'Below: Reset the database with the values of the newly dropped record.
        Dim dRow As DataRow = Nothing
        Try
            dRow = gData.ReadDataRow(_connString, _tableName, recordKeyID, "", False)
            If dRow IsNot Nothing Then
                dRow.BeginEdit()
                dRow(_categoryFldName) = targetCategory
                dRow.EndEdit()
                ' Saves through validation, so a row that fails ValidateRow keeps its old
                ' category.
                Dim rows As Integer = ValidateAndSaveDataRow(dRow, False)
            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        Finally
            dRow = Nothing
        End Try
    End Sub

    Friend Shared Function ReadDocumentOpenValues(ByRef filePath As String, ByRef fileType As String, ByRef subjectText As String,
                                                  ByRef bodyText As String, ByRef passwordText As String, ByVal recordKeyID As String) As Boolean
        Dim tbl As DataTable = Nothing
        Dim rtn As Boolean = False
        Try
            If recordKeyID.Length > 0 Then
                tbl = gData.ReadDataTable(_connString, _tableName, "", "", mData.FLD_KEYID & " = '" & recordKeyID.Replace("'", "''") & "'", "", False)
                If tbl IsNot Nothing Then
                    If tbl.Rows.Count > 0 Then
                        filePath = tbl.Rows(0)("Document_Path").ToString
                        fileType = tbl.Rows(0)("Document_Type").ToString
                        subjectText = tbl.Rows(0)("Document_Name").ToString
                        bodyText = tbl.Rows(0)("Description").ToString
                        ' Open values map Document_Name to the subject and Description to the
                        ' body. The password is always blank. The ByRef values are untouched
                        ' and False is returned when no row matches.
                        passwordText = ""
                        rtn = True
                    End If
                End If
            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        Finally
            tbl = Nothing
        End Try
        Return rtn
    End Function

    Friend Shared Function CopyItemRecord(ByVal recordKeyID As String) As String
        Dim recID As String = ""
        Dim dRow As DataRow = Nothing
        Dim parentName As String = ""
        Dim parentKeyID As String = ""
        Dim rows As Integer = 0
        Try
            If recordKeyID.Length > 0 Then
                dRow = gData.ReadDataRow(_connString, _tableName, recordKeyID, "", False)
                If dRow IsNot Nothing Then
                    parentName = dRow(_parentFldName).ToString
                    parentKeyID = gTreeview.BaseKeyIDByName(parentName)
                    Dim docName As String = dRow("Document_Name").ToString

                    ' Confirm that the document exists in a valid filepath. If not, create one.
                    Dim filepath = dRow("Document_Path").ToString
                    Dim name = System.IO.Path.GetFileNameWithoutExtension(filepath)
                    Dim ext = System.IO.Path.GetExtension(filepath)
                    Dim baseFolder As String = gApp.AppFilesFolder(parentKeyID, False)
                    Dim i As Integer = 0
                    Dim newFilePath As String = baseFolder & name & ext
                    ' Example: with path report.pdf, a stored name of "report.pdf" is cleared
                    ' here, while a name like "Q3 Report" is kept.
                    If docName = name & ext Then docName = ""
                    Do
                        If IO.File.Exists(newFilePath) Then
                            i += 1
                            ' Probes for a free name by adding a three-digit suffix. Example:
                            ' if report.pdf exists, try report_001.pdf, then report_002.pdf.
                            ' PadLeft only pads, so i = 1000 gives report_1000.pdf.
                            newFilePath = baseFolder & name & "_" & i.ToString.PadLeft(3, "0"c) & ext
                        Else
                            Exit Do
                        End If
                    Loop
                    If newFilePath.Length > 0 Then
                        ' The path is a valid file name that does not currently exist.
                        IO.File.Copy(filepath, newFilePath)
                        filepath = newFilePath
                        If docName.Length > 0 Then docName &= " (COPY)" Else docName = System.IO.Path.GetFileName(newFilePath)
                    End If
                    dRow.BeginEdit()
                    dRow(mData.FLD_KEYID) = mData.CreateUniqueID()
                    dRow("Document_Path") = filepath
                    dRow("Document_Name") = docName
                    dRow.EndEdit()

                    rows = ValidateAndSaveDataRow(dRow, True)
                    ' Only exactly one saved row counts as success; otherwise "" is returned.
                    If rows = 1 Then
                        recID = dRow(mData.FLD_RECORDID).ToString
                    End If
                End If
            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        Finally
            dRow = Nothing
        End Try
        Return recID
    End Function

    Friend Shared Function CopyItemRecordsByBaseKey(ByVal copyFromBaseKey As String, ByVal copyFromBaseName As String, ByVal copyToBaseKey As String, ByVal copyToBaseName As String) As Integer
        Dim rowsAffected As Integer = 0
        Dim tbl As DataTable = Nothing
        Dim toFolder As String = ""
        Dim appFolder As String = gApp.AppFilesFolder("", True)
        Dim filter As String = ""
        Dim CopyExternalFiles As Boolean = True
        Dim copyThisItem As Boolean = True
        Dim iRecords As Integer = 0
        Dim i As Integer = 0
        Try
            If copyFromBaseKey.Length > 0 And copyToBaseKey.Length > 0 Then
                toFolder = gApp.AppFilesFolder(copyToBaseKey, False)
                Dim cleanParentName As String = copyFromBaseName.Replace("'", "''")
                ' The OR on Project_Name also picks up rows whose ParentKeyID does not match
                ' but whose project name does. Apostrophes are doubled to keep the values
                ' valid SQL string literals.
                filter = mData.FLD_PARENTKEY & " = '" & copyFromBaseKey.Replace("'", "''") & "' OR " & _parentFldName & " = '" & cleanParentName & "'"
                tbl = gData.ReadDataTable(_connString, _tableName, _fldNames, _fldTypes, filter, "", False)
                If tbl IsNot Nothing Then
                    If tbl.Rows.Count > 0 Then
                        Dim paramValue As String = gUtils.UserPrefRead("MainFormPrefs", "CopyClipboardItems", False)
                        ' An unset preference counts as "1", so copying is on by default.
                        If paramValue.Length = 0 Then paramValue = "1"
                        CopyExternalFiles = (paramValue = "1")
                        For i = 0 To tbl.Rows.Count - 1
                            copyThisItem = True
                            Dim filepath As String = tbl.Rows(i)("Document_Path").ToString
                            ' Stored paths may mix "/" and "\", so they are compared with "\" only.
                            Dim inAppFolder As Boolean = filepath.Replace("/", "\").StartsWith(appFolder.Replace("/", "\"), StringComparison.OrdinalIgnoreCase)
                            If IO.File.Exists(filepath) Then
                                ' Compared case-insensitively as a prefix. Files under the app
                                ' folder are copied only when the preference allows it. Files
                                ' elsewhere are always copied, and files that no longer exist
                                ' are never copied.
                                If inAppFolder Then
                                    ' Determine whether we should copy an internal file
                                    copyThisItem = CopyExternalFiles
                                End If
                            Else
                                ' If the file does not exist, don't copy it.
                                copyThisItem = False
                            End If
                            If copyThisItem Then
                                tbl.Rows(i).BeginEdit()
                                tbl.Rows(i)(mData.FLD_KEYID) = mData.CreateUniqueID()
                                tbl.Rows(i)("Project_Name") = copyToBaseName
                                tbl.Rows(i)(mData.FLD_PARENTKEY) = copyToBaseKey
                                ' A file under the app folder belongs to the original project, so
                                ' the new record always gets its own copy in the new project's
                                ' folder; a file elsewhere is stored the way added files are.
                                tbl.Rows(i)("Document_Path") = CheckStorageFilepath(copyToBaseKey, filepath, inAppFolder)
                                tbl.Rows(i).EndEdit()
                                Dim rows As Integer = ValidateAndSaveDataRow(tbl.Rows(i), True)
                                If rows > 0 Then iRecords += 1
                            End If
                        Next
                    End If
                End If
            End If
            rowsAffected = iRecords
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
            ' -1 separates a failure from a run that copied zero records.
            rowsAffected = -1
        Finally
            tbl = Nothing
        End Try
        Return rowsAffected
    End Function

    Friend Shared Function MoveDocumentPaths(ByVal connString As String, ByVal oldFolder As String, ByVal newFolder As String) As Integer
        ' Called when the binder folder is moved: every document stored inside oldFolder is
        ' pointed at the same file inside newFolder, and paths elsewhere are kept. Stored paths
        ' may mix "/" and "\", so they are compared with "\" only, ignoring case.
        Dim rowsAffected As Integer = 0
        Dim tbl As DataTable = Nothing
        Dim oldPrefix As String = oldFolder.Replace("/", "\").TrimEnd("\"c) & "\"
        Dim newPrefix As String = newFolder.TrimEnd("\"c, "/"c) & "\"
        Try
            tbl = gData.ReadDataTable(connString, _tableName, _fldNames, _fldTypes, "", "", False)
            If tbl IsNot Nothing Then
                For Each dRow As DataRow In tbl.Rows
                    Dim filepath As String = dRow("Document_Path").ToString
                    If filepath.Replace("/", "\").StartsWith(oldPrefix, StringComparison.OrdinalIgnoreCase) Then
                        dRow.BeginEdit()
                        dRow("Document_Path") = newPrefix & filepath.Substring(oldPrefix.Length)
                        dRow.EndEdit()
                        If gData.SaveDataRow(dRow, connString, _tableName, _fldNames, _fldTypes, False, True) > 0 Then rowsAffected += 1
                    End If
                Next
            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        Finally
            tbl = Nothing
        End Try
        Return rowsAffected
    End Function

    Friend Shared Sub OpenMailItem(ByVal recordKeyID As String)
        Try
            If recordKeyID.Length > 0 Then
                Dim dRow As DataRow = gData.ReadDataRow(_connString, _tableName, recordKeyID, "", True)
                If dRow IsNot Nothing Then
                    Dim outlookID As String = dRow("Outlook_ID").ToString
                    If outlookID.Length > 0 Then
                        Dim lst As New List(Of String)
                        lst.Add(outlookID)
                        ' Open the selected mail item in Outlook
                        If Not gOutlook.OpenMailItem(lst) Then
                            MessageBox.Show("This message can no longer be found in your Mailbox.", "Message Not Found", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            outlookID = ""
                        End If
                    Else
                        MessageBox.Show("There is no ID (link) to Outlook for this message.", "Link Not Found", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    ' Reached when the record has no Outlook ID or the message was not found.
                    ' The link is cleared and the type set to Text, so the next open reports a
                    ' missing link instead of searching again. The tree is reloaded only if
                    ' the save succeeded.
                    If outlookID.Length = 0 Then
                        Dim parentName As String = dRow(_parentFldName).ToString
                        dRow.BeginEdit()
                        dRow("Outlook_ID") = ""
                        dRow("Document_Type") = "Text"
                        dRow.EndEdit()
                        Dim rows As Integer = ValidateAndSaveDataRow(dRow, False)
                        If rows > 0 Then gTreeview.LoadData(parentName, False)
                    End If
                    dRow = Nothing
                End If
            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
    End Sub
End Class
