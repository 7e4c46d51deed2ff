Imports System.IO

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The settings the dialog shows, as a preferences file holds them: one element per setting,
    ''' named as the setting, under WordToEPUBPreferences. The values are those OK would save.
    ''' </summary>
    Private Function PreferencesShown() As XElement
        ' A radio group with no button checked keeps the saved value, as OK does.
        Dim pageNumbersFrom As String = My.Settings.DefaultPageNumbersFrom
        ' Each If overwrites pageNumbersFrom, so the value comes from whichever button is checked.
        ' The strings match those BtnOK_Click stores, so a file saved here loads back into the
        ' same setting.
        If radWordPageNumbers.Checked Then pageNumbersFrom = "Word"
        If radHeadersFooters.Checked Then pageNumbersFrom = "WordHeadersAndFooters"
        If radH6.Checked Then pageNumbersFrom = "H6"
        If radPageNumberDAISY.Checked Then pageNumbersFrom = "PNDAISY"
        If rad_PAGE_NUMBER.Checked Then pageNumbersFrom = "PRINTPAGE"
        If radNoPageNumbers.Checked Then pageNumbersFrom = "NoPageNumbers"

        ' Only the option is chosen here. The chosen picture's path goes separately into the
        ' DefaultCoverImage element, taken from picCoverImage.AccessibleDescription.
        Dim coverImageOption As String = My.Settings.DefaultCoverImageOption
        If radUseFirstPage.Checked Then coverImageOption = "FirstPage"
        If radUseImageFromDocument.Checked Then coverImageOption = "FromDocument"
        If radUseSelected.Checked Then coverImageOption = "UseSelected"
        If radTitleAuthor.Checked Then coverImageOption = "UseTitleAndAuthor"

        ' These lowercase spellings are the stored values, the same ones BtnOK_Click writes, so
        ' they must stay in step with it.
        Dim textJustification As String = My.Settings.DefaultTextJustification
        If radLeft.Checked Then textJustification = "left"
        If radRight.Checked Then textJustification = "right"
        If radJustify.Checked Then textJustification = "justified"
        If radNothing.Checked Then textJustification = "nothing"

        ' Each element name must equal a setting name, because btnLoadPreferences_Click uses it as
        ' the key into My.Settings. XElement writes Booleans as "true" or "false", which
        ' Convert.ChangeType reads back. A combo with no selection gives Nothing, which makes an
        ' empty element.
        Return New XElement("WordToEPUBPreferences",
            New XElement("ReplaceSpaceInEPUBFilename", chkUnderlineInEPUBFilename.Checked),
            New XElement("UseSourceAsDefaultOutputFolder", chkDefaultUseSourceFolder.Checked),
            New XElement("DefaultIncludeTitlePageInline", chkIncludeTitlePageInline.Checked),
            New XElement("DefaultDeleteWordTOC", chkDeleteWordTOC.Checked),
            New XElement("DefaultGenerateInlineTOC", chkGenerateInlineTOC.Checked),
            New XElement("DetectLanguageChanges", radDetectLanguage.Checked),
            New XElement("DefaultEPUBLanguage", cboLanguage.SelectedItem),
            New XElement("DefaultEPUBDirectionRTL", radRTL.Checked),
            New XElement("DefaultSplit", cboSplitHTMLHeading.SelectedItem),
            New XElement("DefaultTOCDepth", cboTOCdepth.SelectedItem),
            New XElement("convertAllImagesToJPG", chkConvertAllImages.Checked),
            New XElement("DefaultImageConversionType", If(radWebP.Checked, "WebP", "JPG")),
            New XElement("DefaultOriginalImageDimensions", chkOriginalImageDimensions.Checked),
            New XElement("CleanWordXML", chkMergeTextRuns.Checked),
            New XElement("FormatXHTML", radPrettifyXHTML.Checked),
            New XElement("tagDetailsBegin", txtDetailsStart.Text),
            New XElement("tagDetailsEnd", txtDetailsEnd.Text),
            New XElement("tagAsideBegin", txtAsideStart.Text),
            New XElement("tagAsideEnd", txtAsideEnd.Text),
            New XElement("tagHrMarker", txtHrMarker.Text.Trim),
            New XElement("tagLandmarkMarker", txtLandmarkMarker.Text.Trim),
            New XElement("DefaultEPUBPublisher", txtPublisher.Text),
            New XElement("DefaultEPUBRights", txtRights.Text),
            New XElement("DefaultEPUBSource", txtSource.Text),
            New XElement("DefaultEPUBA11ySummary", txtA11ySummary.Text),
            New XElement("DefaultAddMetadataPage", chkDefaultAddMetadataPage.Checked),
            New XElement("DefaultPageNumbersFrom", pageNumbersFrom),
            New XElement("PgNumMarked", txtPgNumMarked.Text),
            New XElement("DefaultVisiblePageNumbers", chkVisiblePageNumbers.Checked),
            New XElement("PageNumberPrefix", txtPageNumberPrefix.Text),
            New XElement("PageNumberSuffix", txtPageNumberSuffix.Text),
            New XElement("DefaultCoverImageOption", coverImageOption),
            New XElement("DefaultCoverImage", picCoverImage.AccessibleDescription),
            New XElement("DefaultStyleMode", If(radStyleByStylesheet.Checked, "FromStylesheet", "FromOptions")),
            New XElement("DefaultCSS", txtCSS.Text),
            New XElement("DefaultTextJustification", textJustification),
            New XElement("DefaultIndentFirstLine", radIndent.Checked),
            New XElement("DefaultEmbedFont", cboFont.SelectedItem),
            New XElement("IncludeTextColors", chkColors.Checked),
            New XElement("DefaultTableStyle", If(radHorizontalLines.Checked, "lines", "grid")),
            New XElement("MapParaStyleToParaClass", txtMapParagraph.Text.Trim),
            New XElement("MapCharStyleToSpanClass", txtMapText.Text.Trim),
            New XElement("ShowStartScreen", chkStartMessage.Checked),
            New XElement("Advanced", chkAdvanced.Checked),
            New XElement("OfferOtherFormats", chkOfferHTMLFormat.Checked),
            New XElement("OfferMobiFormat", chkOfferMobiFormat.Checked),
            New XElement("VerboseMessages", chkVerbose.Checked),
            New XElement("SaveConversionMessages", chkSaveLog.Checked),
            New XElement("WarningsAlert", chkWarningsAlert.Checked),
            New XElement("OfferSigil", chkSigil.Checked),
            New XElement("QAWizard", chkQAWizard.Checked),
            New XElement("InterfaceLanguage", cboUILanguage.SelectedItem),
            New XElement("CheckForUpdates", chkCheckUpdates.Checked),
            New XElement("BetaVersions", chkBetaVersions.Checked))
    End Function

    ''' <summary>
    ''' Cancelling the file dialog writes nothing and changes no setting.
    ''' </summary>
    Private Sub btnSavePreferences_Click(sender As Object, e As EventArgs) Handles btnSavePreferences.Click
        dlgSavePreferences.Title = My.Resources.SaveWordToEPUBPreferences
        If dlgSavePreferences.ShowDialog() = DialogResult.OK Then
            ' The comment typed is saved first in the file, ahead of the settings.
            Dim frmComment As New PrefsFileComment
            ' If the comment dialog is cancelled, no file is written, but frmComment is still
            ' disposed below.
            If frmComment.ShowDialog(Me) = DialogResult.OK Then
                Dim preferences As XElement = PreferencesShown()
                ' The Comment element is not a setting. Loading ignores it because the load loop
                ' only looks up names that PreferencesShown produces.
                preferences.AddFirst(New XElement("Comment", frmComment.TxtCommentProperty))
                Try
                    ' Save replaces any existing file of that name. An error here is logged and
                    ' shown, and the dialog's controls and settings stay as they were.
                    preferences.Save(dlgSavePreferences.FileName)
                    FrmWordToEPUB.logger.Debug("Preferences saved to " & dlgSavePreferences.FileName)
                Catch ex As Exception
                    FrmWordToEPUB.logger.Debug("Exception when trying to save preferences : " & ex.Message)
                    MsgBox(ex.Message)
                End Try
            End If
            ' Disposed whether or not OK was pressed, because a form shown with ShowDialog is not
            ' disposed when it closes.
            frmComment.Dispose()
        End If
    End Sub

    Private Sub btnLoadPreferences_Click(sender As Object, e As EventArgs) Handles btnLoadPreferences.Click
        ' Cleared so the dialog does not offer the last file name.
        dlgLoadPreferences.FileName = ""
        If dlgLoadPreferences.ShowDialog() = DialogResult.OK Then
            ' As with reset, the settings read are saved and then shown in the dialog. A setting
            ' missing from the file keeps its value.
            Try
                ' The whole file is parsed before any setting is touched, so malformed XML throws
                ' here and leaves every setting unchanged.
                Dim preferencesXDocument As XDocument = XDocument.Load(dlgLoadPreferences.FileName)
                ' PreferencesShown supplies only the list of names; its values are not used.
                ' Elements in the file with other names, Comment included, are never read.
                For Each pref As XElement In PreferencesShown().Elements()
                    Dim prefName As String = pref.Name.LocalName
                    Dim strValue As String = Nothing
                    ' If the file's root is not WordToEPUBPreferences, the first Element call in
                    ' SetPrefValue returns Nothing and the next call throws, so the Catch reports
                    ' it.
                    If SetPrefValue(preferencesXDocument, prefName, strValue) Then
                        ' Converts the text to the setting's declared type, for example "true" to
                        ' Boolean. Text that does not fit that type, such as "yes" for a Boolean,
                        ' throws and jumps to the Catch, so Save is never reached.
                        My.Settings(prefName) = Convert.ChangeType(strValue, My.Settings.Properties(prefName).PropertyType)
                    End If
                Next
                ' Stored first, then LoadInitialSettings(False) refreshes the controls from the
                ' settings, in the same order the reset uses.
                My.Settings.Save()
                LoadInitialSettings(False)
                FrmWordToEPUB.logger.Debug("Preferences loaded from " & dlgLoadPreferences.FileName)
            Catch ex As Exception
                FrmWordToEPUB.logger.Debug("Exception when trying to load preferences : " & ex.Message)
                ' Only the exception's message is shown; the failure is logged at Debug level
                ' above.
                MsgBox(ex.Message)
            End Try
        End If
    End Sub
End Class
