' Runs a floating mailbox window that collects copies of files so they can be emailed, opened,
' saved elsewhere or renamed as a group. Files arrive through AddDocumentFileToList, drag and drop
' or the Add button, and each of these goes through AddFileToList, which copies the file into a
' temp folder under a name not already listed. The list box text, _fileNames and _filePaths are
' parallel by index, and every lookup finds a list box name in _fileNames and uses the same index
' in _filePaths. The first AddDocumentFileToList call after a close restores the saved position
' and pin state, and the Closing handler saves the position and empties all three lists.
Imports System.ComponentModel
Imports System.IO

Friend Class dlgMailbox

    ''' <summary>
    ''' Display names as shown in lstFiles. Index i here pairs with index i in _filePaths, so every
    ''' add and remove must change both lists together.
    ''' </summary>
    Private _fileNames As New ArrayList
    ''' <summary>
    ''' Full paths of the temp copies, parallel to _fileNames. These are the files that get emailed,
    ''' opened, saved or renamed.
    ''' </summary>
    Private _filePaths As New ArrayList
    ''' <summary>
    ''' Recipients for SendFilesInEmail. When _emailListUsesBCC is True they go in BCC instead of
    ''' To, and ClearFileList resets both values.
    ''' </summary>
    Private _emailAddresses As String = ""
    Private _emailListUsesBCC As Boolean = False
    Private _parentRecordKeyID As String = ""
    Private _parentTable As String = ""
    ''' <summary>
    ''' Gates the one-time window setup in AddDocumentFileToList. It is reset on close, so the next
    ''' call restores the saved layout again.
    ''' </summary>
    Private _isInitialized As Boolean = False
    ''' <summary>
    ''' Suffix counter for colliding names. It only grows and is not reset by clearing or closing,
    ''' so suffixes keep rising across batches.
    ''' </summary>
    Private _fileCtr As Integer = 0
    ''' <summary>
    ''' Preference section key under which FloatOnTop and Location are read and saved.
    ''' </summary>
    Private _thisKey As String = "dlgMailbox"
    ''' <summary>
    ''' When True, a send clears the list without asking. AddDocumentFileToList sets it back to
    ''' False on every call.
    ''' </summary>
    Private _clearListAfterEmail As Boolean = False
    ''' <summary>
    ''' Set by btnClose before Close, so painting and resize refreshes stop while the form closes.
    ''' </summary>
    Private _isClosing As Boolean = False
    Private _isLoaded As Boolean = False
    ''' <summary>
    ''' The background gradient runs from this color at the left edge to _backcolorLight at the
    ''' right.
    ''' </summary>
    Private _backcolorDark As Color = gApp.AppDefaultBackcolor
    Private _backcolorLight As Color = Color.White

#Region " PUBLIC FUNCTIONS "

    ''' <summary>
    ''' Shows the mailbox, doing the window setup once per open, and adds fileName when it is not
    ''' empty. An empty name just brings the window forward.
    ''' </summary>
    Friend Sub AddDocumentFileToList(ByVal fileName As String)

        Dim s As String = ""

        Try
            If Not _isInitialized Then
                ' The form stays hidden until the end of this method, after its size, position and
                ' pin state have been applied.
                Me.Visible = False
                _isClosing = False
                lstFiles.AllowDrop = True
                btnEmail.Visible = True
                _isInitialized = True
                EnableCustomButtons()
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
                Me.StartPosition = FormStartPosition.Manual

                s = UserPrefRead(_thisKey, "FloatOnTop", False)
                ' A missing preference counts as pinned, so on first use the window floats on top.
                If s.Length = 0 Then s = "1"
                Me.TopMost = (s = "1")

                ' Location is stored as Top|Left|Height|Width by the Closing handler, for example
                ' "120|300|250|400". Anything other than four fields is ignored and the form keeps
                ' its current bounds, while a non-numeric field skips only that one value.
                s = UserPrefRead(_thisKey, "Location", False)
                If s.Length > 0 Then
                    Dim a() As String = s.Split("|"c)
                    If a.Length = 4 Then
                        If IsNumeric(a(0)) Then Me.Top = CInt(a(0))
                        If IsNumeric(a(1)) Then Me.Left = CInt(a(1))
                        If IsNumeric(a(2)) Then Me.Height = CInt(a(2))
                        If IsNumeric(a(3)) Then Me.Width = CInt(a(3))
                    End If
                    a = Nothing
                Else
                    ' With no saved location, the window starts at its minimum size, centered on
                    ' screen.
                    Me.Size = Me.MinimumSize
                    Me.CenterToScreen()
                End If

                If Me.TopMost Then
                    btnPin.Text = "Unpin"
                Else
                    btnPin.Text = "Pin"
                End If
            End If

            ' Reset on each call, so the list is kept after emailing unless the flag is set again
            ' afterward.
            _clearListAfterEmail = False

            If fileName.Length > 0 Then AddFileToList(fileName)

            Me.BringToFront()
            Me.Visible = True

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub

#End Region

#Region " EVENT HANDLERS"

    ''' <summary>
    ''' Runs on every close, including the title bar close button, which does not go through the
    ''' confirmation in ValidateInput. On Error Resume Next lets the later steps run even if one
    ''' step fails.
    ''' </summary>
    Private Sub dlgMailbox_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        On Error Resume Next

        _isInitialized = False
        _isLoaded = False

        Dim s As String = Me.Top.ToString & "|" & Me.Left.ToString & "|" & Me.Height.ToString & "|" & Me.Width.ToString
        ' The position is not saved while minimized, because a minimized form's Top and Left are
        ' not its normal on-screen position. The previously saved value is kept instead.
        If Me.WindowState <> FormWindowState.Minimized Then UserPrefSave(_thisKey, "Location", s, False)

        ' Empties the list box and both parallel lists together. The temp copies themselves stay
        ' on disk.
        lstFiles.Items.Clear()
        _fileNames.Clear()
        _filePaths.Clear()

    End Sub

    ''' <summary>
    ''' Each dropped path is trimmed and passed on separately, so a multi-file drop makes one
    ''' AddFileToList call per file, each with its own error handling.
    ''' </summary>
    Private Sub lstFiles_DragDrop(sender As Object, e As DragEventArgs) Handles lstFiles.DragDrop

        Dim a() As String = e.Data.GetData(DataFormats.FileDrop)
        Dim i As Integer = 0
        Dim s As String

        If Not (a Is Nothing) Then
            With lstFiles
                For i = 0 To a.GetUpperBound(0)
                    s = a(i).Trim
                    If (s.Length > 0) Then
                        AddFileToList(s)
                    End If
                Next
            End With

        End If

        a = Nothing

    End Sub

    Private Sub lstFiles_DragEnter(sender As Object, e As DragEventArgs) Handles lstFiles.DragEnter

        ' Only file drops get an effect. Any other data leaves the effect at None, so it cannot be
        ' dropped on the list.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        End If

    End Sub

#End Region

#Region " FILE FUNCTIONS "

    ''' <summary>
    ''' With no path given, AddFileToList asks the user to pick a file through an open dialog.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        AddFileToList()
    End Sub

    Private Sub AddFileToList(Optional ByVal filePath As String = "")

        ' Creates a copy of the requested file in a temporary directory within FileJacket's
        ' Temp data folder. This allows the program to clean up the source directory without
        ' FileJacket losing lines to the assets it added to the maibox in other locations.

        Dim sTempDir As String = GetTempDirectory()
        Dim s As String = ""
        Dim aryPaths() As String = Nothing
        Dim i As Integer = 0

        Try

            ' Copies go in a subfolder named by TempFolderName inside the temp directory. The
            ' folder is created on first use.
            sTempDir &= TempFolderName() & "\"

            If Not System.IO.Directory.Exists(sTempDir) Then
                System.IO.Directory.CreateDirectory(sTempDir)
            End If

            If filePath.Length = 0 Then
                filePath = ShowOpenDialog("Select A File To Include", "*.*", "", True)
            End If

            ' An error stops the whole call: a failing path in a "|" batch skips the paths after
            ' it, but the ones already added stay listed.
            If filePath.Length > 0 Then
                ' This line handles instances where multiple paths can be passed separated by vertical bars.

                If filePath.Contains("|") Then
                    aryPaths = filePath.Split("|"c)
                Else
                    ReDim aryPaths(0)
                    aryPaths(0) = filePath
                End If

                With lstFiles

                    For Each sSource As String In aryPaths

                        s = System.IO.Path.GetFileName(sSource)

                        'Add the extension here to avoid name collisions with different types of files
                        Dim sFname As String = System.IO.Path.GetFileNameWithoutExtension(sSource)
                        Dim sExt As String = System.IO.Path.GetExtension(sSource)

                        ' Finds a name not yet listed. If "report.pdf" is listed and _fileCtr is
                        ' 0, the copy becomes "report_1.pdf". A later clash on "notes.txt" then
                        ' gives "notes_2.txt", because the counter is shared. The match is
                        ' case-sensitive.
                        Do Until Not .Items.Contains(s)
                            _fileCtr += 1
                            s = sFname & "_" & _fileCtr.ToString & sExt
                        Loop

                        Dim newFile As String = sTempDir & s

                        ' Skips the copy when the source already is this temp path, so a file that
                        ' already sits in the temp folder is not copied onto itself.
                        If Not sSource = newFile Then
                            ' Copy does not overwrite, so an unlisted file of the same name left
                            ' in the temp folder throws here, and the error is logged.
                            File.Copy(sSource, newFile)
                        End If

                        ' After the loop above, s is never listed here. The test still guards the
                        ' three lists against a duplicate entry.
                        If Not .Items.Contains(s) Then
                            .Items.Add(s)
                            _fileNames.Add(s)
                            _filePaths.Add(newFile)
                        End If
                    Next
                End With


            End If

            ' Buttons are refreshed even when the open dialog was cancelled.
            EnableCustomButtons()

        Catch ex As Exception
            WriteToLog(ex, True, "")
        Finally
            aryPaths = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the file still exists afterward or deleting it threw, and False when it
    ''' was absent or is now gone. A missing file counts as deleted.
    ''' </summary>
    Private Function FileWillNotDelete(ByVal filePath As String) As Boolean

        ' This Function checks to see if a given file can be deleted.
        ' It is used instead of directly deleting the file in case
        ' it's in use. The thought here is that we can pass it for
        ' cleanup later so as not to hold up the removal of files.

        FileWillNotDelete = False

        Try
            If File.Exists(filePath) Then
                File.Delete(filePath)
            End If
            FileWillNotDelete = File.Exists(filePath)

        Catch ex As Exception
            FileWillNotDelete = True
            WriteToLog(ex, False, "")
        End Try

    End Function

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        RemoveFileFromList()
    End Sub

    ''' <summary>
    ''' Only the first entry with the selected name is removed from the parallel lists.
    ''' AddFileToList keeps names unique, so that entry is the match. The temp copy is not deleted.
    ''' </summary>
    Private Sub RemoveFileFromList()

        Dim s As String = ""
        Dim i As Integer = 0

        Try
            With lstFiles
                ' With no selection, s stays empty and nothing is removed.
                If .SelectedIndex > -1 Then
                    s = .SelectedItem.ToString
                End If

                If Not s.Length = 0 Then
                    .Items.Remove(s)

                    For i = 0 To _fileNames.Count - 1
                        If _fileNames(i).ToString = s Then
                            _fileNames.RemoveAt(i)
                            _filePaths.RemoveAt(i)
                            Exit For
                        End If
                    Next
                End If
            End With

            EnableCustomButtons()

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        DetachFile()
    End Sub

    ''' <summary>
    ''' Copies the selected item's temp file to a location the user chooses. The list itself is
    ''' unchanged.
    ''' </summary>
    Private Sub DetachFile()

        Dim s As String = ""
        Dim i As Integer = 0

        Try
            With lstFiles
                If .SelectedIndex > -1 Then
                    s = .SelectedItem.ToString
                End If

                If Not s.Length = 0 Then

                    Dim newFilePath As String = ShowSaveDialog("Save File As", "", s, s, True, "")

                    ' An empty result from the save dialog skips the copy.
                    If newFilePath.Length > 0 Then
                        For i = 0 To _fileNames.Count - 1
                            If _fileNames(i).ToString = s Then
                                ' The save dialog has already asked before replacing a file.
                                File.Copy(_filePaths(i).ToString, newFilePath, True)
                                ' The beep is the only sign that the copy finished.
                                Beep()
                                Exit For
                            End If
                        Next
                    End If

                End If
            End With

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ClearFileList()
    End Sub

    ''' <summary>
    ''' The Clear button path asks first. Passing False clears silently, as SendFilesInEmail does
    ''' after a send.
    ''' </summary>
    Private Sub ClearFileList(Optional ByVal promptUser As Boolean = True)

        Dim doIt As Boolean = True

        Try
            If promptUser Then
                doIt = (MessageBox.Show("Are you sure you want to remove all files?", "Clear List?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes)
            End If
            If doIt Then
                lstFiles.Items.Clear()
                _fileNames.Clear()
                _filePaths.Clear()
                ' Clearing also forgets the recipients, so a later email starts with no addresses.
                _emailListUsesBCC = False
                _emailAddresses = ""
                EnableCustomButtons()
            End If

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub EnableCustomButtons()

        ' This private sub syncs the state of the Detach and 
        ' Remove buttoins with the status of the ListBox.
        ' If the ListBox has something in it, then the Detach
        ' and Remove buttons need to be enabled. Otherwise,
        ' they don't.

        Dim b As Boolean = (lstFiles.Items.Count > 0)

        ' Clear, Email and Open follow the same rule, since all five actions need at least one
        ' listed file.
        Try
            btnClear.Enabled = b
            btnRemove.Enabled = b
            btnSave.Enabled = b
            btnEmail.Enabled = b
            btnOpen.Enabled = b

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub

#End Region

#Region " CONTEXT MENU "

    ''' <summary>
    ''' Buttons are re-synced on each mouse release. A right click opens the file menu just below
    ''' and to the right of the pointer, but only when an item is selected.
    ''' </summary>
    Private Sub lstFiles_MouseUp(sender As Object, e As MouseEventArgs) Handles lstFiles.MouseUp

        Try
            EnableCustomButtons()

            If e.Button = Windows.Forms.MouseButtons.Right Then

                With lstFiles
                    If .SelectedIndex > -1 Then
                        mnuFile.Show(lstFiles, e.X + 9, e.Y + 2)
                    End If
                End With

            End If

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub miRename_Click(sender As Object, e As EventArgs) Handles miRename.Click

        ' This sub allows a user to rename a file that has been
        ' added to the ListBox. Here we read the selected item and
        ' offer its name for renaming.

        Try
            HideMailbox()

            With lstFiles

                If .SelectedIndex > -1 Then

                    Dim s As String = .SelectedItem.ToString
                    ' For "report.pdf" the prompt offers "report"; a name without a dot is offered
                    ' whole.
                    Dim sExt As String = Path.GetExtension(s)
                    Dim newName As String = InputBox("Enter the new name for this file", "Rename File", s.Substring(0, s.Length - sExt.Length))

                    ' InputBox returns an empty string on Cancel, so cancelling or clearing the
                    ' box leaves the item unchanged.
                    If newName.Length > 0 Then
                        Dim i As Integer = 0
                        Dim sPath As String

                        For i = 0 To _fileNames.Count - 1
                            If _fileNames(i).ToString = s Then
                                ' The typed extension is kept as typed, whatever its case. For
                                ' "report.pdf", typing "Final.PDF" keeps "Final.PDF", while typing
                                ' "final" gives "final.pdf".
                                If newName.ToLower.EndsWith(sExt.ToLower) Then
                                    sExt = ""
                                Else
                                    newName = newName & sExt
                                End If


                                sPath = Path.GetDirectoryName(CStr(_filePaths(i)))

                                If Not sPath.EndsWith("\") Then
                                    sPath = sPath & "\"
                                End If

                                sPath = sPath & newName

                                ' A rename is a copy under the new name in the same temp folder.
                                ' A name already listed, this item's own or another's, keeps its
                                ' copy. Any other file already there is deleted first, and the old
                                ' copy is left on disk.
                                If _fileNames.Contains(newName) Then Exit For
                                If File.Exists(sPath) Then
                                    File.Delete(sPath)
                                End If

                                File.Copy(_filePaths(i).ToString, sPath)

                                ' The lists change only when the copy is confirmed on disk;
                                ' otherwise all three keep the old name.
                                If File.Exists(sPath) Then
                                    _filePaths(i) = sPath
                                    _fileNames(i) = newName
                                    .Items(.SelectedIndex) = newName
                                End If

                                Exit For
                            End If
                        Next
                    End If
                End If
            End With

            ShowMailbox()

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub

#End Region

#Region " INTERPROGRAM INFORMATION EXCLANGE "

    ''' <summary>
    ''' Returns the temp path of every listed item, in list order, whether or not it is selected. An
    ''' item with no match in _fileNames adds nothing. On an error it returns an empty list rather
    ''' than a partial one.
    ''' </summary>
    Private Function ReadSelectedItems() As ArrayList

        ' This procedure looks through the ListBox items
        ' and retrieves the full path for each of those
        ' items and returns it in an ArrayList.

        Dim i As Integer = 0
        Dim j As Integer = 0

        ReadSelectedItems = New ArrayList

        Try

            With lstFiles
                If .Items.Count > 0 Then

                    For i = 0 To (.Items.Count - 1)

                        Dim s As String = .Items(i).ToString

                        For j = 0 To _fileNames.Count - 1
                            If _fileNames(j).ToString = s Then
                                ReadSelectedItems.Add(_filePaths(j).ToString)
                            End If
                        Next
                    Next

                End If
            End With

        Catch ex As Exception
            ReadSelectedItems.Clear()
            WriteToLog(ex, True, "")
        End Try

    End Function

    ''' <summary>
    ''' Toggles always-on-top and stores it as "1" or "0" under FloatOnTop. The next setup in
    ''' AddDocumentFileToList reads that value back.
    ''' </summary>
    Private Sub btnPin_Click(sender As Object, e As EventArgs) Handles btnPin.Click

        Dim isOnTop As Boolean = Me.TopMost
        Dim s As String = "0"

        Try
            isOnTop = Not (isOnTop)
            Me.TopMost = isOnTop
            If isOnTop Then
                s = "1"
            End If

            UserPrefSave(_thisKey, "FloatOnTop", s, False)
            If Me.TopMost Then
                btnPin.Text = "Unpin"
            Else
                btnPin.Text = "Pin"
            End If


        Catch ex As Exception
            WriteToLog(ex, False, "")
        End Try
    End Sub

    Private Sub btnEmail_Click(sender As Object, e As EventArgs) Handles btnEmail.Click
        SendFilesInEmail()
    End Sub

    ''' <summary>
    ''' Sends every listed temp path to SendEmailMessage with an empty subject and CC. Nothing
    ''' happens when the list is empty.
    ''' </summary>
    Private Sub SendFilesInEmail()

        Dim fileArray As ArrayList = ReadSelectedItems()
        Dim sCC As String = ""
        Dim sSubject As String = ""
        Dim sTo As String = ""
        Dim sBCC As String = ""

        Try

            If fileArray.Count > 0 Then
                If _emailAddresses.Length > 0 Then
                    sTo = _emailAddresses
                    ' With the BCC flag set, the whole address string moves to BCC and To is left
                    ' empty.
                    If _emailListUsesBCC Then
                        sBCC = sTo
                        sTo = ""
                    End If
                End If
                HideMailbox()

                SendEmailMessage(sTo, sCC, sSubject, fileArray, "", sBCC, True, "HTML")

                If _clearListAfterEmail Then
                    'Clear list.
                    ClearFileList(False)
                End If
            End If

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        OpenFiles()
    End Sub

    ''' <summary>
    ''' Launches each listed file whose temp copy still exists on disk, skipping any that are gone.
    ''' </summary>
    Private Sub OpenFiles()

        Dim selectedFiles As ArrayList = ReadSelectedItems()
        Dim i As Integer = 0
        Dim s As String

        Try

            If selectedFiles.Count > 0 Then

                For i = 0 To selectedFiles.Count - 1
                    s = selectedFiles(i).ToString
                    If File.Exists(s) Then
                        ' The mailbox is minimized before each launch, so the launched file is not
                        ' hidden behind a pinned window.
                        Me.WindowState = FormWindowState.Minimized
                        LaunchFile(s, 0, False)
                    End If
                Next

            Else
                ' Reached when no items are listed, or when reading them failed and returned an
                ' empty list.
                MessageBox.Show("Please check at least one item.", "No Selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub

#End Region

#Region " RESIZING FUNCTIONS"

    ''' <summary>
    ''' Fills the client area with a left-to-right gradient sized to the current form width. The
    ''' brush is created and disposed on each paint.
    ''' </summary>
    Private Sub PaintBackground(sender As Object, e As PaintEventArgs) Handles Me.Paint
        On Error Resume Next

        If Not _isClosing Then
            Dim g As Graphics = e.Graphics
            Dim lgBrush As New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(Me.Width, 0), _backcolorDark, _backcolorLight)

            g.FillRectangle(lgBrush, Me.ClientRectangle)
            lgBrush.Dispose()
        End If

    End Sub

    Private Sub Me_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        On Error Resume Next

        ' Refresh forces a full repaint, so the gradient is redrawn across the new width rather
        ' than only in the newly exposed strip.
        If Not _isClosing Then Me.Refresh()

    End Sub

#End Region

#Region " OTHER OBJECT EVENT HANDLERS"

    ''' <summary>
    ''' Closing from this button asks first when files are listed. _isClosing is set only after the
    ''' user agrees.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            If ValidateInput() Then
                _isClosing = True
                _isInitialized = False
                Me.Close()
            End If

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the list is empty or the user answers Yes. An error counts as No, so the
    ''' form stays open.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        Dim Ans As DialogResult

        ValidateInput = False

        Try
            If lstFiles.Items.Count > 0 Then
                Ans = MessageBox.Show("Closing this dialog will remove all of the current files. " & _
                                      "Are you sure you want to clear all files and close?", "Close?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If Ans = DialogResult.No Then Exit Function
            End If

            ValidateInput = True

        Catch ex As Exception
            ValidateInput = False
            WriteToLog(ex, False, "")
        End Try

    End Function

#End Region

End Class
