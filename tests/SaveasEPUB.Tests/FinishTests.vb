Imports Microsoft.Win32

''' <summary>
''' What the program hands to other programs: the headings report, View, the offers and their download
''' sites, the quality-assurance wizard and the Help box, each starting the stand-ins of stubs/apps and
''' noting what they got.
''' </summary>
Public Class FinishTests
    Implements IDisposable
    Private ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "../../../../../stubs"))
    Private ReadOnly Apps As String = Path.Combine(Stubs, "apps")
    Private ReadOnly StandInsLog As String = Path.Combine(Path.GetTempPath(), "stand-ins.log")
    ' Answers Yes to any message box (a modal form), so that a job that fails fails its test instead of blocking it.
    Private WithEvents BoxCloser As New Timer With {.Interval = 1000, .Enabled = True}

    Private Sub BoxCloser_Tick(sender As Object, e As EventArgs) Handles BoxCloser.Tick
        For Each box In Application.OpenForms.OfType(Of Form).Where(Function(f) f.Modal).ToList()
            box.DialogResult = DialogResult.Yes
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        BoxCloser.Dispose()
    End Sub

    Public Sub New()
        ' The desktop's opener (the xdg-open stand-in) is found on the PATH, as on a desktop.
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(Apps) Then
            Environment.SetEnvironmentVariable("PATH", Apps & ":" & Environment.GetEnvironmentVariable("PATH"))
        End If
        File.Delete(StandInsLog)
    End Sub

    Private Function ConvertADocument(name As String) As String
        Prepare(MakeDocument(name, "# Finish" & vbLf & vbLf & "Text." & vbLf))
        Assert.True(Main.ConvertFromWord(True) >= 1)
        Return Main.Output.Replace("\", "/")
    End Function

    ''' <summary>Clicks the button as the user does, also on a form that is not shown.</summary>
    Private Sub Click(button As Button)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
    End Sub

    ''' <summary>Waits up to 10 s until every line has been noted by the stand-ins started.</summary>
    Private Sub AssertStandInsGot(ParamArray lines As String())
        Dim noted As String = ""
        For tries = 1 To 50
            If File.Exists(StandInsLog) Then noted = File.ReadAllText(StandInsLog)
            If lines.All(Function(line) noted.Contains(line)) Then Exit For
            Threading.Thread.Sleep(200)
        Next
        For Each line In lines
            Assert.Contains(line, noted)
        Next
    End Sub

    <Fact>
    Public Sub ViewOpensTheEPUBWithTheDesktopsReader()
        Dim epub = ConvertADocument("view.docx")
        Click(Main.btnView)
        AssertStandInsGot("xdg-open stand-in opened " & epub)
    End Sub

    <Fact>
    Public Sub TheChoicesDialogOpensTheHeadingsReportWithTheDesktopsBrowser()
        Prepare(MakeDocument("report.docx", "# Report" & vbLf & vbLf & "Text." & vbLf))
        ConvertThroughDialog(Sub(dialog)
                                 dialog.btnMore.PerformClick()
                                 dialog.tabMoreOptions.SelectedTab = dialog.pageHeadings
                                 dialog.btnOpenReportInBrowser.PerformClick()
                                 dialog.btnCancel.PerformClick()
                             End Sub)
        AssertStandInsGot("xdg-open stand-in opened file://" & Main.TempSpace.Replace("\", "/") & "/WordToEPUBheadingsReport")
    End Sub

    <Fact>
    Public Sub YesToVisitTheDownloadSiteOpensItWithTheDesktopsBrowser()
        ' Sigil is neither in the programs' folders nor on the desktop (which may be missing), so the offer asks to visit its download site
        Save_as_EPUB.Settings.Default.PathToSigil = ""
        Main.wizardStep = -2
        Click(Main.btnAction)
        AssertStandInsGot("xdg-open stand-in opened https://sigil-ebook.com/")
    End Sub

    <Fact>
    Public Sub TheOffersAndTheWizardStepsStartTheirProgramsWithTheEPUB()
        Dim epub = ConvertADocument("wizard.docx")
        With Save_as_EPUB.Settings.Default
            .OfferMobiFormat = True
            .PathToSigil = Path.Combine(Apps, "Sigil.exe")
            .PathToEPUBchecker = Path.Combine(Apps, "EPUB-Checker.exe")
            .PathToAce = Path.Combine(Apps, "Ace by DAISY.exe")
            .PathToThorium = Path.Combine(Apps, "Thorium.exe")
        End With
        ' Where calibre's installer registers it; the program looks for ebook-convert beside it.
        Dim made = Registry.CurrentUser.OpenSubKey("Software\calibre") Is Nothing
        Dim command = Registry.CurrentUser.CreateSubKey("Software\calibre\calibre\Capabilities\shell\open\command")
        Dim registered = command.GetValue("")
        command.SetValue("", """" & Apps & "/calibre.exe"" ""%1""")
        Try
            Main.wizardStep = -2
            ' Sigil, Next, MOBI, Next, start the wizard, EPUB-Checker, Next, Ace, Next, Thorium.
            For Each button In {Main.btnAction, Main.btnNext, Main.btnAction, Main.btnNext, Main.btnAction, Main.btnAction, Main.btnNext, Main.btnAction, Main.btnNext, Main.btnAction}
                Click(button)
            Next
        Finally
            ' Only what the test made goes; a calibre registered before keeps its entry.
            If made Then
                Registry.CurrentUser.DeleteSubKeyTree("Software\calibre")
            ElseIf registered Is Nothing Then
                command.DeleteValue("")
            Else
                command.SetValue("", registered)
            End If
        End Try
        Assert.Equal(3, Main.wizardStep)
        Assert.True(File.Exists(Path.ChangeExtension(epub, ".mobi")))
        AssertStandInsGot("Sigil stand-in opened " & epub, "EPUB-Checker stand-in opened " & epub, "Ace stand-in opened " & epub, "Thorium Reader stand-in opened " & epub)
    End Sub

    <Fact>
    Public Sub HelpShowsTheAboutTextAndOpensTheFilesThatShipWithTheProgram()
        Using help As New Save_as_EPUB.Help
            help.Show()
            Assert.Contains(File.ReadLines(Path.Combine(Application.StartupPath, "About-en.txt")).First, help.txtAboutText.Text)
            Click(help.btnReleaseNotes)
            Click(help.btnLicenses)
            Click(help.btnEmailFeedback)
        End Using
        AssertStandInsGot(Application.StartupPath & "/Release_notes.txt", Application.StartupPath & "/Licenses.txt", "opened mailto:")
    End Sub
End Class
