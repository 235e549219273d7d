' Stores a small database as plain files: a header text file with a .bdf extension, a "_Data\"
' folder beside it, one subfolder per table, one text file per record named by its key, and
' separate files for image fields. The path methods create, open, validate, copy and delete that
' layout. The table methods write and read each table's schema file and turn record files into a
' DataTable, with optional filter and sort through a DataView. The save methods write rows back as
' "field=value" lines. Callers pass either the .bdf path or the data folder path ending in a
' separator; some methods resolve a .bdf path to its folder, while the save and row-delete methods
' build paths from the folder form directly. Most errors are caught inside each method and
' reported as False, Nothing, an empty string or -1.
Imports System.IO

''' <summary>
''' Every member is Shared, so the current-database fields below are one state for the whole
''' process.
''' </summary>
Friend NotInheritable Class gDataBDF
   ' 02/17/2017: Now working to replace local text file database system.

   ' BDF --> "Basic-DB" Database File (no connection to Access)
   Friend Const BDF_DBTYPE As String = "Basic-DB"
   ''' <summary>
   ''' Written in place of a NULL field value in a record file; ReadRecordFromFile turns it back
   ''' into DBNull.
   ''' </summary>
   Friend Const BDF_NULL_VAL As String = "<NULL>"
   ''' <summary>
   ''' Suffix of an image field's separate file, named record file path + field name + this suffix,
   ''' so key 42 and field Photo give "42Photo_ATT4XYZ"; readers skip files ending with it.
   ''' </summary>
   Friend Const BDF_ATT_EXT As String = "_ATT4XYZ"
   ''' <summary>
   ''' Stands in for line breaks inside a value, so each field stays on one line of its record file.
   ''' </summary>
   Friend Const BDF_CR_PLACEHLDR As String = "@@@CCRCC@@@"
   ''' <summary>
   ''' Per-table file holding tablename=, fieldnames= and fieldtypes= lines, the last two
   ''' pipe-separated; it is skipped when record files are loaded as rows.
   ''' </summary>
   Friend Const BDF_SCHEMA_FILE As String = "_schema.txt"
   ''' <summary>
   ''' Ends with a separator so table names can be appended directly; the folder sits beside the
   ''' .bdf file.
   ''' </summary>
   Friend Const BDF_DATAFLDR As String = "_Data\"
   Friend Const BDF_EXT As String = ".bdf"
   ''' <summary>
   ''' Column WriteRecordToTextFile reads for its index-file line; a row without it throws there.
   ''' </summary>
   Friend Const BDF_EDITDATEFLD As String = "EditDate"

   ''' <summary>
   ''' Shared rather than Const, so it can be changed at run time; it starts as FLD_KEYID.
   ''' </summary>
   Friend Shared BDF_KEYFIELD As String = FLD_KEYID

   Private Shared _sectionKey As String = "DataSettings"
   Private Shared _appName As String = My.Application.Info.AssemblyName

   Friend Shared _currentDatabase As String = ""
   Friend Shared _currentConnString As String = ""
   ''' <summary>
   ''' Remembers gData.CurrentDatabase before the Save dialog for a new database and is passed on to
   ''' ShowSaveDialog.
   ''' </summary>
   Private Shared _lastDatabaseBeforeCreate As String = ""

#Region " PATH METHODS "
   ''' <summary>
   ''' Builds the default .bdf path from the assembly name with spaces removed: a name "My App"
   ''' gives UserFolderPath("") &amp; "MyAppData\MyApp_Data.bdf".
   ''' </summary>
   Friend Shared Function AppDefaultDatabase() As String
      Dim d As String = _appName.Replace(" ", "")
      Return gUtils.UserFolderPath("") & d & "Data\" & d & "_Data.bdf"
   End Function

   ''' <summary>
   ''' Recognizes both accepted forms by suffix, ignoring case: "X.bdf" or a folder ending in
   ''' "_Data\". A Nothing name throws on ToLower and is reported as False. Existence on disk is not
   ''' checked.
   ''' </summary>
   Friend Shared Function IsBDFType(ByVal databaseName As String) As Boolean
      Dim r As Boolean = False

      Try
         If databaseName.ToLower.EndsWith(BDF_EXT.ToLower) Or
            databaseName.ToLower.EndsWith(BDF_DATAFLDR.ToLower) Then
            r = True
         End If
      Catch ex As Exception
         r = False
      End Try

      Return r
   End Function

   ''' <summary>
   ''' Turns a .bdf path or data folder into the "_Data\" folder path used as a connection string.
   ''' Example: an existing "C:\Db\App.bdf" gives "C:\Db\_Data\"; "C:\Db\_Data\" gives the same,
   ''' since GetDirectoryName drops only the trailing separator and the suffix is not added twice.
   ''' An empty result means no usable database.
   ''' </summary>
   Friend Shared Function CreateConnectionString(ByVal databaseName As String,
                                                 Optional ByVal isNewDatabase As Boolean = False,
                                                 Optional ByVal isDeletingDatabase As Boolean = False,
                                                 Optional ByVal validateConnection As Boolean = False,
                                                 Optional ByVal showMessage As Boolean = False) As String

      Dim connStr As String = ""
      Dim pathDB As String = databaseName

      Try
         If pathDB.ToLower.EndsWith(BDF_EXT) Then
            ' A missing .bdf file yields "" unless a new database is being made.
            If Not File.Exists(pathDB) And Not isNewDatabase Then pathDB = ""
         End If

         If pathDB.Length > 0 Then
            pathDB = Path.GetDirectoryName(pathDB)
            If Not pathDB.EndsWith("\") Then pathDB &= "\"

            If Not pathDB.EndsWith(BDF_DATAFLDR) Then pathDB &= BDF_DATAFLDR
            ' With validation, a missing data folder also yields "", but not for a new database,
            ' whose folder may not exist yet.
            If validateConnection And Not isNewDatabase Then
               If Not Directory.Exists(pathDB) Then pathDB = ""
            End If

            connStr = pathDB

         End If

      Catch ex As Exception
         connStr = ""
         WriteToLog(ex, showMessage, "")
      End Try

      Return connStr
   End Function

   ''' <summary>
   ''' Lets the user pick a .bdf file: a Save dialog creates it through CreateDatabase, an Open
   ''' dialog accepts it only if IsApplicationDatabase agrees. Returns the .bdf path itself, not the
   ''' data folder, or "" on cancel, rejection or error.
   ''' </summary>
   Friend Shared Function CreateOrOpenDatabase(ByRef isNewDatabase As Boolean,
                                               Optional ByVal showMessages As Boolean = False) As String

      Dim connStr As String = ""
      Dim dbName As String = ""

      Try
         If isNewDatabase Then
            _lastDatabaseBeforeCreate = gData.CurrentDatabase
            dbName = ShowSaveDialog("Save Basic-DB Database As...", BDF_EXT, _lastDatabaseBeforeCreate, "", True, "")
         Else
            dbName = ShowOpenDialog("Open Basic-DB Database", BDF_EXT, "", False)
         End If

         If dbName.Length > 0 Then
            If Not isNewDatabase Then
               ' Create Connection String to this database.
               If Not IsApplicationDatabase(dbName) Then
                  If showMessages Then
                     MessageBox.Show(dbName & " is NOT a database that belongs to this application.", "Not An Application Database",
                                     MessageBoxButtons.OK, MessageBoxIcon.Information)
                  End If
                  ' A rejected file returns "" at once, with a message only when showMessages is
                  ' set.
                  Return connStr
               Else
                  connStr = dbName
               End If

            Else
               ' Create a new data file (BDF).
               If CreateDatabase(dbName, True, showMessages) Then
                  connStr = dbName
               End If

            End If

         End If

      Catch ex As Exception
         connStr = ""
         WriteToLog(ex, True, "")
      End Try

      Return connStr
   End Function

   ''' <summary>
   ''' A file belongs to this application when its text starts with the assembly name followed by "
   ''' - BDF", the header CreateDatabase writes; the check is case-sensitive. Otherwise the user is
   ''' asked, and Yes also gives True. A missing file gives False with no prompt.
   ''' </summary>
   Friend Shared Function IsApplicationDatabase(ByVal databaseName As String) As Boolean
      Dim b As Boolean = False

      Try
         If File.Exists(databaseName) Then
            Dim s As String = File.ReadAllText(databaseName)
            If s.StartsWith(My.Application.Info.AssemblyName & " - BDF") Then
               b = True
            Else
               Dim result As DialogResult = MessageBox.Show("This database was created by an application called '" & s &
                                                            "'. Do you want to open it anyway?", "Open Database?",
                                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question)
               If result = DialogResult.Yes Then b = True
            End If
         End If

      Catch ex As Exception
         b = False
         WriteToLog(ex, True, "")
      End Try

      Return b
   End Function

   ''' <summary>
   ''' Names that look like a .bdf path or data folder pass without any disk check; any other name
   ''' passes only if a file of that name exists.
   ''' </summary>
   Friend Shared Function ValidateDatabase(ByVal databaseName As String) As Boolean
      Dim result As Boolean = False

      Try

         If IsBDFType(databaseName) Then
            result = True
         Else
            result = File.Exists(databaseName)
         End If

      Catch ex As Exception
         result = False
      End Try

      Return result
   End Function

   Friend Shared Function CreateDatabase(ByVal databaseName As String, ByVal createDBIfNotExist As Boolean, Optional ByVal showMessages As Boolean = True) As Boolean
      ' Returns True if Data Folder exists, False if not.
      ' Param createDBIfNotExist, if True, tells method to create a .BDF file if it doesn't exist.
      Dim b As Boolean = False

      Try
         If createDBIfNotExist Then
            ' NOTE: a text file is always created when $databaseName is just a folder path.
            If Not File.Exists(databaseName) Then
               Dim fldr As String = Path.GetDirectoryName(databaseName) & "\"
               If Not Directory.Exists(fldr) Then Directory.CreateDirectory(fldr)

               Dim d As DateTime = DateTime.Now.ToUniversalTime
               ' Header line: assembly name, " - BDF Database Created", the UTC date and time and
               ' the user name, then a line of 60 dashes; IsApplicationDatabase checks the start
               ' of this text, and an existing file is never rewritten.
               Dim s As String = My.Application.Info.AssemblyName & " - BDF Database Created " &
                                 d.ToShortDateString & " " & d.ToShortTimeString & " by " &
                                 Environment.UserName & vbCrLf & StrDup(60, "-") & vbCrLf
               File.WriteAllText(databaseName, s)
            End If

            ' Success is decided by the file being present after the write, and the "_Data\"
            ' folder is made beside it even if the file already existed.
            If File.Exists(databaseName) Then
               Dim p As String = Path.GetDirectoryName(databaseName)
               If Not p.EndsWith("\") Then p &= "\"

               p &= BDF_DATAFLDR
               If Not Directory.Exists(p) Then Directory.CreateDirectory(p)
               b = True
            End If

         Else
            ' Without the flag nothing is created; the result is IsApplicationDatabase's, which
            ' may prompt the user.
            b = IsApplicationDatabase(databaseName)

         End If

      Catch ex As Exception
         b = False
         WriteToLog(ex, True, "")
      End Try

      Return b
   End Function

   ''' <summary>
   ''' Copies each table subfolder of gData.CurrentDatabase, read here as a folder, with its files
   ''' into newPath, then offers to delete the old folder. Returns True when at least one table
   ''' folder was made at the target, whether or not the old data was deleted.
   ''' </summary>
   Friend Shared Function CopyDatabase(ByVal newPath As String) As Boolean
      ' Copy current data file path to new one provided.
      Dim b As Boolean = False
      Dim p As String = gData.CurrentDatabase
      Dim cntT As Integer = 0
      Dim cntF As Integer = 0

      Try
         If Not newPath.EndsWith("\") Then newPath &= "\"
         ' Example: "D:\Bak" becomes "D:\Bak\Data\"; a path already ending in "_Data\" is kept as
         ' is, since it ends with "Data\".
         If Not newPath.EndsWith("Data\") Then newPath &= "Data\"

         If Not Directory.Exists(newPath) Then Directory.CreateDirectory(newPath)

         Dim dirs() As String = Directory.GetDirectories(p)
         If dirs IsNot Nothing Then
            For Each dir As String In dirs
               ' Keeps only the last path part: "C:\Db\_Data\Orders" gives "Orders".
               dir = dir.TrimEnd("\"c)
               dir = dir.Substring(dir.LastIndexOf("\"))
               dir = dir.TrimStart("\"c)

               Dim toPath As String = newPath & dir
               If Not toPath.EndsWith("\") Then toPath &= "\"
               If Not Directory.Exists(toPath) Then Directory.CreateDirectory(toPath)
               If Directory.Exists(toPath) Then
                  cntT += 1

                  Dim fils() As String = Directory.GetFiles(p & dir & "\")
                  If fils IsNot Nothing Then
                     For Each fil As String In fils
                        Dim fName As String = Path.GetFileName(fil)
                        fName = toPath & fName
                        ' File.Copy without overwrite throws if the target file already exists;
                        ' the Catch then logs it and returns False.
                        File.Copy(fil, fName)
                        ' Every copied file is counted, so the "record(s)" total includes schema
                        ' and attachment files.
                        If File.Exists(fName) Then cntF += 1
                     Next
                  End If
                  fils = Nothing
               End If

            Next
         End If

         If cntT > 0 Then
            Dim result As DialogResult = MessageBox.Show("This utility copied " & cntT.ToString & " table(s) and a total of " & cntF.ToString &
                                                         " record(s) to " & newPath & ". Do you want to delete the old Data Files?",
                                                         "Remove Old Data?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = DialogResult.Yes Then
               ' Old data deleted here.
               For Each table In dirs
                  Dim subFils() As String = Directory.GetFiles(table)
                  ' Lists the folder again after each pass and repeats until a fresh listing finds
                  ' no file; a File.Delete failure throws out to the Catch.
                  Do While subFils.Length > 0
                     For Each fil As String In subFils
                        File.Delete(fil)
                     Next
                     subFils = Directory.GetFiles(table)
                  Loop
               Next
               ' Table folders are removed only after all their files, because Directory.Delete
               ' without recursion fails on a non-empty folder.
               For Each table In dirs
                  Directory.Delete(table)
               Next
               Directory.Delete(p)

               ' Success is judged by the old folder being gone.
               If Not Directory.Exists(p) Then
                  MessageBox.Show("All old data has been deleted.", "Update Complete",
                                  MessageBoxButtons.OK, MessageBoxIcon.Information)
               Else
                  MessageBox.Show("One or more files were not deleted. Please view this folder (" & p & ") and manually delete them.",
                                  "Update Incomplete", MessageBoxButtons.OK, MessageBoxIcon.Information)
               End If
            End If
            b = True
         Else
            MessageBox.Show("This utility may have failed; please view the new data location and verify that all data is correct.",
            "Unknown Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
         End If
         dirs = Nothing

      Catch ex As Exception
         b = False
         WriteToLog(ex, True, "")
      Finally
      End Try

      Return b
   End Function
#End Region

#Region " Table methods "
   ''' <summary>
   ''' Resolves the table folder, from a .bdf path through its "_Data\" folder or else by appending
   ''' to the given folder path, optionally creates it, and when it exists rewrites its schema file
   ''' from the given names and types. Returns whether the folder exists; the schema file is
   ''' overwritten on every successful call.
   ''' </summary>
   Friend Shared Function ValidateTable(ByVal connectionString As String, ByVal tableName As String, ByVal fieldNames As String, ByVal fieldTypes As String, ByVal shouldAddTable As Boolean) As Boolean
      Dim result As Boolean = False
      Dim pathTable As String = connectionString & tableName & "\"

      Try

         If connectionString.EndsWith(BDF_EXT) Then
               pathTable = Path.GetDirectoryName(connectionString)
               pathTable = CheckSeparator(pathTable)

               pathTable = pathTable & BDF_DATAFLDR
               If Not Directory.Exists(pathTable) Then Directory.CreateDirectory(pathTable)
               pathTable = pathTable & tableName & "\"
            Else
               pathTable = connectionString & tableName & "\"
         End If

         If shouldAddTable Then
            If Not Directory.Exists(pathTable) Then
               Directory.CreateDirectory(pathTable)
            End If
         End If
         result = Directory.Exists(pathTable)

         If result Then
            ' If directory exists we need to be sure it's this table.
            Dim pathSchema As String = pathTable & BDF_SCHEMA_FILE
            ' Example content: "tablename=Orders", "fieldnames=KeyID|Total" and "fieldtypes=" with
            ' the matching pipe list, each on its own line, which is the layout ReadSchemaFile
            ' parses.
            File.WriteAllText(pathSchema, "tablename=" & tableName & vbCrLf & "fieldnames=" & fieldNames & vbCrLf & "fieldtypes=" & fieldTypes & vbCrLf)
         End If

      Catch ex As Exception
         result = False
      End Try

      Return result
   End Function

   ''' <summary>
   ''' Appends a backslash unless one already ends the path.
   ''' </summary>
   Private Shared Function CheckSeparator(ByVal dirPath As String) As String
      On Error Resume Next
      If Not dirPath.EndsWith("\") Then
         dirPath = dirPath & "\"
      End If
      Return dirPath
   End Function

   ''' <summary>
   ''' Removes the "_Data\" folder beside the .bdf file with all tables and records; the .bdf file
   ''' itself is kept. Returns True whenever the .bdf file exists, even when there was no data
   ''' folder.
   ''' </summary>
   Friend Shared Function DeleteDatabase(ByVal databasePath As String, Optional ByVal showMessages As Boolean = True) As Boolean
      ' Deletes the given database
      Dim result As Boolean = False
      Try
         If File.Exists(databasePath) Then
            Dim p As String = Path.GetDirectoryName(databasePath)
            If Not p.EndsWith("\") Then p &= "\"

            p &= BDF_DATAFLDR
            If Directory.Exists(p) Then
               ' Contents are cleared first, then DeleteFolder removes the folder recursively,
               ' which also removes the .dat and .bmp files DeleteDirectoryContents leaves.
               DeleteDirectoryContents(p)
               DeleteFolder(p)
            End If

            result = True
         End If

      Catch ex As Exception
         WriteToLog(ex, showMessages, "")
      End Try
      Return result
   End Function

   ''' <summary>
   ''' Needs the .bdf path; returns True only when the table folder existed and is gone afterward.
   ''' </summary>
   Friend Shared Function DeleteTable(ByVal databasePath As String, ByVal tableName As String) As Boolean
      Dim result As Boolean = False
      Try
         If File.Exists(databasePath) Then
            Dim p As String = Path.GetDirectoryName(databasePath)
            If Not p.EndsWith("\") Then p &= "\"
            p &= "_Data\\" & tableName & "\"

            If Directory.Exists(p) Then
               DeleteDirectoryContents(p)
               DeleteFolder(p)
               result = Not Directory.Exists(p)
            End If
         End If

      Catch ex As Exception
         result = False
      End Try

      Return result
   End Function

   ''' <summary>
   ''' Takes the data folder form, not the .bdf path; compares the end of each subfolder path with
   ''' the table name, ignoring case, and stops at the first hit. A missing folder gives False.
   ''' </summary>
   Friend Shared Function TableExists(ByVal databaseConnStr As String, ByVal tableName As String) As Boolean
      Dim b As Boolean = False
      Try
         If Directory.Exists(databaseConnStr) Then
            ' Make sure tableName matches the end of one of the sub-folder paths (which represent the table names) found in the databaseConnStr.
            Dim tbls() As String = Directory.GetDirectories(databaseConnStr)
            If tbls IsNot Nothing Then
               For Each tbl As String In tbls
                  If tbl.ToUpper.EndsWith(tableName.ToUpper) Then
                     b = True
                     Exit For
                  End If
               Next
               tbls = Nothing
            End If
         End If

      Catch ex As Exception
         b = False
      End Try
      Return b
   End Function

   ''' <summary>
   ''' Lists table names as the names of the data folder's subfolders; "C:\Db\App.bdf" is first
   ''' turned into "C:\Db\_Data\". A missing folder gives an empty list, an error gives Nothing.
   ''' </summary>
   Friend Shared Function ReadTableNames(ByVal databaseConnStr As String) As ArrayList
      Dim aList As New ArrayList

      Try
         If databaseConnStr.ToLower.EndsWith(BDF_EXT.ToLower) Then
            databaseConnStr = databaseConnStr.Substring(0, databaseConnStr.LastIndexOf("\") + 1) & BDF_DATAFLDR
         End If

         If Directory.Exists(databaseConnStr) Then
            Dim dirs() As String = Directory.GetDirectories(databaseConnStr)
            If dirs IsNot Nothing Then
               For Each dir As String In dirs
                  dir = Path.GetFileName(dir)
                  aList.Add(dir)
               Next
               dirs = Nothing
            End If
         End If

      Catch ex As Exception
         aList = Nothing
      End Try

      Return aList
   End Function

   ''' <summary>
   ''' Returns a two-dimensional Object array with one row per field, or Nothing. Columns hold table
   ''' name, field name, field type, a size, a format string and "x". Names and types come from the
   ''' schema file; without one, field names are taken from the first record file and all typed as
   ''' FLDTYPE_VARCHAR with size 255.
   ''' </summary>
   Friend Shared Function ReadFieldNames(ByVal databaseConnStr As String, ByVal tableName As String) As Object
      Dim tblPath As String = ""
      Dim aList(,) As Object = Nothing
      Dim aFlds As New ArrayList
      Dim sFldNames As String = ""
      Dim sFldTypes As String = ""
      Dim n As Integer = 0

      Try
         If databaseConnStr.ToLower.EndsWith(BDF_EXT.ToLower) Then
            databaseConnStr = databaseConnStr.Substring(0, databaseConnStr.LastIndexOf("\") + 1) & BDF_DATAFLDR
            tblPath = databaseConnStr & tableName & "\"
         End If
         tblPath = databaseConnStr & tableName & "\"

         If ReadSchemaFile(sFldNames, sFldTypes, tableName, tblPath) Then
            ' Database schema file found and values read.
            Dim t() As String = sFldNames.Split("|"c)
            Dim y() As String = sFldTypes.Split("|"c)
            ' Rows are sized by the names list; a types list with fewer entries throws at y(n) and
            ' the Catch returns Nothing.
            aList = New Object(t.GetUpperBound(0), 5) {}

            For n = 0 To t.GetUpperBound(0)
               aList(n, 0) = tableName
               aList(n, 1) = t(n)
               aList(n, 2) = y(n)
               Dim byt As Integer = 0
               Dim dig As String = ""

               ' Example: an int or bigint field gets format "n0", numeric "n2" and date "d"; memo
               ' and image keep "" and size 0; any other type gets size 255.
               Select Case y(n)
                  Case FLDTYPE_INT, FLDTYPE_BIGINT
                     dig = "n0"
                  Case FLDTYPE_NUMERIC
                     dig = "n2"
                  Case FLDTYPE_DATE
                     dig = "d"
                  Case FLDTYPE_MEMO, FLDTYPE_IMAGE
                     ' No change on str var needed.
                  Case Else
                     byt = 255
               End Select
               aList(n, 3) = byt
               aList(n, 4) = dig
               aList(n, 5) = "x"
            Next
            t = Nothing
            y = Nothing

         Else
            ' Old database scheme file not found, due to either the database 
            ' being at an earlier release level than this code or a serious error
            ' occurred. Building field array by pulling field names from record files.
            Dim allFils() As String = Directory.GetFiles(tblPath)
            If allFils IsNot Nothing Then
               If allFils.Length > 0 Then
                  For Each fName As String In allFils
                     ' Only the first file that is not an attachment is read, and Exit For stops
                     ' after it; its "name=value" lines give the field names in file order.
                     If Not fName.EndsWith(BDF_ATT_EXT) Then
                        Dim lines() As String = File.ReadAllLines(fName)
                        For n = 0 To lines.GetUpperBound(0)
                           Dim txt As String = lines(n)
                           If txt.Contains("=") Then
                              txt = txt.Substring(0, txt.IndexOf("="))
                              aFlds.Add(txt)
                           End If
                        Next
                        lines = Nothing
                        Exit For
                     End If
                  Next
                  If aFlds.Count > 0 Then
                     aList = New Object(aFlds.Count - 1, 5) {}
                     For n = 0 To aFlds.Count - 1
                        aList(n, 0) = tableName
                        aList(n, 1) = aFlds(n).ToString
                        aList(n, 2) = FLDTYPE_VARCHAR
                        aList(n, 3) = 255
                        aList(n, 4) = ""
                        aList(n, 5) = "x"
                     Next
                  End If
               End If
            End If
            allFils = Nothing
         End If

      Catch ex As Exception
         aList = Nothing

      End Try

      Return aList

   End Function

   ''' <summary>
   ''' Fills fieldNames and fieldTypes from the table's schema file and returns True only if both
   ''' end up non-empty. A tablename line naming another table stops reading, so values come back
   ''' only from a file written for this table, as long as that line comes first, which is how
   ''' ValidateTable writes it.
   ''' </summary>
   Private Shared Function ReadSchemaFile(ByRef fieldNames As String, ByRef fieldTypes As String, ByVal tableName As String, ByVal tblPath As String) As Boolean
      Dim b As Boolean = False

      Try
         If Directory.Exists(tblPath) Then
            Dim schPath As String = tblPath & BDF_SCHEMA_FILE
            If File.Exists(schPath) Then
               Dim lns() As String = File.ReadAllLines(schPath)
               For n = 0 To lns.GetUpperBound(0)
                  If lns(n).StartsWith("tablename=") Then
                     If Not lns(n).EndsWith("=" & tableName) Then
                        Exit For
                     End If
                     ' Read rest of file.
                  ElseIf lns(n).StartsWith("fieldnames=") Then
                     ' Replace removes the key text wherever it occurs in the line, then
                     ' surrounding spaces are trimmed.
                     fieldNames = lns(n).Replace("fieldnames=", "").Trim
                  ElseIf lns(n).StartsWith("fieldtypes=") Then
                     fieldTypes = lns(n).Replace("fieldtypes=", "").Trim
                  End If
               Next
               lns = Nothing

               ' A file lacking either line, or with an empty value, gives False, and callers fall
               ' back to other sources of field names.
               b = (fieldNames.Length > 0) And (fieldTypes.Length > 0)
            End If
         End If

      Catch ex As Exception
         b = False
      End Try

      Return b

   End Function

   ''' <summary>
   ''' Loads every record file of a table into a DataTable and optionally filters and sorts it.
   ''' Field names and types come from the arguments, else the schema file, else ReadFieldNames;
   ''' CreateEmptyTable builds the columns and ReadDataTableRowFromTextFile fills one row per file.
   ''' Returns Nothing for an empty table name, when no field list is found, or on any error,
   ''' including an invalid filter.
   ''' </summary>
   Friend Shared Function ReadDataTable(ByVal databasePath As String, ByVal tableName As String, ByVal fieldNames As String, ByVal fieldTypes As String, Optional ByVal showMessage As Boolean = True, Optional ByVal filterText As String = "", Optional ByVal sortText As String = "") As DataTable
      Dim dt As DataTable = Nothing
      Dim tblLoad As DataTable = Nothing
      Dim allFils() As String = Nothing
      Dim aFlds() As String = Nothing
      Dim aTyps() As String = Nothing
      Dim tblPath As String = ""
      Dim n As Integer = 0

      Try
         If tableName.Length > 0 Then
            ' A .bdf path is turned into the "_Data\" folder beside it. Any other value is used as
            ' given and must end with a separator.
            If databasePath.ToLower.EndsWith(BDF_EXT.ToLower) Then
               databasePath = databasePath.Substring(0, databasePath.LastIndexOf("\") + 1) & BDF_DATAFLDR
            End If
            tblPath = databasePath & tableName & "\"
            ' The table folder is created if missing, so reading an unknown table leaves an empty
            ' folder behind; with field names passed in, the result is then an empty table.
            If Not Directory.Exists(tblPath) Then Directory.CreateDirectory(tblPath)

            If fieldNames.Length > 0 Then
               ' Names and types are paired by position, so both pipe lists must be in the same
               ' order.
               aFlds = fieldNames.Split("|"c)
               aTyps = fieldTypes.Split("|"c)
            Else
               ' First check to see if we have a schema file containing the names and types.
               If ReadSchemaFile(fieldNames, fieldTypes, tableName, tblPath) Then
                  aFlds = fieldNames.Split("|"c)
                  aTyps = fieldTypes.Split("|"c)
               Else
                  ' databasePath is already in folder form here, so ReadFieldNames uses it as
                  ' given.
                  Dim aList(,) As Object = CType(ReadFieldNames(databasePath, tableName), Object(,))
                  If aList IsNot Nothing Then
                     ReDim aFlds(aList.GetUpperBound(0))
                     ReDim aTyps(aFlds.GetUpperBound(0))
                     For n = 0 To aList.GetUpperBound(0)
                        aFlds(n) = aList(n, 1).ToString
                        aTyps(n) = aList(n, 2).ToString
                     Next
                  End If
               End If
            End If

            If aFlds IsNot Nothing Then
               ' table is the blank dataset and has the structure already set when passed.
               tblLoad = CreateEmptyTable(aFlds, aTyps, tableName, False)

               If tblLoad IsNot Nothing Then
                  allFils = Directory.GetFiles(tblPath)
                  If allFils IsNot Nothing Then
                     If allFils.Length > 0 Then
                        For Each fil In allFils
                           ' Attachment files and the schema file are not records; every other
                           ' file becomes one row, and a file that fails to read is skipped.
                           If Not fil.EndsWith(BDF_ATT_EXT) And Path.GetFileName(fil) <> BDF_SCHEMA_FILE Then
                              Dim dRow As DataRow = tblLoad.NewRow
                              If ReadDataTableRowFromTextFile(dRow, aFlds, aTyps, fil) Then
                                 tblLoad.Rows.Add(dRow)
                              End If
                           End If
                        Next
                     End If
                  End If
                  allFils = Nothing

                  ' A full SELECT is cut down to its WHERE and ORDER BY parts, because RowFilter
                  ' accepts only an expression. Example: "SELECT * FROM T WHERE [A] = 1 ORDER BY
                  ' [B]" gives filter "[A] = 1" and sort "[B]". The match is case-sensitive, and a
                  ' SELECT with no WHERE gives no filter, only its sort.
                  If filterText.StartsWith("SELECT ") Then
                     If filterText.Contains(" WHERE ") Then
                        filterText = filterText.Substring(filterText.IndexOf(" WHERE ")).Trim
                        filterText = filterText.Substring("WHERE".Length).Trim
                     ElseIf filterText.Contains(" ORDER BY ") Then
                        ' Example: "SELECT * FROM T ORDER BY [B]" leaves " ORDER BY [B]" here,
                        ' which the next block turns into sort "[B]" and an empty filter.
                        filterText = filterText.Substring(filterText.IndexOf(" ORDER BY "))
                     Else
                        filterText = ""
                     End If

                     If filterText.Contains(" ORDER BY ") Then
                        sortText = filterText.Substring(filterText.IndexOf(" ORDER BY ")).Trim
                        sortText = sortText.Substring("ORDER BY".Length).Trim
                        filterText = filterText.Substring(0, filterText.IndexOf(" ORDER BY ")).Trim
                     End If
                  End If

                  ' DataTable Select() method doesn't seem to handle "SELECT" or "SELECT xxx, xxx FROM xxx WHERE...":
                  ' Therefore the filterText variable is considered to contain a filter expression, i.e.: "[First] IS NOT NULL"
                  If filterText.Length > 0 Or sortText.Length > 0 Then
                     ' ReadRows is switched to the dataview object to accomplish this.
                     ' Filtered or sorted data
                     Dim dvFil As DataView = tblLoad.DefaultView
                     ' An expression the DataView cannot parse throws here and ends in the Catch
                     ' with Nothing.
                     dvFil.RowFilter = filterText
                     ' Unsorted results keep the order of Directory.GetFiles.
                     If sortText.Length > 0 Then dvFil.Sort = sortText
                     ' ToTable copies the view's rows, in view order, into a new table.
                     dt = dvFil.ToTable

                  Else
                     ' Unfiltered Data.
                     dt = tblLoad.Copy
                  End If
               End If
            End If
         End If

      Catch ex As Exception
         dt = Nothing
         WriteToLog(ex, False, "")
      Finally
         aFlds = Nothing
         aTyps = Nothing
         allFils = Nothing
         tblLoad = Nothing
      End Try

      Return dt
   End Function

   ''' <summary>
   ''' Fills dRow by walking the expected fields in order and looking up each one by exact name
   ''' among the file's lines. Text values get their placeholder turned back into CrLf, image fields
   ''' load bytes from the attachment file, and fields absent from the file get a default by type.
   ''' Returns True even when the file had no "name=value" line, in which case no column is set; a
   ''' value the column cannot convert throws and gives False.
   ''' </summary>
   Private Shared Function ReadDataTableRowFromTextFile(ByRef dRow As DataRow, ByRef flds() As String, ByRef typs() As String, ByVal fileName As String) As Boolean
      Dim b As Boolean = False
      Dim tblFlds() As String = Nothing
      Dim tblVals() As Object = Nothing
      Dim match As Boolean = False
      Dim n As Integer = 0
      Dim c As Integer = 0

      Try
         ' ReadRecordFromFile grows these with ReDim Preserve, so they start as one-element
         ' arrays.
         tblFlds = New String(0) {}
         tblVals = New Object(0) {}
         If ReadRecordFromFile(tblFlds, tblVals, fileName) Then
            For n = 0 To flds.GetUpperBound(0)
               match = False
               Dim fnam1 As String = flds(n)

               For c = 0 To tblFlds.GetUpperBound(0)
                  If tblFlds(c) = fnam1 Then
                     Dim ftype As String = typs(n)
                     If ftype = FLDTYPE_IMAGE Then
                        ' Image Fields are stored as separate files that must be read into the byte array.
                        Dim attPath As String = fileName & fnam1 & BDF_ATT_EXT
                        If File.Exists(attPath) Then
                           Dim ba() As Byte = File.ReadAllBytes(attPath)
                           dRow(fnam1) = ba
                           ba = Nothing
                        End If
                     Else
                        ' Fields contained in the group file are ASCII values entered as strings and can be read directly.
                        If Not tblVals(c) Is DBNull.Value Then
                           Dim t As String = tblVals(c).ToString
                           t = t.Replace(BDF_CR_PLACEHLDR, vbCrLf)
                           dRow(fnam1) = t
                        End If
                     End If
                     match = True
                     Exit For
                  End If
               Next

               If Not match Then
                  Dim ftype As String = typs(n)
                  ' Example: a field missing from the file gets DBNull if image or date, 0 if int,
                  ' bigint or numeric, and "" otherwise.
                  If ftype = FLDTYPE_IMAGE Or ftype = FLDTYPE_DATE Then
                     dRow(fnam1) = System.DBNull.Value
                  ElseIf ftype = FLDTYPE_INT Or ftype = FLDTYPE_BIGINT Or ftype = FLDTYPE_NUMERIC Then
                     dRow(fnam1) = 0
                  Else
                     dRow(fnam1) = ""
                  End If
               End If
            Next
         End If

         b = True

      Catch ex As Exception
         b = False
         WriteToLog(ex, False, "")
      Finally
         tblFlds = Nothing
         tblVals = Nothing
      End Try

      Return b
   End Function

   ''' <summary>
   ''' Splits each line containing "=" at the first "=", so "Note=a=b" gives field "Note" and value
   ''' "a=b"; the value is trimmed and "&lt;NULL&gt;" becomes DBNull. Lines without "=" are skipped.
   ''' Returns True only if at least one field was read, since c counts up from -1.
   ''' </summary>
   Private Shared Function ReadRecordFromFile(ByRef flds() As String, ByRef vals() As Object, ByVal filePath As String) As Boolean
      Dim b As Boolean = False
      Dim lines() As String = Nothing
      Dim c As Integer = -1

      Try
         If filePath.Length > 0 Then
            If File.Exists(filePath) Then
               lines = File.ReadAllLines(filePath)

               If lines IsNot Nothing Then
                  For Each lin In lines
                     If lin.Contains("=") Then
                        c += 1
                        ' Both arrays grow together by one slot per field, so index c pairs a name
                        ' with its value.
                        ReDim Preserve flds(c), vals(c)
                        flds(c) = lin.Substring(0, lin.IndexOf("="))
                        vals(c) = lin.Substring(lin.IndexOf("=") + 1).Trim
                        If vals(c) = BDF_NULL_VAL Then vals(c) = DBNull.Value
                     End If
                  Next
               End If
            End If
         End If

         b = (c > -1)

      Catch ex As Exception
         b = False
         WriteToLog(ex, False, "")
      Finally
         lines = Nothing
      End Try

      Return b

   End Function
#End Region

#Region " Data Row methods "
   ''' <summary>
   ''' Writes one row to its record file and returns 1 when written, 0 when dRow is Nothing or the
   ''' write failed, and -1 on an exception. databasePath must be the data folder ending in a
   ''' separator, since the table path is built by appending. Field names and types come from the
   ''' arguments, else the schema file, else ReadFieldNames.
   ''' </summary>
   Friend Shared Function SaveDataRow(ByRef dRow As DataRow, ByVal databasePath As String, ByVal tableName As String,
                                      Optional ByVal fieldNames As String = "", Optional ByVal fieldTypes As String = "") As Integer
      Dim result As Integer = 0
      ' Split of an empty string gives one empty entry; these arrays are replaced below whenever
      ' names are found elsewhere.
      Dim fields() As String = fieldNames.Split("|"c)
      Dim types() As String = fieldTypes.Split("|"c)
      Dim tblPath As String = databasePath & tableName & "\"
      Dim n As Integer = 0

      Try
         If Not Directory.Exists(tblPath) Then Directory.CreateDirectory(tblPath)

         If fieldNames.Length > 0 Then
            fields = fieldNames.Split("|"c)
            types = fieldTypes.Split("|"c)
         Else
            If ReadSchemaFile(fieldNames, fieldTypes, tableName, tblPath) Then
               ' Database schema file found and values read.
               fields = fieldNames.Split("|"c)
               types = fieldTypes.Split("|"c)
            Else
               ' Old database scheme file not found, due to either the database 
               Dim aList(,) As Object = CType(ReadFieldNames(databasePath, tableName), Object(,))
               If aList IsNot Nothing Then
                  ReDim fields(aList.GetUpperBound(0))
                  ReDim types(fields.GetUpperBound(0))
                  For n = 0 To aList.GetUpperBound(0)
                     fields(n) = aList(n, 1).ToString
                     types(n) = aList(n, 2).ToString
                  Next
               End If
            End If
         End If

         If dRow IsNot Nothing Then
            Dim sFil As String = WriteRecordToTextFile(dRow, fields, types, tblPath, "")
            If sFil.Length > 0 Then
               result += 1
            End If
         End If

      Catch ex As Exception
         result = -1
         WriteToLog(ex, False, "")
      Finally
         fields = Nothing
         types = Nothing
      End Try

      Return result
   End Function

   ''' <summary>
   ''' Builds one "name=value" line per field and writes them to a file named by the row's first
   ''' column inside folderPath, replacing any earlier file. Image bytes go to a separate attachment
   ''' file whose path is stored as the value. When indexFilePath is given, "key#editDate#filePath"
   ''' is appended to it. Returns the record file path, or "" on error.
   ''' </summary>
   Private Shared Function WriteRecordToTextFile(ByRef dRow As DataRow,
                                                 ByRef fldNames() As String, ByRef fldTypes() As String,
                                                 ByVal folderPath As String, Optional ByVal indexFilePath As String = "") As String
      Dim fileName As String = ""
      ' These lines run outside the Try, so a row without an EditDate column throws to the caller;
      ' SaveDataRow then returns -1.
      Dim c As Integer = dRow.ItemArray.GetUpperBound(0)
      Dim strArr(c) As String
      Dim keyVal As String = dRow(0).ToString ' This should be the unique ID of the record or table row.
      Dim editDate As String = dRow(BDF_EDITDATEFLD).ToString   ' This should be the EditDate column - m.RightNow
      Dim n As Integer = 0

      Try
         For n = 0 To c
            Dim fldName As String = fldNames(n).ToString
            If dRow.Table.Columns.Contains(fldName) Then
               Select Case fldTypes(n)
                  Case FLDTYPE_IMAGE
                     ' BLOB data is stored as a separate file
                     Dim fileAtt As String = ""
                     If Not dRow(fldName) Is DBNull.Value Then
                        fileAtt = folderPath & keyVal & fldName & BDF_ATT_EXT
                        If File.Exists(fileAtt) Then File.Delete(fileAtt)
                        Dim ba() As Byte = CType(dRow(fldName), Byte())
                        File.WriteAllBytes(fileAtt, ba)
                        ba = Nothing
                     ElseIf File.Exists(folderPath & keyVal & fldName & BDF_ATT_EXT) Then
                        ' A cleared image drops the file saved before, so it is not read back.
                        File.Delete(folderPath & keyVal & fldName & BDF_ATT_EXT)
                     End If
                     ' A NULL image stores an empty value, while a written image stores its
                     ' attachment path.
                     strArr(n) = fldName & "=" & fileAtt

                  Case Else
                     ' Standard data is stored as a single ASCII file
                     If dRow(fldName) Is System.DBNull.Value Then
                        strArr(n) = fldName & "=<NULL>"
                     Else
                        Dim val As String = dRow(fldName).ToString
                        ' Replace CR chars with placeholder to enable reading files into a String array without losing CR data.
                        val = val.Replace(vbCrLf, BDF_CR_PLACEHLDR).Replace(vbCr, BDF_CR_PLACEHLDR).Replace(vbLf, BDF_CR_PLACEHLDR)
                        strArr(n) = fldName & "=" & val
                     End If

               End Select

            End If
         Next

         ' The key value is the whole file name, with no extension, so two rows with one key share
         ' one file and the later write wins.
         fileName = folderPath & keyVal
         If File.Exists(fileName) Then File.Delete(fileName)
         File.WriteAllLines(fileName, strArr)
         If indexFilePath.Length > 0 Then
            File.AppendAllText(indexFilePath, keyVal & "#" & editDate & "#" & fileName)
         End If

      Catch ex As Exception
         fileName = ""
         WriteToLog(ex, False, "")
      Finally
         strArr = Nothing
      End Try

      Return fileName

   End Function
#End Region

#Region " Data Table methods "
   ''' <summary>
   ''' Writes every row of thisTbl as a record file, overwriting earlier files with the same key,
   ''' and returns the number written, or -1 on an exception, with rows written before it left on
   ''' disk. databasePath must be the data folder ending in a separator. ValidateTable creates the
   ''' table folder and rewrites the schema file first, but only when the table has rows.
   ''' </summary>
   Friend Shared Function SaveDataTable(ByRef thisTbl As DataTable, ByVal databasePath As String, ByVal tableName As String,
                                        Optional ByVal fieldNames As String = "", Optional ByVal fieldTypes As String = "") As Long
      Dim result As Long = 0
      Dim fields() As String = Nothing
      Dim types() As String = Nothing
      Dim d As Integer = 0
      Dim aData() As String = Nothing
      Dim tblPath As String = databasePath & tableName & "\"
      Dim n As Integer = 0

      Try
         If fieldNames.Length > 0 And fieldTypes.Length > 0 Then
            fields = fieldNames.Split("|"c)
            types = fieldTypes.Split("|"c)
         Else
            If ReadSchemaFile(fieldNames, fieldTypes, tableName, tblPath) Then
               ' Database schema file found and values read.
               fields = fieldNames.Split("|"c)
               types = fieldTypes.Split("|"c)
            Else
               ' Old database scheme file not found, due to either the database 
               ' being at an earlier release level than this code or a serious error
               ' occurred. Building field array from the columns of the table.
               ReDim fields(thisTbl.Columns.Count - 1)
               ReDim types(thisTbl.Columns.Count - 1)
               For n = 0 To thisTbl.Columns.Count - 1
                  fields(n) = thisTbl.Columns(n).ColumnName
                  types(n) = TranslateSystemTypeToCustom(thisTbl.Columns(n).DataType.ToString, False)
               Next
               fieldNames = String.Join("|", fields)
               fieldTypes = String.Join("|", types)
            End If
         End If

         ' d is the last field index; aData holds one line per field and is reused for every row.
         d = fields.GetUpperBound(0)
         ReDim aData(d)

         If thisTbl IsNot Nothing Then
            If thisTbl.Rows.Count > 0 Then
               ' Passing True creates the table folder if needed; if the folder cannot be
               ' confirmed, nothing is written and the result stays 0.
               If ValidateTable(databasePath, tableName, fieldNames, fieldTypes, True) Then
                  For Each row As DataRow In thisTbl.Rows
                     Dim keyVal As String = row(0).ToString   ' This should be the unique ID of the record or table row.
                     ' Data table only holds the current values, so the following code will overwrite the existing record.
                     For n = 0 To d
                        Dim fldName As String = fields(n)
                        If thisTbl.Columns.Contains(fldName) Then
                           Select Case types(n)
                              Case FLDTYPE_IMAGE
                                 ' BLOB data is stored as a separate file
                                 Dim fileAtt As String = ""
                                 If Not row(fldName) Is DBNull.Value Then
                                    Dim ba() As Byte = CType(row(fldName), Byte())
                                    If ba IsNot Nothing Then
                                       ' Only arrays of more than one byte are written to an
                                       ' attachment; shorter ones store an empty value.
                                       If ba.Length > 1 Then
                                          fileAtt = tblPath & keyVal & fldName & BDF_ATT_EXT
                                          If File.Exists(fileAtt) Then File.Delete(fileAtt)
                                          File.WriteAllBytes(fileAtt, ba)
                                       End If
                                    End If
                                    ba = Nothing
                                 ElseIf File.Exists(tblPath & keyVal & fldName & BDF_ATT_EXT) Then
                                    File.Delete(tblPath & keyVal & fldName & BDF_ATT_EXT)
                                 End If
                                 aData(n) = fldName & "=" & fileAtt

                              Case Else
                                 ' Standard data is stored as a single ASCII file
                                 Dim t As String = ""
                                 If row(fldName) Is System.DBNull.Value Then
                                    t = fldName & "=<NULL>"
                                 Else
                                    Dim val As String = row(fldName).ToString
                                    ' Replace CR chars with placeholder to enable reading files into a String array without losing CR data.
                                    val = val.Replace(vbCrLf, BDF_CR_PLACEHLDR).Replace(vbCr, BDF_CR_PLACEHLDR).Replace(vbLf, BDF_CR_PLACEHLDR)
                                    t = fldName & "=" & val
                                 End If

                                 aData(n) = t
                           End Select
                        End If
                     Next

                     Dim fileName As String = ""
                     ' Rows with an empty first column are neither written nor counted.
                     If keyVal.Length > 0 Then
                        fileName = tblPath & keyVal
                        If File.Exists(fileName) Then File.Delete(fileName)
                        File.WriteAllLines(fileName, aData)
                        result += 1
                     End If
                  Next
               End If
            End If
         End If

      Catch ex As Exception
         result = -1
         WriteToLog(ex, False, "")
      Finally
         fields = Nothing
         types = Nothing
      End Try

      Return result

   End Function

   ''' <summary>
   ''' Deletes record files chosen by a filter or by a single key and returns how many were deleted,
   ''' or -1 on an exception. A whereClause wins over keyValue; it is passed to ReadDataTable as
   ''' filter text, so both a bare expression and a full SELECT work, and each matching row's KeyID
   ''' column names its file. The file paths built here need the folder form with a trailing
   ''' separator.
   ''' </summary>
   Friend Shared Function DeleteByQueryOrKey(ByVal databasePath As String, ByVal tableName As String, ByVal whereClause As String,
                                             Optional ByVal keyValue As String = "", Optional ByVal showMessage As Boolean = True) As Integer
      Dim result As Long = 0
      Dim fils As New ArrayList ' Array of file names to delete.
      Dim tblPath As String = databasePath & tableName & "\"
      Dim n As Integer = 0

      Try
         Dim fName As String = ""
         If whereClause.Length > 0 Then
            ' The rows are read only to learn their keys; a failed read gives Nothing and nothing
            ' is deleted.
            Dim dtDel As DataTable = ReadDataTable(databasePath, tableName, "", "", False, whereClause, "")
            If dtDel IsNot Nothing Then
               With dtDel
                  For n = 0 To .Rows.Count - 1
                     fName = tblPath & .Rows(n).Item("KeyID").ToString
                     If File.Exists(fName) Then
                        fils.Add(fName)
                     End If
                  Next
               End With
               dtDel = Nothing
            End If

         ElseIf keyValue.Length > 0 Then
            fName = tblPath & keyValue
            If File.Exists(fName) Then
               fils.Add(fName)
            End If
         End If

         ' An exception partway leaves the earlier deletions done, and the method returns -1.
         For n = 0 To fils.Count - 1
            fName = fils(n).ToString
            File.Delete(fName)
            result += 1
         Next

      Catch ex As Exception
         result = -1
         WriteToLog(ex, False, "")
      Finally
         fils.Clear()
         fils = Nothing
      End Try

      Return CInt(result)
   End Function

   ''' <summary>
   ''' Deletes the folder's own files except those ending ".dat" or ".bmp", ignoring case, then
   ''' recurses into each subfolder and calls DeleteFolder on it. Because DeleteFolder deletes
   ''' recursively, the .dat and .bmp exceptions hold only for files directly in dirPath. Any error
   ''' is written by WriteErrorLog and ends the pass.
   ''' </summary>
   Friend Shared Sub DeleteDirectoryContents(ByVal dirPath As String)
      Dim fils() As String = Nothing
      Dim fObj As String = ""
      Dim sObj As String = ""
      Dim n As Integer = 0

      Try
         If dirPath.Length > 0 Then
            If Directory.Exists(dirPath) Then
               fils = Directory.GetFiles(dirPath)
               If fils IsNot Nothing Then
                  For n = 0 To fils.GetUpperBound(0)
                     fObj = fils(n).ToLower
                     If fObj.Length > 0 Then
                        If Not fObj.EndsWith(".dat") Then
                           If Not fObj.EndsWith(".bmp") Then
                              File.Delete(fObj)
                           End If
                        End If
                     End If
                  Next
               End If

               fils = Directory.GetDirectories(dirPath)
               If fils IsNot Nothing Then
                  For n = 0 To fils.GetUpperBound(0)
                     If fils(n) IsNot Nothing Then
                        sObj = fils(n).ToString
                        If sObj.Length > 0 Then
                           DeleteDirectoryContents(sObj)
                           DeleteFolder(sObj)
                        End If
                     End If
                  Next
               End If
            End If
         End If

      Catch ex As Exception
         WriteErrorLog("DeleteDirectoryContents Error (PTH: " & dirPath & ")" & vbCrLf & ex.Message,
                       ex.ToString, False)
      Finally
         fils = Nothing
      End Try

   End Sub

   ''' <summary>
   ''' Deletes the folder and everything under it; On Error Resume Next ignores any failure, such as
   ''' a missing folder, so callers check Directory.Exists themselves when they need to know.
   ''' </summary>
   Friend Shared Sub DeleteFolder(ByVal strPath As String)
      On Error Resume Next
      Dim dInfo As New DirectoryInfo(strPath)
      dInfo.Delete(True)
   End Sub
#End Region

End Class
