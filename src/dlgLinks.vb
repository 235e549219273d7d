' Shows a floating tool window that lists saved links, lets the user add, edit and delete them,
' copy a stored login name or decrypted password to the clipboard, and open a link's site on
' double-click. ShowLinkLocker is the entry point: it sets the window style, then ReadSettings
' restores float-on-top, placement and the last selected link from user preferences and calls
' LoadLinks, which fills the sorted list from the table held in _linkTbl. Later lookups for key,
' URL, login and password each scan _linkTbl for the row matching the selected list text, so the
' add, edit and delete handlers reload through LoadLinks after a change. On closing, SaveSettings
' writes the preferences back, and _isClosing stops the gradient background from being painted or
' refreshed during teardown.
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D

Friend Class dlgLinks

    ''' <summary>
    ''' Preference section under which every setting of this window is read and saved.
    ''' </summary>
    Private _thisKey As String = "dlgLinks"
    Private _isClosing As Boolean = False   ' used to NOT draw gradient when closing
    Private _isLoaded As Boolean = False
    ''' <summary>
    ''' Table returned by ReadLinksTable; it is the source for the list and for every lookup, and it
    ''' is Nothing until LoadLinks runs and again after the form closes.
    ''' </summary>
    Private _linkTbl As DataTable = Nothing
    ''' <summary>
    ''' Name of the link to reselect after a reload; an empty value means there is no selection to
    ''' restore.
    ''' </summary>
    Private _lastLink As String = ""

    Private _backcolorDark As Color = gApp.AppDefaultBackcolor
    Private _backcolorLight As Color = Color.White

    ''' <summary>
    ''' Manual start position lets ReadSettings place the window from saved coordinates; errors here
    ''' are logged with the True flag, unlike most handlers below.
    ''' </summary>
    Friend Sub ShowLinkLocker()
        Try
            _isClosing = False
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
            Me.StartPosition = FormStartPosition.Manual

            ReadSettings()

            Me.BringToFront()
            Me.Visible = True

        Catch ex As Exception
            WriteToLog(ex, True, "")

        End Try
    End Sub

    Private Sub ReadSettings()
        Dim sVal As String = ""
        Dim iIdx As Integer = 0

        Try
            ' Stored as "1" or "0"; an empty value means nothing was ever saved, and that case
            ' floats on top.
            sVal = UserPrefRead(_thisKey, "FloatOnTop", False)
            If sVal.Length = 0 Then sVal = "1"                              ' default : do float
            Me.TopMost = (sVal = "1")

            '*******************************
            ' form placement
            '*******************************
            sVal = UserPrefRead(_thisKey, "Location", False)
            ' Format is Top|Left|Height|Width, so "120|300|400|250" gives Top 120, Left 300,
            ' Height 400 and Width 250; a non-numeric part keeps the current value, and a count
            ' other than four ignores the whole entry.
            If sVal.Length > 0 Then
                Dim locationData() As String = sVal.Split("|"c)

                If locationData.Length = 4 Then
                    If IsNumeric(locationData(0)) Then Me.Top = CInt(locationData(0))
                    If IsNumeric(locationData(1)) Then Me.Left = CInt(locationData(1))
                    If IsNumeric(locationData(2)) Then Me.Height = CInt(locationData(2))
                    If IsNumeric(locationData(3)) Then Me.Width = CInt(locationData(3))

                End If
                locationData = Nothing

            Else
                ' With no saved placement the window opens at its minimum size, centred on its
                ' parent.
                Me.Size = Me.MinimumSize
                Me.CenterToParent()

            End If

            ' button text
            If Me.TopMost Then btnPin.Text = "Unpin" Else btnPin.Text = "Pin"

            ' Must be read before LoadLinks, which uses it to reselect the item.
            _lastLink = UserPrefRead(_thisKey, "LastSelectedLink", False)

            LoadLinks()

        Catch ex As Exception
            WriteToLog(ex, False, "")

        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds the list from a freshly read table. Sorted is set before adding so items appear in
    ''' alphabetical order; empty names are skipped and duplicate names are added once, so two rows
    ''' sharing a Link_Name show as a single entry.
    ''' </summary>
    Friend Sub LoadLinks()
        Dim i As Integer = 0

        Try
            With lstLinks
                .Items.Clear()
                .Sorted = True

                _linkTbl = ReadLinksTable()
                If _linkTbl IsNot Nothing Then
                    If _linkTbl.Rows.Count > 0 Then
                        For i = 0 To _linkTbl.Rows.Count - 1
                            Dim s As String = _linkTbl.Rows(i)("Link_Name").ToString
                            If s.Length > 0 Then
                                If Not .Items.Contains(s) Then
                                    .Items.Add(s)
                                End If
                            End If
                        Next
                    End If
                End If

                ' If the remembered name is no longer in the list it is cleared, so nothing is
                ' selected.
                If .Items.Count > 0 Then
                    If _lastLink.Length > 0 Then
                        If .Items.Contains(_lastLink) Then
                            .SelectedItem = _lastLink
                            ' Scrolls so the restored selection is the first visible row.
                            .TopIndex = .SelectedIndex
                        Else
                            _lastLink = ""
                        End If
                    End If
                End If
            End With

            ' Reset on every load; a login name is shown again only after a mouse-up on the list.
            lblLoginName.Text = "No Login Name"

        Catch ex As Exception
            WriteToLog(ex, False, "")

        End Try

    End Sub

    Private Sub SaveSettings()
        Dim sVal As String = ""
        Dim iIdx As Integer = 0

        Try
            ' Same pipe-separated Top|Left|Height|Width order that ReadSettings parses.
            sVal = Me.Top.ToString & "|" & _
                Me.Left.ToString & "|" & _
                Me.Height.ToString & "|" & _
                Me.Width.ToString
            ' Skipped while minimized so minimized coordinates do not replace the last saved
            ' placement.
            If Me.WindowState <> FormWindowState.Minimized Then UserPrefSave(_thisKey, "Location", sVal, False)

            sVal = "0"
            If Me.TopMost Then sVal = "1"
            UserPrefSave(_thisKey, "FloatOnTop", sVal, False)

            ' An empty name is not written, so the previously stored value stays in place.
            If _lastLink.Length > 0 Then
                UserPrefSave(_thisKey, "LastSelectedLink", _lastLink, False)
            End If

        Catch ex As Exception
            WriteToLog(ex, False, "")

        End Try
    End Sub

    '################################################################################
    ' Form, Control Processing
    '################################################################################
    Private Sub dlgLinks_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Any failure while saving is ignored so the close still goes ahead.
        On Error Resume Next

        _isLoaded = False
        ' Set before saving and clearing so paints and resizes during teardown skip drawing.
        _isClosing = True

        SaveSettings()

        _linkTbl = Nothing
        lstLinks.Items.Clear()

    End Sub

    Private Sub btnNew_Click(sender As System.Object, e As System.EventArgs) Handles btnNew.Click
        ' TopMost is saved and turned off while the editor is open so this floating window does
        ' not cover it; Finally restores it even when an error occurs.
        Dim bActive As Boolean = Me.TopMost

        Try
            Me.TopMost = False

            Dim sVal As String = ""
            Dim sKey As String = ""
            Dim bIsNew As Boolean = True
            ' Empty key with the new flag; a non-empty return is used as the name to select after
            ' reloading, and an empty return means nothing to reload.
            sVal = AddEditRecord(sKey, bIsNew, False, "")

            If sVal.Length > 0 Then
                _lastLink = sVal
                LoadLinks()
            End If

        Catch ex As Exception
            WriteToLog(ex, True, "")

        Finally
            Me.TopMost = bActive

        End Try

    End Sub

    Private Sub btnEdit_Click(sender As System.Object, e As System.EventArgs) Handles btnEdit.Click
        Dim bActive As Boolean = Me.TopMost

        Try
            Me.TopMost = False

            With lstLinks
                If .SelectedIndex > -1 Then
                    Dim sVal As String = .SelectedItem.ToString
                    ' The key is looked up in _linkTbl from the displayed name.
                    Dim sKey As String = LinkKeyByName(sVal)
                    Dim bIsNew As Boolean = False
                    sVal = AddEditRecord(sKey, bIsNew, False, "")

                    If sVal.Length > 0 Then
                        _lastLink = sVal
                        LoadLinks()
                    End If
                End If
            End With

        Catch ex As Exception
            WriteToLog(ex, True, "")

        Finally
            Me.TopMost = bActive

        End Try

    End Sub

    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        RemoveLinkFromList()

    End Sub

    ''' <summary>
    ''' When no key is found for the name, a filter on FLD_RECORDID is passed instead, with single
    ''' quotes doubled for a SQL string literal (O'Neil becomes O''Neil). The third argument marks a
    ''' delete, and only a result of "DELETED" counts as success.
    ''' </summary>
    Private Sub RemoveLinkFromList()
        Dim iSelected As Integer = 0

        Try
            With lstLinks
                iSelected = .SelectedIndex
                If iSelected > -1 Then
                    Dim sKey As String = .SelectedItem.ToString
                    Dim sVal As String = LinkKeyByName(sKey)
                    Dim sResult As String = ""
                    Dim sXtra As String = ""

                    If sVal.Length = 0 Then
                        sXtra = FLD_RECORDID & " = '" & sKey.Replace("'", "''") & "'"
                    End If
                    sResult = AddEditRecord(sVal, False, True, sXtra)

                    If sResult = "DELETED" Then
                        _lastLink = ""
                        ' Selection moves to the item above: deleting index 3 of 5 selects the
                        ' item at index 2, while deleting index 0 leaves nothing selected. Both
                        ' operands of And are evaluated, which is harmless here.
                        If iSelected > 0 And .Items.Count > 1 Then
                            _lastLink = CStr(.Items(iSelected - 1))
                        End If

                        .Items.Remove(sKey)
                        .Refresh()
                    End If

                    ' Reloaded whatever the result, so the list matches the table again.
                    LoadLinks()
                End If
            End With

        Catch ex As Exception
            WriteToLog(ex, True, "")

        End Try

    End Sub

    ''' <summary>
    ''' Scans _linkTbl comparing the FLD_RECORDID column text with the given name and returns
    ''' FLD_KEYID from the first match, or "" when there is no table, no match or an error.
    ''' </summary>
    Private Function LinkKeyByName(linkName As String) As String
        Dim sReturn As String = ""
        Dim i As Integer = 0

        Try
            If _linkTbl IsNot Nothing Then
                For i = 0 To _linkTbl.Rows.Count - 1
                    If _linkTbl.Rows(i)(FLD_RECORDID).ToString = linkName Then
                        sReturn = _linkTbl.Rows(i)(FLD_KEYID).ToString
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            sReturn = ""

        End Try

        Return sReturn
    End Function

    ''' <summary>
    ''' Updates the login label from the selected row on any button; the right button also opens the
    ''' context menu at the click point, relative to the list.
    ''' </summary>
    Private Sub lstLinks_MouseUp(ByVal sender As Object, _
                    ByVal e As System.Windows.Forms.MouseEventArgs) _
                    Handles lstLinks.MouseUp
        Dim sLinkName As String = ""
        Dim sLinkURL As String = ""
        Dim sLinkUser As String = ""
        Dim sLinkPwd As String = ""

        Try
            If SelectedLinkInfo(sLinkName, sLinkURL, sLinkUser, sLinkPwd) Then
                If sLinkUser.Length > 0 Then
                    lblLoginName.Text = "Login Name: " & sLinkUser
                Else
                    lblLoginName.Text = "No Login Name"
                End If
            End If

            ' right click CONTEXT menu
            ' *************************************************************
            If e.Button = Windows.Forms.MouseButtons.Right Then
                mnuList.Show(lstLinks, e.Location.X, e.Location.Y)
            End If

        Catch ex As Exception
            WriteToLog(ex, False, "")

        End Try

    End Sub

    Private Sub miCopyName_Click(sender As System.Object, e As System.EventArgs) Handles miCopyName.Click
        mnuList.Close()
        CopyItemToClipboard(True)
    End Sub

    Private Sub miCopyPwd_Click(sender As System.Object, e As System.EventArgs) Handles miCopyPwd.Click
        mnuList.Close()
        CopyItemToClipboard(False)
    End Sub

    ''' <summary>
    ''' True copies the login name and False the decrypted password; nothing is copied when the
    ''' value is empty, and a beep confirms each copy.
    ''' </summary>
    Private Sub CopyItemToClipboard(copyLinkName As Boolean)
        Dim sLinkName As String = ""
        Dim sLinkURL As String = ""
        Dim sLinkUser As String = ""
        Dim sLinkPwd As String = ""

        Try
            If SelectedLinkInfo(sLinkName, sLinkURL, sLinkUser, sLinkPwd) Then
                If copyLinkName Then
                    If sLinkUser.Length > 0 Then
                        Clipboard.SetText(sLinkUser)
                        Beep()
                    End If

                Else
                    If sLinkPwd.Length > 0 Then
                        Clipboard.SetText(sLinkPwd)
                        Beep()
                    End If

                End If
            End If

        Catch ex As Exception
            WriteToLog(ex, False, "")

        End Try

    End Sub

    ''' <summary>
    ''' Acts only when the matching row has a URL; the password goes to the clipboard before the
    ''' site opens so it can be pasted there. Errors report a fixed message rather than exception
    ''' details.
    ''' </summary>
    Private Sub lstLinks_DoubleClick(sender As Object, e As EventArgs) Handles lstLinks.DoubleClick
        Dim sLinkName As String = ""
        Dim sLinkURL As String = ""
        Dim sLinkUser As String = ""
        Dim sLinkPwd As String = ""

        Try
            If SelectedLinkInfo(sLinkName, sLinkURL, sLinkUser, sLinkPwd) Then

                If sLinkURL.Length > 0 Then
                    If sLinkUser.Length > 0 Then
                        lblLoginName.Text = "Login Name: " & sLinkUser
                    End If

                    If sLinkPwd.Length > 0 Then
                        Clipboard.SetText(sLinkPwd)
                    End If

                    OpenWebSite(sLinkURL)

                End If
            End If

        Catch ex As Exception
            WriteErrorLog("Unable to open Website", "Unknown Error", True)

        End Try

    End Sub

    ''' <summary>
    ''' Fills the ByRef outputs from the row whose FLD_RECORDID text equals the selected item and
    ''' returns True only when such a row is found; otherwise the URL, login and password outputs
    ''' keep their incoming values.
    ''' </summary>
    Private Function SelectedLinkInfo(ByRef linkName As String, ByRef linkURL As String, ByRef linkLogin As String, ByRef linkPwd As String) As Boolean
        Dim bReturn As Boolean = False
        Dim i As Integer = 0

        Try
            If lstLinks.SelectedIndex > -1 Then
                linkName = lstLinks.SelectedItem.ToString

                If _linkTbl IsNot Nothing Then
                    For i = 0 To _linkTbl.Rows.Count - 1
                        If _linkTbl.Rows(i)(FLD_RECORDID).ToString = linkName Then
                            linkURL = _linkTbl.Rows(i)("Link_URL").ToString
                            linkLogin = _linkTbl.Rows(i)("Link_Login_Name").ToString
                            linkPwd = _linkTbl.Rows(i)("Link_Login_Password").ToString

                            ' Decrypted only when non-empty, so a blank password stays blank.
                            If linkPwd.Length > 0 Then
                                linkPwd = UnencryptText(linkPwd)
                            End If

                            bReturn = True
                            Exit For
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            WriteErrorLog("Unable to read Link Information", "Unknown Error", False)
            bReturn = False

        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' Toggles TopMost and saves the preference at once, independent of SaveSettings on close.
    ''' </summary>
    Private Sub btnPin_Click(sender As System.Object, e As System.EventArgs) Handles btnPin.Click
        Dim bPin As Boolean = Me.TopMost
        Dim sToPref As String = "0"

        Try
            bPin = Not bPin
            Me.TopMost = bPin
            If bPin Then sToPref = "1"
            UserPrefSave(_thisKey, "FloatOnTop", sToPref, False)

            If Me.TopMost Then btnPin.Text = "Unpin" Else btnPin.Text = "Pin"

        Catch ex As Exception
            WriteToLog(ex, False, "")

        End Try

    End Sub

    ''' <summary>
    ''' Horizontal gradient from _backcolorDark at x 0 to white at the form's width, filling the
    ''' client area; the brush is disposed after each paint.
    ''' </summary>
    Private Sub PaintBackground(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        ' ##################################################################
        ' If this ever errors, it will blow out at startup and render the
        ' application inoperable.  Leave "Resume Next" in place.
        ' ##################################################################
        On Error Resume Next

        If Not _isClosing Then
            Dim g As Graphics = e.Graphics
            Dim b As New LinearGradientBrush(New Point(0, 0), _
                                             New Point(Me.Width, 0), _
                                             _backcolorDark, _
                                             _backcolorLight)
            g.FillRectangle(b, Me.ClientRectangle)
            b.Dispose()
        End If

    End Sub

    Private Sub Me_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize

        ' ##################################################################
        ' If this ever errors, it will blow out at startup and render the
        ' application inoperable.  Leave "Resume Next" in place.
        ' ##################################################################
        On Error Resume Next

        ' Forces a full repaint so the gradient is redrawn across the new width instead of only
        ' the newly exposed area.
        If Not _isClosing Then
            Me.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Closes only when ValidateInput allows it; the Closing handler then saves the settings.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            If ValidateInput() Then
                _isClosing = True
                Me.Close()
            End If

        Catch ex As Exception
            WriteToLog(ex, True, "")

        End Try
    End Sub

    ''' <summary>
    ''' Gate for btnClose; a False result, including one from a caught exception, keeps the window
    ''' open.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        Dim bReturn As Boolean = False

        Try
            bReturn = True

        Catch ex As Exception
            bReturn = False
            WriteToLog(ex, False, "")

        End Try

        Return bReturn
    End Function

End Class
