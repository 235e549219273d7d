''' <summary>
''' Shows a modal month calendar that opens on a caller's date and returns the chosen start date as
''' text, or an empty string on cancel or error. ShowCalendar restores the saved window size through
''' ReadSettings, sets the selection, then blocks in ShowDialog until DialogResult is set.
''' DialogResult becomes OK through the OK button, the Enter key, or picking the same day twice. The
''' closing handler writes the size back under the same application, section and key names that
''' ReadSettings reads, so the two must stay in step.
''' </summary>
Friend Class dlgCalendar

#Region "Declarations"

    ''' <summary>
    ''' The last day picked in the calendar; picking this same day again accepts the dialog.
    ''' ShowCalendar overwrites it before the dialog opens.
    ''' </summary>
    Private _lastSelection As Date = DateSerial(1900, 1, 1)
    Private _myAppTitle As String = My.Application.Info.AssemblyName
    Private _mySection As String = "MonthCalendar"
    Private _myKey As String = "CalendarDlg"
    Private _isClosing As Boolean = False
    Private _isLoaded As Boolean = False

#End Region 'Declarations

    Friend Function ShowCalendar(ByVal currentDate As String, Optional ByVal endDate As String = "") As String
        Dim calDate As String = ""
        Dim selectionDate As String = currentDate
        ' Empty or unparseable input falls back to today, so the Date conversions below get a
        ' valid date.
        If selectionDate.Length = 0 Then
            selectionDate = Date.Today.ToString
        ElseIf Not IsDate(selectionDate) Then
            selectionDate = Date.Today.ToString
        End If
        ' Because this is seeded with the opening date, picking that same day straight away
        ' accepts the dialog on the first pick.
        _lastSelection = selectionDate
        Try
            _isClosing = False
            ReadSettings()
            Me.StartPosition = FormStartPosition.CenterParent
            ' With no end date the selection covers the single starting day.
            If endDate.Length = 0 Then
                endDate = selectionDate
            End If
            With MonthCalendar1
                .SelectionStart = selectionDate
                .SelectionEnd = endDate
            End With

            If Me.ShowDialog() = DialogResult.OK Then
                ' The value returned is the start of the selection, picked by mouse or keyboard,
                ' not SelectionEnd, so only the start of a range comes back.
                calDate = CStr(MonthCalendar1.SelectionStart)
            End If

        Catch ex As Exception
            ' On failure the error is logged and the empty calDate is returned, as on cancel.
            WriteErrorLog("ShowCalendar Failed:" & vbCrLf & ex.Message, ex.ToString, True)
        End Try
        Return calDate
    End Function

    Private Sub ReadSettings()
        'Retrieve Window settings from Registry.
        Try
            ' Missing registry values fall back to 240 high by 205 wide.
            Dim winHeight As Integer = CType(GetSetting(_myAppTitle, _mySection, _myKey & " Height", 240), Integer)
            Dim winWidth As Integer = CType(GetSetting(_myAppTitle, _mySection, _myKey & " Width", 205), Integer)
            Me.Size = New Size(winWidth, winHeight)
            Me.Location = New Point(Me.Left, Me.Top)
        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Sub me_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        ' Only a normal-state size is saved, so a minimized or maximized window leaves the stored
        ' dimensions as they were.
        If Me.WindowState = FormWindowState.Normal Then
            SaveSetting(_myAppTitle, _mySection, _myKey & " Height", CType(Me.Height, String))
            SaveSetting(_myAppTitle, _mySection, _myKey & " Width", CType(Me.Width, String))
        End If
    End Sub

    Private Sub AcceptSelection(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '' if an Enter-key is pressed on an already selected date, set DialogResult to OK and close.
        Try
            If e.KeyCode = Keys.Enter Then
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            WriteToLog(ex, False, "")
        End Try
    End Sub
    ''' <summary>
    ''' Accepts a day only when it is picked twice in a row. For example, if the dialog opens on day
    ''' D and the user picks day E, only E is recorded. Picking E again matches _lastSelection, sets
    ''' OK, and E is returned.
    ''' </summary>
    Private Sub AcceptDateSelection(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        '' if final Selection is the already selected, set DialogResult to OK and close.
        Dim newSelection As Date = MonthCalendar1.SelectionStart
        Try
            If newSelection = _lastSelection Then
                Me.DialogResult = DialogResult.OK
            Else
                _lastSelection = newSelection
            End If
        Catch ex As Exception
            WriteToLog(ex, False, "")
        End Try
    End Sub
#Region " OK/Cancel form buttons "

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If ValidateInput() Then
                _isClosing = True
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        On Error Resume Next
        _isClosing = True
        Me.DialogResult = DialogResult.Cancel

    End Sub

#End Region 'OK/Cancel form buttons 

#Region " Validation "

    Private Function ValidateInput() As Boolean
        Dim isValid As Boolean = False
        Try
            isValid = True
        Catch ex As Exception
            isValid = False
            WriteToLog(ex, False, "")
        End Try
        Return isValid
    End Function

#End Region 'Validation

End Class
