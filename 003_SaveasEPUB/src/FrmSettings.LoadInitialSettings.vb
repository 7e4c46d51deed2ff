' Fills the settings dialog from the saved application settings or, when asked to reset, writes
' each setting's declared default back into My.Settings; it also lets Cancel close the dialog.
' LoadInitialSettings walks the dialog section by section (general, tags, metadata, page numbers,
' cover, CSS, display, tools and updates). Each section tests the reset flag on its own and either
' copies My.Settings values into checkboxes, radio buttons, text boxes and combo boxes, or assigns
' Properties(name).DefaultValue to the matching setting. In reset mode most controls keep showing
' their previous values, because only the stored settings are changed. The tools section runs in
' both modes and reads FrmWordToEPUB's WordAppDetected and WriterAppDetected flags, while the
' cover section passes the path it picks to MaybeShowThumbnail.
Imports Ionic.Zip
Imports log4net
Imports System.ComponentModel
Imports System.IO
Imports System.Resources

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    ' Load initial settings - or reset initial settings to their default values
    Private Sub LoadInitialSettings(reset As Boolean)

        ' Runs in both modes and leaves the intro text box with the caret at the start and nothing
        ' selected.
        txtIntroText.SelectionStart = 0
        txtIntroText.SelectionLength = 0

        ' General settings - filename, output folder, title page, TOC, language, split, images and XHTML processing
        ' If settings are to be reset, then set values to the default one
        If reset = True Then
            ' Each default comes from the setting's declared DefaultValue and is converted with
            ' CType to the setting's own type. A default that cannot be converted, such as a
            ' non-Boolean string for a Boolean setting, makes CType throw; settings already
            ' assigned above it stay reset and later sections never run.
            My.Settings.ReplaceSpaceInEPUBFilename = CType(My.Settings.Properties("ReplaceSpaceInEPUBFilename").DefaultValue, Boolean)
            My.Settings.UseSourceAsDefaultOutputFolder = CType(My.Settings.Properties("UseSourceAsDefaultOutputFolder").DefaultValue, Boolean)

            My.Settings.DefaultIncludeTitlePageInline = CType(My.Settings.Properties("DefaultIncludeTitlePageInline").DefaultValue, Boolean)

            My.Settings.DefaultGenerateInlineTOC = CType(My.Settings.Properties("DefaultGenerateInlineTOC").DefaultValue, Boolean)
            My.Settings.DefaultDeleteWordTOC = CType(My.Settings.Properties("DefaultDeleteWordTOC").DefaultValue, Boolean)

            My.Settings.DefaultEPUBLanguage = CType(My.Settings.Properties("DefaultEPUBLanguage").DefaultValue, String)
            My.Settings.DefaultEPUBDirectionRTL = CType(My.Settings.Properties("DefaultEPUBDirectionRTL").DefaultValue, Boolean)
            My.Settings.DetectLanguageChanges = CType(My.Settings.Properties("DetectLanguageChanges").DefaultValue, Boolean)

            My.Settings.DefaultSplit = CType(My.Settings.Properties("DefaultSplit").DefaultValue, String)

            My.Settings.DefaultTOCDepth = CType(My.Settings.Properties("DefaultTOCDepth").DefaultValue, String)

            ' Convert all images to JPG or WebP on EPUB3 based EPUBs
            My.Settings.convertAllImagesToJPG = CType(My.Settings.Properties("convertAllImagesToJPG").DefaultValue, String)
            ' convertAllImagesToJPG is reset as a String, even though the load branch treats it as
            ' a Boolean.
            My.Settings.DefaultImageConversionType = CType(My.Settings.Properties("DefaultImageConversionType").DefaultValue, String)
            My.Settings.DefaultOriginalImageDimensions = CType(My.Settings.Properties("DefaultOriginalImageDimensions").DefaultValue, Boolean)

            My.Settings.CleanWordXML = CType(My.Settings.Properties("CleanWordXML").DefaultValue, Boolean)
            My.Settings.FormatXHTML = CType(My.Settings.Properties("FormatXHTML").DefaultValue, Boolean)
        Else

            ' Otherwise load the saved settings
            chkUnderlineInEPUBFilename.Checked = My.Settings.ReplaceSpaceInEPUBFilename
            ' From here on the load branch only copies values into controls and writes nothing
            ' back to My.Settings.
            chkDefaultUseSourceFolder.Checked = My.Settings.UseSourceAsDefaultOutputFolder

            chkIncludeTitlePageInline.Checked = My.Settings.DefaultIncludeTitlePageInline

            chkGenerateInlineTOC.Checked = My.Settings.DefaultGenerateInlineTOC
            chkDeleteWordTOC.Checked = My.Settings.DefaultDeleteWordTOC

            ' Set language entries from strings used in language hashtable
            cboLanguage.Items.Clear()
            ' The language list is rebuilt from the values of SharedCode.languageHashTable in its
            ' enumeration order, and the Long keys are ignored. Clearing the list first stops
            ' repeated loads from adding duplicate entries.
            For Each kvp As KeyValuePair(Of Long, String) In SharedCode.languageHashTable
                cboLanguage.Items.Add(kvp.Value)
            Next

            ' And... NEED to set to value used on current open document (this may well be different from defaults, if user has selected language after document opened)
            cboLanguage.SelectedItem = FrmWordToEPUB.EPUBLanguage
            ' And... set language to that specified in Saved settings
            cboLanguage.SelectedItem = My.Settings.DefaultEPUBLanguage

            ' The saved default language is assigned after the open document's language, so
            ' whenever the default is one of the list's values it replaces the document's
            ' selection.
            radRTL.Checked = My.Settings.DefaultEPUBDirectionRTL
            ' A True DetectLanguageChanges checks the detect button, and a False one checks the
            ' select button; neither button is unchecked explicitly.
            If My.Settings.DetectLanguageChanges Then
                radDetectLanguage.Checked = True
            Else
                radSelectLanguage.Checked = True
            End If

            ' Processing mode - formatted or standard
            If My.Settings.FormatXHTML Then
                radPrettifyXHTML.Checked = True
            Else
                radMinifyXHTML.Checked = True
            End If

            ' SelectedItem matches by equality, so the saved split and TOC depth strings must
            ' equal entries already present in these combo boxes, which this method does not fill.
            cboSplitHTMLHeading.SelectedItem = My.Settings.DefaultSplit

            cboTOCdepth.SelectedItem = My.Settings.DefaultTOCDepth

            ' Convert all the images to JPG or WebP in EPub3 files
            chkConvertAllImages.Checked = CType(My.Settings.convertAllImagesToJPG, Boolean)
            ' The line above converts convertAllImagesToJPG, a String setting, with CType, so it
            ' has to hold Boolean text such as "True" or "False". For the conversion type, only
            ' the string "WebP" as written selects WebP, and every other value selects JPG.
            If My.Settings.DefaultImageConversionType = "WebP" Then
                radWebP.Checked = True
            Else
                radJPG.Checked = True
            End If
            ' Create internal images from VML pictures always using the size specified in VML
            chkOriginalImageDimensions.Checked = My.Settings.DefaultOriginalImageDimensions
            ' The merge-text-runs checkbox shows the CleanWordXML setting, so the two names refer
            ' to one value.
            chkMergeTextRuns.Checked = My.Settings.CleanWordXML
        End If

        ' Tag settings
        ' ------------

        ' Aside and details and RawContent
        If reset Then
            ' Tag markers are plain strings, so a reset copies the declared defaults unchanged,
            ' with no type conversion beyond CType to String.
            My.Settings.tagDetailsBegin = CType(My.Settings.Properties("tagDetailsBegin").DefaultValue, String)
            My.Settings.tagDetailsEnd = CType(My.Settings.Properties("tagDetailsEnd").DefaultValue, String)
            My.Settings.tagAsideBegin = CType(My.Settings.Properties("tagAsideBegin").DefaultValue, String)
            My.Settings.tagAsideEnd = CType(My.Settings.Properties("tagAsideEnd").DefaultValue, String)
            My.Settings.tagHrMarker = CType(My.Settings.Properties("tagHrMarker").DefaultValue, String)
            My.Settings.tagLandmarkMarker = CType(My.Settings.Properties("tagLandmarkMarker").DefaultValue, String)
        Else
            ' Each marker goes into its text box as stored, with no trimming or validation.
            txtDetailsStart.Text = My.Settings.tagDetailsBegin
            txtDetailsEnd.Text = My.Settings.tagDetailsEnd
            txtAsideStart.Text = My.Settings.tagAsideBegin
            txtAsideEnd.Text = My.Settings.tagAsideEnd
            txtHrMarker.Text = My.Settings.tagHrMarker
            txtLandmarkMarker.Text = My.Settings.tagLandmarkMarker
        End If

        ' Metadata tab - includes title page and opf metadata settings
        ' ------------------------------------------------------------
        If reset = True Then
            ' The metadata defaults include DefaultAddMetadataPage, the only Boolean among them;
            ' the rest are strings.
            My.Settings.DefaultEPUBPublisher = CType(My.Settings.Properties("DefaultEPUBPublisher").DefaultValue, String)
            My.Settings.DefaultEPUBRights = CType(My.Settings.Properties("DefaultEPUBRights").DefaultValue, String)
            My.Settings.DefaultEPUBSource = CType(My.Settings.Properties("DefaultEPUBSource").DefaultValue, String)
            My.Settings.DefaultEPUBA11ySummary = CType(My.Settings.Properties("DefaultEPUBA11ySummary").DefaultValue, String)
            My.Settings.DefaultAddMetadataPage = CType(My.Settings.Properties("DefaultAddMetadataPage").DefaultValue, Boolean)
        Else
            txtPublisher.Text = My.Settings.DefaultEPUBPublisher
            txtRights.Text = My.Settings.DefaultEPUBRights
            txtSource.Text = My.Settings.DefaultEPUBSource
            txtA11ySummary.Text = My.Settings.DefaultEPUBA11ySummary
            chkDefaultAddMetadataPage.Checked = My.Settings.DefaultAddMetadataPage
        End If

        ' Page number tab - from Word or from H6 and/or PNDAISY tags, or no page numbers
        ' Add a prefix to HTML page number, here if specified and append in CSS file with display: none or visible
        ' Add suffix to the HTML page number, normally empty, but could be used to, e.g., add punctuation or spaces but does not appear in EPUB
        ' ------------------------------------------------------------------------------------------------------
        If reset = True Then
            ' DefaultPageNumbersFrom is stored as a string, and the load branch below maps it onto
            ' one radio button.
            My.Settings.DefaultPageNumbersFrom = CType(My.Settings.Properties("DefaultPageNumbersFrom").DefaultValue, String)
            My.Settings.PgNumMarked = CType(My.Settings.Properties("PgNumMarked").DefaultValue, String)
            My.Settings.DefaultVisiblePageNumbers = CType(My.Settings.Properties("DefaultVisiblePageNumbers").DefaultValue, Boolean)
            My.Settings.PageNumberPrefix = CType(My.Settings.Properties("PageNumberPrefix").DefaultValue, String)
            My.Settings.PageNumberSuffix = CType(My.Settings.Properties("PageNumberSuffix").DefaultValue, String)
        Else
            ' There is no Case Else, so a stored value outside these six strings checks none of
            ' the buttons and the page-number radio buttons stay as they were.
            Select Case My.Settings.DefaultPageNumbersFrom
                Case "Word"
                    radWordPageNumbers.Checked = True
                Case "WordHeadersAndFooters"
                    radHeadersFooters.Checked = True
                Case "H6"
                    radH6.Checked = True
                Case "PNDAISY"
                    radPageNumberDAISY.Checked = True
                Case "PRINTPAGE"
                    rad_PAGE_NUMBER.Checked = True
                Case "NoPageNumbers"
                    radNoPageNumbers.Checked = True
            End Select

            ' The marked-page text, prefix and suffix are shown exactly as stored.
            txtPgNumMarked.Text = My.Settings.PgNumMarked

            chkVisiblePageNumbers.Checked = My.Settings.DefaultVisiblePageNumbers
            txtPageNumberPrefix.Text = My.Settings.PageNumberPrefix
            txtPageNumberSuffix.Text = My.Settings.PageNumberSuffix
        End If

        ' Cover tab - from first page of Word, from first image in Word document, or from a user selected image
        ' -----------------------------------------------------------------------------------------------------
        If reset = True Then
            ' Reset changes only the stored cover path and option; the picture box and its
            ' thumbnail are left as they are.
            My.Settings.DefaultCoverImage = CType(My.Settings.Properties("DefaultCoverImage").DefaultValue, String)
            My.Settings.DefaultCoverImageOption = CType(My.Settings.Properties("DefaultCoverImageOption").DefaultValue, String)
        Else

            ' The picture box's current height and width are saved in CoverThumbHeight and
            ' CoverThumbWidth before any thumbnail is shown.
            CoverThumbHeight = picCoverImage.Height
            CoverThumbWidth = picCoverImage.Width
            ' File.Exists returns False for a missing, empty or invalid path, so an unset or
            ' deleted cover falls back to DefaultCoverImage.png in the CoverImages folder under
            ' Application.StartupPath. AccessibleDescription then carries the chosen path into
            ' MaybeShowThumbnail.
            If IO.File.Exists(My.Settings.DefaultCoverImage) Then
                picCoverImage.AccessibleDescription = My.Settings.DefaultCoverImage
            Else
                picCoverImage.AccessibleDescription = Application.StartupPath & "\CoverImages\DefaultCoverImage.png"
            End If

            ' As with page numbers there is no Case Else, so an unknown option string checks no
            ' cover button.
            Select Case My.Settings.DefaultCoverImageOption
                Case "FirstPage"
                    radUseFirstPage.Checked = True
                Case "UseSelected"
                    radUseSelected.Checked = True
                Case "FromDocument"
                    radUseImageFromDocument.Checked = True
                Case "UseTitleAndAuthor"
                    radTitleAuthor.Checked = True
            End Select
            ' and show thumbnail if there is one
            MaybeShowThumbnail(picCoverImage.AccessibleDescription)
        End If

        ' CSS tab - from options or from a stylesheet
        ' -------------------------------------------------------------------------------------
        If reset = True Then
            ' The style mode, CSS text, font, colours, class mappings, justification, indent and
            ' table style are reset together, and the controls are not touched.
            My.Settings.DefaultStyleMode = CType(My.Settings.Properties("DefaultStyleMode").DefaultValue, String)
            My.Settings.DefaultCSS = CType(My.Settings.Properties("DefaultCSS").DefaultValue, String)
            My.Settings.DefaultEmbedFont = CType(My.Settings.Properties("DefaultEmbedFont").DefaultValue, String)
            My.Settings.IncludeTextColors = CType(My.Settings.Properties("IncludeTextColors").DefaultValue, Boolean)
            My.Settings.MapParaStyleToParaClass = CType(My.Settings.Properties("MapParaStyleToParaClass").DefaultValue, String)
            My.Settings.MapCharStyleToSpanClass = CType(My.Settings.Properties("MapCharStyleToSpanClass").DefaultValue, String)
            My.Settings.DefaultTextJustification = CType(My.Settings.Properties("DefaultTextJustification").DefaultValue, String)
            My.Settings.DefaultIndentFirstLine = CType(My.Settings.Properties("DefaultIndentFirstLine").DefaultValue, Boolean)
            My.Settings.DefaultTableStyle = CType(My.Settings.Properties("DefaultTableStyle").DefaultValue, String)
        Else
            ' Can only choose ONE of Style from Word OR CSS
            If My.Settings.DefaultStyleMode = "FromOptions" Then
                ' Any mode other than exactly "FromOptions" selects the stylesheet button.
                radStyleByOptions.Checked = True
            Else
                radStyleByStylesheet.Checked = True
            End If

            txtCSS.Text = My.Settings.DefaultCSS
            ' Setting SelectionStart to the text length puts the caret after the last character of
            ' the loaded CSS.
            txtCSS.SelectionStart = txtCSS.Text.Length

            ' The font is selected only if DefaultEmbedFont equals an entry already in cboFont.
            cboFont.SelectedItem = My.Settings.DefaultEmbedFont

            chkColors.Checked = My.Settings.IncludeTextColors
            txtMapParagraph.Text = My.Settings.MapParaStyleToParaClass
            txtMapText.Text = My.Settings.MapCharStyleToSpanClass

            ' Text justification
            Select Case My.Settings.DefaultTextJustification
                ' The cases compare exact lowercase strings, so "Left" or any other unmatched
                ' value falls to radNothing.
                Case "left"
                    radLeft.Checked = True
                Case "right"
                    radRight.Checked = True
                Case "justified"
                    radJustify.Checked = True
                Case Else
                    radNothing.Checked = True
            End Select

            ' Indent first line of paragraph
            radIndent.Checked = My.Settings.DefaultIndentFirstLine

            ' Default table style
            Select Case My.Settings.DefaultTableStyle
                ' Only "lines" selects horizontal lines; every other value selects grid lines.
                Case "lines"
                    radHorizontalLines.Checked = True
                Case Else
                    radGridLines.Checked = True
            End Select
        End If

        ' Display options - Start, Advanced options, other formats, messages and interface language
        ' -------- -------------------------------------------------------------------
        If reset = True Then
            ' The display defaults include InterfaceLanguage, so a reset also returns the
            ' interface language to its declared default in My.Settings.
            My.Settings.ShowStartScreen = CType(My.Settings.Properties("ShowStartScreen").DefaultValue, Boolean)
            My.Settings.Advanced = CType(My.Settings.Properties("Advanced").DefaultValue, Boolean)
            My.Settings.OfferOtherFormats = CType(My.Settings.Properties("OfferOtherFormats").DefaultValue, Boolean)
            My.Settings.OfferMobiFormat = CType(My.Settings.Properties("OfferMobiFormat").DefaultValue, Boolean)
            My.Settings.VerboseMessages = CType(My.Settings.Properties("VerboseMessages").DefaultValue, Boolean)
            My.Settings.SaveConversionMessages = CType(My.Settings.Properties("SaveConversionMessages").DefaultValue, Boolean)
            My.Settings.WarningsAlert = CType(My.Settings.Properties("WarningsAlert").DefaultValue, Boolean)
            My.Settings.OfferSigil = CType(My.Settings.Properties("OfferSigil").DefaultValue, Boolean)
            My.Settings.QAWizard = CType(My.Settings.Properties("QAWizard").DefaultValue, Boolean)
            My.Settings.InterfaceLanguage = CType(My.Settings.Properties("InterfaceLanguage").DefaultValue, String)
        Else
            ' Each display checkbox mirrors one Boolean setting directly; chkOfferHTMLFormat shows
            ' OfferOtherFormats.
            chkStartMessage.Checked = My.Settings.ShowStartScreen
            chkAdvanced.Checked = My.Settings.Advanced
            chkOfferHTMLFormat.Checked = My.Settings.OfferOtherFormats
            chkOfferMobiFormat.Checked = My.Settings.OfferMobiFormat
            chkVerbose.Checked = My.Settings.VerboseMessages
            chkSaveLog.Checked = My.Settings.SaveConversionMessages
            chkWarningsAlert.Checked = My.Settings.WarningsAlert
            chkSigil.Checked = My.Settings.OfferSigil
            chkQAWizard.Checked = My.Settings.QAWizard
            ' The interface-language list is rebuilt from fixed display names on every load.
            ' Setting Sorted to True then sorts the items, so the order in which they are added is
            ' not the order shown.
            cboUILanguage.Items.Clear()
            cboUILanguage.Items.Add("English")
            cboUILanguage.Items.Add("Español")
            cboUILanguage.Items.Add("Français")
            cboUILanguage.Items.Add("Deutsch")
            cboUILanguage.Items.Add("Ελληνικά (Greek)")
            cboUILanguage.Items.Add("Italiano")
            cboUILanguage.Items.Add("Nederlands")
            cboUILanguage.Items.Add("Português")
            cboUILanguage.Items.Add("Pусский (Russian)")
            cboUILanguage.Items.Add("Dansk")
            cboUILanguage.Items.Add("Türkmençe")
            cboUILanguage.Items.Add("Suomi")
            cboUILanguage.Items.Add("Svenska")
            cboUILanguage.Items.Add("हिंदी (Hindi)")
            cboUILanguage.Items.Add("日本語 (Japanese)")
            cboUILanguage.Items.Add("한국인 (Korean)")
            cboUILanguage.Sorted = True

            ' Assign to original UI language and keep a copy for comparison
            InitialUILanguage = My.Settings.InterfaceLanguage
            ' SelectedItem finds only an exact entry, so InterfaceLanguage has to hold one of the
            ' display names above to be shown as selected.
            cboUILanguage.SelectedItem = InitialUILanguage
        End If

        ' Tools tab - add to ribbon and remove from ribbon (Word and Writer)
        ' ------------------------------------------------------------------
        If Not FrmWordToEPUB.WordAppDetected Then
            ' The tools section runs whether or not reset is set, so the Word add-in buttons are
            ' disabled whenever Word is not detected. Nothing here turns them back on when Word is
            ' detected.
            btnInstall.Enabled = False
            btnRemove.Enabled = False
            lblAddInMessage.Text = "Microsoft Word application NOT detected"
        End If

        ' Only the Writer install button is disabled, and its message text comes from the
        ' resources, unlike the literal English text used for Word.
        If Not FrmWordToEPUB.WriterAppDetected Then
            btnInstallWriterExtension.Enabled = False
            lblWriterMessage.Text = My.Resources.LibreOfficeWriterApplicationNOTDetected
        End If

        ' Updates tab - manual and automatic checks, and beta updates
        ' -----------------------------------------------------------
        If reset = True Then
            ' Only the stored update flags are reset; the update checkboxes keep their current
            ' state.
            My.Settings.CheckForUpdates = CType(My.Settings.Properties("CheckForUpdates").DefaultValue, Boolean)
            My.Settings.BetaVersions = CType(My.Settings.Properties("BetaVersions").DefaultValue, Boolean)
        Else
            chkCheckUpdates.Checked = My.Settings.CheckForUpdates
            chkBetaVersions.Checked = My.Settings.BetaVersions
            ' The beta checkbox is visible only while BetaVersions is on. Once BetaVersions is
            ' off, the box is hidden on the next load.
            chkBetaVersions.Visible = My.Settings.BetaVersions
            ' EasterEggCount starts again from zero on every load that is not a reset.
            EasterEggCount = 0
        End If
    End Sub

    ' Closing the Dialogbox - Cancel
    ' --------------------------- -------------------------------------------------------------
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        ' Close form without updating any settings
        Close()
    End Sub

End Class
