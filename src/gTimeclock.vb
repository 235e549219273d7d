' Keeps a Timeclock table of task time entries and the screens around it: a record dialog for
' adding, editing, deleting and copying entries, a list dialog that shows every entry, the running
' timeclock dialog, and a CSV export limited by a date range. The pipe-delimited design strings
' describe the table column by column. They are passed to gData to read, check and save rows, and
' to gForms to validate them. The record and list dialogs are held in WithEvents fields, so while
' one is open its events come back into the shared handlers here. FormValidateInput fills the
' derived date and time columns before a row is validated. New and copied rows start from a cached
' empty table and get a fresh key from CreateUniqueID.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports baseCode8a.mData

Friend NotInheritable Class gTimeclock

#Region "Design Constants and Variables"

  ''' <summary>
  ''' Template table built once, on the first CreateNewRow call, from the field names and types;
  ''' every new row is taken from it so it carries the full column set before values are filled.
  ''' </summary>
  Private Shared _emptyTbl As DataTable = Nothing

  ''' <summary>
  ''' Read once when the class is first used; gApp.RestartApplication hands on the connection of
  ''' each binder opened later. ExportTimeByDate reads gData.CurrentConnectionString directly.
  ''' </summary>
  Friend Shared _connString As String = gData.CurrentConnectionString
  ''' <summary>
  ''' WithEvents, so ValidateInput, FieldValueChanged, FillLists and ButtonClicked raised by the
  ''' record dialog reach the handlers in the Form Events region; AddEditRecord creates a new dialog
  ''' here for each record and sets the field back to Nothing afterwards.
  ''' </summary>
  Private Shared WithEvents _dlgForm As dlgForm = Nothing

  Private Shared _tableName As String = "Timeclock"
  ''' <summary>
  ''' Each design string below splits on the pipe into thirteen positions, and position n in every
  ''' string describes the nth name here, so adding or removing a column means changing every string
  ''' at the same position.
  ''' </summary>
  Private Shared _fldNames As String = "KeyID|Task_Name|Task_Date|Start_Time|End_Time|Total_Hours|Total_Minutes|Total_Seconds|Time_Text|Date_Text|IsActive|EditDate|RecordID"
  ''' <summary>
  ''' The three time totals share one label at the sixth position; the seventh and eighth labels
  ''' stay empty, and those three columns alone get half width below, with group numbers 1-3, 2-3
  ''' and 3-3 like the date, start and end columns before them.
  ''' </summary>
  Private Shared _fldLabels As String = "System Key|Task Name|Task Date|Start Time|End Time|Hours / Minutes / Seconds|||Task Time|Date Text|This Is an ACTIVE Record|Edit Date|Record ID"
  Private Shared _fldTypes As String = "VARCHAR|VARCHAR|DATETIME|VARCHAR|VARCHAR|INT|INT|BIGINT|VARCHAR|VARCHAR|VARCHAR|DATETIME|VARCHAR"
  Private Shared _fldLengths As String = "50|100|0|30|30|0|0|0|30|30|4|0|255"
  Private Shared _fldFormats As String = "sys||d|tt|tt|n0|n0|n0|||sys|dt|"
  Private Shared _fldRequired As String = "|x|x||||||||||"
  Private Shared _fldVisible As String = "|x|x|x|x|x|x|x|||x||"
  ''' <summary>
  ''' Only RecordID has a formula: Date_Text, a colon, Task_Name, a dash and Time_Text, so a task
  ''' named Lunch with time 01:05:09 gets an ID of its Date_Text followed by ": Lunch - 01:05:09".
  ''' </summary>
  Private Shared _fldCalcs As String = "||||||||||||[Date_Text]: [Task_Name] - [Time_Text]"
  Private Shared _fldControls As String = "txt|txt|txt|txt|txt|txt|txt|txt|txt|txt|chktxt|txt|txt"
  Private Shared _fldButtons As String = "||||||||||||"
  Private Shared _fldWidths As String = "1|1|1|1|1|0.5|0.5|0.5|1|1|1|1|1"
  Private Shared _fldGroups As String = "||1-3|2-3|3-3|1-3|2-3|3-3|||||"
  Private Shared _fldSections As String = "||||||||||||"

  Private Shared _defaultFormWidth As Integer = 400
  Private Shared _allowControlStretch As Boolean = True

  Private Shared _objectName As String = "Timeclock"
  ''' <summary>
  ''' Column that CopyBaseRecord and CopyItemRecord rename when they copy a record.
  ''' </summary>
  Private Shared _objectFldName As String = "Task_Name"
  Private Shared _filterFields As String = "Task_Date|Task_Name"

  Private Shared _childTable As String = ""

#End Region

#Region "Design and Form"
  ''' <summary>
  ''' Returns the design as name = value lines, one per design string, only after
  ''' gData.ValidateTable accepts the table for these names, types and lengths; otherwise, or when
  ''' an exception is logged, the result is an empty string.
  ''' </summary>
  Friend Shared Function ReadDesign() As String
    Dim tblDesign As String = ""
    Try
      If gData.ValidateTable(_connString, _tableName, _fldNames, _fldTypes, _fldLengths, True) Then
        tblDesign = "tableName = " & _tableName &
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
    Return tblDesign
  End Function
#End Region

#Region "Add Edit Delete Copy Records"
  ''' <summary>
  ''' Returns a blank row of the template table, or Nothing if the template could not be built. With
  ''' addDefaultValues set, the row gets a new key, Active "Yes", the current time as edit date and
  ''' today's short date as task date.
  ''' </summary>
  Friend Shared Function CreateNewRow(Optional addDefaultValues As Boolean = False) As DataRow
    Dim tblRow As DataRow = Nothing
    Try
      If _emptyTbl Is Nothing Then _emptyTbl = CreateEmptyTable(_fldNames, _fldTypes, _tableName, False)
      If _emptyTbl IsNot Nothing Then
        tblRow = _emptyTbl.NewRow()
      End If

      'Set any default values as needed
      If addDefaultValues = True Then
        tblRow.Item(FLD_KEYID) = CreateUniqueID()
        tblRow.Item(FLD_ACTIVE) = "Yes"
        tblRow.Item(FLD_EDITDATE) = Date.Now
        tblRow.Item("Task_Date") = Date.Today.ToShortDateString()
      End If

    Catch ex As Exception
      gUtils.WriteToLog(ex, False, "")
    End Try
    Return tblRow
  End Function
  ''' <summary>
  ''' With deleteRecord set, it deletes after a Yes/No confirmation; otherwise it opens the record
  ''' dialog on a new or an existing row. The result is "DELETED" after a delete and the saved row's
  ''' RecordID after a save. recordKeyID is cleared on delete and set to the saved key after a save,
  ''' which callers use to read the row again.
  ''' </summary>
  Friend Shared Function AddEditRecord(ByRef recordKeyID As String,
                                       ByRef isNewRecord As Boolean,
                                       deleteRecord As Boolean,
                                       Optional alternateFilter As String = "") As String
    Dim recordID As String = ""
    Dim tblRow As DataRow = Nothing
    Dim actionText As String = "Edit " & _objectName & " List"
    Dim keyID As String = ""

    Try

      If deleteRecord = True Then
        If MessageBox.Show("Are you sure you want to remove this time entry?", "Remove Entry?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
          ' alternateFilter goes along with the key, so a caller can delete by query instead of by
          ' key.
          Dim nDeleted As Integer = gData.DeleteByQueryOrKey(_connString, _tableName, alternateFilter, recordKeyID, False)
          If nDeleted > 0 Then
            recordID = "DELETED"
            recordKeyID = ""
          End If
        End If
      Else
        If isNewRecord Then
          tblRow = CreateNewRow(True)
          actionText = "Add " & _objectName
        Else
          tblRow = gData.ReadDataRow(_connString, _tableName, recordKeyID, alternateFilter, False)
        End If
        If tblRow IsNot Nothing Then
          ' The dialog is created before it opens so that events it raises while the user edits
          ' reach the handlers below, including the one that validates the row.
          _dlgForm = New dlgForm
          keyID = tblRow(FLD_RECORDID).ToString()
          recordID = _dlgForm.AddEditRecord(tblRow, isNewRecord, _tableName, actionText, _defaultFormWidth, _allowControlStretch)
          ' A non-empty dialog result is taken as acceptance; only then is the row saved, inserted
          ' or updated according to isNewRecord.
          If recordID.Length > 0 Then
            Dim nSave As Integer = gData.SaveDataRow(tblRow, _connString, _tableName, _fldNames, _fldTypes, isNewRecord, True)
            If nSave > 0 Then
              recordID = tblRow(FLD_RECORDID).ToString()
              recordKeyID = tblRow(FLD_KEYID).ToString()
            End If
          End If
          _dlgForm.Close()
          _dlgForm = Nothing
        End If
      End If
    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try

    Return recordID
  End Function
  ''' <summary>
  ''' Copies the record named baseName under a name the user enters and returns that name once the
  ''' copy is saved, or an empty string. Linked item records are copied afterwards through
  ''' gProjectListItems.
  ''' </summary>
  Friend Shared Function CopyBaseRecord(ByVal baseName As String) As String
    Dim copyName As String = ""
    Dim tblRow As DataRow = Nothing

    Dim qstn As String = ""
    Dim fltr As String = ""
    Dim baseKeyID As String = ""

    Dim itmCount As Integer = 0

    Try

      If baseName.Length > 0 Then

        baseKeyID = gTreeview.BaseKeyIDByName(baseName)
        ' If the tree view knows no key for the name, the record is found by its RecordID text
        ' instead, with single quotes doubled for the filter, so it's becomes it''s.
        If baseKeyID.Length = 0 Then
          fltr = FLD_RECORDID & " = '" & baseName.Replace("'", "''") & "'"
        End If
        'read the base record by name
        tblRow = gData.ReadDataRow(_connString, _tableName, baseKeyID, fltr, False)

        If tblRow IsNot Nothing Then

          'ask user if they really want to copy this record and any child items
          qstn = "Do you want to copy '" & baseName & "' and any files linked to it?"

          If MessageBox.Show(qstn, "Copy This " & _objectName & "?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            Dim newName As String = ""
            ' Keeps asking until no record has the entered name as its RecordID. A cancelled
            ' InputBox returns an empty string; when no record matches that, the loop ends and the
            ' length check below skips the copy.
            Do
              newName = InputBox("Please enter the new " & _objectName & " Name", "Copy " & baseName & " As...", newName)
              fltr = FLD_RECORDID & " = '" & newName.Replace("'", "''") & "'"
              Dim tblRow2 As DataRow = gData.ReadDataRow(_connString, _tableName, "", fltr, False)
              If tblRow2 Is Nothing Then
                Exit Do
              Else
                MessageBox.Show("This " & _objectName & ", '" & newName & "', already exists. Please enter a new " & _objectName & " name.", "Duplicate Record", MessageBoxButtons.OK, MessageBoxIcon.Information)
              End If
            Loop

            If newName.Length > 0 Then
              'if OK to copy then change the key ID and object ID  and CreateDate and save the new record
              tblRow.BeginEdit()
              Dim newID As String = CreateUniqueID()
              tblRow(FLD_KEYID) = newID
              tblRow(_objectFldName) = newName
              tblRow.EndEdit()

              Dim nSaved As Integer = ValidateAndSaveDataRow(tblRow, True)

              ' Linked records under the old base key are copied to the new key and name only when
              ' exactly one row was saved; their count goes into itmCount and does not change the
              ' result.
              If nSaved = 1 Then
                'if this record is an Item linked to other records by its base Key, then update those records with the new base name
                itmCount = gProjectListItems.CopyItemRecordsByBaseKey(baseKeyID, baseName, newID, newName)
                copyName = newName
              End If
            End If
          End If
        End If
      End If
    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    Finally
      tblRow = Nothing
    End Try
    Return copyName
  End Function
  ''' <summary>
  ''' The single timeclock dialog used by the open, show, hide and close methods; when it is found
  ''' disposed it is replaced, so a dialog the user closed is created again on the next open.
  ''' </summary>
  Friend Shared WithEvents _dlgTime As dlgTimeclock = Nothing
  Friend Shared Sub AddTimeToTimeclock()
    ' With On Error Resume Next, a failure while creating or showing the dialog is skipped and
    ' TimeClockIsOpen is still set to True.
    On Error Resume Next

    'open the Timeclock dialog
    If _dlgTime Is Nothing Then
      _dlgTime = New dlgTimeclock()
    Else
      If _dlgTime.IsDisposed Then
        _dlgTime = New dlgTimeclock()
      End If
    End If
    _dlgTime.ShowTimeClock()
    TimeClockIsOpen = True

  End Sub
  ''' <summary>
  ''' Only restores the window state; the same dialog instance stays in _dlgTime.
  ''' </summary>
  Friend Shared Sub ShowTimeclock()
    Try
      If _dlgTime IsNot Nothing Then
        _dlgTime.WindowState = FormWindowState.Normal
      End If
    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try
  End Sub
  ''' <summary>
  ''' Minimizes instead of closing, so the instance stays in _dlgTime; returns False when no dialog
  ''' exists.
  ''' </summary>
  Friend Shared Function HideTimeclock() As Boolean
    Dim success As Boolean = False
    Try
      If _dlgTime IsNot Nothing Then
        _dlgTime.WindowState = FormWindowState.Minimized
        success = True
      End If
    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
      success = False
    End Try
    Return success
  End Function
  ''' <summary>
  ''' Read when the list dialog closes, to decide whether the timeclock must reload its entries.
  ''' </summary>
  Private Shared TimeClockIsOpen As Boolean = False
  ''' <summary>
  ''' Dropping the reference makes the next AddTimeToTimeclock create a fresh dialog.
  ''' </summary>
  Friend Shared Sub CloseTimeclock()
    On Error Resume Next
    If _dlgTime IsNot Nothing Then
      _dlgTime.Close()
      _dlgTime = Nothing
    End If
    TimeClockIsOpen = False
  End Sub

  ''' <summary>
  ''' Saves one timer entry without showing a form, with start and end stored as short time strings.
  ''' Passing Nothing as the form makes FormValidateInput take the totals from timeText, so
  ''' "02:15:30" gives 2, 15 and 30. The row is saved only if validation passes; True means the save
  ''' returned a nonzero count.
  ''' </summary>
  Friend Shared Function AddTimeEntry(taskName As String, thisDate As Date, timeText As String, startTime As Date, endTime As Date) As Boolean
    Dim success As Boolean = False
    Dim tblRow As DataRow = CreateNewRow(True)
    Dim ok2Save As Boolean = False
    Try
      If tblRow IsNot Nothing Then
        tblRow("Task_Name") = taskName
        tblRow("Task_Date") = thisDate
        tblRow("Time_Text") = timeText
        tblRow("Start_Time") = startTime.ToShortTimeString()
        tblRow("End_Time") = endTime.ToShortTimeString()

        FormValidateInput(Nothing, ok2Save, tblRow, True)

        If ok2Save Then
          'save tblRow
          success = gData.SaveDataRow(tblRow, _connString, _tableName, _fldNames, _fldTypes, True, False) <> 0
        End If
      End If
    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    Finally
      tblRow = Nothing
    End Try
    Return success
  End Function
  ''' <summary>
  ''' With returnDateList False it returns the RecordID of each entry whose Task_Date equals
  ''' thisDate as a short date. With True the date is ignored, all rows are read and the short date
  ''' of each non-null Task_Date is returned, one per row, so a date shared by several entries
  ''' appears several times. In the first mode thisDate must convert with CDate; otherwise the
  ''' exception is logged and the list comes back empty.
  ''' </summary>
  Friend Shared Function TasksByDate(thisDate As String, Optional returnDateList As Boolean = False) As List(Of String)
    Dim tblRows As New List(Of String)
    Dim fltr As String = ""
    Dim ndx As Integer = 0

    Try
      If returnDateList = False Then fltr = "Task_Date = '" & CDate(thisDate).ToShortDateString & "'"

      Dim tblData As DataTable = gData.ReadDataTable(_connString, _tableName, _fldNames, _fldTypes, fltr, "", False)

      If tblData IsNot Nothing Then
        If tblData.Rows.Count > 0 Then
          For ndx = 0 To tblData.Rows.Count - 1
            If returnDateList = True Then
              If tblData.Rows(ndx)("Task_Date") IsNot Nothing Then
                If tblData.Rows(ndx)("Task_Date") IsNot DBNull.Value Then
                  Dim thisDT As String = CDate(tblData.Rows(ndx)("Task_Date")).ToShortDateString()
                  tblRows.Add(thisDT)
                End If
              End If
            Else
              tblRows.Add(tblData.Rows(ndx)(FLD_RECORDID).ToString())
            End If
          Next
        End If
        tblData = Nothing
      End If

    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try
    Return tblRows
  End Function
  Friend Shared Sub ExportTimeByDate()
    Dim dateList As New List(Of String)
    Dim dateArr() As String = Nothing
    Dim startDate As String = ""
    Dim endDate As String = ""
    Dim fltr As String = ""
    Dim ndx As Integer = 0

    Try


      If MessageBox.Show("Do you want to export some or all of the Timeclock entries to a comma-separated-values file (.csv)?", "Export to CSV?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

        ' startDate is still empty here; the True flag makes TasksByDate ignore it and return the
        ' date of every entry.
        dateList = TasksByDate(startDate, True)

        If dateList IsNot Nothing Then
          dateList.Sort()
          ' The list is copied to an array for the list box; an empty list gives a zero-length
          ' array.
          ReDim dateArr(dateList.Count - 1)
          For ndx = 0 To dateList.Count - 1
            dateArr(ndx) = dateList(ndx)
          Next

          startDate = gUtils.ShowListBox(dateArr, "Export By Date", "Select the START Date")

          If startDate.Length > 0 Then

            ' The filter first covers the start date onward. It narrows to a closed range only
            ' when the chosen end date differs from the start and is later, so picking an earlier
            ' end date still exports from the start date on.
            fltr = "Task_Date >= '" & startDate & "'"
            endDate = gUtils.ShowListBox(dateArr, "Export By Date", "Select the END Date")

            If endDate.Length > 0 AndAlso endDate <> startDate Then
              If CDate(endDate) > CDate(startDate) Then
                fltr = "Task_Date >= '" & startDate & "' AND Task_Date <= '" & endDate & "'"
              End If
            End If

          End If

        End If

        ' The export runs with whatever filter was built; if no start date was picked, the filter
        ' is still empty.
        mData.ExportData(gData.CurrentConnectionString, "Timeclock Time", fltr, gApp.TBL_Timeclock)

      End If

    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try
  End Sub

#End Region

#Region "Edit Relationships"

#End Region

#Region "Show Data List - uses separate Data List dialog"

  Private Shared WithEvents _dlgTbl As dlgTable = Nothing
  ''' <summary>
  ''' After edits in the data list, the timeclock reloads its entry list, but only while it is
  ''' marked open.
  ''' </summary>
  Private Shared Sub _dlgTbl__FormClosing() Handles _dlgTbl._FormClosing
    On Error Resume Next
    If TimeClockIsOpen = True Then _dlgTime.LoadTimeEntries()
  End Sub

  ''' <summary>
  ''' Reads all rows. If the read returns Nothing, an empty template table takes its place, so the
  ''' list still opens with its columns. RecordID is the display column and _filterFields the filter
  ''' choices.
  ''' </summary>
  Friend Shared Sub ShowDataList()

    Dim tblData As DataTable = Nothing

    Try
      _dlgTbl = New dlgTable
      tblData = gData.ReadDataTable(_connString, _tableName, _fldNames, _fldTypes, "", "", False)

      If tblData Is Nothing Then
        tblData = CreateEmptyTable(_fldNames, _fldTypes, _tableName, False)
      End If

      _dlgTbl.ShowRecordList(tblData, _tableName, FLD_RECORDID, _objectName, _filterFields)

    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")

    End Try

  End Sub
  Private Shared Sub _dlgTbl__DataAddEditRecord(ByVal recordKeyID As String, ByVal removeDocument As Boolean) Handles _dlgTbl._DataAddEditRecord
    ' An empty key from the list means a new record. The original key is kept in keyID because
    ' AddEditRecord rewrites recordKeyID by reference: set to the new key after an add, cleared
    ' after a delete. The row is then read with the updated key and passed to the list with the
    ' old key, so the list can add, replace or remove its entry.
    Dim isNewRecord As Boolean = recordKeyID.Length = 0
    Dim keyID As String = recordKeyID
    Dim recID As String = AddEditRecord(recordKeyID, isNewRecord, removeDocument, "")
    If recID.Length > 0 Then
      Dim tblRow As DataRow = gData.ReadDataRow(_connString, _tableName, recordKeyID, "", False)
      _dlgTbl.UpdateDataTable(tblRow, isNewRecord, removeDocument, keyID)
    End If
  End Sub
  Private Shared Sub _dlgTbl__DataCopyRecord(ByVal recordKeyID As String) Handles _dlgTbl._DataCopyRecord
    Dim isNewRecord As Boolean = False
    Dim recordID As String = ""

    Try
      ' CopyItemRecord changes recordKeyID to the key of the copy, so the read below fetches the
      ' copy, which the list adds as a new row.
      recordID = CopyItemRecord(recordKeyID)
      If recordID.Length > 0 Then
        Dim tblRow As DataRow = gData.ReadDataRow(_connString, _tableName, recordKeyID, "", False)
        If tblRow IsNot Nothing Then
          _dlgTbl.UpdateDataTable(tblRow, True, False, "")
        End If
      End If
    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try
  End Sub
  ''' <summary>
  ''' Copies an entry under a new key, with " Copy" and the last four characters of that key added
  ''' to its name, so Lunch with a key ending 7f3a becomes "Lunch Copy (7f3a)". When exactly one row
  ''' is saved, recordKeyID becomes the copy's key and the copy's RecordID is returned; otherwise
  ''' the result is empty and recordKeyID is unchanged.
  ''' </summary>
  Friend Shared Function CopyItemRecord(ByRef recordKeyID As String) As String
    Dim copyName As String = ""
    Dim tblRow As DataRow = Nothing

    Try

      If recordKeyID.Length > 0 Then

        'read the Item record and open it for editing
        tblRow = gData.ReadDataRow(_connString, _tableName, recordKeyID, "", False)

        If tblRow IsNot Nothing Then

          tblRow.BeginEdit()

          'give this record a new keyID
          Dim newID As String = CreateUniqueID()
          tblRow(FLD_KEYID) = newID

          'give this record a new name - something identifiable
          Dim newName As String = tblRow(_objectFldName).ToString()
          tblRow(_objectFldName) = newName & " Copy (" & newID.Substring(newID.Length - 4) & ")"

          tblRow.EndEdit()

          Dim nSaved As Integer = ValidateAndSaveDataRow(tblRow, True)

          If nSaved = 1 Then
            recordKeyID = tblRow(FLD_KEYID).ToString
            copyName = tblRow(FLD_RECORDID).ToString
          End If

        End If

      End If

    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    Finally
      tblRow = Nothing
    End Try
    Return copyName
  End Function

#End Region

#Region "Form Events"
  ''' <summary>
  ''' Gets the record dialog's button clicks by field name; the Select Case has no branches, so a
  ''' click changes nothing, and any exception is logged instead of reaching the dialog.
  ''' </summary>
  Private Shared Sub FormButtonClicked(ByRef ctrlF As ctrlForm, ByVal fldName As String, ByVal btnText As String)
    Dim ndx As Integer = 0

    Try

      Select Case fldName
      End Select
    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try

  End Sub
  ''' <summary>
  ''' Gets field changes from the record dialog; only the null check runs, so a change leaves the
  ''' row as it is.
  ''' </summary>
  Private Shared Sub FormFieldValueChanged(ByRef ctrlFrm As ctrlForm, ByVal fldName As String, ByVal fldValue As String)
    Try
      If ctrlFrm IsNot Nothing Then
      End If

    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try
  End Sub
  ''' <summary>
  ''' Called when the record dialog fills its lists; no lists are filled for this table.
  ''' </summary>
  Private Shared Sub FormFillLists(ByRef ctrlF As ctrlForm)
    Dim ndx As Integer = 0
    Try
      If ctrlF IsNot Nothing Then

      End If

    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try
  End Sub
  ''' <summary>
  ''' Fills the derived columns, then validates. A missing or null Task_Date becomes today.
  ''' Date_Text is built as year-month-day with two-digit month and day, so month 3 and day 7 give
  ''' the year followed by -03-07. recordValidated comes from gForms.ValidateRow; if an exception is
  ''' thrown first, it keeps the value passed in.
  ''' </summary>
  Private Shared Sub FormValidateInput(ByRef ctrlFrm As ctrlForm, ByRef recordValidated As Boolean, ByRef dRow As DataRow, isNewRecord As Boolean)
    Try
      If dRow IsNot Nothing Then
        dRow.BeginEdit()
        Dim thisDate As Object = dRow("Task_Date")
        If thisDate Is Nothing Then
          thisDate = Date.Today
        ElseIf thisDate Is DBNull.Value Then
          thisDate = Date.Today
        End If
        dRow("Task_Date") = CDate(thisDate)

        Dim thisDT As String = CDate(thisDate).Year.ToString() & "-" & CDate(thisDate).Month.ToString.PadLeft(2, "0") & "-" & CDate(thisDate).Day.ToString.PadLeft(2, "0")
        dRow("Date_Text") = thisDT

        'the timer's own entries (no form) parse the hours, minutes and seconds from the time text;
        'an entry edited in the form builds the time text from them
        thisDT = dRow("Time_Text").ToString()
        ' Without a form and with time text present, the text is split on colons; only an exact
        ' three-part split sets the totals, and other text leaves them as they are. Otherwise the
        ' text is rebuilt from the totals, so 1, 5 and 9 give "01:05:09".
        If ctrlFrm Is Nothing And thisDT.Length > 0 Then
          Dim arr() As String = thisDT.Split(":")
          If arr.Length = 3 Then
            dRow("Total_Hours") = CInt(arr(0))
            dRow("Total_Minutes") = CInt(arr(1))
            dRow("Total_Seconds") = CInt(arr(2))
          End If
          arr = Nothing
        Else
          Dim nHours As Integer = CInt(dRow("Total_Hours"))
          Dim nMins As Integer = CInt(dRow("Total_Minutes"))
          Dim nSecs As Integer = CInt(dRow("Total_Seconds"))
          thisDT = nHours.ToString.PadLeft(2, "0") & ":" & nMins.ToString.PadLeft(2, "0") & ":" & nSecs.ToString.PadLeft(2, "0")
          dRow("Time_Text") = thisDT
        End If

        dRow.EndEdit()
      End If

      recordValidated = gForms.ValidateRow(dRow, _fldNames, _fldLabels, _fldTypes, _fldFormats, _fldCalcs, _fldRequired, True)

    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try
  End Sub
  ''' <summary>
  ''' These four handlers pass the record dialog's events, received through _dlgForm, on to the Form
  ''' methods above; ByRef arguments pass straight through, so a validation result set there reaches
  ''' the dialog.
  ''' </summary>
  Private Shared Sub _dlgform__ButtonClicked(ByRef ctrlF As ctrlForm, ByVal fldName As String, ByVal btnText As String) Handles _dlgForm._ButtonClicked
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
#End Region

#Region "Database Functions"
  ''' <summary>
  ''' Returns 0 when validation fails or the save throws; the exception is logged.
  ''' </summary>
  Private Shared Function ValidateAndSaveDataRow(ByRef dRow As DataRow,
                                                 isNewRecord As Boolean) As Integer
    Dim nSaved As Integer = 0
    Try
      ' The row is saved only after validation passes; the returned save count is what both copy
      ' methods compare with 1.
      If gForms.ValidateRow(dRow, _fldNames, _fldLabels, _fldTypes, _fldFormats, _fldCalcs, _fldRequired, False) = True Then
        nSaved = gData.SaveDataRow(dRow, _connString, _tableName, _fldNames, _fldTypes, isNewRecord, False)
      End If

    Catch ex As Exception
      gUtils.WriteToLog(ex, False, "")
    End Try
    Return nSaved
  End Function

#End Region

End Class
