Imports System.Net

''' <summary>
''' Asks the update server for the latest release. The server is the folder or web address in the
''' UpdateFeedURL setting, holding plain files: version.txt (the latest version, in the same form as
''' AppVersion), blurb.txt, release_notes.txt and the installer setup.exe.
''' </summary>
Module Updater

    Private Function FeedAddress(fileName As String) As String
        Return My.Settings.UpdateFeedURL.TrimEnd("/"c) & "/" & fileName
    End Function

    ''' <summary>
    ''' The latest version on the server, such as "1.0.12+2312150", or "" when the check fails.
    ''' </summary>
    Public Function LatestVersion() As String
        Return ReadFeedText("version.txt")
    End Function

    ''' <summary>
    ''' What the latest version brings, shown under the update message; "" when it cannot be read.
    ''' </summary>
    Public Function LatestVersionBlurb() As String
        Return ReadFeedText("blurb.txt")
    End Function

    Private Function ReadFeedText(fileName As String) As String
        ' An empty UpdateFeedURL means no check
        If My.Settings.UpdateFeedURL = "" Then Return ""
        Try
            Using client As New WebClient()
                Return client.DownloadString(FeedAddress(fileName)).Trim()
            End Using
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when reading " & fileName & " from the update feed: " & ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Downloads the installer of the latest version into the temp folder and starts it.
    ''' </summary>
    Public Sub UpdateSoftware(currentVersion As String, newVersion As String)
        Dim installer As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\SaveasEPUB-setup.exe"
        FrmWordToEPUB.logger.Debug("Updating from version " & currentVersion & " to " & newVersion)
        Try
            Using client As New WebClient()
                client.DownloadFile(FeedAddress("setup.exe"), installer)
            End Using
            Process.Start(installer)
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when updating: " & ex.Message)
            MsgBox(My.Resources.Resource.Updater_UpdateSoftware_Error_downloading_the_update__please_try_later)
        End Try
    End Sub

    ''' <summary>
    ''' Downloads the release notes of the latest version into the temp folder and opens them.
    ''' </summary>
    Public Sub LoadPreviewOfReleaseNotes()
        Dim notes As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\Release_notes_preview.txt"
        Try
            Using client As New WebClient()
                client.DownloadFile(FeedAddress("release_notes.txt"), notes)
            End Using
            Process.Start(OpenWithDesktop(New ProcessStartInfo(notes)))
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when loading the release notes: " & ex.Message)
            MsgBox(My.Resources.Resource.Updater_LoadPreviewOfReleaseNotes_Error_downloading_the_release_notes__please_try_later)
        End Try
    End Sub

End Module
