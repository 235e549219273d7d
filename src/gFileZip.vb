Imports System.IO
Imports System.IO.Compression

Friend NotInheritable Class gFileZip

    Friend Shared Function ZipAFileToAFolder() As String
        'NOTE: this function MUST lie inside gFileZip because of it's call to RunFileZip()
        Dim tmpPath As String = ""
        Dim tmpFilePath As String = ""
        Dim zipPath As String = ""

        Try
            tmpFilePath = gUtils.ShowOpenDialog("Choose A File to Zip", "*.*", "", False)
            If tmpFilePath.Length > 0 Then

                zipPath = gUtils.ShowSaveDialog("Save Zipped File As...", "*.zip", "", "", True, "")
                If zipPath.Length > 0 Then tmpPath = gFileZip.RunFileZipper(tmpFilePath, zipPath)

            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

        Return tmpPath

    End Function

    Friend Shared Function UnzipAZippedFolder() As String
        Dim tmpPath As String = ""
        Dim tmpFilePath As String = ""
        Dim savePath As String = ""

        'NOTE: this function MUST lie inside gFileZip because of it's call to RunFileZip()

        Try
            tmpFilePath = gUtils.ShowOpenDialog("Choose the Zipped File", "*.zip", "", False)
            If tmpFilePath.Length > 0 Then
                'create the base path to the folder
                Dim basePath As String = Path.GetDirectoryName(tmpFilePath)
                If Not basePath.EndsWith("\") Then basePath &= "\"

                Dim pFileName As String = Path.GetFileNameWithoutExtension(tmpFilePath)
                pFileName = gUtils.CleanupTableName(pFileName, False)
                basePath &= pFileName & "\"

                'show the folder picker form...
                savePath = gUtils.ShowOpenFolder("Choose Where to Unzip It", basePath)

                If savePath.Length > 0 Then tmpPath = gFileZip.RunFileUnzipper(tmpFilePath, savePath)

            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, True, "")
        End Try

        Return tmpPath

    End Function

    Friend Shared Function RunFileZipper(ByVal filePath As String, ByVal zippedPath As String) As String
        ':::::::::::::::::::::::::::::::::::::::::::::::::
        'function takes an open file path, and zips it inside a temp directory to be saved when requested
        ':::::::::::::::::::::::::::::::::::::::::::::::::
        Dim zippedFilePath As String = ""
        Dim pName As String = ""
        Dim pTitle As String = ""
        Dim pFolderPath As String = ""

        Try

            If filePath.Length > 0 Then

                'create the new temp directory
                pFolderPath = gUtils.GetTempDirectory()
                pFolderPath &= mData.CreateUniqueID().Substring(0, 8) & "\"
                If Not Directory.Exists(pFolderPath) Then Directory.CreateDirectory(pFolderPath)

                If Directory.Exists(pFolderPath) Then

                    'create a strings of the file name and path
                    pName = Path.GetFileName(filePath)
                    pTitle = Path.GetFileNameWithoutExtension(filePath)

                    'HACK: passing a FOLDER rather than file path to RunFolderZipper
                    'copy the work file to the this new temp directory
                    File.Copy(filePath, pFolderPath & pName)
                    If File.Exists(pFolderPath & pName) Then
                        'for now, set this var to the FOLDER rather than file
                        filePath = pFolderPath

                        'let the Folder zipper run from here...
                        zippedFilePath = gFileZip.RunFolderZipper(filePath, zippedPath, pTitle)

                    End If

                End If

            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
        End Try

        Return zippedFilePath

    End Function

    Friend Shared Function RunFolderZipper(ByVal folderPath As String, ByVal zippedPath As String, _
                                           Optional ByVal resultFileName As String = "") As String
        Dim zippedFilePath As String = ""
        Dim pFolder As String = ""

        Try
            'function takes an open folder path, and zips it inside a temp directory to be saved when requested
            If folderPath.Length > 0 Then

                'if an 'incoming' zippedPath was NOT provided, then create a temporary location to zip this file/foldr
                If zippedPath.Length = 0 Then
                    pFolder = gUtils.GetTempDirectory()
                    pFolder &= mData.CreateUniqueID().Substring(0, 8) & "\"
                    If Not Directory.Exists(pFolder) Then Directory.CreateDirectory(pFolder)
                    If resultFileName.Length = 0 Then
                        'no prefered file name provided... make one up
                        If folderPath.Contains("\") Then
                            resultFileName = folderPath.TrimEnd("\"c)
                            resultFileName = resultFileName.Substring(resultFileName.LastIndexOf("\") + 1)
                        Else
                            resultFileName = "ZippedFiles"
                        End If
                    End If
                    zippedPath = pFolder & resultFileName & ".zip"
                End If

                'zip the folder; an existing file of that name is replaced, as the save dialog asked
                If File.Exists(zippedPath) Then File.Delete(zippedPath)
                ZipFile.CreateFromDirectory(folderPath, zippedPath)
                If File.Exists(zippedPath) Then zippedFilePath = zippedPath

            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
        End Try

        Return zippedFilePath

    End Function

    Friend Shared Function RunFileUnzipper(ByVal fileToUnzip As String, ByVal targetFolder As String) As String
        Dim outputFolder As String = ""
        Dim pFolder As String = ""

        Try
            'function takes a zipped file path, and unzips it inside the target folder (or a temp directory)
            If fileToUnzip.Length > 0 AndAlso File.Exists(fileToUnzip) Then
                'if an 'incoming' targetFolder was NOT provided, then create a temporary location to unzip this file/foldr
                If targetFolder.Length = 0 Then
                    pFolder = gUtils.GetTempDirectory()
                    targetFolder = pFolder & mData.CreateUniqueID().Substring(0, 8) & "\"
                End If

                If targetFolder.Length > 0 Then
                    'eliminate issues re existing directory by adding (or removing) a random folder name to it
                    If Directory.Exists(targetFolder) Then targetFolder &= mData.CreateUniqueID().Substring(0, 8) & "\"

                    If Not Directory.Exists(targetFolder) Then
                        'call the ExtractToDirectory method to extract the zipped file to the target folder
                        ZipFile.ExtractToDirectory(fileToUnzip, targetFolder)
                        If Directory.Exists(targetFolder) Then outputFolder = targetFolder

                    End If

                End If

            End If

        Catch ex As Exception
            gUtils.WriteToLog(ex, False, "")
        End Try

        Return outputFolder

    End Function

End Class
