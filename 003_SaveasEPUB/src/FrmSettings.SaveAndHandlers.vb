' Saves the settings form's controls into the persisted application settings and handles the
' form's other buttons and option changes. The OK handler copies each control into My.Settings. It
' also copies a few values into FrmWordToEPUB and ConversionChoices so the running session uses
' them at once, then saves, warns when the interface language changed, and closes the form. The
' cover image path is kept in picCoverImage.AccessibleDescription: browsing writes the chosen path
' there, MaybeShowThumbnail reads it to size and show a preview, and OK stores it as the default
' cover. Other handlers launch external installers, check for updates, pick a stylesheet and
' toggle pre-release updates after repeated clicks.
Imports Ionic.Zip
Imports Microsoft.Win32

Imports System.IO
Imports System.Security.Permissions

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every setting is assigned before My.Settings.Save is called, and the form closes only after
    ''' saving, so a value read after this handler returns is the persisted one.
    ''' </summary>
    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        My.Settings.ReplaceSpaceInEPUBFilename = chkUnderlineInEPUBFilename.Checked
        My.Settings.UseSourceAsDefaultOutputFolder = chkDefaultUseSourceFolder.Checked
        My.Settings.DefaultIncludeTitlePageInline = chkIncludeTitlePageInline.Checked
        My.Settings.DefaultDeleteWordTOC = chkDeleteWordTOC.Checked
        My.Settings.DefaultGenerateInlineTOC = chkGenerateInlineTOC.Checked
        My.Settings.DetectLanguageChanges = radDetectLanguage.Checked
        My.Settings.DefaultEPUBLanguage = cboLanguage.SelectedItem
        My.Settings.DefaultEPUBDirectionRTL = radRTL.Checked
        My.Settings.DefaultSplit = cboSplitHTMLHeading.SelectedItem
        My.Settings.DefaultTOCDepth = cboTOCdepth.SelectedItem
        My.Settings.convertAllImagesToJPG = chkConvertAllImages.Checked
        If radWebP.Checked Then
            My.Settings.DefaultImageConversionType = "WebP"
        Else
            My.Settings.DefaultImageConversionType = "JPG"
        End If
        My.Settings.DefaultOriginalImageDimensions = chkOriginalImageDimensions.Checked
        My.Settings.CleanWordXML = chkMergeTextRuns.Checked
        My.Settings.FormatXHTML = radPrettifyXHTML.Checked
        My.Settings.tagDetailsBegin = txtDetailsStart.Text
        My.Settings.tagDetailsEnd = txtDetailsEnd.Text
        My.Settings.tagAsideBegin = txtAsideStart.Text
        My.Settings.tagAsideEnd = txtAsideEnd.Text
        ' The two markers are trimmed, but the details and aside begin/end tags above are stored
        ' exactly as typed, including surrounding spaces.
        My.Settings.tagHrMarker = txtHrMarker.Text.Trim
        My.Settings.tagLandmarkMarker = txtLandmarkMarker.Text.Trim
        My.Settings.DefaultEPUBPublisher = txtPublisher.Text
        My.Settings.DefaultEPUBRights = txtRights.Text
        My.Settings.DefaultEPUBSource = txtSource.Text
        My.Settings.DefaultEPUBA11ySummary = txtA11ySummary.Text
        My.Settings.DefaultAddMetadataPage = chkDefaultAddMetadataPage.Checked
        ' These are separate Ifs, not an If/ElseIf chain: only the checked radio writes a value,
        ' and if none is checked the previous DefaultPageNumbersFrom is kept. radNoPageNumbers is
        ' tested further down with the same effect.
        If radWordPageNumbers.Checked Then My.Settings.DefaultPageNumbersFrom = "Word"
        If radHeadersFooters.Checked Then My.Settings.DefaultPageNumbersFrom = "WordHeadersAndFooters"
        If radH6.Checked Then My.Settings.DefaultPageNumbersFrom = "H6"
        If radPageNumberDAISY.Checked Then My.Settings.DefaultPageNumbersFrom = "PNDAISY"
        If rad_PAGE_NUMBER.Checked Then My.Settings.DefaultPageNumbersFrom = "PRINTPAGE"
        ' The ConversionChoices label is rewritten only when the marker text actually changed. For
        ' example, marker "pg" passes "pg#" to SharedCode.ReplaceBetweenSingleQuotes for the
        ' quoted part of the rad_PAGE_NUMBER text.
        If Not My.Settings.PgNumMarked = txtPgNumMarked.Text Then
            My.Settings.PgNumMarked = txtPgNumMarked.Text

            ConversionChoices.rad_PAGE_NUMBER.Text = SharedCode.ReplaceBetweenSingleQuotes(ConversionChoices.rad_PAGE_NUMBER.Text, txtPgNumMarked.Text & "#")
        End If

        If radNoPageNumbers.Checked Then My.Settings.DefaultPageNumbersFrom = "NoPageNumbers"
        My.Settings.DefaultVisiblePageNumbers = chkVisiblePageNumbers.Checked
        My.Settings.PageNumberPrefix = txtPageNumberPrefix.Text
        My.Settings.PageNumberSuffix = txtPageNumberSuffix.Text

        ' As with page numbers, an unchecked group leaves the stored cover option unchanged.
        If radUseFirstPage.Checked Then My.Settings.DefaultCoverImageOption = "FirstPage"
        If radUseImageFromDocument.Checked Then My.Settings.DefaultCoverImageOption = "FromDocument"
        If radUseSelected.Checked Then My.Settings.DefaultCoverImageOption = "UseSelected"
        If radTitleAuthor.Checked Then My.Settings.DefaultCoverImageOption = "UseTitleAndAuthor"
        ' The cover path comes from the picture box's AccessibleDescription, where
        ' btnBrowseCoverImage_Click stores the chosen file, not from the displayed image.
        My.Settings.DefaultCoverImage = picCoverImage.AccessibleDescription
        ' The picture box's current size becomes the bounding box that MaybeShowThumbnail uses to
        ' scale later previews.
        CoverThumbHeight = picCoverImage.Height
        CoverThumbWidth = picCoverImage.Width

        If radStyleByStylesheet.Checked Then
            My.Settings.DefaultStyleMode = "FromStylesheet"
        Else
            My.Settings.DefaultStyleMode = "FromOptions"
        End If
        My.Settings.DefaultCSS = txtCSS.Text
        ' An unchecked justification group keeps the previously stored value.
        If radLeft.Checked Then My.Settings.DefaultTextJustification = "left"
        If radRight.Checked Then My.Settings.DefaultTextJustification = "right"
        If radJustify.Checked Then My.Settings.DefaultTextJustification = "justified"
        If radNothing.Checked Then My.Settings.DefaultTextJustification = "nothing"
        My.Settings.DefaultIndentFirstLine = radIndent.Checked
        My.Settings.DefaultEmbedFont = cboFont.SelectedItem
        My.Settings.IncludeTextColors = chkColors.Checked

        If radHorizontalLines.Checked Then
            My.Settings.DefaultTableStyle = "lines"
        Else
            My.Settings.DefaultTableStyle = "grid"
        End If

        ' The trimmed mappings go both to FrmWordToEPUB, so the current session sees them at once,
        ' and to the settings for later sessions.
        FrmWordToEPUB.MapParaStyleToParaClass = txtMapParagraph.Text.Trim()
        My.Settings.MapParaStyleToParaClass = FrmWordToEPUB.MapParaStyleToParaClass
        FrmWordToEPUB.MapCharStyleToSpanClass = txtMapText.Text.Trim
        My.Settings.MapCharStyleToSpanClass = FrmWordToEPUB.MapCharStyleToSpanClass

        My.Settings.ShowStartScreen = chkStartMessage.Checked
        My.Settings.Advanced = chkAdvanced.Checked

        My.Settings.OfferOtherFormats = chkOfferHTMLFormat.Checked
        My.Settings.OfferMobiFormat = chkOfferMobiFormat.Checked
        My.Settings.VerboseMessages = chkVerbose.Checked
        My.Settings.SaveConversionMessages = chkSaveLog.Checked
        My.Settings.WarningsAlert = chkWarningsAlert.Checked
        My.Settings.OfferSigil = chkSigil.Checked
        My.Settings.QAWizard = chkQAWizard.Checked

        My.Settings.InterfaceLanguage = cboUILanguage.SelectedItem
        My.Settings.CheckForUpdates = chkCheckUpdates.Checked
        My.Settings.BetaVersions = chkBetaVersions.Checked

        FrmWordToEPUB.logger.Debug("Saving preferences")
        My.Settings.Save()

        ' The notice appears only when the language differs from InitialUILanguage. The message is
        ' fetched with the culture of the newly chosen language, so it appears in that language
        ' rather than the one the interface is still using. A language name not listed here shows
        ' no message.
        If Not My.Settings.InterfaceLanguage = InitialUILanguage Then
            If My.Settings.InterfaceLanguage = "English" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("en")))
            ElseIf My.Settings.InterfaceLanguage = "Español" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("es")))
            ElseIf My.Settings.InterfaceLanguage = "Français" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("fr")))
            ElseIf My.Settings.InterfaceLanguage = "Deutsch" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("de")))
            ElseIf My.Settings.InterfaceLanguage = "Italiano" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("it")))
            ElseIf My.Settings.InterfaceLanguage = "Nederlands" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("nl")))
            ElseIf My.Settings.InterfaceLanguage = "Português" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("pt")))
            ElseIf My.Settings.InterfaceLanguage = "Pусский (Russian)" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("ru")))
            ElseIf My.Settings.InterfaceLanguage = "Dansk" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("da")))
            ElseIf My.Settings.InterfaceLanguage = "Suomi" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("fi")))
            ElseIf My.Settings.InterfaceLanguage = "Svenska" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("sv")))
            ElseIf My.Settings.InterfaceLanguage = "हिंदी (Hindi)" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("hi")))
            ElseIf My.Settings.InterfaceLanguage = "日本語 (Japanese)" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("ja")))
            ElseIf My.Settings.InterfaceLanguage = "한국인 (Korean)" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("ko")))
            ElseIf My.Settings.InterfaceLanguage = "Ελληνικά (Greek)" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("el")))
            ElseIf My.Settings.InterfaceLanguage = "Türkmençe" Then
                MessageBox.Show(My.Resources.ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", Globalization.CultureInfo.GetCultureInfo("tk")))
            End If
        End If

        ' Make sure that the right number of Tab pages appear for Other Formats
        My.Forms.ConversionChoices.tabMoreOptions.TabPages.Remove(My.Forms.ConversionChoices.pageOtherOutputs)
        ' Removing the page first and then inserting it at the end keeps it from being added twice
        ' when OK is pressed again, and leaves it absent when the option is off.
        If My.Settings.OfferOtherFormats Then My.Forms.ConversionChoices.tabMoreOptions.TabPages.Insert(My.Forms.ConversionChoices.tabMoreOptions.TabPages.Count, My.Forms.ConversionChoices.pageOtherOutputs)

        Me.Close()
    End Sub


    Private Sub BtnInstall_Click(sender As Object, e As EventArgs) Handles btnInstall.Click
        ' The trailing space separates the switch from the quoted file path that AddRemoveAddIn
        ' appends.
        AddRemoveAddIn("/install ")
    End Sub
    Private Sub BtnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        AddRemoveAddIn("/Uninstall ")
    End Sub

    ''' <summary>
    ''' Runs the VSTO installer with the given switch against the fixed add-in manifest path. Both
    ''' paths are hard-coded, and the installer is started only when both files exist.
    ''' </summary>
    Private Sub AddRemoveAddIn(strIntention As String)
        ' General rule of thumb for where a 32 bit installer will install 32 bit components:

        ' 32 bit installer will install 64 bit VBA components to your %ProgramFiles(x86)% dir. (aka C:\Program Files (x86)).
        ' 32 bit installer will install 32 bit VBA components to your %ProgramFiles% dir. (aka C:\Program Files).
        ' 64 bit installer installing 64 bit VBA components will install them to %ProgramFiles% dir. (aka C:\Program Files).

        ' As we are using a 32 bit installer, therefore when installing the Word Add-In, the component files will be under:
        ' C:\Program Files (x86)\DAISY\WordToEPUB\AddIn\WordToEPUBAddin.vsto

        Dim strVstoInstaller As String = "c:\Program Files (x86)\Common Files\Microsoft Shared\VSTO\10.0\VSTOInstaller.exe"
        Dim strVstoFile As String = "C:\Program Files (x86)\DAISY\WordToEPUB\AddIn\WordToEPUBAddin.vsto"
        Dim strArguments As String
        If File.Exists(strVstoInstaller) And File.Exists(strVstoFile) Then
            ' For "/install " this builds /install "C:\Program Files
            ' (x86)\...\WordToEPUBAddin.vsto"; the quotes keep the spaces in the path inside one
            ' argument.
            strArguments = strIntention & Chr(34) & strVstoFile & Chr(34)
            Dim proc As New Process()
            With proc
                .StartInfo.FileName = strVstoInstaller
                .StartInfo.Arguments = strArguments
                .StartInfo.UseShellExecute = True
                .StartInfo.RedirectStandardOutput = False
                ' The process is started through the shell and not waited for. Dispose only
                ' releases the handle, so the installer keeps running after the settings form
                ' closes.
                .Start()
            End With
            proc.Dispose()
            Me.Close()
        Else
            ' Each missing path is added on its own line after the localized message, so the user
            ' sees exactly which file or files were not found.
            Dim strMsg As String = My.Resources.Resource.frmSettings_AddRemoveAddIn_Sorry__unable_to_configure_AddIn_due_to_missing_file_s__
            If Not File.Exists(strVstoInstaller) Then strMsg = strMsg & Chr(13) & strVstoInstaller
            If Not File.Exists(strVstoFile) Then strMsg = strMsg & Chr(13) & strVstoFile
            MsgBox(strMsg)
        End If

    End Sub


    ''' <summary>
    ''' Compares the running version with the result of Updater.LatestVersion as plain strings: an
    ''' empty result counts as a failed check, and an exact match means up to date. Any other
    ''' non-empty value opens FrmUpdateNow; no ordering comparison is made here.
    ''' </summary>
    Private Sub BtnCheckUpdatesNow_Click(sender As Object, e As EventArgs) Handles btnCheckUpdatesNow.Click
        Dim strMsg As String = My.Resources.Resource.frmSettings_BtnCheckUpdatesNow_Click_You_are_currently_using_version_ & FrmWordToEPUB.AppVersion & vbCr & vbCr
        Dim LatestVersion As String = Updater.LatestVersion()
        Select Case LatestVersion
            Case ""
                strMsg += My.Resources.Resource.frmSettings_BtnCheckUpdatesNow_Click_Unable_to_check_for_latest_version__please_try_later
                MsgBox(strMsg)
            Case FrmWordToEPUB.AppVersion
                strMsg += My.Resources.Resource.frmSettings_BtnCheckUpdatesNow_Click_You_are_up_to_date_
                ' The up-to-date case also logs both versions and the CheckNewVersionLaterThan
                ' setting. The OK/Cancel result of the message box that follows is not used.
                FrmWordToEPUB.logger.Debug("Current : " & FrmWordToEPUB.AppVersion & vbCrLf &
                            "Latest : " & LatestVersion & vbCrLf &
                            "Check later : " & My.Settings.CheckNewVersionLaterThan)

                MsgBox(strMsg, MsgBoxStyle.OkCancel, "WordToEPUB")
            Case Else
                ' There is a newer version available
                FrmUpdateNow.ShowDialog()

        End Select
    End Sub
    ''' <summary>
    ''' When radUseSelected is off, the preview and its two buttons are hidden and nothing else
    ''' changes. Otherwise the image is fitted inside the CoverThumbWidth by CoverThumbHeight box,
    ''' keeping its aspect ratio.
    ''' </summary>
    Public Sub MaybeShowThumbnail(filename As String)
        If Not radUseSelected.Checked Then
            Me.picCoverImage.Visible = False
            Me.btnBrowseCoverImage.Visible = False
            Me.btnResetCoverImage.Visible = False
            Exit Sub
        End If
        If System.IO.File.Exists(filename) Then
            ' The file is read into memory, and the bitmap is built from that memory stream rather
            ' than from the file path.
            Dim bytes As Byte() = System.IO.File.ReadAllBytes(filename)
            Dim bmp As Bitmap = Bitmap.FromStream(New MemoryStream(bytes))
            Dim height As Integer = bmp.Height
            Dim width As Integer = bmp.Width
            ' Integer "/" yields a Double here. With a 100x150 box, a 600x400 image has ratio
            ' 0.667 < 1.5, giving width 100 and height 100*400/600 = 66.67, which CType rounds to
            ' 67. A 300x900 image has ratio 3 >= 1.5, giving height 150 and width 150*300/900 =
            ' 50.
            If height / width < CoverThumbHeight / CoverThumbWidth Then
                Me.picCoverImage.ClientSize = New Size(CoverThumbWidth, CType((CoverThumbWidth * height) / width, Integer))
            Else
                Me.picCoverImage.ClientSize = New Size(CType((CoverThumbHeight * width) / height, Integer), CoverThumbHeight)

            End If
            Me.picCoverImage.Image = bmp
        End If
        ' This step runs even when the file does not exist: the radio caption shows the stored
        ' file name and the controls become visible, while the previous image stays in the box.
        radUseSelected.Text = System.IO.Path.GetFileName(picCoverImage.AccessibleDescription)
        Me.picCoverImage.Visible = True
        Me.btnBrowseCoverImage.Visible = True
        Me.btnResetCoverImage.Visible = True
    End Sub

    Private Sub chkCheckUpdates_CheckedChanged(sender As Object, e As EventArgs) Handles chkCheckUpdates.CheckedChanged
        ' Easter Egg! Enables pre-production updates when user has clicked 7 times on Check for updates, then click on Box
        EasterEggCount += 1
        ' CheckedChanged fires on both checking and unchecking, so each click counts once, and the
        ' eighth change toggles the setting and restarts the count.
        If EasterEggCount = 8 Then
            ' Toggle betaversions
            My.Settings.BetaVersions = Not My.Settings.BetaVersions
            EasterEggCount = 0
            If My.Settings.BetaVersions Then
                ' The beta checkbox is set to match the toggled setting so that BtnOK_Click, which
                ' saves chkBetaVersions.Checked, does not undo the toggle.
                Me.chkBetaVersions.Checked = True
                Me.chkBetaVersions.Visible = True
                MsgBox("Updates will now include pre-release versions")
            Else
                Me.chkBetaVersions.Checked = False
                Me.chkBetaVersions.Visible = False
                MsgBox("Updates will no longer include pre-release versions")
            End If
        End If
    End Sub
    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        ' Restores the stylesheet bundled beside the executable.
        txtCSS.Text = Application.StartupPath & "\CSS\wordtoepub.css"
        ' Moving the caret to the end keeps the file-name end of a long path visible in the text
        ' box.
        txtCSS.SelectionStart = txtCSS.Text.Length
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        dlgBrowseForCSS.Filter = "Stylesheets|*.css"
        dlgBrowseForCSS.Title = My.Resources.SelectAStylesheet
        ' Clearing FileName stops the dialog from prefilling the last selection; it opens in the
        ' folder of the current stylesheet path.
        dlgBrowseForCSS.FileName = ""
        dlgBrowseForCSS.InitialDirectory = System.IO.Path.GetDirectoryName(txtCSS.Text)
        If dlgBrowseForCSS.ShowDialog() = DialogResult.OK Then
            txtCSS.Text = dlgBrowseForCSS.FileName
            txtCSS.SelectionStart = txtCSS.Text.Length
        End If
    End Sub

    Private Sub btnBrowseCoverImage_Click(sender As Object, e As EventArgs) Handles btnBrowseCoverImage.Click
        dlgBrowseCoverImage.Filter = "Images|*.png;*.jpg"
        dlgBrowseCoverImage.Title = My.Resources.Resource.ConversionChoices_BtnBrowseCoverImage_Click_Select_a_cover_image
        dlgBrowseCoverImage.FileName = ""
        ' The start folder is set only when the stored cover file exists; otherwise the dialog
        ' uses its own default.
        If System.IO.File.Exists(Me.picCoverImage.AccessibleDescription) Then
            dlgBrowseCoverImage.InitialDirectory = System.IO.Path.GetDirectoryName(Me.picCoverImage.AccessibleDescription)
        End If
        If dlgBrowseCoverImage.ShowDialog() = DialogResult.OK Then
            ' The new path is stored before the preview is refreshed, because MaybeShowThumbnail
            ' and BtnOK_Click both read it from AccessibleDescription.
            Me.picCoverImage.AccessibleDescription = dlgBrowseCoverImage.FileName
            MaybeShowThumbnail(Me.picCoverImage.AccessibleDescription)
        End If
    End Sub

    ''' <summary>
    ''' Switching between radios raises CheckedChanged on both the unchecked and the checked radio,
    ''' so the refresh can run twice. The outcome depends only on radUseSelected.Checked.
    ''' </summary>
    Private Sub radUseImageFromDocument_CheckedChanged(sender As Object, e As EventArgs) Handles radUseImageFromDocument.CheckedChanged
        MaybeShowThumbnail(Me.picCoverImage.AccessibleDescription)
    End Sub

    Private Sub radUseFirstPage_CheckedChanged(sender As Object, e As EventArgs) Handles radUseFirstPage.CheckedChanged
        MaybeShowThumbnail(Me.picCoverImage.AccessibleDescription)
    End Sub

    Private Sub radUseSelected_CheckedChanged(sender As Object, e As EventArgs) Handles radUseSelected.CheckedChanged
        MaybeShowThumbnail(Me.picCoverImage.AccessibleDescription)
    End Sub

    Private Sub cboFont_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFont.SelectedIndexChanged

    End Sub

    Private Sub radTitleAuthor_CheckedChanged(sender As Object, e As EventArgs) Handles radTitleAuthor.CheckedChanged
        MaybeShowThumbnail(Me.picCoverImage.AccessibleDescription)
    End Sub

    ''' <summary>
    ''' Both language radios set the combo's visibility from radSelectLanguage, so it gives the same
    ''' result whichever of the pair raises the event.
    ''' </summary>
    Private Sub radDetectLanguage_CheckedChanged(sender As Object, e As EventArgs) Handles radDetectLanguage.CheckedChanged
        cboLanguage.Visible = radSelectLanguage.Checked
    End Sub

    Private Sub radSelectLanguage_CheckedChanged(sender As Object, e As EventArgs) Handles radSelectLanguage.CheckedChanged
        cboLanguage.Visible = radSelectLanguage.Checked
    End Sub

    ''' <summary>
    ''' Opens the bundled .oxt extension file from the application folder through the shell, so the
    ''' program registered for that file type performs the install.
    ''' </summary>
    Private Sub btnInstallWriterExtension_Click(sender As Object, e As EventArgs) Handles btnInstallWriterExtension.Click
        Dim sFile As String = Application.StartupPath & "\LibreOffice\WriterToEPUB.oxt"
        If File.Exists(sFile) Then
            FrmWordToEPUB.logger.Debug("Attempting to install LibreOffice Writer extension")

            ' http://stackoverflow.com/questions/19558530/using-unc-directly-fails-error-code-0x800704db
            Dim proc As New Process()
            With proc
                .StartInfo.FileName = sFile
                .StartInfo.Arguments = ""
                .StartInfo.UseShellExecute = True
                .StartInfo.RedirectStandardOutput = False
                ' As with the add-in installer, the launched process is not awaited, and the form
                ' closes right after it starts.
                .Start()
            End With
            proc.Dispose()
            Me.Close()


        Else
            ' A missing extension file is only logged; the user gets no message and the form stays
            ' open.
            FrmWordToEPUB.logger.Debug("LibreOffice Writer extension not found")

        End If


    End Sub
End Class
