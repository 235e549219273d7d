''' <summary>
''' Main window that restores its saved size and place, applies license state and user preferences,
''' and passes the current database to the shared gTreeview module for display. Load checks the .NET
''' version and then calls OpenPage. OpenPage hides the form, applies the license, position and
''' preferences, sets up the treeview unless the license is expired, marks the form loaded and calls
''' ShowCurrentPath. The _isloaded flag gates the treeview steps in ReadPreferences and
''' ShowCurrentPath, so those steps run only after OpenPage sets it. Closing shuts down the
''' treeview, link locker and timeclock, saves the window geometry and closes the application.
''' </summary>
Friend Class fMain
	''' <summary>
	''' Set True by OpenPage after treeview setup; until then ReadPreferences and ShowCurrentPath
	''' skip their gTreeview calls.
	''' </summary>
	Friend _isloaded As Boolean = False
    Private _isClosing As Boolean = False
    ''' <summary>
    ''' Treeview title, replaced from the system setting or the database file name.
    ''' </summary>
    Private _baseTitle As String = "My Projects"

    ''' <summary>
    ''' Preference section holding the window location and the color theme.
    ''' </summary>
    Friend _sectionKey As String = "MainFormPrefs"

    ''' <summary>
    ''' Copies of gData's current database and connection string, refreshed in OpenPage,
    ''' ShowCurrentPath and ReadPreferences, and handed to gTreeview.
    ''' </summary>
    Friend _curDatabase As String = ""
    Friend _curConnString As String = ""

    ''' <summary>
    ''' Set from gLicense in RegisterLicenseShowMenu; when True, OpenPage skips treeview setup and
    ''' four toolbar icons are disabled.
    ''' </summary>
    Private _licenseExpired As Boolean = False

    ''' <summary>
    ''' Left and right colors of the toolbar gradient; the dark one follows the ColorTheme
    ''' preference.
    ''' </summary>
    Private _backcolorDark As Color = gApp.AppDefaultBackcolor
    Private _backcolorLight As Color = Color.White

    Private Sub fMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'perform startup operations

        On Error Resume Next

        ' If the version check fails, the form closes without OpenPage; otherwise On Error Resume
        ' Next lets each setup line be skipped on failure while the rest still run.
        If gUtils.ValidateDotNetVersion Then

            Me.DoubleBuffered = True
            Me.ShowIcon = True
            Me.ShowInTaskbar = True
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
            ' Manual placement lets LocateMe apply saved coordinates; LocateMe switches to
            ' CenterScreen when none are saved.
            Me.StartPosition = FormStartPosition.Manual
            Me.Text = ""

            ' Toolbar width plus 2 pixels, e.g. a 60-pixel toolbar gives 62.
            gApp.CtrlFormLeft = pnlToolbar.Width + 2
            Me.OpenPage()

        Else
            Me.Close()
        End If

    End Sub

    Friend Sub OpenPage()

        Try

            Me.Hide()

            If gApp.ApplicationOpen Then
                _curDatabase = gData.CurrentDatabase
                _curConnString = gData.CurrentConnectionString
            End If

            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
            ' Must run before the _licenseExpired test below, since it sets that flag.
            Me.RegisterLicenseShowMenu()

            LocateMe()
            ' Runs while _isloaded is still False, so on this pass it sets only icon visibility,
            ' the color theme and the database fields.
            Me.ReadPreferences()

            If Not _licenseExpired Then
                gTreeview.InitializeTreeviewControl(Me, "Project_Name", "Document_Category", "Document_Name", "Description", "Document_Type", "Document_Path", _baseTitle, gApp.TBL_BaseTable, "Project_Name", gApp.TBL_ItemTable)
            End If

            ' Set before ShowCurrentPath so its title and reload step runs.
            _isloaded = True

            ShowCurrentPath(_curDatabase)
            Me.BringToFront()

            Me.Show()

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try
    End Sub

    Private Sub LocateMe()

        Try

            ' Stored as width|height|top|left, e.g. "800|600|40|100". A value without exactly four
            ' parts is ignored; a non-numeric part makes CInt throw, which is logged, and the
            ' parts already applied remain.
            Dim s As String = gUtils.UserPrefRead(_sectionKey, "MainFormLocation", False)
            If s.Length > 0 Then
                Dim arr() As String
                arr = s.Split("|"c)
                If arr.Length = 4 Then
                    Me.Width = CInt(arr(0))
                    Me.Height = CInt(arr(1))
                    Me.Top = CInt(arr(2))
                    Me.Left = CInt(arr(3))
                End If
                arr = Nothing
            Else
                Me.StartPosition = FormStartPosition.CenterScreen
            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub LocateMeSave()

        On Error Resume Next

        ' A minimized window's size and place are not kept, so the next start is not off screen.
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        Dim s As String = Me.Width.ToString & "|" & Me.Height.ToString & "|" & Me.Top.ToString & "|" & Me.Left.ToString
        gUtils.UserPrefSave(_sectionKey, "MainFormLocation", s, False)

    End Sub

    Friend Sub ShowCurrentPath(ByVal currentPath As String)

        On Error Resume Next

        ' The label shows the passed path, but the title and treeview below use gData's current
        ' database.
        _curDatabase = gData.CurrentDatabase
        _curConnString = gData.CurrentConnectionString

        If currentPath.Length > 0 Then
            ' TrimEnd removes every trailing backslash, so "D:\Data\\" shows as "D:\Data".
            If currentPath.EndsWith("\") Then
                currentPath = currentPath.TrimEnd("\"c)
            End If
            lblDB.Text = currentPath
        Else
            lblDB.Text = "No Database Connection"
        End If

        If (_isloaded And currentPath.Length > 0) Then
            ' The title comes from the system setting, or else from the database file name;
            ' underscores become spaces, so "Client_Jobs.bdf" gives "Client Jobs".
            Dim s As String = gSettings.ReadSystemSetting("Application Project Title")
            If s.Length = 0 Then
                s = System.IO.Path.GetFileNameWithoutExtension(_curDatabase)
            End If
            If s.Length > 0 Then
                _baseTitle = s.Replace("_", " ")
                gTreeview.SetTitle(_baseTitle)
            End If

            ' Switching to a different database clears the treeview's remembered last base and
            ' item names before the reload; the same database keeps them.
            Dim isnewset As Boolean = (gTreeview._curDatabase <> _curDatabase)
            If isnewset Then
                gTreeview._lastBaseName = ""
                gTreeview._lastItemName = ""
            End If


            gTreeview._curDatabase = _curDatabase
            gTreeview._curConnString = _curConnString
            gTreeview.LoadData("", True)

        End If

    End Sub

    Private Sub fMain_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        On Error Resume Next

        ' Closing steps run in this order with ApplicationClose last; On Error Resume Next keeps
        ' one failing step from stopping the rest.
        gTreeview.CloseTreeviewControl(Me)
        gLinks.CloseLinkLocker()
        gTimeclock.CloseTimeclock()

        LocateMeSave()
        gApp.ApplicationClose()

    End Sub

    Friend Sub RegisterLicenseShowMenu()

        ' The Register item shows for trial or expired licenses.
        Dim bolShow As Boolean = (gLicense.IsTrialVersion Or gLicense.IsExpiredVersion)
        _licenseExpired = gLicense.IsExpiredVersion

        Try
            Me.miSupportRegister.Visible = bolShow

            Dim title As String = gUtils.VersionBuild(True)
            ' Trial is tested first, so a license that is both trial and expired is titled TRIAL.
            If gLicense.IsTrialVersion Then
                title &= " (TRIAL)"
            ElseIf _licenseExpired Then
                title &= " (EXPIRED)"
            End If

            Me.Text = My.Application.Info.AssemblyName & " " & title

            ' Nothing in this method re-enables these icons, so registering during a session
            ' leaves them disabled.
            If _licenseExpired Then
                Me.picPrefs.Enabled = False
                Me.picOutlook.Enabled = False
                Me.picMailbox.Enabled = False
                Me.picTimeclock.Enabled = False
            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub lblDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDB.Click

        Dim path As String = gData.CurrentDatabase
        ' No database gives no folder, and a root folder has no parent (Nothing).
        Dim fpath As String = If(path.Length > 0, If(System.IO.Path.GetDirectoryName(path), ""), "")

        If fpath.Length > 0 Then
            ' A trailing backslash is added before the existence check, e.g. "C:\Jobs\a.bdf" gives
            ' "C:\Jobs\".
            If Not fpath.EndsWith("\") Then fpath &= "\"
            If System.IO.Directory.Exists(fpath) Then
                gUtils.LaunchFile(fpath, 0, False)
            End If
        End If

    End Sub

    Private Sub picMailbox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMailbox.Click
        On Error Resume Next
        gFeatures.AddFileToMailbox("")
    End Sub

    Private Sub picPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picPrefs.Click

        Dim d As New dlgPrefs

        Try
            ' Preferences are reread and the form redrawn only when ShowPreferences returns True.
            If d.ShowPreferences Then
                Me.ReadPreferences()
                Me.Refresh()
            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")

        Finally
            d = Nothing
        End Try

    End Sub

    Private Sub ReadPreferences()

        Dim s As String = ""
        Dim bolAllowOutlookAccess As Boolean = False

        Try
            'load all preferences

            If _isloaded Then
                ' An empty setting leaves the title unchanged, and underscores are kept here,
                ' unlike ShowCurrentPath, which falls back to the file name and replaces them.
                s = gSettings.ReadSystemSetting("Application Project Title")
                If s.Length > 0 Then
                    _baseTitle = s
                    gTreeview.SetTitle(_baseTitle)
                End If
            End If

            s = gUtils.UserPrefRead("OutlookPrefs", "OutlookSupported", False)
            ' Only the exact stored value "1" shows picOutlook and picMailbox; any other value, or
            ' none, hides both.
            bolAllowOutlookAccess = (s = "1")
            If _isloaded Then gTreeview.SetOutlookStatus(bolAllowOutlookAccess)
            picOutlook.Visible = bolAllowOutlookAccess
            picMailbox.Visible = bolAllowOutlookAccess

            s = gUtils.UserPrefRead(_sectionKey, "ColorTheme", False)
            ' The theme is stored as an ARGB integer, e.g. "-1" gives opaque white. It also
            ' updates the shared gApp.AppDefaultBackcolor, and Refresh repaints the gradient.
            If IsNumeric(s) Then
                gApp.AppDefaultBackcolor = Color.FromArgb(CInt(s))
                _backcolorDark = gApp.AppDefaultBackcolor
                Me.Refresh()
            End If

            _curDatabase = gData.CurrentDatabase
            _curConnString = gData.CurrentConnectionString

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub SavePreferences()

        Dim s As String = ""

        Try

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub picTimeclock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picTimeclock.Click
        gTimeclock.AddTimeToTimeclock()
    End Sub

    Private Sub picLinks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLinks.Click
        ' Without web links access the click does nothing.
        If gApp.UserHasWebLinksAccess Then
            gLinks.ShowLinkLocker()
        End If
    End Sub

    Private Sub picOutlook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picOutlook.Click
        gOutlook.ShowOutlookReviewDialog()
    End Sub

    Private Sub picLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLogo.Click
        ' The menu opens at the logo's right edge, aligned with its top.
        mnuSupport.Show(picLogo, picLogo.Width, 0)
    End Sub

    Private Sub miSupportViewLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSupportViewLogs.Click
        mnuSupport.Close()
        gUtils.LogFileView()
    End Sub

    Private Sub miSupportRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSupportRegister.Click
        mnuSupport.Close()
        ' After a successful registration, the title, Register item and icon states are
        ' recomputed.
        If gLicense.RegisterLicense Then
            RegisterLicenseShowMenu()
        End If
    End Sub

    Private Sub miSupportEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSupportEmail.Click
        mnuSupport.Close()
        gUtils.LogFileEmail()
    End Sub

    Private Sub miSupportWebsite_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSupportWebsite.Click
        mnuSupport.Close()
        gUtils.OpenWebSite(gApp.AppWebAddress)
    End Sub

    Private Sub miSupportAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSupportAbout.Click
        mnuSupport.Close()
        Dim s As String = gApp.CreateAboutText
        ' An empty about text shows no message box.
        If s.Length > 0 Then
            MessageBox.Show(s, "About This Product", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If
    End Sub

    Private Sub miSystemSettings_Click(sender As Object, e As System.EventArgs) Handles miSystemSettings.Click
        mnuSupport.Close()
        gSettings.ShowDataList()
    End Sub

    Private Sub PaintBackground(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlToolbar.Paint

        On Error Resume Next

        If Not _isClosing Then
            Dim g As System.Drawing.Drawing2D.LinearGradientBrush
            ' Horizontal gradient from the dark color at the left edge to the light color at the
            ' toolbar's right edge; the brush is disposed after each paint.
            g = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(pnlToolbar.Width, 0), _backcolorDark, _backcolorLight)
            e.Graphics.FillRectangle(g, pnlToolbar.ClientRectangle)
            g.Dispose()
        End If

    End Sub

    Private Sub Me_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        If Not _isClosing Then
            ' A full repaint on resize recomputes the gradient for the new toolbar width.
            Me.Refresh()
        End If
    End Sub

End Class
