''' <summary>
''' Shows the records of a private copy of a table, one list line per distinct non-empty navigator
''' value. Changes are not made here: the owner handles the raised events and then calls
''' UpdateDataTable to keep this copy and the list in step.
''' </summary>
Friend Class dlgTable

    '---------------------------------------------------------------------------------------------------------------
    '   Purpose:    Display the Table in a record-list format
    '   Accepts:    none
    '   Returns:    none
    '   Note:       ---
    '       
    '---------------------------------------------------------------------------------------------------------------
    Private _isClosing As Boolean = False
    Private _isLoaded As Boolean = False
    Private _tableName As String = ""
    Private _navigatorFld As String = ""

    Private _thisTbl As DataTable = Nothing
    ''' <summary>
    ''' -1 means nothing has been remembered yet; SelectKeyAndName sets it and btnDelete_Click reads
    ''' it back.
    ''' </summary>
    Private _selectedIdx As Integer = -1
    Private _selectedItem As String = ""

    ''' <summary>
    ''' An empty key means a new record; removeDocument True means delete the record with that key.
    ''' </summary>
    Friend Event _DataAddEditRecord(ByVal recordKeyID As String, ByVal removeDocument As Boolean) 'New/Edit/Remove Record
    Friend Event _DataCopyRecord(ByVal recordKeyID As String)   'Copy
    Friend Event _FormClosing()         'Close local record reference

    Private _backcolorDark As Color = gApp.AppDefaultBackcolor
    Private _backcolorLight As Color = Color.White

    Friend Sub ShowRecordList(ByRef dtTbl As DataTable, ByVal tableName As String,
                              ByVal navigatorFld As String, ByVal titleText As String,
                              Optional ByVal filterFields As String = "")
        ' Passes a pre-defined datatable (and table abbreviation) in order to

        Try
            '----------------------------------------------------------
            ' SET THE TEXT TO SHOW IN THE TITLE BAR
            '----------------------------------------------------------
            Me.Text = titleText

            ' MAKE SURE THAT THE LISTBOX IS VISIBLE
            lstRecords.Visible = True

            ' SAVE THE TABLENAME AND NAVIGATOR FIELD
            _tableName = tableName
            _navigatorFld = navigatorFld

            ' MAKE A LOCAL COPY OF THE DATATABLE. SINCE IT WAS PASSED IN
            ' AS A 'REF', THE DTTBL OBJECT POINTS TO THE ORIGINAL DATA
            _thisTbl = dtTbl.Copy

            '=====================================================================
            Dim bHaveFilterFields As Boolean = (filterFields.Length > 0)
            ' SHOW/HIDE THE FILTER LABEL AND COMBO
            lblFilter.Visible = bHaveFilterFields
            sepFilter.Visible = bHaveFilterFields
            cboFilter.Visible = bHaveFilterFields

            If bHaveFilterFields Then
                ' LOAD THE COMBO -- NOTE THE FLIP-FLOP FROM 'FIELD-->COLUMN NAME'
                '   SPIT INTO AN ARRAY
                Dim aFilterFields() As String = filterFields.Split(CChar("|"))
                ' LOAD THE FILTER FIELDS AND DEFAULT BLANK VALUE INTO THE COMBO
                With cboFilter
                    ' The blank first entry means no filter; CreateDataFilter returns an empty
                    ' string when it is chosen.
                    .Items.Clear()
                    .Items.Add("")

                    ' THE LIST COMES INCOMING WITH UNDERSCORES BUT WE WANT TO SHOW THEM AS
                    '   SPACES. REPLACE VALUES IN ARRAY AS WE LOAD INTO COMBO
                    For Each strFld As String In aFilterFields
                        ' Field names are shown with spaces. CreateDataFilter turns spaces back
                        ' into underscores, so the shown text must map back to the column name
                        ' that way.
                        strFld = strFld.Replace("_", " ")
                        .Items.Add(strFld)
                    Next
                End With
                ' CLEAR THE ARRAY
                Erase aFilterFields
            End If
            '=====================================================================

            '------------------------------------------------
            ' POPULATE AND LOCATE THE FORM
            '------------------------------------------------
            LoadDataIntoList()
            ' Size and position must be set before Show, because StartPosition only takes effect
            ' before the form is first displayed.
            LocateMe()
            _isLoaded = True
            Me.Show()
            Me.BringToFront()

        Catch ex As Exception
            ' Any failure here is only logged, and the form may not be shown.
            gUtils.WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Sub LocateMe()
        '------------------------------------------------
        ' LOCATE AND SIZE THE FORM
        '------------------------------------------------
        Try
            ' The saved bounds are kept per table name, as "width|height|top|left", for example
            ' "481|353|100|200".
            Dim strForm As String = gUtils.UserPrefRead(_tableName, "TableFormLocation", False)
            ' CALLED WITH 4 VALUES: FORM-WIDTH & HEIGHT, FROMTOP & LEFT PIXELS
            '   SAVE AS A DELIMITED STRING
            If strForm.Length > 0 Then
                Dim aForm() As String = strForm.Split(CChar("|"))
                ' Any other number of parts is ignored, so the designer size and the Manual start
                ' position are kept. A part that is not a number makes CInt throw; bounds already
                ' applied stay as they are.
                If aForm.Length = 4 Then
                    Me.Width = CInt(aForm(0))
                    Me.Height = CInt(aForm(1))
                    Me.Top = CInt(aForm(2))
                    Me.Left = CInt(aForm(3))
                End If
                Erase aForm
            Else
                '** USE THIS OPTION TO TELL FORM TO CENTER WHEN USING 'ShowDialog'
                StartPosition = FormStartPosition.CenterScreen
            End If
        Catch ex As System.Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        ' The bounds are saved while the form is still open, before Close.
        CloseTableForm()
        Me.Close()
    End Sub

    Private Sub CloseTableForm()
        ' Errors are skipped so that a failed preference save still lets _FormClosing be raised.
        On Error Resume Next

        ' SAVE THE CURRENT FORM COORDINATES (BASED ON SCREEN RESOLUTION
        Dim strLocation As String = Me.Width.ToString & "|" & Me.Height.ToString & "|" &
                                    Me.Top.ToString & "|" & Me.Left.ToString
        ' Saved in the same order LocateMe reads it back.
        If Me.WindowState <> FormWindowState.Minimized Then gUtils.UserPrefSave(_tableName, "TableFormLocation", strLocation, False)
        _thisTbl = Nothing
        RaiseEvent _FormClosing()
    End Sub

    ''' <summary>
    ''' The owner calls this after it saves an add, edit or delete. When isDeleted is True only
    ''' deletedKey is used and thisRow is not read, unless isNewRecord is also True.
    ''' </summary>
    Friend Sub UpdateDataTable(ByRef thisRow As DataRow, ByVal isNewRecord As Boolean,
                               ByVal isDeleted As Boolean, ByVal deletedKey As String)
        ' CALLED AFTER AN ADD/EDIT REFRESH. REFLECT THE CHANGES IN OUR LOCAL DATATABLE
        Dim strOldName As String = ""
        Dim strRecordID As String = ""
        Dim strNavName As String = ""
        Dim intRow As Integer = 0
        Dim intCol As Integer = 0

        Try
            ' GET THE KEY FIELD VALUE
            If Not isDeleted Then
                strRecordID = thisRow(mData.FLD_KEYID).ToString
                strNavName = thisRow(_navigatorFld).ToString
            Else
                ' IF DELETING, WE'VE ALREADY REMOVED THIS RECORD BUT WANT
                '   THE OLD NAMES
                strRecordID = deletedKey
            End If

            ' CHECK THE INCOMING FLAG (1=NEW RECORD/0=UPDATE)
            Select Case isNewRecord
                Case True
                    ' thisRow must have the same column order as the local table, because its
                    ' whole ItemArray is copied across.
                    Dim thisRecord As DataRow = _thisTbl.NewRow     ' IT'S A NEW RECORD
                    thisRecord.ItemArray = thisRow.ItemArray
                    _thisTbl.Rows.Add(thisRecord)
                    strOldName = thisRecord(_navigatorFld).ToString
                    ' The list is Sorted, so the new name goes into sorted order and is then
                    ' selected by its text.
                    lstRecords.Items.Add(strOldName)
                    lstRecords.SelectedItem = strOldName

                Case Else
                    ' SEARCH OUR TABLE AND UPDATE TO MATCH THIS RECORD
                    For intRow = 0 To _thisTbl.Rows.Count - 1
                        ' Rows are matched by comparing the key as text, and only the first match
                        ' is changed.
                        If _thisTbl.Rows(intRow).Item(mData.FLD_KEYID).ToString = strRecordID Then
                            ' SAVE THE OLD NAME
                            strOldName = _thisTbl.Rows(intRow).Item(_navigatorFld).ToString
                            If isDeleted Then
                                ' REMOVE THIS RECORD
                                _thisTbl.Rows.RemoveAt(intRow)
                                ' List lines are names, not keys. When two records share a name,
                                ' this removes the single line they share.
                                If lstRecords.Items.Contains(strOldName) Then
                                    lstRecords.Items.Remove(strOldName)
                                End If
                            Else
                                _thisTbl.Rows(intRow).BeginEdit()
                                ' UPDATE THIS ROW - FIELD-BY-FIELD
                                For intCol = 0 To _thisTbl.Columns.Count - 1
                                    Dim strCol As String = _thisTbl.Columns.Item(intCol).ColumnName
                                    ' Copied by column name, so thisRow must hold every column of
                                    ' the local table.
                                    _thisTbl.Rows(intRow)(strCol) = thisRow(strCol)
                                Next
                                _thisTbl.Rows(intRow).EndEdit()
                                ' UPDATE THE LISTBOX
                                With lstRecords
                                    For intCol = 0 To .Items.Count - 1
                                        If .Items(intCol).ToString = strOldName Then
                                            .Items(intCol) = strNavName
                                            Exit For
                                        End If
                                    Next
                                End With
                            End If
                            Exit For
                        End If
                    Next
            End Select
        Catch ex As System.Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs every time the drop-down closes, even if the choice did not change, so the value prompt
    ''' is shown again.
    ''' </summary>
    Private Sub cboFilter_DropDownClosed(sender As Object, e As System.EventArgs) Handles cboFilter.DropDownClosed
        LoadDataIntoList()
    End Sub

    Private Sub LoadDataIntoList()
        Dim i As Integer = 0

        Try
            '-------------------------------------------------------------
            ' CHECK FOR FILTER (YOU CAN SELECT A SECONDARY 'HOLDING' FIELD)
            '-------------------------------------------------------------
            With lstRecords
                .Items.Clear()
                ' The list is always alphabetical, whatever the row order of the table.
                .Sorted = True
                ' MAKE SURE WE GOT VALID DATA
                If _thisTbl IsNot Nothing Then
                    ' WORK BY 'CLONING'
                    Dim dtSubset As DataTable = _thisTbl.Copy
                    ' The filter is set on the table's own DefaultView, and only a filtered copy
                    ' is listed.
                    Dim dv As DataView = _thisTbl.DefaultView
                    Dim strFilter As String = CreateDataFilter()
                    If strFilter.Length > 0 Then
                        dv.RowFilter = strFilter
                        dtSubset = dv.ToTable()
                    End If

                    ' LOAD THE LISTBOX USING THE NAVIGATOR DISPLAY FIELD WITH FILTER (IF ANY) APPLIED
                    If dtSubset.Rows.Count > 0 Then
                        For i = 0 To dtSubset.Rows.Count - 1
                            Dim strNav As String = dtSubset.Rows(i).Item(_navigatorFld).ToString
                            ' PRINT THE CODE IF THERE IS ONE (SO IT CAN BE USED WHILE CALLING)
                            If strNav.Length > 0 Then
                                ' Blank names are left out and repeated names are shown once.
                                If Not .Items.Contains(strNav) Then .Items.Add(strNav)
                            End If
                        Next
                    End If
                    dtSubset = Nothing
                End If
            End With
        Catch ex As System.Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a DataView row filter from the chosen field and a value the user picks from that
    ''' field's distinct values. For example, a field "Last Name" and the value O'Brien give
    ''' "Last_Name = 'O''Brien'". It returns an empty string for a blank choice, an unknown column,
    ''' a cancelled prompt or an error.
    ''' </summary>
    Private Function CreateDataFilter() As String
        Dim strTmpFld As String = ""
        Dim strFilter As String = ""
        Dim strFldName As String = ""
        Dim strType As String = ""
        Dim i As Integer = 0
        Try
            '------------------------------------------------------
            '   CREATE A DATA FILTER FROM THE COMBO TO LIMIT DATA RETURN
            '------------------------------------------------------
            If _thisTbl IsNot Nothing Then
                If cboFilter.SelectedItem IsNot Nothing Then
                    strTmpFld = cboFilter.SelectedItem.ToString()
                    If strTmpFld.Length > 0 Then
                        ' THE COMBO SHOWS SPACES, CONVERT TO UNDERSCORES
                        strFldName = strTmpFld.Replace(" ", "_")
                        ' GET THE DATATYPE FOR FILTERING
                        If _thisTbl.Columns.Contains(strFldName) Then
                            ' GET THE COLUMN DATA TYPE
                            strType = _thisTbl.Columns.Item(strFldName).DataType.ToString
                            ' CONVERT THE TYPE TO OUR APP STANDARD
                            strType = mData.TranslateSystemTypeToCustom(strType, False)

                            '----------------------------------------------------------
                            ' USE A DISTINCT LOOP AND PUT INTO A STRING ARRAY
                            '   INSTEAD OF CUSTOM SQL QUERY
                            '----------------------------------------------------------
                            Dim aList() As String = Nothing
                            ' The array starts with one empty slot. Because lng starts at -1, the
                            ' first distinct value overwrites that slot.
                            ReDim aList(0)
                            Dim lng As Integer = -1
                            For i = 0 To _thisTbl.Rows.Count - 1
                                Dim thisVal As String = _thisTbl.Rows(i).Item(strFldName).ToString
                                If thisVal.Length > 0 Then
                                    ' ** REQUIRES 'SYSTEM.LINQ' *****
                                    If Not aList.Contains(thisVal) Then
                                        ' ADD THE ITEM
                                        lng += 1
                                        ReDim Preserve aList(lng)
                                        aList(lng) = thisVal
                                    End If
                                End If
                            Next
                            '---------------------------------------------------------

                            ' NOW LOAD THE LIST
                            If lng > -1 Then
                                '------------------------------------------------
                                ' SHOW A PROMPT TO SELECT A VALUE
                                '------------------------------------------------
                                Dim lstVal As String = gUtils.ShowListBox(aList, "Choose Filter Value", "Show Records Where " +
                                                                          strFldName.Replace("_", " ") & " = ")
                                ' An empty answer from the prompt means no filter.
                                If lstVal.Length > 0 Then
                                    lstVal = lstVal.Trim
                                    Dim strRel As String = "="
                                    Select Case strType
                                        Case mData.FLDTYPE_VARCHAR, mData.FLDTYPE_MEMO, mData.FLDTYPE_DATE
                                            ' Text, memo and date values are quoted, with single
                                            ' quotes doubled as the filter syntax requires.
                                            strFilter = strFldName & " " & strRel & " '" & lstVal.Replace("'", "''") & "'"
                                        Case Else
                                            ' Other types are inserted unquoted, so the value must
                                            ' be valid literal text for that column type.
                                            strFilter = strFldName & " " & strRel & " " & lstVal
                                    End Select
                                End If
                            End If
                        End If  ' FIELD EXISTS
                    End If  ' NAME HAS VALUE
                End If  ' VALID SELECTION
            End If  ' VALID DATA
        Catch ex As System.Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

        Return strFilter
    End Function

    ''' <summary>
    ''' Returns the key of the first row whose navigator text matches, so repeated names always
    ''' resolve to the same record. It returns "" when nothing matches or an error occurs.
    ''' </summary>
    Private Function RecordKeyByValue(ByVal navValue As String) As String
        ' RETURN THE NAVIGATOR KEY VALUE FOR THIS NAVIGATOR
        Dim result As String = ""
        Dim i As Integer = 0

        Try
            ' SEARCH OUR DATASET TO LOCATE THE MATCHING ID VALUE
            If _thisTbl IsNot Nothing Then
                For i = 0 To _thisTbl.Rows.Count - 1
                    If _thisTbl.Rows(i).Item(_navigatorFld).ToString = navValue Then
                        ' GRAB THE VALUEID
                        result = _thisTbl.Rows(i).Item(mData.FLD_KEYID).ToString
                        Exit For
                    End If
                Next
            End If
        Catch ex As System.Exception
        End Try

        Return result
    End Function

    Private Sub btnNew_Click(sender As System.Object, e As System.EventArgs) Handles btnNew.Click
        On Error Resume Next
        ' An empty key asks the owner for a new record.
        RaiseEvent _DataAddEditRecord("", False)    ' NO REMOVE RECORD
    End Sub

    ''' <summary>
    ''' Also handles a double-click on the list, so both open the selected record.
    ''' </summary>
    Private Sub btnEdit_Click(sender As System.Object, e As System.EventArgs) Handles btnEdit.Click, lstRecords.MouseDoubleClick
        On Error Resume Next
        Dim strKey As String = ""
        Dim strNav As String = ""
        If Me.SelectKeyAndName(strKey, strNav) Then
            RaiseEvent _DataAddEditRecord(strKey, False)
        End If
    End Sub

    Private Sub btnCopy_Click(sender As System.Object, e As System.EventArgs) Handles btnCopy.Click
        On Error Resume Next
        Dim strKey As String = ""
        Dim strNav As String = ""
        If Me.SelectKeyAndName(strKey, strNav) Then
            RaiseEvent _DataCopyRecord(strKey)
        End If
    End Sub

    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        On Error Resume Next
        Dim strKey As String = ""
        Dim strNav As String = ""
        If Me.SelectKeyAndName(strKey, strNav) Then
            '  PASS A SECOND TRUE SO WE DON'T UPDATE OUR TABLE YET
            RaiseEvent _DataAddEditRecord(strKey, True)

            ' WE NEED TO RE_SET THE POSITION IN THE LISTBOX SINCE WE'VE REMOVED A RECORD
            If _selectedItem.Length > 0 Then
                ' The owner is expected to have removed the item through UpdateDataTable before
                ' RaiseEvent returns. If the item is still listed, the selection is left alone.
                If Not lstRecords.Items.Contains(_selectedItem) Then
                    ' Moves the selection to the line above, or to the first line. For example,
                    ' deleting the line at index 3 selects index 2.
                    If _selectedIdx > 0 Then
                        _selectedIdx -= 1
                    Else
                        _selectedIdx = 0
                    End If
                    ' Guards against an index past the end when the list has shrunk or is now
                    ' empty.
                    If _selectedIdx <= lstRecords.Items.Count - 1 Then
                        If _selectedIdx >= 0 Then
                            lstRecords.SelectedIndex = _selectedIdx
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Remembers the selected index and text so the selection can be restored after a delete. The
    ''' key is "" when no row matches the text.
    ''' </summary>
    Private Function SelectKeyAndName(ByRef recordKeyId As String, ByRef navValue As String) As Boolean
        On Error Resume Next
        SelectKeyAndName = False

        If lstRecords.SelectedIndex > -1 Then
            ' GET THE NAVVALUE, STARTINGID & ENDINGID ASSOCIATED WITH IT
            navValue = lstRecords.SelectedItem.ToString
            recordKeyId = RecordKeyByValue(navValue)
            _selectedIdx = lstRecords.SelectedIndex
            _selectedItem = navValue
            SelectKeyAndName = True
        Else
            MessageBox.Show("Please select a record in the list.", "No Selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Function

    Private Sub PaintBackground(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        On Error Resume Next
        If Not _isClosing Then
            Dim g As Graphics = e.Graphics
            Dim lgBrush As Drawing2D.LinearGradientBrush
            ' A horizontal gradient across the form width, dark on the left and light on the
            ' right.
            lgBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(Me.Width, 0), _backcolorDark, _backcolorLight)
            g.FillRectangle(lgBrush, Me.ClientRectangle)
            lgBrush.Dispose()
        End If
    End Sub

    Private Sub Me_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        If Not _isClosing Then
            ' Repaints the whole form so the gradient is redrawn to the new width, not only over
            ' the newly exposed strip.
            Me.Refresh()
        End If
    End Sub
End Class
