''' <summary>
''' Static gateway that sends every database operation to baseCode8a.gDataBDF, acting only when a
''' path or connection string passes IsBDFType and otherwise returning empty defaults. It holds the
''' shared state _currentDatabase and _currentConnString. Reading CurrentDatabase restores the last
''' database from user preferences, checks it, and caches the connection string that
''' CurrentConnectionString later returns, so that getter must run first. Setting CurrentDatabase
''' clears both cached values. Errors are caught inside each method and come back as "", False,
''' Nothing or, for save and delete counts, -1.
''' </summary>
Friend NotInheritable Class gData
  Friend Shared FileTypeBDF As String = "Basic-DB"

  ''' <summary>
  ''' Preference section under which the LastOpenDatabase key is read and saved.
  ''' </summary>
  Private Shared _sectionKey As String = "DataSettings"
  Private Shared _appName As String = My.Application.Info.AssemblyName

  Friend Shared Function AppDefaultDatabase() As String
    Return baseCode8a.gDataBDF.AppDefaultDatabase
  End Function
  ''' <summary>
  ''' Creates the default database file only when a default path exists and the file is not on disk
  ''' yet. An existing file is returned unchanged, and a failed or throwing create returns "".
  ''' </summary>
  Friend Shared Function CreateDefaultDatabase() As String
    Dim databasePath As String = AppDefaultDatabase()

    Try
      If databasePath.Length > 0 AndAlso Not System.IO.File.Exists(databasePath) Then
        If Not baseCode8a.gDataBDF.CreateDatabase(databasePath, True, False) Then
          databasePath = ""
        End If
      End If
    Catch ex As Exception
      databasePath = ""
    End Try

    Return databasePath
  End Function

  Private Shared _currentDatabase As String = ""
  Private Shared _currentConnString As String = ""
  Friend Shared Property CurrentDatabase As String
    Get
      ' The getter runs in full on every read. It reloads from preferences only when nothing is
      ' cached, and it checks the file and rebuilds the connection string each time.
      If _currentDatabase.Length = 0 Then _currentDatabase = gUtils.UserPrefRead(_sectionKey, "LastOpenDatabase", False)
      If _currentDatabase.Length > 0 Then If Not System.IO.File.Exists(_currentDatabase) Then _currentDatabase = ""
      If _currentDatabase.Length > 0 Then
        ' Arguments request validation of the connection with no messages shown. A validation
        ' failure yields "", which drops the database.
        _currentConnString = CreateConnectionString(_currentDatabase, False, False, True, False)
        If _currentConnString.Length = 0 Then _currentDatabase = ""
      End If
      Return _currentDatabase
    End Get
    Set(value As String)
      ' The preference is saved even when the value is unchanged.
      AppLastOpenDatabase = value
      If value = _currentDatabase Then Return
      ' Clears both cached values, so the connection string stays empty until the next
      ' CurrentDatabase read rebuilds it.
      RestartDataObjects()
      _currentDatabase = value
    End Set
  End Property

  Friend Shared Property CurrentConnectionString As String
    Get
      Return _currentConnString
    End Get
    Set(value As String)
      _currentConnString = value
    End Set
  End Property

  ''' <summary>
  ''' Reading this property has side effects. With no saved preference it falls back to the default
  ''' path, and if that file is missing it prompts the user. Any non-empty result is written back to
  ''' preferences.
  ''' </summary>
  Friend Shared Property AppLastOpenDatabase As String
    Get
      Dim lastDatabase As String = gUtils.UserPrefRead(_sectionKey, "LastOpenDatabase", False)
      If lastDatabase.Length = 0 Then
        lastDatabase = AppDefaultDatabase()
        ' The local is passed ByRef and then replaced by the returned path, so its final value is
        ' the chosen path, or "" if the user cancels.
        If lastDatabase.Length > 0 AndAlso Not System.IO.File.Exists(lastDatabase) Then lastDatabase = CreateOrOpenDatabaseByUser(lastDatabase, True)
      End If
      If lastDatabase.Length > 0 Then gUtils.UserPrefSave(_sectionKey, "LastOpenDatabase", lastDatabase, False)
      Return lastDatabase
    End Get
    Set(value As String)
      gUtils.UserPrefSave(_sectionKey, "LastOpenDatabase", value, False)
    End Set
  End Property

  ''' <summary>
  ''' The user picks open or create from a list. Any choice whose text starts with "Create" selects
  ''' new-database mode. The path is returned, and the connection string is written into the ByRef
  ''' argument only when a path was obtained. A cancelled list returns "" and leaves the argument as
  ''' it was.
  ''' </summary>
  Friend Shared Function CreateOrOpenDatabaseByUser(ByRef databaseConnStr As String, Optional ByVal showMessages As Boolean = False) As String
    Dim databasePath As String = ""
    Dim isNewDatabase As Boolean = False
    Try
      Dim dbSelections() As String = "Open Existing Database|Create New Database".Split("|"c)
      Dim dbTask As String = gUtils.ShowListBox(dbSelections, "Connect to Database", "Select an Option Below")
      If dbTask.Length > 0 Then
        isNewDatabase = dbTask.StartsWith("Create")
        databasePath = baseCode8a.gDataBDF.CreateOrOpenDatabase(isNewDatabase, showMessages)
        If databasePath.Length > 0 Then databaseConnStr = baseCode8a.gDataBDF.CreateConnectionString(databasePath, isNewDatabase, False, False, False)
      End If
      dbSelections = Nothing
    Catch ex As Exception
      databasePath = ""
      gUtils.WriteErrorLog("CreateOrOpenDatabase Failed: " & vbCrLf & ex.Message, ex.ToString, True)
    End Try

    Return databasePath
  End Function

  ''' <summary>
  ''' Same backend call as CreateOrOpenDatabaseByUser, but with no option list: the caller chooses
  ''' the mode, and messages are always shown.
  ''' </summary>
  Friend Shared Function OpenOrCreateDatabase(isNewDatabase As Boolean) As String
    Dim databasePath As String = ""

    Try
      databasePath = baseCode8a.gDataBDF.CreateOrOpenDatabase(isNewDatabase, True)

    Catch ex As Exception
      databasePath = ""
      gUtils.WriteErrorLog("OpenOrCreateDatabase Failed: " & vbCrLf & ex.Message, ex.ToString, True)
    End Try
    Return databasePath
  End Function

  ''' <summary>
  ''' Returns FileTypeBDF for a recognised path and "" otherwise. Exceptions are logged and also
  ''' yield "".
  ''' </summary>
  Friend Shared Function DatabaseTypeFromPath(ByRef databasePath As String, showMessage As Boolean) As String
    Dim fileType As String = ""

    Try
      If baseCode8a.gDataBDF.IsBDFType(databasePath) Then
        fileType = FileTypeBDF
      End If

    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")

    End Try
    Return fileType
  End Function
  ''' <summary>
  ''' Like DatabaseTypeFromPath, but a non-empty string of an unrecognised type also logs an
  ''' unsupported-type error, displayed when showMessage is True.
  ''' </summary>
  Friend Shared Function DatabaseTypeFromConnectionString(ByRef databaseConnStr As String, showMessage As Boolean) As String
    Dim fileType As String = ""

    Try
      If baseCode8a.gDataBDF.IsBDFType(databaseConnStr) Then
        fileType = FileTypeBDF
      ElseIf databaseConnStr.Length > 0 Then
        gUtils.WriteErrorLog("This application does not support this database type (type unknown).", "", showMessage)
      End If

    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")

    End Try
    Return fileType
  End Function

  Friend Shared Function DatabaseNameFromConnStr(databaseConnStr As String) As String
    Dim dbName As String = ""

    Try
      If databaseConnStr.Length > 0 Then
        If baseCode8a.gDataBDF.IsBDFType(databaseConnStr) Then
          ' The connection string itself is treated as a path, so the name is its last segment
          ' without extension. On an exception the raw string is returned instead.
          dbName = System.IO.Path.GetFileNameWithoutExtension(databaseConnStr)
        End If
      End If

    Catch ex As Exception
      dbName = databaseConnStr
      gUtils.WriteToLog(ex, True, "")

    End Try
    Return dbName
  End Function

  Private Shared Sub RestartDataObjects()
    Try
      _currentDatabase = ""
      _currentConnString = ""
    Catch ex As Exception
      gUtils.WriteToLog(ex, True, "")
    End Try
  End Sub


  ''' <summary>
  ''' Passes the options straight through for a recognised database. An unrecognised one or any
  ''' exception gives "".
  ''' </summary>
  Friend Shared Function CreateConnectionString(databaseName As String, Optional ByVal isNewDatabase As Boolean = False, Optional ByVal isDeletingDatabase As Boolean = False, Optional ByVal validateConnection As Boolean = False, Optional ByVal showMessage As Boolean = False) As String
    Dim conStr As String = ""
    Try
      If baseCode8a.gDataBDF.IsBDFType(databaseName) Then
        conStr = baseCode8a.gDataBDF.CreateConnectionString(databaseName, isNewDatabase, isDeletingDatabase, validateConnection, showMessage)
      End If
    Catch
      conStr = ""
    End Try
    Return conStr
  End Function

  Friend Shared Function ValidateConnectionString(databaseConnStr As String, Optional showMessage As Boolean = False) As Boolean
    Dim isValid As Boolean = False
    Try
      If baseCode8a.gDataBDF.IsBDFType(databaseConnStr) Then
        isValid = baseCode8a.gDataBDF.ValidateDatabase(databaseConnStr)
      End If
    Catch
      isValid = False
    End Try
    Return isValid
  End Function

  ''' <summary>
  ''' Only checks the type through IsBDFType. The database is not opened here.
  ''' </summary>
  Friend Shared Function ValidateIsAppDatabase(databaseName As String, showMessages As Boolean) As Boolean
    Dim isAppDB As Boolean = False
    Try
      If baseCode8a.gDataBDF.IsBDFType(databaseName) Then
        isAppDB = True
      End If
    Catch
      isAppDB = False
    End Try
    Return isAppDB
  End Function

  Friend Shared Function ValidateTable(databaseConnStr As String, tableName As String, fieldNames As String, fieldTypes As String, fieldLengths As String, Optional ByVal shouldAddTable As Boolean = True) As Boolean
    Dim isValid As Boolean = False
    Try
      isValid = baseCode8a.gDataBDF.ValidateTable(databaseConnStr, tableName, fieldNames, fieldTypes, shouldAddTable)

    Catch ex As Exception
      isValid = False
      gUtils.WriteErrorLog("ValidateTable Failed: " & vbCrLf & ex.Message, ex.ToString, True)
    End Try
    Return isValid
  End Function

  ''' <summary>
  ''' Returns a copy of the first matching row, or Nothing when there is no key and no filter, no
  ''' match, an unrecognised database or an exception.
  ''' </summary>
  Friend Shared Function ReadDataRow(databaseConnStr As String, tableName As String, recordKeyID As String, Optional ByVal alternateFilter As String = "", Optional ByVal showMessage As Boolean = True) As DataRow
    Dim dTable As DataTable = Nothing
    Dim dRow As DataRow = Nothing
    Dim recordFilter = ""
    Try
      If recordKeyID.Length > 0 Then
        ' Single quotes are doubled so a key such as O'Brien becomes the literal 'O''Brien' within
        ' the filter on FLD_KEYID.
        recordFilter = baseCode8a.mData.FLD_KEYID & " = '" & recordKeyID.Replace("'", "''") & "'"
      Else
        ' An empty key falls back to the caller's filter. If both are empty, no read happens.
        recordFilter = alternateFilter
      End If
      If recordFilter.Length > 0 Then
        If baseCode8a.gDataBDF.IsBDFType(databaseConnStr) Then
          dTable = baseCode8a.gDataBDF.ReadDataTable(databaseConnStr, tableName, "", "", showMessage, recordFilter, "")

          If dTable IsNot Nothing Then
            If dTable.Rows.Count > 0 Then
              ' NewRow plus ItemArray copies the values into a row that is not added to the table,
              ' so the caller's edits do not touch the read result.
              dRow = dTable.NewRow
              dRow.ItemArray = dTable.Rows(0).ItemArray
            End If
          End If
        End If
      End If

    Catch ex As Exception
      dRow = Nothing
      gUtils.WriteToLog(ex, showMessage, "")

    Finally
      dTable = Nothing

    End Try
    Return dRow
  End Function

  Friend Shared Function ReadDataTable(databaseConnStr As String, tableName As String, fieldNames As String, fieldTypes As String, Optional ByVal filterOrQuery As String = "", Optional ByVal sortText As String = "", Optional ByVal showMessage As Boolean = True) As DataTable
    Dim mutableTable As DataTable = Nothing
    Try
      If baseCode8a.gDataBDF.IsBDFType(databaseConnStr) Then
        mutableTable = baseCode8a.gDataBDF.ReadDataTable(databaseConnStr, tableName, fieldNames, fieldTypes, showMessage, filterOrQuery, sortText)
      End If
      ' Renames the returned table to the requested name whenever one is given.
      If mutableTable IsNot Nothing And tableName.Length > 0 Then mutableTable.TableName = tableName

    Catch ex As Exception
      mutableTable = Nothing
      gUtils.WriteToLog(ex, showMessage, "")

    End Try
    Return mutableTable
  End Function

  ''' <summary>
  ''' Returns the backend's count, 0 for an unrecognised database, or -1 after a logged exception.
  ''' </summary>
  Friend Shared Function SaveDataRow(ByRef dRow As DataRow, databaseConnStr As String, tableName As String, fldNames As String, fldTypes As String, isNewRecord As Boolean, Optional ByVal showMessage As Boolean = True) As Integer
    Dim recCount As Integer = 0
    Try
      If baseCode8a.gDataBDF.IsBDFType(databaseConnStr) Then
        recCount = baseCode8a.gDataBDF.SaveDataRow(dRow, databaseConnStr, tableName, fldNames, fldTypes)
      End If
    Catch ex As Exception
      recCount = -1
      gUtils.WriteToLog(ex, showMessage, "")
    End Try
    Return recCount
  End Function

  ''' <summary>
  ''' Same count contract as SaveDataRow: 0 when not recognised and -1 on an exception.
  ''' </summary>
  Friend Shared Function SaveDataTable(ByRef thisTbl As DataTable, databaseConnStr As String, tableName As String, fldNames As String, fldTypes As String, isNewRecord As Boolean, Optional ByVal showMessage As Boolean = True) As Long
    Dim recCount As Long = 0
    Try
      If baseCode8a.gDataBDF.IsBDFType(databaseConnStr) Then
        recCount = baseCode8a.gDataBDF.SaveDataTable(thisTbl, databaseConnStr, tableName, fldNames, fldTypes)
      End If
    Catch ex As Exception
      recCount = -1
      gUtils.WriteToLog(ex, showMessage, "")
    End Try
    Return recCount
  End Function

  ''' <summary>
  ''' Same count contract as the save methods: 0 when not recognised and -1 on an exception.
  ''' </summary>
  Friend Shared Function DeleteByQueryOrKey(databaseConnStr As String, tableName As String, whereClause As String, Optional ByVal keyValue As String = "", Optional ByVal showMessage As Boolean = True) As Integer
    Dim recCount As Integer = 0
    Try
      If baseCode8a.gDataBDF.IsBDFType(databaseConnStr) Then
        recCount = baseCode8a.gDataBDF.DeleteByQueryOrKey(databaseConnStr, tableName, whereClause, keyValue, showMessage)
      End If
    Catch ex As Exception
      recCount = -1
      gUtils.WriteToLog(ex, showMessage, "")
    End Try
    Return recCount
  End Function

  ''' <summary>
  ''' An empty connection string returns False before the type check.
  ''' </summary>
  Friend Shared Function TableExists(databaseConnStr As String, tableName As String) As Boolean
    Dim tblExists As Boolean = False
    Try
      If databaseConnStr.Length > 0 Then
        If baseCode8a.gDataBDF.IsBDFType(databaseConnStr) Then
          tblExists = baseCode8a.gDataBDF.TableExists(databaseConnStr, tableName)
        End If
      End If
    Catch
      tblExists = False
    End Try
    Return tblExists
  End Function

  ''' <summary>
  ''' Returns Nothing for an empty or unrecognised connection string, or on any exception.
  ''' </summary>
  Friend Shared Function ReadTableNames(databaseConnStr As String) As ArrayList
    Dim tableNames As ArrayList = Nothing
    Try
      If databaseConnStr.Length > 0 Then
        If baseCode8a.gDataBDF.IsBDFType(databaseConnStr) Then
          tableNames = baseCode8a.gDataBDF.ReadTableNames(databaseConnStr)
        End If
      End If
    Catch
      tableNames = Nothing
    End Try
    Return tableNames
  End Function

  ''' <summary>
  ''' The result has no declared type. It carries the backend's two-dimensional field array, or
  ''' Nothing.
  ''' </summary>
  Friend Shared Function ReadFieldNames(databaseConnStr As String, tableName As String, Optional ByVal includeFieldLengths As Boolean = True)
    Dim fieldInfo(,) As Object = Nothing
    Try
      If databaseConnStr.Length > 0 Then
        If baseCode8a.gDataBDF.IsBDFType(databaseConnStr) Then
          fieldInfo = baseCode8a.gDataBDF.ReadFieldNames(databaseConnStr, tableName)
        End If
      End If
    Catch
      fieldInfo = Nothing
    End Try
    Return fieldInfo
  End Function

  Friend Shared Function DeleteTable(databaseConnStr As String, tableName As String) As Boolean
    Dim wasSuccessful As Boolean = False
    Try
      If baseCode8a.gDataBDF.IsBDFType(databaseConnStr) Then
        wasSuccessful = baseCode8a.gDataBDF.DeleteTable(databaseConnStr, tableName)
      End If
    Catch ex As Exception
      ' The error is only logged and not displayed, and the result is False.
      gUtils.WriteToLog(ex, False, "")
      wasSuccessful = False
    End Try
    Return wasSuccessful
  End Function

  ''' <summary>
  ''' After a Yes answer, deletes every table on the current connection whose name is absent from
  ''' the pipe-delimited allTables list. It relies on CurrentConnectionString, which is empty until
  ''' CurrentDatabase has been read.
  ''' </summary>
  Friend Shared Sub DeleteOrphanTables(allTables As String)
    Dim orphanTableCount As Integer = 0
    Dim x As Integer = 0
    Try
      If MessageBox.Show("Do you want to delete all tables in this database that are NOT a part of this application's design?", "Delete Orphan Tables?",
                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
        Dim currentConnStr As String = CurrentConnectionString
        Dim tableNames As ArrayList = ReadTableNames(currentConnStr)
        ' An empty list deletes nothing, but the no-orphans message below still appears.
        If allTables.Length > 0 Then
          ' Wrapping both sides in pipes and upper-casing them makes the match whole-name and
          ' case-insensitive. For example, "Orders|Customers" becomes "|ORDERS|CUSTOMERS|", so a
          ' table "orders" ("|ORDERS|") is kept, while "Ord" ("|ORD|") does not match and is
          ' deleted.
          allTables = "|" & allTables.ToUpper & "|"
          For x = 0 To tableNames.Count - 1
            Dim currentTableName = tableNames(x).ToString
            If currentTableName.Length > 0 Then
              Dim testName As String = currentTableName
              currentTableName = "|" & currentTableName.ToUpper & "|"

              If Not allTables.Contains(currentTableName) Then
                ' Only successful deletes are counted, so the reported number can be lower than
                ' the number of tables attempted.
                If baseCode8a.gData.DeleteTable(currentConnStr, testName) Then
                  orphanTableCount += 1
                End If
              End If

            End If
          Next
        End If
        If orphanTableCount > -1 Then
          Dim msg = FormatNumber(orphanTableCount, 0) & " orphan tables were removed from this database."
          ' A zero count swaps in a wording that covers both nothing found and nothing removed.
          If orphanTableCount = 0 Then msg = "No orphan tables were found or removed from this database."
          MessageBox.Show(msg, "Update Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
      End If

    Catch ex As Exception
    Finally
    End Try

  End Sub

End Class
