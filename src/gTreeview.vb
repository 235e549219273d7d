''' <summary>
''' Connects one shared ctrlTreeview control on a host form to the database tables and the gApp
''' record routines, using only shared state. InitializeTreeviewControl must run first: it creates
''' and configures the control, restores the last base and item names from user preferences and
''' captures the current database and connection string. CloseTreeviewControl saves those names back
''' and removes the control. Control events reach the handlers below, which call gApp to add, edit,
''' copy, move or recategorize records and then mostly call LoadData. LoadData rebuilds the base
''' list when needed, queries the items of the chosen base and hands both to the control's
''' LoadTreeview.
''' </summary>
Friend NotInheritable Class gTreeview

#Region " TREEVIEW FUNCTIONS  "

	''' <summary>
	''' User-preference section for the remembered base and item names, read in
	''' InitializeTreeviewControl and written in CloseTreeviewControl.
	''' </summary>
	Private Shared _sectionKey As String = "TreeviewPrefs"
	''' <summary>
	''' Passed to ColorShowDocColorOption during initialization; nothing in this class changes it.
	''' </summary>
	Private Shared _isFileBased As Boolean = True

	''' <summary>
	''' Captured once in InitializeTreeviewControl; while it is empty LoadData does nothing, so the
	''' tree is not loaded.
	''' </summary>
	Friend Shared _curDatabase As String = ""
	Friend Shared _curConnString As String = ""

#Region " INITIALIZATION "

	''' <summary>
	''' WithEvents lets the Handles clauses below follow whichever instance is assigned; setting it
	''' to Nothing on close detaches them.
	''' </summary>
	Private Shared WithEvents _ctrlTreeview As ctrlTreeview = Nothing

	''' <summary>
	''' Parallel lists: _baseList(i) holds a base row's FLD_RECORDID text and _baseKeyList(i) the
	''' same row's FLD_KEYID, and BaseKeyIDByName depends on the indexes matching. Nothing means not
	''' loaded yet, which makes LoadData build them.
	''' </summary>
	Private Shared _baseList As List(Of String) = Nothing
	Private Shared _baseKeyList As List(Of String) = Nothing

	''' <summary>
	''' Remembered selection, kept across sessions through user preferences; LoadData and the
	''' edit/copy handlers update it.
	''' </summary>
	Friend Shared _lastBaseName As String = ""
	Friend Shared _lastItemName As String = ""

	''' <summary>
	''' Table and field names supplied at initialization and used to build the queries in LoadData
	''' and BaseKeyIDByName.
	''' </summary>
	Private Shared _baseTableName As String = ""
	Private Shared _baseFieldName As String = ""
	Private Shared _itemTableName As String = ""

	Friend Shared Sub InitializeTreeviewControl(ByRef mainForm As Form,
												ByVal baseField As String, ByVal level1Field As String, ByVal level2Field As String, ByVal level3Field As String,
												ByVal docTypeField As String, ByVal docPathField As String,
												baseName As String,
												baseTableName As String, baseFieldName As String, itemTableName As String)
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		Dim outlookActive As Boolean = gOutlook.OutlookIsActive(True)
		Try
			_baseTableName = baseTableName
			_baseFieldName = baseFieldName
			_itemTableName = itemTableName

			' A new control is created on each call; CloseTreeviewControl is the counterpart that
			' removes it from the form.
			_ctrlTreeview = New ctrlTreeview
			mainForm.Controls.Add(_ctrlTreeview)

			With _ctrlTreeview
				.Top = 1
				.Left = gApp.CtrlFormLeft
				' Fills the form to the right of the left offset, minus 18 pixels; for example, an
				' 800-wide form with Left 200 gives width 582, and height is the form height minus
				' 64.
				.Width = mainForm.Width - (.Left + 18)
				.Height = mainForm.Height - 64
				' AnchorStyles.None is zero, so Not sets every flag and the control stays anchored
				' to all four edges as the form resizes.
				.Anchor = Not AnchorStyles.None

				.lblName.Text = baseName
				.BaseNodeField = baseField
				.Level1Field = level1Field
				.Level2Field = level2Field
				.Level3Field = level3Field
				.DocumentTypeField = docTypeField
				.DocumentPathField = docPathField

				.ColorShowDocColorOption = _isFileBased

				.SetOutlookControls(outlookActive)

				' Field names, the color option and the Outlook state are assigned before
				' InitializeTreeview runs.
				.InitializeTreeview()

				.Visible = True
			End With

			' These are read after the control is set up; LoadData falls back to _lastBaseName
			' whenever it is asked to load with an empty name.
			_lastBaseName = gUtils.UserPrefRead(_sectionKey, "LastBaseName", False)
			_lastItemName = gUtils.UserPrefRead(_sectionKey, "LastItemName", False)

			_curDatabase = gData.CurrentDatabase
			_curConnString = gData.CurrentConnectionString

		Catch ex As Exception
			' A failure is only logged, so the fields may be partly set, for example with the
			' control added but the preferences not yet read.
			gUtils.WriteToLog(ex, True, "")
		End Try

	End Sub

	''' <summary>
	''' Must follow InitializeTreeviewControl, because there is no Nothing check on the control
	''' here.
	''' </summary>
	Friend Shared Sub SetOutlookStatus(outlookActive As Boolean)
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		_ctrlTreeview.SetOutlookControls(outlookActive)
	End Sub

	Friend Shared Sub CloseTreeviewControl(ByRef mainForm As Form)
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		On Error Resume Next

		' Saved before the control is torn down, so the selection is restored by the next
		' InitializeTreeviewControl; On Error Resume Next lets removal go ahead even if saving
		' fails.
		gUtils.UserPrefSave(_sectionKey, "LastBaseName", _lastBaseName, False)
		gUtils.UserPrefSave(_sectionKey, "LastItemName", _lastItemName, False)

		If _ctrlTreeview IsNot Nothing Then
			_ctrlTreeview.CloseTreeview()

			mainForm.Controls.Remove(_ctrlTreeview)
			_ctrlTreeview = Nothing
		End If

	End Sub

	Friend Shared Sub SetTitle(titleName As String)
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		On Error Resume Next
		If _ctrlTreeview IsNot Nothing Then
			_ctrlTreeview.lblName.Text = titleName
		End If
	End Sub

	Friend Shared Function MinimumWidth() As Integer
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		On Error Resume Next
		' With no control the error is skipped and the function returns its default of 0;
		' MinimumHeight behaves the same way.
		Return _ctrlTreeview.MinimumSize.Width
	End Function

	Friend Shared Function MinimumHeight() As Integer
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		On Error Resume Next
		Return _ctrlTreeview.MinimumSize.Height
	End Function

	Friend Shared Function SelectedBaseName() As String
		'--------------------------------------------------------------------------
		' 1/01/22 Treeview - Find base name of selected record
		'--------------------------------------------------------------------------
		On Error Resume Next
		' Returns Nothing instead of raising an error when no control exists.
		Return _ctrlTreeview.cboBase.Text
	End Function

	Friend Shared Function SelectedCategory() As String
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		On Error Resume Next
		Return _ctrlTreeview.SelectedRecordCategory()
	End Function

#End Region

#Region " TREEVIEW EVENTS "

	Private Shared Sub _ctrlTreeview__DataLoadTreeview(ByVal selectedBaseName As String, ByVal loadBaseList As Boolean) Handles _ctrlTreeview._DataLoadTreeview
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		LoadData(selectedBaseName, loadBaseList)
	End Sub

	Friend Shared Sub LoadData(ByVal selectedBaseName As String, ByVal loadBaseList As Boolean)
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		Dim dt As DataTable = Nothing
		Try
			' An empty request means reload the remembered base.
			If selectedBaseName.Length = 0 Then selectedBaseName = _lastBaseName
			If _curDatabase.Length > 0 Then
				'populate the base list component if necessary
				If _baseList Is Nothing Or loadBaseList = True Then
					_baseList = New List(Of String)
					_baseKeyList = New List(Of String)
					Dim t As DataTable = gData.ReadDataTable(_curConnString, _baseTableName, "", "", "", "", False)
					If t IsNot Nothing Then
						If t.Rows.Count > 0 Then
							For Each r As DataRow In t.Rows
								Dim recordID As String = r(FLD_RECORDID).ToString
								' Duplicate record IDs keep only the first row's key, which keeps
								' the two lists aligned by index.
								If Not _baseList.Contains(recordID) Then
									_baseList.Add(recordID)
									_baseKeyList.Add(r(FLD_KEYID).ToString)
								End If
							Next
						End If
						t = Nothing
					End If
				End If

				' With no base name, dt stays Nothing and LoadTreeview receives only the base
				' list.
				If selectedBaseName.Length > 0 Then
					'find the selected base KeyID
					Dim selectedBaseKeyID As String = BaseKeyIDByName(selectedBaseName)

					' Loading another base resets the remembered item name; reloading the same base
					' after an item edit or copy keeps it.
					If selectedBaseName <> _lastBaseName Then _lastItemName = ""
					_lastBaseName = selectedBaseName
					' Doubling single quotes keeps the name inside the SQL-style literal; O'Brien
					' becomes O''Brien, giving a filter like field = 'O''Brien'.
					selectedBaseName = selectedBaseName.Replace("'", "''")
					Dim selectString As String = _baseFieldName & " = '" & selectedBaseName & "'"
					' Items match when their FLD_PARENTKEY equals the base key or their base field
					' equals the base name.
					selectString = FLD_PARENTKEY & " = '" & selectedBaseKeyID & "' OR " & selectString

					dt = gData.ReadDataTable(_curConnString, _itemTableName, "", "", selectString, "", False)
				End If

				_ctrlTreeview.LoadTreeview(dt, _baseList, _lastBaseName, _lastItemName)

			End If
		Catch ex As Exception
			gUtils.WriteToLog(ex, True, "")
		Finally
			dt = Nothing
		End Try
	End Sub

	''' <summary>
	''' Checks the cached lists first and otherwise falls back to a one-row query matching
	''' _baseFieldName in the base table. It returns an empty string when nothing matches or an
	''' error is logged.
	''' </summary>
	Friend Shared Function BaseKeyIDByName(baseName As String) As String
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		Dim KeyID As String = ""
		Dim i As Integer = 0
		Try
			'find the selected base KeyID
			If _baseList IsNot Nothing Then
				For i = 0 To _baseList.Count - 1
					If _baseList(i) = baseName Then
						KeyID = _baseKeyList(i)
						Exit For
					End If
				Next
			End If

			If KeyID.Length = 0 And baseName IsNot Nothing Then
				baseName = baseName.Replace("'", "''")
				Dim selectString As String = _baseFieldName & " = '" & baseName & "'"
				Dim r As DataRow = gData.ReadDataRow(_curConnString, _baseTableName, "", selectString, False)
				If r IsNot Nothing Then
					KeyID = r(FLD_KEYID).ToString
					r = Nothing
				End If
			End If
		Catch ex As Exception
			gUtils.WriteToLog(ex, True, "")
		End Try
		Return KeyID
	End Function

	''' <summary>
	''' isBaseItem selects the base or item table. An empty result from AddEditRecord skips the
	''' reload, and "DELETED" clears the remembered name instead of storing it.
	''' </summary>
	Private Shared Sub _ctrlTreeview__DataAddEditRecord(ByVal recordKeyID As String, ByVal removeDocument As Boolean, ByVal isBaseItem As Boolean) Handles _ctrlTreeview._DataAddEditRecord
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		Dim tableName As String = ""
		Dim recName As String = ""
		Dim loadBaseList As Boolean = False
		Try
			If isBaseItem Then
				tableName = _baseTableName
			Else
				tableName = _itemTableName
			End If

			recName = gApp.AddEditRecord(recordKeyID, tableName, removeDocument)

			If recName.Length > 0 Then
				If isBaseItem Then
					If recName <> "DELETED" Then
						_lastBaseName = recName
					Else
						_lastBaseName = ""
					End If
					' Only base changes rebuild the base list, since an item edit cannot change
					' the set of bases.
					loadBaseList = True
				Else
					If recName <> "DELETED" Then
						_lastItemName = recName
					Else
						_lastItemName = ""
					End If
				End If
				' After a base delete _lastBaseName is empty, so LoadData also finds it empty and
				' loads only the base list, with no items.
				LoadData(_lastBaseName, loadBaseList)
			End If
		Catch ex As Exception
			gUtils.WriteToLog(ex, True, "")
		End Try
	End Sub

	''' <summary>
	''' The copied base's returned name becomes the selection, and the base list is rebuilt so the
	''' new base appears.
	''' </summary>
	Private Shared Sub _ctrlTreeview__DataCopyBaseRecord(recordKeyID As String) Handles _ctrlTreeview._DataCopyBaseRecord
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		Dim loadBaseList As Boolean = False
		Dim recName As String = ""
		Try
			recName = gApp.CopyBaseRecord(recordKeyID)

			If recName.Length > 0 Then
				_lastBaseName = recName
				LoadData(_lastBaseName, True)
			End If
		Catch ex As Exception
			gUtils.WriteToLog(ex, True, "")
		End Try
	End Sub

	''' <summary>
	''' An item copy keeps the current base and base list and selects the new item by name.
	''' </summary>
	Private Shared Sub _ctrlTreeview__DataCopyRecord(recordKeyID As String) Handles _ctrlTreeview._DataCopyRecord
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		Dim loadBaseList As Boolean = False
		Dim recName As String = ""
		Try
			recName = gApp.CopyItemRecord(recordKeyID)

			If recName.Length > 0 Then
				_lastItemName = recName
				LoadData(_lastBaseName, False)
			End If
		Catch ex As Exception
			gUtils.WriteToLog(ex, True, "")
		End Try
	End Sub

	''' <summary>
	''' On success the target base becomes the selection and its items are reloaded; errors are
	''' ignored under On Error Resume Next.
	''' </summary>
	Private Shared Sub _ctrlTreeview__DocumentsAddMultiple(ByVal fileList As System.Collections.Generic.List(Of String), ByVal selectedBaseName As String, ByVal selectedCategory As String) Handles _ctrlTreeview._DocumentsAddMultiple
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		On Error Resume Next
		If gApp.AddMultipleDocuments(fileList, selectedBaseName, selectedCategory, False) Then
			_lastBaseName = selectedBaseName
			LoadData(_lastBaseName, False)
		End If
	End Sub

	Private Shared Sub _ctrlTreeview__RecategorizeFiles(ByVal selectedBaseName As String, ByVal selectedCategory As String) Handles _ctrlTreeview._RecategorizeFiles
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		On Error Resume Next
		' gApp works by key ID, so the base name from the control is resolved first.
		Dim baseKeyID As String = BaseKeyIDByName(selectedBaseName)

		If gApp.RecategorizeFiles(baseKeyID, selectedCategory) Then
			_lastBaseName = selectedBaseName
			LoadData(_lastBaseName, False)
		End If
	End Sub

	Private Shared Sub _ctrlTreeview__DocumentMoved(ByVal recordKeyID As String, ByVal targetCategory As String) Handles _ctrlTreeview._DocumentMoved
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		gApp.DocumentMoved(recordKeyID, targetCategory)
	End Sub

	Private Shared Sub _ctrlTreeview__OutlookAddMessages(ByVal selectedBaseName As String) Handles _ctrlTreeview._OutlookAddMessages
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		On Error Resume Next
		' The category comes from the control's current selection, not from an event argument.
		Dim curCategory As String = SelectedCategory()

		If gApp.AddOutlookMessages(selectedBaseName, curCategory, "") Then
			_lastBaseName = selectedBaseName
			LoadData(_lastBaseName, False)
		End If
	End Sub

	Private Shared Sub _ctrlTreeview__OutlookMessageOpen(ByVal recordKeyID As String) Handles _ctrlTreeview._OutlookMessageOpen
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		On Error Resume Next
		gApp.OpenMailItem(recordKeyID)
	End Sub

	Private Shared Sub _ctrlTreeview__DocumentOpen(ByVal recordKeyID As String, ByVal emailDocument As Boolean, ByVal addToMailbox As Boolean, ByVal openFolderLocation As Boolean) Handles _ctrlTreeview._DocumentOpen
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		gApp.OpenEmailMailboxDocument(recordKeyID, emailDocument, addToMailbox, openFolderLocation)
	End Sub

	Private Shared Sub _ctrlTreeview__DataEditCategory(ByVal curBaseName As String, ByVal currentCategory As String) Handles _ctrlTreeview._DataEditCategory
		'--------------------------------------------------------------------------
		' 3/08/21 Treeview
		'--------------------------------------------------------------------------
		On Error Resume Next
		' As in recategorizing, the name is resolved to a key ID before gApp updates the category
		' text.
		Dim baseKeyID As String = BaseKeyIDByName(curBaseName)

		If gApp.UpdateCategoryText(baseKeyID, currentCategory) Then
			_lastBaseName = curBaseName
			LoadData(_lastBaseName, False)
		End If
	End Sub

	Private Shared Sub _ctrlTreeview__DataEditDescription(ByVal recordKeyID As String) Handles _ctrlTreeview._DataEditDescription
		'--------------------------------------------------------------------------
		' 5/13/22 - get new value for description and other node text
		'--------------------------------------------------------------------------
		On Error Resume Next
		Dim key As String = ""
		Dim title As String = ""
		Dim path As String = ""
		' On success only the affected node text is updated through the control, without a full
		' LoadData reload.
		If gApp.UpdateDescription(key, title, path, recordKeyID) Then
			_ctrlTreeview.UpdateDescription(key, title, path)
		End If
	End Sub

#End Region

#End Region

End Class
