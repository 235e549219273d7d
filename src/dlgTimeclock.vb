' Runs a floating timeclock window. The user picks a task and a date, then Start runs a 100 ms
' timer that refreshes an elapsed-time label, and End records the session through gTimeclock and
' appends a line to the day's list. ReadSettings restores the date, task list, last task, topmost
' flag and window bounds from user preferences when the form is shown, and SaveSettings writes
' them back from the Closing handler. EnableDisableButtons must run after any change to the
' running flag or the task text, because it locks editing controls while timing and resets the
' label when idle. The lines btnEnd_Click appends use the layout "date: task - hh:mm:ss", and
' CopyTimeToClipboard splits entries on that layout.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Math

Friend Class dlgTimeclock

#Region "CLASS VARIABLES & PROPERTIES"

    ''' <summary>
    ''' Preference key for every UserPrefRead and UserPrefSave call on this form.
    ''' </summary>
    Private _thisKey As String = "dlgTimeclock"

    ''' <summary>
    ''' Set while the form closes so the Paint and Resize handlers skip drawing.
    ''' </summary>
    Private _isClosing As Boolean = False
    Private _isLoaded As Boolean = False

    ''' <summary>
    ''' Created once in InitializeTimer; each Tick moves _endTime forward and redraws the elapsed
    ''' time.
    ''' </summary>
    Private WithEvents _myTimer As Timer = Nothing
    ''' <summary>
    ''' True between a Start click and an End click; it drives button states, label blinking and
    ''' whether the list's context menu opens.
    ''' </summary>
    Private _timerIsRunning As Boolean = False
    ''' <summary>
    ''' The whole seconds between this and _endTime are what ShowElapsedTime displays.
    ''' </summary>
    Private _startTime As DateTime = #12:00:00 AM#
    Private _endTime As DateTime = #12:00:00 AM#
    ''' <summary>
    ''' Counts ShowElapsedTime calls for the blink cycle.
    ''' </summary>
    Private _timerCtr As Integer = 0

    ''' <summary>
    ''' Left and right colours of the horizontal gradient drawn by PaintBackground.
    ''' </summary>
    Private _backcolorDark As Color = gApp.AppDefaultBackcolor
    Private _backcolorLight As Color = White

#End Region

#Region " CLASS EVENTS"
    '*********************************************************************************
    '* CLASS EVENTS
    '*********************************************************************************

    Friend Sub ShowTimeClock()

        ' Must be called to display the form; the closing flag is cleared first so painting works
        ' again.
        Try
            _isClosing = False
            ' The timer has to exist before any Start click enables it.
            InitializeTimer()

            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
            ' Manual placement keeps the bounds that ReadSettings restores from being overridden.
            Me.StartPosition = FormStartPosition.Manual
            ReadSettings()

            ' Runs after ReadSettings so the button states match the restored task text.
            EnableDisableButtons()

            Me.BringToFront()
            Me.Visible = True

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

    End Sub

    ''' <summary>
    ''' Restores state from user preferences, falling back to a default for each missing value, then
    ''' loads the list for the restored date.
    ''' </summary>
    Private Sub ReadSettings()
        Dim selStr As String = ""
        Dim ctr As Integer = 0

        Try

            selStr = gUtils.UserPrefRead(_thisKey, "TimerDate", False)
            If selStr.Length = 0 Then selStr = Date.Today.ToString
            ' Assigning a string to the picker's Value relies on the implicit conversion that
            ' Option Strict Off allows.
            dtPick.Value = selStr

            selStr = gUtils.UserPrefRead(_thisKey, "TaskList", False)
            With cboTasks
                .Items.Clear()
                ' A blank first item lets the combo show no task.
                .Items.Add("")
                If selStr.Length > 0 Then
                    ' Tasks are stored pipe-separated and duplicates are skipped, so "A|B|A"
                    ' yields "", "A", "B"; the saved last task is selected only if it is still in
                    ' the list.
                    If selStr.Contains("|") Then
                        Dim parts() As String = selStr.Split(New Char() {"|"c})
                        For Each avalue As String In parts
                            If Not .Items.Contains(avalue) Then .Items.Add(avalue)
                        Next
                        selStr = gUtils.UserPrefRead(_thisKey, "LastTask", False)
                        If selStr.Length > 0 Then
                            If .Items.Contains(selStr) Then .Text = selStr
                        End If
                    Else
                        ' With only one saved task there is no pipe, so that task is added and
                        ' selected directly.
                        .Items.Add(selStr)
                        .Text = selStr
                    End If
                End If
            End With


            '-- Form location settings
            selStr = gUtils.UserPrefRead(_thisKey, "FloatOnTop", False)
            ' A missing FloatOnTop value defaults to "1", so the window floats on top by default.
            If selStr.Length = 0 Then selStr = "1"
            Me.TopMost = (selStr = "1")

            selStr = gUtils.UserPrefRead(_thisKey, "Location", False)
            If selStr.Length > 0 Then
                ' Bounds are stored as Top|Left|Height|Width, the same order SaveSettings writes;
                ' any other part count is ignored and a non-numeric part leaves that bound
                ' unchanged.
                Dim locParts() As String = selStr.Split(New Char() {"|"c})
                If locParts.Length = 4 Then
                    If IsNumeric(locParts(0)) Then Me.Top = CInt(locParts(0))
                    If IsNumeric(locParts(1)) Then Me.Left = CInt(locParts(1))
                    If IsNumeric(locParts(2)) Then Me.Height = CInt(locParts(2))
                    If IsNumeric(locParts(3)) Then Me.Width = CInt(locParts(3))

                End If
            Else

                ' With no saved bounds, the form shrinks to its minimum size and centres on its
                ' parent.
                Me.Size = MinimumSize
                CenterToParent()
            End If

            ' Keeps the entry list at least as tall as picBox.
            If lstTasks.Height < picBox.Height Then lstTasks.Height = picBox.Height

            If TopMost Then
                btnPin.Text = "Unpin"
            Else
                btnPin.Text = "Pin"
            End If

            LoadTimeEntries()

        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
        End Try

    End Sub

    Private Sub cboTasks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTasks.SelectedIndexChanged, cboTasks.TextChanged
        EnableDisableButtons()
    End Sub

    Private Sub dtPick_ValueChanged(sender As Object, e As EventArgs) Handles dtPick.ValueChanged
        LoadTimeEntries()
    End Sub

    Friend Sub LoadTimeEntries()
        ' The picker's value, converted with the culture's default date-time format, is the key
        ' passed to TasksByDate.
        Dim thisDate As String = dtPick.Value.ToString
        Dim ctr As Integer = 0

        Try
            With lstTasks
                .Items.Clear()
                ' With Sorted set, entries are ordered alphabetically, including lines that
                ' btnEnd_Click adds later.
                .Sorted = True

                Dim parts As List(Of String) = gTimeclock.TasksByDate(thisDate, False)
                If parts IsNot Nothing Then
                    If parts.Count > 0 Then
                        For ctr = 0 To parts.Count - 1
                            .Items.Add(parts(ctr))
                        Next
                    End If
                End If

            End With

        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
        End Try

    End Sub

    ''' <summary>
    ''' Writes the form's state to user preferences; it is called from the Closing handler.
    ''' </summary>
    Private Sub SaveSettings()
        Dim selStr As String = ""
        Dim ctr As Integer = 0

        Try
            selStr = dtPick.Value.ToString
            If selStr.Length > 0 Then
                ' Converting to a short date drops the time part before the date is stored.
                If IsDate(selStr) Then selStr = CDate(selStr).ToShortDateString
            End If
            gUtils.UserPrefSave(_thisKey, "TimerDate", selStr, False)

            selStr = Me.Top.ToString & "|" & Me.Left.ToString & "|" &
                     Me.Height.ToString & "|" & Me.Width.ToString
            ' Bounds are skipped while minimized so minimized coordinates don't replace the last
            ' usable position; a maximized window is still saved.
            If Me.WindowState <> FormWindowState.Minimized Then gUtils.UserPrefSave(_thisKey, "Location", selStr, False)

            selStr = "0"
            If Me.TopMost Then selStr = "1"
            gUtils.UserPrefSave(_thisKey, "FloatOnTop", selStr, False)

            selStr = ""
            With cboTasks
                For ctr = 0 To .Items.Count - 1
                    ' Blank items are skipped and the trailing pipe is trimmed, so items "", "A",
                    ' "B" are saved as "A|B"; a single task is saved without a pipe, which
                    ' ReadSettings handles separately.
                    If .Items(ctr).ToString.Length > 0 Then selStr &= .Items(ctr).ToString & "|"
                Next
                selStr = selStr.TrimEnd(New Char() {"|"c})
            End With
            gUtils.UserPrefSave(_thisKey, "TaskList", selStr, False)

            selStr = cboTasks.Text
            ' An empty task text leaves the previously saved LastTask in place.
            If selStr.Length > 0 Then gUtils.UserPrefSave(_thisKey, "LastTask", selStr, False)

        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
        End Try

    End Sub

    Private Sub dlgTimeclock_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Errors are ignored so a failure while saving cannot stop the form from closing.
        On Error Resume Next

        _isLoaded = False
        _isClosing = True

        ' Settings are saved before the timer stops and the list is cleared.
        SaveSettings()

        If _myTimer IsNot Nothing Then _myTimer.Enabled = False
        _timerIsRunning = False

        lstTasks.Items.Clear()

    End Sub

    ''' <summary>
    ''' Creates the timer only once; at 100 ms the label refreshes ten times a second but shows
    ''' whole seconds.
    ''' </summary>
    Private Sub InitializeTimer()
        Try

            If _myTimer Is Nothing Then
                _myTimer = New Windows.Forms.Timer
                With _myTimer
                    .Interval = 100
                    .Enabled = False
                End With
            End If

            _timerIsRunning = False

        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
        End Try

    End Sub

    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        On Error Resume Next

        ' A task must be chosen before timing starts.
        If cboTasks.Text.Length > 0 Then

            ' Both times are set to now so the first display reads 00:00:00.
            _startTime = Date.Now
            _endTime = Date.Now
            _myTimer.Enabled = True
            _timerIsRunning = True
            ShowElapsedTime()

            EnableDisableButtons()

        Else
            MessageBox.Show("Please select the Task from the list.", "No Task Selected",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    Private Sub btnEnd_Click(sender As Object, e As EventArgs) Handles btnEnd.Click
        ' The entry is dated by the picker, not by the current day.
        Dim thisDate As Date = dtPick.Value
        Dim saveDate As String = ""
        Dim elapsedTime As String = ""
        Dim logItem As String = ""

        Try

            _endTime = Date.Now
            _myTimer.Enabled = False
            _timerIsRunning = False
            ' The final elapsed time is drawn before the label is read, so elapsedTime holds the
            ' hh:mm:ss text that is stored.
            ShowElapsedTime()

            elapsedTime = lblTime.Text
            ' Month and day are zero-padded, so month 3 becomes "03".
            saveDate = thisDate.Year.ToString & "-" & thisDate.Month.ToString.PadLeft(2, "0"c) & "-" & thisDate.Day.ToString.PadLeft(2, "0"c)
            ' The list line is added only when gTimeclock reports the entry was saved.
            If gTimeclock.AddTimeEntry(cboTasks.Text, thisDate, elapsedTime, _startTime, _endTime) Then

                '-- Add msg to the list
                logItem = saveDate & ":" & " " & cboTasks.Text & " - " & elapsedTime
                lstTasks.Items.Add(logItem)

                EnableDisableButtons()

            Else
            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
        End Try

    End Sub

    Private Sub lstTasks_MouseUp(sender As Object, e As MouseEventArgs) Handles lstTasks.MouseUp
        On Error Resume Next
        If e.Button = MouseButtons.Right Then
            ' The delete and copy menu opens only while no timing is in progress.
            If Not _timerIsRunning Then
                mnuList.Show(lstTasks, e.Location.X, e.Location.Y)
            End If
        End If

    End Sub

    Private Sub miDeleteEntry_Click(sender As Object, e As EventArgs) Handles miDeleteEntry.Click
        On Error Resume Next
        '
        With lstTasks
            If .SelectedIndex > -1 Then

                Dim recID As String = .SelectedItem.ToString
                If recID.Length > 0 Then

                    ' The selected list text is used as the RecordID, with single quotes doubled
                    ' for the filter expression.
                    Dim recFilter As String = "RecordID = '" & recID.Replace("'", "''") & "'"

                    Dim results As String = ""
                    Dim successCode As Boolean = False
                    '
                    recID = gTimeclock.AddEditRecord(results, successCode, True, recFilter)
                Else
                    ' An empty entry is treated as already deleted, so it is simply removed from
                    ' the list.
                    recID = "DELETED"
                End If

                ' The list item is removed only when AddEditRecord returns "DELETED".
                If recID = "DELETED" Then
                    .Items.Remove(.SelectedItem.ToString)
                End If

            End If

        End With

    End Sub

    Private Sub _myTimer_Tick(sender As Object, e As EventArgs) Handles _myTimer.Tick
        _endTime = Date.Now
        ShowElapsedTime()
    End Sub

    Private Sub ShowElapsedTime()
        On Error Resume Next

        ' Whole seconds between start and end; for example, 3725 seconds gives 1 hour, then 2
        ' minutes, then 5 seconds, shown as "01:02:05". More than 99 hours takes more than two
        ' digits.
        Dim totSeconds As Long = DateDiff(DateInterval.Second, _startTime, _endTime)
        Dim shrs As Integer = 0
        Dim smins As Integer = 0
        Dim ssecs As Integer = 0
        Dim elapsedTime As String = ""

        While totSeconds >= 3600
            totSeconds -= 3600
            shrs += 1
        End While

        While totSeconds >= 60
            totSeconds -= 60
            smins += 1
        End While

        ssecs = CInt(totSeconds)
        elapsedTime = shrs.ToString.PadLeft(2, "0"c) & ":" & smins.ToString.PadLeft(2, "0"c) & ":" & _
                      ssecs.ToString.PadLeft(2, "0"c)

        lblTime.Text = elapsedTime

        ' The counter runs 1 to 11 and then resets to 0, and it matches Mod 20 only at 0, so
        ' colours swap once every 11 calls, about every 1.1 seconds while running.
        _timerCtr += 1
        If _timerCtr > 10 Then _timerCtr = 0
        ' Colours alternate while running; when stopped the label is fixed as red text on white.
        If _timerIsRunning Then
            If _timerCtr Mod 20 = 0 Then
                If lblTime.BackColor = White Then
                    lblTime.BackColor = Red
                    lblTime.ForeColor = White
                Else
                    lblTime.BackColor = White
                    lblTime.ForeColor = Red
                End If
            End If
        Else
            '-- make sure not blinking
            lblTime.BackColor = White
            lblTime.ForeColor = Red
        End If

    End Sub

    Private Sub miCopyEntriesPlus_Click(sender As Object, e As EventArgs) Handles miCopyEntriesPlus.Click
        CopyTimeToClipboard(True)
    End Sub

    Private Sub miCopyEntries_Click(sender As Object, e As EventArgs) Handles miCopyEntries.Click
        CopyTimeToClipboard(False)
    End Sub

    ''' <summary>
    ''' Builds tab-separated date, task and rounded minutes rows from the list lines and copies them
    ''' to the clipboard.
    ''' </summary>
    Private Sub CopyTimeToClipboard(includeHeaders As Boolean)
        Dim result As String = ""
        Dim recCtr As Integer = 0

        Try

            With lstTasks
                If includeHeaders Then result = "Date" & vbTab & "Task" & vbTab & "Total Minutes" & vbCrLf

                If .Items.Count > 0 Then
                    For recCtr = 0 To .Items.Count - 1

                        Dim entry As String = .Items(recCtr).ToString
                        ' The date is the text before the first colon; the task is the text
                        ' between that and the last hyphen, so hyphens inside the task survive. A
                        ' line with no colon, or a time with fewer than three parts, throws, and
                        ' the Catch logs it so nothing is copied.
                        Dim thisDate As String = entry.Substring(0, entry.IndexOf(":")).Trim
                        Dim thisTask As String = entry.Replace(thisDate & ":", "").Trim
                        thisTask = thisTask.Substring(0, thisTask.LastIndexOf("-")).Trim
                        Dim thisTime As String = entry.Substring(entry.LastIndexOf("-") + 1).Trim
                        Dim hrs As Integer = 0
                        Dim mins As Integer = 0
                        Dim secs As Integer = 0
                        Dim timeParts() As String = thisTime.Split(New Char() {":"c})
                        If IsNumeric(timeParts(0)) Then hrs = CInt(timeParts(0))
                        If IsNumeric(timeParts(1)) Then mins = CInt(timeParts(1))
                        If IsNumeric(timeParts(2)) Then secs = CInt(timeParts(2))

                        '-- to a total of all minutes
                        If hrs > 0 Then mins += hrs * 60
                        ' Seconds above 30 round up, so "01:02:45" gives 60 + 2 + 1 = 63 minutes,
                        ' while exactly 30 seconds does not round up.
                        If secs > 30 Then mins += 1

                        result &= thisDate & vbTab & thisTask & vbTab & mins.ToString & vbCrLf

                    Next
                    result = result.TrimEnd(New Char() {vbCr})
                    ' The clipboard is set only when the list has entries; headers alone are not
                    ' copied.
                    Clipboard.SetText(result)
                End If
            End With

        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
        End Try

    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        AddTaskToList()
    End Sub

    Private Sub AddTaskToList()
        Dim newtask As String = ""
        Dim restoreTopMost As Boolean = Me.TopMost

        Try
            ' Topmost is dropped so the InputBox is not hidden behind this form; Finally restores
            ' it.
            Me.TopMost = False
            newtask = InputBox("Add New Task", "Add Task")
            ' Cancelling the InputBox returns an empty string, so nothing is added.
            If newtask.Length > 0 Then
                With cboTasks
                    ' A task already in the list is neither added again nor selected.
                    If Not .Items.Contains(newtask) Then
                        .Items.Add(newtask)
                        .SelectedItem = newtask
                    End If
                End With
            End If

            EnableDisableButtons()

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        Finally
            Me.TopMost = restoreTopMost
        End Try

    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        RemoveTaskFromList()
    End Sub

    Private Sub RemoveTaskFromList()

        Try

            With cboTasks
                If .Text.Length > 0 Then
                    If MessageBox.Show("Remove " & .Text & "?", "Delete?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' Removes the item matching the typed text, after confirmation; the change
                        ' persists only when SaveSettings runs on close.
                        .Items.Remove(.Text)
                    End If
                End If

            End With

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

    End Sub

    ''' <summary>
    ''' While the timer runs, End is the only button enabled, and task, date, add, remove, close,
    ''' export and table are locked; when idle the label is reset to zero.
    ''' </summary>
    Private Sub EnableDisableButtons()
        Dim hasSelection As Boolean = False

        Try
            hasSelection = (cboTasks.Text.Length > 0)

            If Not _timerIsRunning Then
                lblTime.Text = "00:00:00"
            End If
            lblTime.Enabled = _timerIsRunning
            btnAdd.Enabled = (Not _timerIsRunning)
            btnRemove.Enabled = (Not _timerIsRunning) And hasSelection
            btnStart.Enabled = (Not _timerIsRunning) And hasSelection
            btnEnd.Enabled = _timerIsRunning
            cboTasks.Enabled = Not _timerIsRunning
            btnClose.Enabled = Not _timerIsRunning
            dtPick.Enabled = Not _timerIsRunning
            btnExport.Enabled = Not _timerIsRunning
            btnTable.Enabled = Not _timerIsRunning

            If _timerIsRunning Then
                ' The bold font marks the next expected action: End while running, Start when
                ' idle.
                btnEnd.Font = New Font(btnEnd.Font.Name, btnEnd.Font.Size, FontStyle.Bold)
                btnStart.Font = New Font(btnStart.Font.Name, btnStart.Font.Size, FontStyle.Regular)
            Else
                btnEnd.Font = New Font(btnEnd.Font.Name, btnEnd.Font.Size, FontStyle.Regular)
                btnStart.Font = New Font(btnStart.Font.Name, btnStart.Font.Size, FontStyle.Bold)
            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try


    End Sub

    Private Sub btnPin_Click(sender As Object, e As EventArgs) Handles btnPin.Click
        Dim isMemberTopMost As Boolean = Me.TopMost
        Dim NewValue As String = "0"

        Try

            isMemberTopMost = Not isMemberTopMost
            Me.TopMost = isMemberTopMost

            If isMemberTopMost Then NewValue = "1"

            ' Unlike other settings, the pin state is saved immediately instead of on close.
            gUtils.UserPrefSave(_thisKey, "FloatOnTop", NewValue, False)

            If Me.TopMost Then
                btnPin.Text = "Unpin"
            Else
                btnPin.Text = "Pin"
            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
        End Try


    End Sub

    Private Sub btnTable_Click(sender As Object, e As EventArgs) Handles btnTable.Click

        ' Topmost is dropped so the window opened by gTimeclock is not covered by this form.
        Me.TopMost = False
        gTimeclock.ShowDataList()

    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        On Error Resume Next

        ' Topmost is dropped so the export UI is not covered by this form.
        Me.TopMost = False
        gTimeclock.ExportTimeByDate()

    End Sub


    '*********************************************************************************
    '* CONTROLS EVENTS
    '*********************************************************************************

    Private Sub PaintBackground(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Failures are ignored so a drawing error does not interrupt painting.
        On Error Resume Next
        If Not _isClosing Then
            Dim g As Graphics = e.Graphics
            ' The gradient spans the full form width, from the app colour on the left to white on
            ' the right.
            Dim brush As New LinearGradientBrush(New Point(0, 0), _
                                                  New Point(Me.Width, 0), _
                                                  _backcolorDark, _backcolorLight)
            g.FillRectangle(brush, Me.ClientRectangle)
            ' The brush is disposed on every paint.
            brush.Dispose()
        End If
    End Sub

    Private Sub Me_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        On Error Resume Next
        If Not _isClosing Then
            ' The gradient depends on the width, so a resize forces a full repaint.
            Me.Refresh()
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        Try

            ' Close raises Closing, which saves the settings and stops the timer.
            If ValidateInput() Then
                _isClosing = True
                Me.Close()
            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

    End Sub

    '********************************************************************************
    '* HELPERS
    '********************************************************************************

    Private Function ValidateInput() As Boolean
        ' Returns True unless an exception is raised, since no checks are made yet.
        Dim result As Boolean = False

        Try

            result = True

        Catch ex As Exception
            result = False
            gUtils.WriteToLog(ex, False, "")
        End Try

        Return result
    End Function

#End Region

End Class
