''' <summary>
''' Presents a modal pick list in one of two modes and returns the user's choice. ShowListBox fills
''' a single-select list and returns one item's text, and ShowCheckListBox fills a checked list and
''' returns the checked items. Each Show method sets the mode flags before ShowDialog, and
''' ValidateInput reads them to decide which control must hold a choice before OK can close the
''' dialog. A failure in either Show method is logged and gives an empty string or an empty list.
''' </summary>
Friend Class dlgInfo


#Region "Declarations"

    Private _isClosing As Boolean = False
    Private _isLoaded As Boolean = False
    Private _isListBox As Boolean = False
    Private _isCheckListBox As Boolean = False

#End Region 'Declarations

#Region " ShowListBox "

    Friend Function ShowListBox(ByRef listItems() As String, ByVal dialogCaption As String, ByVal userPrompt As String) As String
        Dim userSelection As String = ""
        Dim idx As Integer = 0
        Try
            Me.Text = dialogCaption
            lblPrompt.Text = userPrompt
            lstSelect.Visible = True
            _isListBox = True
            ' These flags choose the check that ValidateInput applies, so they must be set before
            ' ShowDialog.
            _isCheckListBox = False
            lstChk.Visible = False

            With lstSelect
                .Visible = True
                .Items.Clear()
                ' Sorting is turned off so the items stay in the caller's order.
                .Sorted = False

                For idx = 0 To listItems.GetUpperBound(0)
                    .Items.Add(listItems(idx))
                Next
            End With

            btnOK.Text = "Save Info / Continue"
            _isLoaded = True

            If Me.ShowDialog() = DialogResult.OK Then
                ' ValidateInput only sets OK when an index is selected, so SelectedItem holds a
                ' value here. On cancel the empty string is returned.
                userSelection = lstSelect.SelectedItem.ToString
            End If
        Catch ex As Exception
            userSelection = ""
            WriteToLog(ex, True, "")
        End Try

        Return userSelection
    End Function

    ''' <summary>
    ''' Clicking an item toggles its check. On cancel or error an empty list is returned.
    ''' </summary>
    Friend Function ShowCheckListBox(ByRef listItems As List(Of String), ByVal dialogCaption As String, ByVal userPrompt As String) As List(Of String)
        Dim userMultiSelection As New List(Of String)
        Dim idx As Integer = 0
        Try
            Me.Text = dialogCaption
            lblPrompt.Text = userPrompt
            lstSelect.Visible = True
            _isListBox = False
            _isCheckListBox = True
            lstSelect.Visible = False

            With lstChk
                .Visible = True
                .Items.Clear()
                .Sorted = False
                .CheckOnClick = True

                For idx = 0 To listItems.Count - 1
                    .Items.Add(listItems(idx))
                Next
            End With

            btnOK.Text = "Continue"
            _isLoaded = True
            If Me.ShowDialog() = DialogResult.OK Then
                With lstChk
                    For idx = 0 To .CheckedItems.Count - 1
                        userMultiSelection.Add(.CheckedItems(idx).ToString)
                    Next
                End With
            End If
        Catch ex As Exception
            ' Any items gathered before the failure are discarded, so the caller gets either a
            ' full result or nothing.
            userMultiSelection = New List(Of String)
            WriteToLog(ex, True, "")
        End Try

        Return userMultiSelection
    End Function

#End Region 'End Of Main Routines/Functions

#Region " OK/Cancel buttons "

    ''' <summary>
    ''' A double-click in the single-select list takes the same validated path as the OK button.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click, lstSelect.MouseDoubleClick
        TryOKClick()
    End Sub

    Private Sub TryOKClick()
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

#End Region 'OK/Cancel Buttons

#Region " Validation "

    ''' <summary>
    ''' Checks the control that matches the current mode and shows a message when nothing is chosen.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        Dim isValid As Boolean = False
        Try
            If _isListBox Then
                If lstSelect.SelectedIndex = -1 Then
                    MessageBox.Show("Please select an item in the list.", "No Selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Exit Try skips the assignment below, so the function returns False and the
                    ' dialog stays open for another try.
                    Exit Try
                End If
            ElseIf _isCheckListBox Then
                If lstChk.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please check at least one item in the list.", "No Selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Try
                End If
            End If
            ' This is reached when the active control holds a choice, or when neither mode flag is
            ' set.
            isValid = True
        Catch ex As Exception
            isValid = False
            WriteErrorLog("ValidateInput" & vbCrLf & ex.Message, ex.ToString, False)
        End Try
        Return isValid
    End Function

#End Region 'Validation

End Class
