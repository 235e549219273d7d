Friend Class dlgForm
    Private _isClosing As Boolean = False
    Private _isLoaded As Boolean = False
    Private _tableName As String = ""
    Private _isNewRecord As Boolean = False
    Private _thisRow As DataRow = Nothing
    Private _hasChanges As Boolean = False
    Private WithEvents _ctrlF As ctrlForm = Nothing

#Region "API Declares"
#End Region

#Region "Events"
    'https://stackoverflow.com/questions/42572522/raise-events-from-controls-placed-at-runtime-in-vb-net
    Friend Event _FillLists(ByRef ctrlFrm As ctrlForm)
    Friend Event _ButtonClicked(ByRef ctrlFrm As ctrlForm, fldName As String, btnText As String)
    Friend Event _FieldValueChanged(ByRef ctrlFrm As ctrlForm, fldName As String, fldValue As String)
    Friend Event _ValidateInput(ByRef ctrlFrm As ctrlForm, ByRef recordValidated As Boolean, ByRef dRow As DataRow, isNewRecord As Boolean)
    Friend Event _FormClosing()
#End Region

    'displays the control for users to add a new record and adds it
    Friend Function AddEditRecord(ByRef dRow As DataRow, isNewRecord As Boolean, tableName As String, dialogCaption As String, formWidth As Integer, Optional allowControlStretch As Boolean = True) As String
        Dim retVal As String = "", formDesign As String = ""
        Try
            Me.Text = dialogCaption
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
            Me.StartPosition = FormStartPosition.Manual
            'use this to hold changes until user clicks OK button
            'this way if user cancels changes not written to table row
            _thisRow = dRow.Table.NewRow 'create a row template
            _thisRow.ItemArray = dRow.ItemArray 'assign fields to edit
            _isNewRecord = isNewRecord
            _tableName = tableName

            formDesign = gApp.ReadDesign(_tableName) 'get form layout from Forms table
            'control will display the record using the form layout
            _ctrlF = New ctrlForm
            Controls.Add(_ctrlF)

            Me.Width = formWidth 'set width to specified width
            With _ctrlF
                ' Not AnchorStyles.None sets every anchor bit, so the control stretches with all
                ' four form edges. A formWidth of 600 gives a control 576 wide.
                .Top = 1 : .Left = 1 : .Width = formWidth - 24 : .Height = Me.Height - 48 : .Anchor = Not AnchorStyles.None
                .AllowControlStretch = allowControlStretch
                .BackColor = gApp.AppDefaultBackcolor
                If .CreateForm(formDesign) Then .ShowDataRow(dRow)
                Me.Height = .ControlHeight + 100
                .Visible = True
            End With
            'form read from user prefs will override any specified values above
            Dim formLocation As String = gUtils.UserPrefRead(_tableName, "EditFormLocation", False)
            If formLocation.Length > 0 Then
                Dim ar() As String = formLocation.Split("|"c)
                If ar.Length = 4 Then
                    ' A non-numeric part throws here, so the dialog is never shown and "" is
                    ' returned.
                    Me.Width = CInt(ar(0)) : Me.Height = CInt(ar(1)) : Me.Top = CInt(ar(2)) : Me.Left = CInt(ar(3))
                End If
            Else
                ' The screen is centered only when no saved location exists.
                Me.StartPosition = FormStartPosition.CenterScreen
            End If
            Me.BackColor = gApp.AppDefaultBackcolor

            ' Clears any change flag set while the form was being filled, so only later edits
            ' count.
            _hasChanges = False
            _isLoaded = True
            Dim dres As DialogResult = Me.ShowDialog
            ' Returns "" on cancel, on OK with no edits, and on error. dRow is only overwritten on
            ' OK with edits.
            If dres = DialogResult.OK AndAlso _hasChanges Then
                'update the row in the table with new data
                dRow.ItemArray = _thisRow.ItemArray
                retVal = dRow(mData.FLD_RECORDID).ToString
            End If
        Catch ex As Exception
            retVal = ""
            gUtils.WriteToLog(ex, True, "")
        Finally
            ' Runs even after an error, so the size and position are saved and _FormClosing is
            ' raised on every call.
            CloseFormControls()
        End Try
        Return retVal
    End Function
    Private Sub CloseFormControls()
        On Error Resume Next
        ' The order width|height|top|left must match the parsing of EditFormLocation in
        ' AddEditRecord.
        Dim formLocation As String = Me.Width.ToString & "|" & Me.Height.ToString & "|" & Me.Top.ToString & "|" & Me.Left.ToString
        If Me.WindowState <> FormWindowState.Minimized Then gUtils.UserPrefSave(_tableName, "EditFormLocation", formLocation, False)
        If _ctrlF IsNot Nothing Then
            _ctrlF.CloseControl()
            Controls.Remove(_ctrlF)
            _ctrlF = Nothing
        End If
        _thisRow = Nothing
        RaiseEvent _FormClosing()
    End Sub

    Private Sub _cFrm__FieldValueChanged(fldName As String, fldValue As String) Handles _ctrlF._FieldValueChanged
        _hasChanges = True
        RaiseEvent _FieldValueChanged(_ctrlF, fldName, fldValue)
    End Sub
    Private Sub _ctrlF__FillListData() Handles _ctrlF._FillListData
        On Error Resume Next
        RaiseEvent _FillLists(_ctrlF)
    End Sub
    Private Sub _ctrlF__ButtonClicked(fldName As String, btnText As String) Handles _ctrlF._ButtonClicked
        On Error Resume Next
        ' A button click counts as a change even if no field value changed.
        _hasChanges = True
        RaiseEvent _ButtonClicked(_ctrlF, fldName, btnText)
    End Sub
    Private Sub _cFrm__RequestClose(userSelectedOK As Boolean) Handles _ctrlF._RequestClose
        On Error Resume Next
        If userSelectedOK Then
            ' If validation fails, DialogResult is left unset and the dialog stays open.
            If ValidateInput() Then
                _isClosing = True
                Me.DialogResult = DialogResult.OK
            End If
        Else
            _isClosing = True
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub
    Private Function ValidateInput() As Boolean
        Dim retVal As Boolean = False
        Try
            ' If the fields cannot be read into _thisRow, the result stays False.
            If _ctrlF.ReadDataRow(_thisRow) Then
                'a _ValidateInput handler checks content of fields in _thisRow then sets recordValidated to the result
                RaiseEvent _ValidateInput(_ctrlF, retVal, _thisRow, _isNewRecord)
            End If
            'if any required field missing then do not write record
        Catch ex As Exception
            retVal = False
        End Try
        Return retVal
    End Function
End Class
