' Prepares the application before its main form appears: it sets up log4net with a log file in the
' user's temp folder, checks that the per-user settings file can be loaded, and chooses the
' interface language. The startup handler fills the static logger and UIcode fields on
' FrmWordToEPUB, which the rest of the program reads. If the settings file is corrupt, the handler
' offers to delete it and then ends the process. On a first run it guesses the language from the
' current culture and saves it. The saved display name is then mapped to a two-letter culture
' code, which becomes the thread's UI culture.
Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Threading

Namespace My
    Partial Class MyApplication
        ' The single-instance listener creates its first window-system object before OnInitialize runs.
        ' Under Mono the drawing library then opens and closes a display connection just before the
        ' window system opens its own; a display server left without clients resets and refuses that
        ' one, and the start ends. Enabling the visual styles here first, as OnInitialize does, opens
        ' the window system's connection first and keeps it open.
        Shared Sub New()
            System.Windows.Forms.Application.EnableVisualStyles()
        End Sub

        ''' <summary>
        ''' The order matters here: logging comes first so later steps can log, the settings file is
        ''' checked before any My.Settings read, and the UI culture is set last, before the main
        ''' form loads its localized resources.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' Any failure while setting up logging is swallowed so that startup carries on.
            Try
                ' This is set before Configure so the property already holds the temp-folder path
                ' when the XML configuration is read.
                log4net.GlobalContext.Properties("LogFileName") = My.Computer.FileSystem.SpecialDirectories.Temp & "\wordtoepublog"
                log4net.Config.XmlConfigurator.Configure()
                FrmWordToEPUB.logger = log4net.LogManager.GetLogger("log4net")
                FrmWordToEPUB.logger.Debug("********************************************************************************************************************")
                FrmWordToEPUB.logger.Debug("WordToEPUB - Start")
            Catch ex As Exception

            End Try
            Try
                ' Opening the per-user configuration parses the user settings file, so a corrupt
                ' file throws ConfigurationErrorsException here, before My.Settings is read
                ' further down.
                Dim config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoamingAndLocal)
                FrmWordToEPUB.logger.Debug("Settings file is at: " & config.FilePath)
            Catch excp As ConfigurationErrorsException
                FrmWordToEPUB.logger.Debug("Exception thrown when reading path to settings file: " & excp.Message)
                FrmWordToEPUB.logger.Debug("Inner exception: " & excp.BareMessage)
                ' Filename names the file that failed to parse; it is used both for deletion and
                ' for the clipboard offer.
                Dim path As String = excp.Filename
                FrmWordToEPUB.logger.Debug("Settings file is: " & path)
                If MessageBox.Show("Your user settings file has become corrupted and WordToEPUB cannot start." & vbCrLf & vbCrLf & "Select Yes to reset your user settings." & vbCrLf & vbCrLf & "Select No If you wish to attempt manual repair or to rescue information before proceeding.", "Corrupt user settings", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                    Try
                        ' The file is deleted permanently rather than recycled. A cancelled prompt
                        ' does nothing, and other errors are caught and logged.
                        My.Computer.FileSystem.DeleteFile(path, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                    Catch deleteExcp As Exception
                        FrmWordToEPUB.logger.Debug("Exception when attempting to delete settings file: " & deleteExcp.Message)
                    End Try
                    ' Existence is checked afterwards because the delete may have failed or been
                    ' cancelled without raising anything here.
                    If Not My.Computer.FileSystem.FileExists(path) Then
                        MsgBox("I think that's fixed, please now restart WordToEPUB")
                    Else
                        MsgBox("Unable to delete settings file")
                    End If
                ElseIf MessageBox.Show("Your user settings file is" & vbCrLf & vbCrLf & path & vbCrLf & vbCrLf & "Copy the filename to the clipboard?", "Corrupt user settings", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                    My.Computer.Clipboard.SetText(path)
                End If
                ' Every path through this handler ends the process, so startup never continues
                ' with an unreadable settings file; the user has to start the program again.
                Environment.Exit(0)

            End Try

            Try
                ' A failure reading the count is only logged, and the settings file path is
                ' fetched again for the log.
                FrmWordToEPUB.logger.Debug("Launch count " & My.Settings.LaunchCount)
            Catch ex As Exception
                FrmWordToEPUB.logger.Debug("Exception thrown reading launch count: " & ex.Message)
                Dim config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoamingAndLocal)
                FrmWordToEPUB.logger.Debug("Settings file is at: " & config.FilePath)
            End Try

            ' A value of zero or less triggers the guess below; this method itself never changes
            ' LaunchCount.
            If My.Settings.LaunchCount < 1 Then 'First time the program has been run or reset
                SharedCode.BuildLanguageHashTable() 'Build the language hash table so we can display the name of the language in the user interface language
                'Try to guess where we are based on the current culture info.
                Dim lang As String = SharedCode.GetLanguageFromID(CultureInfo.CurrentCulture.LCID)
                ' Guards Left against an empty or one-character result, or none for an unknown culture. Only the first two letters
                ' are compared, lowercased, so a value beginning "De" gives "de" and selects
                ' Deutsch.
                If Len(lang) > 1 Then
                    lang = Left(lang, 2).ToLower
                    FrmWordToEPUB.logger.Debug("Language detected as " & lang)
                    ' There is no Case Else, so a code such as "zh" matches nothing.
                    ' InterfaceLanguage keeps its current value, which is still saved and then
                    ' resolved by the chain below.
                    Select Case lang
                        Case "en"
                            My.Settings.InterfaceLanguage = "English"
                        Case "es"
                            My.Settings.InterfaceLanguage = "Español"
                        Case "fr"
                            My.Settings.InterfaceLanguage = "Français"
                        Case "de"
                            My.Settings.InterfaceLanguage = "Deutsch"
                        Case "it"
                            My.Settings.InterfaceLanguage = "Italiano"
                        Case "pt"
                            My.Settings.InterfaceLanguage = "Português"
                        Case "nl"
                            My.Settings.InterfaceLanguage = "Nederlands"
                        Case "sv"
                            My.Settings.InterfaceLanguage = "Svenska"
                        Case "fi"
                            My.Settings.InterfaceLanguage = "Suomi"
                        Case "da"
                            My.Settings.InterfaceLanguage = "Dansk"
                        Case "ru"
                            My.Settings.InterfaceLanguage = "Pусский (Russian)"
                        Case "hi"
                            My.Settings.InterfaceLanguage = "हिंदी (Hindi)"
                        Case "ja"
                            My.Settings.InterfaceLanguage = "日本語 (Japanese)"
                        Case "ko"
                            My.Settings.InterfaceLanguage = "한국인 (Korean)"
                        Case "el"
                            My.Settings.InterfaceLanguage = "Ελληνικά (Greek)"
                        Case "tk"
                            My.Settings.InterfaceLanguage = "Türkmençe"
                    End Select
                    FrmWordToEPUB.logger.Debug("First run, set UI language to " & My.Settings.InterfaceLanguage)
                    My.Settings.Save()
                End If
            End If
            FrmWordToEPUB.logger.Debug("Interface language setting is " & My.Settings.InterfaceLanguage)
            ' This maps each display name back to its culture code, so these strings must match
            ' the ones assigned above character for character; for example "Deutsch" gives "de".
            If My.Settings.InterfaceLanguage = "English" Then
                FrmWordToEPUB.UIcode = "en"
            ElseIf My.Settings.InterfaceLanguage = "Español" Then
                FrmWordToEPUB.UIcode = "es"
            ElseIf My.Settings.InterfaceLanguage = "Français" Then
                FrmWordToEPUB.UIcode = "fr"

            ElseIf My.Settings.InterfaceLanguage = "Deutsch" Then
                FrmWordToEPUB.UIcode = "de"
            ElseIf My.Settings.InterfaceLanguage = "Italiano" Then
                FrmWordToEPUB.UIcode = "it"
            ElseIf My.Settings.InterfaceLanguage = "Português" Then
                FrmWordToEPUB.UIcode = "pt"
            ElseIf My.Settings.InterfaceLanguage = "Nederlands" Then
                FrmWordToEPUB.UIcode = "nl"
            ElseIf My.Settings.InterfaceLanguage = "Svenska" Then
                FrmWordToEPUB.UIcode = "sv"
            ElseIf My.Settings.InterfaceLanguage = "Suomi" Then
                FrmWordToEPUB.UIcode = "fi"
            ElseIf My.Settings.InterfaceLanguage = "Dansk" Then
                FrmWordToEPUB.UIcode = "da"
            ElseIf My.Settings.InterfaceLanguage = "Pусский (Russian)" Then
                FrmWordToEPUB.UIcode = "ru"
            ElseIf My.Settings.InterfaceLanguage = "हिंदी (Hindi)" Then
                FrmWordToEPUB.UIcode = "hi"
            ElseIf My.Settings.InterfaceLanguage = "日本語 (Japanese)" Then
                FrmWordToEPUB.UIcode = "ja"
            ElseIf My.Settings.InterfaceLanguage = "한국인 (Korean)" Then
                FrmWordToEPUB.UIcode = "ko"
            ElseIf My.Settings.InterfaceLanguage = "Ελληνικά (Greek)" Then
                FrmWordToEPUB.UIcode = "el"
            ElseIf My.Settings.InterfaceLanguage = "Türkmençe" Then
                FrmWordToEPUB.UIcode = "tk"
            Else
                ' Any unrecognised or empty setting falls back to English and is saved, so the
                ' next start takes the English branch directly.
                FrmWordToEPUB.UIcode = "en"
                My.Settings.InterfaceLanguage = "English"
                My.Settings.Save()
                FrmWordToEPUB.EPUBmetadataA11ySummary = "en"
            End If
            FrmWordToEPUB.logger.Debug("Setting the UI culture to " & FrmWordToEPUB.UIcode)
            ' Setting the UI culture on this thread makes resource lookups for forms created
            ' afterwards use the chosen language; for instance "tk" selects Turkmen resources
            ' where they exist.
            Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(FrmWordToEPUB.UIcode) 'Sets the UI language
            FrmWordToEPUB.logger.Debug("Finished MyApplication_Startup")
        End Sub

    End Class
End Namespace
