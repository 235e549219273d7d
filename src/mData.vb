Imports System.IO

''' <summary>
''' Shared helpers that turn a DataTable layout into three parallel pipe-separated lists (field
''' names, types, lengths), build tables back from such lists, export a table to CSV and search
''' text columns.
''' </summary>
Friend NotInheritable Class mData

    '-> Variables for holding underlying data types
    Friend Shared FLDTYPE_INT As String = "INT"
    Friend Shared FLDTYPE_BIGINT As String = "BIGINT"
    Friend Shared FLDTYPE_NUMERIC As String = "NUMERIC"
    Friend Shared FLDTYPE_DATE As String = "DATETIME"
    Friend Shared FLDTYPE_IMAGE As String = "IMAGE"
    Friend Shared FLDTYPE_MEMO As String = "TEXT"
    Friend Shared FLDTYPE_VARCHAR As String = "VARCHAR"
    ''' <summary>
    ''' Type names are compared against these constants exactly and case-sensitively in
    ''' AppendNewFieldToTable and CreateSearchText, so lists passed to them must use these
    ''' upper-case spellings.
    ''' </summary>
    Friend Shared FLDTYPES_ALL As String = "BIGINT|INT|NUMERIC|VARCHAR|TEXT|DATETIME|IMAGE"

    '-> Variables for system fields on every table
    Friend Shared FLD_KEYID As String = "KeyID"
    Friend Shared FLD_ACTIVE As String = "IsActive"
    Friend Shared FLD_EDITDATE As String = "EditDate"
    Friend Shared FLD_RECORDID As String = "RecordID"
    Friend Shared FLD_PARENTKEY As String = "ParentKeyID"
    ''' <summary>
    ''' SystemFields and SystemFieldTypes are parallel lists: the n-th type belongs to the n-th
    ''' field, so EditDate is NUMERIC. ParentKeyID is not part of this list.
    ''' </summary>
    Friend Shared SystemFields As String = "KeyID|IsActive|EditDate|RecordID"
    Friend Shared SystemFieldTypes As String = "VARCHAR|VARCHAR|NUMERIC|VARCHAR"

    Private Shared _sectionKey As String = "DataSettings"
    Private Shared _currentDatabase As String = ""
    Private Shared _currentConnString As String = ""
    Private Shared _appName As String = My.Application.Info.AssemblyName

    ''' <summary>
    ''' Fills the three ByRef lists with one entry per column, in column order, and returns
    ''' False if the table has no columns or anything throws. On failure the lists may be partly
    ''' built.
    ''' </summary>
    Friend Shared Function ReadSchemaFromTable(ByRef dtTbl As DataTable,
                                        ByRef fieldNames As String,
                                        ByRef fieldTypes As String,
                                       ByRef fieldLens As String,
                                       Optional originalDataQry As String = "",
                                       Optional includeTableNameWithFieldNames As Boolean = False) As Boolean

        '-> Purpose:   Called after reading values from a datareader, a schema is
        '              extracted from the table and returned as field/type pairs
        '-> Called by: gData.ReadSAPdata
        '              modEpicor.GetDataForProRata
        '-> Created: 04.23.2009

        Dim ok As Boolean = True
        Dim aryJoins As New ArrayList
        ' A query such as "SELECT [dbo].[Orders].[Qty] FROM ..." sets this, and then every
        ' field name is wrapped in brackets below, not only names with spaces.
        Dim zUseTableName As Boolean = originalDataQry.Contains("].[")
        Dim rCnt As Integer = 0
        Dim cCnt As Integer = 0

        Try
            With dtTbl
                '-> Read the table schema
                fieldNames = ""
                fieldTypes = ""
                fieldLens = ""

                ' Table prefixes are collected only when they are asked for and a query is
                ' supplied. Otherwise aryJoins stays empty and names are returned unprefixed.
                If includeTableNameWithFieldNames And originalDataQry.Length > 0 Then
                    If originalDataQry.Contains("].") Or originalDataQry.ToUpper.Contains(" * FROM") Then

                        Dim lastOne As Boolean = False

                        If originalDataQry.ToUpper.Contains(" * FROM") Then
                            '-> But...there could be only a single table, no join, and no where clause
                            'so...we use the *, and have no table name
                            Dim tbl As String = originalDataQry.Substring(originalDataQry.ToUpper.IndexOf(" FROM ")).Trim
                            'OK, now remove the 'FROM ' at the beginning
                            tbl = tbl.Substring("FROM".Length + 1).Trim
                            'OK, now trim everything after the table name (before the first space)
                            If tbl.Contains(" ") Then tbl = tbl.Substring(0, tbl.IndexOf(" ")).Trim
                            aryJoins.Add([tbl])
                        Else
                            '-> The chance that the tablename is not embedded into the original query is
                            'almost zero, so we need to work backwards, but NOT to the beginning.
                            Dim parts() As String = originalDataQry.Split(","c)
                            For cCnt = 0 To parts.GetUpperBound(0)
                                parts(cCnt) = parts(cCnt).Trim
                                ' "SELECT TOP 1" is tested before "SELECT " because a part
                                ' starting with the first also starts with the second.
                                If parts(cCnt).ToUpper.StartsWith("SELECT TOP 1") Then
                                    parts(cCnt) = parts(cCnt).Substring("SELECT TOP 1".Length).Trim
                                ElseIf parts(cCnt).ToUpper.StartsWith("SELECT ") Then
                                    parts(cCnt) = parts(cCnt).Substring("SELECT ".Length).Trim
                                ElseIf parts(cCnt).ToUpper.Contains(" FROM ") Then
                                    parts(cCnt) = parts(cCnt).Substring(0, parts(cCnt).ToUpper.IndexOf(" FROM ")).Trim
                                    lastOne = True
                                    '  exit at the first encounter of ",", i.e., when we find a new field in the select string
                                End If
                                If parts(cCnt).Contains("].") Then
                                    ' Example: "[Orders].[Qty]" gives "[Orders]". Only the
                                    ' text before the first "]." is kept, so each entry is one
                                    ' bracketed name. Duplicates are skipped.
                                    Dim p As String = parts(cCnt).Substring(0, parts(cCnt).IndexOf("].") + 1).Trim
                                    p = p.Substring(p.IndexOf("[")).Trim
                                    If Not aryJoins.Contains(p) Then aryJoins.Add(p)
                                End If
                                If lastOne Then Exit For
                            Next
                            parts = Nothing

                        End If

                    End If
                End If

                '-> Make sure field names do not contain spaces or illegal characters
                For cCnt = 0 To (.Columns.Count - 1)
                    Dim fName As String = .Columns(cCnt).ColumnName
                    Dim fType As String = .Columns(cCnt).DataType.ToString.ToLower
                    Dim fLen As Integer = .Columns(cCnt).MaxLength

                    '-> check for the specific tbl name in the join list
                    If zUseTableName Or fName.Contains(" ") Then
                        fName = ValidateFieldName(fName)
                    End If

                    '-> Set the correct datatype name for our database
                    Select Case True
                        Case Is = fType.Contains("date")
                            fType = FLDTYPE_DATE
                            fLen = 0
                        Case Is = fType.Contains("bigint"), Is = fType.Contains("int64")
                            fType = FLDTYPE_BIGINT
                            fLen = 0

                        Case Is = fType.Contains("int")
                            fType = FLDTYPE_INT
                            fLen = 0

                        Case Is = fType.Contains("double"), Is = fType.Contains("decimal"), Is = fType.Contains("money"), Is = fType.Contains("float")
                            fType = FLDTYPE_NUMERIC
                            fLen = 0

                        ' Any type name containing "byte" or "binary" maps to IMAGE.
                        Case Is = fType.Contains("byte"), Is = fType.Contains("binary")
                            fType = FLDTYPE_IMAGE
                            fLen = 0

                        ' Everything else is text. It starts as VARCHAR(255) and becomes TEXT
                        ' with length 0 if any row holds a value longer than 255 characters
                        ' (for example, one 300-character value). A table with no rows stays
                        ' VARCHAR 255.
                        Case Else
                            fType = FLDTYPE_VARCHAR
                            fLen = 255

                            '-> read data and check length
                            For rCnt = 0 To (.Rows.Count - 1)
                                Dim dTmp As String = .Rows(rCnt).Item(cCnt).ToString()
                                If dTmp.Length > 255 Then
                                    fType = FLDTYPE_MEMO
                                    fLen = 0
                                    Exit For
                                End If
                            Next
                    End Select

                    '-> If (useTableName & addTableName) Then fName = addTableName & "." & fName
                    If (includeTableNameWithFieldNames And aryJoins.Count > 0) Then
                        For rCnt = 0 To (aryJoins.Count - 1)
                            If (originalDataQry.Contains(aryJoins(rCnt) & "." & fName & ",")) _
                                        Or (originalDataQry.Contains(aryJoins(rCnt) & "." & fName & " ")) _
                                            Or (originalDataQry.ToUpper.Contains(" * FROM ")) Then
                                fName = aryJoins(rCnt) & "." & fName
                                Exit For
                            End If
                        Next
                    End If

                    '-> Add field information to the return strings
                    fieldNames &= fName & "|"
                    fieldTypes &= fType & "|"
                    fieldLens &= fLen.ToString & "|"
                Next

                '-> Remove last pipe
                If fieldNames.Length > 0 Then
                    If fieldNames.EndsWith("|") Then
                        fieldNames = fieldNames.Substring(0, fieldNames.Length - 1)
                    End If
                    If fieldTypes.EndsWith("|") Then
                        fieldTypes = fieldTypes.Substring(0, fieldTypes.Length - 1)
                    End If
                    If fieldLens.EndsWith("|") Then
                        fieldLens = fieldLens.Substring(0, fieldLens.Length - 1)
                    End If
                    ok = True
                Else
                    ok = False
                End If
            End With
        Catch ex As Exception
            ok = False
            gUtils.WriteToLog(ex, False, "")
        Finally
            aryJoins.Clear()
        End Try

        Return ok

    End Function

    ''' <summary>
    ''' Wraps a name in single brackets without doubling existing ones. For example, "Unit
    ''' Price" becomes "[Unit Price]" and "[Qty]" stays "[Qty]".
    ''' </summary>
    Private Shared Function ValidateFieldName(ByVal fldName As String) As String

        '-> Purpose:   This function cleans up field names that may contain spaces
        '              or unacceptable characters before being created in Access.
        '-> Called by: CreateAccessTables

        Dim vFldName As String = fldName

        Try
            vFldName = vFldName.TrimStart("["c)
            vFldName = vFldName.TrimEnd("]"c)
            vFldName = "[" & vFldName & "]"
        Catch ex As Exception
            vFldName = fldName
        End Try

        Return vFldName

    End Function

    ''' <summary>
    ''' Returns 32 upper-case hex characters: the 36-character GUID text without its four
    ''' dashes.
    ''' </summary>
    Friend Shared Function CreateUniqueID() As String

        '-> Purpose:   This function create a globally unique ID using
        '              a .Net Framework 2.0 function
        '-> Created:   04.14.2008
        Dim uid As String = System.Guid.NewGuid.ToString.ToUpper
        Return uid.Replace("-", "")

    End Function

    ''' <summary>
    ''' The row's table must have KeyID, IsActive and EditDate columns. No exception is caught
    ''' here, so a missing column raises an error in the caller. A Nothing row is ignored.
    ''' </summary>
    Friend Shared Sub AddSystemDefaultsToDataRow(ByRef dRow As DataRow)

        '-> Purpose: set the fields MOST LIKELY to exist on every table
        '            with default values. NOT REQUIRED.
        '-> Changed: 11.01.2013

        If dRow IsNot Nothing Then
            '-> every table should have a KeyID field which should be the DB key
            dRow(FLD_KEYID) = CreateUniqueID()
            dRow(FLD_ACTIVE) = "Yes"
            ' EditDate is stored as an OLE Automation date number (a Double of days with the
            ' time as a fraction, so .5 is noon), which matches its NUMERIC system type.
            dRow(FLD_EDITDATE) = DateTime.Now.ToOADate

        End If

    End Sub

    ''' <summary>
    ''' Maps a .NET type name, SQL type name or one of the constants to a type constant. With
    ''' returnFormatString it returns a .NET format string instead: "n0" for integers, "n2" for
    ''' decimals, "d" or "t" for dates and times, and "" when there is no format.
    ''' </summary>
    Friend Shared Function TranslateSystemTypeToCustom(systemFieldType As String, Optional returnFormatString As Boolean = False) As String

        'Purpose:   This function takes a system type string and returns a custom field type.
        '           BigInt, Int, and Byte are all integer based.
        '           Numeric,Money,Decimal,and Float are all numeric and return 'n2' so output
        '           can be formatted.

        'Created:   09.11.2013


        Dim rtnTyp As String = ""

        Try

            ' The match is case-insensitive, so "System.Int32" and "SYSTEM.INT32" both map to
            ' INT. A Nothing argument throws here and the function returns "".
            Select Case systemFieldType.ToUpper
                Case "SYSTEM.INT16", "SQLINT16",
                     "SYSTEM.INT32",
                     "SYSTEM.BYTE",
                     "TINYINT",
                     "SQLINT32", "SYSTEM.INT32",
                     FLDTYPE_INT
                    rtnTyp = FLDTYPE_INT
                    If returnFormatString = True Then
                        rtnTyp = "n0"
                    End If

                Case "SQLINT64", "SYSTEM.INT64", "BIGINT",
                     FLDTYPE_BIGINT
                    rtnTyp = FLDTYPE_BIGINT
                    If returnFormatString = True Then
                        rtnTyp = "n0"
                    End If

                Case "SQLDECIMAL", "SYSTEM.DECIMAL", "SQLMONEY", "SYSTEM.MONEY", "MONEY"
                    rtnTyp = FLDTYPE_NUMERIC
                    If returnFormatString = True Then
                        rtnTyp = "n2"
                    End If

                Case "SQLDOUBLE", "FLOAT", "SYSTEM.DOUBLE",
                     FLDTYPE_NUMERIC
                    rtnTyp = FLDTYPE_NUMERIC
                    If returnFormatString = True Then
                        rtnTyp = "n2"
                    End If

                ' SQLDATETIME and TIME map to NUMERIC with the time format "t", not to
                ' DATETIME.
                Case "SQLDATETIME", "TIME"
                    rtnTyp = FLDTYPE_NUMERIC
                    If returnFormatString = True Then
                        rtnTyp = "t"
                    End If

                Case "SYSTEM.DATETIME", "SYSTEM.DATETIME", "DATE", "DATETIME",
                     FLDTYPE_DATE
                    rtnTyp = FLDTYPE_DATE
                    If returnFormatString = True Then
                        rtnTyp = "d"
                    End If

                Case "SYSTEM.BINARY", "TEXT", FLDTYPE_MEMO, "SQLBINARY", "BINARY"
                    rtnTyp = FLDTYPE_MEMO
                    If returnFormatString = True Then
                        rtnTyp = ""
                    End If

                Case "SYSTEM.BYTE[]", "IMAGE", "VARBINARY",
                     FLDTYPE_IMAGE
                    rtnTyp = FLDTYPE_IMAGE
                    If returnFormatString = True Then
                        rtnTyp = ""
                    End If

                ' Any name not listed, including System.String, is treated as VARCHAR.
                Case Else
                    rtnTyp = FLDTYPE_VARCHAR
                    If returnFormatString = True Then
                        rtnTyp = ""
                    End If

            End Select

        Catch ex As Exception
            rtnTyp = ""
            gUtils.WriteToLog(ex, False, "TranslateSystemTypeToCustom: (TYP: " & systemFieldType & ")")
        End Try

        Return rtnTyp

    End Function

    ''' <summary>
    ''' Returns True only when the value is outside the Int32 range. For example, 2147483648
    ''' gives True and -2147483648 gives False.
    ''' </summary>
    Friend Shared Function IsBigInt(ByVal testValue As Long) As Boolean

        Dim ok As Boolean = False

        Try
            If testValue < Int32.MinValue Or testValue > Int32.MaxValue Then
                ok = True
            End If
        Catch ex As Exception
            ok = True
        End Try

        Return ok

    End Function

    ''' <summary>
    ''' Reads tableName with filterText applied and writes it as a CSV file: a header row of
    ''' column names, then one line per data row. An empty result or Nothing table writes
    ''' nothing.
    ''' </summary>
    Friend Shared Sub ExportData(ByVal connString As String, defaultFileName As String, filterText As String, tableName As String)

        '-> Purpose:   Export the data table to a CSV file (text/excel). A dialog
        '              retrieves the filepath to save the data, which is then saved
        '              as a .csv text file with a user specified name.
        '-> Called By: SearchText
        '              frmSearchResults.Set
        '-> Created:   01.19.2010
        '-> Modified:  08.05.2011
        '-> Modified:  09.22.2013
        '-> Modified:  10.03.2013....added 'filterText to selection in 'gData.ReadDataTable()
        '-> Modified:  09.06.2014....added 'tableName' so that 'gData.ReadDataTable() can be called with specific table to export

        Dim tbl As DataTable = Nothing
        Dim fileText As String = ".csv"
        Dim filePath As String = ""
        Dim rData() As String = Nothing
        Dim colData() As String = Nothing
        Dim typData() As String = Nothing
        Dim rowData As String = ""
        Dim rCnt As Integer = 0
        Dim cCnt As Integer = 0
        Dim cRows As Integer = 0

        Try

            '-> read the data to export
            tbl = gData.ReadDataTable(connString, tableName, "", "", filterText, "", False)

            ' A Nothing table ends the export without any message to the user.
            If tbl IsNot Nothing Then
                If tbl.Rows.Count > 0 Then
                    filePath = gUtils.ShowSaveDialog("Save Exported Data As...",
                                                       fileText,
                                                       "",
                                                       defaultFileName,
                                                       True,
                                                       "")
                    ' An empty path means the save dialog was cancelled, so no file is written
                    ' and no message is shown.
                    If filePath.Length > 0 Then

                        '-> Create header row
                        ReDim colData(tbl.Columns.Count - 1)
                        ReDim typData(tbl.Columns.Count - 1)

                        ' Column types are collected once so each value below is formatted by
                        ' its column's type.
                        For cCnt = 0 To (tbl.Columns.Count - 1)
                            colData(cCnt) = tbl.Columns(cCnt).ColumnName
                            Dim tName As String = tbl.Columns(cCnt).DataType.ToString
                            typData(cCnt) = TranslateSystemTypeToCustom(tName, False)
                        Next

                        ' rData(0) is the header, so data row n goes to rData(n) and the array
                        ' holds cRows + 1 lines.
                        ReDim rData(0)
                        rData(0) = String.Join(",", colData)

                        'no data rows yet
                        cRows = 0

                        For rCnt = 0 To (tbl.Rows.Count - 1)
                            'making sure the values are well formed
                            rowData = ""
                            For cCnt = 0 To colData.GetUpperBound(0)
                                Dim fldName As String = colData(cCnt)
                                Dim fldVal As Object = tbl.Rows(rCnt)(fldName)
                                Dim colVal As String = ""

                                ' Null and DBNull values export as empty fields. Image columns
                                ' export the placeholder "<Image>", not their bytes.
                                If fldVal Is Nothing OrElse fldVal Is DBNull.Value Then
                                    '-> leave the value empty
                                Else
                                    '-> Confirm value based on original data type and return correct format
                                    Dim [cType] As String = typData(cCnt)
                                    Select Case [cType]
                                        Case FLDTYPE_IMAGE
                                            colVal = "<Image>"
                                        Case FLDTYPE_DATE
                                            ' A value in a DATETIME column that is not a date is
                                            ' left empty. Dates are written using the current
                                            ' culture's format.
                                            If Not IsDate(fldVal) Then
                                            Else
                                                colVal = CDate(fldVal).ToString
                                            End If
                                        Case Else
                                            colVal = fldVal.ToString
                                    End Select
                                End If

                                'Exporting this as a CSV, so there can be no commas in the data,
                                '  otherwise it will split the column
                                colVal = colVal.Replace(",", ";")
                                ' Values are not quoted, so commas become semicolons to keep
                                ' the column count fixed. For example, "Smith, J" becomes
                                ' "Smith; J".
                                rowData &= colVal & ","
                            Next

                            ' Removes the trailing comma appended after the last column.
                            rowData = rowData.Substring(0, rowData.Length - 1)
                            cRows += 1

                            'resizing the array to hold one more row
                            ReDim Preserve rData(cRows)
                            rData(cRows) = rowData
                        Next

                        Dim resultMsg As String = "Export to " & filePath

                        If cRows > 0 Then
                            '-> Write data to file
                            System.IO.File.WriteAllLines(filePath, rData)
                            ' WriteAllLines replaces any existing file at this path.
                            If System.IO.File.Exists(filePath) Then
                                resultMsg &= " was successful."
                            Else
                                resultMsg &= " FAILED! Please contact support for assistance."
                            End If
                        Else
                            resultMsg &= " Cancelled...No data was exported."
                        End If
                        MessageBox.Show(resultMsg,
                                    "Export Done",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)

                    End If
                Else
                    MessageBox.Show("There is no data to export.",
                                "Data Not Found",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        Finally
            rData = Nothing
            colData = Nothing
            typData = Nothing
            tbl = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Asks for a phrase and returns one result row for each text field of each source row that
    ''' contains it, across every table. Returns Nothing if the connection string is empty, the
    ''' user enters nothing or cancels, or an error occurs.
    ''' </summary>
    Friend Shared Function RunTextSearch(ByVal connString As String) As DataTable

        '-> Purpose:   This function accepts text to search for in the current
        '              data set loaded into management console. It does so by
        '              creating a select qry based on a text only filter
        '              in every field in every table where VARCHAR or MEMO
        '              is the underlying data type.
        '-> Called By: frmMgmtConsole
        '-> Created:   07.24.2013

        Dim tbl As DataTable = Nothing
        Dim tNames As ArrayList = Nothing
        Dim textToFind As String = ""
        Dim searchFlds As String = "KeyID|SourceKey|Search_For|Search_Results|Table_Name|Field_Name"
        Dim searchTypes As String = "VARCHAR|VARCHAR|VARCHAR|TEXT|VARCHAR|VARCHAR"
        Dim rCnt As Integer = 0
        Dim fCnt As Integer = 0
        Dim cCnt As Integer = 0

        Try
            If connString.Length > 0 Then
                '-> Get data from user, i.e., the text to find in the search
                textToFind = InputBox("Please enter the text to search for (NOT case-sensitive):", "Enter Text", "")
                ' InputBox returns "" both for Cancel and for empty input, so both end the
                ' search here.
                If textToFind.Length = 0 Then Return tbl

                '-> Build list of table names and return fields associated with each table
                tNames = gData.ReadTableNames(connString)
                If tNames IsNot Nothing Then
                    '-> Create output table
                    tNames.Sort()
                    ' Results use these six columns. Tables are searched in sorted name order,
                    ' so results are grouped by table name.
                    tbl = mData.CreateEmptyTable(searchFlds, searchTypes, "Search_Results", False)
                    If tNames.Count > 0 Then

                        '-> Search every string field in every table
                        For rCnt = 0 To tNames.Count - 1
                            Dim tName As String = tNames(rCnt).ToString
                            Dim fName As String = ""
                            Dim fTypes As String = ""
                            Dim srcKeyField As String = ""
                            ' Column 1 of each entry is used as the field name and column 2 as
                            ' its type name.
                            Dim aryFlds As Object(,) = gData.ReadFieldNames(connString, tName, False)
                            If aryFlds IsNot Nothing Then
                                If aryFlds.Length > 0 Then

                                    '-> alright, we do have data, so set up the string fields
                                    For fCnt = 0 To (aryFlds.GetUpperBound(0))
                                        Dim fld As String = aryFlds(fCnt, 1).ToString
                                        fName &= fld & "|"
                                        fTypes &= aryFlds(fCnt, 2).ToString & "|"

                                        '-> looking for candidates for keyfields based on names
                                        '   KeyId is our standard, but we can extract a hidden key value
                                        '   if it is in another format.
                                        If srcKeyField.Length = 0 Then
                                            ' The source key is the first field, in table order,
                                            ' whose name is exactly KeyID, GuidID, id or oid
                                            ' (case-sensitive). A table with none reports "No
                                            ' Source Key".
                                            Select Case fld
                                                Case FLD_KEYID
                                                    srcKeyField = FLD_KEYID
                                                Case "GuidID"
                                                    srcKeyField = "GuidID"
                                                Case "id"
                                                    srcKeyField = "id"
                                                Case "oid"
                                                    srcKeyField = "oid"
                                            End Select
                                        End If

                                    Next
                                    '-> OK, remove the last pipe from the field name(s) and type(s)
                                    fName = fName.Substring(0, fName.Length - 1)
                                    ' aryFlds has at least one entry here, so both lists end
                                    ' with a pipe to remove.
                                    fTypes = fTypes.Substring(0, fTypes.Length - 1)
                                    aryFlds = Nothing

                                    '-> call the search text function to create the where clause
                                    Dim fldNames As String = ""
                                    Dim whereClause As String = ""

                                    ' Tables with no VARCHAR or TEXT field get no where clause
                                    ' and are skipped.
                                    If CreateSearchText(whereClause, fldNames, fName, fTypes, textToFind) Then
                                        '-> read all records where where clause is true
                                        Dim tbl1 As DataTable = gData.ReadDataTable(connString, tName, fName, fTypes, whereClause, "", False)
                                        ' All fields are read, not only the searched ones, so
                                        ' the source key field is available.
                                        If tbl1 IsNot Nothing Then
                                            If tbl1.Rows.Count > 0 Then
                                                '-> append data to return table
                                                Dim flds() As String = fldNames.Split(","c)
                                                For fCnt = 0 To flds.GetUpperBound(0)
                                                    flds(fCnt) = flds(fCnt).Trim
                                                Next

                                                For fCnt = 0 To (tbl1.Rows.Count - 1) 'get the row with the search results
                                                    ' One KeyID is made per source row and shared by
                                                    ' every field match from that row, so KeyID is not
                                                    ' unique across result rows.
                                                    Dim newKeyID As String = CreateUniqueID()
                                                    'get the key in the source table
                                                    Dim srcKey As String = "No Source Key"

                                                    If srcKeyField.Length > 0 Then
                                                        srcKey = tbl1.Rows(fCnt)(srcKeyField).ToString
                                                    End If

                                                    For cCnt = 0 To (flds.Count - 1)

                                                        Dim searchResults As String = tbl1.Rows(fCnt)(flds(cCnt)).ToString
                                                        ' The where clause returns a row if any text field
                                                        ' matches. This check keeps only the fields that
                                                        ' hold the phrase, ignoring case, so one source row
                                                        ' can give several results.
                                                        If searchResults.ToLower.Contains(textToFind.ToLower) Then

                                                            Dim r As DataRow = tbl.NewRow
                                                            r("KeyID") = newKeyID
                                                            r("SourceKey") = srcKey
                                                            r("Search_For") = textToFind
                                                            r("Search_Results") = searchResults
                                                            r("Table_Name") = tName
                                                            r("Field_Name") = flds(cCnt)
                                                            tbl.Rows.Add(r)

                                                        End If

                                                    Next
                                                Next

                                                '-> delete the array
                                                flds = Nothing

                                            End If

                                        End If
                                        tbl1 = Nothing
                                    End If

                                Else
                                    Continue For
                                End If
                            End If
                        Next

                    End If
                End If
            End If

        Catch ex As Exception
            tbl = Nothing
            gUtils.WriteToLog(ex, True, "")
        Finally
        End Try

        Return tbl

    End Function

    ''' <summary>
    ''' Appends to the ByRef whereClause and fieldsToRead, so callers pass empty strings.
    ''' Returns True only if at least one VARCHAR or TEXT field was found. fldNames and fldTypes
    ''' must be parallel pipe lists of equal length.
    ''' </summary>
    Private Shared Function CreateSearchText(ByRef whereClause As String,
                                  ByRef fieldsToRead As String,
                                 ByVal fldNames As String,
                                 ByVal fldTypes As String,
                                 ByVal textToFind As String) As Boolean

        '-> Purpose:   This function creates a where clause that filters on the
        '              text to find in every text field of the list of field names,
        '              given their field types
        '-> Created: 01.06.2009
        '-> Modified: 01.19.2012

        Dim ok As Boolean = False
        ' Single quotes are doubled so the phrase can sit inside a SQL string literal. For
        ' example, O'Brien becomes LIKE '%O''Brien%'.
        Dim innerClause As String = " LIKE '%" & Replace(textToFind, "'", "''") & "%'"
        Dim fList() As String = fldNames.Split("|"c)
        Dim tList() As String = fldTypes.Split("|"c)
        Dim idx As Integer = 0

        Try
            For idx = 0 To fList.GetUpperBound(0)
                Select Case tList(idx)
                    Case FLDTYPE_VARCHAR, FLDTYPE_MEMO
                        ' Example: fields "Name|Notes|Qty" with types "VARCHAR|TEXT|INT" and
                        ' phrase "ab" give fieldsToRead "Name, Notes" and whereClause " ( Name
                        ' LIKE '%ab%' OR Notes LIKE '%ab%' ) ".
                        fieldsToRead &= fList(idx) & ", "
                        whereClause &= fList(idx) & innerClause & " OR "
                    Case Else
                        '-> don't compare values of different field types
                End Select
            Next

            fieldsToRead = fieldsToRead.Trim
            fieldsToRead = fieldsToRead.TrimEnd(","c)

            If whereClause.Length > 0 Then
                whereClause = whereClause.Trim
                ' After Trim the clause ends in " OR". Removing the last two characters and
                ' trimming again drops it.
                If whereClause.EndsWith(" OR") Then
                    whereClause = whereClause.Substring(0, whereClause.Length - 2).Trim
                End If
                whereClause = " ( " & whereClause & " ) "
                ok = True
            End If
        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
            ok = False
        Finally
            fList = Nothing
            tList = Nothing
        End Try

        Return ok

    End Function

    ''' <summary>
    ''' Splits the pipe lists and delegates to the array overload. fldNames and fldTypes are not
    ''' changed despite ByRef.
    ''' </summary>
    Friend Shared Function CreateEmptyTable(ByRef fldNames As String, ByRef fldTypes As String,
    ByVal tableName As String, Optional ByVal isXMLTable As Boolean = False) As DataTable

        '-> Purpose:   This function accepts two lists of field and field type names.
        '              An empty Datatable is created and returned with a default sort set.
        '-> Called By: ReadSAPdata
        '              frmPatchConfig.Set: creates the base columns for dtTmp
        '              mXMLparser.ParseXmlFile
        '-> Created: 12.15.2007


        Dim flds() As String = fldNames.Split("|"c)
        Dim typs() As String = fldTypes.Split("|"c)
        Dim dtNew As DataTable = Nothing

        Try
            '-> Create the new table and append field names
            dtNew = mData.CreateEmptyTable(flds, typs, tableName, isXMLTable)

        Catch ex As Exception
        Finally
            flds = Nothing
            typs = Nothing
        End Try

        Return dtNew

    End Function

    ''' <summary>
    ''' Returns Nothing if flds is Nothing or building the columns throws. An empty tableName
    ''' becomes "Table1".
    ''' </summary>
    Friend Shared Function CreateEmptyTable(ByRef flds() As String, ByRef typs() As String,
    ByVal tableName As String, Optional ByVal isXMLTable As Boolean = False) As DataTable

        '-> Purpose:   This function accepts two arrays of field and field type names.
        '              An empty Datatable is created and returned with a default sort set.
        '-> Called By: ReadSAPdata
        '              frmPatchConfig.Set: creates the base columns for dtTmp
        '              mXMLparser.ParseXmlFile
        '-> Created: 12.15.2007


        Dim dtNew As DataTable = Nothing

        Try
            '-> Create the new table and append field names
            If tableName.Length = 0 Then tableName = "Table1"
            If flds IsNot Nothing Then
                dtNew = New DataTable
                dtNew.TableName = tableName
                mData.AppendFieldsToTable(dtNew, flds, typs, tableName, "", isXMLTable)
            End If
        Catch ex As Exception
            dtNew = Nothing
        End Try

        Return dtNew

    End Function

    ''' <summary>
    ''' Adds one column per non-empty name, using typs at the same index. typs must have at
    ''' least as many entries as flds. If it has fewer, the loop stops with an error and returns
    ''' False, and the columns already added remain.
    ''' </summary>
    Friend Shared Function AppendFieldsToTable(ByRef dtTable As DataTable,
                                   ByRef flds() As String, ByRef typs() As String,
                                   ByVal tableName As String, Optional ByVal dupTblName As String = "",
                                   Optional ByVal isXMLTable As Boolean = False) As Boolean

        '-> Purpose:   Reads each field and type from the array, checks if the field
        '              exists and appends the field to the supplied table
        '-> Called By: CreateEmptyTable
        '              gData.ReadSAPdata
        '-> Created:   07.28.2009

        Dim ok As Boolean = True
        Dim d As String = ""
        Dim cnt As Integer = 0

        Try
            ' With an empty tableName nothing is added, but True is still returned.
            If tableName.Length > 0 And flds IsNot Nothing And dtTable IsNot Nothing Then
                For cnt = 0 To flds.GetUpperBound(0)
                    Dim fld As String = flds(cnt)
                    If fld.Length > 0 Then
                        ' Columns.Contains ignores case, so a name differing from an existing
                        ' column only by case is not added again.
                        Dim doesNotExist As Boolean = (dtTable.Columns.Contains(fld) = False)
                        '-> add the tableName (or duplicate id) if one is supplied
                        If Not doesNotExist Then
                            If dupTblName.Length > 0 Then fld = dupTblName & "." & fld
                        End If
                        ' A False result from AppendNewFieldToTable does not change ok here.
                        If doesNotExist Then AppendNewFieldToTable(dtTable, fld, typs(cnt), isXMLTable)
                    End If
                Next
            End If
        Catch ex As Exception
            ok = False
        End Try

        Return ok

    End Function

    ''' <summary>
    ''' Unknown or lower-case type names fall through to a String column with a DBNull default.
    ''' </summary>
    Friend Shared Function AppendNewFieldToTable(ByRef dtTable As DataTable,
                                 ByVal fldName As String,
                                 ByVal fldType As String,
                                 Optional isXMLTable As Boolean = False) As Boolean

        '-> Purpose:   Based on the fldType, this function creates a datacolumn and
        '              appends the column to the supplied datatable
        '-> Called By: AppendFieldsToTable
        '-> Created   07.29.2009

        Dim ok As Boolean = False
        Dim cnt As Integer = 0

        Try

            Dim d As String = ""
            ' For XML tables IMAGE columns hold strings instead of byte arrays.
            Select Case fldType
                Case FLDTYPE_INT
                    d = "System.Int32"
                Case FLDTYPE_BIGINT
                    d = "System.Int64"
                Case FLDTYPE_NUMERIC
                    d = "System.Decimal"
                Case FLDTYPE_DATE
                    d = "System.DateTime"
                Case FLDTYPE_IMAGE
                    If isXMLTable Then
                        d = "System.String"
                    Else
                        d = "System.Byte[]"
                    End If
                Case Else
                    d = "System.String"
            End Select

            Dim c As New DataColumn(fldName, System.Type.GetType(d))
            ' Numeric columns default to 0 and text columns to "". Dates, images and unknown
            ' types default to DBNull.
            Select Case fldType
                Case FLDTYPE_INT, FLDTYPE_BIGINT, FLDTYPE_NUMERIC
                    c.DefaultValue = 0
                Case FLDTYPE_VARCHAR, FLDTYPE_MEMO
                    c.DefaultValue = ""
                Case Else
                    c.DefaultValue = DBNull.Value
            End Select

            '-> Add this column to the table
            dtTable.Columns.Add(c)
            ' A duplicate column name throws in Columns.Add, which is logged, and the function
            ' returns False.
            ok = True

        Catch ex As Exception
            ok = False
            gUtils.WriteToLog(ex, True, "")
        End Try

        Return ok

    End Function

End Class
