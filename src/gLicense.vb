''' <summary>
''' Tracks an evaluation period and registration state for the application in a per-user registry
''' value, and lets a vendor generate and check key codes. RegisterLicense calls ValidateLicense,
''' which reads the value named after the transformed app name under _defaultPath. ValidateLicense
''' classifies that value as cancelled, a three-date trial record, registered, or absent, creates or
''' refreshes the trial record through CreateUpdateDateKey, and may hand off to
''' PromptUserToEnterProductKey. That prompt uses AskUserForLicenseKey and ValidateKeyCode before
''' writing the registered marker over the trial record. The shared trial and expired flags read
''' through IsTrialVersion and IsExpiredVersion only reflect the most recent RegisterLicense call,
''' and all registry access goes through ReadRegistry and WriteRegistry on HKEY_CURRENT_USER.
''' </summary>
Friend NotInheritable Class gLicense
    Private Const _appRegistered As String = "{555601070321E3372V667342348751336}"
    Private Const _appCancelled As String = "{555601070321E3374V667342348751336}"
    Private Shared _myName As String = "gAppLicense."

    ''' <summary>
    ''' The registry path is relative to HKEY_CURRENT_USER. It is Friend so callers can point it
    ''' elsewhere before RegisterLicense runs.
    ''' </summary>
    Friend Shared _defaultPath As String = "Software\Reserve Resources\"

    Private Shared _registrationChecked As Boolean = False
    Private Shared _registrationIsValid As Boolean = False
    ''' <summary>
    ''' When False, RegisterLicense skips every registry check and reports a full, non-trial,
    ''' non-expired license.
    ''' </summary>
    Friend Shared _licenseRequired As Boolean = True

    ''' <summary>
    ''' This starts True before any call; RegisterLicense passes it ByRef into ValidateLicense,
    ''' which always overwrites it.
    ''' </summary>
    Private Shared _isTrialVersion As Boolean = True
    Private Shared _isExpiredVersion As Boolean = False
    ''' <summary>
    ''' This is the trial length handed to ValidateLicense. It is only used when no trial record
    ''' exists yet, to set the expiration day.
    ''' </summary>
    Private Shared _defaultLicenseDays As Integer = 30
    Private Shared _defaultProductMsg As String = ""

    'validate the application license
    Friend Shared Function ValidateLicense(ByRef IsEvalVersion As Boolean, ByRef IsExpiredVersion As Boolean, ByVal customAppName As String, _
                  ByVal numOfDays As Integer, _
                  ByVal productMsg As String, _
                  Optional ByVal showMessages As Boolean = True) As Boolean

        ' Result stays True for the registered case, an active trial, and any value matching no
        ' branch; only cancellation, expiry, a moved-back clock, a failed save or an exception
        ' make it False.
        Dim result As Boolean = True
        Dim msg As String = ""
        ' The registry value name is derived from the full custom name, version text included, so
        ' a different name reads a different value and starts a fresh trial record.
        Dim lic As String = gUtils.EncryptText(customAppName)
        Dim saveNewKey As Boolean = False

        Dim regKey As String = ""
        Dim appName As String = customAppName

        'these flags will be set as need be for the calling code/form
        IsEvalVersion = False
        IsExpiredVersion = False

        ' Clearing here means a silent call never reports the message of a previous call.
        gApp.LicenseResultsMessage = ""

        ' Only a " v8" marker triggers trimming, which drops everything after the last space:
        ' "Tool v8.1" becomes "Tool". The trimmed name is used only in message text.
        If appName.Contains(" v8") Then
            'remove any version numbers from the appName
            appName = appName.Substring(0, appName.LastIndexOf(" ")).Trim
        End If

        Try
            'read the current value of the registry Key
            regKey = gLicense.ReadRegistry(gLicense._defaultPath, lic, "")

            ' Only non-empty values are decoded, keeping the empty string as the no-record signal
            ' for the branch below.
            If regKey.Length > 0 Then
                regKey = gUtils.UnencryptText(regKey)
            End If

            If regKey = _appCancelled Then
                'user is not registered and and current trial/eval has expired
                msg = "The license for " & appName & " has been cancelled... you do not have permission to use this application at this time."
                If showMessages Then
                    MessageBox.Show(msg, "Access Denied", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                result = False
                IsExpiredVersion = True
                Exit Try

            ElseIf regKey.Length < 32 And regKey.Contains("|") Then
                Dim rangeOfDays As String() = regKey.Split("|"c)
                ' At least three fields are required; with fewer, no flag or message is set and
                ' the call returns True.
                If rangeOfDays.GetUpperBound(0) > 1 Then
                    ' The fields are converted implicitly from the strings CreateUpdateDateKey
                    ' wrote with the current culture. Text that is not numeric throws, which the
                    ' Catch below turns into False.
                    Dim regDays As Double = rangeOfDays(0)
                    Dim lastDay As Double = rangeOfDays(1)
                    Dim expDay As Double = rangeOfDays(2)

                    ' Today's date has no time part, so this is a whole day number that can be
                    ' compared exactly with the stored days.
                    Dim currentDay As Double = DateTime.Today.ToOADate()
                    ' A today earlier than the stored last-seen day is taken to mean the clock was
                    ' moved back.
                    If currentDay >= lastDay Then
                        ' For example, with last-seen day 45010 and expiration day 45030, a today
                        ' of 45030 lands here and still counts as a valid evaluation day.
                        If currentDay = expDay Then
                            'today is the last day... same as expiration day
                            msg = "Today is the last evaluation day for " & appName & "."
                            IsEvalVersion = True
                        ElseIf currentDay < expDay Then
                            'it's a date greater than lastDay, but less than the Exp day
                            If currentDay <> regDays Then
                                'change the rangeOfDays.[1] date value to be today, and set the flag to save a new reg Key value
                                'normal expiration process...
                                regKey = CreateUpdateDateKey(regKey, numOfDays)
                                saveNewKey = True
                            End If
                            IsEvalVersion = True
                            ' The Double difference is converted to Integer; with whole day
                            ' numbers it is exact.
                            Dim daysLeft As Integer = (expDay - currentDay)
                            msg = "You have " & daysLeft.ToString & " days remaining for evaluating " & appName & ". " & productMsg & _
                                  Environment.NewLine & "Or, if you've already purchased " & appName & ", you can enter the License Key displayed on your License Agreement."

                        Else
                            'the current day is past the expiration day... reported an expired trial version
                            IsEvalVersion = True
                            msg = "This evaluation version of " & appName & " has expired."
                            result = False
                            IsExpiredVersion = True

                        End If
                    Else
                        'the current day is before the last day... the system date appears to have been changed
                        msg = "The evaluation period for " & appName & " has been cancelled as it appears the system date has been changed."
                        result = False
                        IsExpiredVersion = True

                    End If
                End If
                rangeOfDays = Nothing

            ElseIf regKey = _appRegistered Then
                'the app is registered
                Exit Try
            ElseIf regKey = "" Then
                ' On the first run a new record is built from today with numOfDays until expiry,
                ' and it is saved below.
                regKey = CreateUpdateDateKey("", numOfDays)
                saveNewKey = True
                IsEvalVersion = True
                msg = "You have " & numOfDays.ToString & " days remaining for evaluating " & appName & ". " & productMsg & _
                      Environment.NewLine & "Or, if you've already purchased " & appName & ", you can enter the License Key displayed on your License Agreement."

            End If

            ' Only the first-run and refreshed-trial paths set saveNewKey. A value matching none
            ' of the branches above falls through with no message and a True result.
            If saveNewKey Then
                ' A failed write turns the result False even during a valid trial.
                If Not gLicense.WriteRegistry(gLicense._defaultPath, lic, regKey) Then
                    MessageBox.Show("ValidateLicense: Unable to register licensing information. " & productMsg, "Error")
                    result = False
                End If
            End If

            ' The prompt receives lic as the registry value name, so a successful registration
            ' overwrites the trial record with the registered marker. Success clears IsEvalVersion
            ' but leaves result and IsExpiredVersion as computed above.
            If msg.Length > 0 And showMessages = True Then
                If PromptUserToEnterProductKey(gLicense._defaultPath, customAppName, msg & " Do you have a license key to enter at this time?", lic) Then
                    MessageBox.Show("You have successfully registered this product!", "Registration Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    IsEvalVersion = False
                End If
            End If

        Catch ex As Exception
            result = False
            gUtils.WriteErrorLog("ValidateLicense:" & vbCrLf & "(LIC: " & lic & ")" & vbCrLf & ex.Message _
                          & vbCrLf & ex.ToString, showMessages, False)
        End Try

        ' In silent mode the message is handed to gApp.LicenseResultsMessage so the caller can
        ' show it itself.
        If showMessages = False Then
            gApp.LicenseResultsMessage = msg
        End If

        Return result

    End Function

    ''' <summary>
    ''' Builds or refreshes the pipe-separated trial record. With an empty lastKey on day 45000 and
    ''' 30 days, it returns "45000|45000|45030". Otherwise it replaces only the middle field with
    ''' today and ignores numOfDays. A record with fewer than three fields yields an empty string.
    ''' </summary>
    Private Shared Function CreateUpdateDateKey(ByVal lastKey As String, _
                                                ByVal numOfDays As Integer) As String

        ' ToString uses the current culture, matching the implicit conversion ValidateLicense uses
        ' to read the fields back.
        Dim currentDayVal As String = DateTime.Today.ToOADate().ToString
        Dim expirationDayVal As String = ""
        Dim newKey As String = ""

        Try

            If lastKey.Length = 0 Then
                'create an expiration date value based on the same numOfDays provided
                expirationDayVal = DateAdd(DateInterval.Day, numOfDays, Date.Today).ToOADate().ToString
                newKey = currentDayVal & "|" & currentDayVal & "|" & expirationDayVal

            Else
                Dim rangeOfDays As String() = lastKey.Split("|"c)
                If rangeOfDays.GetUpperBound(0) > 1 Then
                    rangeOfDays(1) = currentDayVal
                    newKey = String.Join("|", rangeOfDays)
                End If
                rangeOfDays = Nothing

            End If

        Catch ex As Exception
            ' On failure the previous record is returned unchanged rather than an empty one.
            newKey = lastKey
            gUtils.WriteErrorLog("CreateUpdateDateKey:" & vbCrLf & ex.Message _
                    & vbCrLf & ex.ToString, True, False)
        End Try

        Return newKey

    End Function

    ''' <summary>
    ''' Keeps asking through the TryAgain label until a key passes ValidateKeyCode or the user
    ''' submits an empty entry; InputBox returns an empty string on Cancel. It returns False only
    ''' for the empty case and sets licenseKey only on success.
    ''' </summary>
    Private Shared Function AskUserForLicenseKey(ByRef licenseKey As String, ByVal appName As String) As Boolean
        Dim result As Boolean = True
        Dim keyCode As String = ""
        Dim resultMsg As String = ""
        Try

TryAgain:
            'ask them for their product license name once for each time they register
            keyCode = InputBox("Please enter the product registration key exactly as it's displayed on your license agreement.", _
                               "Enter Product Registration Key", keyCode)
            If keyCode.Length > 0 Then
                If Not ValidateKeyCode(keyCode, appName) Then
                    MessageBox.Show("This is an incorrect keycode; please enter the product registration key exactly as it's displayed on your license agreement.", _
                                    "Incorrect Keycode")
                    GoTo TryAgain
                End If
            Else
                result = False
            End If

            ' Invalid keys loop back above, so a non-empty keyCode here has passed validation; the
            ' outcome is logged only when something was entered.
            If keyCode.Length > 0 Then
                If result Then
                    resultMsg = "User Successfully Registered Product"
                    licenseKey = keyCode
                Else
                    resultMsg = "User Failed Registering Product"
                End If
                gUtils.WriteErrorLog(resultMsg, "", False)
            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

        Return result

    End Function

    ''' <summary>
    ''' The regKey parameter is the registry value name, not a stored value. The result is True only
    ''' when the user answers Yes, enters a key that validates, and the registered marker is
    ''' written. The entered key itself is not stored.
    ''' </summary>
    Friend Shared Function PromptUserToEnterProductKey(ByVal registryPath As String, ByVal appName As String, ByVal userPrompt As String, _
                                                       ByVal regKey As String) As Boolean
        Dim result As Boolean = False
        Dim licenseKey As String = ""

        Try
            Dim thisApp As String = appName
            ' Trimming " v6" or " v7" affects only the dialog title. The untrimmed appName goes to
            ' AskUserForLicenseKey, so keys are checked against the full name; "Tool v8"
            ' normalises to "TOOLV8" there.
            If thisApp.Contains(" v6") Or thisApp.Contains(" v7") Then
                'remove any version numbers from the appName
                thisApp = thisApp.Substring(0, thisApp.LastIndexOf(" ")).Trim
            End If

            If MessageBox.Show(userPrompt, "Register " & thisApp & "?", _
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then

                'message box will stay on screen until the user answers... then they will be prompted to enter their key
                'if they choose not to, then return to the calling procedure... it's up to the caller as to the program's behaviour
                If gLicense.AskUserForLicenseKey(licenseKey, appName) Then
                    ' This writes the registered marker that ValidateLicense later recognises and
                    ' exits on, so no further trial checks or prompts run.
                    result = gLicense.WriteRegistry(registryPath, regKey, _appRegistered)  'registry value
                End If

            End If

        Catch ex As Exception
            gUtils.WriteErrorLog("PromptUserToEnterProductKey:" & vbCrLf & "(APP: " & appName & ")" & vbCrLf & ex.Message _
                & vbCrLf & ex.ToString, True, False)
            result = False

        End Try

        Return result

    End Function

    ''' <summary>
    ''' This is only meaningful after RegisterLicense has run; before that it reports the initial
    ''' True.
    ''' </summary>
    Friend Shared ReadOnly Property IsTrialVersion As Boolean
        Get

            Return _isTrialVersion

        End Get
    End Property

    ''' <summary>
    ''' This is set by the last RegisterLicense call, through ValidateLicense, or cleared when no
    ''' license is required.
    ''' </summary>
    Friend Shared ReadOnly Property IsExpiredVersion As Boolean
        Get

            Return _isExpiredVersion

        End Get
    End Property

    ''' <summary>
    ''' Validates using gApp.AppLicenseKey as the application name, the default trial length and
    ''' product message, with dialogs shown. It returns False if ValidateLicense does or if an
    ''' exception is logged.
    ''' </summary>
    Friend Shared Function RegisterLicense() As Boolean
        Dim result As Boolean = False

        Try
            ' The shared fields are passed ByRef, so ValidateLicense writes the trial and expired
            ' state straight into them.
            If _licenseRequired Then
                'if registration is NOT validated, then put up the default message...
                result = gLicense.ValidateLicense(_isTrialVersion, _isExpiredVersion _
                                                  , gApp.AppLicenseKey, _defaultLicenseDays, _defaultProductMsg, True)
            Else
                'no license required
                result = True
                _isTrialVersion = False
                _isExpiredVersion = False

            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")

        End Try

        Return result

    End Function

    ''' <summary>
    ''' This is a vendor-side tool. It asks for an application name and a count, generates that many
    ''' codes with GenerateKeyCodeByName, labels each line with the name, and copies them to the
    ''' clipboard. Cancelling either prompt ends with True and nothing copied.
    ''' </summary>
    Friend Shared Function GenerateKeyCodes(ByVal defAppName As String, Optional ByVal showSuccessMsg As Boolean = True) As Boolean
        Dim result As Boolean = True
        Dim numOfCodes As Integer = 0

        Dim appName As String = ""
        Dim msg As String = ""
        Dim lastCode As String = ""
        Dim saveKey As Boolean = False

        Dim keyCodes() As String = Nothing
        Dim i As Integer = 0

        Try
            'get the key to encrypt with
            appName = InputBox("Please enter the name of the application that will use these key codes. This should be '_licenseAppName' defined in the Design.", _
                               "Enter Application Name", defAppName)

            If appName.Length > 0 Then
                ' Spaces are removed and the name is uppercased, as GenerateKeyCodeByName also
                ' does, so this mainly shapes the label written beside each code.
                appName = appName.Replace(" ", "")
                appName = appName.ToUpper

                Do
                    lastCode = InputBox("How many key codes do you want?", "Key Codes", "30")

                    If lastCode.Length = 0 Then Exit Do

                    ' A non-numeric entry shows an error and asks again, while a number of zero or
                    ' less shows an error and stops. A value IsNumeric accepts but Integer.Parse
                    ' rejects, such as "2.5", throws and is logged, returning False.
                    If IsNumeric(lastCode) Then
                        numOfCodes = Integer.Parse(lastCode)
                        If numOfCodes > 0 Then

                            ReDim keyCodes(numOfCodes - 1)
                            For i = 0 To (numOfCodes - 1)
                                lastCode = GenerateKeyCodeByName(appName)
                                If lastCode.Length > 0 Then
                                    keyCodes(i) = lastCode
                                Else
                                    ' Stepping i back retries the same slot, so the loop only
                                    ' moves on once that slot holds a code that passed validation.
                                    i -= 1
                                End If
                            Next

                            For i = 0 To keyCodes.GetUpperBound(0)
                                ' Each line becomes the name, a tab, then the code, for example
                                ' "MYAPP", a tab, then the 35-character code.
                                keyCodes(i) = appName & vbTab & keyCodes(i)
                            Next
                            lastCode = String.Join(Environment.NewLine, keyCodes)
                            My.Computer.Clipboard.SetText(lastCode)

                            If showSuccessMsg Then
                                MessageBox.Show("The keycodes have been copied to the Windows Clipboard.", "FYI")
                            End If

                        Else
                            MessageBox.Show("GenerateKeyCodes: " & lastCode & " is not a valid number.", "Error")

                        End If
                        Exit Do
                    End If

                    MessageBox.Show("GenerateKeyCodes: " & lastCode & " is not a valid number.", "Error")
                Loop

            End If


        Catch ex As Exception

            gUtils.WriteErrorLog("GenerateKeyCodes:" & vbCrLf & "(APP: " & appName & ")" & vbCrLf & ex.Message _
                          & vbCrLf & ex.ToString, True, False)
            result = False

        Finally
            keyCodes = Nothing

        End Try

        Return result

    End Function

    ''' <summary>
    ''' Handles an HTML fragment: the text before the first case-sensitive "basic" is kept, the name
    ''' runs from there to the next "&lt;", and the rest is kept as well.
    ''' "&lt;td&gt;basicTool&lt;/td&gt;" becomes "&lt;td&gt;", a generated code, then "&lt;/td&gt;".
    ''' It returns an empty string when "basic" is absent or generation fails.
    ''' </summary>
    Friend Shared Function GenerateKeyCodeByNameFromHTML(ByVal appName As String) As String
        Dim result As String = ""
        Dim beginHTML As String = ""
        Dim keyName As String = ""
        Dim endHTML As String = ""
        Dim temp As String = ""

        Try
            If appName.Contains("basic") Then
                beginHTML = appName.Substring(0, appName.IndexOf("basic"))
                keyName = appName.Replace(beginHTML, "")
                keyName = keyName.Substring(0, keyName.IndexOf("<"))
                endHTML = appName.Replace(beginHTML & keyName, "")

                temp = GenerateKeyCodeByName(keyName)
                If temp.Length > 0 Then
                    result = beginHTML & temp & endHTML
                End If

            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")

        End Try

        Return result

    End Function

    ''' <summary>
    ''' Builds a 35-character code that embeds the decimal character code of every letter of the
    ''' normalised name, padded with digits from the current clock. It always re-checks its own
    ''' output with ValidateKeyCode and returns an empty string on failure or exception.
    ''' </summary>
    Friend Shared Function GenerateKeyCodeByName(ByVal appName As String) As String
        Dim result As String = ""
        Dim codeL(15) As String
        Dim codeR(15) As String
        Dim L As String = ""
        Dim found As Boolean = False
        Dim i As Integer = 0
        Dim n As Integer = 0

        Try
            appName = appName.ToUpper
            appName = appName.Replace("-", "")
            appName = appName.Replace(" ", "")

            'begin with a unique id (32 characters long)
            result = mData.CreateUniqueID()
            ' The first digit after the decimal point of the current OLE Automation time picks the
            ' rearrangement: below 5 the two halves of the id are swapped, above 8 its last 12
            ' characters move to the front, and otherwise it is reversed.
            Dim tmpChar As String = Now.ToOADate.ToString
            tmpChar = tmpChar.Substring(tmpChar.IndexOf(".") + 1, 1)

            Dim switch As Boolean
            Select Case True
                Case CInt(tmpChar) < 5
                    result = result.Substring(16, 16) & result.Substring(0, 16)
                Case CInt(tmpChar) > 8
                    result = result.Substring(20, 12) & result.Substring(0, 20)
                Case Else
                    result = StrReverse(result)
            End Select

            'create L values FIRST from the unique id
            For i = 0 To codeL.GetUpperBound(0)
                ' The rearranged id is cut into 16 two-character chunks that seed the L slots;
                ' every R slot starts empty.
                codeL(i) = Left$(result, 2)
                result = Right$(result, (Len(result) - 2))
                codeR(i) = ""
            Next i

            For i = 1 To appName.Length
                L = Mid$(appName, i, 1)
                ' Each letter is replaced by its decimal character code, so "A" becomes "65".
                ' Letters and digits give two digits; a code of 100 or more gives three.
                L = Asc(L).ToString

                'does the L character exist in the L code already?
                '-> YES: plug in the appropirate 'position' in the R array;
                '-> NO: loop through the first empty space in the L array and:
                ' (a)plug in the L value first;
                ' (b)then plug in the R value in the same position in the R array.
                found = False
                For n = 0 To codeL.GetUpperBound(0)
                    ' A chunk already equal to the code, such as "65" for "A", claims that slot's
                    ' R entry.
                    If codeL(n) = L Then
                        found = True
                        codeR(n) = L
                        Exit For
                    End If
                Next n
                'If it's brand new, find an empty spot in the Left position and plug 
                'it in, then give a corresponding place for it to be stored in the 'Right' position
                If found = False Then
                    For n = 0 To codeL.GetUpperBound(0)
                        ' Numeric chunks stay reserved; only a non-numeric chunk such as "AB"
                        ' whose R entry is still empty can be overwritten with the code.
                        If Not IsNumeric(codeL(n)) Then
                            If codeR(n) = "" Then
                                codeL(n) = L
                                codeR(n) = L
                                found = True
                                Exit For
                            End If
                        End If
                    Next n
                End If
                If found = False Then
                    'never found a spot for it... resize either array and add it
                    n = codeL.Length
                    ' When every slot is taken, both arrays grow by one so L and R stay aligned by
                    ' index.
                    ReDim Preserve codeL(n), codeR(n)
                    codeL(n) = CStr(L)
                    codeR(n) = CStr(L)

                End If

            Next i

            'NOW:
            'make sure that ALL 'R' codes are used up
            'may need to insert more id to have full amt
            switch = False
            For n = 0 To codeR.GetUpperBound(0)
                If codeR(n) = "" Then
                    ' The current time's digits without the point are used because the last digits
                    ' change fastest, giving filler that varies between calls.
                    tmpChar = Now.ToOADate.ToString.Replace(".", "")

                    If switch = True Then
                        ' Alternating between two offsets keeps consecutive filler pairs from
                        ' being identical.
                        codeR(n) = tmpChar.Substring(tmpChar.Length - 3, 2)
                    Else
                        codeR(n) = tmpChar.Substring(tmpChar.Length - 4, 2)
                    End If
                    switch = Not switch
                End If
            Next

            result = ""
            ' The slots are walked from last to first. Any entry already present as a substring is
            ' skipped, so a repeated letter appears once. A dash is inserted before appending when
            ' the length is exactly 8, 17, 26 or 35; three-digit codes can step past those
            ' lengths, in which case no dash is added there.
            For n = codeR.GetUpperBound(0) To 0 Step -1
                If codeR(n).Length > 0 Then
                    If Not result.Contains(CType(codeR(n), String)) Then
                        Select Case result.Length
                            Case 8, 17, 26, 35
                                result &= "-" & codeR(n)
                            Case Else
                                result &= codeR(n)
                        End Select
                    End If
                End If
            Next n

            ' A short result is padded one clock digit at a time up to 35 characters, with a dash
            ' at length 26; a result already 35 or longer is left as it is.
            If result.Length < 35 Then
                'make sure there are no islands of blanks
                Do While result.Length <> 35
                    Dim append As String = ""
                    If switch = True Then
                        append = tmpChar.Substring(tmpChar.Length - 3, 1)
                    Else
                        append = tmpChar.Substring(tmpChar.Length - 4, 1)
                    End If
                    Select Case result.Length
                        Case 26
                            result &= "-" & append
                        Case Else
                            result &= append
                    End Select
                    switch = Not switch
                Loop
            End If

            ' Dashes are stripped by ValidateKeyCode before the check, so they never cause a
            ' rejection.
            If Not gLicense.ValidateKeyCode(result, appName) Then result = ""

        Catch ex As Exception
            gUtils.WriteErrorLog("GenerateKeyCodeByName:" & vbCrLf & "(APP: " & appName & ")" & vbCrLf & ex.Message _
                         , ex.ToString, False)
            result = ""

        Finally
            codeL = Nothing
            codeR = Nothing

        End Try

        Return result

    End Function

    ''' <summary>
    ''' A key is accepted when, after dashes are removed and it is uppercased, it contains the
    ''' decimal character code of each character of the normalised name somewhere, in any order and
    ''' possibly overlapping. Name "AB" requires both "65" and "66" to appear, and an empty name
    ''' accepts any key.
    ''' </summary>
    Friend Shared Function ValidateKeyCode(ByVal keyCode As String, ByVal appName As String) As Boolean
        Dim result As Boolean = True
        Dim L As String = ""

        Dim i As Integer = 0

        Try
            'trim all dashes
            keyCode = keyCode.Replace("-", "")

            'refine AppName value
            appName = appName.ToUpper
            appName = appName.Replace("-", "")
            appName = appName.Replace(" ", "")

            'trim keyCode for odd characters and case checking
            keyCode = keyCode.ToUpper

            For i = 1 To appName.Length
                L = Mid$(appName, i, 1)
                L = Asc(L).ToString

                ' InStr is 1-based and returns 0 only when the code does not occur anywhere in the
                ' key.
                If InStr(keyCode, L) = 0 Then
                    result = False
                    Exit For
                End If
            Next

        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
        End Try

        Return result

    End Function

    'NOTE: currentUser OK; localMachine BROKEN
    Private Shared ReadOnly Property HKeyCurrentUser() As Microsoft.Win32.RegistryKey
        Get
            ' WriteRegistry, ReadRegistry and DeleteRegistrySection all work relative to this
            ' per-user root.
            Return Microsoft.Win32.Registry.CurrentUser
        End Get
    End Property
    Private Shared ReadOnly Property HKeyLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.LocalMachine
        End Get
    End Property
    Private Shared ReadOnly Property HKeyClassesRoot() As Microsoft.Win32.RegistryKey
        Get
            Return Microsoft.Win32.Registry.ClassesRoot
        End Get
    End Property

    ''' <summary>
    ''' Opens the path under HKEY_CURRENT_USER for writing, creating the whole path if it is
    ''' missing, then stores regValue as a string under the value name keyValue. It returns True
    ''' only when SetValue completes.
    ''' </summary>
    Friend Shared Function WriteRegistry(ByVal registryPath As String, ByVal keyValue As String, ByVal regValue As String) As Boolean
        Dim result As Boolean = False

        Try
            Dim regkey As Microsoft.Win32.RegistryKey
            regkey = HKeyCurrentUser.OpenSubKey(registryPath, True)

            If regkey Is Nothing Then
                regkey = HKeyCurrentUser.CreateSubKey(registryPath)
            End If

            regkey.SetValue(keyValue, regValue)
            result = True

        Catch ex As Exception
            gUtils.WriteErrorLog("WriteRegistry:" & vbCrLf & "(KEY: " & keyValue & "; VAL: " & regValue & ")" & vbCrLf & ex.Message _
                & vbCrLf & ex.ToString, True, False)
            result = False
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Returns the stored value as text, or an empty string when the key or the value is missing.
    ''' defaultValue is returned only when an exception is logged.
    ''' </summary>
    Friend Shared Function ReadRegistry(ByVal registryPath As String, ByVal keyValue As String, Optional ByVal defaultValue As String = "") As String
        Dim result As String = ""
        Dim resultObject As Object = Nothing

        Try

            Dim regkey As Microsoft.Win32.RegistryKey

            'can't seem to read at top or system level...
            regkey = HKeyCurrentUser.OpenSubKey(registryPath, True)

            If regkey IsNot Nothing Then
                resultObject = regkey.GetValue(keyValue)

                If resultObject IsNot Nothing Then
                    result = resultObject.ToString
                End If

            End If

        Catch ex As Exception
            gUtils.WriteErrorLog("ReadRegistry:" & vbCrLf & "(KEY: " & keyValue & "; DEF: " & defaultValue & ")" & vbCrLf & ex.Message _
                & vbCrLf & ex.ToString, True, False)
            result = defaultValue
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Deletes the key and all its subkeys under HKEY_CURRENT_USER. Any exception, including a path
    ''' that does not exist, yields False without logging.
    ''' </summary>
    Friend Shared Function DeleteRegistrySection(ByVal registryPath As String) As Boolean
        Dim result As Boolean = True

        Try
            'delete the complete tree, including the parent.
            HKeyCurrentUser.DeleteSubKeyTree(registryPath)

        Catch ex As Exception

            result = False

        End Try

        Return result

    End Function

End Class
