' Keeps a pipe-delimited design for a table of web links with login names and passwords, and uses
' the shared gData and gForms helpers to check the table, build rows, and read, save and delete
' records. AddEditRecord drives the edit path. It loads or creates a row, decrypts the password
' column, hands the row to a dlgForm, then encrypts the password again and saves once the dialog
' returns a record ID. While that dialog is open, its events reach the Form* routines through the
' Handles wrappers, so validation and the password buttons use the same design strings. The link
' list window is one shared dlgLinks that is rebuilt after it is disposed.
Imports baseCode8a.mData
Imports baseCode8a.gData
Imports baseCode8a.gForms
Imports baseCode8a.gUtils

Friend NotInheritable Class gLinks
    ''' <summary>
    ''' Schema-only table built on the first CreateNewRow call and reused afterwards; rows from
    ''' NewRow start detached and are never added to it.
    ''' </summary>
    Private Shared _emptyTbl As System.Data.DataTable = Nothing
    ''' <summary>
    ''' This is read once, when the class is first used; gApp.RestartApplication hands on the
    ''' connection of each binder opened later.
    ''' </summary>
    Friend Shared _connString As String = gData.CurrentConnectionString
    ''' <summary>
    ''' The Handles wrappers below only receive events while this field holds a dialog, so
    ''' AddEditRecord assigns it before editing and clears it afterwards.
    ''' </summary>
    Private Shared WithEvents _dlgForm As dlgForm = Nothing
    Private _linkTbl As DataTable = Nothing

    Private Shared _tableName As String = "Link_Locker"
    ''' <summary>
    ''' Each _fld* list has nine pipe-separated entries, matched to a column by position; a new
    ''' column needs an entry at the same index in every list.
    ''' </summary>
    Private Shared _fldNames As String = "KeyID|Link_Name|Link_URL|Link_Description|Link_Login_Name|Link_Login_Password|EditDate|IsActive|RecordID"
    Private Shared _fldLabels As String = "System Key|Link Name|URL|Description|Login Name|Login Password|Last Edited|Record Is Active|Record Name"
    Private Shared _fldTypes As String = "VARCHAR|VARCHAR|VARCHAR|TEXT|VARCHAR|VARCHAR|DATETIME|VARCHAR|VARCHAR"
    ''' <summary>
    ''' Lengths pair with _fldTypes; TEXT and DATETIME columns carry 0.
    ''' </summary>
    Private Shared _fldLengths As String = "50|50|255|0|50|255|0|4|255"
    ''' <summary>
    ''' Positions: KeyID and IsActive are "sys", Link_URL is "url", the password is "pwd" and
    ''' EditDate is "dt".
    ''' </summary>
    Private Shared _fldFormats As String = "sys||url|||pwd|dt|sys|"
    Private Shared _fldRequired As String = "|x|||||||"
    Private Shared _fldVisible As String = "|x|x|x|x|x|||"
    ''' <summary>
    ''' The only calculated entries belong to IsActive (default Yes) and RecordID, which refers to
    ''' [Link_Name].
    ''' </summary>
    Private Shared _fldCalcs As String = "|||||||@DEFAULT(Yes)|[Link_Name]"
    Private Shared _fldControls As String = "txt|txt|txt-btn|txt-m|txt|txt-pwd|txt-ro|chktxt|txt"
    ''' <summary>
    ''' Only the password column, index 5, gets buttons; FormButtonClicked handles their Show and
    ''' New text.
    ''' </summary>
    Private Shared _fldButtons As String = "|||||Show;New|||"
    Private Shared _fldWidths As String = "1|1|1|1|1|1|1|1|1"
    Private Shared _fldGroups As String = "||||||||"
    Private Shared _fldSections As String = "||||||||"
    Private Shared _defaultFormWidth As Integer = 350
    Private Shared _allowControlStretch As Boolean = True

    Private Shared _objectName As String = "Link Locker"
    Private Shared _objectFldName As String = "Link_Name"
    Private Shared _filterFields As String = "Link_Name"

    Private Shared _childTable As String = ""

    ''' <summary>
    ''' Returns the design as "name = value" lines, one per list, only when ValidateTable returns
    ''' True; otherwise, or after a logged exception, it returns an empty string.
    ''' </summary>
    Friend Shared Function ReadDesign() As String
        Dim tStr As String = ""

        Try
            If gData.ValidateTable(_connString, _tableName, _fldNames,
                            _fldTypes, _fldLengths, True) = True Then

                tStr = "tableName = " & _tableName & vbCrLf &
                        "fldNames = " & _fldNames & vbCrLf &
                        "fldLabels = " & _fldLabels & vbCrLf &
                        "fldTypes = " & _fldTypes & vbCrLf &
                        "fldLengths = " & _fldLengths & vbCrLf &
                        "fldFormats = " & _fldFormats & vbCrLf &
                        "fldRequired = " & _fldRequired & vbCrLf &
                        "fldVisible = " & _fldVisible & vbCrLf &
                        "fldCalcs = " & _fldCalcs & vbCrLf &
                        "fldControls = " & _fldControls & vbCrLf &
                        "fldButtons = " & _fldButtons & vbCrLf &
                        "fldWidths = " & _fldWidths & vbCrLf &
                        "fldGroupss = " & _fldGroups & vbCrLf &
                        "fldSections = " & _fldSections

            End If

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

        Return tStr

    End Function
    ''' <summary>
    ''' Returns a detached row of the cached table, or Nothing on failure. If the table cannot be
    ''' built, newRow stays Nothing, the default assignments throw, and the exception is logged.
    ''' </summary>
    Friend Shared Function CreateNewRow(Optional ByVal addDefaultValues As Boolean = False) As DataRow
        Dim newRow As DataRow = Nothing

        Try
            ' CREATE empty table if it doesn't exist
            If _emptyTbl Is Nothing Then
                _emptyTbl = CreateEmptyTable(_fldNames, _fldTypes, _tableName, False)
            End If

            If _emptyTbl IsNot Nothing Then
                newRow = _emptyTbl.NewRow
            End If

            ' Defaults fill only the key, active flag and edit date; RecordID is left for the
            ' form's calculation.
            If addDefaultValues = True Then
                newRow(FLD_KEYID) = CreateUniqueID()
                newRow(FLD_ACTIVE) = "Yes"
                newRow(FLD_EDITDATE) = Date.Now
            End If

        Catch ex As Exception
            WriteToLog(ex, False, "")
        End Try

        Return newRow

    End Function
    ''' <summary>
    ''' Returns "DELETED" after a delete, the saved row's RecordID after a save, or an empty string
    ''' when the user declines, no row is found, or the dialog returns nothing. If the save reports
    ''' no rows, the dialog's own return value is passed back unchanged.
    ''' </summary>
    Friend Shared Function AddEditRecord(ByRef recordKeyID As String,
                        ByRef isNewRecord As Boolean,
                        ByVal deleteRecord As Boolean,
                        Optional ByVal alternateFilter As String = "") As String

        Dim recordID As String = ""
        Dim dRow As DataRow = Nothing
        Dim dlgTitle As String = "Edit " & _objectName & " List"
        Dim keyID As String = ""

        Try
            If deleteRecord = True Then
                If MessageBox.Show("Are you sure you want to remove this Link?",
                            "Remove Link?", MessageBoxButtons.YesNo,
                            MessageBoxIcon.Question) = DialogResult.Yes Then

                    ' The delete uses alternateFilter or recordKeyID, and any result of zero or
                    ' more counts as success.
                    Dim ret As Integer = gData.DeleteByQueryOrKey(_connString, _tableName,
                                    alternateFilter, recordKeyID, False)

                    If ret > -1 Then
                        ' successful
                        recordID = "DELETED"
                        ' Clearing the ByRef key tells the caller the record no longer exists.
                        recordKeyID = ""
                    End If
                End If
            Else
                If isNewRecord = True Then
                    dlgTitle = "Add " & _objectName
                    dRow = CreateNewRow(True)
                Else
                    dRow = gData.ReadDataRow(_connString, _tableName, recordKeyID, alternateFilter, False)
                End If

                If dRow IsNot Nothing Then
                    _dlgForm = New dlgForm()

                    ' this value must be grabbed before edit form may change its value into another KEYID
                    keyID = dRow(FLD_RECORDID).ToString()

                    ' The password is decrypted before the dialog opens so the user sees and edits
                    ' plain text; an empty value is left as it is.
                    Dim pwd As String = dRow("Link_Login_Password").ToString()
                    If pwd.Length > 0 Then
                        dRow.BeginEdit()
                        pwd = UnencryptText(pwd)
                        dRow("Link_Login_Password") = pwd
                        dRow.EndEdit()
                    End If

                    recordID = _dlgForm.AddEditRecord(dRow, isNewRecord, _tableName,
                                dlgTitle, _defaultFormWidth, _allowControlStretch)

                    ' An empty result from the dialog means nothing is saved and the row is
                    ' dropped.
                    If recordID.Length > 0 Then
                        pwd = dRow("Link_Login_Password").ToString()
                        ' Only a non-empty password is encrypted again, so clearing the field
                        ' saves it empty.
                        If pwd.Length > 0 Then
                            dRow.BeginEdit()
                            pwd = EncryptText(pwd)
                            dRow("Link_Login_Password") = pwd
                            dRow.EndEdit()
                        End If

                        Dim ret As Integer = gData.SaveDataRow(dRow, _connString, _tableName, _fldNames, _fldTypes, isNewRecord, True)

                        If ret > 0 Then
                            recordID = dRow(FLD_RECORDID).ToString
                        End If
                    End If

                    ' Closing and clearing the dialog detaches its event handlers; the next call
                    ' creates a new one.
                    _dlgForm.Close()
                    _dlgForm = Nothing
                End If
            End If

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

        Return recordID

    End Function
    ''' <summary>
    ''' Reads every row with the design's names and types and returns Nothing after a logged
    ''' exception. Passwords come back in stored form because nothing here decrypts them.
    ''' </summary>
    Friend Shared Function ReadLinksTable() As System.Data.DataTable
        Dim dTbl As System.Data.DataTable = Nothing
        Dim deletedRows As String = ""

        Try
            dTbl = gData.ReadDataTable(_connString, _tableName, _fldNames,
                    _fldTypes, deletedRows, "", False)

        Catch ex As Exception
            WriteToLog(ex, True, "")
            dTbl = Nothing
        End Try

        Return dTbl

    End Function
    Friend Shared WithEvents _dlgLinks As dlgLinks = Nothing
    ''' <summary>
    ''' Reuses the open list window, or creates a new one when none exists or the old one is
    ''' disposed, since a disposed form cannot be shown again.
    ''' </summary>
    Friend Shared Sub ShowLinkLocker()
        Try
            If _dlgLinks Is Nothing Then
                _dlgLinks = New dlgLinks
            Else
                If _dlgLinks.IsDisposed = True Then
                    _dlgLinks = New dlgLinks
                End If
            End If

            _dlgLinks.ShowLinkLocker()

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try
    End Sub

    Friend Shared Sub CloseLinkLocker()
        ' Errors from Close are ignored, so the field is still cleared and the next ShowLinkLocker
        ' call starts fresh.
        On Error Resume Next

        If _dlgLinks IsNot Nothing Then
            _dlgLinks.Close()
            _dlgLinks = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Handles only the password column's buttons, and lowercases btnText so the captions Show,
    ''' Hide and New compare. Example: New offers a generated password in an InputBox; an accepted
    ''' non-empty value fills the box and then follows the "show" path, unmasking it and changing
    ''' the caption to Hide.
    ''' </summary>
    Private Shared Sub FormButtonClicked(ByRef ctrlF As ctrlForm, ByVal fldName As String, ByVal btnText As String)
        Dim ret As Integer = 0

        Try
            Select Case fldName
                Case "Link_Login_Password"
                    btnText = btnText.ToLower

                    ' let the change pwd button worky
                    Dim ctrl As System.Windows.Forms.Control = ctrlF.FindMyControl(fldName)
                    If ctrl IsNot Nothing Then
                        ' CType throws if the control is not a TextBox; the exception is caught
                        ' and logged.
                        Dim tBox As System.Windows.Forms.TextBox = CType(ctrl, System.Windows.Forms.TextBox)

                        If tBox IsNot Nothing Then
                            If btnText = "new" Then
                                Dim genPwd As String = CreateRandomPassword(False)
                                ' make the user okay the generated password
                                '  before we assign it to textbox
                                Dim newPwd = InputBox("Enter a New Password",
                                                      "Change Login Password",
                                                      genPwd)
                                ' InputBox returns an empty string on Cancel, so btnText stays
                                ' "new" and the mask and caption are left unchanged.
                                If newPwd.Length > 0 Then
                                    tBox.Text = newPwd
                                    btnText = "show"
                                End If
                            End If

                            If btnText = "show" Then
                                ' Clearing PasswordChar shows the text in plain.
                                tBox.PasswordChar = ""
                            ElseIf btnText = "hide" Then
                                tBox.PasswordChar = "*"
                            End If

                            ' update button text
                            ctrl = ctrlF.FindMyControl(fldName & "_0")

                            If ctrl IsNot Nothing Then
                                Dim ctrl2 As System.Windows.Forms.Button = CType(ctrl, System.Windows.Forms.Button)

                                If ctrl2 IsNot Nothing Then
                                    ' The caption names the next action: "Hide" while the text is
                                    ' visible, "Show" while it is masked; any other text leaves it.
                                    If btnText = "show" Then
                                        ctrl2.Text = "Hide"
                                    ElseIf btnText = "hide" Then
                                        ctrl2.Text = "Show"
                                    End If
                                End If
                            End If
                        End If
                    End If
            End Select

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub
    ''' <summary>
    ''' Gets every field change from the dialog; no field reacts yet, so new behaviour is added as
    ''' cases on fldName.
    ''' </summary>
    Private Shared Sub FormFieldValueChanged(ByRef ctrlFrm As ctrlForm, ByVal fldName As String, ByVal fldValue As String)

        Try
            If ctrlFrm IsNot Nothing Then

            End If

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub
    ''' <summary>
    ''' Called when the dialog fills its lists; this table has no list fields to fill.
    ''' </summary>
    Private Shared Sub FormFillLists(ByRef ctrlF As ctrlForm)
        Dim ret As Integer = 0

        Try
            If ctrlF IsNot Nothing Then

            End If

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub
    ''' <summary>
    ''' Sets the dialog's ByRef flag from ValidateRow using the same design strings. After a logged
    ''' exception the flag keeps whatever value the dialog passed in.
    ''' </summary>
    Private Shared Sub FormValidateInput(ByRef ctrlFrm As ctrlForm, ByRef recordValidated As Boolean, ByRef dRow As DataRow, isNewRecord As Boolean)

        Try
            recordValidated = ValidateRow(dRow, _fldNames, _fldLabels, _fldTypes, _fldFormats, _fldCalcs, _fldRequired, True)

        Catch ex As Exception
            WriteToLog(ex, True, "")
        End Try

    End Sub
    ''' <summary>
    ''' Each wrapper forwards one dialog event to its Form* routine, so the logic stays separate
    ''' from the Handles binding.
    ''' </summary>
    Private Shared Sub _dlgform__ButtonClicked(ByRef ctrlF As ctrlForm, fldName As String, btnText As String) Handles _dlgForm._ButtonClicked
        FormButtonClicked(ctrlF, fldName, btnText)
    End Sub

    Private Shared Sub _dlgForm__FieldValueChanged(ByRef ctrlFrm As ctrlForm, fldName As String, fldValue As String) Handles _dlgForm._FieldValueChanged
        FormFieldValueChanged(ctrlFrm, fldName, fldValue)
    End Sub

    Private Shared Sub _dlgForm__FillLists(ByRef ctrlF As ctrlForm) Handles _dlgForm._FillLists
        FormFillLists(ctrlF)
    End Sub

    Private Shared Sub _dlgForm__ValidateInput(ByRef ctrlFrm As ctrlForm, ByRef recordValidated As Boolean, ByRef dRow As DataRow, isNewRecord As Boolean) Handles _dlgForm._ValidateInput
        FormValidateInput(ctrlFrm, recordValidated, dRow, isNewRecord)
    End Sub

    ''' <summary>
    ''' Validates the row and saves it only if it passes; returns SaveDataRow's result, or 0 when
    ''' validation fails or an exception is swallowed. This path does not encrypt the password
    ''' column.
    ''' </summary>
    Private Shared Function ValidateAndSaveDataRow(ByRef dRow As System.Data.DataRow, isNewRecord As Boolean) As Integer
        Dim ret As Integer = 0

        Try
            If gForms.ValidateRow(dRow, _fldNames, _fldLabels, _fldTypes, _fldFormats, _fldCalcs, _fldRequired, False) Then

                ret = gData.SaveDataRow(dRow, _connString, _tableName,
                                        _fldNames, _fldTypes, isNewRecord, False)

            End If
        Catch ex As Exception
        End Try

        Return ret

    End Function

End Class
