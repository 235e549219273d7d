' Shows Outlook messages in a read-only grid that can be filtered by importance, read status, date
' and sender, and lets the user open, view, copy or add a message to a project. Callers start it
' with ReviewOutlookMessages, which fills the filter lists, restores stored choices, sets up the
' grid and places the form before showing it. LoadMessages or the text search fills _dtTbl and
' rebuilds the sender list from it, then calls LoadDataIntoGrid, which turns the filter controls
' into a DataView RowFilter and hides all but two columns. _defaultRowHt is shared state: a value
' of 0 or less means auto-sized rows, and a positive value means fixed rows; ResetRowHeight
' applies it after each load, sort and show. Closing stores the form bounds and filter choices for
' the next open.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D


Class dlgOutlook

    ''' <summary>
    ''' Table behind the grid. Each load or text search replaces it, and closing the form or Clear
    ''' Results sets it to Nothing; ColumnValueByKeyUpdate checks for Nothing before using it.
    ''' </summary>
    Private _dtTbl As DataTable = Nothing
    Private _wordWrapOn As Boolean = False
    ''' <summary>
    ''' Row height mode: ResetRowHeight treats 0 or below as auto-size and a positive value as a
    ''' fixed pixel height; ReadSettings sets -1 when no custom height is stored.
    ''' </summary>
    Private _defaultRowHt As Integer = 0
    ''' <summary>
    ''' Grid index of the row last entered, set by RowEnter; the menu commands that need a row do
    ''' nothing while it is still -1.
    ''' </summary>
    Private _currentRow As Integer = -1
    Private _currentCol As Integer = -1
    ''' <summary>
    ''' ReadSettings overwrites this (LightBlue, then any stored value) before SetupDataGrid copies
    ''' it into the grid style.
    ''' </summary>
    Private _selectionBackClr As Color = Color.LightGreen
    Private _selectionForeClr As Color = Color.Black
    ''' <summary>
    ''' Section name for the stored settings; LocateMe and LocateMeSave pass the same text as a
    ''' literal, so changing only this value would separate window placement from the other
    ''' settings.
    ''' </summary>
    Private _sectionKey As String = "OutlookSearch"
    ''' <summary>
    ''' Paint and Resize skip their work while this is True; ReviewOutlookMessages resets it to
    ''' False.
    ''' </summary>
    Private _isClosing As Boolean = False
    ''' <summary>
    ''' False while LoadDataIntoGrid sets column widths, so those programmatic widths are not
    ''' written back by ColumnWidthChanged; the Finally block sets it True.
    ''' </summary>
    Private _isLoaded As Boolean = False
    ''' <summary>
    ''' Passed to both loaders; it mirrors chkFullMsg and is stored as "1" or "0".
    ''' </summary>
    Private _includeEmailChain As Boolean = False
    Private _myApp As String = My.Application.Info.AssemblyName

    ''' <summary>
    ''' When not empty, LoadDataIntoGrid uses this as the row filter instead of the controls, then
    ''' clears it so it applies to one load only.
    ''' </summary>
    Private _textSearchFilter As String = ""



    ' set the background colors of the form (20200710_1409)
    Private _backcolorDark As Color = gApp.AppDefaultBackcolor
    ''' <summary>
    ''' Right-hand end of the horizontal gradient drawn by PaintBackground; the left end is the dark
    ''' color above.
    ''' </summary>
    Private _backcolorLight As Color = Color.White

    ''' <summary>
    ''' The order matters. SetupInterface fills the lists first, because ReadSettings restores a
    ''' stored choice only if the list contains it. ReadSettings sets the selection color before
    ''' SetupDataGrid applies it. LocateMe runs while StartPosition is Manual, so stored bounds are
    ''' honoured, and it switches to CenterScreen when none are stored. The grid stays empty until
    ''' the user loads messages.
    ''' </summary>
    Friend Sub ReviewOutlookMessages()
        Try
            _isClosing = False
            ShowMessage("")
            Me.FormBorderStyle = FormBorderStyle.Sizable
            Me.StartPosition = FormStartPosition.Manual

            SetupInterface()
            ReadSettings()
            SetupDataGrid()
            LocateMe()
            Me.Show()
        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try
    End Sub
    Private Sub SetupInterface()
        Try
            ' Each filter list starts with an empty entry meaning no filter; LoadDataIntoGrid
            ' skips any control whose text is empty and compares the rest with = against
            ' Importance_Tag and Read_Status.
            With cboImportance
                .Items.Clear()
                .Sorted = False
                .Items.Add("")
                .Items.Add("Normal")
                .Items.Add("High")
                .Items.Add("Low")
            End With

            With cboStatus
                .Items.Clear()
                .Sorted = False
                .Items.Add("")
                .Items.Add("Yes")
                .Items.Add("No")
            End With

            ' The chosen text is inserted verbatim as the operator in the Full_Date filter
            ' expression.
            With cboOps
                .Items.Clear()
                .Sorted = False
                .Items.Add("")
                .Items.Add("=")
                .Items.Add(">")
                .Items.Add(">=")
                .Items.Add("<")
                .Items.Add("<=")
            End With

            ' Filled only after a load, from the distinct Sender_Name values of the returned
            ' table.
            cboSender.Items.Clear()

        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try
    End Sub
    ''' <summary>
    ''' Restores the bounds from the "width|height|top|left" text written by LocateMeSave; for
    ''' example, "800|600|100|200" gives an 800x600 form at top 100, left 200. Text without exactly
    ''' four parts is ignored. A part that is not a number makes CInt throw, which is logged, and
    ''' the parts before it stay applied.
    ''' </summary>
    Private Sub LocateMe()
        Try
            Dim item As String = UserPrefRead("OutlookSearch",
                                                "FormLocation", False)
            '
            ' locate me
            '
            If item.Length > 0 Then
                Dim tArray() As String = item.Split("|"c)
                If tArray.Length = 4 Then
                    Me.Width = CInt(tArray(0))
                    Me.Height = CInt(tArray(1))
                    Me.Top = CInt(tArray(2))
                    Me.Left = CInt(tArray(3))
                End If
                tArray = Nothing
            Else
                Me.StartPosition = FormStartPosition.CenterScreen
            End If
        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
    End Sub
    ''' <summary>
    ''' Writes the four values in the same order that LocateMe reads them back. On Error Resume Next
    ''' lets a failed save pass silently while the form closes.
    ''' </summary>
    Private Sub LocateMeSave()
        On Error Resume Next
        ' A minimized form's size and place are not kept, so the next open is not off screen.
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        Dim item As String =
            Me.Width.ToString & "|" &
            Me.Height.ToString & "|" &
            Me.Top.ToString & "|" &
            Me.Left.ToString
        UserPrefSave("OutlookSearch",
                     "FormLocation", item, False)
    End Sub
    Private Sub SetupDataGrid()
        '
        '   load the specified datatable
        '
        Try
            'reflection
            Dim dgvType As Type = DataGridView1.GetType()
            ' DoubleBuffered is not public on DataGridView, so it is set through reflection to cut
            ' flicker on redraw.
            Dim pi As System.Reflection.PropertyInfo = dgvType.GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            pi.SetValue(DataGridView1, True, Nothing)

            With DataGridView1
                ' Casting -1 to AnchorStyles sets every anchor bit, so the grid stretches with the
                ' form on all four sides.
                .Anchor = CType(-1, AnchorStyles)
                .Visible = True
                .ReadOnly = True                    'disables user editing
                .ShowCellToolTips = False
                .EnableHeadersVisualStyles = False

                .DataBindings.DefaultDataSourceUpdateMode = DataSourceUpdateMode.Never
                .VirtualMode = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False
                .AllowUserToResizeColumns = True
                .AllowUserToResizeRows = True
                ' Columns are generated from the DataView bound in LoadDataIntoGrid, which then
                ' hides every column except two; Columns.Clear below removes any existing ones.
                .AutoGenerateColumns = True

                .CellBorderStyle = DataGridViewCellBorderStyle.Sunken
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
                .ScrollBars = ScrollBars.Both
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .EditMode = DataGridViewEditMode.EditProgrammatically
                .MultiSelect = True
                .Enabled = True
                .ColumnHeadersVisible = True
                .RowHeadersVisible = False
                .Columns.Clear()
                ' Wrapping stays off while LoadDataIntoGrid lays out columns; it turns wrapping on
                ' afterwards, so auto row sizing can grow rows to fit long message text.
                .DefaultCellStyle.WrapMode = DataGridViewTriState.False
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft

                .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

                .DefaultCellStyle.Font = New Font("Arial", 9, FontStyle.Regular)
                .ColumnHeadersDefaultCellStyle.Font = New Font("Arial", 9, FontStyle.Regular)
                .DefaultCellStyle.ForeColor = Color.Black
                .DefaultCellStyle.BackColor = Color.White

                .DefaultCellStyle.SelectionBackColor = _selectionBackClr
                .DefaultCellStyle.SelectionForeColor = _selectionForeClr

                '
                ' add event handlers
                '
                AddHandler .DoubleClick, AddressOf DataGridViewDoubleClick
                AddHandler .MouseUp, AddressOf DataGridViewMouseUp

                .BackgroundColor = Color.Silver
                .Visible = True
            End With
        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try
    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Releases the table, then saves placement and settings; LocateMeSave skips the placement when
    ''' the form is minimized.
    ''' </summary>
    Private Sub dlgOutlook_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        _dtTbl = Nothing
        LocateMeSave()
        SaveSettings()
    End Sub
    ''' <summary>
    ''' Restores the values written by SaveSettings. A stored combo value is applied only while it
    ''' is still a list item, so unknown text leaves the blank entry. The row height comes from
    ''' RowHeightCustom, which miRowHt_Click writes, and falls back to -1 (auto) when it is missing
    ''' or not numeric.
    ''' </summary>
    Private Sub ReadSettings()
        Dim item As String = ""
        Try
            _selectionBackClr = Color.LightBlue
            item = UserPrefRead(_sectionKey, "SelectionBackColor", False)
            ' SaveSettings stores the color via ToArgb, a signed integer, so opaque colors are
            ' stored as negative numbers.
            If item.Length > 0 Then _selectionBackClr = Color.FromArgb(CInt(item))

            item = UserPrefRead(_sectionKey, "IncludeEmailChain", False)
            ' Anything other than "1", including no stored value, means off.
            _includeEmailChain = (item = "1")
            ' If this changes Checked, CheckedChanged copies the same value back into
            ' _includeEmailChain.
            chkFullMsg.Checked = _includeEmailChain

            With cboImportance
                item = UserPrefRead(_sectionKey, "Importance", False)
                If item.Length > 0 Then
                    If .Items.Contains(item) Then .Text = item
                End If
            End With

            With cboStatus
                item = UserPrefRead(_sectionKey, "Status", False)
                If item.Length > 0 Then
                    If .Items.Contains(item) Then .Text = item
                End If
            End With

            With cboOps
                item = UserPrefRead(_sectionKey, "Operators", False)
                If item.Length > 0 Then
                    If .Items.Contains(item) Then .Text = item
                End If
            End With

            _defaultRowHt = -1
            item = UserPrefRead(_sectionKey, "RowHeightCustom", False)
            If item.Length > 0 Then
                If IsNumeric(item) Then _defaultRowHt = CInt(item)
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try
    End Sub
    Private Sub chkFullMsg_CheckedChanged(sender As Object, e As EventArgs) Handles chkFullMsg.CheckedChanged
        _includeEmailChain = chkFullMsg.Checked
    End Sub
    ''' <summary>
    ''' Stores the selection color, the chain flag and the three combo texts; the sender and date
    ''' text are not stored.
    ''' </summary>
    Private Sub SaveSettings()
        Dim item As String = ""
        Try

            item = _selectionBackClr.ToArgb.ToString
            UserPrefSave(_sectionKey, "SelectionBackColor", item, False)

            item = "0"
            If chkFullMsg.Checked Then item = "1"
            UserPrefSave(_sectionKey, "IncludeEmailChain", item, False)

            With cboImportance
                item = .Text
                UserPrefSave(_sectionKey, "Importance", item, False)
            End With

            With cboStatus
                item = .Text
                UserPrefSave(_sectionKey, "Status", item, False)
            End With

            With cboOps
                item = .Text
                UserPrefSave(_sectionKey, "Operators", item, False)
            End With

        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try
    End Sub
    ''' <summary>
    ''' includeSubfolders is always False here. Loading stops with a message when Outlook is not
    ''' running; otherwise it fetches the table, rebuilds the sender list, then binds. The Finally
    ''' block restores the cursor on every path after the Outlook check.
    ''' </summary>
    Private Sub LoadMessages()
        Dim includeSubfolders As Boolean = False
        Dim item As String = ""
        Try
            '
            '   loop through the selected folder and load the data table with fields from the outlook message items
            '
            If Not IsOutlookRunning() Then
                MessageBox.Show("Please open Outlook on your computer.", "No Selected Messages",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If


            ShowProgressBar(True)
            ' The returned table replaces the current one; when it is Nothing, the sender list and
            ' the grid are left as they were.
            _dtTbl = CreateDataTableFromOutlook(_includeEmailChain, includeSubfolders, True, True, "")
            If _dtTbl IsNot Nothing Then
                With cboSender
                    .Items.Clear()
                    ' The blank entry comes first, and the Contains check keeps one entry per
                    ' sender name.
                    .Sorted = True
                    .Items.Add("")
                    For Each r As DataRow In _dtTbl.Rows
                        item = r.Item("Sender_Name").ToString
                        If Not .Items.Contains(item) Then .Items.Add(item)
                    Next
                End With

                LoadDataIntoGrid()
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        Finally
            ShowProgressBar(False)
        End Try
    End Sub
    ''' <summary>
    ''' Joins the control filters with AND into a DataView RowFilter, binds the view, and sets
    ''' column visibility and widths. Single quotes in values are doubled for the expression syntax:
    ''' Importance "High" with sender "Acct's Desk" gives "Importance_Tag = 'High' AND Sender_Name =
    ''' 'Acct''s Desk'".
    ''' </summary>
    Private Sub LoadDataIntoGrid()
        Dim filter As String = ""
        Dim item As String = ""
        Dim opr As String = ""
        Dim cnt As Integer = 0

        Try
            ShowProgressBar(True)
            _isLoaded = False

            If _textSearchFilter.Length = 0 Then
                With cboImportance
                    item = .Text
                    If item.Length > 0 Then filter = "Importance_Tag = '" & Replace(item, "'", "''") & "'"
                End With

                With cboStatus
                    item = .Text
                    If item.Length > 0 Then
                        If filter.Length > 0 Then
                            filter &= " AND Read_Status = '" & Replace(item, "'", "''") & "'"
                        Else
                            filter = "Read_Status = '" & Replace(item, "'", "''") & "'"
                        End If
                    End If
                End With

                ' The date filter applies only when the text parses as a date and an operator is
                ' chosen; the date is normalized to short date form and compared as a quoted
                ' string against Full_Date.
                item = txtDate.Text
                If item.Length > 0 Then
                    If IsDate(item) Then
                        opr = cboOps.Text
                        If opr.Length > 0 Then
                            item = CDate(item).ToShortDateString
                            If filter.Length > 0 Then
                                filter &= " AND Full_Date " & opr & " '" & item & "'"
                            Else
                                filter = "Full_Date " & opr & " '" & item & "'"
                            End If
                        End If

                    End If
                End If

                item = cboSender.Text
                If item.Length > 0 Then
                    If filter.Length > 0 Then
                        filter &= " AND Sender_Name = '" & Replace(item, "'", "''") & "'"
                    Else
                        filter = "Sender_Name = '" & Replace(item, "'", "''") & "'"
                    End If
                End If
            Else
                ' A pending one-shot filter replaces all control filters and is cleared, so the
                ' next load uses the controls again.
                filter = _textSearchFilter
                _textSearchFilter = ""
            End If



            '
            '   setup and load the control
            '
            With DataGridView1
                Dim vw As DataView
                ' With no table, the grid keeps its previous DataSource, and the column loop below
                ' works on the columns already present.
                If _dtTbl IsNot Nothing Then
                    vw = _dtTbl.DefaultView
                    vw.RowFilter = filter
                    .DataSource = vw
                End If

                .DefaultCellStyle.WrapMode = DataGridViewTriState.False

                '
                '
                '   define columns
                '
                .SuspendLayout()
                ' Scroll bars are hidden while columns change and are restored after the loop.
                .ScrollBars = ScrollBars.None
                Dim colCnt As Integer = .Columns.Count - 1

                '
                '   turn off all fields
                '
                For cnt = 0 To colCnt
                    Dim fldName As String = .Columns(cnt).Name
                    ' Only Email_Message and Attached_Files are shown; every other column,
                    ' including Outlook_KeyID that the menu commands read, stays hidden but is
                    ' still in each row.
                    Select Case fldName
                        Case "Email_Message",
                             "Attached_Files"
                            .Columns(fldName).Visible = True
                            Dim wdth As Integer = .Columns(fldName).Width
                            ' A stored width saved by ColumnWidthChanged takes priority; otherwise
                            ' the widths are shares of the grid width, so a 1000-pixel grid gives
                            ' the message 850 and the attachments 120.
                            item = UserPrefRead(_sectionKey, "Width" & "-" & fldName, False)
                            If item.Length > 0 Then
                                If IsNumeric(item) Then wdth = CInt(item)
                            Else
                                If fldName = "Email_Message" Then
                                    wdth = CInt(.Width * 0.85)
                                Else
                                    wdth = CInt(.Width * 0.12)
                                End If
                            End If
                            ' Underscores become spaces, so "Attached_Files" shows as "Attached
                            ' Files".
                            .Columns(fldName).HeaderText = fldName.Replace("_", " ")
                            .Columns(fldName).SortMode = DataGridViewColumnSortMode.Automatic
                            .Columns(fldName).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                            .Columns(fldName).CellTemplate.Style.ForeColor = Color.Black
                            .Columns(fldName).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                            .Columns(fldName).Width = wdth
                            .Columns(fldName).Visible = True
                        Case Else
                            .Columns(fldName).Visible = False
                    End Select
                Next

                .ScrollBars = ScrollBars.Both
                .CellBorderStyle = DataGridViewCellBorderStyle.RaisedHorizontal

                .ResumeLayout()
                .Refresh()
                .DefaultCellStyle.WrapMode = DataGridViewTriState.True

                ' Row heights are applied after binding and after wrapping is turned on, so auto
                ' mode measures the wrapped text.
                ResetRowHeight(_defaultRowHt)
            End With

        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        Finally
            ' Width saving is re-enabled and the count updated even when loading failed.
            _isLoaded = True
            ShowRowCount()
            ShowProgressBar(False)
        End Try
    End Sub
    ''' <summary>
    ''' Sorting a bound grid rebuilds its rows, so the height mode is applied again.
    ''' </summary>
    Private Sub DataGridView1_Sorted(sender As Object, e As EventArgs) Handles DataGridView1.Sorted
        Try
            ResetRowHeight(_defaultRowHt)
        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try
    End Sub
    Private Sub btnCopyMsgs_Click(sender As Object, e As EventArgs) Handles btnSelMsgs.Click
        LoadMessages()
    End Sub
    Private Sub ShowMessage(ByVal messageText As String)
        On Error Resume Next
        If messageText.Length > 0 Then
            ' Space(20) pads the label text on the right.
            lblSearchText.Text = messageText & Space(20)
            lblSearchText.Visible = True
        Else
            lblSearchText.Text = ""
            lblSearchText.Visible = False
        End If
    End Sub
    Private Sub ShowProgressBar(ByVal runIt As Boolean)
        If runIt Then
            Cursor = Cursors.WaitCursor
        Else
            Cursor = Cursors.Default
        End If
    End Sub

    Private Sub ShowRowCount()
        On Error Resume Next
        '
        '   show the row count
        '
        Dim cnt As String = DataGridView1.Rows.Count.ToString
        ' Rows.Count is the number of rows passing the filter, since AllowUserToAddRows is False
        ' and no new-row line is added; 1234 shows as "Count = 1,234" with grouping from regional
        ' settings.
        lblCount.Text = "Count = " & FormatNumber(cnt, 0)
    End Sub

    Private Sub txtDate_DoubleClick(sender As Object, e As EventArgs) Handles txtDate.DoubleClick
        ' A chosen date is normalized to short date form; moving focus on raises
        ' txtDate.LostFocus, which reloads the grid with the new date.
        Dim item As String = ShowCalendar(txtDate.Text, "")
        If item.Length > 0 Then txtDate.Text = CDate(item).ToShortDateString
        SelectNextControl(txtDate, True, True, False, False)
    End Sub

    Private Sub txtDate_MouseUp(sender As Object, e As MouseEventArgs) Handles txtDate.MouseUp
        If e.Button = MouseButtons.Right Then
            mnuDate.Show(txtDate, e.X, e.Y)
        End If
    End Sub

    Private Sub miClearDate_Click(sender As Object, e As EventArgs) Handles miClearDate.Click
        mnuDate.Close()
        txtDate.Text = ""
        ' Clears only the date and reloads with the remaining filters.
        LoadDataIntoGrid()
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        '
        '   clear all screen filters
        '
        ClearFilters()
        ' ClearFilters leaves cboOps as it is; without a date the operator has no effect.
        LoadDataIntoGrid()
    End Sub
    ''' <summary>
    ''' Releases the table and unbinds, which empties the grid; the sender list keeps its old names.
    ''' </summary>
    Private Sub btnClearResults_Click(sender As Object, e As EventArgs) Handles btnClearResults.Click
        _dtTbl = Nothing
        DataGridView1.DataSource = Nothing
    End Sub
    Private Sub ClearFilters()
        cboImportance.Text = ""
        cboStatus.Text = ""
        txtDate.Text = ""
        cboSender.Text = ""
        ShowMessage("")
    End Sub

    ''' <summary>
    ''' One handler serves all filter controls: closing any dropdown, even without a change, or
    ''' leaving the date box rebuilds the filter from all of them at once.
    ''' </summary>
    Private Sub cboStatus_DropDownClosed(sender As Object, e As EventArgs) Handles cboImportance.DropDownClosed, cboSender.DropDownClosed,
        cboStatus.DropDownClosed, txtDate.LostFocus
        LoadDataIntoGrid()
    End Sub

    Private Sub miSelColor_Click(sender As Object, e As EventArgs) Handles miSelColor.Click
        Dim newClr As Color = _selectionBackClr
        ' The result replaces the color at once in the grid; SaveSettings stores it when the form
        ' closes.
        newClr = ShowColorDialog(newClr, True)
        _selectionBackClr = newClr
        DataGridView1.DefaultCellStyle.SelectionBackColor = _selectionBackClr
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' InputBox starts with the last search text and returns an empty string on Cancel, so nothing
    ''' happens then. The current filters are passed to the search; the date goes as the operator, a
    ''' "|" and the date text when an operator is chosen. LoadDataIntoGrid then applies the same
    ''' control filters again to the returned rows. Rows are forced to a fixed 100 pixels without
    ''' saving, and the search text is stored only after the load.
    ''' </summary>
    Private Sub btnTextSearchFldr_Click(sender As Object, e As EventArgs) Handles btnTextSearch.Click
        Dim item As String = ""
        Dim textSearch As String
        Dim importanceSearch As String
        Dim readSearch As String
        Dim senderSearch As String
        Dim dateSearch As String

        If Not IsOutlookRunning() Then
            MessageBox.Show("Please open Outlook on your computer.", "No Selected Folder",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Try
            textSearch = UserPrefRead(_sectionKey, "LastSearchTextGrid", False)
            textSearch = InputBox("Enter the text to search for (NOT Case-Sensitive):",
                             "Text Search", textSearch)
            If textSearch.Length > 0 Then
                '
                '   search via text
                '
                ShowProgressBar(True)
                ShowMessage("Search Text = " & textSearch)

                importanceSearch = cboImportance.Text
                readSearch = cboStatus.Text
                senderSearch = cboSender.Text
                dateSearch = txtDate.Text
                If dateSearch.Length > 0 And cboOps.Text.Length > 0 Then dateSearch = cboOps.Text & "|" & dateSearch

                _dtTbl = SearchFoldersByTextValue(textSearch, senderSearch, readSearch, importanceSearch, dateSearch, True, _includeEmailChain)

                If _dtTbl IsNot Nothing Then
                    With cboSender
                        .Items.Clear()
                        .Sorted = True
                        .Items.Add("")
                        For Each r As DataRow In _dtTbl.Rows
                            item = r.Item("Sender_Name").ToString
                            If Not .Items.Contains(item) Then .Items.Add(item)
                        Next
                    End With
                End If

                _defaultRowHt = 100

                LoadDataIntoGrid()
                UserPrefSave(_sectionKey, "LastSearchTextGrid", textSearch, False)

            End If
        Catch ex As Exception
            ' On success LoadDataIntoGrid restores the cursor in its Finally block; this covers a
            ' failure before or during the search.
            ShowProgressBar(False)
            WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Sub DataGridView1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
        On Error Resume Next
        ' Cancelling stops the grid from raising its default error dialog for values it cannot
        ' format.
        e.Cancel = True
    End Sub
    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        _currentCol = e.ColumnIndex
    End Sub

    Private Sub DataGridView1_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.RowEnter
        ' Grid index in the current view order, which is not the table row position.
        _currentRow = e.RowIndex
    End Sub

    ''' <summary>
    ''' Takes the current row's height, for example 60 after the user drags it, as the fixed height
    ''' for all rows. It stores the value as RowHeightCustom, which ReadSettings and
    ''' DisableAutoRowHeight read.
    ''' </summary>
    Private Sub miRowHt_Click(sender As Object, e As EventArgs) Handles miRowHt.Click
        mnuCols.Close()
        If _currentRow > -1 Then
            _defaultRowHt = DataGridView1.Rows(_currentRow).Height
            UserPrefSave(_sectionKey, "RowHeightCustom", _defaultRowHt.ToString, False)
            ResetRowHeight(_defaultRowHt)
        End If
    End Sub

    ''' <summary>
    ''' Toggles between modes: from auto (-1) to the stored fixed height, and from a fixed height
    ''' back to auto. It works only after a row has been entered.
    ''' </summary>
    Private Sub miRowHtAuto_Click(sender As Object, e As EventArgs) Handles miRowHtAuto.Click
        mnuCols.Close()
        If _currentRow > -1 Then
            If _defaultRowHt = -1 Then
                'on
                DisableAutoRowHeight()
            Else
                'off
                _defaultRowHt = -1
                ResetRowHeight(_defaultRowHt)
            End If

        End If
    End Sub
    Private Sub DisableAutoRowHeight()
        On Error Resume Next

        Dim item As String = UserPrefRead(_sectionKey, "RowHeightCustom", False)
        ' With no custom height stored, the fixed height defaults to 100 pixels.
        If item.Length = 0 Then item = "100"
        _defaultRowHt = CInt(item)
        ResetRowHeight(_defaultRowHt)
    End Sub

    Private Sub dlgOutlook_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Applies the row height mode each time the form becomes visible.
        If Me.Visible Then ResetRowHeight(_defaultRowHt)
    End Sub
    ''' <summary>
    ''' A positive height is fixed for every row, but it is clamped to half the area under the
    ''' headers when it would exceed that area: a 400-pixel grid with 40-pixel headers turns a
    ''' request for 500 into 180. Zero or less switches to AllCells auto-sizing.
    ''' </summary>
    Private Sub ResetRowHeight(ByVal rowHeight As Integer)
        Try
            Dim rwCnt As Integer = 0
            With DataGridView1
                If rowHeight > 0 Then
                    .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
                    If rowHeight > .Height - .ColumnHeadersHeight Then
                        rowHeight = CInt((.Height - .ColumnHeadersHeight) / 2)
                    End If

                    For rwCnt = 0 To .Rows.Count - 1
                        With .Rows(rwCnt)
                            .Height = rowHeight
                        End With
                    Next
                Else
                    .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
                    .AutoResizeRows()

                End If
                .Refresh()
            End With
        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try
    End Sub
    Private Sub DataGridView1_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles DataGridView1.ColumnWidthChanged
        If _isLoaded Then
            Dim fldName As String = e.Column.Name
            ' Stored under "Width-" plus the column name, the key LoadDataIntoGrid reads; nothing
            ' is saved until the first load has finished.
            UserPrefSave(_sectionKey, "Width" & "-" & fldName, e.Column.Width.ToString, False)
        End If
    End Sub


    ''' <summary>
    ''' Passes the current row's Outlook_KeyID in a one-item list to OpenMailItem; rows with an
    ''' empty key are skipped.
    ''' </summary>
    Friend Sub DataGridViewDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim isSuccessful As Boolean = False
        Dim key As String = "'"

        Try
            With DataGridView1
                If .CurrentCell IsNot Nothing Then
                    Dim rowNum As Integer = .CurrentCell.RowIndex
                    If rowNum > -1 Then
                        key = .Rows(rowNum).Cells("Outlook_KeyID").Value.ToString
                        If key.Length > 0 Then
                            Dim keyList As New List(Of String)
                            keyList.Add(key)

                            OpenMailItem(keyList)
                            keyList = Nothing
                        End If
                    End If
                End If

            End With
        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try
    End Sub
    Friend Sub DataGridViewMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' The menu appears at the pointer, but the commands act on _currentRow set by
                ' RowEnter, not on the row under the click.
                mnuCols.Show(DataGridView1, e.X, e.Y)
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try
    End Sub
    ''' <summary>
    ''' Returns distinct non-empty keys in SelectedRows order, or an empty list when no row is
    ''' selected.
    ''' </summary>
    Private Function SelectedRowOutlookKey() As List(Of String)
        '
        '   returns a list of the selected outlook keys in the grid
        '

        Dim outlookKeys As New List(Of String)
        Dim rowCnt As Integer = 0
        Dim item As String = ""
        With DataGridView1
            If .SelectedRows.Count > 0 Then
                For rowCnt = 0 To .SelectedRows.Count - 1
                    item = .SelectedRows(rowCnt).Cells("Outlook_KeyID").Value.ToString
                    If item.Length > 0 Then
                        If Not outlookKeys.Contains(item) Then
                            outlookKeys.Add(item)
                        End If
                    End If
                Next
            End If
        End With

        Return outlookKeys

    End Function
    ''' <summary>
    ''' Returns the field from the first table row whose Outlook_KeyID matches, with the key quoted
    ''' for DataTable.Select. It returns "" when nothing matches or when an error such as an unknown
    ''' field is logged.
    ''' </summary>
    Private Function ColumnValueByKeyRead(ByVal fldToRead As String, outKeyID As String) _
                     As String

        Dim fldValue As String = ""
        Try
            With _dtTbl
                Dim selRows() As DataRow = _dtTbl.Select("Outlook_KeyID = '" & Replace(outKeyID, "'", "''") & "'")
                If selRows IsNot Nothing Then
                    If selRows.Length > 0 Then
                        fldValue = selRows(0).Item(fldToRead).ToString
                    End If
                    selRows = Nothing
                End If
            End With
        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try

        Return fldValue

    End Function
    ''' <summary>
    ''' Sets one field on the first row whose key matches. An empty field name deletes that row
    ''' instead, and AcceptChanges commits the deletion so the row leaves the table and the view.
    ''' Returns True only when a matching row was changed or deleted.
    ''' </summary>
    Private Function ColumnValueByKeyUpdate(ByVal fldToUpdate As String, fldValue As String, ByVal outKeyID As String) _
                        As Boolean

        Dim isSuccessful As Boolean = False

        Try
            With _dtTbl
                If _dtTbl IsNot Nothing Then
                    Dim selRows() As DataRow = _dtTbl.Select("Outlook_KeyID = '" & Replace(outKeyID, "'", "''") & "'")
                    If selRows IsNot Nothing Then
                        If selRows.Length > 0 Then
                            If fldToUpdate.Length > 0 Then
                                selRows(0).BeginEdit()
                                selRows(0).Item(fldToUpdate) = fldValue
                                selRows(0).EndEdit()
                            Else
                                selRows(0).Delete()
                                _dtTbl.AcceptChanges()
                            End If

                            isSuccessful = True
                        End If
                        selRows = Nothing
                    End If
                End If
            End With
        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try

        Return isSuccessful

    End Function

    Private Sub miClipboard_Click(sender As Object, e As EventArgs) Handles miClipboard.Click
        Try
            With DataGridView1
                If _currentRow > -1 Then
                    ' Copies the Email_Message text of the row last entered and beeps when done;
                    ' Clipboard.SetText throws on an empty string, and the error is logged.
                    Dim item As String = .Rows(_currentRow).Cells("Email_Message").Value.ToString
                    Clipboard.SetText(item)
                    Beep()
                End If
            End With
        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try
    End Sub

    Private Sub miProjMsg_Click(sender As Object, e As EventArgs) Handles miProjMsg.Click
        Dim key As String = "'"
        Try
            With DataGridView1
                If .CurrentCell IsNot Nothing Then
                    Dim rowNum As Integer = .CurrentCell.RowIndex
                    If rowNum > -1 Then
                        key = .Rows(rowNum).Cells("Outlook_KeyID").Value.ToString
                        If key.Length > 0 Then

                            ' The current row's message is added to the project named by
                            ' gTreeview._lastBaseName, and LoadData reloads that project only when
                            ' the add reports success.
                            Dim baseName As String = gTreeview._lastBaseName
                            '
                            '   add the message to the selected project
                            '
                            If gApp.AddOutlookMessages(baseName, "", key) Then
                                LoadData(baseName, False)
                            End If
                        End If
                    End If
                End If

            End With
        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try
    End Sub
    Private Sub miViewMsg_Click(sender As Object, e As EventArgs) Handles miViewMsg.Click
        Try
            With DataGridView1
                If _currentRow > -1 Then
                    ' Shows the row's message text in ShowTextEditor; empty messages are skipped.
                    Dim item As String = .Rows(_currentRow).Cells("Email_Message").Value.ToString
                    If item.Length > 0 Then
                        ShowTextEditor(item, Nothing, 0, "View Email Message", True, False)
                    End If
                End If
            End With
        Catch ex As Exception
            WriteErrorLog(ex.Message, ex.ToString, False)
        End Try
    End Sub

    Private Sub PaintBackground(sender As Object, e As PaintEventArgs) Handles Me.Paint

        On Error Resume Next
        If Not _isClosing Then
            Dim g As Graphics = e.Graphics
            ' Gradient runs across the form width from dark at the left to light at the right; the
            ' brush is disposed after each paint.
            Dim LGB As New LinearGradientBrush(New Point(0, 0), New Point(Me.Width, 0), _backcolorDark, _backcolorLight)
            g.FillRectangle(LGB, Me.ClientRectangle)
            LGB.Dispose()

        End If

    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next

        If Not _isClosing Then
            ' Refresh repaints the whole form, so the gradient is redrawn across the new width and
            ' not only in the newly exposed area.
            Me.Refresh()
        End If
    End Sub


End Class
