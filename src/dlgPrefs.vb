' Lets the user view and change application preferences in a modal dialog, and run data-folder
' tasks from it. ShowPreferences loads stored values into the controls through ReadSettings, shows
' the form, and calls SaveSettings only when the dialog ends with OK. The database, move, zip,
' cleanup and web-link controls act at once rather than waiting for OK. The flag _isLoaded keeps
' the link checkbox handler from reacting while code sets that box itself. The flag _isClosing
' stops the gradient background from being painted once a close result has been chosen.
Imports System.Drawing.Drawing2D
Imports System.IO

Friend Class dlgPrefs
    ''' <summary>
    ''' Set when OK passes validation or Cancel is pressed; from then on, painting and resizing skip
    ''' their drawing.
    ''' </summary>
    Private _isClosing As Boolean = False
    ''' <summary>
    ''' False while ReadSettings runs and while code assigns chkLinks.Checked, so
    ''' chkLinks_CheckedChanged reacts only to clicks by the user.
    ''' </summary>
    Private _isLoaded As Boolean = False
    Private _linksProtected As Boolean = False
    ''' <summary>
    ''' Preference section for most of these settings; the Outlook flag is read and written under
    ''' its own section.
    ''' </summary>
    Private _sectionKey As String = "MainFormPrefs"
    ''' <summary>
    ''' Left colour of the background gradient. It starts as the application default and changes
    ''' only when the user clicks a colour in lstColor.
    ''' </summary>
    Private _backcolorDark As Color = gApp.AppDefaultBackcolor
    Private _backcolorLight As Color = Color.White


    ''' <summary>
    ''' Returns True when the dialog ends with OK and the save step is reached. An exception raised
    ''' before that is logged, and the function returns False.
    ''' </summary>
    Friend Function ShowPreferences() As Boolean
        Dim RV As Boolean = False

        Try
            ' Settings are loaded before _isLoaded is set, so filling chkLinks does not start a
            ' password prompt.
            ReadSettings()
            _isLoaded = True
            If Me.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' Save changes.
                SaveSettings()
                RV = True
            End If

        Catch ex As Exception
            RV = False
            gUtils.WriteToLog(ex, True, "")
        End Try
        Return RV
    End Function


#Region " CONTROL EVENTS "


    Private Sub btnProjectName_Click(sender As Object, e As EventArgs) Handles btnProjectName.Click

        txtProjectName.Text = gApp.CreateProjectName(True)

    End Sub


    Private Sub ReadSettings()
        Dim SettingResult As String = ""

        Try
            ' An empty value means the setting was never saved, and then Outlook support is
            ' enabled if Outlook is running. Any stored value other than "1" leaves the box
            ' unchecked.
            SettingResult = gUtils.UserPrefRead("OutlookPrefs", "OutlookSupported", False)

            If (SettingResult.Length = 0) Then
                If gOutlook.IsOutlookRunning() Then
                    SettingResult = "1"
                End If
            End If

            chkOutlook.Checked = (SettingResult = "1")

            txtProjectName.Text = gApp.CreateProjectName(False)

            ' The theme is stored as an ARGB integer in text. When it is missing, LightSteelBlue's
            ' value is used, then turned into a display name for the list. A non-numeric value
            ' makes CInt throw, which skips the rest of this method.
            SettingResult = gUtils.UserPrefRead(_sectionKey, "ColorTheme", False)
            If SettingResult.Length = 0 Then
                SettingResult = Color.LightSteelBlue.ToArgb.ToString
            End If

            SettingResult = gUtils.PreferredColorText(CInt(SettingResult))
            With lstColor
                .Items.Clear()
                ' The list is sorted, but the saved entry is chosen by its text, not its index, so
                ' the order does not affect which entry is selected.
                .Sorted = True
                Dim arr() As String = gUtils.PreferredColors.Split("|"c)
                For Each sItem As String In arr
                    .Items.Add(sItem)
                Next
                ' When the stored name is not in the list, nothing is selected, and SaveSettings
                ' then leaves the stored theme unchanged.
                If .Items.Contains(SettingResult) Then
                    .SelectedItem = SettingResult
                End If
            End With

            txtCurrentPath.Text = gData.CurrentDatabase
            SettingResult = gUtils.UserPrefRead(_sectionKey, "ZipAddDate", False)
            chkZip.Checked = (SettingResult = "1")

            SettingResult = gUtils.UserPrefRead(_sectionKey, "CopyClipboardItems", False)
            ' Clipboard copying is on by default when never saved, while the zip date suffix is
            ' off by default.
            If (SettingResult.Length = 0) Then SettingResult = "1"
            chkCopy1.Checked = (SettingResult = "1")

            ' Link protection comes from gApp rather than the preference store. SaveSettings does
            ' not write it, because the checkbox handler applies each change immediately.
            chkLinks.Checked = gApp.WebLinksProtected

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub SaveSettings()
        Dim SettingResult As String = ""
        Dim IntResult As Integer

        Try

            ' An empty name is never saved; on the OK path, ValidateInput has already refused an
            ' empty name.
            SettingResult = txtProjectName.Text
            If SettingResult.Length > 0 Then
                gSettings.SaveSystemSetting("Application Project Title", SettingResult)
            End If

            ' With no colour selected the stored theme stays as it is.
            If lstColor.SelectedItem IsNot Nothing Then
                SettingResult = lstColor.SelectedItem.ToString
                IntResult = gUtils.PreferredColorValue(SettingResult)
                gUtils.UserPrefSave(_sectionKey, "ColorTheme", IntResult.ToString, False)
            End If

            ' Checkboxes are stored as "1" or "0", which matches the = "1" tests in ReadSettings.
            SettingResult = "0"
            If chkOutlook.Checked Then SettingResult = "1"
            gUtils.UserPrefSave("OutlookPrefs", "OutlookSupported", SettingResult, False)

            SettingResult = "0"
            If chkZip.Checked Then SettingResult = "1"
            gUtils.UserPrefSave(_sectionKey, "ZipAddDate", SettingResult, False)

            SettingResult = "0"
            If chkCopy1.Checked Then SettingResult = "1"
            gUtils.UserPrefSave(_sectionKey, "CopyClipboardItems", SettingResult, False)

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub lstColor_MouseUp(sender As Object, e As MouseEventArgs) Handles lstColor.MouseUp
        On Error Resume Next

        Dim lb As ListBox = Me.lstColor

        ' Only the dialog's preview colour changes here; the chosen theme is written by
        ' SaveSettings after OK.
        If lb.SelectedIndex > -1 Then
            Dim SelectText As String = lb.SelectedItem.ToString
            Dim SelectValue As Integer = gUtils.PreferredColorValue(SelectText)

            _backcolorDark = Color.FromArgb(SelectValue)

            Me.Refresh()

        End If

    End Sub

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click

        Me.OpenOrCreateDatabase(False)

    End Sub

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click

        Me.OpenOrCreateDatabase(True)

    End Sub

    ''' <summary>
    ''' gData.OpenOrCreateDatabase returns the chosen path, or an empty string when nothing is
    ''' chosen. After the application restarts on the new database, the path and project-name boxes
    ''' are refreshed from it.
    ''' </summary>
    Friend Sub OpenOrCreateDatabase(ByVal isNewDatabase As Boolean)
        Dim sFile As String = gData.OpenOrCreateDatabase(isNewDatabase)

        Try
            If sFile.Length > 0 Then
                ' A database was selected by the user.
                gData.CurrentDatabase = sFile
                ' Restart the application.
                gApp.RestartApplication(isNewDatabase)
                txtCurrentPath.Text = gData.CurrentDatabase
                txtProjectName.Text = gApp.CreateProjectName(False)
            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub btnMove_Click(sender As Object, e As EventArgs) Handles btnMove.Click

        Dim path1 As String = gData.CurrentDatabase    ' ~/path/projects.bdf
        Dim file1 As String = Path.GetFileName(path1)  ' projects.bdf
        Dim path2 As String = ""

        Try
            path1 = Path.GetDirectoryName(path1)  ' ~/path/
            ' A trailing backslash is added so the folder compares equal to the selected folder in
            ' the case-insensitive test below. Choosing the same folder does nothing.
            If Not path1.EndsWith("\") Then path1 &= "\"
            path2 = gUtils.ShowOpenFolder("Select Where to Move My Data", path1)
            If path2.Length > 0 Then

                If path2.ToLower <> path1.ToLower Then
                    ' Now try to move the files to the new path as selected.
                    If gUtils.CopyDirectory(path1, path2) Then

                        ' Begin using files from the new path.
                        gData.CurrentDatabase = path2 & file1

                        ' The old folder is deleted only when the database file exists at its new
                        ' place. If it does not, the stored document paths are not rewritten and
                        ' the old folder is kept.
                        If File.Exists(path2 & file1) Then
                            ' Documents stored in the old folder now point at their copies,
                            ' before the tree reads them.
                            gProjectListItems.MoveDocumentPaths(gData.CreateConnectionString(path2 & file1), path1, path2)
                            ' Document paths are rewritten in the new database before the restart,
                            ' so the reloaded application reads the new locations.
                            gApp.RestartApplication(False)

                            ' Only after reporting success on the new path, we delete the old path. 
                            txtCurrentPath.Text = path2 & file1
                            gUtils.DeleteFolder(path1)

                        End If

                    End If
                End If

            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

    End Sub


    ''' <summary>
    ''' Zips the whole folder holding the current database into a file the user picks, with an
    ''' optional date suffix.
    ''' </summary>
    Private Sub btnZip_Click(sender As Object, e As EventArgs) Handles btnZip.Click

        Try

            Dim msg As String = "Do you want to zip-up all of your FileJacket data and save it (as a backup?) in another location?"
            Dim dd As DialogResult = MessageBox.Show(msg, "Zip This Data Folder?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If dd = System.Windows.Forms.DialogResult.Yes Then
                Dim path1 As String = gData.CurrentDatabase      ' ~/path/projects.bdf
                Dim file1 As String = Path.GetFileNameWithoutExtension(path1)
                path1 = Path.GetDirectoryName(path1) & "\"    ' ~/path/

                Dim zip2 As String = gUtils.ShowSaveDialog("Save Zip File As...", "zip", "", file1, True, "zip")
                If zip2.Length > 0 Then

                    If Me.chkZip.Checked Then
                        ' The suffix is "_" plus the year, the two-digit month and the two-digit
                        ' day; month 3 and day 7 give "0307", so backup.zip becomes
                        ' backup_<year>0307.zip.
                        Dim extra As String = "_" & DateTime.Today.Year.ToString & "_" & DateTime.Today.Month.ToString.PadLeft(2, "0"c) & DateTime.Today.Day.ToString.PadLeft(2, "0"c)
                        ' Replace is case-sensitive and affects every ".zip" in the path, so a
                        ' name ending in ".ZIP" gets no suffix.
                        zip2 = zip2.Replace(".zip", extra & ".zip")
                    End If

                    ' Zips the whole folder that holds the database, not only the database file.
                    ' An existing file of that name is replaced, as the save dialog asked.
                    If System.IO.File.Exists(zip2) Then System.IO.File.Delete(zip2)
                    System.IO.Compression.ZipFile.CreateFromDirectory(path1, zip2)
                    Dim msg2 As String = ""
                    ' Success is judged only by whether the zip file exists afterwards.
                    If System.IO.File.Exists(zip2) Then
                        msg2 = "The backup file called " & zip2 & " was successfully saved."
                    Else
                        msg2 = "The backup file called " & zip2 & " FAILED!  Unknown Error!"
                    End If
                    MessageBox.Show(msg2, "Done!", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

    End Sub

    ''' <summary>
    ''' After the cleanup the dialog closes without a DialogResult. For a modal form this counts as
    ''' Cancel, so ShowPreferences saves nothing from this session.
    ''' </summary>
    Private Sub btnCleanup_Click(sender As Object, e As EventArgs) Handles btnCleanup.Click
        Dim msg As String = "This utility will remove all files that were added from Outlook or from the Windows Clipboard, that are no longer linked to any project." & vbCrLf & vbCrLf &
            "Do you want to continue?"
        Dim result As DialogResult = MessageBox.Show(msg, "Cleanup Orphan Outlook & Clipboard Files?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If result = System.Windows.Forms.DialogResult.Yes Then
            ' Go ahead with cleanup of all Physical data on the disk.
            gApp.CleanupOrphanFiles()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Unchecking turns protection off at once. Checking asks for a password, and the result
    ''' decides whether the box stays checked; _isLoaded is cleared meanwhile so that assignment
    ''' does not re-enter this handler.
    ''' </summary>
    Private Sub chkLinks_CheckedChanged(sender As Object, e As EventArgs) Handles chkLinks.CheckedChanged
        If _isLoaded Then
            gApp.WebLinksProtected = chkLinks.Checked
            If chkLinks.Checked Then
                _isLoaded = False
                chkLinks.Checked = gApp.UpdateWebLinksPassword(False)
                _isLoaded = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Changes the link password; the outcome sets the checkbox with the handler suppressed.
    ''' </summary>
    Private Sub btnLinkPwd_Click(sender As Object, e As EventArgs) Handles btnLinkPwd.Click
        _isLoaded = False
        chkLinks.Checked = gApp.UpdateWebLinksPassword(True)
        _isLoaded = True
    End Sub


#End Region

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        TryOKClick()
    End Sub
    Private Sub TryOKClick()

        Try
            ' When validation fails, DialogResult is not set, so the dialog stays open for
            ' correction.
            If ValidateInput() Then
                _isClosing = True
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

    End Sub


    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        On Error Resume Next
        _isClosing = True
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Only checks that the project name is not empty. On failure, focus moves to the name box and
    ''' Exit Function returns the initial False.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        Dim RV As Boolean = False

        Try
            If txtProjectName.Text.Length = 0 Then
                MessageBox.Show("Please enter the Project Name or click the 'Reset' button.", "No Name", MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtProjectName.Select()
                Exit Function
            End If

            RV = True

        Catch ex As Exception
            RV = False
            gUtils.WriteErrorLog("ValidateInput" & vbCrLf & ex.Message, ex.ToString, False)
        End Try

        Return RV
    End Function

#Region " BACKGROUND GRADIENT PAINT "

    Private Sub PaintBackground(sender As Object, e As PaintEventArgs) Handles Me.Paint
        On Error Resume Next
        If Not _isClosing Then
            Dim G As Graphics = e.Graphics
            ' The horizontal gradient runs from the theme colour at the left edge to white at the
            ' form's width. A new brush is made and disposed on each paint.
            Dim lgBrush As LinearGradientBrush = New LinearGradientBrush(New Point(0, 0), New Point(Me.Width, 0), _backcolorDark, _backcolorLight)
            G.FillRectangle(lgBrush, Me.ClientRectangle)
            lgBrush.Dispose()
        End If
    End Sub

    Private Sub Me_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        On Error Resume Next
        If Not _isClosing Then
            ' The gradient depends on the width, so the whole form is repainted, not only the
            ' newly exposed area.
            Me.Refresh()
        End If
    End Sub

#End Region


End Class
