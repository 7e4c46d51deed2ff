' Shared helpers for locating installed tools and resolving documents to local disk paths. Each
' tool lookup reads a Windows registry install path and returns that folder only when the expected
' executable exists in it, otherwise "". Cloud document URLs are mapped onto synced local folders,
' first from user environment roots and then by scanning per-account tenant folders listed in the
' registry. Version strings are trimmed, and language IDs are looked up in the shared
' languageHashTable, which must be filled before the lookups are called.
Imports System.IO
Imports System.Text.RegularExpressions

Partial Module SharedCode
    Public showGUI As Boolean
    Public defaultParaLang As String
    Public ParaStyleID(9) As String ' 10 items
    ''' <summary>
    ''' Values are expected in the form "name: code", because GetLanguageCodeFromID takes the text
    ''' after the colon.
    ''' </summary>
    Public languageHashTable As Dictionary(Of Long, String) = New Dictionary(Of Long, String)
    Public paraStyleLang As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Public runStyleLang As Dictionary(Of String, String) = New Dictionary(Of String, String)

    Public Const tagOpenStartMarker = "{!{"
    Public Const tagEndMarker = "}!}"
    ''' <summary>
    ''' Built from the opening marker, so a closing tag is the opening marker followed by a slash.
    ''' </summary>
    Public Const tagCloseStartMarker = tagOpenStartMarker + "/"

    Public Function GetPathToWriter() As String
        ' A failed registry read leaves strPath as Nothing, which VB treats as equal to "", so the
        ' second registry view is still tried.
        On Error Resume Next

        Dim KeyVal = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\LibreOffice\UNO\InstallPath")
        Dim strPath As String
        If KeyVal IsNot Nothing Then
            strPath = KeyVal.GetValue("")
        End If
        If strPath = "" Then
            KeyVal = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\LibreOffice\UNO\InstallPath")
            If KeyVal IsNot Nothing Then
                strPath = KeyVal.GetValue("")
            End If
        End If
        ' An empty path checks "\soffice.com", which fails, so the function returns "" rather than
        ' a partial path.
        If IO.File.Exists(strPath & "\soffice.com") = True Then
            GetPathToWriter = strPath
        Else
            GetPathToWriter = ""
        End If

    End Function

    Public Function GetPathToKindlePreviewerApp() As String
        On Error Resume Next

        Dim KeyVal = My.Computer.Registry.CurrentUser.OpenSubKey("SOFTWARE\Amazon\Kindle Previewer 3")
        Dim strPath As String
        If KeyVal IsNot Nothing Then
            strPath = KeyVal.GetValue("")
        End If

        ' The folder is returned only if the previewer executable is really present, so a stale
        ' registry entry yields "".
        If IO.File.Exists(strPath & "\Kindle Previewer 3.exe") = True Then
            GetPathToKindlePreviewerApp = strPath
        Else
            GetPathToKindlePreviewerApp = ""
        End If
    End Function

    Public Function GetPathToCalibreApp() As String
        On Error Resume Next

        Dim strPath As String

        ' First, Let's look for ebook-convert.exe in the same folder where calibre.exe is installed.
        Dim KeyVal = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\calibre 64bit\Installer")
        If KeyVal IsNot Nothing Then
            strPath = KeyVal.GetValue("InstallPath") ' e.g. "C:\Program Files\Calibre2"
        End If
        If IO.File.Exists(strPath & "\ebook-convert.exe") = True Then
            Return strPath
        End If

        ' Second, Let's look for ebook-convert.exe in the users CurrentUser drives.
        KeyVal = My.Computer.Registry.CurrentUser.OpenSubKey("Software\calibre\calibre\Capabilities\shell\open\command")
        If KeyVal IsNot Nothing Then
            strPath = KeyVal.GetValue("")
        End If
        ' The quoted command looks like "C:\Apps\Cal\calibre.exe" "%1"; the lazy group stops
        ' before the separator, which the unescaped dot also matches, so group 1 is C:\Apps\Cal.
        Dim appPathMatch As Match = Regex.Match(strPath, """(.*?).calibre.exe""")
        If appPathMatch IsNot Nothing Then
            If appPathMatch.Success Then
                strPath = appPathMatch.Groups(1).Value
            End If
        End If
        If IO.File.Exists(strPath & "\ebook-convert.exe") = True Then
            Return strPath
        End If

        ' Third, no other options remain.  calibre doesn't seem to be installed.
        Return ""

    End Function

    Public Function ConvertSharepointPath(FilePath As String) As String
        Dim strBookTitle As String, strFileNameWOExt As String, strFileExt As String
        Dim strSharepointFilePath As String
        Dim strLocalPathEnding As String, strLocalFilePath As String
        Dim strLocalFullPath As String

        strSharepointFilePath = FilePath

        strLocalPathEnding = Right(strSharepointFilePath, Len(strSharepointFilePath) - (InStr(1, strSharepointFilePath, ".sharepoint.com/sites/") + Len(".sharepoint.com/sites/") - 1))
        strLocalPathEnding = Replace(strLocalPathEnding, "/", "\")


        ' After slash conversion, Team\Shared Documents\a.docx becomes Team - Documents\a.docx,
        ' matching how synced library folders are named.
        strLocalPathEnding = Replace(strLocalPathEnding, "\Shared ", " - ")
        ' Find the users primary OneDrive folder
        strLocalFilePath = Environ("OneDriveCommercial")
        strLocalFilePath = Left(strLocalFilePath, InStr(1, strLocalFilePath, "OneDrive - ") - 1) & Right(strLocalFilePath, Len(strLocalFilePath) - (InStr(1, strLocalFilePath, "OneDrive - ") + Len("OneDrive - ") - 1)) _
                & "\" & strLocalPathEnding
        ' strLocalFilePath already ends with the path ending, which holds the file name.
        strLocalFullPath = strLocalFilePath
        FrmWordToEPUB.logger.Debug("Sharepoint Full Name: " & FilePath)
        FrmWordToEPUB.logger.Debug("File Name: " & strBookTitle)
        FrmWordToEPUB.logger.Debug("File Name w/o Ext: " & strFileNameWOExt)
        FrmWordToEPUB.logger.Debug("File Ext: " & strFileExt)
        FrmWordToEPUB.logger.Debug("Sharepoint File Path: " & strSharepointFilePath)
        FrmWordToEPUB.logger.Debug("Local Path Ending: " & strLocalPathEnding)
        FrmWordToEPUB.logger.Debug("Local File Path: " & strLocalFilePath)
        FrmWordToEPUB.logger.Debug("Local Full Path: " & strLocalFullPath)

    End Function
    Public Function ConvertToLocalFilePath(strFileURL As String) As String
        On Error Resume Next
        Dim strCMDDir As String, i As Integer

        Dim strEnvironVar As String = ""
        Dim strRemainingPath As String = ""

        Dim iLoc As Integer, j As Integer, iSlash As Integer
        Dim shl As Object = Nothing
        Dim fileSystem As Object = Nothing
        shl = CreateObject("WScript.Shell")
        ' Roots are tried in a fixed order, commercial, then consumer, then generic, and the first
        ' candidate that exists on disk wins.
        For i = 1 To 3
            Select Case i
                Case 1 : strEnvironVar = "OneDriveCommercial"
                Case 2 : strEnvironVar = "OneDriveConsumer"
                Case 3 : strEnvironVar = "OneDrive"
            End Select

            ' RegRead raises an error for a missing value; On Error Resume Next skips the
            ' assignment and the loop carries on.
            strCMDDir = shl.RegRead("HKEY_CURRENT_USER\Environment\" & strEnvironVar)

            If strCMDDir <> Nothing Then
                If InStr(1, strFileURL, "my.sharepoint.com") <> 0 Then
                    ' For .../personal/u/Documents/Books/a.docx, iLoc points just past
                    ' "/Documents", leaving /Books/a.docx.
                    iLoc = InStr(1, strFileURL, "/Documents") + Len("/Documents")
                    strRemainingPath = Mid(strFileURL, iLoc, Len(strFileURL) - iLoc + 1)
                End If

                If InStr(1, strFileURL, "d.docs.live.net") <> 0 Then
                    j = 1
                    iSlash = 1
                    While j <= 4
                        iSlash = InStr(iSlash + 1, strFileURL, "/")
                        j = j + 1
                    End While
                    strRemainingPath = Mid(strFileURL, iSlash, Len(strFileURL) - iSlash + 1)
                End If
            End If

            ' strRemainingPath is not reset between passes, so each root is combined with the tail
            ' found earlier.
            If Len(strRemainingPath) > 0 Then
                strRemainingPath = Replace(strRemainingPath, "/", "\")
                ConvertToLocalFilePath = strCMDDir & strRemainingPath
                If fileSystem Is Nothing Then
                    fileSystem = CreateObject("Scripting.FileSystemObject")
                End If
                If fileSystem.FileExists(ConvertToLocalFilePath) Then
                    Exit For
                End If
            End If
        Next

        ' Rechecked because the loop can end with the last unverified candidate still assigned as
        ' the result.
        If File.Exists(ConvertToLocalFilePath) = False Then
            ConvertToLocalFilePath = ""
            Dim RootKey1 As String = "Software\Microsoft\OneDrive\Accounts"
            Dim Key1 As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(RootKey1)
            If Key1 IsNot Nothing Then
                Dim strAccountFolder As String
                ' Each value name under Accounts\<account>\Tenants\<tenant> is treated as a local
                ' root folder for that tenant.
                For Each strAccountFolder In Key1.GetSubKeyNames
                    FrmWordToEPUB.logger.Debug(strAccountFolder)

                    Dim Key2 As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(RootKey1 & "\" & strAccountFolder & "\Tenants")
                    If Key2 IsNot Nothing Then
                        Dim strTenantsFolder As String
                        For Each strTenantsFolder In Key2.GetSubKeyNames
                            FrmWordToEPUB.logger.Debug(" --- " & strTenantsFolder)
                            Dim Key3 As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(RootKey1 & "\" & strAccountFolder & "\Tenants\" & strTenantsFolder)
                            If Key3 IsNot Nothing Then
                                Dim strTenantsValueName As String
                                For Each strTenantsValueName In Key3.GetValueNames
                                    FrmWordToEPUB.logger.Debug(" ------ " & strTenantsValueName)
                                    ' Cuts the URL at the 4th, 5th and 6th slash; for
                                    ' .../sites/Team/Shared Documents/a.docx the tails are
                                    ' /Team/Shared Documents/a.docx, /Shared Documents/a.docx and
                                    ' /a.docx. Tails keep forward slashes, which Windows path APIs
                                    ' accept as separators.
                                    For j = 4 To 6
                                        i = GetNthIndex(strFileURL, "/", j)
                                        ' GetNthIndex returns -1 when the URL has fewer slashes,
                                        ' so such cut points are skipped.
                                        If i > 0 Then
                                            Dim strFilePortion As String = strFileURL.Substring(i)
                                            FrmWordToEPUB.logger.Debug(" ----?? " & strTenantsValueName & strFilePortion)
                                            If File.Exists(strTenantsValueName & strFilePortion) = True Then
                                                ConvertToLocalFilePath = strTenantsValueName & strFilePortion
                                                FrmWordToEPUB.logger.Debug("Located the file in the local folder : " & ConvertToLocalFilePath)
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' Exit For leaves only the innermost loop, so each enclosing
                                    ' level checks for a result and breaks out in turn.
                                    If ConvertToLocalFilePath <> "" Then
                                        Exit For
                                    End If
                                Next
                            End If
                            If ConvertToLocalFilePath <> "" Then
                                Exit For
                            End If
                        Next
                    End If
                    If ConvertToLocalFilePath <> "" Then
                        Exit For
                    End If
                Next
            End If

            ' The user is told when no local copy was found, and the function returns "".
            If ConvertToLocalFilePath = "" Then
                ' Throw a MsgBox to say that the file wasn't found in either OneDrive Commercial or OneDrive Consumer folders...
                MsgBox(My.Resources.Resource.FrmSaveAsEPUB_ConvertToLocalFilePath_File_could_not_be_found_in_any_OneDrive_folders)
            End If
        End If

        ' Releases the late-bound COM objects created for registry and file checks.
        shl = Nothing
        fileSystem = Nothing

    End Function
    ''' <summary>
    ''' Returns the zero-based index of the n-th occurrence of t, or -1 when there are fewer; n of
    ''' zero or less also gives -1, because the count is compared only after it is incremented.
    ''' </summary>
    Public Function GetNthIndex(s As String, t As Char, n As Integer) As Integer
        Dim count As Integer = 0
        For i As Integer = 0 To s.Length - 1
            If s(i) = t Then
                count += 1
                If count = n Then
                    Return i
                End If
            End If
        Next
        Return -1
    End Function
    Public Function RemoveDateIdentifier(versionID As String) As String
        If versionID <> "" Then
            Try
                ' Drops the last eight characters; "1.5.0_12345678" becomes "1.5.0_". Input
                ' shorter than eight makes Left throw, which the Catch turns into "".
                RemoveDateIdentifier = Left(versionID, Len(versionID) - 8)
            Catch ex As Exception
                RemoveDateIdentifier = ""
            End Try
        Else
            RemoveDateIdentifier = ""
        End If
    End Function
    Public Function GetBuild(versionID As String) As String
        Try
            ' Returns the text after the first "+", so "1.5.0+42" gives "42"; with no "+" InStr
            ' returns 0 and the whole string comes back.
            GetBuild = Mid(versionID, InStr(versionID, "+") + 1)
        Catch ex As Exception
            GetBuild = ""
        End Try
    End Function

    Public Function GetLanguageFromID(ID As Long) As String
        ' An unknown ID makes Item throw; the error is ignored and the function returns Nothing.
        On Error Resume Next
        Return languageHashTable.Item(ID)
    End Function

    Public Function GetLanguageCodeFromID(ID As Long) As String
        ' "English: EN-US" yields "en-us". An unknown ID (Nothing) or a value without a colon
        ' makes this line throw.
        Return GetLanguageFromID(ID).Split(":")(1).Trim.ToLower
    End Function

End Module
