Friend NotInheritable Class gApp
   Private Shared _currentCulture As System.Globalization.CultureInfo

#Region "    Primary App Code (DO NOT EDIT!) "
   Friend Shared _connString As String = "" 'temp connection string, to allow for easier connections to the database

   Friend Shared CtrlFormLeft As Integer = 0 'used to match xOffset of top and bottom control panels on each form

   Friend Shared LicenseResultsMessage As String = ""
   Friend Shared AppLicenseKey As String = "FileJacket v8-1"
   Friend Shared AppRequiresLicense As Boolean = True 'set to TRUE if you want to restrict usage of this application
   Friend Shared DefaultDataFile As String = "FileJacket_Data.bdf" 'this is the default file your database will be saved as (*.bdf  ... if you change the moniker,
   '                                       ... then the next time you open your project, it will open the folder WITHOUT showing that moniker for QuickMenu selections
   Friend Shared AppDescription As String = "Project Management YOUR Way"
   Friend Shared AppDefaultBackcolor As Color = Color.LightSteelBlue 'change this to the default color you want ALL forms to be, unless you set them for special circumstances
   Friend Shared AppWebAddress As String = "https://vendor.example/FileJacket/"
   Friend Shared AppEmailAddress As String = "support@vendor.example"
#End Region

#Region "    Useful stuff you WILL need to change for this app! "
   Friend Shared FileFldrName As String = "_Data\_Files\" 'this is the default location for any files copied to the data file

   Friend Shared AllTables As String = "System_Settings" & "|" & "Project_List" & "|" & "Project_List_Items" & "|" & "Timeclock" & "|" & "Link_Locker" 'this is usually used ONLY when exporting

   Friend Shared TBL_Settings As String = "System_Settings"
   Friend Shared TBL_BaseTable As String = "Project_List"
   Friend Shared TBL_ItemTable As String = "Project_List_Items"
   Friend Shared TBL_Timeclock As String = "Timeclock"
   Friend Shared TBL_Links As String = "Link_Locker"

   Private Shared _webLinksSection As String = "ResetDiagram"
   Private Shared _webLinksKey As String = "Range 5B"
   Private Shared _webLinksPwdKey As String = "Range 58"
   '-----------------------------------------------------------------------------------------------------------------------
   'NOTE: YOU WILL NEED TO UPDATE THE CODE IN THE "gPrint" MODULE TO ALLOW YOU TO CREATE YOUR DIFFERENT PRINT OPTIONS
   '      Friend PrintReport(), located on frmPrint.Designer, will need to be updated to show your various listing/report options.
   '      Refer to the custom print documentation, and the gPrint module for additional information.
   '-----------------------------------------------------------------------------------------------------------------------

#End Region

   'This sub is meant to check for any missing/corrupt tables upon application opening
   'NOTE: This code should be ran right before 'RestartApplication' executes during app opening (from MAIN)
   Private Shared Sub ValidateTables()
      Dim tableList() As String = AllTables.Split("|"c)
      Dim errBase As String = ""
      Dim errItems As String = ""
      Dim designText As String = ""
      Dim idx As Integer = 0
      Try
         With tableList
            For idx = 0 To .GetUpperBound(0)
               Dim curTable As String = tableList(idx)
               Select Case curTable
                  Case TBL_Settings
                     designText = gSettings.ReadDesign
                     If designText.Length = 0 Then errBase &= "The design for System Settings could not be validated. "
                     errItems = ""
                  Case TBL_BaseTable
                     designText = gProjectList.ReadDesign
                     If designText.Length = 0 Then errBase &= "The design for Project List could not be validated. "
                  Case TBL_ItemTable
                     designText = gProjectListItems.ReadDesign
                     If designText.Length = 0 Then errItems &= "The design for Project List Items could not be validated. "
                  Case TBL_Timeclock
                     designText = gTimeclock.ReadDesign
                     If designText.Length = 0 Then errItems &= "The design for the Timeclock could not be validated. "
                  Case TBL_Links
                     designText = gLinks.ReadDesign
                     If designText.Length = 0 Then errItems &= "The design for the Web Locker (Links) could not be validated. "
               End Select
            Next

            If errBase.Length > 0 Then
               If errItems.Length > 0 Then errBase &= vbNewLine & vbNewLine & errItems
            Else
               errBase = errItems
            End If

            If errBase.Length > 0 Then
               errBase &= vbNewLine & vbNewLine & "Please contact support for assistance."
               MessageBox.Show(errBase, "Table Validation Failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
         End With
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      Finally
         tableList = Nothing
      End Try
   End Sub

   Friend Shared Sub CleanupOrphanFiles()
      gProjectList.CleanupOrphanFiles()
   End Sub

   Friend Shared Function ReadDesign(ByVal tableName As String) As String
      Dim results As String = ""
      Try
         Select Case tableName
            Case TBL_Settings
               results = gSettings.ReadDesign
            Case TBL_BaseTable
               results = gProjectList.ReadDesign
            Case TBL_ItemTable
               results = gProjectListItems.ReadDesign
            Case TBL_Timeclock
               results = gTimeclock.ReadDesign
            Case TBL_Links
               results = gLinks.ReadDesign
         End Select
      Catch ex As Exception
         gUtils.WriteToLog(ex, False, "")
      End Try

      Return results
   End Function

   'this is called throughout the app to get access to BOTH the data file path AND an individual folder just for the data file
   'NOTE: if baseKeyID = ""  then a ROOT FOLDER is returned
   '      if baseKeyID = "..." then the parent/root folder is ALWAYS CREATED, but the keyFolder is ONLY returned if it exists ... else, an empty string is returned... and NOT created
   Friend Shared Function AppFilesFolder(ByVal baseKeyID As String, Optional ByVal returnFolderWithoutKeyPath As Boolean = False) As String
      Dim results As String = ""
      Dim folderPath As String = gData.CurrentDatabase

      Try
         If folderPath.Length > 0 Then
            folderPath = IO.Path.GetDirectoryName(folderPath)
            If Not folderPath.EndsWith("\") Then folderPath &= "\"
            folderPath &= FileFldrName
         End If

         If IO.Directory.Exists(folderPath) = False Then
            IO.Directory.CreateDirectory(folderPath)
         End If
         If returnFolderWithoutKeyPath = False Then
            folderPath = folderPath & baseKeyID & "\"
            If IO.Directory.Exists(folderPath) = False Then
               IO.Directory.CreateDirectory(folderPath)
            End If
         End If

         If IO.Directory.Exists(folderPath) Then results = folderPath
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try

      Return results
   End Function

   'used to add or edit a current record ONLY
   'NOTE: returns keyID if successful
   Friend Shared Function AddEditRecord(ByRef recordKeyID As String, tableName As String, removeDocument As Boolean) As String
      Dim keyID As String = ""
      Dim addMode As Boolean = False
      Dim filter As String = ""

      Try
         addMode = recordKeyID.Length = 0

         Select Case tableName
            Case TBL_BaseTable
               If recordKeyID.Length > 0 Then
                  'build filter string and try to get the baseKeyID for this record, just in case keyID is really the name and not the key itself
                  filter = FLD_RECORDID & " = '" & recordKeyID.Replace("'", "''") & "'"  'to fix ID's with tick mark in name
                  recordKeyID = gTreeview.BaseKeyIDByName(recordKeyID)
                  If recordKeyID.Length > 0 Then filter &= " OR " & FLD_KEYID & " = '" & recordKeyID.Replace("'", "''") & "'"
               End If
               keyID = gProjectList.AddEditRecord(recordKeyID, addMode, removeDocument, filter)
            Case TBL_ItemTable
               keyID = gProjectListItems.AddEditRecord(recordKeyID, addMode, removeDocument, filter)
         End Select
      Catch ex As Exception
         gUtils.WriteToLog(ex, False, "")
      End Try

      Return keyID
   End Function

   'after the document has been moved, update the category
   Friend Shared Sub DocumentMoved(ByVal recordKeyID As String, targetCategory As String)
      gProjectListItems.DocumentMoved(recordKeyID, targetCategory)
   End Sub

   Friend Shared Function UpdateCategoryText(ByVal baseKeyID As String, currentCategory As String) As Boolean
      Dim results As Boolean = False

      results = gProjectListItems.UpdateCategory(baseKeyID, currentCategory)

      Return results
   End Function

   'used in mnuEdit on the QuickMenu
   'NOTE: question for keyID = "" is NOT asked!
   Friend Shared Function UpdateDescription(ByRef newDescription As String, ByRef toolTipText As String, ByRef docType As String, recordKeyID As String) As Boolean
      Dim results As Boolean = False

      results = gProjectListItems.UpdateDescription(newDescription, toolTipText, docType, recordKeyID)

      Return results
   End Function

   'this sub is not fully utilized in version 8 like in prior verisons
   'NOTE: it does accept a list of files, then tries to import them into the project as individual entries and files saved to disk
   Friend Shared Function AddMultipleDocuments(fileList As List(Of String), selectedProject As String, selectedCategory As String, Optional textFilesAreOutlookMsgs As Boolean = False) As Boolean
      Return gProjectListItems.AddMultipleDocuments(fileList, selectedProject, selectedCategory, textFilesAreOutlookMsgs)
   End Function

   Friend Shared Function RecategorizeFiles(baseKeyID As String, curCategory As String) As Boolean
      Dim results As Boolean = False

      results = gProjectListItems.RecategorizeFiles(baseKeyID, curCategory)

      Return results
   End Function

   'NOTE: returns KeyID if successfully copied...otherwise, returns nada
   Friend Shared Function CopyBaseRecord(baseName As String) As String
      Return gProjectList.CopyBaseRecord(baseName)
   End Function

   'NOTE: returns KeyID if successfully copied...otherwise, returns nada
   Friend Shared Function CopyItemRecord(recordKeyID As String) As String
      Return gProjectListItems.CopyItemRecord(recordKeyID)
   End Function

   Friend Shared Sub OpenMailItem(recordKeyID As String)
      gProjectListItems.OpenMailItem(recordKeyID)
   End Sub

   'this gets the newest emails (all folders) based on size, then reads the binary info to create a text document that will
   '  be added into the Project_List_Items for the currently selected project and category
   Friend Shared Function AddOutlookMessages(curProject As String, curCategory As String, Optional outlookKeyID As String = "") As Boolean
      Dim results As Boolean = False
      Dim baseKeyID As String = ""
      Dim txtFiles As New List(Of String)
      Dim baseFolder As String = ""
      Dim idx As Integer = 0
      Try
         If curCategory.Length = 0 Then curCategory = "Outlook Messages"

         baseKeyID = gTreeview.BaseKeyIDByName(curProject)
         If baseKeyID.Length > 0 Then
            baseFolder = gApp.AppFilesFolder(baseKeyID)
         End If
         If baseFolder.Length > 0 Then
            Dim dt As DataTable = gOutlook.CreateDataTableFromOutlook(True, False, True, True, outlookKeyID)
            If dt IsNot Nothing Then
               For idx = 0 To dt.Rows.Count - 1
                  Dim mail As String = dt.Rows(idx).Item("Email_Message").ToString
                  Dim file As String = dt.Rows(idx).Item("File_Name_Text").ToString
                  Dim rowText As String = dt.Rows(idx).Item("Outlook_KeyID").ToString
                  If rowText.Length > 0 Then
                     mail &= vbNewLine & vbNewLine & "OUTLOOK ID: " & rowText & vbNewLine
                  End If
                  file = gUtils.CleanupTableName(file, False)
                  Dim docPath As String = baseFolder & file & ".txt"
                  IO.File.WriteAllText(docPath, mail) 'move the body into a TEXT file and save to folderPath
                  txtFiles.Add(docPath)

                  'now copy any files also into the folder path
                  rowText = dt.Rows(idx).Item("Attached_Files").ToString
                  If rowText.Length > 0 Then
                     Dim attachedFiles As String() = rowText.Split("|"c) 'separate multiple files by pipes
                     For Each fldrPath As String In attachedFiles
                        If fldrPath.Length > 0 Then
                           Dim subject As String = System.IO.Path.GetFileNameWithoutExtension(fldrPath)
                           Dim ext As String = System.IO.Path.GetExtension(fldrPath)
                           subject = file & "_" & subject
                           subject = gUtils.CleanupTableName(subject, False)
                           IO.File.Copy(fldrPath, baseFolder & subject & ext, True)
                           txtFiles.Add(baseFolder & subject & ext)
                        End If
                     Next
                     attachedFiles = Nothing
                  End If
               Next
               dt = Nothing
            End If
         End If

         If txtFiles.Count > 0 Then
            results = AddMultipleDocuments(txtFiles, curProject, curCategory, True) 'this actually adds the records to the database
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      Finally
         txtFiles = Nothing
      End Try
      Return results
   End Function

   'NOTE: keyid should be just ONE id with no pipe characters in it
   Friend Shared Sub OpenEmailMailboxDocument(ByVal recordKeyID As String, emailDocument As Boolean, addToMailbox As Boolean, openFolderLocation As Boolean)
      Dim newLine As String = Environment.NewLine & Environment.NewLine
      Dim filepath As String = ""
      Dim category As String = ""
      Dim email As String = ""
      Dim body As String = ""
      Dim username As String = ""
      Dim files As New ArrayList

      Try
         If recordKeyID.Length > 0 Then
            If gProjectListItems.ReadDocumentOpenValues(filepath, category, email, body, username, recordKeyID) Then
               'based on the 'category' of the document, open or perform the expected function for the type of data that we have
               Select Case category
                  Case "Website"
                     'filepath is the URL link
                     If emailDocument Then
                        'now we need to turn it into an HTML link before sending the email out
                        Dim htmlLink As String = gUtils.ConvertTextToHtmlLink(filepath)
                        'also, Subject line should be SET as the actual external file name (like a web page title)
                        'you can include the username/pword in the email body (here, or it is shown above the email).
                        body &= newLine & "This is the link to the website:" & newLine
                        body = gUtils.ConvertTextToHtml(body)
                        body &= htmlLink
                        gOutlook.SendEmailMessage("", email, body, files, "", "", True, "HTML")
                     Else
                        If username.Length > 0 Then Clipboard.SetText(username)
                        gUtils.OpenWebSite(filepath)
                     End If
                  Case "Folder"
                     'filepath is the path to a folder
                     If filepath.EndsWith("\") Then
                        If IO.Directory.Exists(filepath) Then
                           If emailDocument Then
                              Dim folderLink As String = gUtils.ConvertTextToHtmlLink(filepath)
                              'also, SUBJECT line is a valid location for an HTML link ... place the RECORD NAME as the Subject Line, and also SET the link
                              'you can include the username/pword in the email body (here, or it is shown above the email).
                              body &= newLine & "This is the path to the Foilder:" & newLine
                              body = gUtils.ConvertTextToHtml(body)
                              body &= folderLink
                              gOutlook.SendEmailMessage("", email, body, files, "", "", True, "HTML")
                           Else
                              gUtils.LaunchFile(filepath, 0, False)
                           End If
                        Else
                           MessageBox.Show("This folder does not exist: " & filepath & ", or you do not have access to it.", "Directory Not Found", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                     End If
                  Case Else
                     'anything else is likely just a file type ... filepath is the full path to a file (with extension) ... like "...\Email_007.msg"
                     If IO.File.Exists(filepath) Then
                        Dim fName As String = IO.Path.GetFileName(filepath)
                        If emailDocument Then
                           'you can actually attach a file to an email, so: fName is NOT a link ...just the file name (w/ext) ... send the full path to the file
                           files.Add(filepath)
                           gOutlook.SendEmailMessage("", email, body & newLine, files, "", "", True, "HTML")
                        ElseIf addToMailbox Then
                           gFeatures.AddFileToMailbox(filepath)
                        ElseIf openFolderLocation Then
                           Dim folderLink As String = IO.Path.GetDirectoryName(filepath) & "\"
                           gUtils.LaunchFile(folderLink, 0, False)
                        Else
                           gUtils.LaunchFile(filepath, 0, False)
                        End If
                     Else
                        MessageBox.Show("This file does not exist: " & filepath & ".", "No File Found", MessageBoxButtons.OK, MessageBoxIcon.Information)
                     End If
               End Select
            End If
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
   End Sub

   Friend Shared Function ApplicationOpen() As Boolean
      Dim results As Boolean = False

      Try
         Dim applicationCulture = New System.Globalization.CultureInfo("en-US")
         _currentCulture = System.Threading.Thread.CurrentThread.CurrentCulture
         'now, we can update specific items like the NumberFormat or ShortDatePattern which we need
         applicationCulture.DateTimeFormat.ShortDatePattern = "MM/dd/yyyy"
         System.Threading.Thread.CurrentThread.CurrentCulture = applicationCulture

         gUtils.InitializeLogFile()
         gLicense._licenseRequired = AppRequiresLicense
         gLicense.RegisterLicense()

         results = RestartApplication(False)
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
         results = False
      End Try

      Return results
   End Function

   Friend Shared Function RestartApplication(isNewDatabase As Boolean) As Boolean
      Dim results As Boolean = False
      Dim newConnString As String = ""
      Dim oneTimeCreation As Boolean = False
      Try
         Dim filepath As String = gData.CurrentDatabase
         If filepath.Length = 0 Then
            filepath = gData.CreateDefaultDatabase()
            If filepath.Length > 0 Then
               oneTimeCreation = True
               'make the new binder current; reading it back builds its connection string
               gData.CurrentDatabase = filepath
               filepath = gData.CurrentDatabase
            End If
         End If

         If filepath.Length = 0 Then
            'if no current database, check System_Settings via gData to acquire the last opened data file
            filepath = gData.AppLastOpenDatabase
            If filepath.Length > 0 Then
               newConnString = gData.CreateConnectionString(filepath, False, False, False, True)
            End If
         Else
            newConnString = gData.CurrentConnectionString
         End If

         If filepath.Length > 0 Then
            'hand the connection on to every data class before anything reads or writes
            _connString = newConnString
            gSettings._connString = _connString
            gProjectList._connString = _connString
            gProjectListItems._connString = _connString
            gTimeclock._connString = _connString
            gLinks._connString = _connString

            fMain.ShowCurrentPath(filepath) 'shows the data file path

            gData.AppLastOpenDatabase = filepath

            results = filepath.Length > 0
            If results Then
               ValidateTables()
               If oneTimeCreation Then
                  AddSampleDemoData()
               End If
            End If
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, True, "")
      End Try
      Return results
   End Function

   Friend Shared Function ApplicationClose() As Boolean
      Dim results As Boolean = False

      Try
         gUtils.CleanupTempFiles("", False)

         'reset the Culture to whatever it was when the application started
         If _currentCulture IsNot Nothing Then System.Threading.Thread.CurrentThread.CurrentCulture = _currentCulture

         results = True
      Catch ex As Exception
         gUtils.WriteToLog(ex, False, "")
      End Try

      Return results
   End Function

   Friend Shared Function CreateAboutText() As String
      Dim results As String = ""
      Dim ver As String = gUtils.VersionBuild(True)
      Dim nLine As String = vbNewLine & vbNewLine
      Try
         results = "Welcome to... " & nLine &
                   My.Application.Info.AssemblyName & vbNewLine &
                   AppDescription & vbNewLine & "Version: " & ver & nLine &
                   "Contact us at " & AppEmailAddress & vbNewLine &
                   "or visit us online at " & AppWebAddress
      Catch ex As Exception
         gUtils.WriteToLog(ex, False, "")
      End Try
      Return results
   End Function

   'this sub is called in the 'RestartApp' function, and adds some demo records for people to play with a little
   Private Shared Sub AddSampleDemoData()
      Dim curProject As String = ""
      Try
         'add app name to project title
         curProject = CreateProjectName(True)
         gSettings.SaveSystemSetting("Application Project Title", curProject)

         'update the copyfiles setting to ON (automatically)
         gSettings.SaveSystemSetting("CopyFilesToDB", "1")

         gProjectList.CreateSampleProject()
      Catch ex As Exception
      End Try
   End Sub

   Friend Shared Function CreateProjectName(createNew As Boolean) As String
      Dim results As String = ""
      Try
         If Not createNew Then
            results = gSettings.ReadSystemSetting("Application Project Title")
         Else
            results = gData.CurrentDatabase
            If results.Length > 0 Then
               results = System.IO.Path.GetFileNameWithoutExtension(results)
               results = results.Replace("_", " ")
            End If
         End If
      Catch ex As Exception
         results = ""
      End Try

      Return results
   End Function

   Friend Shared Property WebLinksProtected As Boolean
      Get
         Dim results As Boolean = False

         Dim flagVal As String = gUtils.UserPrefRead(_webLinksSection, _webLinksKey, False)
         results = flagVal = "1"
         If results Then
            Dim pwd As String = WebLinksPassword
            results = pwd.Length > 0
         End If

         Return results
      End Get
      Set(value As Boolean)
         Dim flagVal As String = "0"
         If value Then
            flagVal = "1"
         End If
         gUtils.UserPrefSave(_webLinksSection, _webLinksKey, flagVal, False)
      End Set
   End Property

   Friend Shared Property WebLinksPassword As String
      Get
         Dim results As String = ""
         Dim pwd As String = gUtils.UserPrefRead(_webLinksSection, _webLinksPwdKey, False)
         If pwd.Length > 0 Then pwd = gUtils.UnencryptText(pwd)
         results = pwd
         Return results
      End Get
      Set(value As String)
         If value.Length > 0 Then
            value = gUtils.EncryptText(value)
         End If
         gUtils.UserPrefSave(_webLinksSection, _webLinksPwdKey, value, False)
      End Set
   End Property

   Friend Shared Function UserHasWebLinksAccess() As Boolean
      Dim results As Boolean = False
      Dim password As String = WebLinksPassword
      Dim isProtected = WebLinksProtected
      Try
         If isProtected Then
            Dim entry As String = InputBox("Enter the Current Web Links Password", "Enter Password")
            If entry.Length > 0 Then
               If entry <> password Then
                  MessageBox.Show("That is NOT the password for access to Web Links.", "WRONG!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                  results = False
               Else
                  results = True
               End If
            End If
         Else
            results = True
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, False, "")
         results = False
      End Try

      Return results
   End Function

   Friend Shared Function UpdateWebLinksPassword(Optional promptForCurrentPwd As Boolean = True) As Boolean
      Dim results As Boolean = False
      Dim curPwd As String = WebLinksPassword
      Dim isProtected = WebLinksProtected

      Try
         If isProtected And promptForCurrentPwd Then
            If Not UserHasWebLinksAccess() Then Exit Function
         End If
         'if we get here then allow updating the password
         Dim newPwd As String = InputBox("Enter a New WebLinks Password", "Enter Password", curPwd)
         If newPwd.Length > 0 Then
            WebLinksPassword = newPwd
            WebLinksProtected = True
            results = True
         End If
      Catch ex As Exception
         gUtils.WriteToLog(ex, False, "")
      End Try

      Return results
   End Function

#Region "    Web Links Info "

#End Region

End Class
