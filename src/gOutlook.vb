' Wraps Outlook COM automation for the rest of the program: it detects and optionally starts
' Outlook, composes and sends messages, reads the messages selected in the active Outlook window
' (names, subjects, cleaned bodies, saved attachments) and turns them into DataTable rows or
' clipboard text. The sending and selection-reading methods first call InitializeOutTalker, then
' bind late with GetObject, fall back to CreateObject on error 429 and note that case in a local
' new-session flag. The table-building, search and open methods instead require IsOutlookRunning.
' Shared flags cache the installation probe so it and its warning run once per process.
' AddMailItemRowData writes a From/SUBJECT header that ParseOutlookMessage reads back.
Imports System.Data.OleDb
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Threading

Friend NotInheritable Class gOutlook

  '-----Control used to enable or disable the Outlook Code during compile
  Friend Const USE_OUTLOOK As Boolean = True

  ''' <summary>
  ''' Set True after the first probe in OutlookExists or the first ShowNoConnectMessage call; while
  ''' True, OutlookExists skips its COM probe and ShowNoConnectMessage stays silent.
  ''' </summary>
  Private Shared _outlookVerified As Boolean = False
  ''' <summary>
  ''' Result of the last OutlookExists call, which comes from the OutlookIsInstalled preference.
  ''' </summary>
  Private Shared _outlookExists As Boolean = False
  ''' <summary>
  ''' Cached answer for OutlookIsEnabled: empty means not computed yet, then "0" or "1". Only
  ''' OutlookIsEnabled assigns it, so once set the answer stays fixed for the life of the process.
  ''' </summary>
  Private Shared _outlookActive As String = ""
  ''' <summary>
  ''' Full path of the first outlook.exe found by LaunchOutlookEXE; once set, the directory search
  ''' is not repeated.
  ''' </summary>
  Private Shared _outlookExePath As String = ""
  Private Shared _skipFolders As String = "|Deleted Items|Outbox|Junk E-Mail|Drafts|Calendar|Tasks|Yammer Root|Files|ExternalContacts|Contacts|Sync Issues|RSS Feeds|Quick Step Settings|Conversation Action Settings|Conversation History|Journal|Notes|"
  ''' <summary>
  ''' Section name passed to gUtils.UserPrefRead for every preference read in this class.
  ''' </summary>
  Private Shared _sectionKey As String = "OutlookPrefs"

  '-----Fields added to any table that's created from data in Outlook
  Friend Shared OutlookTblFields As String = "KeyID|Outlook_KeyID|Full_Date|Importance_Tag|Read_Status|Sender_Name|Sender_Email_Address|Subject_Text|Received_Date|Email_Message|File_Name_Text|Attached_Files"
  ''' <summary>
  ''' The field list above and this type list are parallel: the Nth name takes the Nth SQL type, 12
  ''' of each, so a column is added or removed by editing both at the same position.
  ''' CreateDataTableFromOutlook and SearchFoldersByTextValue build their tables from them,
  ''' AddMailItemRowData fills the columns by name, and CreateTextSearchFilter picks its searchable
  ''' columns out of the field list.
  ''' </summary>
  Friend Shared OutlookTblTypes As String = "VARCHAR|VARCHAR|DATETIME|VARCHAR|VARCHAR|VARCHAR|VARCHAR|VARCHAR|DATETIME|TEXT|TEXT|TEXT"

#Region " General Outlook Code - Read Email Messages "

  ''' <summary>
  ''' Computes its answer once: the first read runs InitializeOutTalker without messages and stores
  ''' "1" or "0" in _outlookActive. Later reads return that stored answer even if Outlook is
  ''' installed, removed or started afterwards.
  ''' </summary>
  Friend Shared ReadOnly Property OutlookIsEnabled As Boolean
    '---Quickly determine whether Outlook is enabled on your computer as the
    '   credentials are not tested (so this is a limited, but quick test)
    Get
      Dim bReturn As Boolean = USE_OUTLOOK
      If _outlookActive.Length = 0 Then
        _outlookActive = "0"
        If InitializeOutTalker(False) = True Then
          _outlookActive = "1"
        End If
      End If
      Return (_outlookActive = "1")
    End Get
  End Property

  ''' <summary>
  ''' A running instance goes straight to InitializeOutTalker; otherwise the OutlookSupported
  ''' preference decides whether that check runs at all, a missing value counting as "1". Any other
  ''' stored value makes this return False without touching COM. showErrorMsg is passed through, so
  ''' the check may show its message boxes.
  ''' </summary>
  Friend Shared Function OutlookIsActive(Optional showErrorMsg As Boolean = True) As Boolean
    '---First check if Outlook is open and running; if it is, then you know it's enabled
    Dim bReturn = gOutlook.IsOutlookRunning()
    '---If it's not, then try reculting and running the initialize method (which
    '   will fully test things and possibly open Outlook, display error messages
    '   and/or the Outlook installation/activation wizard
    If bReturn = False Then
      Dim sTemp As String = gUtils.UserPrefRead(_sectionKey, "OutlookSupported", False)
      If sTemp.Length = 0 Then sTemp = "1"
      bReturn = (sTemp = "1")
    End If
    If bReturn = True Then
      bReturn = gOutlook.InitializeOutTalker(showErrorMsg)
    End If
    Return bReturn
  End Function

  ''' <summary>
  ''' Returns False only when OutlookExists says no or something throws. When openOutlookIfNotOpen
  ''' is set and the executable cannot be found, it only shows a notice (if allowed) and still
  ''' returns True, so callers must still handle a missing instance after this succeeds.
  ''' </summary>
  Friend Shared Function InitializeOutTalker(Optional showErrorMsg As Boolean = True, Optional openOutlookIfNotOpen As Boolean = False) As Boolean
    Dim bReturn As Boolean = True
    Try
      If gOutlook.OutlookExists() = False Then
        bReturn = False
        If showErrorMsg = True Then
          MessageBox.Show("Outlook is required, but not found, on this system; all integrated Outlook features will be disabled.",
                          "Outlook Not Found", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
      Else
        If openOutlookIfNotOpen = True Then '---Tries to open Outlook automatically for background talking
          If LaunchOutlookEXE() = False Then
            If showErrorMsg = True Then
              MessageBox.Show("Outlook must be open to send Email Messages; please open Outlook on your desktop to ensure the email(s) will be sent.",
                              "Outlook Not Open", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
          End If
        End If
      End If
    Catch ex As Exception
      bReturn = False
      gUtils.WriteErrorLog("InitializeOutTalker:" & vbCrLf & ex.Message & vbCrLf & ex.ToString, True, False)
    End Try
    Return bReturn
  End Function

  ''' <summary>
  ''' Finds the executable by a recursive search of two fixed program folders, the non-x86 one
  ''' first, and caches the first hit. Returns True whenever a path is known, whether it started
  ''' Outlook or found it already running. Returns False when no file is found or the search throws,
  ''' as Directory.GetFiles does on an unreadable subfolder.
  ''' </summary>
  Private Shared Function LaunchOutlookEXE() As Boolean
    Dim bReturn As Boolean = False
    Try
      If _outlookExePath.Length = 0 Then
        Dim sTempPath As String = "C:\Program Files\Microsoft Office\"
        If Directory.Exists(sTempPath) = True Then
          Dim wFiles As String() = Directory.GetFiles(sTempPath, "outlook.exe", SearchOption.AllDirectories)
          If wFiles IsNot Nothing Then
            If wFiles.Length > 0 Then
              _outlookExePath = wFiles(0)
            End If
            wFiles = Nothing
          End If
        End If
        If _outlookExePath.Length = 0 Then
          sTempPath = "C:\Program Files (x86)\Microsoft Office\"
          If Directory.Exists(sTempPath) = True Then
            Dim wFiles As String() = Directory.GetFiles(sTempPath, "outlook.exe", SearchOption.AllDirectories)
            If wFiles IsNot Nothing Then
              If wFiles.Length > 0 Then
                _outlookExePath = wFiles(0)
              End If
              wFiles = Nothing
            End If
          End If
        End If
      End If
      If _outlookExePath.Length > 0 Then
        If gOutlook.IsOutlookRunning() = False Then
          ' LaunchFile is called only when IsOutlookRunning finds no instance, so a second launch
          ' is not requested while Outlook is up.
          gUtils.LaunchFile(_outlookExePath, 0, True)
        End If
        bReturn = True
      End If
    Catch ex As Exception
      bReturn = False
    End Try
    Return bReturn
  End Function

  ''' <summary>
  ''' GetObject with an empty path and a ProgID attaches to an already running instance and throws
  ''' when there is none, so True means Outlook is running now; this method never starts it.
  ''' </summary>
  Friend Shared Function IsOutlookRunning() As Boolean
    Dim bReturn As Boolean = False
    Try
      Dim objOutlook = GetObject(Nothing, "Outlook.Application")
      If objOutlook IsNot Nothing Then
        bReturn = True
      End If
    Catch ex As Exception
      bReturn = False
    End Try
    Return bReturn
  End Function

  ''' <summary>
  ''' The answer comes from the OutlookIsInstalled preference, a missing value counting as
  ''' installed. When OutlookSupported is "1" and no probe has run yet, it also attaches to or
  ''' creates an Outlook instance once. A failed probe beeps and logs the connection text but does
  ''' not change the returned value.
  ''' </summary>
  Private Shared Function OutlookExists() As Boolean
    On Error Resume Next
    Dim bExists As Boolean = False
    Dim sInstalled As String = gUtils.UserPrefRead(_sectionKey, "OutlookIsInstalled", False)
    If sInstalled.Length = 0 Then
      sInstalled = "1"
    End If
    bExists = (sInstalled = "1")
    _outlookExists = bExists
    Dim sSupported As String = gUtils.UserPrefRead(_sectionKey, "OutlookSupported", False)
    ' Unlike OutlookIsActive, an empty OutlookSupported value does not count as "1" here, so the
    ' probe only runs when "1" was explicitly stored.
    If sSupported = "1" Then
      If _outlookVerified = False Then
        If bExists = True Then
          ' Under On Error Resume Next a failed GetObject leaves oOutlook as Nothing instead of
          ' throwing, which is what routes the code to CreateObject.
          Dim oOutlook = GetObject(Nothing, "Outlook.Application")
          If oOutlook Is Nothing Then
            oOutlook = CreateObject("Outlook.Application")
          End If
          If oOutlook IsNot Nothing Then
            _outlookExists = True
          Else
            Beep()
            ShowNoConnectMessage(False)
          End If
          oOutlook = Nothing
        End If
        ' Marking the probe done here, whether it succeeded or failed, limits it to one run per
        ' process.
        _outlookVerified = True
      End If
    End If
    Return _outlookExists
  End Function

  ''' <summary>
  ''' Builds one new mail item (CreateItem(0) is the mail item type) and either opens it for the
  ''' user or sends it at once. Returns True once Display or Send has been reached, and the
  ''' function's own still-False variable when no instance can be obtained. Returns Nothing (False)
  ''' when InitializeOutTalker fails. With On Error Resume Next active, a failing property set or
  ''' attachment add is skipped silently and the result can still be True.
  ''' </summary>
  Friend Shared Function SendEmailMessage(mailToList As String, mailSubject As String, mailBody As String,
                                          fileAttachmentList As ArrayList,
                                          Optional ccEmailList As String = "", Optional bccEmailList As String = "",
                                          Optional displayMessage As Boolean = True, Optional bodyFormat As String = "HTML") As Boolean
    On Error Resume Next
    Dim bReturn As Boolean = True
    Dim iIdx As Integer = 0

    ' Passing openOutlookIfNotOpen as True makes InitializeOutTalker try to start Outlook, so a
    ' send can launch the desktop program.
    If gOutlook.InitializeOutTalker(False, True) = False Then Return Nothing

    Dim oOutlook As Object = Nothing
    oOutlook = GetObject(Nothing, "Outlook.Application")
    ' Error 429 is what GetObject raises when it cannot reach a running instance; only then is a
    ' new one created with CreateObject.
    If Err.Number = 429 Then
      oOutlook = CreateObject("Outlook.Application")
    End If
    If oOutlook Is Nothing Then
      ShowNoConnectMessage(True)
    Else
      Dim oNewMessage As Object = Nothing
      oNewMessage = oOutlook.CreateItem(0)

      oNewMessage.To = mailToList
      oNewMessage.CC = ccEmailList
      oNewMessage.BCC = bccEmailList
      oNewMessage.Subject = mailSubject

      ' Any bodyFormat other than exactly "HTML" (case-sensitive) goes to the plain Body. In both
      ' branches mailBody is placed in front of the body the new item already holds rather than
      ' replacing it; in the HTML branch GetInspector is read before HTMLBody.
      If bodyFormat = "HTML" Then
        oOutlook = oNewMessage.GetInspector
        oNewMessage.HTMLBody = mailBody & oNewMessage.HTMLBody
      Else
        oNewMessage.Body = mailBody & oNewMessage.Body
      End If

      '---Add all file attachments, if any
      If fileAttachmentList IsNot Nothing Then
        If fileAttachmentList.Count > 0 Then
          ' Entries are converted with ToString and trimmed, and blank ones are skipped, so a list
          ' of empty strings adds no attachments.
          For iIdx = 0 To fileAttachmentList.Count - 1
            Dim sFileName As String = fileAttachmentList(iIdx).ToString.Trim
            If sFileName.Length > 0 Then
              oNewMessage.Attachments.Add(sFileName)
            End If
          Next
        End If
      End If

      '---Display the message to the user for further editing
      If displayMessage = True Then
        ' Display leaves the item open for the user to edit and send; Send hands it to Outlook
        ' immediately.
        oNewMessage.Display()
      Else
        oNewMessage.Send()
      End If
      bReturn = True
      Return bReturn
    End If
    Return SendEmailMessage
  End Function

  ''' <summary>
  ''' Logs the connection-help text and, if asked, shows it, but only on the first call in the
  ''' process. The same _outlookVerified flag is set by OutlookExists after its probe, so after any
  ''' probe later connection failures produce neither a log entry nor a message box.
  ''' </summary>
  Private Shared Sub ShowNoConnectMessage(Optional showMessage As Boolean = True)
    On Error Resume Next
    If _outlookVerified = False Then
      _outlookVerified = True
      Dim sMsg As String = "Unable to connect to Outlook; this may be caused by a Windows update that Is currently running Or waiting to start. If an update Is pending Or in progress, please close this application until the update Is finished, then restart your computer And try again." &
                            vbCrLf & vbCrLf &
                            "If no update Is running, close all applications, right-click on your Outlook shortcut (on the Start Or Taskbar menu Or on your desktop) choose Properties, Compatibility (tab) And make sure the 'Run this application as administrator' checkbox is NOT CHECKED." &
                            vbCrLf & vbCrLf &
                            "If still not working, close all applications and reinstall Microsoft Office (or Outlook, if a single install), using the 'Repair' option."
      gUtils.WriteErrorLog(sMsg, "", False)
      If showMessage = True Then
        MessageBox.Show(sMsg, "Unknown Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Wraps ReadSelectedNotes and then trims each note: blank lines are dropped except as noted
  ''' below, lines starting with HYPERLINK (any case) are removed, and the note is cut after the
  ''' first line equal to the matching entry of myEmailNames, ignoring case. Returns the number of
  ''' names collected, or -1 if anything throws; the lists are filled in place through ByRef.
  ''' </summary>
  Friend Shared Function ReadAllInfoFromSelectedEmails(ByRef myEmailNames As ArrayList, ByRef myEmailAddresses As ArrayList,
                                                       ByRef mySubjects As ArrayList, ByRef myDates As ArrayList,
                                                       ByRef myNotes As ArrayList, ByRef myDocuments As ArrayList,
                                                       Optional firstMessageOnly As Boolean = False,
                                                       Optional splitMultipleAddresses As Boolean = True) As Integer '---Returns # email messages read
    Dim iReturn As Integer = 0
    Dim sCRLF As String = Environment.NewLine
    Dim sMyName As String = ""
    Dim iTemp1 As Integer = 0
    Dim iTemp2 As Integer = 0
    Try
      ' The name list gains one entry per recipient when a sent message's To field is split on
      ' ";", while notes get one entry per message, so myEmailNames(iTemp1) belongs to the note's
      ' message only when no such split happened.
      If gOutlook.ReadSelectedNotes(myEmailNames, myEmailAddresses, mySubjects, myDates, myNotes, myDocuments, sMyName, firstMessageOnly, splitMultipleAddresses) = True Then
        '---Clean up the edited notes (remove users name)
        For iTemp1 = 0 To myNotes.Count - 1
          Dim sTemp As String = myNotes(iTemp1).ToString
          Dim sName As String = myEmailNames(iTemp1).ToString.Trim
          ' The note is broken into lines and each line is trimmed before the checks, so
          ' indentation never survives.
          Dim aLines As String() = sTemp.Split(sCRLF)
          sTemp = ""
          Dim iBlanks As Integer = 0
          For iTemp2 = 0 To aLines.GetUpperBound(0)
            aLines(iTemp2) = aLines(iTemp2).Trim
            If aLines(iTemp2).Length > 0 Then
              iBlanks = 0
              If aLines(iTemp2).ToUpper.StartsWith("HYPERLINK") = False Then
                sTemp &= sCRLF & aLines(iTemp2)
                If aLines(iTemp2).ToLower = sName.ToLower Then
                  Exit For
                End If
              End If
            Else
              ' Worked example: lines "A", "", "", "B" give "A", one blank line, then "B"; a
              ' single blank between lines adds nothing. So single spacing collapses and double
              ' spacing becomes one blank line.
              iBlanks += 1
              If iBlanks > 1 Then
                sTemp &= sCRLF
                iBlanks = 0
              End If
            End If
          Next
          aLines = Nothing
          '---Now finalize and remove any extra spaces between words
          sTemp = sTemp.Replace("|", "-")
          ' Two passes of replacing double spaces with single ones shrink a run of up to four
          ' spaces to one, e.g. "a    b" becomes "a  b" and then "a b". The pipe-to-hyphen step
          ' before them keeps "|" out of the note.
          sTemp = sTemp.Replace("  ", " ")
          sTemp = sTemp.Replace("  ", " ").Trim
          myNotes(iTemp1) = sTemp
        Next
      End If
      ' The count comes from the names list, which can exceed the number of messages read when
      ' recipient lists were split.
      iReturn = myEmailNames.Count
    Catch ex As Exception
      gUtils.WriteErrorLog("ReadAllInfoFromSelectedEmails:" & vbCrLf & ex.Message & vbCrLf & ex.ToString, True, False)
      iReturn = -1
    End Try
    Return iReturn
  End Function

  ''' <summary>
  ''' Returns the selected messages' bodies as one string: each note is shortened and prefixed with
  ''' "subject: ", and later notes are joined below a line of 20 hyphens. Returns "" when nothing is
  ''' selected, Outlook is unavailable or an exception occurs; the working lists are cleared in
  ''' Finally either way.
  ''' </summary>
  Friend Shared Function ReadMessageFromSelectedEmails(Optional firstMessageOnly As Boolean = False) As String
    Dim sReturn As String = ""

    Dim myNames As New ArrayList
    Dim myAddresses As New ArrayList
    Dim mySubjects As New ArrayList
    Dim myDates As New ArrayList
    Dim myNotes As New ArrayList
    Dim myDocuments As New ArrayList
    Dim sCRLF As String = Environment.NewLine
    Dim iTemp1 As Integer = 0
    Dim iTemp2 As Integer = 0
    Dim sMyName As String = ""

    Try
      If gOutlook.ReadSelectedNotes(myNames, myAddresses, mySubjects, myDates, myNotes, myDocuments, sMyName, firstMessageOnly) = True Then
        '---Clean up the edited notes (remove users name)
        For iTemp1 = 0 To myNotes.Count - 1
          Dim sTemp As String = myNotes(iTemp1).ToString
          Dim sName As String = myNames(iTemp1).ToString.Trim
          ' When the name appears in the note, lines are joined with single spaces up to the first
          ' line equal to the name, and that line is put on its own line. Example: "Hello", "see
          ' you", name gives "Hello see you" followed by the name on the next line. Otherwise
          ' every line break becomes a space.
          If sName.Length > 0 And sTemp.Contains(sName) Then
            Dim aLines As String() = sTemp.Split(sCRLF)
            sTemp = ""
            For iTemp2 = 0 To aLines.GetUpperBound(0)
              aLines(iTemp2) = aLines(iTemp2).Trim
              If aLines(iTemp2).Length > 0 Then
                If aLines(iTemp2).ToLower = sName.ToLower Then
                  '---Add the cell value into the line
                  sTemp &= sCRLF & aLines(iTemp2)
                  Exit For
                Else
                  sTemp &= " " & aLines(iTemp2)
                End If
              End If
            Next
            aLines = Nothing
          Else
            '---If no name is passed in, then just return the first cell value for each row
            sTemp = sTemp.Replace(sCRLF, " ")
          End If
          '---Now finalize and remove any extra spaces between words
          sTemp = sTemp.Replace("|", "-")
          sTemp = sTemp.Replace("  ", " ")
          sTemp = sTemp.Replace("  ", " ").Trim
          ' The subject is read at the same index as the note; both lists receive one entry per
          ' message, so they stay aligned.
          If mySubjects(iTemp1).ToString.Length > 0 Then
            sTemp = mySubjects(iTemp1).ToString & ": " & sTemp
          End If
          If sTemp.Length > 0 Then
            If sReturn.Length > 0 Then
              ' Each later note comes after a line break and 20 hyphens, and the text built so far
              ' also gains a leading line break each time; with three notes the result therefore
              ' starts with two line breaks.
              sReturn = sCRLF & sReturn & sCRLF & StrDup(20, "-") & sCRLF & sTemp
            Else
              sReturn = sTemp
            End If
          End If
        Next
      End If
    Catch ex As Exception
      gUtils.WriteErrorLog("ReadMessageFromSelectedEmails:" & vbCrLf & ex.Message & vbCrLf & ex.ToString, True, False)
      sReturn = ""
    Finally
      myNames.Clear()
      myAddresses.Clear()
      mySubjects.Clear()
      myDates.Clear()
      myNotes.Clear()
      myDocuments.Clear()
    End Try
    Return sReturn
  End Function

  ''' <summary>
  ''' Reads every message in the folder named folderToSearch under the top folder of each store in
  ''' the session. Cleaned bodies are returned, and senderList is filled with each sender's address
  ''' at the same index. A read item is marked read and moved to processedFolder, so a later call
  ''' sees only messages that arrived since. Messages with an empty body are neither returned nor
  ''' moved. senderList is created when Nothing and cleared otherwise.
  ''' </summary>
  Friend Shared Function ReadAllMessages(ByRef senderList As ArrayList, folderToSearch As String, processedFolder As String) As ArrayList
    On Error Resume Next
    Dim aReturn As New ArrayList
    Dim bNewSession As Boolean
    Dim oOutlook As Object
    Dim oFolders As Object
    Dim oTemp As Object
    Dim oItem As Object
    ' When InitializeOutTalker fails, an empty list is returned and senderList is left untouched.
    If InitializeOutTalker(False) = True Then
      bNewSession = False
      oOutlook = GetObject(Nothing, "Outlook.Application")
      If Err.Number = 429 Then
        oOutlook = CreateObject("Outlook.application")
        bNewSession = True
      End If
      If oOutlook Is Nothing Then
        ShowNoConnectMessage(True)
      Else
        Dim iItem As Integer = 0
        Dim iFolder As Integer = 0
        If senderList Is Nothing Then
          senderList = New ArrayList
        Else
          senderList.Clear()
        End If
        oFolders = oOutlook.Session.Folders
        If oFolders IsNot Nothing Then
          For iFolder = 1 To oFolders.Count
            oTemp = oFolders(iFolder).Folders
            If oTemp IsNot Nothing Then
              '---If the destination archive folder doesn't exist, then add it
              Dim oProcessed As Object = oTemp(processedFolder)
              ' A lookup that fails leaves oProcessed as Nothing under Resume Next, and the folder
              ' is then added. oProcessed stays Nothing for this pass, so messages read from this
              ' store in the same call are not moved until a later call finds the folder.
              If oProcessed Is Nothing Then
                oTemp.Add(processedFolder)
              End If
              Dim oFolder As Object
              oFolder = oTemp(folderToSearch)
              If oFolder IsNot Nothing Then
                If oFolder.Items.Count > 0 Then
                  ' Walking from the last index down to 1 keeps the remaining indexes valid while
                  ' Move takes items out of the collection; counting upward would skip every other
                  ' message.
                  For iItem = oFolder.Items.Count To 1 Step -1
                    oItem = oFolder.Items(iItem)
                    If oItem IsNot Nothing Then
                      Dim sBodyText As String = oItem.Body
                      Dim sSenderName As String = oItem.SenderName
                      sBodyText = sBodyText.Trim
                      If sBodyText.Length > 0 Then
                        sBodyText = gOutlook.CleanupBodyText(sBodyText, sSenderName)
                        aReturn.Add(sBodyText)
                        ' Addresses are appended in the same order as bodies, so senderList(i)
                        ' belongs to the i-th returned body.
                        senderList.Add(oItem.SenderEmailAddress.ToString)
                        If oProcessed IsNot Nothing Then
                          '---Mark the file as read and then move it to the 'processed' folder
                          oItem.UnRead = False
                          oItem.Move(oProcessed)
                        End If
                      End If
                    End If
                  Next
                End If
              End If
            End If
          Next
        End If
      End If
    End If
    oFolders = Nothing
    oTemp = Nothing
    oItem = Nothing
    If bNewSession = True Then
      oOutlook = Nothing
    End If
    Return aReturn
  End Function

  ''' <summary>
  ''' Reads the messages selected in the active explorer into parallel lists: display name and
  ''' address, subject, received short date, cleaned body, and a "|"-joined list of attachment files
  ''' saved to the temp directory. When the current user sent a message, its To recipients are
  ''' recorded instead of the sender, optionally one entry per ";"-separated name. currentUserName
  ''' receives the session user's name. Returns True when at least one name was collected, and
  ''' Nothing (False) when InitializeOutTalker fails.
  ''' </summary>
  Friend Shared Function ReadSelectedNotes(ByRef myEmailNames As ArrayList, ByRef myEmailAddresses As ArrayList,
                                           ByRef mySubjects As ArrayList, ByRef myDates As ArrayList,
                                           ByRef myNotes As ArrayList, ByRef myDocuments As ArrayList,
                                           ByRef currentUserName As String,
                                           Optional firstMessageOnly As Boolean = False,
                                           Optional splitMultipleAddresses As Boolean = True) As Boolean
    On Error Resume Next
    Dim bReturn As Boolean = False
    If InitializeOutTalker(False) = False Then Return Nothing

    Dim sDocList As String = ""
    Dim sDocument As String = ""
    Dim bNewSession As Boolean = False
    ' Paths are built by plain concatenation with this directory, so the value must end with a
    ' path separator.
    Dim sTempDir As String = gUtils.GetTempDirectory()
    Dim oOutlook = GetObject(Nothing, "Outlook.Application")
    If Err.Number = 429 Then
      oOutlook = CreateObject("Outlook.application")
      bNewSession = True
    End If
    If oOutlook Is Nothing Then
      ShowNoConnectMessage(True)
    Else
      Dim oFolder As Object
      Dim oItems As Object
      Dim oItem As Object
      Dim iItem As Integer = 0
      If oOutlook.ActiveExplorer IsNot Nothing Then
        currentUserName = oOutlook.Session.CurrentUser.Name
        oFolder = oOutlook.ActiveExplorer
        oItems = oFolder.Selection
        If oItems.Count > 0 Then
          Dim iCount As Integer = oItems.Count
          For iItem = 1 To iCount
            oItem = oItems.Item(iItem)
            Dim sFilename As String = ""
            sDocList = ""
            Dim sSenderName As String = oItem.SenderName
            Dim sEmailAddress As String = oItem.To
            Dim sAddress As String = sEmailAddress
            ' The user counts as the sender when either name contains the other, ignoring case. A
            ' short display name inside a longer one matches, and an empty SenderName always
            ' matches because every string contains "".
            If sSenderName.ToLower.Contains(currentUserName.ToLower) Or currentUserName.ToLower.Contains(sSenderName.ToLower) Then
              If sEmailAddress.Contains("@") Then
                ' For a To value of the form name (address), the text inside the parentheses
                ' becomes the address, stripped of quotes, and that bracketed part is removed from
                ' the name text. Without parentheses sAddress keeps the whole To value.
                If sEmailAddress.Contains("(") And sEmailAddress.Contains(")") Then
                  sAddress = sEmailAddress.Substring(sEmailAddress.IndexOf("(") + 1)
                  sAddress = sAddress.Substring(0, sAddress.IndexOf(")"))
                  sAddress = sAddress.Trim
                  sAddress = sAddress.TrimStart("'")
                  sAddress = sAddress.TrimEnd("'")
                  sEmailAddress = sEmailAddress.Replace("(" & sAddress & ")", "")
                End If
              End If
              If sEmailAddress.Length > 2 Then
                sEmailAddress = sEmailAddress.TrimStart("'")
                sEmailAddress = sEmailAddress.TrimEnd("'")
              End If
              ' With splitting on, each non-empty ";"-separated name gets its own entry, all
              ' sharing the single address found above; with splitting off, the whole recipient
              ' text is one entry.
              If sEmailAddress.Contains(";") And splitMultipleAddresses = True Then
                For Each sName As String In sEmailAddress.Split(";")
                  sName = sName.Trim
                  sName = sName.TrimStart("'")
                  sName = sName.TrimEnd("'")
                  If sName.Length > 0 Then
                    myEmailNames.Add(sName)
                    myEmailAddresses.Add(sAddress)
                  End If
                Next
              Else
                myEmailNames.Add(sEmailAddress)
                myEmailAddresses.Add(sAddress)
              End If
            Else
              ' For received mail the sender's display name and SenderEmailAddress are used
              ' unchanged.
              myEmailNames.Add(sSenderName)
              myEmailAddresses.Add(oItem.SenderEmailAddress)
            End If
            mySubjects.Add(oItem.Subject)
            ' Only the short date is kept, so the time of receipt is dropped and the format
            ' follows the current culture.
            myDates.Add(oItem.ReceivedTime.ToShortDateString)
            Dim sBodyText As String = oItem.Body
            sBodyText = gOutlook.CleanupBodyText(sBodyText, sSenderName)
            myNotes.Add(sBodyText)
            '---If attachments exist, then save them and record the renamed file name in the myDocuments array
            If oItem.Attachments.Count > 0 Then
              Dim iAttachCount As Integer = 0
              ' Each attachment is saved as cleaned base name, "_", a counter starting at 1 for
              ' this message, then the extension. "Q3 report.xlsx" becomes "Q3_report_1.xlsx". An
              ' existing file with that name is listed without being overwritten.
              For Each oAttachment In oItem.Attachments
                If oAttachment IsNot Nothing Then
                  sFilename = gOutlook.AttachmentFileName(oAttachment.FileName)
                  '---Remove the starting period from the extension
                  Dim sFileExtension = sFilename.Substring(sFilename.LastIndexOf("."))
                  sFilename = sFilename.Replace(sFileExtension, "")
                  sFilename = gOutlook.CleanupTableName(sFilename)
                  iAttachCount += 1
                  sFilename = sFilename & "_" & iAttachCount.ToString
                  sDocument = sTempDir & sFilename & sFileExtension
                  If sDocument.Length > 0 Then
                    If File.Exists(sDocument) = False Then
                      oAttachment.SaveAsFile(sDocument)
                    End If
                    '---If this is an email attachment, then check if it has attachements too
                    If sDocument.ToLower.EndsWith(".msg") Then
                      ' The saved .msg is opened with CreateItemFromTemplate so its own
                      ' attachments can be extracted; inner files keep their cleaned names without
                      ' a counter.
                      Dim sTempFile = sDocument
                      Dim oMessage As Object = oAttachment.Application.CreateItemFromTemplate(sDocument)
                      For Each innerAttach In oMessage.Attachments
                        Dim sInnerName As String = gOutlook.AttachmentFileName(innerAttach.FileName)
                        sFileExtension = sInnerName.Substring(sInnerName.LastIndexOf("."))
                        sInnerName = sInnerName.Replace(sFileExtension, "")
                        sInnerName = gOutlook.CleanupTableName(sInnerName)
                        sDocument = sTempDir & sInnerName & sFileExtension
                        If File.Exists(sDocument) = False Then
                          innerAttach.SaveAsFile(sDocument)
                        End If
                        If File.Exists(sDocument) Then sDocList &= sDocument & "|"
                      Next
                      If File.Exists(sTempFile) = True Then
                        File.Delete(sTempFile)
                      End If
                      ' The inner files are listed above; the deleted message is not.
                      sDocument = sTempFile
                    End If
                  End If
                  If File.Exists(sDocument) Then
                    sDocList &= sDocument & "|"
                  End If
                End If
              Next
            End If
            ' Dropping the trailing separator keeps a split on "|" from yielding an empty last
            ' entry. A message without attachments adds "", which keeps myDocuments aligned with
            ' myNotes.
            If sDocList.EndsWith("|") Then sDocList = sDocList.TrimEnd("|")
            myDocuments.Add(sDocList)
            ' With firstMessageOnly the loop stops after the first message that produced a name;
            ' that message's attachments have already been saved.
            If myEmailNames.Count > 0 And firstMessageOnly = True Then
              Exit For
            End If
          Next
        End If
      End If
      ' Success depends only on names being collected, not on bodies or attachments.
      bReturn = (myEmailNames.Count > 0)
      oItems = Nothing
      oItem = Nothing
      If bNewSession = True Then
        oOutlook = Nothing
      End If
    End If
    Return bReturn
  End Function

  ''' <summary>
  ''' For each selected message that has attachments, saves them to the temp directory under their
  ''' original names and adds each path once to myDocuments. With includeBodyText it also writes the
  ''' message's cleaned body to a .txt file named after its cleaned subject. Messages without
  ''' attachments contribute nothing, not even body text. Returns True when myDocuments holds any
  ''' path, including paths present before the call, and Nothing (False) when InitializeOutTalker
  ''' fails.
  ''' </summary>
  Friend Shared Function ReadSelectedDocuments(ByRef myDocuments As ArrayList, Optional ByVal includeBodyText As Boolean = True) As Boolean
    On Error Resume Next
    Dim bReturn As Boolean = False
    If InitializeOutTalker(False) = False Then Return Nothing

    Dim sDocument As String = ""
    Dim bNewSession As Boolean = False
    Dim sTempDir As String = gUtils.GetTempDirectory()
    Dim oOutlook = GetObject(Nothing, "Outlook.Application")
    If Err.Number = 429 Then
      oOutlook = CreateObject("Outlook.application")
      bNewSession = True
    End If
    If oOutlook Is Nothing Then
      ShowNoConnectMessage(True)
    Else
      Dim sCurrentUserName As String = ""
      Dim oFolder As Object
      Dim oItems As Object
      Dim oItem As Object
      Dim iItem As Integer = 0
      If myDocuments Is Nothing Then
        myDocuments = New ArrayList
      End If
      If oOutlook.ActiveExplorer IsNot Nothing Then
        sCurrentUserName = oOutlook.Session.CurrentUser.Name
        oFolder = oOutlook.ActiveExplorer
        oItems = oFolder.Selection
        If oItems.Count > 0 Then
          Dim iCount As Integer = oItems.Count
          For iItem = 1 To iCount
            oItem = oItems.Item(iItem)
            If oItem.Attachments.Count > 0 Then
              If includeBodyText = True Then
                Dim sSubject As String = oItem.Subject
                Dim sEmailBody As String = oItem.Body
                Dim sSenderName As String = oItem.SenderName
                sEmailBody = gOutlook.CleanupBodyText(sEmailBody, sSenderName)
                ' An empty subject falls back to "EmailText", so subjectless messages share one
                ' text file that WriteAllText overwrites each time; the list still holds that path
                ' once.
                If sSubject.Length = 0 Then
                  sSubject = "EmailText"
                Else
                  sSubject = gOutlook.CleanupTableName(sSubject)
                End If
                '---Copy the email body text to a file
                sDocument = sTempDir & sSubject & ".txt"
                File.WriteAllText(sDocument, sEmailBody)
                If File.Exists(sDocument) = True Then
                  If myDocuments.Contains(sDocument) = False Then
                    myDocuments.Add(sDocument)
                  End If
                End If
              End If

              '---Copy all the attachments to the TEMP directory
              For Each oAttachment In oItem.Attachments
                If oAttachment IsNot Nothing Then
                  Dim sAttachName As String = gOutlook.AttachmentFileName(oAttachment.FileName)
                  ' No counter is appended here, so same-named attachments from different messages
                  ' map to one file: only the first is written, and later ones are skipped by the
                  ' File.Exists check. An empty name leaves sDocument as the directory itself,
                  ' which File.Exists reports as False, so nothing is added.
                  sDocument = sTempDir & sAttachName
                  If sAttachName.Length > 0 Then
                    If File.Exists(sDocument) = False Then
                      oAttachment.SaveAsFile(sDocument)
                    End If
                    '---If this is an email attachment, then check if it has attachements too
                    If sDocument.ToLower.EndsWith(".msg") Then
                      Dim sTempFile As String = sDocument
                      ' Inner attachments of the saved .msg are extracted and listed, then the
                      ' .msg itself is deleted, so only inner files reach myDocuments. After the
                      ' loop sDocument holds the last inner file, which the Contains check below
                      ' keeps from being added twice.
                      Dim oMessage As Object = oAttachment.Application.CreateItemFromTemplate(sDocument)
                      For Each innerAttach In oMessage.Attachments
                        sDocument = sTempDir & gOutlook.AttachmentFileName(innerAttach.FileName)
                        If File.Exists(sDocument) = False Then
                          innerAttach.SaveAsFile(sDocument)
                        End If
                        If File.Exists(sDocument) AndAlso myDocuments.Contains(sDocument) = False Then myDocuments.Add(sDocument)
                      Next
                      If File.Exists(sTempFile) = True Then
                        File.Delete(sTempFile)
                      End If
                    End If
                  End If
                  If File.Exists(sDocument) Then
                    If myDocuments.Contains(sDocument) = False Then
                      myDocuments.Add(sDocument)
                    End If
                  End If
                End If
              Next
            End If
          Next
        End If
      End If
      bReturn = (myDocuments.Count > 0)
      oItems = Nothing
      oItem = Nothing
      If bNewSession = True Then
        oOutlook = Nothing
      End If
    End If
    Return bReturn
  End Function

  ''' <summary>
  ''' Makes sure a folder named inboxFolder exists among the subfolders of the first store in the
  ''' session, comparing names without case. Returns 0 when it already exists, 1 after adding it,
  ''' and -1 when no store is examined. The Exit For at the end of the outer loop means other stores
  ''' are never searched or changed.
  ''' </summary>
  Friend Shared Function CreateInboxFolder(inboxFolder As String) As Integer
    On Error Resume Next
    Dim iReturn As Integer = -1
    If InitializeOutTalker(False) = False Then Return Nothing

    Dim oOutlook As Object
    Dim bNewSession As Boolean = False
    oOutlook = GetObject(Nothing, "Outlook.Application")
    If Err.Number = 429 Then
      oOutlook = CreateObject("Outlook.application")
      bNewSession = True
    End If
    If oOutlook Is Nothing Then
      ShowNoConnectMessage(True)
    Else
      Dim oFolders As Object
      Dim oSubFolder As Object
      Dim bFound As Boolean = False
      Dim iSubIdx As Integer = 0
      Dim iFolder As Integer = 0
      oFolders = oOutlook.Session.Folders
      If oFolders IsNot Nothing Then
        For iFolder = 1 To oFolders.Count
          oSubFolder = oFolders(iFolder).Folders
          For iSubIdx = 1 To oSubFolder.Count
            Dim sFolder As String = oSubFolder(iSubIdx).Name.tolower
            If sFolder.ToLower = inboxFolder.ToLower Then
              bFound = True
              iReturn = 0
              Exit For
            End If
          Next
          If bFound = False Then
            oSubFolder.Add(inboxFolder)
            iReturn = 1
          End If
          Exit For
        Next
      End If
      oFolders = Nothing
      oSubFolder = Nothing
      If bNewSession = True Then
        oOutlook = Nothing
      End If
      Return iReturn
    End If
    Return CreateInboxFolder
  End Function

  ''' <summary>
  ''' Reduces an attachment's FileName to the part after its last "\", "/" or ":", trimmed, and maps
  ''' Nothing, "." and ".." to "". For example "sub/report.pdf" gives "report.pdf" and "x:data.csv"
  ''' gives "data.csv". Callers append the result to a directory path, so the saved file lands
  ''' directly in that directory.
  ''' </summary>
  Private Shared Function AttachmentFileName(fileName As String) As String
    Dim sName As String = If(fileName, "")
    Dim iPos As Integer = sName.LastIndexOfAny(New Char() {"\"c, "/"c, ":"c})
    If iPos >= 0 Then sName = sName.Substring(iPos + 1)
    sName = sName.Trim
    If sName = "." Or sName = ".." Then sName = ""
    Return sName
  End Function

  ''' <summary>
  ''' Turns free text into a name usable for a table, field or file: brackets, punctuation, quotes,
  ''' slashes and several symbols are deleted, "@", "&amp;" and spaces become "_", and a leading
  ''' digit gets a "T" prefix. Worked example: "3 Q-Report (final)" becomes "3 QReport final", then
  ''' "3_QReport_final", then "T3_QReport_final". Text that cleans to nothing becomes "Field1" or
  ''' "Table1", depending on isFieldName.
  ''' </summary>
  Friend Shared Function CleanupTableName(origName As String, Optional isFieldName As Boolean = False) As String
    Dim sReturn As String = origName
    Try
      sReturn = sReturn.Replace("(", "")
      sReturn = sReturn.Replace(")", "")
      sReturn = sReturn.Replace("-", "")
      sReturn = sReturn.Replace(",", "")
      sReturn = sReturn.Replace(".", "")
      sReturn = sReturn.Replace(";", "")
      sReturn = sReturn.Replace(":", "")
      sReturn = sReturn.Replace("!", "")
      sReturn = sReturn.Replace("@", "_")
      sReturn = sReturn.Replace("$", "")
      sReturn = sReturn.Replace("%", "")
      sReturn = sReturn.Replace("#", "")
      sReturn = sReturn.Replace("?", "")
      sReturn = sReturn.Replace("&", "_")
      sReturn = sReturn.Replace("^", "")
      sReturn = sReturn.Replace("&", "")
      sReturn = sReturn.Replace("[", "")
      sReturn = sReturn.Replace("]", "")
      sReturn = sReturn.Replace("{", "")
      sReturn = sReturn.Replace("}", "")
      sReturn = sReturn.Replace("|", "")
      sReturn = sReturn.Replace("/", "")
      sReturn = sReturn.Replace("\", "")
      sReturn = sReturn.Replace("*", "")
      sReturn = sReturn.Replace("'", "")
      sReturn = sReturn.Replace(Chr(34), "")
      sReturn = sReturn.Replace(" ", "_")
      ' Two passes turn runs of up to four underscores into one, e.g. "a _ b" becomes "a___b"
      ' after the space step, then "a__b", then "a_b".
      sReturn = sReturn.Replace("__", "_")
      sReturn = sReturn.Replace("__", "_")
      sReturn = sReturn.Replace(">", "")
      sReturn = sReturn.Replace("<", "")
      sReturn = sReturn.Replace("~", "")
      If sReturn.Length > 0 Then
        If IsNumeric(sReturn.Substring(0, 1)) = True Then
          sReturn = "T" & sReturn
        End If
      Else
        If isFieldName = True Then
          sReturn = "Field1"
        Else
          sReturn = "Table1"
        End If
      End If
    Catch ex As Exception
      gUtils.WriteToLog(ex, False, "")
    End Try
    Return sReturn
  End Function

  Friend Shared Function MassEmailSelectedMessage(ByRef emailAddresses() As String, ByRef keyCodes() As String, ByRef emailSubject As String, versionNo As String,
                                                  Optional displayMessage As Boolean = True) As Integer
    On Error Resume Next
    Dim iReturn As Integer = 0
    If InitializeOutTalker(False) = False Then Return Nothing

    Dim bNewSession As Boolean = False
    Dim oOutlook As Object = GetObject(Nothing, "Outlook.Application")
    If Err.Number = 429 Then
      oOutlook = CreateObject("Outlook.application")
      bNewSession = True
    End If
    If oOutlook Is Nothing Then
      ShowNoConnectMessage(True)
    Else
      Dim oFolder As Object = Nothing
      Dim oItems As Object = Nothing
      Dim oItem As Object = Nothing
      Dim oNewMessage As Object = Nothing
      Dim iItemCount As Integer = 0
      Dim iIdx As Integer = 0
      If oOutlook.ActiveExplorer IsNot Nothing Then
        oFolder = oOutlook.ActiveExplorer
        oItems = oFolder.Selection
        If oItems.Count > 0 Then
          oItem = oItems.Item(1)
          For iIdx = 0 To emailAddresses.GetUpperBound(0)
            Dim sTo As String = emailAddresses(iIdx)
            If sTo.Length > 0 Then
              oNewMessage = oOutlook.CreateItem(0)
              oNewMessage.To = sTo
              emailSubject = oItem.Subject
              oNewMessage.Subject = emailSubject
              oNewMessage.SendFrom = oItem.SendFrom
              Dim sBody As String = ""
              Dim sBodyHtml As String = ""
              Dim oInspector As Object = oItem.GetInspector
              sBody = oItem.Body
              sBodyHtml = oItem.htmlbody
              ' A Nothing HTML body falls back to the plain text, so the placeholder replacement
              ' below always has a string to work on.
              If sBodyHtml Is Nothing Then
                sBodyHtml = sBody
              End If
              '---Update any variables (speial codes) in the message
              '   VERSION || KEYCODE
              If sBodyHtml.Contains("@VERSION") And sBodyHtml.Length > 0 Then
                sBodyHtml = sBodyHtml.Replace("@VERSION", versionNo)
              End If
              If sBodyHtml.Contains("@KEYCODE") Then
                ' keyCodes is indexed in step with emailAddresses, so when the template holds
                ' "@KEYCODE" it needs at least as many entries. An empty key leaves the
                ' placeholder text in place.
                If keyCodes(iIdx).ToString.Length > 0 Then
                  Dim sTemp As String = keyCodes(iIdx).ToString
                  sBodyHtml = sBodyHtml.Replace("@KEYCODE", sTemp)
                End If
              End If
              If sBody.Contains("@VERSION") And sBody.Length > 0 Then
                sBody = sBody.Replace("@VERSION", versionNo)
              End If
              If sBody.Contains("@KEYCODE") Then
                If keyCodes(iIdx).ToString.Length > 0 Then
                  Dim sTemp As String = keyCodes(iIdx).ToString
                  sBody = sBody.Replace("@KEYCODE", sTemp)
                End If
              End If
              ' Body is set first and HTMLBody last, so the HTML version is the final content
              ' written to the item.
              oNewMessage.Body = sBody
              oNewMessage.HTMLBody = sBodyHtml
              iItemCount += 1
              If displayMessage = True Then
                '---Display the message to the user
                oNewMessage.Display()
                ' After any Display, bNewSession is cleared, so the closing step never sets
                ' oOutlook to Nothing for a run that displayed messages.
                bNewSession = False
              Else
                '---Send the message
                oNewMessage.Send()
              End If
            End If
          Next
        End If
      End If
      iReturn = iItemCount
      oNewMessage = Nothing
      oItems = Nothing
      oItem = Nothing
      If bNewSession = True Then
        oOutlook = Nothing
      End If
    End If
    Return iReturn
  End Function

  ''' <summary>
  ''' Returns the subject of the first selected message. When there is none and returnStatusMsgs is
  ''' True, it returns a bracketed status instead: no selection, or no active explorer. A selected
  ''' message with an empty subject gives "", since sStatus is only set in the other branches.
  ''' </summary>
  Friend Shared Function SelectedMessageSubject(Optional returnStatusMsgs As Boolean = False) As String
    On Error Resume Next
    Dim sReturn As String = ""
    Dim sStatus As String = ""
    Dim bNewSession As Boolean
    Dim oOutlook As Object
    Dim oFolder As Object
    Dim oItems As Object
    Dim oItem As Object
    If InitializeOutTalker(False) = True Then
      bNewSession = False
      oOutlook = GetObject(Nothing, "Outlook.Application")
      If Err.Number = 429 Then
        oOutlook = CreateObject("Outlook.application")
        bNewSession = True
      End If
      If oOutlook Is Nothing Then
        ShowNoConnectMessage(True)
      Else
        If oOutlook.ActiveExplorer IsNot Nothing Then
          oFolder = oOutlook.ActiveExplorer
          oItems = oFolder.Selection
          If oItems.Count > 0 Then
            oItem = oItems.Item(1)
            If oItem IsNot Nothing Then
              sReturn = oItem.Subject
            End If
          Else
            sStatus = "<No Messages Selected>"
          End If
        Else
          sStatus = "<Outlook Is Not Open>"
        End If
        If sReturn.Length = 0 Then
          If returnStatusMsgs = True Then
            sReturn = sStatus
          End If
        End If
      End If
    End If
    oItems = Nothing
    oItem = Nothing
    If bNewSession = True Then
      oOutlook = Nothing
    End If
    Return sReturn
  End Function

#End Region

#Region " Import Email Messages Code "

  ''' <summary>
  ''' Builds an "Outlook_Messages" table with the OutlookTblFields columns and one row per mail
  ''' item: either the single item whose EntryID is outlookKeyID, or every mail-class item in the
  ''' active explorer's selection. Rows are filled by AddMailItemRowData with cleaning on, so each
  ''' Email_Message carries the From/SUBJECT header. Returns Nothing when Outlook is not running
  ''' (after a message box shown regardless of showMessages) or when anything throws, and an empty
  ''' table when nothing qualifies.
  ''' </summary>
  Friend Shared Function CreateDataTableFromOutlook(Optional includeAllBodyText As Boolean = False,
                                                    Optional includeParagraphSpacing As Boolean = True,
                                                    Optional saveAttachmentsToTempFolder As Boolean = False,
                                                    Optional showMessages As Boolean = True,
                                                    Optional outlookKeyID As String = "") As DataTable
    Dim dtReturn As DataTable = Nothing
    Dim sErrMsg As String = ""
    Dim sCRLF As String = Environment.NewLine

    Dim sUserName As String = ""
    Dim sFieldsList As String = gOutlook.OutlookTblFields
    Dim sTypesList As String = gOutlook.OutlookTblTypes
    Dim iItem As Integer = 0
    Dim bNewSession As Boolean = False

    '---First check if Outlook is running; if not, then attempting to access it will try to open it and then hides the results
    If gOutlook.IsOutlookRunning() = False Then
      MessageBox.Show("Please open Outlook on your computer.", "No Selected Messages",
                      MessageBoxButtons.OK, MessageBoxIcon.Information)
      Return dtReturn
    End If

    Dim oOutlook As Object = GetObject(Nothing, "Outlook.Application")
    If oOutlook Is Nothing Then
      Return Nothing
    Else
      If Err.Number = 429 Then
        oOutlook = CreateObject("Outlook.application")
        bNewSession = True
      End If

      Dim oItem As Object = Nothing
      Dim oMessage As Object = Nothing
      Dim oFolder As Object = Nothing
      Dim oItems As Object = Nothing
      Dim sFolderName As String = ""
      Try
        dtReturn = mData.CreateEmptyTable(sFieldsList, sTypesList, "Outlook_Messages", False)
        sUserName = oOutlook.Session.CurrentUser.Name

        '---If a specific message is passed in, then process it or else exit
        If outlookKeyID.Length > 0 Then

          '---Temporarily log into MAPI so we can activate the email item
          Dim oNameSpace As Object = Nothing
          oNameSpace = oOutlook.GetNamespace("MAPI")
          oNameSpace.Logon()

          '---Now just activate the email item and create a row for it
          oItem = oNameSpace.GetItemFromID(outlookKeyID)
          If oItem IsNot Nothing Then
            sFolderName = oItem.Parent.Name.ToString
            Dim oRow As DataRow = dtReturn.NewRow
            If gOutlook.AddMailItemRowData(oItem, oRow, sUserName, True, includeAllBodyText, includeParagraphSpacing, sFolderName, saveAttachmentsToTempFolder) = True Then dtReturn.Rows.Add(oRow)
          End If

        Else

          '---Get the currently selected items in the active window and import them if valid
          If oOutlook.ActiveExplorer IsNot Nothing Then
            oFolder = oOutlook.ActiveExplorer
            If oFolder.Selection IsNot Nothing Then
              oItems = oFolder.Selection
              If oItems.Count > 0 Then
                Dim sTemp As String = oItems.Count.ToString
                Dim iCount As Integer = oItems.Count
                For iItem = 1 To iCount
                  ' Only items whose Class is the mail class are imported; other selected item
                  ' types are skipped silently.
                  If oItems(iItem).Class = OlObjectClass.olMail Then
                    oItem = oItems.Item(iItem)
                    sFolderName = oItem.Parent.Name.ToString
                    Dim oRow As DataRow = dtReturn.NewRow
                    If gOutlook.AddMailItemRowData(oItem, oRow, sUserName, True, includeAllBodyText, includeParagraphSpacing, sFolderName, saveAttachmentsToTempFolder) = True Then dtReturn.Rows.Add(oRow)
                  End If
                Next
              Else
                If showMessages = True Then
                  MessageBox.Show("Please select as least ONE message in an Outlook view.", "No Selected Messages",
                                  MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
              End If
            End If
          End If

        End If

      Catch ex As Exception
        ' Any exception discards the whole table, including rows already added.
        dtReturn = Nothing
      Finally
        oMessage = Nothing
        oFolder = Nothing
        oItems = Nothing
        oItem = Nothing
        If bNewSession = True Then
          oOutlook = Nothing
        End If
      End Try
    End If
    Return dtReturn
  End Function

  Private Shared Function CleanupBodyText(origText As String, senderName As String,
                                          Optional includeAllBodyText As Boolean = False,
                                          Optional includeParagraphSpacing As Boolean = True) As String
    Dim sReturn As String = ""
    Dim aBodyText As String() = Nothing
    ' Placeholder for a forced line break. Because it is not a break itself, the collapsing of
    ' repeated breaks at the end leaves it alone; only then is it replaced by vbCrLf.
    Dim sParaMark As String = "##!!$$!!##"
    Dim bSkipFlag As Boolean = False
    Dim iIdx As Integer = 0
    Dim iLine As Integer = 0
    Dim iNext As Integer = 0
    Try
      origText = origText.Trim
      If origText.Length > 0 Then
        ReDim aBodyText(0)
        aBodyText(0) = ""
        sReturn = origText
        ' After these replacements and the split on vbCr, trimming each piece removes leftover
        ' line-feed characters, so every array entry is a line without break characters.
        sReturn = sReturn.Replace(vbCr & vbLf, vbCrLf)
        sReturn = sReturn.Replace(vbLf, vbCrLf)
        sReturn = sReturn.Replace(vbTab, " ")
        Dim aLines As String() = sReturn.Split(vbCr)
        '---Remove the signature sections and other odd characters used ot format messages located behind the text
        If aLines IsNot Nothing Then
          For iLine = 0 To aLines.GetUpperBound(0)
            aLines(iLine) = aLines(iLine).Trim
            aLines(iLine) = aLines(iLine).Replace("vblf &", "").Trim
            If aLines(iLine).Length > 0 Then
              Dim sTemp As String = aLines(iLine)
              ' A line containing "-----" is blanked only when it is nothing but hyphens; a line
              ' with words between hyphen runs keeps its text.
              If sTemp.Contains("-----") Then
                sTemp = sTemp.Replace("-", "")
                If sTemp.Length = 0 Then
                  aLines(iLine) = ""
                End If
              End If
              sTemp = aLines(iLine)
              If sTemp.Contains("______") Then
                sTemp = sTemp.Replace("_", "")
                If sTemp.Length = 0 Then
                  aLines(iLine) = ""
                  '---Also remove the line after it if it has an 'http'
                  If iLine < aLines.GetUpperBound(0) Then
                    If aLines(iLine + 1).ToLower.Contains("http://") Or aLines(iLine + 1).ToLower.Contains("https://") Then
                      aLines(iLine + 1) = ""
                    End If
                  End If
                End If
              End If
              ' Lines containing either of two fixed phrases are dropped whole; the first test is
              ' case-sensitive and includes a trailing space, the second ignores case.
              If aLines(iLine).Contains("Hotmail ") Or aLines(iLine).ToLower.Contains("microsoft live") Then
                aLines(iLine) = ""
              End If
              ' "From:" lines get two line breaks in front. The "subject;" test below uses a
              ' semicolon, so an ordinary "Subject:" line is not spaced by it.
              If aLines(iLine).ToLower.StartsWith("from:") Then
                aLines(iLine) = vbCrLf & vbCrLf & aLines(iLine)
              End If
              If aLines(iLine).ToLower.StartsWith("subject;") Then
                aLines(iLine) = aLines(iLine) & vbCrLf & vbCrLf
              End If
              ' Everything from this line to the end is blanked, so the loop keeps running but
              ' only sees empty lines.
              If aLines(iLine).ToLower.Contains("- end of forwarded message") Then
                aLines(iLine) = ""
                For iNext = iLine + 1 To aLines.GetUpperBound(0)
                  aLines(iNext) = ""
                Next
              End If
              ' A line containing "<http" keeps only the text before the first "<http" and the
              ' text after the last ">", so a line of the form "see <http...> now" becomes "see
              ' now".
              If aLines(iLine).ToLower.Contains("<http") Then
                sTemp = aLines(iLine).ToLower.Trim
                Dim sBeforeLink As String = ""
                Dim sAfterLink As String = ""
                If sTemp.StartsWith("<http") = False Then
                  sBeforeLink = aLines(iLine).Substring(0, sTemp.IndexOf("<http")).Trim
                End If
                If sTemp.EndsWith(">") = False Then
                  sAfterLink = aLines(iLine).Substring(sTemp.LastIndexOf(">") + 1).Trim
                End If
                sTemp = sBeforeLink & " " & sAfterLink
                aLines(iLine) = sTemp.Trim
              End If
              ' A line wrapped entirely in angle brackets is dropped.
              If aLines(iLine).StartsWith("<") And aLines(iLine).EndsWith(">") Then
                aLines(iLine) = ""
              End If
            End If
            aLines(iLine) = aLines(iLine).Trim
            If aLines(iLine).Length > 0 Then
              ' This is the cut point. An empty senderName makes StartsWith("") True, so the first
              ' non-blank line matches, and without includeAllBodyText the result is just that
              ' line. A Nothing senderName makes StartsWith throw, and the Catch returns the
              ' trimmed input.
              If (aLines(iLine).ToLower.Contains("<http://>") And aLines(iLine).Contains(senderName)) Or aLines(iLine).StartsWith(senderName) Or aLines(iLine).StartsWith("<http://>") Then
                aLines(iLine) = aLines(iLine).Replace("<http://>", "").Trim
                Dim sTemp As String = aLines(iLine) & vbCrLf
                ' The marker is prefixed only when the previous entry has text and doesn't already
                ' end in a blank line, so the matched line starts a new paragraph without doubling
                ' an existing gap.
                If aBodyText(iIdx).Length > 0 And aBodyText(iIdx) <> vbCrLf And aBodyText(iIdx).EndsWith(vbCrLf & vbCrLf) = False Then
                  sTemp = sParaMark & sTemp
                End If
                iIdx += 1
                ReDim Preserve aBodyText(iIdx)
                aBodyText(iIdx) = sTemp
                If includeAllBodyText = False Then
                  Exit For
                Else
                  ' bSkipFlag hides the following lines until the next "From:" line. The hyphen
                  ' rule is 30 characters longer than the matched line plus its break: a
                  ' 10-character line gives 12 + 30 = 42 hyphens, or more if the marker was
                  ' prefixed.
                  bSkipFlag = True
                  iIdx += 1
                  ReDim Preserve aBodyText(iIdx)
                  aBodyText(iIdx) = StrDup(sTemp.Length + 30, "-") & sParaMark
                End If
              Else
                ' A "From:" line ends skipping, so each quoted message in a chain is shown again
                ' up to its own sender line.
                If aLines(iLine).ToLower.StartsWith("from:") Then
                  bSkipFlag = False
                End If
                If bSkipFlag = False Then
                  iIdx += 1
                  ReDim Preserve aBodyText(iIdx)
                  ' With paragraph spacing each kept line carries its own break, which the join
                  ' below turns into a blank line. Without it, "subject:" lines are wrapped in
                  ' markers so they still stand alone once breaks are collapsed.
                  If includeParagraphSpacing = True Then
                    aBodyText(iIdx) = aLines(iLine) & vbCrLf
                  Else
                    aBodyText(iIdx) = aLines(iLine)
                    If aLines(iLine).ToLower.StartsWith("subject:") Then
                      aBodyText(iIdx) = sParaMark & aBodyText(iIdx) & sParaMark
                    End If
                  End If
                End If
              End If
            Else
              ' A blank source line adds a break to the entry before the last one, unless that
              ' entry is empty, a lone break, already ends in a blank line, or ends in the marker.
              If iIdx > 0 And bSkipFlag = False Then
                If aBodyText(iIdx - 1).Length > 0 And aBodyText(iIdx - 1) <> vbCrLf And aBodyText(iIdx - 1).EndsWith(vbCrLf & vbCrLf) = False And aBodyText(iIdx - 1).EndsWith(sParaMark) = False Then
                  aBodyText(iIdx - 1) &= vbCrLf
                End If
              End If
            End If
          Next
        End If
        ' Entries are joined with vbCrLf and triple breaks become double. With paragraph spacing
        ' off, a second pass and the double-to-single replace leave only single breaks. Marker
        ' breaks are added after the collapsing, so they remain as the only extra spacing.
        sReturn = String.Join(vbCrLf, aBodyText)
        sReturn = sReturn.Replace(vbCrLf & vbCrLf & vbCrLf, vbCrLf & vbCrLf)
        If includeParagraphSpacing = False Then
          sReturn = sReturn.Replace(vbCrLf & vbCrLf & vbCrLf, vbCrLf & vbCrLf)
          sReturn = sReturn.Replace(vbCrLf & vbCrLf, vbCrLf)
        End If
        sReturn = sReturn.Replace(sParaMark, vbCrLf)
        aLines = Nothing
        aBodyText = Nothing
      End If
    Catch ex As Exception
      ' On an exception the input is returned trimmed, since origText was reassigned after Trim; a
      ' Nothing input is returned as Nothing.
      sReturn = origText
    End Try
    Return sReturn
  End Function

  ''' <summary>
  ''' Fills one table row from a mail item. When the current user sent it, the sender columns hold
  ''' the To recipient instead. The body is optionally cleaned, then prefixed with a "Message from …
  ''' (address), received …." or "Message received … from address." line and SUBJECT, IMPORTANCE and
  ''' MESSAGE FOLDER lines. Attachments are either saved to a temp subfolder and listed as
  ''' "|"-joined paths, or only named. Returns False and logs if anything throws, leaving the row
  ''' partly filled.
  ''' </summary>
  Private Shared Function AddMailItemRowData(ByRef mItem As Object, ByRef nRow As DataRow, currentUserName As String,
                                             Optional cleanMessageText As Boolean = True,
                                             Optional includeAllBodyText As Boolean = False,
                                             Optional includeParagraphSpacing As Boolean = True,
                                             Optional mailItemFolder As String = "",
                                             Optional saveAttachmentsToTempFolder As Boolean = False) As Boolean
    Dim bReturn As Boolean = False
    Dim sOutlookKey As String = ""
    Dim sImportance As String = ""
    Dim sSenderName As String = ""
    Dim sSenderEmail As String = ""
    Dim sReadStatus As String = ""
    Dim sSubject As String = ""
    Dim sReceived As String = ""
    Dim sDateText As String = ""
    Dim sMessage As String = ""
    Dim sSavePath As String = ""
    Dim sAttachedFiles As String = ""
    Dim oAttachment As Object = Nothing
    Dim sFileName As String = ""
    Dim lMaxSize As Long = 0
    Try

      '---Check if the path to save all attachments is passed; if so, then create a unique temp foder and save them to it
      '   This is done to reduce the chance of saving a file of the same name that already exists in the folder
      If saveAttachmentsToTempFolder = True Then
        ' Only the first 8 characters of the ID name the folder, and the folder is created only
        ' when missing, so calls that get the same prefix share one folder.
        sSavePath = mData.CreateUniqueID()
        sSavePath = sSavePath.Substring(0, 8)
        sSavePath = gUtils.GetTempDirectory() & sSavePath & "\"
        If Directory.Exists(sSavePath) = False Then
          Directory.CreateDirectory(sSavePath)
        End If
        ' AttachmentSize is read as kilobytes: "500" gives 500 * 1024 = 512000 bytes, and saved
        ' files smaller than that are left out of the list but stay on disk. An empty, non-numeric
        ' or zero value turns the size check off. A numeric text outside the Integer range makes
        ' CInt throw, which ends in a False result.
        Dim sSize As String = gUtils.UserPrefRead(_sectionKey, "AttachmentSize", False)
        If sSize.Length > 0 Then
          If IsNumeric(sSize) Then
            lMaxSize = CInt(sSize)
            If lMaxSize > 0 Then
              lMaxSize = lMaxSize * 1024
            End If
          End If
        End If
      End If

      '---Set the message data and if my email is involved, replace it with the other person in the message
      Dim sEntryFrom As String = mItem.SenderName
      Dim sEntryTo As String = mItem.To
      Dim sEntryEmail As String = sEntryTo
      Dim sSenderAddress As String = mItem.SenderEmailAddress
      sFileName = ""
      ' Same user-is-sender test as ReadSelectedNotes: containment either way, ignoring case, so
      ' an empty SenderName also counts as the user.
      If sEntryFrom.ToLower.Contains(currentUserName.ToLower) Or currentUserName.ToLower.Contains(sEntryFrom.ToLower) Then
        If sEntryTo.Contains("@") Then
          If sEntryTo.Contains("(") And sEntryTo.Contains(")") Then
            sEntryEmail = sEntryTo.Substring(sEntryTo.IndexOf("(") + 1)
            sEntryEmail = sEntryEmail.Substring(0, sEntryEmail.IndexOf(")"))
            sEntryEmail = sEntryEmail.Trim
            sEntryEmail = sEntryEmail.TrimStart("'")
            sEntryEmail = sEntryEmail.TrimEnd("'")
            sEntryTo = sEntryTo.Replace("(" & sEntryEmail & ")", "")
          End If
        End If
        If sEntryTo.Length > 2 Then
          sEntryTo = sEntryTo.TrimStart("'")
          sEntryTo = sEntryTo.TrimEnd("'")
        End If
        ' Each non-empty name overwrites the previous one, so for recipients "A; B; C" the row
        ' records "C", paired with the single address taken from the parentheses or with the whole
        ' To text.
        If sEntryTo.Contains(";") Then
          For Each sName As String In sEntryTo.Split(";")
            sName = sName.Trim
            sName = sName.TrimStart("'")
            sName = sName.TrimEnd("'")
            If sName.Length > 0 Then
              sSenderName = sName
              sSenderEmail = sEntryEmail
            End If
          Next
        Else
          sSenderName = sEntryTo
          sSenderEmail = sEntryEmail
        End If
      Else
        sSenderName = sEntryFrom
        sSenderEmail = sSenderAddress
      End If

      '---Get the rest of the message and clean up as needed
      Dim sTempImportance As String = mItem.Importance.ToString
      ' Importance 0 maps to "Low" and 2 to "High"; anything else, including 1, maps to "Normal".
      ' SearchFoldersByTextValue uses the same mapping for its filter.
      Select Case sTempImportance
        Case "0"
          sTempImportance = "Low"
        Case "2"
          sTempImportance = "High"
        Case Else
          sTempImportance = "Normal"
      End Select
      sImportance = sTempImportance
      sOutlookKey = mItem.EntryID.ToString
      sSubject = mItem.Subject.ToString
      sReceived = mItem.ReceivedTime.ToString
      ' The received time goes through its string form and back to a short date. Full_Date later
      ' stores that date at midnight, while Received_Date keeps the full text.
      sDateText = CDate(sReceived).ToShortDateString

      '---Create and save a filename that is similar to the subject line text
      sFileName = sSubject
      ' A 40-character subject is cut to 32 characters, then "_" and the short date are added.
      ' CleanupTableName then removes slashes, periods and hyphens from the date and turns spaces
      ' into underscores.
      If sFileName.Length > 32 Then
        sFileName = sFileName.Substring(0, 32)
      End If
      sFileName &= "_" & sDateText
      sFileName = gOutlook.CleanupTableName(sFileName)

      sReadStatus = "Yes"
      If mItem.Unread = True Then
        sReadStatus = "No"
      End If
      sMessage = mItem.Body

      ' Cleaning uses the item's real SenderName, even when the row lists the recipient as the
      ' sender.
      If cleanMessageText = True Then
        sMessage = gOutlook.CleanupBodyText(sMessage, sEntryFrom, includeAllBodyText, includeParagraphSpacing)
      End If

      '---Save any attachments
      If mItem.Attachments.Count > 0 Then
        Dim iAttachCount As Integer = 0
        For Each oAttachment In mItem.Attachments
          If oAttachment IsNot Nothing Then
            Dim sLinkText As String = oAttachment.FileName
            If sLinkText.Length > 0 Then
              If saveAttachmentsToTempFolder = True Then
                sLinkText = gOutlook.AttachmentFileName(sLinkText)
                ' Attachments whose names start with "image" and end in .png or .jpg, ignoring
                ' case, are neither saved nor listed.
                If sLinkText.ToLower.StartsWith("image") Then
                  If sLinkText.ToLower.EndsWith(".png") Or sLinkText.ToLower.EndsWith(".jpg") Then
                    sLinkText = ""
                  End If
                End If
                If sLinkText.Length > 0 Then
                  Dim sAttachmentPath As String = sSavePath & sLinkText
                  oAttachment.SaveAsFile(sAttachmentPath)
                  If File.Exists(sAttachmentPath) Then
                    '---If a minimum file size is passed in then check if the file meets that size or skip it
                    If lMaxSize > 0 Then
                      Dim lTemp As Long = gUtils.FileSize(sAttachmentPath)
                      If lTemp < lMaxSize Then
                        sAttachmentPath = ""
                      End If
                    End If
                    If sAttachmentPath.Length > 0 Then
                      sAttachedFiles &= sAttachmentPath & "|"
                    End If
                  End If
                End If
              Else
                ' Without saving, only the raw FileName is recorded, each followed by two line
                ' breaks, so Attached_Files then holds names rather than paths.
                sAttachedFiles &= sLinkText & vbCrLf & vbCrLf
              End If
            End If
          End If
        Next
      End If

      '---If a 'from' field exists, then precede the body text with it so the user knows who the email is from
      '   so this is the LAST update to the body text before posting to the table
      Dim sFromText As String = ""
      ' ParseOutlookMessage reads this header back by looking for "message from", the text after
      ' "received" and the "SUBJECT:" line, so changing these words or their order changes what it
      ' finds.
      If sSenderName.Length > 0 Then
        sFromText = "Message from " & sSenderName
        If sSenderEmail.Length > 0 Then
          sFromText &= " (" & sSenderEmail & ")"
        End If
        If sReceived.Length > 0 Then
          sFromText &= ", received " & sReceived & "."
        End If
      Else
        If sReceived.Length > 0 Then
          sFromText = "Message received " & sReceived
          If sSenderEmail.Length > 0 Then
            sFromText &= " from " & sSenderEmail & "."
          Else
            sFromText &= "."
          End If
        End If
      End If

      '---Now add in the email subject and importance text, if available, before the message text
      sFromText &= vbCrLf & vbCrLf & "SUBJECT: " & sSubject
      If sImportance.Length > 0 Then
        sFromText &= vbCrLf & "IMPORTANCE: " & sImportance.ToUpper
      End If
      If mailItemFolder.Length > 0 Then
        sFromText &= vbCrLf & "MESSAGE FOLDER: " & mailItemFolder
      End If
      If sMessage.Length > 0 Then
        sFromText &= vbCrLf & vbCrLf & sMessage
      End If
      sMessage = sFromText

      ' Only saved paths carry a trailing "|"; the name-only list keeps its trailing line breaks.
      If sAttachedFiles.EndsWith("|") Then sAttachedFiles = sAttachedFiles.TrimEnd("|")
      nRow("KeyID") = mData.CreateUniqueID()
      nRow("Outlook_KeyID") = sOutlookKey
      nRow("Full_Date") = CDate(sDateText)
      nRow("Importance_Tag") = sImportance
      nRow("Read_Status") = sReadStatus
      nRow("Sender_Name") = sSenderName
      nRow("Sender_Email_Address") = sSenderEmail
      nRow("Subject_Text") = sSubject
      nRow("Received_Date") = sReceived
      nRow("Email_Message") = sMessage
      nRow("File_Name_Text") = sFileName
      nRow("Attached_Files") = sAttachedFiles
      bReturn = True
    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try
    Return bReturn
  End Function

  ''' <summary>
  ''' Copies the bodies of the selected messages, with their From/SUBJECT headers, to the clipboard
  ''' as one text block, numbering them under "=" banners when the table has more than one row. With
  ''' saveAttachmentsFolder set, each row's saved attachments are also copied into that folder.
  ''' Returns True only when some text reached the clipboard.
  ''' </summary>
  Friend Shared Function CopyMessagesToClipboard(includeEmailChain As Boolean, Optional saveAttachmentsFolder As String = "", Optional showMessages As Boolean = True) As Boolean
    Dim bReturn As Boolean = False
    Dim bSaveAttachments As Boolean = (saveAttachmentsFolder.Length > 0)
    Dim sData As String = ""
    Dim iMessages As Integer = 0
    Dim sMsg As String = StrDup(50, "=") & vbCrLf
    Dim iSave As Integer = 0
    Try
      ' The untrimmed folder argument decides whether CreateDataTableFromOutlook saves
      ' attachments, and paragraph spacing is always off here. A folder argument of only spaces
      ' therefore saves files to temp, but bSaveAttachments becomes False after the trim and
      ' nothing is copied.
      Dim dtMessages As DataTable = gOutlook.CreateDataTableFromOutlook(includeEmailChain, False, bSaveAttachments, showMessages)
      If dtMessages IsNot Nothing Then
        saveAttachmentsFolder = saveAttachmentsFolder.Trim
        bSaveAttachments = (saveAttachmentsFolder.Length > 0)
        If bSaveAttachments = True Then
          If saveAttachmentsFolder.EndsWith("\") = False Then
            saveAttachmentsFolder &= "\"
          End If
          If Directory.Exists(saveAttachmentsFolder) = False Then
            Directory.CreateDirectory(saveAttachmentsFolder)
          End If
        End If
        For iSave = 0 To dtMessages.Rows.Count - 1
          Dim sTemp As String = dtMessages.Rows(iSave).Item("Email_Message").ToString
          If sTemp.Length > 0 Then
            iMessages += 1
            ' A banner is added whenever the table has more than one row, and iMessages counts
            ' only rows with text. The banner is a 50-character "=" line, "MESSAGE No. n", another
            ' "=" line and a blank line, then the message.
            If dtMessages.Rows.Count > 1 Then
              sTemp = sMsg & "MESSAGE No. " & iMessages.ToString & vbCrLf & sMsg & vbCrLf & sTemp
            End If
            If sData.Length = 0 Then
              sData = sTemp
            Else
              sData &= vbCrLf & vbCrLf & sTemp
            End If
          End If
          If bSaveAttachments = True Then
            Dim sFiles As String = dtMessages.Rows(iSave).Item("Attached_Files").ToString
            If sFiles.Length > 0 Then
              Dim aFiles As String() = sFiles.Split("|")
              For Each sFile As String In aFiles
                If sFile.Length > 0 Then
                  Dim sName As String = Path.GetFileName(sFile)
                  ' Only file names are kept and overwrite is on, so same-named attachments from
                  ' different messages leave the last one copied.
                  File.Copy(sFile, saveAttachmentsFolder & sName, True)
                End If
              Next
              aFiles = Nothing
            End If
          End If
        Next
        dtMessages = Nothing
      End If
      If sData.Length > 0 Then
        bReturn = True
        ' Clipboard.SetText rejects an empty string, so it runs only when text was collected, and
        ' like any Windows Forms clipboard call it needs an STA thread.
        Clipboard.SetText(sData)
        sData = ""
      End If
    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try
    Return bReturn
  End Function

  ''' <summary>
  ''' Keeps the review dialog in a shared WithEvents field, so the instance stays referenced after
  ''' ShowOutlookReviewDialog returns; each call replaces it with a new one.
  ''' </summary>
  Private Shared WithEvents _dlgOutlook As dlgOutlook = Nothing

  Friend Shared Sub ShowOutlookReviewDialog()
    Try
      _dlgOutlook = New dlgOutlook
      _dlgOutlook.ReviewOutlookMessages()
    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try
  End Sub

  ''' <summary>
  ''' Lets the user pick a folder with the Outlook folder picker and searches it and its direct
  ''' subfolders for textToFind in the sender name, address, subject, body and attachment columns,
  ''' ignoring case. Optional filters: exact sender display name, read status "Yes"/"No", importance
  ''' "Low"/"Normal"/"High", and a date filter given as "operator|date". Returns Nothing when
  ''' Outlook is not running or the picker is cancelled; after an exception, the rows found so far.
  ''' </summary>
  Friend Shared Function SearchFoldersByTextValue(textToFind As String, Optional senderName As String = "",
                                                  Optional emailIsRead As String = "", Optional emailImportance As String = "",
                                                  Optional dateReceived As String = "", Optional showMessages As Boolean = True,
                                                  Optional includeEmailChain As Boolean = False) As DataTable
    Dim bNewSession As Boolean = False
    ' Binding only when IsOutlookRunning is True means the search never starts Outlook.
    Dim oOutlook As Object = If(IsOutlookRunning(), GetObject(Nothing, "Outlook.Application"), Nothing)
    If oOutlook Is Nothing Then
      Return Nothing
    Else
      If Err.Number = 429 Then
        oOutlook = CreateObject("Outlook.application")
        bNewSession = True
      End If
      Dim oItem As Object = Nothing
      Dim oFolder As Object = Nothing
      Dim oItems As Object = Nothing
      Dim oSubFolder As Object = Nothing
      Dim dtReturn As DataTable = Nothing
      Dim sErrMsg As String = ""
      Dim sCRLF As String = Environment.NewLine
      Dim sFieldsList As String = gOutlook.OutlookTblFields
      Dim sTypesList As String = gOutlook.OutlookTblTypes
      Dim aSearchFields As String() = "Sender_Name|Sender_Email_Address|Subject_Text|Email_Message|Attached_Files".Split("|")
      Dim aResults As New ArrayList
      Dim sUserName As String = ""
      Dim oPickedFolder As Object = Nothing
      Dim sTemp As String = ""
      Dim iItem As Integer = 0
      Dim iFolder As Integer = 0
      Try
        '---Let the user pick the folder to search
        Dim oNameSpace As Object = Nothing
        oNameSpace = oOutlook.GetNamespace("MAPI")
        oPickedFolder = oNameSpace.PickFolder
        If oPickedFolder IsNot Nothing Then
          sUserName = oOutlook.Session.CurrentUser.Name
          Dim dtCompare As DateTime = DateTime.MinValue
          Dim sOperator As String = ""
          '---The date filter is passed as "operator|date"
          If dateReceived.Length > 0 Then
            ' Example: ">=|" followed by a date keeps items received on or after that day. The
            ' operators are =, >, >=, < and <=; any other operator disables the date check, and an
            ' unparsable date leaves the comparison at DateTime.MinValue.
            If dateReceived.Contains("|") Then
              sOperator = dateReceived.Substring(0, dateReceived.IndexOf("|"))
              dateReceived = dateReceived.Substring(dateReceived.IndexOf("|") + 1)
              If sOperator.Length > 0 Then
                If IsDate(dateReceived) Then dtCompare = CDate(dateReceived)
              End If
            End If
          End If
          dtReturn = mData.CreateEmptyTable(sFieldsList, sTypesList, "Outlook_Messages", False)
          textToFind = textToFind.ToLower
          ' Index 0 stands for the picked folder itself and 1..Count for its direct subfolders;
          ' deeper levels are not searched.
          For iFolder = 0 To oPickedFolder.Folders.Count
            Dim oSearchFolder As Object = Nothing
            If iFolder = 0 Then
              oSearchFolder = oPickedFolder
            Else
              oSearchFolder = oPickedFolder.folders(iFolder)
            End If
            If oSearchFolder.Items.Count > 0 Then
              For iItem = oSearchFolder.Items.Count To 1 Step -1
                oItem = oSearchFolder.Items(iItem)
                If oItem.Class = OlObjectClass.olMail Then
                  Dim bInclude As Boolean = True
                  If senderName.Length > 0 Then
                    If oItem.SenderName <> senderName Then bInclude = False
                  End If
                  If bInclude And sOperator.Length > 0 Then
                    ' The received time is cut to midnight, so "=" matches any time on the filter
                    ' date.
                    Dim dtReceived As DateTime = CDate(oItem.ReceivedTime.ToString)
                    dtReceived = CDate(dtReceived.ToShortDateString)
                    Select Case sOperator
                      Case "="
                        If dtReceived <> dtCompare Then bInclude = False
                      Case ">"
                        If Not (dtReceived > dtCompare) Then bInclude = False
                      Case ">="
                        If dtReceived < dtCompare Then bInclude = False
                      Case "<"
                        If Not (dtReceived < dtCompare) Then bInclude = False
                      Case "<="
                        If dtReceived > dtCompare Then bInclude = False
                    End Select
                  End If
                  If bInclude And emailImportance.Length > 0 Then
                    Dim sImportance As String = oItem.Importance.ToString
                    Select Case sImportance
                      Case "0"
                        sImportance = "Low"
                      Case "2"
                        sImportance = "High"
                      Case Else
                        sImportance = "Normal"
                    End Select
                    If sImportance <> emailImportance Then bInclude = False
                  End If
                  If bInclude And emailIsRead.Length > 0 Then
                    Dim sReadStatus As String = "Yes"
                    If oItem.Unread = True Then sReadStatus = "No"
                    If sReadStatus <> emailIsRead Then bInclude = False
                  End If
                  If bInclude Then
                    Dim nRow As DataRow = dtReturn.NewRow
                    ' Rows are built without cleaning so the search sees the raw body, and only
                    ' matching rows are cleaned afterwards. The folder text appears in the header
                    ' as "MESSAGE FOLDER: Folder: " plus the name.
                    If gOutlook.AddMailItemRowData(oItem, nRow, sUserName, False, includeEmailChain, False, "Folder: " & oSearchFolder.Name, False) = True Then
                      For Each sField As String In aSearchFields
                        Dim sValue As String = nRow(sField).ToString.ToLower
                        ' An empty textToFind matches every row, since any string contains "".
                        If sValue = textToFind Or sValue.Contains(textToFind) Then
                          Dim sSender As String = oItem.SenderName
                          Dim sMessage As String = nRow("Email_Message").ToString
                          ' Email_Message already starts with the header AddMailItemRowData wrote,
                          ' so those header lines go through CleanupBodyText as well.
                          nRow("Email_Message") = gOutlook.CleanupBodyText(sMessage, sSender, includeEmailChain, False)
                          dtReturn.Rows.Add(nRow)
                          Exit For
                        End If
                      Next
                    End If
                  End If
                End If
              Next
            End If
          Next
        End If
      Catch ex As Exception
        gUtils.WriteToLog(ex, showMessages, "")
      Finally
        aResults = Nothing
        aSearchFields = Nothing
      End Try
      Return dtReturn
    End If
  End Function

  ''' <summary>
  ''' Builds a filter expression matching textToFind anywhere in five text columns. "can't" gives
  ''' "(Sender_Name LIKE '%can''t%' OR … OR Attached_Files LIKE '%can''t%')". Single quotes are
  ''' doubled so the value stays inside its quoted literal, and a Nothing value yields "%%", which
  ''' matches every row. Returns "" if an exception occurs.
  ''' </summary>
  Friend Shared Function CreateTextSearchFilter(textToFind As String) As String
    Dim sReturn As String = ""
    Dim aFields As String() = gOutlook.OutlookTblFields.Split("|")
    Dim iIdx As Integer = 0
    Try
      If textToFind IsNot Nothing Then
        textToFind = textToFind.Replace("'", "''")
      End If
      For iIdx = 0 To aFields.GetUpperBound(0)
        Select Case aFields(iIdx)
          Case "Sender_Name", "Sender_Email_Address", "Subject_Text", "Email_Message", "Attached_Files"
            sReturn &= aFields(iIdx) & " LIKE '%" & textToFind & "%' OR "
        End Select
      Next
      sReturn = sReturn.Trim
      ' Trim first turns the trailing "OR " into "OR", so EndsWith finds it and the last two
      ' characters are cut.
      If sReturn.EndsWith("OR") Then sReturn = sReturn.Substring(0, sReturn.Length - 2)
      sReturn = sReturn.Trim
      sReturn = "(" & sReturn & ")"
    Catch ex As Exception
      sReturn = ""
    Finally
      aFields = Nothing
    End Try
    Return sReturn
  End Function

  ''' <summary>
  ''' Opens a display window for each non-empty EntryID in outlookKeyList, after logging on to the
  ''' MAPI namespace of the running instance; it never starts Outlook. Returns True when at least
  ''' one item was displayed. An exception, such as an unknown ID or a Nothing list, is logged and
  ''' stops the remaining IDs.
  ''' </summary>
  Friend Shared Function OpenMailItem(outlookKeyList As List(Of String)) As Boolean
    Dim bReturn As Boolean = False
    Dim oOutlook As Object = If(IsOutlookRunning(), GetObject(Nothing, "Outlook.Application"), Nothing)
    If oOutlook Is Nothing Then
      Return False
    Else
      Dim oNameSpace As Object = Nothing
      Dim oMailItem As Object = Nothing
      Dim iIdx As Integer = 0
      Try
        '---Log into MAPI so the email items can be activated
        oNameSpace = oOutlook.GetNamespace("MAPI")
        oNameSpace.Logon()
        For iIdx = 0 To outlookKeyList.Count - 1
          Dim sKeyID As String = outlookKeyList(iIdx)
          If sKeyID.Length > 0 Then
            oMailItem = oNameSpace.GetItemFromID(sKeyID)
            If oMailItem IsNot Nothing Then
              oMailItem.Display()
              bReturn = True
            End If
          End If
        Next
      Catch ex As Exception
        gUtils.WriteErrorLog(ex.Message, ex.ToString, False)
      Finally
        oNameSpace = Nothing
        oMailItem = Nothing
      End Try
      Return bReturn
    End If
  End Function

  ''' <summary>
  ''' Appends messageToParse to messageText, after a blank line when messageText has text, then
  ''' reads the sender, date and subject from the header AddMailItemRowData puts at the top of
  ''' Email_Message. Returns True when messageToParse is non-empty and nothing throws. An exception
  ''' returns False after messageText has already been extended.
  ''' </summary>
  Friend Shared Function ParseOutlookMessage(ByRef messageText As String, ByRef messageSubject As String, ByRef messagePerson As String,
                                             ByRef messageDate As String, ByRef messageNotes As String, messageToParse As String,
                                             attachmentKey As String, attachmentTable As String, attachmentFolder As String) As Boolean
    Dim bReturn As Boolean = False
    Dim aLines As String() = Nothing
    Dim iAttachments As Integer = 0
    Dim iIdx As Integer = 0
    Try
      If messageToParse.Length > 0 Then
        If messageText.Length > 0 Then
          messageText = messageText & vbCrLf & vbCrLf & messageToParse
        Else
          messageText = messageToParse
        End If
        '---Read the sender, date and subject from the message header lines
        aLines = messageToParse.Split(vbCr)
        ' Scanning stops at the first line containing "SUBJECT:", so header lines after it are not
        ' read.
        For iIdx = 0 To aLines.GetUpperBound(0)
          aLines(iIdx) = aLines(iIdx).Trim
          If aLines(iIdx).ToLower.StartsWith("message from") Then
            messagePerson = aLines(iIdx).Replace("Message from ", "")
            ' The name is the text between "Message from " and the first "(", so the line must
            ' hold an address in parentheses; without one Substring gets -1 and throws.
            messagePerson = messagePerson.Substring(0, messagePerson.IndexOf("(")).Trim
            If aLines(iIdx).Contains("received") Then
              ' The date is the first word after "received" (8 is the length of that word), so a
              ' "received <date> <time>." line yields only the date part.
              messageDate = aLines(iIdx).Substring(aLines(iIdx).IndexOf("received") + 8).Trim
              If messageDate.Contains(" ") Then messageDate = messageDate.Substring(0, messageDate.IndexOf(" ")).Trim
            End If
          End If
          ' The test is case-sensitive and matches the upper-case label AddMailItemRowData writes;
          ' 8 is the length of "SUBJECT:".
          If aLines(iIdx).Contains("SUBJECT:") Then
            messageSubject = aLines(iIdx).Substring(aLines(iIdx).IndexOf("SUBJECT:") + 8).Trim
            Exit For
          End If
        Next
        aLines = Nothing
        If attachmentKey.Length > 0 And attachmentFolder.Length > 0 Then
          If Directory.Exists(attachmentFolder) Then
            aLines = Directory.GetFiles(attachmentFolder)
            If aLines IsNot Nothing Then
              If aLines.Length > 0 Then
                For iIdx = 0 To aLines.GetUpperBound(0)
                  If aLines(iIdx).Length > 0 Then
                  End If
                Next
              End If
            End If
            aLines = Nothing
          End If
        End If
        If iAttachments > 0 Then
          If messageNotes.Length > 0 Then
            messageNotes = messageNotes & vbCrLf & vbCrLf & FormatNumber(iAttachments, 0) & " Attachments Added"
          Else
            messageNotes = FormatNumber(iAttachments, 0) & " Attachments Added"
          End If
        End If
        bReturn = True
      End If
    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try
    Return bReturn
  End Function

#End Region

End Class
