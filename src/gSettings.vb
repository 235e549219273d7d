Imports System.Windows.Forms
Imports System.Math

''' <summary>
''' Shared-only helper for the System_Settings table; every member is Shared, so the cached table,
''' the open dialogs and the connection string are shared by all callers.
''' </summary>
Friend NotInheritable Class gSettings
   ' --------------------------------------------------------------------------
   ' A general collection of settings subroutines, commonly shared between
   ' all database projects and modules.
   ' --------------------------------------------------------------------------
   Private Shared _emptyTbl As DataTable = Nothing
   ''' <summary>
   ''' A Shared field initializer runs once, so this copies the connection string current at first
   ''' use; later changes in gData are not seen unless this field is reassigned.
   ''' </summary>
   Friend Shared _connString As String = gData.CurrentConnectionString
   ''' <summary>
   ''' Because this is WithEvents, assigning a dialog here hooks the _dlgForm handlers below and
   ''' setting it to Nothing unhooks them; only one form dialog per process can be wired at a time.
   ''' </summary>
   Private Shared WithEvents _dlgForm As dlgForm = Nothing

   Private Shared _tableName As String = "System_Settings"
   ''' <summary>
   ''' Each pipe-separated list below holds one entry per field, in the order of _fldNames, so
   ''' adding or removing a field means editing every list at the same position.
   ''' </summary>
   Private Shared _fldNames As String = "KeyID|Setting_Name|Setting_Value|Setting_Description|EditDate|IsActive|RecordID"
   Private Shared _fldLabels As String = "System Key|Setting Name|Setting Value|What This Setting Does|Last Edited|Record Is Active|Record Name"
   Private Shared _fldTypes As String = "VARCHAR|VARCHAR|TEXT|TEXT|DATETIME|VARCHAR|VARCHAR"
   ''' <summary>
   ''' Lengths are 0 for the TEXT and DATETIME fields, which take no size.
   ''' </summary>
   Private Shared _fldLengths As String = "50|100|0|0|0|4|255"
   Private Shared _fldFormats As String = "sys||||dt|sys|"
   Private Shared _fldRequired As String = "|x|||||"
   Private Shared _fldVisible As String = "|x|x|x|x|x|"
   ''' <summary>
   ''' Only the seventh field, RecordID, has an expression, built from Setting_Name and IsActive.
   ''' </summary>
   Private Shared _fldCalcs As String = "||||||[Setting_Name] - [IsActive]"
   Private Shared _fldControls As String = "txt|txt|txt-mm|txt-mm|txt-ro|chktxt|txt"
   Private Shared _fldButtons As String = "||||||"
   Private Shared _fldWidths As String = "1|1|1|1|1|1|1"
   Private Shared _fldGroups As String = "||||1-2|2-2|"
   Private Shared _fldSections As String = "||||||"
   Private Shared _defaultFormWidth As Integer = 400
   Private Shared _allowControlStretch As Boolean = True
   Private Shared _objectName As String = "System Settings"
   ' --------------------------------------------------------------------------

   ' Special filter information:
   Private Shared _filterFields As String = "Setting_Name|IsActive" ' label is based on the first field's contents!

   ' --------------------------------------------------------------------------
   ' DESIGN FUNCTIONS:
   ' --------------------------------------------------------------------------
   Friend Shared Function ReadDesign() As String
      ' Stays empty when the table check fails or throws, so callers get "" rather than a partial
      ' design.
      Dim val As String = ""
      Try
         ' Ensure settings table exists:
         If gData.ValidateTable(_connString, _tableName, _fldNames, _fldTypes, _fldLengths, True) Then
            val = "tableName = " & _tableName & vbCrLf &
                   "fldNames = " & _fldNames & vbCrLf &
                   "fldLabels = " & _fldLabels & vbCrLf &
                   "fldTypes = " & _fldTypes & vbCrLf &
                   "fldLengths = " & _fldLengths & vbCrLf &
                   "fldFormats = " & _fldFormats & vbCrLf &
                   "fldRequired = " & _fldRequired & vbCrLf &
                   "fldVisible = " & _fldVisible & vbCrLf &
                   "fldCalcs = " & _fldCalcs & vbCrLf &
                   "fldControls = " & _fldControls & vbCrLf &
                   "fldButtons = " & _fldButtons & vbCrLf &
                   "fldWidths = " & _fldWidths & vbCrLf &
                   "fldGroupss = " & _fldGroups & vbCrLf &
                   "fldSections = " & _fldSections
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
      Return val
   End Function

   ' --------------------------------------------------------------------------
   ' GENERAL FUNCTIONS:
   ' --------------------------------------------------------------------------
   Friend Shared Function CreateNewRow(Optional ByVal addDefaultValues As Boolean = False) As DataRow
      Dim dRow As DataRow = Nothing
      Try
         ' Create the EMPTY TABLE (one-time only, so that this function
         ' is speedier after the first use!
         If _emptyTbl Is Nothing Then
            ' Built once and reused; if this returns Nothing it is tried again on the next call.
            _emptyTbl = mData.CreateEmptyTable(_fldNames, _fldTypes, _tableName, False)
         End If

         ' ADD A ROW to the standard empty table:
         If _emptyTbl IsNot Nothing Then
            ' NewRow gives a detached row with the table's columns; it is not added to _emptyTbl,
            ' so the cached table stays empty.
            dRow = _emptyTbl.NewRow
         End If

         ' Do you wish to add any default data to the new row?
         If addDefaultValues Then
            ' If no row could be made, dRow is Nothing here, the exception is logged and Nothing
            ' is returned.
            dRow(mData.FLD_KEYID) = mData.CreateUniqueID
            ' Rows created here start active, so ReadSystemSetting, which only matches IsActive =
            ' 'Yes', finds them once saved.
            dRow(mData.FLD_ACTIVE) = "Yes"
            dRow(mData.FLD_EDITDATE) = Now()
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, False, "")
      End Try
      Return dRow
   End Function
   ' --------------------------------------------------------------------------
   Friend Shared Function ReadSystemSetting(ByVal settingName As String) As String
      Dim retVal As String = ""
      Dim recFilter As String = ""
      Try
         ' A Nothing name throws here and is logged, and "" is returned; an empty name returns ""
         ' without a query.
         If settingName.Length > 0 Then
            ' Doubles single quotes for the filter literal, so O'Brien becomes 'O''Brien'.
            settingName = settingName.Replace("'", "''")
            recFilter = "Setting_Name = '" & settingName & "' AND IsActive = 'Yes'"
            Dim dRow As DataRow = gData.ReadDataRow(_connString, _tableName, "", recFilter, False)
            If dRow IsNot Nothing Then
               ' A missing or inactive setting also returns "", so callers cannot tell it from a
               ' stored empty value.
               retVal = dRow("Setting_Value").ToString
               dRow = Nothing
            End If
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
      Return retVal
   End Function
   ' --------------------------------------------------------------------------
   Friend Shared Function SaveSystemSetting(ByVal settingName As String, ByVal settingValue As String) As Boolean
      Dim updated As Boolean = False
      Dim isNewRecord As Boolean = False
      Dim recFilter As String = ""
      Dim dRow As DataRow = Nothing
      Try
         If settingName.Length > 0 Then
            ' The escaped name is used only in the filter; the row stores the name as given.
            Dim safeName As String = settingName.Replace("'", "''")
            recFilter = "Setting_Name = '" & safeName & "' AND IsActive = 'Yes'"
            dRow = gData.ReadDataRow(_connString, _tableName, "", recFilter, False)
            If dRow Is Nothing Then
               ' No active row with this name, so a new one is made with KeyID, IsActive and
               ' EditDate filled in.
               dRow = CreateNewRow(True)
               isNewRecord = True
            End If
            If dRow IsNot Nothing Then
               ' Edit brackets apply only to rows read from the table; the new row is detached and
               ' needs none.
               If Not isNewRecord Then dRow.BeginEdit()
               dRow("Setting_Name") = settingName
               dRow("Setting_Value") = settingValue
               If Not isNewRecord Then dRow.EndEdit()
               Dim cnt As Integer = ValidateAndSaveDataRow(dRow, isNewRecord)
               ' True only when validation passed and at least one row was written.
               updated = (cnt > 0)
            End If
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
      Return updated
   End Function


   ' --------------------------------------------------------------------------
   ' UI FUNCTIONS:
   ' --------------------------------------------------------------------------
   Private Shared WithEvents _dlgTbl As dlgTable = Nothing
   Friend Shared Sub ShowDataList()
      Dim dTable As DataTable = Nothing
      Try
         '  SHOW RECORDS:
         ' Open the datalist dialog
         _dlgTbl = New dlgTable

         ' Read all or part of the table data
         dTable = gData.ReadDataTable(_connString, _tableName, _fldNames, _fldTypes, "", "", False)
         If dTable Is Nothing Then
            ' if we cannot read the table, we may be missing it entirely.
            ' Setup a BLANK table so that users can still add new records to it!
            dTable = mData.CreateEmptyTable(_fldNames, _fldTypes, _tableName, False)
         End If

         ' show the data in the dialog box.  Users can add, edit, delete here.
         _dlgTbl.ShowRecordList(dTable, _tableName, mData.FLD_RECORDID, _objectName, _filterFields)

      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
   End Sub
   ' --------------------------------------------------------------------------
   Private Shared Sub _dlgTbl__DataAddEditRecord(recordKeyID As String, removeDocument As Boolean) Handles _dlgTbl._DataAddEditRecord
      ' An empty key means the list asked for a new record.
      Dim isNewRecord As Boolean = (recordKeyID.Length = 0)
      ' Kept because AddEditRecord takes the key ByRef and clears it on delete or sets it on add,
      ' while the list update needs the key it started with.
      Dim recID As String = recordKeyID
      Dim addEditError As String = AddEditRecord(recordKeyID, isNewRecord, removeDocument, "")

      ' AddEditRecord returns a record name or "DELETED" on success and "" otherwise, so the list
      ' is only updated when something changed.
      If addEditError.Length > 0 Then
         Dim updRow As DataRow = gData.ReadDataRow(_connString, _tableName, recordKeyID, "", False)
         _dlgTbl.UpdateDataTable(updRow, isNewRecord, removeDocument, recID)
      End If
   End Sub
   Friend Shared Function AddEditRecord(ByRef recordKeyID As String, ByRef isNewRecord As Boolean, ByVal deleteRecord As Boolean, Optional ByVal alternateFilter As String = "") As String
      ' --------------------------------------------------------------------------
      ' PURPOSE: To pop out a new form dialog, and allow the user to create a new record, or
      '          edit an existing record.  The "deleteRecord" allows the user to delete the record, asks for verification.
      '
      ' INPUT VARIABLES:
      ' - recordKeyID:       Known ONLY for existing records.  Acts as a filter for the record
      '                          to be viewed or edited or added ON TO.  Field name = "KeyID".
      ' - isNewRecord:   Only TRUE if user is adding a new record.  FALSE when editing any existing record.
      ' - deleteRecord:  Always FALSE when you just want to add or edit records.  Only TRUE when you
      '                  want to DELETE the record.
      '
      ' RETURNS:     The record's "RECORDID" value if successful (record was saved successfully,
      '              or record was deleted successfully).
      '              An EMPTY string if failed (record not saved, or deleted from database).
      ' --------------------------------------------------------------------------
      Dim retRecName As String = ""
      Dim sRecord As DataRow = Nothing
      Dim userAction As String = "Edit " & _objectName & " List"
      Dim recFilter As String = ""
      Try
         If deleteRecord Then
            If MessageBox.Show("Delete this " & _objectName & "?", "Remove It",
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
               ' Deletes by key only; a No answer or zero rows deleted leaves the return value "".
               Dim recs As Integer = gData.DeleteByQueryOrKey(_connString, _tableName, "", recordKeyID, False)
               If recs > 0 Then
                  retRecName = "DELETED"
                  ' The caller sees the cleared key through ByRef.
                  recordKeyID = "" ' since the record is deleted!
               End If
            End If
         Else
            ' EDITING / ADDING new record
            If isNewRecord Then
               ' ISSUE:  dRow is an OBJECT, not an actual row of data!  It has all the metadata (column names, sizes, etc) about each field,
               '         but it has no data.  As such anytime you add data to these records, you MUST type the fields explicitly:
               sRecord = CreateNewRow(True) ' includes default values
               userAction = "Add " & _objectName
            Else
               ' alternateFilter is passed with the key to the read; if no row matches, nothing is
               ' shown and "" is returned.
               sRecord = gData.ReadDataRow(_connString, _tableName, recordKeyID, alternateFilter, False)
            End If
            If sRecord IsNot Nothing Then
               ' DISPLAY THE INPUT FORM:
               _dlgForm = New dlgForm  ' the ONE place you need to change!!!!
               ' A non-empty result means the user pressed OK.
               retRecName = _dlgForm.AddEditRecord(sRecord, isNewRecord, _tableName, userAction, _defaultFormWidth, _allowControlStretch)

               ' IF OK PRESSED, SAVE THE RESULTS IN A (NEW OR EXISITNG) RECORD:
               If retRecName.Length > 0 Then
                  ' If user OK'd the changes, then add / edit the record in the sData table:
                  Dim recs As Integer = gData.SaveDataRow(sRecord, _connString, _tableName, _fldNames, _fldTypes, isNewRecord, True)
                  If recs > 0 Then
                     ' On a successful save the caller gets the stored RecordID, and through ByRef
                     ' the KeyID, which for a new record is the one made in CreateNewRow.
                     retRecName = sRecord(mData.FLD_RECORDID).ToString
                     ' The button clicked routine is LESS likely to screw up!
                     recordKeyID = sRecord(mData.FLD_KEYID).ToString
                  End If
               End If

               ' -----------------------------------------------------------------------------
               ' SCRUB OUT ANY OBJECTS (clears them from memory)
               ' -----------------------------------------------------------------------------
               _dlgForm.Close()
               ' Clearing the WithEvents field also unhooks the form handlers.
               _dlgForm = Nothing
            End If
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
      Return retRecName
   End Function

   ' --------------------------------------------------------------------------
   ' COPY RECORD part of the data list (with FRESH unique id):
   ' --------------------------------------------------------------------------
   Private Shared Sub _dlgTbl__DataCopyRecord(recordKeyID As String) Handles _dlgTbl._DataCopyRecord
      ' After CopyItemRecord, recordKeyID holds the copy's new key, so the reread fetches the copy
      ' and it is added to the list as a new row.
      Dim isNewRecord As Boolean = False
      Dim updError As String = ""
      Try
         ' Read the ROW first:
         updError = CopyItemRecord(recordKeyID)
         ' A non-empty result is the copy's RecordID, meaning it was saved.
         If updError.Length > 0 Then
            Dim updRow As DataRow = gData.ReadDataRow(_connString, _tableName, recordKeyID, "", False)
            If updRow IsNot Nothing Then
               _dlgTbl.UpdateDataTable(updRow, True, False, "")
            End If
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
   End Sub
   Friend Shared Function CopyItemRecord(ByRef recordKeyID As String) As String
      Dim recordID As String = ""
      Dim sRecord As DataRow = Nothing
      Dim recFilter As String = ""
      Try
         ' An empty key copies nothing and returns "".
         If recordKeyID.Length > 0 Then
            sRecord = gData.ReadDataRow(_connString, _tableName, recordKeyID, "", False)
            If sRecord IsNot Nothing Then
               sRecord.BeginEdit()
               ' A fresh KeyID gives the copy its own identity apart from the source row.
               Dim uniqueKey As String = mData.CreateUniqueID()

               ' Create a UNIQUE RECORD ID for the DataRow:
               sRecord(mData.FLD_KEYID) = uniqueKey
               Dim recName As String = sRecord("Setting_Name").ToString
               ' The name gets the last four characters of the new key, so a key ending in 9F3A
               ' makes "Theme Copy (9F3A)"; a key shorter than four characters throws here and is
               ' logged.
               sRecord("Setting_Name") = recName & " Copy (" & uniqueKey.Substring(uniqueKey.Length - 4) & ")"

               sRecord.EndEdit()
               Dim cnt As Integer = ValidateAndSaveDataRow(sRecord, True)
               ' Only exactly one saved row counts as success; then the caller's key is switched
               ' to the copy.
               If cnt = 1 Then
                  recordKeyID = sRecord(mData.FLD_KEYID).ToString
                  recordID = sRecord(mData.FLD_RECORDID).ToString
               End If
            End If
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      Finally
         sRecord = Nothing
      End Try
      Return recordID
   End Function

   ' --------------------------------------------------------------------------
   ' UI FORM FUNCTIONS:
   ' --------------------------------------------------------------------------
   Private Shared Sub FormButtonClicked(ByRef ctrlF As ctrlForm, ByVal fldName As String, ByVal btnText As String)
      ' --------------------------------------------------------------------------
      ' PURPOSE: The button clicked event redirects the user to one of three options:
      '          the pasteOtherSource, the newOrEdit, or the srcDocument.
      ' (Each version also include UNLINK (new in Version 4.0))
      '
      ' PROGRAMMERS NOTES:  Make fldNames variables using the following naming convention
      '                     so that this section of code remains unified:
      '          newOrEdit:  "" or ending in "_RECNAME"
      '          pasteOtherSource:  ending in "_SOURCE"
      '          srcDocument:  ending in "_DOC"
      '          removeDocument:  btnText = "Remove"
      ' --------------------------------------------------------------------------
      Dim fldValue As Integer = 0
      Try
         Select Case fldName
            Case Else

         End Select
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
   End Sub
   Private Shared Sub _dlgform__ButtonClicked(ByRef ctrlF As ctrlForm, fldName As String, btnText As String) Handles _dlgForm._ButtonClicked
      FormButtonClicked(ctrlF, fldName, btnText)
   End Sub
   Private Shared Sub FormFieldValueChanged(ByRef ctrlFrm As ctrlForm, ByVal fldName As String, ByVal fldValue As String)
      ' --------------------------------------------------------------------------
      ' PURPOSE:  Allows the user to take special steps to change values within
      '           the form, once one control's value has changed.
      '
      ' NOTE:     WHENEVER the ctrlF.cDRow.DataField changes, then all the other
      '           ctrlFrm fldValues change to reflect the CURRENT data row.
      ' --------------------------------------------------------------------------
      Try
         If ctrlFrm IsNot Nothing Then
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
   End Sub
   Private Shared Sub _dlgForm__FieldValueChanged(ByRef ctrlFrm As ctrlForm, fldName As String, fldValue As String) Handles _dlgForm._FieldValueChanged
      FormFieldValueChanged(ctrlFrm, fldName, fldValue)
   End Sub
   Private Shared Sub FormFillLists(ByRef ctrlF As ctrlForm)
      ' --------------------------------------------------------------------------
      ' PURPOSE: After the ctrlForm is created but right before controls are populated with data,
      '          values can be provided to any list boxes to fill with any values.
      '          You can use mData.GetListOfSystemCodes(),
      '          You can use mData.GetListFromQuery()
      ' --------------------------------------------------------------------------
      Dim fldValue As Integer = 0
      Try
         If ctrlF IsNot Nothing Then
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
   End Sub
   Private Shared Sub _dlgForm__FillLists(ByRef ctrlF As ctrlForm) Handles _dlgForm._FillLists
      FormFillLists(ctrlF)
   End Sub
   Private Shared Sub FormValidateInput(ByRef ctrlFrm As ctrlForm, ByRef recordValidated As Boolean, ByRef dRow As DataRow, ByVal isNewRecord As Boolean)
      Try
         ' Sets the flag the dialog uses to decide whether OK may close and save.
         recordValidated = gForms.ValidateRow(dRow, _fldNames, _fldLabels, _fldTypes, _fldFormats, _fldCalcs, _fldRequired, True)

      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
   End Sub
   Private Shared Sub _dlgForm__ValidateInput(ByRef ctrlFrm As ctrlForm, ByRef recordValidated As Boolean, ByRef dRow As DataRow, isNewRecord As Boolean) Handles _dlgForm._ValidateInput
      FormValidateInput(ctrlFrm, recordValidated, dRow, isNewRecord)
   End Sub
   ' --------------------------------------------------------------------------
   Private Shared Function ValidateAndSaveDataRow(ByRef dRow As DataRow, ByVal isNewRecord As Boolean) As Integer
      ' --------------------------------------------------------------------------
      ' PURPOSE:  Validate all of the fields in the data row (using any math calculations
      '           and other validation rules you choose, then save the input values
      '           to the CURRENT DATABASE and TABLE in the project.
      '
      ' RETURNS:  Number of records saved successfully.  Should be 1.  0 = FAIL.
      ' NOTE:   This script can be shared by other code locations - form, data reader, etc.
      ' --------------------------------------------------------------------------
      Dim recsSaved As Integer = 0    ' return value.
      ' Validation failures and exceptions both return 0; exceptions are logged.
      Try
         ' CHECK DATA VALIDATION:
         If gForms.ValidateRow(dRow, _fldNames, _fldLabels, _fldTypes, _fldFormats, _fldCalcs, _fldRequired, False) Then
            ' -----------------------------------------------------------------------------
            ' SAVE VALID CHANGES:
            ' -----------------------------------------------------------------------------
            recsSaved = gData.SaveDataRow(dRow, _connString, _tableName, _fldNames, _fldTypes, isNewRecord, False)
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, False, "")
      End Try
      Return recsSaved
   End Function
   ' -----------------------------------------------------------------------------
End Class
