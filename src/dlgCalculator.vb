''' <summary>
''' A modal calculator for editing a number: the user types or clicks an entry of digits and
''' operators, and the worked-out value goes back to the caller. ShowCalculator restores the saved
''' window size, loads the current value without group separators and shows the dialog. On OK it
''' passes the text through Calculate; the "=" key and the "=" button reach the same Calculate
''' through WorkOutEntry. The Load handler builds one button per character of _keyList, and all of
''' them go to KeyButton_Click. Closing in the normal window state writes the size back under the
''' keys ReadSettings reads.
''' </summary>
Friend Class dlgCalculator

#Region "Declarations"

    Private _myAppTitle As String = My.Application.Info.AssemblyName
    Private _mySection As String = "Calculator"
    Private _myKey As String = "CalculatorDlg"
    ''' <summary>
    ''' Each character becomes one button, in this order, 17 in all; "C" clears and "=" works out
    ''' the entry, and every other key is appended as typed.
    ''' </summary>
    Private _keyList As String = "789/456*123-0.=+C"

#End Region 'Declarations

    ''' <summary>
    ''' Returns the number entered or worked out, as plain text without thousands separators.
    ''' Cancel, or an entry that does not work out to a number, returns currentValue unchanged.
    ''' </summary>
    Friend Function ShowCalculator(ByRef currentValue As String) As String
        ' Starting from currentValue means Cancel, a failed calculation or an exception all return
        ' the caller's text untouched, separators included, so Cancel on "1,234" gives back
        ' "1,234".
        Dim calcValue As String = currentValue
        Try
            ReadSettings()
            Me.StartPosition = FormStartPosition.CenterParent
            ' Separators are stripped before display, so with "," as the group separator "1,234"
            ' shows as "1234"; OK with no edit then returns "1234".
            txtValue.Text = currentValue.Replace(Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator, "")

            If Me.ShowDialog() = DialogResult.OK Then
                Dim answer As String = Calculate(txtValue.Text)
                ' Only a non-empty answer replaces the value; Calculate gives "" for anything it
                ' can't work out.
                If answer.Length > 0 Then calcValue = answer
            End If

        Catch ex As Exception
            WriteErrorLog("ShowCalculator Failed:" & vbCrLf & ex.Message, ex.ToString, True)
        End Try
        Return calcValue
    End Function

    ''' <summary>
    ''' Works out an entry of digits and + - * / ( ); returns "" when it is not a number.
    ''' </summary>
    Private Function Calculate(ByVal entry As String) As String
        Dim answer As String = ""
        Try
            ' Separators are stripped again because the user may type them, so "1,200+100" works
            ' out to 1300.
            entry = entry.Replace(Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator, "").Trim
            ' The Like pattern rejects an entry holding any character other than digits, point, +
            ' * / ( ), space or hyphen, which is literal as the last in the class; "abc" therefore
            ' gives "" without reaching Compute.
            If entry.Length > 0 And Not entry Like "*[!0-9.+*/() -]*" Then
                ' DataTable.Compute evaluates the text as a DataColumn expression with normal
                ' precedence, so "2+3*4" gives 14; malformed text such as "2+" throws and ends in
                ' the Catch.
                Dim result As Double = CDbl(New DataTable().Compute(entry, ""))
                ' An infinite or NaN result is treated as no number, so "1/0" yields "" however
                ' Compute handles it.
                If Not Double.IsInfinity(result) And Not Double.IsNaN(result) Then answer = result.ToString
            End If
        Catch ex As Exception
            ' an entry that can't be worked out is not a number
            answer = ""
        End Try
        Return answer
    End Function

    Private Sub dlgCalculator_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' One Button of 40 by 36 is created per key character and added to pnlKeys; no
            ' position is set here.
            For Each keyChar As Char In _keyList
                Dim btnKey As New Button
                btnKey.Text = keyChar
                btnKey.Size = New Size(40, 36)
                btnKey.BackColor = Color.White
                AddHandler btnKey.Click, AddressOf KeyButton_Click
                pnlKeys.Controls.Add(btnKey)
            Next
        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Sub KeyButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The key is told apart by its button's Text, so "C" and "=" must stay in _keyList
            ' exactly as written.
            Select Case CType(sender, Button).Text
                Case "C"
                    txtValue.Text = ""
                Case "="
                    WorkOutEntry()
                Case Else
                    txtValue.AppendText(CType(sender, Button).Text)
            End Select
            ' Focus goes back to the text box so that typing can carry on after a click.
            txtValue.Focus()
        Catch ex As Exception
            WriteToLog(ex, False, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the "=" button and the "=" key: on success the text is replaced and the caret is
    ''' placed at the end; on failure the entry is kept and a beep sounds.
    ''' </summary>
    Private Sub WorkOutEntry()
        Dim answer As String = Calculate(txtValue.Text)
        If answer.Length > 0 Then
            txtValue.Text = answer
            txtValue.SelectionStart = txtValue.Text.Length
        Else
            Beep()
        End If
    End Sub

    Private Sub ReadSettings()
        'Retrieve Window settings from Registry.
        Try
            ' With no saved value the defaults give 320 high by 210 wide; a saved value that isn't
            ' numeric throws in CType and is logged, leaving the form at its designed size.
            Dim winHeight As Integer = CType(GetSetting(_myAppTitle, _mySection, _myKey & " Height", 320), Integer)
            Dim winWidth As Integer = CType(GetSetting(_myAppTitle, _mySection, _myKey & " Width", 210), Integer)
            Me.Size = New Size(winWidth, winHeight)
        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Sub me_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        ' Only the normal state is saved, so a maximized or minimized size never becomes the next
        ' opening size.
        If Me.WindowState = FormWindowState.Normal Then
            SaveSetting(_myAppTitle, _mySection, _myKey & " Height", CType(Me.Height, String))
            SaveSetting(_myAppTitle, _mySection, _myKey & " Width", CType(Me.Width, String))
        End If
    End Sub

    Private Sub AcceptEntry(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '' Enter accepts the entry, Escape cancels.
        Try
            If e.KeyCode = Keys.Enter Then
                ' Suppressing the key press stops Enter from also reaching txtValue as a
                ' keystroke.
                e.SuppressKeyPress = True
                btnOK.PerformClick()
            ElseIf e.KeyCode = Keys.Escape Then
                btnCancel.PerformClick()
            End If
        Catch ex As Exception
            WriteToLog(ex, False, "")
        End Try
    End Sub

    Private Sub txtValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtValue.KeyPress
        '' "=" works out the entry in place
        If e.KeyChar = "="c Then
            ' Marking the key handled keeps "=" out of the entry, which would otherwise make it
            ' fail the character check.
            e.Handled = True
            WorkOutEntry()
        End If
    End Sub

#Region " OK/Cancel form buttons "

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' Setting DialogResult closes the modal form, so ShowDialog in ShowCalculator returns
            ' OK and the entry is then calculated.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        On Error Resume Next
        Me.DialogResult = DialogResult.Cancel

    End Sub

#End Region 'OK/Cancel form buttons 

End Class
