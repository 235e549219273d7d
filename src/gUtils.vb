' Collects the application's shared helpers: user settings kept through the VB registry functions
' with optional digit scrambling, folder backup and restore, temp file creation and cleanup,
' display-text formatting, the common file, folder, colour, font and print dialogs, a per-user
' text log, launching files and URLs, and a .NET release check. Most routines catch their own
' exceptions and pass them to WriteToLog or WriteErrorLog, so callers usually get a fallback value
' instead of an exception. Those two append to the file named by _logFilePath, which
' InitializeLogFile fixes on first use under UserFolderPath. ReadAllSubFolders and ShowOpenDialog
' keep Static locals between calls. The file and folder dialogs remember last-used paths in
' process environment variables, and the temp helpers all build on GetTempDirectory.
Imports System.IO
Imports System.Reflection
Imports System.Drawing.Printing
Imports Microsoft.Win32

Friend Module gUtils

    ''' <summary>
    ''' Pipe-joined dialog filter covering every image type. Each _filter constant is a
    ''' "label|pattern" pair, so the result alternates labels and patterns as FileDialog.Filter
    ''' expects. VB resolves the constants declared further down at compile time.
    ''' </summary>
    Friend Const AllImageExtensions = _filterBMP & "|" & _filterJPG _
    & "|" & _filterGIF _
    & "|" & _filterPNG _
    & "|" & _filterICON _
    & "|" & _filterTIFF _
    & "|" & _filterWMF

    ''' <summary>
    ''' The same image filter without the ICON pair, for callers that convert between image types.
    ''' </summary>
    Friend Const AllImageExtensionsForConversion = _filterBMP & "|" & _filterJPG _
    & "|" & _filterGIF _
    & "|" & _filterPNG _
    & "|" & _filterTIFF _
    & "|" & _filterWMF

    ''' <summary>
    ''' Each filter constant holds one or more "description|pattern" pairs. GetFilterFromExtensions
    ''' joins them with _delimPipe. The Word and Access constants hold two pairs each, so each adds
    ''' two entries to a dialog's type list.
    ''' </summary>
    Private Const _filterAllFiles = "All Files (*.*)|*.*"
    Private Const _filterPDF = "PDF Documents (*.pdf)|*.pdf"
    Private Const _filterWord = "Word 2007 - 2010 Documents (*.docx)|*.docx|Word Documents (*.doc)|*.doc"
    Private Const _filterExcel = "Excel Workbooks (*.xls*)|*.xls*"
    Private Const _filterAccess = "Access Databases (*.mdb)|*.mdb|Access 2007/2010 Database (*.accdb)|*.accdb"
    Private Const _filterSQLCE = "SQL Compact Edition Databases (*.sdf)|*.sdf"
    Private Const _filterDBF = "DBF Files (*.dbf)|*.dbf"
    Private Const _filterBDF = "Basic Database Files (*.bdf)|*.bdf"
    Private Const _filterText = "Text Files (*.txt)|*.txt"
    ''' <summary>
    ''' TSV uses the .txt pattern, so "tsv" and "txt" requests both list *.txt files, under
    ''' different labels.
    ''' </summary>
    Private Const _filterTSV = "Tab Separated Values (*.txt)|*.txt"
    Private Const _filterCSV = "Comma Separated Values (*.csv)|*.csv"
    Private Const _filterXML = "XML Documents (*.xml)|*.xml"
    Private Const _filterRTF = "Rich Text Documents (*.rtf)|*.rtf"
    Private Const _filterINI = "Configuration Files (*.ini)|*.ini"
    Private Const _filterBAK = "Backup Files (*.bak)|*.bak"

    Private Const _filterBMP = "Bitmap Image Files (*.bmp)|*.bmp"
    Private Const _filterJPG = "JPG Image Files (*.jpg)|*.jpg"
    Private Const _filterGIF = "GIF Image Files (*.gif)|*.gif"
    Private Const _filterPNG = "PNG Image Files (*.png)|*.png"
    Private Const _filterTIFF = "TIFF Image Files (*.tiff)|*.tiff"
    Private Const MAX_LOG_SIZE As Integer = 10485760
    Private Const _filterWMF = "WMF Image Files (*.wmf)|*.wmf"
    Private Const _filterICON = "ICON Image Files (*.ico)|*.ico"
    ''' <summary>
    ''' Separator used when GetFilterFromExtensions appends one filter constant to another.
    ''' </summary>
    Private _delimPipe As String = "|"

    Private _sectionKey As String = "UserPrefs"
    ''' <summary>
    ''' Application key passed to GetSetting, SaveSetting and DeleteSetting. ErrorCallingFunction
    ''' also removes it from the front of stack-trace method names.
    ''' </summary>
    Private _appName As String = My.Application.Info.AssemblyName
    ''' <summary>
    ''' These names are exactly the ones PreferredColorText returns and PreferredColorValue accepts,
    ''' so a pick list built from this string round-trips through both.
    ''' </summary>
    Friend PreferredColors As String = "Purple|Blue|Green|Pink|Yellow|Gray (Medium)|Gray (Dark)|Gray|Orange|Red|Tan|White"
    ''' <summary>
    ''' GetTempDirectory appends this to UserFolderPath. The trailing backslash lets file and
    ''' subfolder names be appended directly.
    ''' </summary>
    Private _defaultTempFolder As String = "_temp\"
    Private _defaultTempFileExt As String = ".tmp"
    ''' <summary>
    ''' Empty until InitializeLogFile sets it once per process. LogFileView and LogFileEmail test
    ''' File.Exists on it, so they do nothing before the first log write or initialisation.
    ''' </summary>
    Private _logFilePath As String = ""
    Private _nLine As String = Environment.NewLine
    ''' <summary>
    ''' A line of 50 dashes written after each log entry to separate entries.
    ''' </summary>
    Private _break As String = StrDup(50, "-")
    ''' <summary>
    ''' ValidateDotNetVersion removes the dots, turning "4.6.1" into 461, and compares that with the
    ''' three-digit scale returned by CheckFor45PlusVersion.
    ''' </summary>
    Private _minDotNetVersionRequired As String = "4.6.1"

    ''' <summary>
    ''' Fallback for DefaultPasswordLength and the fixed length CreateRandomPassword cuts its output
    ''' to.
    ''' </summary>
    Private _defPwdLen As Integer = 20

#Region "User Preference Methods"
    ''' <summary>
    ''' Reads one setting for this application from the VB settings store. An absent key gives "".
    ''' </summary>
    Friend Function UserPrefRead(ByVal sectionKey As String, _
                             ByVal settingKey As String, _
                             Optional ByVal decryptValue As Boolean = False) As String
        Dim U As String = GetSetting(_appName, sectionKey, settingKey, "")
        ' UnencryptText only unscrambles text that IsEncrypted recognises, so a plain value stored
        ' earlier comes back unchanged even when decryptValue is True.
        If decryptValue Then
            U = UnencryptText(U)
        End If
        Return U
    End Function

    ''' <summary>
    ''' Writes one setting under _appName. When asked, a non-empty value is scrambled first. An
    ''' empty value is always stored as it is.
    ''' </summary>
    Friend Sub UserPrefSave(ByVal sectionKey As String, _
                            ByVal settingKey As String, _
                            ByVal setting As String, _
                            Optional ByVal encryptValue As Boolean = False)
        If encryptValue And setting.Length > 0 Then
            setting = EncryptText(setting)
        End If
        SaveSetting(_appName, sectionKey, settingKey, setting)
    End Sub

    Friend Sub UserPrefDelete(ByVal sectionKey As String, _
                              ByVal settingKey As String)
        DeleteSetting(_appName, sectionKey, settingKey)
    End Sub

    ''' <summary>
    ''' Maps a stored ARGB integer back to its preference name; this is the reverse of
    ''' PreferredColorValue. Any unmatched value gives "Gray". That keeps the round trip stable:
    ''' "Gray" maps to Gainsboro, which matches no case here, and so reads back as "Gray".
    ''' </summary>
    Friend Function PreferredColorText(ByVal colorARGB As Integer) As String
        Dim U As String = ""
        Try
            ' Each case compares against ToArgb, which includes an alpha of 255, so only fully
            ' opaque colours match. For example, FromArgb(255, 255, 128) gets alpha 255 by
            ' default.
            Select Case colorARGB
                Case Color.LightSteelBlue.ToArgb : U = "Blue"
                Case Color.LightGreen.ToArgb : U = "Green"
                Case Color.Pink.ToArgb : U = "Pink"
                Case Color.FromArgb(255, 255, 128).ToArgb : U = "Yellow"
                Case -5862971 : U = "Purple"
                Case Color.FromArgb(255, 192, 128).ToArgb : U = "Orange"
                Case Color.FromArgb(255, 128, 128).ToArgb : U = "Red"
                Case Color.Tan.ToArgb : U = "Tan"
                Case Color.White.ToArgb : U = "White"
                Case Color.Silver.ToArgb : U = "Gray (Medium)"
                Case Color.DarkGray.ToArgb : U = "Gray (Dark)"
                Case Else : U = "Gray"
            End Select
        Catch ex As Exception
            WriteToLog(ex, False)
        End Try
        Return U
    End Function

    ''' <summary>
    ''' Maps a preference name to an ARGB integer. Names not listed, including "Gray", give
    ''' Gainsboro.
    ''' </summary>
    Friend Function PreferredColorValue(ByVal colorName As String) As Integer
        ' U is a String holding the integer as text; the CInt on return converts it back.
        Dim U As String = ""

        Try
            Select Case colorName
                Case "Blue" : U = Color.LightSteelBlue.ToArgb
                Case "Green" : U = Color.LightGreen.ToArgb
                Case "Pink" : U = Color.Pink.ToArgb
                Case "Red" : U = Color.FromArgb(255, 128, 128).ToArgb
                Case "Yellow" : U = Color.FromArgb(255, 255, 128).ToArgb
                Case "Purple" : U = -5862971
                Case "Orange" : U = Color.FromArgb(255, 192, 128).ToArgb
                Case "Tan" : U = Color.Tan.ToArgb
                Case "White" : U = Color.White.ToArgb
                Case "Gray (Medium)" : U = Color.Silver.ToArgb
                Case "Gray (Dark)" : U = Color.DarkGray.ToArgb
                Case Else : U = Color.Gainsboro.ToArgb
            End Select
        Catch ex As Exception
            WriteToLog(ex, False)
        End Try
        Return CInt(U)
    End Function

#End Region

#Region "Folder Methods"

    ''' <summary>
    ''' Copies new and newer files from srcRoot into targRoot, creating folders as needed, then
    ''' reports the counts. isRestoring only changes the wording and whether restoreAll is honoured.
    ''' </summary>
    Friend Sub RunSyncFolders(ByVal srcRoot As String, _
                              ByVal targRoot As String, _
                              ByVal restoreAll As Boolean, _
                              ByVal isRestoring As Boolean)
        Dim updateTargFile As Integer = 0
        Dim newTargFile As Integer = 0
        Dim dirList As New ArrayList

        Dim targExists As Boolean = True

        Dim targName As String = "Backup"   'This could be a Backup folder or a Restore folder
        Try

            If targRoot.Length > 0 Then
                ' GetDirectoryName drops the last path segment. "D:\Backup\" becomes "D:\Backup"
                ' plus "\" = "D:\Backup\", but "D:\Backup" becomes "D:\". Both roots therefore
                ' need a trailing backslash to mean the folder itself.
                targRoot = Path.GetDirectoryName(targRoot) & "\"
                If Not Directory.Exists(targRoot) Then
                    targExists = False
                End If
            End If

            If isRestoring Then
                targName = "Restore"
            End If

            If Not targExists Then
                MessageBox.Show("The " & targName & " location does not exist; please reselect the " & targName & " folder.", _
                                "Folder Not Found", MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
                Exit Sub
            End If

            srcRoot = Path.GetDirectoryName(srcRoot) & "\"
            ' A backup always adds files missing from the target. Only a restore lets the caller
            ' limit the run to files that already exist there.
            If Not isRestoring Then
                restoreAll = True
            End If

            ' A False result shows no summary; SyncFolderToFolder has logged and shown the error.
            If SyncFolderToFolder(updateTargFile, newTargFile, srcRoot, targRoot, restoreAll) Then
                Dim nLine As String = Environment.NewLine
                ' Both counts were filled in through the ByRef parameters of SyncFolderToFolder.
                Dim msg As String = "Files Added to Backup = " & newTargFile.ToString & nLine _
                & "Files Updated in " & targName & " = " & updateTargFile.ToString
                MessageBox.Show(msg, targName & " Complete!", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            WriteToLog(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Walks the source tree and copies each file to the matching target path. It increments
    ''' newTargFile or updateTargFile for every copy and returns False only when an exception stops
    ''' the walk.
    ''' </summary>
    Private Function SyncFolderToFolder(ByRef updateTargFile As Integer, _
                                        ByRef newTargFile As Integer, _
                                        ByVal srcRoot As String, _
                                        ByVal targRoot As String, _
                                        ByVal restoreAll As Boolean) As Boolean
        Dim U As Boolean = True
        Dim dirList As New ArrayList
        Dim idx As Integer = 0

        Try
            ' dirList receives srcRoot and every readable subfolder, each with a trailing
            ' backslash, with parents listed before their children.
            If ReadAllSubFolders(dirList, srcRoot, srcRoot) Then
                Dim gotFiles As String()

                For idx = 0 To dirList.Count - 1
                    gotFiles = Directory.GetFiles(dirList(idx).ToString)
                    If gotFiles IsNot Nothing Then
                        ' The target folder comes from text replacement of the root prefix. With
                        ' srcRoot "C:\Data\" and targRoot "E:\Bk\", "C:\Data\Sub\" maps to
                        ' "E:\Bk\Sub\". Folders are created even when they hold no files.
                        Dim thisDir As String = dirList(idx).Replace(srcRoot, targRoot)
                        If Not Directory.Exists(thisDir) Then
                            Directory.CreateDirectory(thisDir)
                        End If

                        For idx2 As Integer = 0 To gotFiles.GetUpperBound(0)
                            If gotFiles(idx2).Length > 0 Then
                                Dim targFile As String = gotFiles(idx2).Replace(srcRoot, targRoot)
                                ' A missing target is copied as new only when restoreAll is True.
                                ' Otherwise the file falls through to the timestamp comparison
                                ' below.
                                If Not File.Exists(targFile) And restoreAll Then
                                    File.Copy(gotFiles(idx2), targFile)
                                    newTargFile += 1
                                Else
                                    ' File.GetLastWriteTime returns a fixed early date for a
                                    ' missing file instead of throwing. With restoreAll False, a
                                    ' source file absent from the target therefore compares as
                                    ' newer and is copied and counted as updated. Equal or older
                                    ' sources are skipped.
                                    Dim dte1 As Date = File.GetLastWriteTime(gotFiles(idx2))
                                    Dim dte2 As Date = File.GetLastWriteTime(targFile)
                                    If dte1 > dte2 Then
                                        File.Copy(gotFiles(idx2), targFile, True)
                                        updateTargFile += 1
                                    End If
                                End If
                            End If
                        Next
                        gotFiles = Nothing
                    End If
                Next

            End If
        Catch ex As Exception
            U = False
            WriteToLog(ex, True)
        End Try
        'returns boolean:
        Return U
    End Function

    ''' <summary>
    ''' Recursive, depth-first collection of startDirectory and all its subfolders into dirList. It
    ''' returns False only when this level throws. Results of the recursive calls are not checked,
    ''' so a failure deeper down is logged while the outer call still returns True.
    ''' </summary>
    Private Function ReadAllSubFolders(ByRef dirList As ArrayList, ByVal startDirectory As String, ByVal parentDirectory As String) As Boolean
        Dim U As Boolean = True
        Dim subDirCount As Integer = 0
        ' Static, so the value survives between top-level calls for the life of the process. It is
        ' replaced only when a new parentDirectory does not start with the previous one.
        Static curParent As String
        Try
            If curParent Is Nothing Then
                curParent = parentDirectory
            Else
                If parentDirectory.StartsWith(curParent) = False Then
                    curParent = parentDirectory
                End If
            End If

            Dim curDir As String = CheckSeparator(startDirectory)
            ' Folders that cannot be listed, such as ones denied to the user, are skipped together
            ' with their whole subtree, and nothing is logged.
            If DirectoryIsCorrupt(curDir) = False Then
                If Directory.Exists(curDir) Then
                    ' In a recursive call this folder was already added by its parent's loop, so
                    ' the Contains check keeps the list free of duplicates.
                    If Not dirList.Contains(curDir) Then
                        dirList.Add(curDir)
                    End If
                    Dim subDirList As String() = Directory.GetDirectories(curDir)

                    For subDirCount = 0 To subDirList.GetUpperBound(0)
                        ' GetDirectories returns names without a trailing backslash, and this
                        ' comparison happens before CheckSeparator adds one.
                        If Not dirList.Contains(subDirList(subDirCount).ToString) Then
                            subDirList(subDirCount) = CheckSeparator(subDirList(subDirCount))
                            dirList.Add(subDirList(subDirCount).ToString)
                            'recursive:
                            ReadAllSubFolders(dirList, subDirList(subDirCount).ToString, curParent)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            U = False
            WriteToLog(ex, True)
        End Try
        'returns boolean:
        Return U
    End Function

    ''' <summary>
    ''' Probes a folder by listing its subfolders. Any exception marks the folder as unusable, while
    ''' a path that does not exist gives False.
    ''' </summary>
    Private Function DirectoryIsCorrupt(ByVal dirPath As String) As Boolean
        Dim U As Boolean = False
        Try
            If Directory.Exists(dirPath) Then
                Dim subdirectoryEntries = Directory.GetDirectories(dirPath)
                subdirectoryEntries = Nothing
            End If
        Catch
            U = True
        End Try
        Return U
    End Function

    ''' <summary>
    ''' Appends a backslash when one is missing, so "C:\A" and "C:\A\" both become "C:\A\".
    ''' </summary>
    Private Function CheckSeparator(ByVal dirPath As String) As String
        'returns string:
        If dirPath.EndsWith("\") = False Then
            dirPath = dirPath & "\"
        End If
        Return dirPath
    End Function

    ''' <summary>
    ''' Short folder name made from the first eight characters of mData.CreateUniqueID. There is no
    ''' Try here, so a shorter ID makes Substring throw to the caller.
    ''' </summary>
    Friend Function TempFolderName() As String
        Dim U As String = mData.CreateUniqueID()
        Return U.Substring(0, 8)
    End Function

    ''' <summary>
    ''' Returns the temp folder under the user folder, creating it if needed. If creation fails, the
    ''' error is logged and the path is still returned.
    ''' </summary>
    Friend Function GetTempDirectory() As String
        Dim U As String = UserFolderPath() & _defaultTempFolder
        Try
            If Directory.Exists(U) = False Then Directory.CreateDirectory(U)
            If U.EndsWith("\") = False Then
                U = U & "\"
            End If
        Catch ex As Exception
            WriteToLog(ex, True)
        End Try
        Return U
    End Function

    Friend Function DesktopFolderPath() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\"
    End Function

    ''' <summary>
    ''' Builds the per-application folder path but does not create it. If
    ''' "C:\Users\&lt;name&gt;\Documents\" exists, that folder takes precedence over the Personal
    ''' special folder. alternateSubFolder replaces the assembly name as the last segment.
    ''' </summary>
    Friend Function UserFolderPath(Optional ByVal alternateSubFolder As String = "") As String
        'Path of a sub-directory of the Windows user's Documents directory named for the application:
        Dim U As String = ""
        Dim subFldr As String = My.Application.Info.AssemblyName
        Dim Usr As String = Environment.UserName

        Try
            If (alternateSubFolder.Length > 0) Then
                subFldr = alternateSubFolder
            End If

            U = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & subFldr & "\"

            If Usr.Length > 0 Then
                Dim altUser As String = "C:\Users\" & Usr & "\Documents\"
                If Directory.Exists(altUser) Then
                    U = altUser & subFldr & "\"
                End If
            End If
        Catch ex As Exception
            WriteToLog(ex, True)
        End Try

        'Return path string value:
        Return U
    End Function

    ''' <summary>
    ''' Classifies a path by its text alone, without touching the disk. URL-like text is tested
    ''' first, then a trailing backslash, then the extension. Anything unmatched, an empty path or
    ''' an exception gives "Other".
    ''' </summary>
    Friend Function DocTypeByName(ByVal filePath As String) As String
        Dim U As String = "Other"

        Try
            If filePath.Length > 0 Then
                If TextIsWebsite(filePath) Then
                    U = "Website"
                ElseIf filePath.EndsWith("\") Then
                    U = "Folder"
                Else

                    Dim fileExt As String = Path.GetExtension(filePath)
                    fileExt = fileExt.ToUpper

                    ' StartsWith lets variants through: "Budget.xlsx" gives ".XLSX", which starts
                    ' with ".XLS" and yields "Excel", and ".DOCM" yields "Word". A name without an
                    ' extension gives "", which falls to "Other".
                    If fileExt.StartsWith(".DOC") Or fileExt = ".DOC" Then
                        U = "Word"
                    ElseIf fileExt.StartsWith(".XLS") Or fileExt = ".XLS" Then
                        U = "Excel"
                    ElseIf fileExt = ".PDF" Then
                        U = "PDF"
                    ElseIf fileExt = ".TXT" Then
                        U = "Text"
                    ElseIf fileExt = ".EXE" Then
                        U = "Application"
                    Else
                        Select Case fileExt
                            Case ".JPG", ".JPEG", ".BMP", ".PNG", ".GIF", ".TIF", ".TIFF"
                                U = "Image"
                        End Select
                    End If
                End If

            End If
        Catch ex As Exception
            U = "Other"
        End Try
        'returns string:
        Return U
    End Function

#End Region

#Region "Temp File/Folder Methods"
    ''' <summary>
    ''' Returns a path in the temp folder, or one of its subfolders, that does not exist yet. It
    ''' does not create the file; only the folder is created.
    ''' </summary>
    Friend Function CreateTempDirTempFile(Optional ByVal fileExt As String = "", _
                                                 Optional ByVal fileName As String = "", _
                                                 Optional ByVal subFolderName As String = "") As String
        Dim U As String = ""

        Dim myDir As String = GetTempDirectory()
        Dim idx As Integer = 0

        Try
            If subFolderName.Length > 0 Then
                myDir = myDir & subFolderName & "\"
            End If
            If Directory.Exists(myDir) = False Then
                Directory.CreateDirectory(myDir)
            End If

            If fileExt.Length > 0 Then
                If fileExt.StartsWith(".") = False Then
                    fileExt = "." & fileExt
                End If
            End If

            ' With no name given, the name is the first eight hex digits of a new GUID in upper
            ' case, and the extension defaults to ".txt". With no extension either, the result
            ' looks like "<temp>\3F2A9C1B.txt".
            If fileName.Length = 0 Then
                Dim guid As System.Guid = System.Guid.NewGuid()
                Dim strGuid As String = guid.ToString.ToUpper()
                strGuid = strGuid.Replace("-", "")

                If fileExt.Length = 0 Then
                    fileExt = ".txt"
                End If
                fileName = strGuid.Substring(0, 8)

            Else
                ' A full path is reduced to its base name, so its own extension is dropped and
                ' fileExt supplies the one used. For example, "C:\x\notes.txt" with fileExt "pdf"
                ' becomes "notes.pdf".
                If fileName.Contains(":\") Then
                    fileName = Path.GetFileNameWithoutExtension(fileName)
                End If
            End If

            ' Prevents a doubled extension: fileName "report.csv" with fileExt ".csv" stays
            ' "report.csv". An empty fileExt always matches here, so the name is used as given.
            If fileName.ToLower.EndsWith(fileExt.ToLower) Then
                U = myDir & fileName
            Else
                U = myDir & fileName & fileExt
            End If

            ' Appends _1, _2 and so on until the name is free. For example, "report.pdf" already
            ' taken leads to "report_1.pdf".
            Do While File.Exists(U)
                idx += 1
                U = myDir & fileName & "_" & idx.ToString & fileExt
            Loop

        Catch ex As Exception
            ' Any failure beeps and returns whatever path had been built so far, which is often
            ' "".
            Beep()
        End Try
        Return U
    End Function

    ''' <summary>
    ''' Recursively copies a folder tree and overwrites existing files. Each nested call catches its
    ''' own errors and its Boolean is ignored, so True means only that the top level finished its
    ''' loop.
    ''' </summary>
    Friend Function CopyDirectory(ByVal sourcePath As String, ByVal destinationPath As String) As Boolean
        Dim U As Boolean = False
        Try
            Dim info As New DirectoryInfo(sourcePath)
            If Not Directory.Exists(destinationPath) Then Directory.CreateDirectory(destinationPath)
            For Each fsi As FileSystemInfo In info.GetFileSystemInfos()
                Dim destName As String = Path.Combine(destinationPath, fsi.Name)
                If TypeOf fsi Is FileInfo Then
                    ' this Is a file
                    File.Copy(fsi.FullName, destName, True)
                Else
                    ' this Is a sub-directory
                    CopyDirectory(fsi.FullName, destName)
                End If
            Next
            U = True
        Catch ex As Exception
            U = False
        End Try
        Return U
    End Function

    Friend Sub CleanupTempFiles(Optional ByVal otherFolder As String = "", Optional ByVal deleteBMPFiles As Boolean = False)
        ' On Error Resume Next makes each failing statement, such as deleting a locked file, skip
        ' to the next one, so cleanup continues past problem files.
        On Error Resume Next
        'clean up the temp files in the temp folder and its sub-folders:
        Dim tempFolder As String = GetTempDirectory()

        Dim idx1 As Integer = 0

        ' otherFolder is used only if it exists; otherwise the default temp folder is cleaned. The
        ' recursive call below passes a subfolder through this parameter.
        If otherFolder.Length > 0 Then
            If Directory.Exists(otherFolder) Then
                tempFolder = otherFolder
            End If
        End If
        Dim tempFiles As String() = Directory.GetFiles(tempFolder)

        If tempFiles.Length > 0 Then

            For idx1 = 0 To tempFiles.GetUpperBound(0)
                If tempFiles(idx1).Length > 0 Then
                    ' .bmp files survive unless deleteBMPFiles is True. DeleteTempFile also leaves
                    ' any file that has a "~$" companion.
                    If tempFiles(idx1).ToLower.EndsWith(".bmp") = False Or _
                    deleteBMPFiles = True Then
                        DeleteTempFile(tempFiles(idx1))
                    End If
                End If
            Next
        End If

        Dim idx3 As Integer = 0
        Dim sdirArray As String() = Directory.GetDirectories(tempFolder)
        If sdirArray IsNot Nothing Then
            For idx3 = 0 To sdirArray.GetUpperBound(0)
                tempFiles = Directory.GetFiles(sdirArray(idx3))
                If tempFiles IsNot Nothing Then
                    For idx1 = 0 To tempFiles.GetUpperBound(0)
                        If tempFiles(idx1).ToLower.EndsWith(".bmp") = False Or _
                        deleteBMPFiles = True Then
                            DeleteTempFile(tempFiles(idx1))
                        End If
                    Next
                End If

                ' A subfolder with its own subfolders is cleaned recursively but is not removed in
                ' this pass. The recursive call does not pass deleteBMPFiles, so .bmp files at
                ' deeper levels are always kept.
                Dim doDelete As Boolean = True
                Dim dirList As String() = Directory.GetDirectories(sdirArray(idx3))
                If dirList IsNot Nothing Then
                    If dirList.Length > 0 Then
                        'recursive:
                        CleanupTempFiles(sdirArray(idx3))
                        doDelete = False
                    End If
                End If

                ' Only a subfolder left with no files is removed. Directory.Delete without the
                ' recursive flag would refuse a non-empty folder anyway.
                If doDelete Then
                    If Directory.Exists(sdirArray(idx3)) Then
                        Dim remainingFiles As String() = Directory.GetFiles(sdirArray(idx3))
                        If remainingFiles Is Nothing Then
                            Directory.Delete(sdirArray(idx3))
                        Else
                            If remainingFiles.Length = 0 Then
                                Directory.Delete(sdirArray(idx3))
                            End If
                        End If
                    End If
                End If
            Next
        End If

        tempFiles = Nothing

    End Sub

    ''' <summary>
    ''' Deletes one file unless it appears to be open, judged by a sibling file with the same name
    ''' prefixed by "~$".
    ''' </summary>
    Private Sub DeleteTempFile(ByVal fileName As String)
        On Error Resume Next
        If File.Exists(fileName) Then
            Dim lFile As String = Path.GetFileName(fileName)
            ' For "C:\t\Plan.docx" the check looks for "C:\t\~$Plan.docx". A file whose own name
            ' starts with "~$" checks itself, so such files are never deleted here.
            If lFile.StartsWith("~$") = False Then lFile = fileName.Replace(lFile, "~$" & lFile)
            If File.Exists(lFile) = False Then
                File.Delete(fileName)
            End If
        End If
    End Sub

#End Region

#Region "Format Text Methods"

    ''' <summary>
    ''' Empties a folder but keeps the folder itself. In the top level it deletes every file except
    ''' .dat and .bmp. Each subfolder is first emptied recursively and then removed completely by
    ''' DeleteFolder, so .dat and .bmp files are kept only at the top level.
    ''' </summary>
    Friend Sub DeleteDirectoryContents(ByVal dirPath As String)
        Dim subDirList As String()
        Dim tFile As String = ""
        Dim tDir As String = ""
        Dim idx As Integer = 0
        Try
            If dirPath.Length > 0 Then
                If Directory.Exists(dirPath) Then
                    'delete files in root of directory:
                    subDirList = Directory.GetFiles(dirPath)
                    If subDirList IsNot Nothing Then
                        For idx = 0 To subDirList.GetUpperBound(0)
                            tFile = subDirList(idx).ToLower
                            If tFile.Length > 0 Then
                                If tFile.EndsWith(".dat") = False Then
                                    If tFile.EndsWith(".bmp") = False Then
                                        File.Delete(tFile)
                                    End If
                                End If
                            End If
                        Next
                    End If

                    subDirList = Directory.GetDirectories(dirPath)
                    If subDirList IsNot Nothing Then
                        For idx = 0 To subDirList.GetUpperBound(0)
                            If subDirList(idx) IsNot Nothing Then
                                tDir = subDirList(idx).ToString
                                If tDir.Length > 0 Then
                                    'recursive:
                                    DeleteDirectoryContents(tDir)
                                    DeleteFolder(tDir)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ' Failures are logged with the folder path and no message box is shown.
            WriteErrorLog("DeleteDirectoryContents Error (PTH: " & dirPath & ")" & ControlChars.NewLine & ex.Message, _
                          ex.ToString, False)
        Finally
            subDirList = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Recursive delete of a whole folder. On Error Resume Next discards any failure, such as a
    ''' file still in use.
    ''' </summary>
    Friend Sub DeleteFolder(ByVal strPath As String)
        On Error Resume Next
        Dim oInfo As New DirectoryInfo(strPath)
        oInfo.Delete(True)
    End Sub

    ''' <summary>
    ''' Turns a raw value into display text according to a format code. Numeric and date codes apply
    ''' only when the value parses, marker codes pass the value through, and unknown codes go to
    ''' String.Format. On an exception, the value is returned as far as it had been changed.
    ''' </summary>
    Friend Function FormatDisplayText(ByVal itemValue As String, _
                                  ByVal formatText As String) As String
        Dim U As String = itemValue
        Dim curfmtText As String = ""

        Try
            If formatText Is Nothing Then
                formatText = ""
            End If

            ' "x" is treated the same as no format, and so is Nothing.
            If formatText = "x" Then
                formatText = ""
            End If

            ' An empty value or an empty format returns the input unchanged.
            If itemValue.Length > 0 And formatText.Length > 0 Then
                Select Case formatText
                    ' The "--" codes show "--" for zero. For example, "c2--" with "0" gives "--",
                    ' while with "1234.5" the code becomes "c2", the scale digit 2 is taken from
                    ' its last character, and FormatCurrency gives grouped currency with two
                    ' decimals.
                    Case "c0--", "c2--", "n0--", "n1--", _
                         "n2--", "p0--", "p1--", "p2--" : If itemValue.Length = 0 Then
                            itemValue = "--"
                        ElseIf IsNumeric(itemValue) Then
                            If CDbl(itemValue) = 0 Then
                                itemValue = "--"
                            Else
                                'strip out the "--" from the format text:
                                formatText = formatText.Replace("--", "")
                                curfmtText = formatText.Substring(formatText.Length - 1)
                                If Not IsNumeric(curfmtText) Then
                                    'no scale digit so default to "2":
                                    curfmtText = "2"
                                End If
                                'now format the number accordingly:
                                If formatText.StartsWith("c") Then
                                    itemValue = FormatCurrency(CDbl(itemValue), CInt(curfmtText), TriState.UseDefault, TriState.True, TriState.UseDefault)
                                ElseIf formatText.StartsWith("p") Then
                                    itemValue = FormatPercent(CDbl(itemValue), CInt(curfmtText), TriState.UseDefault, TriState.True, TriState.UseDefault)
                                Else
                                    itemValue = FormatNumber(CDbl(itemValue), CInt(curfmtText), TriState.UseDefault, TriState.True, TriState.UseDefault)
                                End If
                            End If
                        End If
                    ' A date in the year 1900 is shown as blank, and every other date in short
                    ' form.
                    Case "date", "shortdate", "d" : If IsDate(itemValue) Then
                            If CDate(itemValue).Year = 1900 Then
                                itemValue = ""
                            Else
                                itemValue = FormatDateTime(CDate(itemValue), DateFormat.ShortDate)
                            End If
                        End If
                    Case "longdate", "dd" : If IsDate(itemValue) Then
                            itemValue = FormatDateTime(CDate(itemValue), DateFormat.LongDate)
                        End If
                    ' Twelve-hour clock without seconds, for example "02:05 PM".
                    Case "time", "shorttime", "t", "short time" : If IsDate(itemValue) Then
                            itemValue = CDate(itemValue).ToString("hh:mm tt")
                        End If
                    Case "longtime", "long time", "tt" : If IsDate(itemValue) Then
                            itemValue = FormatDateTime(CDate(itemValue), DateFormat.LongTime)
                        End If
                    ' Always month-first with seconds, whatever the culture, for example
                    ' "03/07/2024 02:05:09 PM".
                    Case "shortdatetime", "dt" : If IsDate(itemValue) Then
                            itemValue = CDate(itemValue).ToString("MM/dd/yyyy") & " " & CDate(itemValue).ToString("hh:mm:ss tt")
                        End If
                    ' CLng rounds to the nearest whole number, with ties going to the even one:
                    ' "2.5" gives "2" and "3.5" gives "4".
                    Case "nt" : If IsNumeric(itemValue) Then
                            itemValue = CLng(itemValue).ToString
                        End If
                    ' "number" is treated as "n2". The last character of the code is the number of
                    ' decimals, so "n4" formats "3.14159" as "3.1416".
                    Case "n0", "n1", "n2", "n3", "n4", _
                         "n5", "n6", "n7", "n8", "number" : If formatText = "number" Then
                            formatText = "n2"
                        End If
                        If IsNumeric(itemValue) Then
                            curfmtText = formatText.Substring(formatText.Length - 1)
                            If Not IsNumeric(curfmtText) Then
                                'no scale digit so default to "2":
                                curfmtText = "2"
                            End If
                            itemValue = FormatNumber(CDbl(itemValue), CInt(curfmtText), TriState.UseDefault, TriState.True, TriState.UseDefault)
                        End If
                    ' A trailing "x" is removed, the number formatted to two decimals and the "x"
                    ' put back. For example, "3.456x" becomes "3.46x".
                    Case "n2x" : itemValue = itemValue.TrimEnd(New Char() {"x"c})
                        If IsNumeric(itemValue) Then
                            itemValue = FormatNumber(CDbl(itemValue), 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                            itemValue = itemValue & "x"
                        End If
                    Case "c0", "c1", "c2", "c3", "c4", "currency" : If formatText = "currency" Then
                            formatText = "c2"
                        End If
                        If IsNumeric(itemValue) Then
                            curfmtText = formatText.Substring(formatText.Length - 1)
                            If Not IsNumeric(curfmtText) Then
                                'no scale digit so default to "2":
                                curfmtText = "2"
                            End If
                            itemValue = FormatCurrency(CDbl(itemValue), CInt(curfmtText), TriState.UseDefault, TriState.True, TriState.UseDefault)
                        End If
                    Case "n" : 'no formatting, do nothing; just return the incoming value
                    ' The scale is the text after "p", so "p2" gives 2. A value written with "%"
                    ' is divided by 100 first, so "45%" and "0.45" both give "45.00%", while "45"
                    ' gives "4,500.00%".
                    Case "p0", "p1", "p2", "p3", "p4", "p5", "p6", "p7", "p8", "percent" : If formatText = "percent" Then
                            formatText = "p2"
                        End If
                        Dim pctScale As Integer = 0
                        If itemValue.Length > 0 Then
                            'this probably wont work with decimal values; if a percent symbol exists or the actual text value is >1
                            pctScale = CInt(formatText.Substring(1))
                            Dim chkPct As Boolean = (itemValue.Contains("%"))
                            itemValue = itemValue.Replace("%", "")
                            If IsNumeric(itemValue) Then
                                If chkPct Then
                                    itemValue = CDbl(itemValue) / 100
                                End If
                            End If
                        Else
                            itemValue = "0"
                        End If
                        itemValue = FormatPercent(itemValue, pctScale, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    Case "upper" : itemValue = itemValue.ToUpper
                    Case "lower" : itemValue = itemValue.ToLower
                    Case "proper" : itemValue = StrConv(itemValue, VbStrConv.ProperCase)
                    Case "phone" : itemValue = FormatPhoneNumber(itemValue)
                    Case "zip" : itemValue = FormatZipCode(itemValue)
                    ' Two-letter values are taken as state codes and upper-cased, and longer names
                    ' are put into proper case.
                    Case "state" : If itemValue.Length = 2 Then
                            itemValue = itemValue.ToUpper
                        Else
                            itemValue = StrConv(itemValue, VbStrConv.ProperCase)
                        End If
                    ' These codes mark behaviour handled elsewhere and leave the text as it is.
                    Case "sys", "dup", "pwd", "email", "website", "url", "attach", "attachfile", "attachcomp", "attachimg", "nogrid", "nowrap"
                        'do nothing
                    Case Else
                        'this code will use string.Format to handle any other format syntax not identified above.
                        If formatText.Length > 0 And itemValue.Length > 0 Then
                            ' The code is passed as a composite format item, for example
                            ' "{0:0.0}".
                            itemValue = String.Format("{0:" & formatText & "}", itemValue)
                        End If
                End Select
                U = itemValue
            End If

        Catch ex As Exception
            U = itemValue
            WriteErrorLog("FormatDisplayText:" & ControlChars.NewLine & ex.Message & _
                          ControlChars.NewLine & ex.ToString)
        End Try
        'returns string:
        Return U
    End Function

    ''' <summary>
    ''' Strips punctuation and any extension, then lays out the digits by count: 12, 10 or 7 digits
    ''' get dashes or parentheses. Any other count returns the input unchanged.
    ''' </summary>
    Friend Function FormatPhoneNumber(ByVal itemValue As String, _
                                      Optional ByVal useParentheses As Boolean = False) As String
        Dim U As String = itemValue
        Dim cleanUp As String = ""

        Dim idx As Integer = 0

        Try
            cleanUp = itemValue.Replace("-", "")

            ' Everything from "ext" or "x" onward is dropped. For example, "(555) 123-4567 x12"
            ' becomes "(555) 1234567 " here and, after the removals below, "5551234567", which
            ' formats as "555-123-4567".
            If cleanUp.ToLower.Contains("ext") Then
                cleanUp = cleanUp.Substring(0, cleanUp.IndexOf("ext"))
            ElseIf cleanUp.ToLower.Contains("x") Then
                cleanUp = cleanUp.Substring(0, cleanUp.IndexOf("x"))
            End If

            cleanUp = cleanUp.Replace("+", "")
            cleanUp = cleanUp.Replace("(", "")
            cleanUp = cleanUp.Replace(")", "")
            cleanUp = cleanUp.Replace(".", "")
            cleanUp = cleanUp.Replace(",", "")
            cleanUp = cleanUp.Replace(" ", "")
            cleanUp = cleanUp.Trim

            ' When other characters remain, only the digits are kept, so "555.CALL.1234" is
            ' reduced to "5551234".
            If Not IsNumeric(cleanUp) Then
                'try to extract just the numbers in the string
                Dim newGoo As String = ""
                For idx = 0 To cleanUp.Length - 1
                    Dim myChr As String = cleanUp.Substring(idx, 1)
                    If IsNumeric(myChr) Then
                        newGoo = newGoo & myChr
                    End If
                Next
                cleanUp = newGoo.Trim
            End If

            ' Eleven digits beginning 1800 or 1888 lose the leading 1, leaving ten digits that
            ' format as "800-xxx-xxxx".
            If cleanUp.Length = 11 Then
                'check for a standard phone number with area code of 18xx where x=alpha code for a corporate branding:
                If cleanUp.StartsWith(1800) Then
                    cleanUp = cleanUp.Substring(1)
                ElseIf cleanUp.StartsWith(1888) Then
                    cleanUp = cleanUp.Substring(1)
                End If
            End If
            ' Twelve digits are split 2, 3, 3, 4 with a "+" after the first two. For example,
            ' "441234567890" gives "44+123-456-7890".
            If cleanUp.Length = 12 Then
                '+xxx-xxx-xxx-xxxx or +xxx(xxx) xxx-xxxx
                If useParentheses Then
                    U = cleanUp.Substring(0, 2) & "+" & "(" & cleanUp.Substring(2, 3) & ") "
                Else
                    U = cleanUp.Substring(0, 2) & "+" & cleanUp.Substring(2, 3) & "-"
                End If
                U = U & cleanUp.Substring(5, 3) & "-" & cleanUp.Substring(8, 4)
            ElseIf cleanUp.Length = 10 Then
                'xxx-xxx-xxxx or (xxx) xxx-xxxx
                If useParentheses Then
                    U = "(" & cleanUp.Substring(0, 3) & ") "
                Else
                    U = cleanUp.Substring(0, 3) & "-"
                End If
                U = U & cleanUp.Substring(3, 3) & "-" & cleanUp.Substring(6, 4)

            ElseIf cleanUp.Length = 7 Then
                'xxx-xxxx 
                U = cleanUp.Substring(0, 3) & "-" & cleanUp.Substring(3)

            End If
        Catch ex As Exception
            U = itemValue
            WriteErrorLog("FormatPhoneNumber:" & ControlChars.NewLine & ex.Message & _
                          ControlChars.NewLine & ex.ToString)
        End Try
        'returns string:
        Return U
    End Function

    ''' <summary>
    ''' Removes dashes and spaces. Exactly five characters are returned cleaned, and longer values
    ''' get a dash after the fifth, so "123456789" gives "12345-6789". Shorter values return the
    ''' original text.
    ''' </summary>
    Friend Function FormatZipCode(ByVal itemValue As String) As String
        Dim U As String = itemValue
        Dim cleanUp As String = ""

        Try
            cleanUp = itemValue.Replace("-", "")
            cleanUp = cleanUp.Replace(" ", "")
            cleanUp = cleanUp.Trim

            If cleanUp.Length = 5 Then
                U = cleanUp
            ElseIf cleanUp.Length > 5 Then
                cleanUp = cleanUp.Substring(0, 5) & "-" & cleanUp.Substring(5)
                U = cleanUp
            End If

        Catch ex As Exception
            U = itemValue
            WriteErrorLog("FormatZipCode:" & ControlChars.NewLine & ex.Message & _
                          ControlChars.NewLine & ex.ToString)
        End Try
        'returns string:
        Return U
    End Function
#End Region

#Region "Attached File Methods"
    Friend Function TextIsWebsite(ByVal thisText As String) As Boolean
        Dim U As Boolean = False
        Try
            'check for "http" prefix or "www" in text:
            thisText = thisText.ToLower
            If thisText.StartsWith("https://") Or _
                thisText.StartsWith("http://") Or _
                thisText.StartsWith("ftp://") Or _
                thisText.StartsWith("ftps://") Or _
                thisText.Contains("www.") Then
                U = True
            End If
        Catch ex As Exception
            U = False
            WriteToLog(ex, True)
        End Try
        'returns boolean:
        Return U
    End Function

    ''' <summary>
    ''' Splits on carriage returns only and wraps each piece in "&lt;br&gt;" and "&lt;/br&gt;". For
    ''' "a" CR LF "b", the line feed stays at the start of the second piece:
    ''' "&lt;br&gt;a&lt;/br&gt;&lt;br&gt;" LF "b&lt;/br&gt;".
    ''' </summary>
    Friend Function ConvertTextToHtml(ByVal textString As String) As String
        Dim U As String = ""
        Dim formatStringStart As String = "<br>"
        Dim formatStringEnd As String = "</br>"

        Dim stringArray As String() = textString.Split(ControlChars.Cr)
        Dim idx As Integer = 0

        Try
            For idx = 0 To stringArray.GetUpperBound(0)
                U = U & formatStringStart & stringArray(idx) & formatStringEnd
            Next
        Catch
            Return textString
        Finally
            stringArray = Nothing
        End Try

        'returns string:
        Return U
    End Function

    ''' <summary>
    ''' Wraps the text as both target and caption of an anchor, so "x.org" gives &lt;a
    ''' href="x.org"&gt;x.org&lt;/a&gt;.
    ''' </summary>
    Friend Function ConvertTextToHtmlLink(ByVal httpLink As String) As String
        Dim U As String = ""

        Try
            U = "<a href=" & Chr(34) & httpLink & Chr(34) & ">" & httpLink & "</a>"

        Catch
            Return httpLink
        End Try

        'returns string:
        Return U
    End Function
#End Region

#Region "General Utility Methods"
    ''' <summary>
    ''' Makes a name usable as a table or field name by removing punctuation and turning spaces, "@"
    ''' and "&amp;" into underscores. For example, "1st Qtr (Est.)" becomes "1st_Qtr_Est" and then
    ''' "T1st_Qtr_Est" because of its leading digit.
    ''' </summary>
    Friend Function CleanupTableName(ByVal origName As String, Optional ByVal isFieldName As Boolean = False) As String
        Dim U As String = origName

        Try
            'remove any special characters:
            U = U.Replace("(", "")
            U = U.Replace(")", "")
            U = U.Replace("-", "")
            U = U.Replace(",", "")
            U = U.Replace(".", "")
            U = U.Replace(";", "")
            U = U.Replace(":", "")
            U = U.Replace("!", "")
            U = U.Replace("@", "_")
            U = U.Replace("$", "")
            U = U.Replace("%", "")
            U = U.Replace("#", "")
            U = U.Replace("?", "")
            U = U.Replace("&", "_")
            U = U.Replace("^", "")
            U = U.Replace("&", "")
            U = U.Replace("[", "")
            U = U.Replace("]", "")
            U = U.Replace("{", "")
            U = U.Replace("}", "")
            U = U.Replace("|", "")
            U = U.Replace("/", "")
            U = U.Replace("\", "")
            U = U.Replace("*", "")
            U = U.Replace("'", "")
            U = U.Replace(Chr(34), "")
            U = U.Replace(" ", "_")
            ' Two passes of the non-overlapping replace reduce a run of up to four underscores to
            ' one. For example, "____" becomes "__" and then "_".
            U = U.Replace("__", "_")
            U = U.Replace("__", "_")
            U = U.Replace(">", "")
            U = U.Replace("<", "")
            U = U.Replace("~", "")

            ' A name that starts with a digit gets a "T" prefix. A name left empty becomes
            ' "Table1", or "Field1" when isFieldName is True.
            If U.Length > 0 Then
                If IsNumeric(U.Substring(0, 1)) Then U = "T" & U
            Else
                If isFieldName Then
                    U = "Field1"
                Else
                    U = "Table1"
                End If
            End If

        Catch ex As Exception
            WriteToLog(ex, False)
        End Try
        'returns string:
        Return U
    End Function

    Friend Sub OpenWebSite(ByVal webUrl As String)
        Try
            If webUrl.Length > 0 Then
                If Not (webUrl.ToLower.StartsWith("http")) Then
                    If Not (webUrl.ToLower.StartsWith("ftp")) Then
                        webUrl = "http://" & webUrl
                    End If
                End If
                Process.Start(webUrl)
            End If
        Catch ex As Exception
            WriteToLog(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the current log file with the application associated with .txt. It does nothing until
    ''' InitializeLogFile has set and created the file.
    ''' </summary>
    Friend Sub LogFileView()
        Dim curFile As String = _logFilePath
        Dim p1 As New Process

        Try
            If File.Exists(_logFilePath) Then

                p1.StartInfo.FileName = curFile
                p1.StartInfo.UseShellExecute = True
                p1.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                p1.Start()

            End If
        Catch ex As Exception
            WriteToLog(ex, True)
        End Try
    End Sub

#Region "Email Methods"

    ''' <summary>
    ''' Sends the log to gApp.AppEmailAddress. When gOutlook.OutlookIsActive(True) returns True, the
    ''' file goes as an attachment through gOutlook.SendEmailMessage. Otherwise the file's text
    ''' becomes the body of a mailto message.
    ''' </summary>
    Friend Sub LogFileEmail()
        Dim curFile As String = _logFilePath

        Try
            If File.Exists(_logFilePath) Then
                Dim bodyText As String = File.ReadAllText(_logFilePath)
                Dim msSubject As String = _appName & " Logs from " & Environment.UserName
                If gOutlook.OutlookIsActive(True) Then
                    Dim attachList As New ArrayList
                    attachList.Add(_logFilePath)
                    gOutlook.SendEmailMessage(gApp.AppEmailAddress, msSubject, msSubject, attachList, "", "", True, "HTML")
                Else
                    SendEmailNote(gApp.AppEmailAddress, msSubject, bodyText)
                End If
            End If
        Catch ex As Exception
            WriteToLog(ex, True)
        End Try
    End Sub

    Friend Sub SendEmailNote(ByVal emailTo As String, _
                             ByVal emailSubject As String, _
                             ByVal emailBody As String)
        ' The subject and body are URL-encoded, so "&", "#" and line breaks stay in the text.
        Dim emailString As String = "mailto:" & emailTo & " ?subject=" & Uri.EscapeDataString(emailSubject) _
            & " &body=" & Uri.EscapeDataString(emailBody)

        Try
            ' Process.Start with a mailto string hands it to the system's default mail handler,
            ' which opens a draft rather than sending.
            Process.Start(emailString)
        Catch ex As Exception
            WriteToLog(ex, True)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Lists the family names of installed fonts. Any failure returns an empty list after logging.
    ''' </summary>
    Friend Function ReadFontNames() As ArrayList
        Dim installedFontCollection As New System.Drawing.Text.InstalledFontCollection()
        Dim U As New ArrayList

        Try
            ' Get the array of FontFamily objects.
            Dim fontFamilies() As FontFamily = installedFontCollection.Families

            For Each fnt In fontFamilies
                U.Add(fnt.Name)
            Next
        Catch ex As Exception
            U.Clear()
            WriteErrorLog("ReadFontNames: " & ControlChars.NewLine _
                          & ex.Message, ex.ToString)
        End Try
        'returns arraylist:
        Return U
    End Function

#Region "Basic Encryption/Decryption"
    ''' <summary>
    ''' Scrambles a value unless IsEncrypted already accepts it, so calling this twice never
    ''' scrambles twice. An empty string counts as scrambled and is returned as it is.
    ''' </summary>
    Friend Function EncryptText(ByVal originalValue As String) As String
        Dim U As String = originalValue
        Try
            If IsEncrypted(U) = False Then
                U = ScrambleText(U)
            End If
        Catch ex As Exception
            U = originalValue
            WriteErrorLog("EncryptText:" & ControlChars.NewLine & ex.Message & _
                          ControlChars.NewLine & ex.ToString)
        End Try
        'returns encrypted string value:
        Return U
    End Function

    ''' <summary>
    ''' Unscrambles only non-empty text that IsEncrypted accepts, and returns anything else
    ''' unchanged.
    ''' </summary>
    Friend Function UnencryptText(ByVal originalValue As String) As String
        Dim U As String = originalValue

        Try
            If U.Length > 0 Then
                If IsEncrypted(U) Then
                    U = UnscrambleText(U)
                End If
            End If
        Catch ex As Exception
            U = originalValue
            WriteErrorLog("UnencryptText:" & ControlChars.NewLine & ex.Message & _
                          ControlChars.NewLine & ex.ToString)
        End Try
        'returns decrypted string value:
        Return U
    End Function

    ''' <summary>
    ''' Treats text as scrambled when its length is a multiple of three and every three-character
    ''' group is numeric. A plain value such as "123456" therefore passes as scrambled, and
    ''' EncryptText leaves it unchanged.
    ''' </summary>
    Friend Function IsEncrypted(ByVal valueText As String) As Boolean
        Dim goo As String = ""
        Dim idx As Integer = 0
        Dim U As Boolean = True
        Dim strlen As Integer = valueText.Length
        Try
            If strlen Mod 3 = 0 Then
                ' The loop adds 1 after the body's idx += 2, so groups are read starting at
                ' positions 1, 4, 7 and so on.
                For idx = 1 To valueText.Length
                    goo = Mid(valueText, idx, 3)
                    If Not IsNumeric(goo) Then
                        U = False
                        Exit For
                    End If
                    idx += 2
                Next
            Else
                U = False
            End If

        Catch ex As Exception
            U = False
            WriteErrorLog("IsEncrypted:" & ControlChars.NewLine & ex.Message & _
                          ControlChars.NewLine & ex.ToString)
        End Try

        'returns boolean:
        Return U
    End Function

    ''' <summary>
    ''' Writes each character's Asc code as three digits and reverses the whole digit string. For
    ''' "Hi": 72 and 105 give "072105", and reversing gives "501270".
    ''' </summary>
    Private Function ScrambleText(ByVal valueText As String) As String
        Dim U As String = ""
        Dim goo As String = valueText
        Dim nextGrp As String = ""
        Dim xchr As String = ""
        Dim xasc As Integer = 0
        Dim idx As Integer = 0
        Try
            For idx = 1 To valueText.Length 'do it backwards
                nextGrp = Mid(valueText, idx, 1)
                xasc = Asc(CChar(nextGrp))
                xchr = xasc.ToString
                ' Padding to three digits is what lets UnscrambleText and IsEncrypted split the
                ' text into fixed groups.
                If xchr.Length = 1 Then xchr = "0" & xchr
                If xchr.Length = 2 Then xchr = "0" & xchr
                U = U & xchr
            Next
            U = StrReverse(U)

        Catch ex As Exception
            U = goo
            WriteErrorLog("ScrambleText:" & ControlChars.NewLine & ex.Message & _
                          ControlChars.NewLine & ex.ToString)
        End Try

        'returns encrypted string value:
        Return U
    End Function

    ''' <summary>
    ''' Undoes ScrambleText by reversing the text and reading it back three digits at a time.
    ''' "501270" becomes "072105", then 072 gives "H" and 105 gives "i". Values of 256 or more are
    ''' dropped, and text shorter than three characters returns "".
    ''' </summary>
    Private Function UnscrambleText(ByVal valueText As String) As String

        Dim U As String = ""

        Dim goo As String = valueText
        Dim nextGrp As String = ""
        Dim xchr As String = ""
        Dim xasc As Integer = 0
        Dim idx As Integer = 0
        Try
            If valueText.Length > 2 Then

                valueText = StrReverse(valueText)

                For idx = 1 To valueText.Length()
                    nextGrp = Mid(valueText, idx, 3)
                    xasc = CInt(nextGrp)
                    If xasc < 256 Then
                        xchr = Chr(xasc)
                        U = U & xchr
                    End If
                    idx += 2
                Next
            End If
        Catch ex As Exception
            U = goo
            WriteErrorLog("UnscrambleText:" & ControlChars.NewLine & ex.Message & _
                          ControlChars.NewLine & ex.ToString)
        End Try

        'returns decrypted string value:
        Return U
    End Function
#End Region

#End Region

#Region "Common Dialogs"

    ''' <summary>
    ''' Shows an open-file dialog and returns the chosen path. Several choices are joined with "|".
    ''' A cancel returns "", and after three failed attempts the result is also "".
    ''' </summary>
    Friend Function ShowOpenDialog(Optional ByVal userPrompt As String = "Open File", _
                                   Optional ByVal fileExtensions As String = "*.*", _
                                   Optional ByVal currentPath As String = "", _
                                   Optional ByVal allowSelectMultiple As Boolean = False) As String
        Dim ctr As New OpenFileDialog
        Dim U As String = ""
        Dim xpath As String = ""
        Dim xtype As String = ""

        ' Static retry counter shared by every call. It allows up to two recursive retries after
        ' an exception and is reset by any call that completes.
        Static numTries As Integer
        Try
            ' An existing file preselects its name and folder. A path ending in "\" opens in that
            ' folder with "*.*" as the name.
            If IsValidFile(currentPath) Then
                xpath = Path.GetDirectoryName(currentPath)
            ElseIf currentPath.EndsWith("\") Then
                xpath = currentPath
                currentPath = xpath & "*.*"
            End If

            If userPrompt.Length = 0 Then
                userPrompt = "Open File"
            End If

            With ctr
                Dim folName As String = ""
                If currentPath.Length > 0 Then
                    folName = Path.GetFileName(currentPath)
                End If
                .FileName = folName

                If xpath.Length > 0 Then
                    .InitialDirectory = xpath
                End If
                .Title = userPrompt
                If fileExtensions.Length > 0 Then
                    ' DefaultExt is the first entry of a "|" or "/" list, so "pdf|txt" gives "pdf"
                    ' and "docx/doc" gives "docx".
                    If fileExtensions.Contains("|") Then
                        .DefaultExt = fileExtensions.Substring(0, fileExtensions.IndexOf("|"c))
                    ElseIf fileExtensions.Contains("/") Then
                        .DefaultExt = fileExtensions.Substring(0, fileExtensions.IndexOf("/"c))
                    Else
                        .DefaultExt = fileExtensions
                    End If
                    .Filter = GetFilterFromExtensions(fileExtensions)
                Else
                    .DefaultExt = ".*"
                    .Filter = _filterAllFiles
                End If
                .Multiselect = allowSelectMultiple
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    If allowSelectMultiple Then
                        If .FileNames IsNot Nothing Then
                            If .FileNames.Length > 0 Then
                                Dim gotFiles As String() = .FileNames
                                If gotFiles IsNot Nothing Then
                                    'write the filenames array out to the return variable in a single string, separated by pipe (|) chars:
                                    U = String.Join("|", gotFiles)
                                End If
                                gotFiles = Nothing
                            End If
                        End If

                    Else
                        U = .FileName
                    End If
                End If
            End With

            If U.Length > 0 Then
                ' The last path is stored in a process environment variable keyed by the text
                ' after the last dot, for example "lastpathopen-pdf". ShowSaveDialog reads it as a
                ' starting folder. With several files, the key uses the extension of the last one.
                xtype = U.Substring(U.LastIndexOf(".") + 1)
                Environment.SetEnvironmentVariable("lastpathopen" & "-" & xtype, U)
            End If
        Catch ex As Exception
            U = ""
            WriteErrorLog("ShowOpenDialog: Failed:" & ControlChars.NewLine & ex.Message, _
                          ex.ToString)
            ' The retry clears currentPath, so a bad starting path cannot fail the same way again.
            numTries += 1
            If numTries < 3 Then
                U = ShowOpenDialog(userPrompt, fileExtensions, "", allowSelectMultiple)
            End If
        Finally
            ctr.Dispose()
        End Try

        If U Is Nothing Then
            U = ""
        Else
            numTries = 0
        End If

        'returns string filename:
        Return U
    End Function

    ''' <summary>
    ''' True only for a non-empty path naming an existing file; folders give False.
    ''' </summary>
    Private Function IsValidFile(ByVal filePath As String) As Boolean
        Dim U As Boolean = False

        Try
            If filePath.Length > 0 Then
                If File.Exists(filePath) Then
                    'valid complete file path
                    U = True
                End If
            End If
        Catch ex As Exception
            U = False
            WriteToLog(ex)
        End Try

        'returns boolan:
        Return U
    End Function

    ''' <summary>
    ''' Shows a save dialog and returns the chosen path, or "" on cancel or error. The starting
    ''' folder comes from currentPath or from the last save, or failing that the last open, for the
    ''' same extension.
    ''' </summary>
    Friend Function ShowSaveDialog(Optional ByVal userPrompt As String = "Save File As", _
                                   Optional ByVal fileExtensions As String = "*.*", _
                                   Optional ByVal currentPath As String = "", _
                                   Optional ByVal saveFileName As String = "", _
                                   Optional ByVal promptToOverwrite As Boolean = True, _
                                   Optional ByVal defaultSaveAsTypeExt As String = "") As String
        Dim ctr As New SaveFileDialog
        Dim saveExt As String = ""
        Dim idx As Integer = 0

        ' When currentPath ends in a four-character extension such as ".pdf", that extension
        ' becomes the default. Otherwise the path is taken as a folder and "*.*" is appended, so
        ' GetDirectoryName below returns the folder itself.
        If currentPath.Length > 0 And defaultSaveAsTypeExt.Length = 0 Then
            saveExt = Right(currentPath, 4)
            If saveExt.Substring(0, 1) = "." Then
                saveExt = saveExt.TrimStart(New Char() {"."c})
            Else
                currentPath = currentPath & "*.*"
            End If

        Else
            If defaultSaveAsTypeExt.Length = 0 Then
                saveExt = fileExtensions
                If fileExtensions.Contains("|") Then
                    saveExt = fileExtensions.Substring(0, fileExtensions.IndexOf("|"c))
                End If
                saveExt = saveExt.Replace(".", "")
            Else
                saveExt = defaultSaveAsTypeExt
            End If
            ' The lookup may return Nothing when neither dialog has been used for this extension
            ' in the current process; the checks further down allow for that.
            currentPath = Environment.GetEnvironmentVariable("lastpathsave" & "-" & saveExt)
            If currentPath Is Nothing Then
                currentPath = Environment.GetEnvironmentVariable("lastpathopen" & "-" & saveExt)
            End If
        End If

        Dim U As String = ""
        If userPrompt.Length = 0 Then
            userPrompt = "Save File As..."
        End If

        Try
            With ctr
                .FileName = saveFileName
                If currentPath IsNot Nothing Then
                    If currentPath.Length > 0 Then
                        .InitialDirectory = Path.GetDirectoryName(currentPath)
                    End If
                End If
                .Title = userPrompt
                .OverwritePrompt = promptToOverwrite
                .Filter = GetFilterFromExtensions(fileExtensions)
                .DefaultExt = saveExt
                ' Runs only when the list has two or more pipes. FilterIndex is set to the 1-based
                ' position of the first entry containing saveExt; otherwise the dialog keeps its
                ' own default type.
                If fileExtensions.IndexOf("|") <> fileExtensions.LastIndexOf("|") Then
                    'ugly code for setting a save dialog to default to a save file type
                    'determine the index of the array split from the pipe-delimited extensions string
                    'and match it with the type of file extension that was passed in.  Otherwise,
                    'the save-as type will default to the "All Files (*.*)" type.
                    Dim fileExtArray As String() = fileExtensions.Split("|"c)
                    For idx = 0 To fileExtArray.GetUpperBound(0)
                        If fileExtArray(idx).Contains(saveExt) Then
                            ' FilterIndex counts from 1.
                            .FilterIndex = idx + 1
                            Exit For
                        End If
                    Next
                    fileExtArray = Nothing
                End If

                If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    U = .FileName
                End If
            End With
            If U.Length > 0 Then
                ' The key uses the last three characters of the chosen name, so "report.pdf" is
                ' stored under "lastpathsave-pdf".
                saveExt = Right(U, 3)
                Environment.SetEnvironmentVariable("lastpathsave" & "-" & saveExt, U)
            End If
        Catch ex As Exception
            U = ""
            WriteErrorLog("ShowSaveDialog: Failed:" & ControlChars.NewLine & ex.Message, ex.ToString)
        Finally
            ctr.Dispose()
        End Try

        If U Is Nothing Then
            U = ""
        End If

        'returns string filename:
        Return U
    End Function

    ''' <summary>
    ''' Shows a folder picker and returns the chosen folder with a trailing backslash, or "" on
    ''' cancel. A missing or empty currentPath falls back to the last folder picked in this process.
    ''' </summary>
    Friend Function ShowOpenFolder(Optional ByVal userPrompt As String = "Open Folder", Optional ByVal currentPath As String = "") As String
        Dim ctr As New System.Windows.Forms.FolderBrowserDialog
        If currentPath.Length > 0 Then

            If Directory.Exists(currentPath) = False Then
                currentPath = Environment.GetEnvironmentVariable("lastpath")
            End If
        Else
            currentPath = Environment.GetEnvironmentVariable("lastpath")
        End If

        Dim U As String = currentPath

        Try
            With ctr
                .ShowNewFolderButton = True
                .SelectedPath = currentPath

                If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    U = ctr.SelectedPath
                    'append trailing backslash character:
                    If Not U.EndsWith("\") Then U = U & "\"
                Else
                    U = ""
                End If
            End With
            If U Is Nothing Then
                U = ""
            End If

            If U.Length > 0 Then
                Environment.SetEnvironmentVariable("lastpath", U)
            End If
        Catch ex As Exception
            ' On an exception, the starting path is returned instead of "".
            U = currentPath
            WriteErrorLog("ShowOpenFolder: Failed:" & ControlChars.NewLine & ex.Message, ex.ToString)
        Finally
            ctr.Dispose()
        End Try

        'returns path string:
        Return U
    End Function

    ''' <summary>
    ''' Returns the picked colour, or currentColor unchanged on cancel or error.
    ''' </summary>
    Friend Function ShowColorDialog(ByVal currentColor As System.Drawing.Color, _
                                    Optional ByVal showFullDialog As Boolean = True) As System.Drawing.Color
        Dim ctr As New System.Windows.Forms.ColorDialog
        Dim U As System.Drawing.Color = currentColor

        Try
            With ctr
                .AllowFullOpen = True
                .FullOpen = showFullDialog
                .AnyColor = True
                .Color = currentColor

                If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    U = .Color
                End If

            End With
        Catch ex As Exception
            WriteErrorLog("ShowColorDialog" & ControlChars.NewLine & ex.Message, ex.ToString, True)
        Finally
            ctr.Dispose()
        End Try
        'returns color:
        Return U
    End Function

    ''' <summary>
    ''' Lets the user pick a font and colour and applies them directly to txtBox. The return value
    ''' only reports whether the user confirmed.
    ''' </summary>
    Friend Function ShowFontDialog(ByVal txtBox As System.Windows.Forms.TextBox) As Boolean
        Dim ctr As New System.Windows.Forms.FontDialog
        Dim U As Boolean = False

        Try
            With ctr
                .ShowColor = True
                .Font = txtBox.Font
                .Color = txtBox.ForeColor

                If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    txtBox.Font = .Font
                    txtBox.ForeColor = .Color
                    U = True
                Else
                    ' txtBox is ByVal, so cancelling drops only this local reference; the
                    ' caller's text box stays as it was.
                    txtBox = Nothing
                End If

            End With
        Catch ex As Exception
            U = False
            WriteErrorLog("ShowFontDialog" & ControlChars.NewLine & ex.Message, ex.ToString, True)
        Finally
            ctr.Dispose()
        End Try
        'returns boolean font returned:
        Return U
    End Function

    ''' <summary>
    ''' Turns a pipe-separated list such as "pdf|*.txt" into dialog filter pairs. "*" and "." are
    ''' stripped before each entry is matched. Unknown entries are skipped, so a list of only
    ''' unknown extensions yields "". An empty list or any error gives All Files.
    ''' </summary>
    Private Function GetFilterFromExtensions(ByVal fileExtensions As String) As String
        Dim U As String = ""
        Dim newFilter As String = ""
        Dim fileArray As String() = Nothing

        Dim idx As Integer = 0

        Try
            If fileExtensions.Length > 0 Then
                fileArray = fileExtensions.Split("|"c)
                For idx = 0 To fileArray.GetUpperBound(0)
                    newFilter = ""
                    Dim curExtension As String = fileArray(idx).Replace("*", "")
                    curExtension = curExtension.Replace(".", "")
                    Select Case curExtension.ToLower
                        Case "pdf" : newFilter = _filterPDF
                        Case "doc", "docx", "docx/doc", "doc/docx" : newFilter = _filterWord
                        Case "xls", "xlsm", "xlsx", "xlsx/xlsm/xls" : newFilter = _filterExcel
                        Case "mdb", "accdb", "mdb/accdb" : newFilter = _filterAccess
                        Case "sdf" : newFilter = _filterSQLCE
                        Case "txt" : newFilter = _filterText
                        Case "tsv" : newFilter = _filterTSV
                        Case "csv" : newFilter = _filterCSV
                        Case "dbf" : newFilter = _filterDBF
                        Case "bdf" : newFilter = _filterBDF
                        Case "xml" : newFilter = _filterXML
                        Case "rtf" : newFilter = _filterRTF
                        Case "ini" : newFilter = _filterINI
                        Case "bak" : newFilter = _filterBAK
                        Case "bmp" : newFilter = _filterBMP
                        Case "jpg" : newFilter = _filterJPG
                        Case "gif" : newFilter = _filterGIF
                        Case "png" : newFilter = _filterPNG
                        Case "tiff" : newFilter = _filterTIFF
                        Case "wmf" : newFilter = _filterWMF
                        Case "ico" : newFilter = _filterICON
                        ' An entry that is empty after stripping, such as "*.*", replaces
                        ' everything gathered so far with the All Files filter and ends the loop.
                        Case "" : U = _filterAllFiles : Exit Try
                        Case Else : newFilter = ""
                    End Select

                    If newFilter.Length > 0 Then
                        If U.Length > 0 Then
                            U = U & _delimPipe & newFilter
                        Else
                            U = newFilter
                        End If
                    End If
                Next
            Else
                U = _filterAllFiles
            End If
        Catch ex As Exception
            U = _filterAllFiles
            WriteErrorLog("GetFilterFromExtensions" & ControlChars.NewLine & ex.Message, ex.ToString)
        End Try
        fileArray = Nothing

        'returns dialog filters:
        Return U
    End Function

    ''' <summary>
    ''' Returns the printer settings confirmed in the dialog, or the ones passed in when the user
    ''' cancels.
    ''' </summary>
    Friend Function ShowPrintSetupDialog(ByVal currentSettings As System.Drawing.Printing.PrinterSettings) As System.Drawing.Printing.PrinterSettings
        Dim U As PrinterSettings = currentSettings
        Dim dlg As New PrintDialog
        Try
            With dlg
                .PrinterSettings = currentSettings
                If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    U = dlg.PrinterSettings
                End If
            End With
        Catch ex As Exception
            WriteToLog(ex, True)
        Finally
            dlg = Nothing
        End Try
        'returns printer setting object:
        Return U
    End Function

    ''' <summary>
    ''' Returns the page settings confirmed in the dialog, or the ones passed in when the user
    ''' cancels.
    ''' </summary>
    Friend Function ShowPageSetupDialog(ByVal currentSettings As System.Drawing.Printing.PageSettings) As System.Drawing.Printing.PageSettings
        Dim U As PageSettings = currentSettings
        Dim dlg As New PageSetupDialog
        Try
            With dlg
                .PageSettings = U
                If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    U = dlg.PageSettings
                End If
            End With
        Catch ex As Exception
            WriteToLog(ex, True)
        Finally
            dlg = Nothing
        End Try
        'returns page setting object:
        Return U
    End Function

#End Region

#Region "Logging and Error Handling"
    ''' <summary>
    ''' Sets _logFilePath once per process to "&lt;UserFolderPath&gt;&lt;user name&gt;.txt". If the
    ''' file is missing, it creates the folder and writes a header line. All errors are swallowed,
    ''' because this runs from inside WriteErrorLog.
    ''' </summary>
    Friend Sub InitializeLogFile()

        Dim userName As String = Environment.UserName
        Try
            If _logFilePath.Length = 0 Then
                _logFilePath = UserFolderPath()
                _logFilePath = _logFilePath & userName & ".txt"

                If Not File.Exists(_logFilePath) Then
                    Dim firstMsg As String = "Log File Created by " & userName _
                        & System.DateTime.Now.ToShortDateString & " " _
                        & System.DateTime.Now.ToShortTimeString()
                    ' On a first start the user folder does not exist yet.
                    Directory.CreateDirectory(UserFolderPath())
                    File.AppendAllText(_logFilePath, firstMsg & _nLine & _break & _nLine)
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds a readable message from an exception, adding the calling method and any note, and
    ''' hands it to WriteErrorLog together with the full exception text. On Error Resume Next keeps
    ''' logging from raising new errors.
    ''' </summary>
    Friend Sub WriteToLog(ByRef ex As Exception, _
                Optional ByVal showErrorMessage As Boolean = False, _
                Optional ByVal additionalInfo As String = "")
        On Error Resume Next
        Dim displayMessage As String = ""
        Dim callingMethod As String = ""
        If (ex IsNot Nothing) Then
            displayMessage = ex.Message

            ' A known database truncation message is replaced by plain advice, and in that case no
            ' source or method details are added.
            If displayMessage.ToLower.Contains("string or binary data would be truncated") Then
                displayMessage = "You are attempting to save this record where the text in one or more fields is too long." _
                                 & ControlChars.NewLine & ControlChars.NewLine & "Please review your entries and adjust the text as needed."
            Else
                callingMethod = ErrorCallingFunction(ex)

                If callingMethod.Length > 0 Then
                    displayMessage = displayMessage & ControlChars.NewLine & ControlChars.NewLine _
                    & "Code Source: " & callingMethod
                End If
                If additionalInfo.Length > 0 Then
                    displayMessage = displayMessage & ControlChars.NewLine _
                    & "NOTE: " & additionalInfo
                End If

                ' The exception's Source is put at the front, so the logged line reads "<source>:
                ' <message> ... Code Source: <method>".
                displayMessage = ex.Source & ": " & displayMessage
            End If
        ElseIf additionalInfo.Length > 0 Then
            displayMessage = ex.Source & ": " & additionalInfo
            showErrorMessage = True
        End If

        If displayMessage.Length > 0 Then
            WriteErrorLog(displayMessage, ex.ToString, showErrorMessage)
        End If
    End Sub

    ''' <summary>
    ''' Picks the method name out of the stack trace. It scans the space-separated tokens from the
    ''' end for the last "at" and keeps the following token up to its "(". The _appName prefix is
    ''' removed, and "[Ln: n]" is appended when the trace ends with ":line n".
    ''' </summary>
    Private Function ErrorCallingFunction(ByRef errObj As Exception) As String
        On Error Resume Next
        Dim U As String = ""
        Dim stackDetail As String() = Nothing
        If (errObj IsNot Nothing) Then
            stackDetail = errObj.StackTrace.ToString.Split(CChar(" "))
            If stackDetail IsNot Nothing Then
                Dim idx As Integer = 0
                For idx = stackDetail.Length - 1 To 0 Step -1
                    If stackDetail(idx).ToLower = "at" Then
                        U = stackDetail(idx + 1)
                        If U.Contains("(") Then
                            U = U.Substring(0, U.IndexOf("("))
                        End If
                        If U.StartsWith(_appName) Then U = U.Replace(_appName, "")
                        Exit For
                    End If
                Next

                idx = stackDetail.GetUpperBound(0) - 1

                If stackDetail(idx).EndsWith(":line") And IsNumeric(stackDetail(idx + 1)) Then
                    U = U & " " & "[Ln: " & stackDetail(idx + 1) & "]"
                End If
            End If
        End If
        stackDetail = Nothing

        'returns string:
        Return U
    End Function

    ''' <summary>
    ''' Appends a timestamped entry to the log file, with the technical text on the next line when
    ''' given, followed by a dash separator. The message box shows only userMessage.
    ''' </summary>
    Friend Sub WriteErrorLog(ByVal userMessage As String, _
                             Optional ByVal techMessage As String = "", _
                             Optional ByVal showErrorMessage As Boolean = False)
        On Error Resume Next
        InitializeLogFile()
        Dim msgTime As String = System.DateTime.Now.ToShortDateString _
                    & " " & System.DateTime.Now.ToShortTimeString
        Dim msg As String = userMessage
        If techMessage.Length > 0 Then
            msg = userMessage & ControlChars.NewLine & techMessage
        End If
        'append any new content to the log file:
        File.AppendAllText(_logFilePath, msgTime & " " & msg _
                           & _nLine & _break & _nLine)

        ' While a debugger is attached, every logged error also shows a message box.
        If Debugger.IsAttached Then
            showErrorMessage = True
        End If

        If showErrorMessage Then
            MessageBox.Show(userMessage, "More Information", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

#End Region

#Region "Process and File Properties"
    ''' <summary>
    ''' Length of the file in bytes, or 0 for an empty path. A missing file throws inside, which is
    ''' logged with a message box and also returns 0.
    ''' </summary>
    Friend Function FileSize(ByVal filePath As String) As Long
        Dim U As Long = 0
        Try
            If filePath.Length > 0 Then
                Dim finfo As New FileInfo(filePath)
                U = finfo.Length
                finfo = Nothing
            End If
        Catch ex As Exception
            WriteToLog(ex, True)
        End Try

        'returns long integer:
        Return U
    End Function

    ''' <summary>
    ''' Starts a file through the shell. intOption 0 opens it, minimised if asked, with folders
    ''' always opened normally. intOption 10 opens it normally, and intOption 1 sends it to the
    ''' printer with the "Print" verb. Any other value starts it with default settings. It returns
    ''' False when starting throws.
    ''' </summary>
    Friend Function LaunchFile(ByVal filePath As String, ByVal intOption As Integer, _
                                Optional ByVal minimizeOpenFile As Boolean = False) As Boolean
        Dim U As Boolean = True
        Dim p1 As New Process

        Try
            p1.StartInfo.FileName = filePath

            If intOption = 0 Then
                p1.StartInfo.UseShellExecute = True
                If filePath.EndsWith("\") Then
                    p1.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                Else
                    If minimizeOpenFile Then
                        p1.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
                    Else
                        p1.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    End If
                End If
            ElseIf intOption = 10 Then
                p1.StartInfo.UseShellExecute = True
                p1.StartInfo.WindowStyle = ProcessWindowStyle.Normal

            ElseIf intOption = 1 Then
                ' Printing runs hidden. The Finally block then waits for the started program to go
                ' idle and closes its main window.
                p1.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                p1.StartInfo.Verb = "Print"
            End If

            p1.Start()

        Catch ex As Exception
            WriteToLog(ex)
            U = False
        Finally
            ' For the print verb, the launched program is given time to become idle and is then
            ' asked to close its main window, once it was started.
            If intOption = 1 And U Then
                If Not p1.HasExited Then
                    p1.WaitForInputIdle()
                    p1.CloseMainWindow()
                    p1.Close()
                End If
            End If
        End Try

        'returns Boolean (success/fail to process/state = OPEN when done):
        Return U
    End Function

#End Region

#Region ".NET Version Info"
    ''' <summary>
    ''' Checks the installed .NET Framework 4.x release against _minDotNetVersionRequired. If it is
    ''' too old or cannot be read, a message box is shown and False is returned.
    ''' </summary>
    Friend Function ValidateDotNetVersion() As Boolean
        Dim U As Boolean = False
        Dim minVer As String = _minDotNetVersionRequired

        Try
            Dim requiredMinimumVersionNumber As Integer = 0

            minVer = minVer.Replace(".", "")
            requiredMinimumVersionNumber = CInt(minVer)

            If Not ValidateRequiredDotNetVersion(requiredMinimumVersionNumber) Then

                MessageBox.Show("This application requires a minimum .NET Framework Version of " & _minDotNetVersionRequired _
                                & ".  Please visit the download page on our website for a link to the Microsoft installer for this system upgrade.", _
                                ".NET " & _minDotNetVersionRequired & " Version Required", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)

                Exit Try
            End If

            U = True

        Catch ex As Exception
            WriteToLog(ex, True)
            U = False
        End Try

        'returns boolean:
        Return U
    End Function

    ''' <summary>
    ''' Compares the detected version on the same three-digit scale. For example, 462 against a
    ''' required 461 passes. A detected 0, meaning no readable release, always fails.
    ''' </summary>
    Friend Function ValidateRequiredDotNetVersion(ByVal requiredVersion As Integer) As Boolean
        Dim U As Boolean = False
        Try
            Dim versionNumber As Integer = CInt(GetVersion())
            If versionNumber > 0 Then
                If versionNumber >= requiredVersion Then
                    U = True
                End If
            End If
        Catch ex As Exception
            WriteToLog(ex)
        End Try

        'returns boolean:
        Return U
    End Function

    ''' <summary>
    ''' Reads the "Release" value from the 64-bit view of HKLM under the NDP v4 Full key. It returns
    ''' the mapped version as text, or "0" when the key or value is absent or unreadable.
    ''' </summary>
    Private Function GetVersion() As String
        Dim U As Integer = 0

        Try
            Using ndpKey As Microsoft.Win32.RegistryKey =
            RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine,
                    Microsoft.Win32.RegistryView.Registry64).OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full\")

                If ndpKey IsNot Nothing Then
                    Dim value As Object = ndpKey.GetValue("Release")

                    If value IsNot Nothing Then
                        U = CheckFor45PlusVersion(CInt(value))
                    End If
                End If
            End Using

        Catch ex As Exception
            WriteToLog(ex)
        End Try

        'returns string value:
        Return U
    End Function

    ''' <summary>
    ''' Maps a release number to a three-digit version by testing thresholds from highest to lowest,
    ''' so the first match wins. For example, 394802 gives 462 and 394254 gives 461. Anything below
    ''' the lowest threshold gives 0. New thresholds must keep this descending order.
    ''' </summary>
    Private Function CheckFor45PlusVersion(ByVal releaseKey As Integer) As Integer
        Dim U As Integer = 0
        Try
            Select Case True
                Case releaseKey >= 528040 : U = 480
                Case releaseKey >= 461808 : U = 472
                Case releaseKey >= 461308 : U = 471
                Case releaseKey >= 460798 : U = 470
                Case releaseKey >= 394802 : U = 462
                Case releaseKey >= 394254 : U = 461
                Case releaseKey >= 393295 : U = 460
                Case releaseKey >= 379893 : U = 452
                Case releaseKey >= 378675 : U = 451
                Case releaseKey >= 378389 : U = 450
            End Select

        Catch ex As Exception
            WriteToLog(ex)
        End Try

        'returns numeric value:
        Return U
    End Function
#End Region

#Region "Version Info"
    ''' <summary>
    ''' With useFormat, returns "Release Major.Minor.Build" with Minor padded to two digits;
    ''' Revision is passed but has no placeholder. Without it, the three numbers are joined with no
    ''' separators.
    ''' </summary>
    Friend Function VersionBuild(Optional ByVal useFormat As Boolean = False) As String
        Dim U As String = ""
        Dim printformat = "Release {0}.{1:00}.{2}"

        Try
            If useFormat Then
                U = String.Format(printformat, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)
            Else
                U = My.Application.Info.Version.Major & My.Application.Info.Version.Minor & My.Application.Info.Version.Build
            End If
        Catch ex As Exception
            WriteToLog(ex, True)
        End Try

        'returns string value:
        Return U
    End Function

#End Region

#Region "Additional Dialogs"
    ''' <summary>
    ''' Hands the list to dlgInfo.ShowListBox and returns its result, or "" after a logged error.
    ''' </summary>
    Friend Function ShowListBox(ByRef listItems() As String, _
                                ByVal dialogCaption As String, _
                                ByVal userPrompt As String) As String
        Dim U As String = ""
        Dim dialogListBox As New dlgInfo

        Try
            U = dialogListBox.ShowListBox(listItems, dialogCaption, userPrompt)
        Catch ex As Exception
            WriteToLog(ex, True)
        Finally
            dialogListBox = Nothing
        End Try

        'returns a string:
        Return U
    End Function

    ''' <summary>
    ''' Hands the list to dlgInfo.ShowCheckListBox and returns its result. After a logged error the
    ''' result is Nothing rather than an empty list, so callers must test for Nothing.
    ''' </summary>
    Friend Function ShowCheckListBox(ByRef listItems As List(Of String), _
                                     ByVal dialogCaption As String, _
                                     ByVal userPrompt As String) As List(Of String)
        Dim U As List(Of String) = Nothing
        Dim dialogCheckListBox As New dlgInfo

        Try
            U = dialogCheckListBox.ShowCheckListBox(listItems, dialogCaption, userPrompt)
        Catch ex As Exception
            WriteToLog(ex, True)
        Finally
            dialogCheckListBox = Nothing
        End Try

        'returns a list of strings:
        Return U
    End Function

    ''' <summary>
    ''' Passes the dates to dlgCalendar.ShowCalendar. Any exception gives "" and is not logged.
    ''' </summary>
    Friend Function ShowCalendar(ByVal currentDate As String, _
                                 Optional ByVal endDate As String = "") As String
        Dim U As String = ""
        Dim dlgCal As New dlgCalendar

        Try
            U = dlgCal.ShowCalendar(currentDate, endDate)
        Catch ex As Exception
            U = ""
        Finally
            dlgCal = Nothing
        End Try

        'returns a date value as a string:
        Return U
    End Function

    ''' <summary>
    ''' Passes the value to dlgCalculator.ShowCalculator. Any exception gives "" and is not logged.
    ''' </summary>
    Friend Function ShowCalculator(ByRef currentValue As String) As String
        Dim U As String = ""
        Dim dlgCalc As New dlgCalculator

        Try
            U = dlgCalc.ShowCalculator(currentValue)
        Catch ex As Exception
            U = ""
        Finally
            dlgCalc = Nothing
        End Try

        'returns a numeric value in string variable format:
        Return U
    End Function

    ''' <summary>
    ''' Passes everything to dlgMemoEditor.ShowTextEditor. textColor defaults to 0 because Nothing
    ''' for an Integer is zero. Failures return "" and show a message.
    ''' </summary>
    Friend Function ShowTextEditor(ByVal originalText As String, _
                                    Optional ByVal textFont As System.Drawing.Font = Nothing, _
                                    Optional ByVal textColor As Integer = Nothing, _
                                    Optional ByVal dialogCaption As String = "", _
                                    Optional ByVal isReadOnly As Boolean = False, _
                                    Optional ByVal isSimpleUI As Boolean = False) As String
        Dim U As String = ""
        Dim dlgText As New dlgMemoEditor

        Try
            U = dlgText.ShowTextEditor(originalText, textFont, textColor, dialogCaption, isReadOnly, isSimpleUI)
        Catch ex As Exception
            U = ""
            WriteErrorLog("ShowTextEditor" & ControlChars.NewLine & ex.Message, ex.ToString, True)
        Finally
            dlgText = Nothing
        End Try

        'returns a string result:
        Return U
    End Function

#End Region

#Region "Password Generation Methods"

    ''' <summary>
    ''' Stored under "General" / "PasswordLength". A missing or non-numeric value reads as
    ''' _defPwdLen.
    ''' </summary>
    Friend Property DefaultPasswordLength() As Integer
        Get
            Dim U As String = UserPrefRead("General", "PasswordLength")
            If U.Length = 0 Then U = _defPwdLen.ToString
            If Not IsNumeric(U) Then U = _defPwdLen.ToString
            Return CInt(U)
        End Get
        Set(ByVal value As Integer)
            UserPrefSave("General", "PasswordLength", value.ToString)
        End Set
    End Property


    ''' <summary>
    ''' Builds a password from GUID hex digits, cut to _defPwdLen characters; the
    ''' DefaultPasswordLength preference is not read here. A repeated digit becomes a symbol, and
    ''' letters alternate lower and upper case. Any failure returns "".
    ''' </summary>
    Friend Function CreateRandomPassword(Optional ByVal showMessage As Boolean = True) As String
        Dim U As String = ""
        Dim setLen As Integer = _defPwdLen
        Dim prevChr As String = ""

        Dim guid As String = ""
        Dim isAlpha As Boolean = False
        Dim idx As Integer = 0

        Try
            guid = System.Guid.NewGuid().ToString()
            guid = guid.Replace("-", "")

            ' Each GUID gives 32 hex digits once the dashes are removed, so with a length of 20
            ' one GUID is always enough; longer lengths add further GUIDs.
            Do Until guid.Length >= setLen
                Dim tmp As String = System.Guid.NewGuid().ToString
                tmp = tmp.Replace("-", "")
                guid = guid & tmp
            Loop

            guid = guid.Substring(0, setLen)
            U = ""
            For idx = 0 To guid.Length - 1
                Dim curChar As String = guid.Substring(idx, 1)

                ' A digit already present in the output becomes its symbol, unless the previous
                ' output character is that same symbol, which avoids two symbols in a row. For
                ' example, "3b3" becomes "3b&" ("b" stays lower case as the first letter).
                Select Case curChar
                    Case "0" : If (idx > 0) And (U.Contains(curChar)) Then
                            If prevChr <> ">" Then
                                curChar = ">"
                            End If
                        End If
                    Case "1" : If (idx > 0) And (U.Contains(curChar)) Then
                            If prevChr <> "<" Then
                                curChar = "<"
                            End If
                        End If
                    Case "2" : If (idx > 0) And (U.Contains(curChar)) Then
                            If prevChr <> "#" Then
                                curChar = "#"
                            End If
                        End If
                    Case "3" : If (idx > 0) And (U.Contains(curChar)) Then
                            If prevChr <> "&" Then
                                curChar = "&"
                            End If
                        End If
                    Case "4" : If (idx > 0) And (U.Contains(curChar)) Then
                            If prevChr <> "!" Then
                                curChar = "!"
                            End If
                        End If
                    Case "5" : If (idx > 0) And (U.Contains(curChar)) Then
                            If prevChr <> "?" Then
                                curChar = "?"
                            End If
                        End If
                    Case "6" : If (idx > 0) And (U.Contains(curChar)) Then
                            If prevChr <> "%" Then
                                curChar = "%"
                            End If
                        End If
                    Case "7" : If (idx > 0) And (U.Contains(curChar)) Then
                            If prevChr <> "@" Then
                                curChar = "@"
                            End If
                        End If

                    Case "8" : If (idx > 0) And (U.Contains(curChar)) Then
                            If prevChr <> "\" Then
                                curChar = "\"
                            End If
                        End If
                    Case "9" : If (idx > 0) And (U.Contains(curChar)) Then
                            If prevChr <> "/" Then
                                curChar = "/"
                            End If
                        End If
                    ' Hex letters a to f alternate case, starting in lower case, so "abc" becomes
                    ' "aBc".
                    Case Else : If Not IsNumeric(curChar) Then
                            If isAlpha Then curChar = curChar.ToUpper
                            isAlpha = Not (isAlpha)
                        End If
                End Select

                U = U & curChar
                prevChr = curChar
            Next

        Catch ex As Exception
            U = ""
            WriteErrorLog("CreateRandomPassword" & ControlChars.NewLine & ex.Message, _
                          ex.ToString, showMessage)
        End Try

        'returns string:
        Return U
    End Function

    ''' <summary>
    ''' Replaces each "[field]" in the formula with that field's value from dRow, formatted by the
    ''' matching entry in fmts, which must run parallel to flds. A formula that then begins with
    ''' "IIF" is evaluated as a three-part choice.
    ''' </summary>
    Friend Function CalculateFormula(ByRef dRow As DataRow, _
                                     ByRef flds As String(), _
                                     ByRef fmts As String(), _
                                     ByVal formula As String) As String
        Dim U As String = ""
        Dim idx As Integer = 0

        Try
            If formula.Length > 0 Then
                ' The loop runs while "[" remains, but stops after a pass with no replacement.
                ' That keeps placeholders for unknown fields or literal brackets from looping
                ' forever.
                Do While formula.Contains("[")
                    Dim replacedAny As Boolean = False
                    For idx = 0 To flds.GetUpperBound(0)
                        If formula.Contains("[" & flds(idx) & "]") Then
                            replacedAny = True
                            U = ""
                            If dRow(flds(idx)) IsNot Nothing Then
                                If dRow(flds(idx)) IsNot System.DBNull.Value Then
                                    U = dRow(flds(idx)).ToString
                                End If
                            End If

                            ' A DBNull or empty value replaces the placeholder with "" and skips
                            ' formatting.
                            If U.Length > 0 And fmts(idx).Length > 0 Then
                                U = FormatDisplayText(U, fmts(idx))
                            End If
                            formula = formula.Replace("[" & flds(idx) & "]", U)
                        End If
                    Next
                    If Not replacedAny Then Exit Do
                Loop
                ' "IIF([Paid], Yes, No)" with Paid True becomes "IIF(True, Yes, No)". The text
                ' inside the parentheses splits into "True", "Yes" and "No", and CBool of the
                ' first part picks "Yes". An IIF formula without a comma returns "".
                If formula.StartsWith("IIF") Then
                    If formula.Contains(",") Then
                        Dim newFormula As String = formula.Substring(formula.IndexOf("(") + 1)
                        newFormula = newFormula.TrimEnd(New Char() {")"c})
                        Dim elements As String() = newFormula.Split(","c)
                        ' [0] = True/False
                        ' [1] = returnIfTrue
                        ' [2] = returnIfFalse
                        U = CStr(IIf(CBool(elements(0).Trim) = True, elements(1).Trim, elements(2).Trim))
                        elements = Nothing
                    End If
                Else
                    U = formula
                End If
            End If
        Catch ex As Exception
            WriteToLog(ex)
        End Try

        'returns string:
        Return U
    End Function

#End Region

End Module
