''' <summary>
''' The Settings dialog as the Settings buttons open it: OK and Cancel, a preferences file saved and
''' loaded, reset to the defaults, and the check for updates. Each test starts from the defaults and
''' leaves them.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with a logger, the language
    ''' table and reset settings.
    ''' </summary>
    Public Sub New()
        If FrmWordToEPUB.logger Is Nothing Then FrmWordToEPUB.logger = log4net.LogManager.GetLogger("tests")
        SharedCode.BuildLanguageHashTable()
        Settings.Default.Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Taking a list first lets forms close without changing the collection being enumerated.
        For Each shown In Application.OpenForms.OfType(Of FrmSettings).ToList()
            shown.Close()
        Next
        Settings.Default.Reset()
    End Sub

    ''' <summary>Shows the dialog (its default instance) as the Settings buttons do, so its Load runs.</summary>
    Private Function Open() As FrmSettings
        ' The default instance is the same form for each call. Show returns at once, so the test
        ' can fill and click the dialog.
        Dim dialog = Save_as_EPUB.My.MyProject.Forms.FrmSettings
        dialog.Show()
        Return dialog
    End Function

    ''' <summary>
    ''' Clicks the button; each dialog that opens over the settings meanwhile gets the next action,
    ''' on its own loop. Any dialog still open 30 s later is closed, so a test fails instead of hanging.
    ''' </summary>
    Private Sub ClickWithDialogs(button As Button, ParamArray actions As Action(Of Form)())
        Dim handled As New List(Of Form)
        Dim ticks As Integer = 0
        ' PerformClick blocks while a modal dialog runs its own loop, so this timer acts on such
        ' dialogs from a pool thread. It first fires at 500 ms and then every 300 ms, so tick 101
        ' comes after about 30.5 s.
        Using watcher As New Threading.Timer(Sub()
                                                 ticks += 1
                                                 Try
                                                     For Each box In Application.OpenForms.OfType(Of Form).Where(Function(f) f.Visible AndAlso f IsNot button.FindForm() AndAlso TypeOf f IsNot FrmWordToEPUB).ToList()
                                                         If ticks > 100 Then box.BeginInvoke(Sub() box.Close())
                                                         ' A form gets at most one action, taken in order by
                                                         ' handled.Count. Once the actions run out, later
                                                         ' forms are left alone.
                                                         If handled.Contains(box) OrElse handled.Count = actions.Length Then Continue For
                                                         ' BeginInvoke runs the action on the dialog's own
                                                         ' thread.
                                                         box.BeginInvoke(actions(handled.Count), box)
                                                         handled.Add(box)
                                                     Next
                                                 Catch ex As InvalidOperationException ' the forms changed meanwhile: next tick
                                                 End Try
                                             End Sub, Nothing, 500, 300)
            button.PerformClick()
        End Using
        ' Every action must have found a dialog, and no action may be left unused.
        Assert.Equal(actions.Length, handled.Count)
    End Sub

    ''' <summary>Types the full path into a file dialog and accepts it.</summary>
    Private Function ChooseFile(fileName As String) As Action(Of Form)
        Return Sub(f)
                   ' The focused control is assumed to take the path.
                   f.ActiveControl.Text = fileName
                   f.AcceptButton.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub OpensWithTheSavedValuesAndOKSavesAChange()
        ' This is set in memory only, and the dialog shows it on Load.
        Settings.Default.DefaultEPUBPublisher = "Saved Publisher"
        Dim dialog = Open()
        Assert.Equal("Saved Publisher", dialog.txtPublisher.Text)
        dialog.txtPublisher.Text = "Typed Publisher"
        dialog.btnOK.PerformClick()
        ' Reload drops unsaved values, so the check sees only what OK saved.
        Settings.Default.Reload()
        Assert.Equal("Typed Publisher", Settings.Default.DefaultEPUBPublisher)
    End Sub

    <Fact>
    Public Sub CancelKeepsTheOldValue()
        Dim dialog = Open()
        dialog.txtPublisher.Text = "Typed Publisher"
        dialog.btnCancel.PerformClick()
        Assert.False(dialog.Visible)
        ' The default publisher is an empty string, and Cancel leaves it there.
        Assert.Equal("", Settings.Default.DefaultEPUBPublisher)
    End Sub

    <Fact>
    Public Sub SavedPreferencesHoldTheCommentAndComeBackWhenLoaded()
        Directory.CreateDirectory(Folder)
        ' The Guid makes the file name unique for each run.
        Dim file = Path.Combine(Folder, "prefs" & Guid.NewGuid().ToString("N") & ".xml")
        Dim dialog = Open()
        dialog.txtPublisher.Text = "Filed Publisher"
        ' Saving opens the file dialog first and then the comment dialog, so the actions are given
        ' in that order.
        ClickWithDialogs(dialog.btnSavePreferences, ChooseFile(file), Sub(f)
                                                                          CType(f, PrefsFileComment).txtComment.Text = "For the class"
                                                                          CType(f, PrefsFileComment).btnOK.PerformClick()
                                                                      End Sub)
        ' The file holds the comment plus one element for each setting, named after the setting.
        Dim saved = XElement.Load(file)
        Assert.Equal("For the class", saved.Element("Comment").Value)
        Assert.Equal("Filed Publisher", saved.Element("DefaultEPUBPublisher").Value)
        dialog.txtPublisher.Text = "Changed Publisher"
        ClickWithDialogs(dialog.btnLoadPreferences, ChooseFile(file))
        ' Loading updates both the open dialog and the settings.
        Assert.Equal("Filed Publisher", dialog.txtPublisher.Text)
        Assert.Equal("Filed Publisher", Settings.Default.DefaultEPUBPublisher)
    End Sub

    <Fact>
    Public Sub ResetReturnsToTheDefaults()
        Settings.Default.tagAsideBegin = "@start aside@"
        ' Saved so that Load reads the value back.
        Settings.Default.Save()
        Dim dialog = Open()
        Assert.Equal("@start aside@", dialog.txtAsideStart.Text)
        ' Setting DialogResult answers and closes the modal confirmation box.
        ClickWithDialogs(dialog.btnResetPreferences, Sub(box) box.DialogResult = DialogResult.Yes)
        Assert.Equal("@begin aside@", dialog.txtAsideStart.Text)
        Settings.Default.Reload()
        Assert.Equal("@begin aside@", Settings.Default.tagAsideBegin)
    End Sub

    <Fact>
    Public Sub CheckForUpdatesShowsTheVersionTheFeedHoldsAndSkipRemembersIt()
        ' The feed folder is reached by going five levels up from the startup path.
        Dim feed = Path.GetFullPath(Path.Combine(Application.StartupPath, "../../../../../stubs/updatefeed"))
        Dim latest = File.ReadAllText(Path.Combine(feed, "version.txt")).Trim()
        Settings.Default.UpdateFeedURL = New Uri(feed).AbsoluteUri
        Dim message As String = Nothing
        Dim dialog = Open()
        dialog.tabSettings.SelectedTab = dialog.pgeUpdates
        ClickWithDialogs(dialog.btnCheckUpdatesNow, Sub(box)
                                                        message = CType(box, FrmUpdateNow).txtUpdateMessage.Text
                                                        CType(box, FrmUpdateNow).btnSkip.PerformClick()
                                                    End Sub)
        Assert.Contains("Version " & latest & " is now available", message)
        Assert.Contains(File.ReadAllText(Path.Combine(feed, "blurb.txt")).Trim(), message)
        ' Skip stores the offered version, so that version is not offered again.
        Assert.Equal(latest, Settings.Default.CheckNewVersionLaterThan)
    End Sub

    <Fact>
    Public Sub AnEmptyFeedAddressReadsNothing()
        ' A memory appender captures any log events during the call.
        Dim memory As New log4net.Appender.MemoryAppender()
        log4net.Config.BasicConfigurator.Configure(memory)
        Try
            ' After the constructor's Reset, the feed address is empty, and the call returns ""
            ' without logging.
            Assert.Equal("", Updater.LatestVersion())
            Assert.Empty(memory.GetEvents())
        Finally
            ' Logging is reset so the appender doesn't carry over into other tests.
            log4net.LogManager.GetRepository().ResetConfiguration()
        End Try
    End Sub
End Class
