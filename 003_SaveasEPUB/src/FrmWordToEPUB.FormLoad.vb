' Runs once when the main conversion form loads: it keeps the form hidden and out of the taskbar,
' draws the default cover, counts launches, logs system and version details, and records which of
' Word, LibreOffice Writer, Kindle Previewer and Calibre are installed. Launch count and last-run
' version are stored in My.Settings and saved immediately. A first launch of a new version shows
' StartScreen as an "updated" notice, and Cancel there ends the process. When update checks are
' on, the online version is compared as strings with the running version and with a reminder
' threshold. Depending on the BetaVersions setting, either stripped versions or build numbers are
' compared, and FrmUpdateNow may be shown.
Partial Public Class FrmWordToEPUB
    Inherits System.Windows.Forms.Form

    Private Sub WordToEPUB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' This is True only when Shift is held down at the moment the form loads.
        SuperUser = My.Computer.Keyboard.ShiftKeyDown And My.Computer.Keyboard.ShiftKeyDown

        showGUI = True

        ' The form starts fully transparent, hidden and absent from the taskbar; nothing in this
        ' handler makes it visible again.
        Me.Opacity = 0
        Me.Visible = False

        ShowInTaskbar = False

        ' The picture box's size is recorded before the default cover is loaded into it.
        CoverThumbHeight = picCoverImage.Height
        CoverThumbWidth = picCoverImage.Width

        DisplayCover(Application.StartupPath & "\Images\EPUBCoverImage.png")

        ' A stored count of zero or less restarts at 1; otherwise it increments, so a stored 4
        ' becomes 5, and it is saved straight away.
        If My.Settings.LaunchCount > 0 Then
            LaunchCount = My.Settings.LaunchCount + 1
        Else
            LaunchCount = 1
        End If

        My.Settings.LaunchCount = LaunchCount
        My.Settings.Save()

        ' The table is built before the LCID lookup below.
        BuildLanguageHashTable()

        Dim LanguageData As String = GetLanguageFromID(Globalization.CultureInfo.CurrentCulture.LCID)
        logger.Debug("Windows language detected as " & CStr(Globalization.CultureInfo.CurrentCulture.LCID) & "/" & LanguageData)
        logger.Debug("Current culture detected as: " & Threading.Thread.CurrentThread.CurrentUICulture.EnglishName)
        logger.Debug("UI language set to: " & My.Settings.InterfaceLanguage)
        logger.Debug("AvailablePhysicalMemory: " & My.Computer.Info.AvailablePhysicalMemory)
        logger.Debug("AvailableVirtualMemory: " & My.Computer.Info.AvailableVirtualMemory)
        logger.Debug("Operating System Name: " & My.Computer.Info.OSFullName)
        logger.Debug("Operating System Platform: " & My.Computer.Info.OSPlatform)
        logger.Debug("Operating System Version: " & My.Computer.Info.OSVersion)

        logger.Debug("Startup folder: " & Application.StartupPath)

        ' An empty value is set to the running AppVersion.
        If My.Settings.CheckNewVersionLaterThan = "" Then
            'No newer version so default to this version. Should only happen on first run ever.
            My.Settings.CheckNewVersionLaterThan = AppVersion
        End If

        If My.Settings.LastVersionRun = "" Then
            ' Defaulting to AppVersion means that on a first-ever run the welcome check below
            ' finds no difference and shows nothing.
            My.Settings.LastVersionRun = AppVersion
        End If

        Dim VersionAvailableOnline, LatestVersion As String

        ' When update checks are off, LatestVersion is empty and VersionAvailableOnline is never
        ' assigned; the update block below needs a non-empty LatestVersion, so that unassigned
        ' value is never read.
        If My.Settings.CheckForUpdates Then
            VersionAvailableOnline = Updater.LatestVersion()
            LatestVersion = RemoveDateIdentifier(VersionAvailableOnline)
        Else
            LatestVersion = ""
        End If

        Dim LastVersionRun As String = My.Settings.LastVersionRun
        Dim CheckNewVersionLaterThan As String = My.Settings.CheckNewVersionLaterThan
        ' ThisVersion drops the date identifier, while ThisBuild is read from the full AppVersion
        ' string.
        ThisVersion = RemoveDateIdentifier(AppVersion)
        Dim ThisBuild As String = GetBuild(AppVersion)
        PandocVersion = GetPandocVersion()

        logger.Debug(String.Format("AppVersion      : {0}", AppVersion))
        logger.Debug(String.Format("LastVersionRun  : {0}", LastVersionRun))
        logger.Debug(String.Format("Latest online   : {0}", LatestVersion))
        logger.Debug(String.Format("Check Version   : {0}", CheckNewVersionLaterThan))
        logger.Debug(String.Format("Pandoc Version  : {0}", PandocVersion))
        logger.Debug(String.Format("Latest Pandoc   : {0}", LatestPandocVersion()))
        logger.Debug(String.Format("Launch count    : {0}", LaunchCount))

        ' The raw values are logged first and are stripped only afterwards, for the comparisons
        ' below.
        LastVersionRun = RemoveDateIdentifier(LastVersionRun)
        CheckNewVersionLaterThan = RemoveDateIdentifier(CheckNewVersionLaterThan)

        ' This is a String comparison, not a numeric one.
        logger.Debug("Newer version available online? " & CStr((LatestVersion > ThisVersion)))

        logger.Debug("Number of command line arguments is " & CStr(Environment.GetCommandLineArgs.Length))
        logger.Debug("Check for updates is set to " & CStr(My.Settings.CheckForUpdates))

        Try
            ' GetTypeFromProgID returns Nothing when no COM class is registered under that ProgID.
            If Type.GetTypeFromProgID("Word.Application") Is Nothing Then
                WordAppDetected = False
                logger.Debug("Microsoft Word application is NOT detected")
            Else
                WordAppDetected = True
                logger.Debug("Microsoft Word application detected")
            End If
        Catch ex As Exception
            ' Without COM (as under Mono) the lookup throws, and Word counts as not installed.
            WordAppDetected = False
            logger.Debug("Microsoft Word application is NOT detected: " & ex.Message)
        End Try

        Dim pathToWriter As String = GetPathToWriter()
        ' Each detector returns an empty string when the application is not found.
        If pathToWriter = "" Then
            WriterAppDetected = False
            logger.Debug("LibreOffice Writer application is NOT detected")
        Else
            WriterAppDetected = True
            logger.Debug("LibreOffice Writer application detected")
            logger.Debug("Path to app is: " & pathToWriter)
        End If

        Dim pathToKindlePreviewer As String = GetPathToKindlePreviewerApp()
        If pathToKindlePreviewer = "" Then
            kindlePreviewerAppDetected = False
            logger.Debug("Kindle Previewer application is NOT detected")
        Else
            kindlePreviewerAppDetected = True
            logger.Debug("Kindle Previewer application detected")
            logger.Debug("Path to app is: " & pathToKindlePreviewer)
        End If

        Dim pathToCalibre As String = GetPathToCalibreApp()
        If pathToCalibre = "" Then
            calibreAppDetected = False
            logger.Debug("Calibre application is NOT detected")
        Else
            calibreAppDetected = True
            logger.Debug("Calibre application detected")
            logger.Debug("Path to app is: " & pathToCalibre)
        End If

        'Show Welcome dialog if this is the first time the current version has been run
        If AppVersion <> My.Settings.LastVersionRun Then
            ' The new version is saved before the dialog opens, so the notice appears only once
            ' per version even if the user cancels.
            My.Settings.LastVersionRun = AppVersion
            My.Settings.Save()

            ' These lines set StartScreen up as an "updated" notice, with the welcome text,
            ' opt-out checkbox and extra buttons hidden.
            StartScreen.txtWelcome.Visible = False
            StartScreen.txtUpdated.Visible = True
            StartScreen.chkNoStartMessage.Visible = False

            StartScreen.btnCancel.Visible = False
            StartScreen.btnHelp.Visible = False
            StartScreen.btnSettings.Visible = False

            StartScreen.txtVersion.Text = "Version: " & ThisVersion & " build " & ThisBuild

            ' The title changes only when the app has been launched before this run.
            If LaunchCount > 1 Then
                StartScreen.Text = "WordToEPUB - " & StartScreen.txtUpdated.Text
            End If

            StartScreen.ShowDialog()

            If StartScreen.DialogResult = DialogResult.Cancel Then
                ' Cancel ends the whole process at once with exit code 0, before any update check.
                Environment.Exit(0)
            End If

            ' After the dialog closes, the version text is reset without the build number.
            StartScreen.txtVersion.Text = "Version: " & ThisVersion

        End If

        Try
            ' GetCommandLineArgs includes the executable path, so this allows at most one real
            ' argument.
            If My.Settings.CheckForUpdates And Environment.GetCommandLineArgs.Count <= 2 And LatestVersion <> "" Then

                'Have the live version number and inform of an update if required
                If My.Settings.BetaVersions = False Then
                    ' Both are String comparisons of stripped versions, and the prompt appears
                    ' only if the online version is newer than the reminder threshold and than the
                    ' running version.
                    If LatestVersion > CheckNewVersionLaterThan And LatestVersion > ThisVersion Then
                        'A new version is available online and the user wants to be reminded of it.
                        FrmUpdateNow.ShowDialog()
                    End If
                Else
                    'Also notify users of beta versions of the update
                    'Compare beta version to beta version and release version to release version.

                    Dim BuildFromOnline As String = GetBuild(VersionAvailableOnline)
                    ' The threshold's build is read from the unstripped setting, not from the
                    ' stripped local copy.
                    Dim CheckNewVersionLaterThanBuild As String = GetBuild(My.Settings.CheckNewVersionLaterThan)

                    If BuildFromOnline > CheckNewVersionLaterThanBuild And BuildFromOnline > ThisBuild Then
                        'A new version is available online and the user wants to be reminded of it.
                        FrmUpdateNow.ShowDialog(Me)
                    End If

                End If
            End If
        Catch ex As Exception
            ' Any failure during the check is logged, and loading carries on.
            logger.Debug("Exception when version checking : " & ex.Message)
        End Try

        ' Button captions come from the resource file, so they follow the resource culture in use.
        btnNext.Text = My.Resources.NextButtonText
        btnPrevious.Text = My.Resources.PreviousButtonText
        btnOK.Text = My.Resources.OKButtonText
        btnOpenFolder.Text = My.Resources.OpenFolderText

    End Sub

End Class
