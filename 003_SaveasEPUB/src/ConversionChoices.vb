' Lets the user review and change the settings for one conversion before it runs, using
' FrmWordToEPUB's default instance as the shared store. ConversionChoices_Load copies its fields
' and a few My.Settings values into the controls, and UpdateGlobals copies them back when OK or
' one of the HTML buttons is clicked. Each exit hides the form rather than closing it and reports
' the choice through FrmWordToEPUB.Result: 0 for OK, 2 for HTML, 3 for HTML plus zip and 9 for
' cancel. Cover-source radio handlers write EPUBCoverImageSource at once and call DisplayCover for
' a scaled preview, while title-and-author covers are drawn into the temp folder by
' SharedCode.AddTextToCoverImage. Setting a control's value in code raises its changed event, so
' many handlers also run during loading, and the order of assignments there matters.
Option Explicit On

Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports log4net

''' <summary>
''' The class depends on FrmWordToEPUB having been filled in before the form loads, since Load reads
''' those fields directly, including opening the file named by EPUBCoverImage for the first preview.
''' </summary>
Public Class ConversionChoices
    ''' <summary>
    ''' Caption of the headings tab as designed, captured in Load before loadHeadingsReport first
    ''' runs; loadHeadingsReport rebuilds the caption from it each time, so the "* " warning prefix
    ''' appears at most once however often the report is reloaded.
    ''' </summary>
    Private headingTabLabel As String
    ''' <summary>
    ''' When False, UpdateGlobals, btnRefresh_Click and the title-and-author handler take cover text
    ''' from the title and creator boxes; when True they use FrmWordToEPUB.EPUBCoverText1 and
    ''' EPUBCoverText2. Within this class it is only read.
    ''' </summary>
    Public UserChangedCustomCoverImageOptions As Boolean    'a flag set if the user have used the cover designer to make custom changes to the cover options to make a custom cover image

    ''' <summary>
    ''' Runs once when the form first loads and fills every tab from FrmWordToEPUB. Assigning
    ''' Checked, Text or SelectedItem here raises the matching changed handlers further down, so
    ''' several of them run mid-load and can rewrite fields such as EPUBCoverImageSource; the cover
    ''' block relies on this by testing the source value again after each possible fallback.
    ''' </summary>
    Private Sub ConversionChoices_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With FrmWordToEPUB
            'Load values from the parent form

            'General tab of options
            lblDocName.Text = My.Resources.Resource.ConversionChoices_Form2_Load_Converting_document__ & Path.GetFileName(FrmWordToEPUB.SourceFile)
            txtEPUBName.Text = .EPUBName
            txtEPUBFolder.Text = .TargetFolder

            'Remember the heading tab label for later use
            headingTabLabel = tabMoreOptions.TabPages("pageHeadings").Text

            'Metadata tab
            txtTitle.Text = .EPUBmetadataTitle
            txtSubtitle.Text = .EPUBmetadataSubtitle
            txtCreator.Text = .EPUBmetadataCreator
            txtContributor.Text = .EPUBmetadataContributor
            TxtPageSource.Text = .EPUBmetadataSource

            txtSourceDate.Text = .EPUBmetadataSourceDate
            txtPublisher.Text = .EPUBmetadataPublisher
            txtRights.Text = .EPUBmetadataRights
            txtISBN.Text = .EPUBmetadataISBN
            txtDate.Text = .EPUBmetadataDate
            txtDescription.Text = .EPUBmetadataDescription
            txtSubject.Text = .EPUBmetadataSubject
            txtA11ySummary.Text = .EPUBmetadataA11ySummary
            chkAddMetadataPage.Checked = .EPUBAddMetadataPage

            'Cover Image
            txtCoverAlt.Text = .EPUBCoverImageAlt
            ' The preview is built from bytes copied into memory, so the image file itself is not
            ' kept locked by the PictureBox; DisplayCover may replace this image later in Load.
            picCoverImage.Image = Bitmap.FromStream(New MemoryStream(File.ReadAllBytes(.EPUBCoverImage)))
            ' Two booleans map to three radios: CoverImage False selects "no cover" whatever
            ' CoverImageInline holds, and UpdateGlobals performs the reverse mapping.
            If .CoverImage Then
                If .CoverImageInline Then
                    radCoverAtStart.Checked = True      'Note that this sets the option, but doesn't change the global variable
                Else
                    radCoverInPackage.Checked = True
                End If
            Else
                radNoCoverImage.Checked = True
            End If

            'Manage the options relating to before use of the image from within the Word document (these are set in conversion code)
            If .ImageFromDOCX = "none" Or .ImageFromDOCX = "" Then
                ' Disabling the radio is what makes the FromDocument test below fall back to the
                ' first-page source.
                radUseImageFromDocument.Enabled = False                     'We haven't found an image to use from the Word docx
            End If

            ' Cover-source cascade: each block may rewrite EPUBCoverImageSource on FrmWordToEPUB
            ' before the next test, so one stored value can pass through several blocks. For
            ' example "FirstPage" with no thumbnail in TempSpace and no Word detected becomes
            ' "UseTitleAndAuthor", and the last block selects that radio. These rewrites change
            ' the global at once, even if the dialog is later cancelled.
            If .EPUBCoverImageSource = "FromDocument" Then
                If radUseImageFromDocument.Enabled Then
                    radUseImageFromDocument.Checked = True
                    ' Checking the radio has already run radUseImageFromDocument_CheckedChanged,
                    ' which previews the current document image and shows the previous and next
                    ' buttons; this call previews it again.
                    DisplayCover(.ImageFromDOCX)
                Else
                    .EPUBCoverImageSource = "FirstPage" 'Hmm - strange, can't use an image from the document but have the radio button checked!
                End If
            End If

            ' Assigned from the comparison, so the radio is also cleared for other sources; its
            ' handler acts only when it becomes checked, showing a preview and moving the cover
            ' into the package.
            radUseFirstPageForCover.Checked = (.EPUBCoverImageSource = "FirstPage")
            If radUseFirstPageForCover.Checked Then
                ' With a first-page thumbnail in TempSpace, the first-page cover is forced into
                ' the package and the "cover at start" choice is hidden, matching
                ' RadUseFirstPageForCover_CheckedChanged.
                If File.Exists(FrmWordToEPUB.TempSpace & "\CoverThumbnail.jpg") Then ' Check for CoverThumbnail.jpg
                    radCoverAtStart.Visible = False
                    radCoverInPackage.Checked = True
                    DisplayCover(FrmWordToEPUB.TempSpace & "\CoverThumbnail.jpg")
                ' Without a thumbnail but with Word available, a stock image from the program's
                ' Images folder stands in as the preview.
                ElseIf .WordAppDetected Then
                    radCoverAtStart.Visible = False
                    radCoverInPackage.Checked = True
                    DisplayCover(Application.StartupPath & "\Images\WordCoverImage.jpg")
                Else
                    ' Neither a thumbnail nor Word is available, so the source drops to title and
                    ' author, which the last block of the cascade picks up.
                    .EPUBCoverImageSource = "UseTitleAndAuthor"
                End If
            End If

            ' The caption always names the file in EPUBCoverImage, even while another source is
            ' chosen, so the user can see which file "use selected" would take.
            radUseSelectedForCover.Text = Path.GetFileName(.EPUBCoverImage)
            If .EPUBCoverImageSource = "UseSelected" Then
                radUseSelectedForCover.Checked = True
                btnBrowseCoverImage.Visible = True
                DisplayCover(.EPUBCoverImage)
            End If

            If .EPUBCoverImageSource = "UseTitleAndAuthor" Then
                radUseTitleAndAuthor.Checked = True
            End If

            ' Called directly because the placement radios' handlers run only when a Checked value
            ' actually changes; a radio already in the assigned state raises no event.
            DisplayCoverImageSettings()

            ' We want to show *this* conversion's languages and *not* the languages for the first conversion that may have happened at the outset
            txtDetectedLanguage.Text = .EPUBmetadataLanguageCode

            ' Extra languages found in the document are appended in brackets: code "en" with
            ' OtherLanguages "fr" shows "en (+ fr)".
            If .OtherLanguages <> "" Then
                txtDetectedLanguage.Text &= " (+ " & .OtherLanguages & ")"
            End If
            ' The list is rebuilt from the values of SharedCode.languageHashTable on each load, in
            ' that table's enumeration order, so no entries are duplicated.
            cboLanguage.Items.Clear()
            For Each kvp As KeyValuePair(Of Long, String) In SharedCode.languageHashTable
                cboLanguage.Items.Add(kvp.Value)
            Next kvp
            ' The two pseudo-entries are removed because automatic detection is chosen with
            ' radDetectedLanguage instead; removing an item not in the list does nothing.
            cboLanguage.Items.Remove("Detect language automatically")
            cboLanguage.Items.Remove("Multiple languages")
            ' The auto-detect value is skipped because it is no longer in the list; assigning
            ' SelectedItem an item that is absent leaves no selection.
            If Not .EPUBLanguage = "Detect language automatically" Then
                cboLanguage.SelectedItem = .EPUBLanguage
            End If

            ' With no selection SelectedItem is Nothing, which VB treats as equal to "", so the
            ' second entry of the rebuilt list, index 1, becomes the choice.
            If cboLanguage.SelectedItem = "" Then
                cboLanguage.SelectedIndex = 1   ' Select 'English: en-AU' as the global default
            End If

            'Should we be using auto-detected language
            'detectLanguages = True, if the user selected automatic detection - it will also have been set to
            'False further up the chain if the user chose to update the metadata to a selected language
            'BUT if the user opts to over-write the Word document metadata, then we should reset detect.Languages to TRUE (i.e. auto-generate)
            If Not FrmWordToEPUB.detectLanguages = True Then
                ' Checking either radio runs its handler, which shows either the detected-language
                ' box or the language list in its place.
                Me.radSelectedLanguage.Checked = True
            Else
                Me.radDetectedLanguage.Checked = True
            End If

            'See if we are defaulting to LTR or RTL
            If .EPUBPageDirection = "ltr" Then
                ' Only the exact string "ltr" selects left-to-right; any other value, including
                ' empty or "LTR", selects right-to-left.
                radLTR.Checked = True
                radRTL.Checked = False
            Else
                radLTR.Checked = False
                radRTL.Checked = True
            End If

            'See if we are including an H1 file inline
            chkIncludeTitlePageInline.Checked = .TitlePageInline

            'Configure the table of contents options
            cboTOCdepth.SelectedItem = .TOCDepth
            ' chkTOC is set before ShowHideTocTitle runs, so the title fields follow the loaded
            ' value.
            chkTOC.Checked = .TOC
            txtTOCTitle.Text = .TOCTitle
            ' Called directly because CheckedChanged does not fire when the loaded value equals
            ' the checkbox's current state.
            ShowHideTocTitle()                  'Turn off the TOC title options if TOC not enabled
            chkDeleteWordTOC.Checked = .DeleteWordTOC

            'Configure the html split option
            cboSplitHTMLHeading.SelectedItem = .EPUBHTMLSplit

            'Pagination tab
            If Not .WordAppDetected Then
                ' Disabling only stops the user picking these; the Select Case below still checks
                ' one of them if GeneratePageNumbersFrom names it.
                radWordPageNumbers.Enabled = False      'If Word is not there, can't use these options
                radHeadersFooters.Enabled = False
            End If
            ' The caption is rewritten through SharedCode.ReplaceBetweenSingleQuotes with the
            ' PgNumMarked setting followed by "#", so the label follows the configured marker.
            rad_PAGE_NUMBER.Text = SharedCode.ReplaceBetweenSingleQuotes(rad_PAGE_NUMBER.Text,
                                                                         My.Settings.PgNumMarked & "#")

            ' Each of the six stored strings checks one radio; a value not listed leaves all six
            ' unchecked.
            Select Case .GeneratePageNumbersFrom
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
            chkVisiblePageNumbers.Checked = .EPUBVisiblePageNumbers
            txtPageNumberPrefix.Text = .EPUBPageNumberPrefix
            txtPageNumberSuffix.Text = .EPUBPageNumberSuffix
            ' Run directly so the page-number fields reflect the loaded radio and checkbox even
            ' when no changed event fired.
            ShowHideVisiblePageNumberOptions()

            'Styling options
            Select Case .styleMode
                ' An enum value other than these two leaves both style radios unchecked; each
                ' radio's handler calls ShowHideStyleOptions when its value changes.
                Case FrmWordToEPUB.StyleModeEnum.FromStylesheet
                    Me.radStyleByStylesheet.Checked = True
                Case FrmWordToEPUB.StyleModeEnum.FromOptions
                    Me.radStyleByOptions.Checked = True
            End Select

            txtStylesheet.Text = .EPUBCSS
            ' Puts the caret at the end so a long stylesheet path shows its file name rather than
            ' its start.
            txtStylesheet.SelectionStart = txtStylesheet.Text.Length

            ' Each radio is set from its own comparison, so exactly one is checked when
            ' TextJustification holds one of the four values and none otherwise; UpdateGlobals
            ' stores "none checked" as Null.
            radJustify.Checked = (.TextJustification = FrmWordToEPUB.JustificationEnum.Justified)
            radLeft.Checked = (.TextJustification = FrmWordToEPUB.JustificationEnum.Left)
            radRight.Checked = (.TextJustification = FrmWordToEPUB.JustificationEnum.Right)
            radNothing.Checked = (.TextJustification = FrmWordToEPUB.JustificationEnum.Null)

            ' Two radios mirror one Boolean, so exactly one of them is checked.
            radIndent.Checked = .IndentFirstLine
            radNoIndent.Checked = Not .IndentFirstLine

            ' Font fallback chain: the stored font, then "None", then index 1. Assigning an item
            ' absent from the list leaves SelectedItem as Nothing, which equals "", so the next
            ' step runs; each change also runs cboFont_SelectedIndexChanged and with it
            ' ShowFontPreview.
            cboFont.SelectedItem = .EPUBFont
            If cboFont.SelectedItem = "" Then
                cboFont.SelectedItem = "None"
            End If
            If cboFont.SelectedItem = "" Then cboFont.SelectedIndex = 1
            ' A TableStyle other than these two leaves both radios unchecked, which UpdateGlobals
            ' then stores as GridStyle.
            radHorizontalLines.Checked = (.TableStyle = FrmWordToEPUB.TableStyleEnum.HorizontalLines)
            radGridLines.Checked = (.TableStyle = FrmWordToEPUB.TableStyleEnum.GridStyle)

            'See if we need to show math options
            If FrmWordToEPUB.mathDetected Then
                ' Example: 3 Office Math objects and 2 MathType objects give "Math detected
                ' (Office Math + MathType): 3 + 2 = 5".
                lblMathReport.Text = "Math detected (Office Math + MathType): " & FrmWordToEPUB.WordXMLMath & " + " & FrmWordToEPUB.WordXMLMTMath & " = " & (FrmWordToEPUB.WordXMLMath + FrmWordToEPUB.WordXMLMTMath)
                ' Any style other than "ImageWithAlt", including empty, selects MathML.
                Select Case .EPUBMathStyle
                    Case "ImageWithAlt"
                        radMathAsImageWithAlt.Checked = True
                    Case Else
                        radMathML.Checked = True 'Default to MathML
                End Select
                ' Whenever math is detected the self-contained HTML checkbox is locked; its
                ' Checked state still comes from settings a few lines below.
                chkSelfContained.Enabled = False
            Else
                ' Without math the tab is removed and its controls keep their initial state;
                ' UpdateGlobals changes EPUBMathStyle only if one of the math radios is checked.
                tabMoreOptions.TabPages.Remove(pageMath)
            End If

            'See if we need to show headings options
            If FrmWordToEPUB.headingsPresent Then
                ' headingTabLabel was captured above, before this first call, so the caption built
                ' here starts from the unmarked tab text.
                loadHeadingsReport()
            Else
                tabMoreOptions.TabPages.Remove(pageHeadings)
            End If

            ' These three come from My.Settings rather than FrmWordToEPUB, and UpdateGlobals or
            ' the HTML buttons write them back to settings.
            chkSelfContained.Checked = My.Settings.HTMLSelfContained            'Make HTML self-contained
            chkHTMLTOC.Checked = My.Settings.HTMLTOC                            'Make HTML TOC
            chkHTMLMathJax.Checked = My.Settings.HTMLMathJax                    'Make HTML with MathJax
            ' The zip button's caption is derived from the HTML button's, so a caption "Make HTML"
            ' would become "Make HTML + .zip".
            btnMakeHTMLzip.Text = btnMakeHTML.Text & " + .zip"

            'Customise the Figure filename descriptors
            txtImageFilenamStub.Text = .customimagefilename
            ' The MathJax option is shown only when math was detected; while hidden, its Checked
            ' value is still saved by UpdateGlobals.
            If FrmWordToEPUB.mathDetected Then
                chkHTMLMathJax.Visible = True
            Else
                chkHTMLMathJax.Visible = False
            End If

            ' Runs after the math and headings tabs may have been removed, so in advanced mode
            ' with OfferOtherFormats on, pageOtherOutputs lands after whichever tabs remain.
            AdjustDialog(My.Settings.Advanced)                  'Show the advanced options to start with if Advanced was set in Settings - else to Simple

            'Ensure the form is visible - occasionally it isn't shown for some people
            Me.StartPosition = FormStartPosition.CenterParent
            ' Switching TopMost on and off raises the window above others once without leaving it
            ' always on top; Activate then gives it focus.
            Me.TopMost = True
            Me.TopMost = False
            Me.Activate()
        End With
        FrmWordToEPUB.logger.Debug("Completed loading the conversion options dialog")
    End Sub

    ''' <summary>
    ''' Runs after the form is first displayed. Any exception from these property setters is
    ''' discarded, so the dialog still opens with the browser control's default behaviour.
    ''' </summary>
    Private Sub ConversionChoices_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        'Try to disable context menus for the web browser control
        Try
            webHeadings.AllowWebBrowserDrop = False
            webHeadings.IsWebBrowserContextMenuEnabled = False
            webHeadings.WebBrowserShortcutsEnabled = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether btnSaveMetadataToDocument is shown. Only ".docx" files qualify, and the
    ''' comparison is case-sensitive, so an extension in capitals also exits here. The probe opens
    ''' the package for editing and closes it straight away without changes: success shows the
    ''' button, and after a failure the button is shown only if the document is open in Word.
    ''' </summary>
    Private Sub MaybeShowSaveMetadataButton()
        'We don't need to do this if it is not a .docx file
        If Path.GetExtension(FrmWordToEPUB.SourceFile) <> ".docx" Then Exit Sub

        'If the document is currently open in Word, then we can't open it again using OpenXML, so we would just assume that it's OK to show the button
        Try
            ' The empty Using block only opens and disposes the package; any exception while
            ' opening, such as from a locked file, moves control to the Catch.
            Using myDoc As WordprocessingDocument = WordprocessingDocument.Open(FrmWordToEPUB.SourceFile, True)
            End Using
            btnSaveMetadataToDocument.Visible = True

        Catch ex As Exception
            ' When the direct open failed, SharedCode.ThisDocumentIsOpenInWord alone decides
            ' whether the button appears.
            If SharedCode.ThisDocumentIsOpenInWord(FrmWordToEPUB.SourceFile) Then   'The file is open in Word - OK to offer the button
                btnSaveMetadataToDocument.Visible = True
            Else
                btnSaveMetadataToDocument.Visible = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Cancel skips UpdateGlobals, so edited controls are not copied back; fields the cover
    ''' handlers wrote directly, such as EPUBCoverImageSource and EPUBCoverImage, keep their new
    ''' values. Result 9 is the same cancel code that FormClosing sets.
    ''' </summary>
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
        FrmWordToEPUB.Result = 9
    End Sub

    ''' <summary>
    ''' The form is hidden first, the controls are then copied into FrmWordToEPUB, and Result
    ''' becomes 0 only after the copy has finished.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Hide()
        UpdateGlobals()
        FrmWordToEPUB.Result = 0
    End Sub

    ''' <summary>
    ''' This dialog stays hidden while the modal settings form is open and is shown again
    ''' afterwards; Load does not run again, so settings changed there are not reloaded into these
    ''' controls.
    ''' </summary>
    Private Sub BtnSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSettings.Click
        Me.Hide()
        FrmSettings.ShowDialog()
        Me.Show()
    End Sub

    Private Sub PicCoverImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picCoverImage.Click
    End Sub


    ''' <summary>
    ''' tabMoreOptions.Enabled serves as the mode flag; AdjustDialog keeps Enabled and Visible in
    ''' step, so a disabled tab control means simple mode and the click expands the dialog.
    ''' </summary>
    Private Sub BtnMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMore.Click
        'If expanding the dialog, then we want to show the tab page
        If tabMoreOptions.Enabled = False Then
            AdjustDialog(True)
        Else
            AdjustDialog(False)
        End If
    End Sub

    ''' <summary>
    ''' Copies every control back into FrmWordToEPUB, mostly the reverse of ConversionChoices_Load,
    ''' then saves two HTML settings. Called from BtnOK_Click, btnMakeHTML_Click and
    ''' btnMakeHTMLzip_Click after the form has been hidden.
    ''' </summary>
    Private Sub UpdateGlobals()
        'Update the global variables from the options in the form
        With FrmWordToEPUB
            'Take the output filename - this includes the extension for Single HTML page or a zip file
            .EPUBName = txtEPUBName.Text
            ' The folder text is used as typed; BtnBrowseTargetFolder_Click only fills the box.
            .TargetFolder = txtEPUBFolder.Text

            'Assign metadata properties in preparation for use
            .EPUBmetadataTitle = txtTitle.Text
            .EPUBmetadataSubtitle = txtSubtitle.Text
            .EPUBmetadataCreator = txtCreator.Text
            .EPUBmetadataContributor = txtContributor.Text
            .EPUBmetadataSource = TxtPageSource.Text

            ' Only the source date is trimmed; the other metadata fields are stored exactly as
            ' typed, surrounding spaces included.
            .EPUBmetadataSourceDate = txtSourceDate.Text.Trim
            .EPUBmetadataPublisher = txtPublisher.Text
            .EPUBmetadataRights = txtRights.Text
            .EPUBmetadataISBN = txtISBN.Text
            .EPUBmetadataDate = txtDate.Text
            .EPUBmetadataDescription = txtDescription.Text
            .EPUBmetadataSubject = txtSubject.Text
            .EPUBmetadataA11ySummary = txtA11ySummary.Text
            .EPUBAddMetadataPage = chkAddMetadataPage.Checked

            'Cover Image
            .EPUBCoverImageAlt = txtCoverAlt.Text

            ' Reverse of the mapping in Load: "at start" sets both flags, "in package" sets
            ' CoverImage without CoverImageInline, and the no-cover radio, or no radio checked,
            ' clears both.
            If radCoverAtStart.Checked Then                 'Means cover is to be inline, not in the package
                .CoverImage = True
                .CoverImageInline = True
            ElseIf radCoverInPackage.Checked Then
                .CoverImage = True
                .CoverImageInline = False
            Else                                                'No cover image is to be used
                .CoverImage = False
                .CoverImageInline = False
            End If

            ' 'Teach' the program to use Author and Title information (if the user hasn't modified the cover image to contain something other than this information
            ' If the user clicks on the cover image but then cancels, then we have not made any changes, so UserChangedCustomCoverImageOptions will remain false
            If UserChangedCustomCoverImageOptions = False Then
                ' Unless the cover designer changed them, the cover texts follow the metadata just
                ' stored, so editing the title or creator here also changes the generated cover
                ' text.
                FrmWordToEPUB.EPUBCoverText1 = FrmWordToEPUB.EPUBmetadataTitle
                FrmWordToEPUB.EPUBCoverText2 = FrmWordToEPUB.EPUBmetadataCreator
            End If

            'Language
            .EPUBLanguage = CType(cboLanguage.SelectedItem, String)
            ' With detection chosen only the flag is set, and EPUBmetadataLanguageCode keeps the
            ' detected code. Otherwise the code is the part after the first colon, up to any
            ' second colon, trimmed and lower-cased: "French: fr-FR" gives "fr-fr". Text without a
            ' colon, or no selection at all, throws inside the Try and is only logged, leaving the
            ' previous code.
            If radDetectedLanguage.Checked Then
                .detectLanguages = True
            Else
                .detectLanguages = False
                Try
                    .EPUBmetadataLanguageCode = .EPUBLanguage.Split(":")(1).Trim.ToLower
                Catch ex As Exception
                    FrmWordToEPUB.logger.Debug("Exception thrown when trying to extract language code from " & .EPUBLanguage)
                End Try
            End If

            'Page progression direction
            If radLTR.Checked Then .EPUBPageDirection = "ltr" Else .EPUBPageDirection = "rtl"
            .TitlePageInline = chkIncludeTitlePageInline.Checked

            'Table of Contents options
            Try         'Not sure why, but gets an exception when FrmWordToEPUB loads from Debug code, without triggering an error when executed in the immediate window.
                ' With no selection SelectedItem is Nothing and ToString throws; the Catch logs
                ' this and TOCDepth keeps its previous value.
                .TOCDepth = Trim(cboTOCdepth.SelectedItem.ToString)         'Controls the depth of headings to be included in the TOC
            Catch ex As System.Exception
                FrmWordToEPUB.logger.Debug("Exception thrown when reading the TOCDepth from cboTOCdepth.SelectedItem")
            End Try

            ' A depth of 0 is raised to 1; TOCDepth must hold an integer string here because
            ' Convert.ToInt16 parses it.
            If Convert.ToInt16(.TOCDepth) = 0 Then .TOCDepth = 1
            .TOC = chkTOC.Checked                                       'Controls whether or not to include a TOC
            .TOCTitle = txtTOCTitle.Text                                'Controls whether or not the title of the TOC in include in the TOC
            .DeleteWordTOC = chkDeleteWordTOC.Checked

            'Styling options
            .EPUBCSS = txtStylesheet.Text
            ' Same pattern as TOCDepth but outside any Try: cboSplitHTMLHeading needs a selected
            ' item, and a split level of 0 is stored as 1.
            .EPUBHTMLSplit = Trim(cboSplitHTMLHeading.SelectedItem.ToString)
            If Convert.ToInt16(.EPUBHTMLSplit) = 0 Then .EPUBHTMLSplit = 1
            ' At most one of these radios is checked; if none is, GeneratePageNumbersFrom keeps
            ' the value it had, including a value ConversionChoices_Load did not recognise.
            If radWordPageNumbers.Checked Then .GeneratePageNumbersFrom = "Word"
            If radHeadersFooters.Checked Then .GeneratePageNumbersFrom = "WordHeadersAndFooters"
            If radH6.Checked Then .GeneratePageNumbersFrom = "H6"
            If radPageNumberDAISY.Checked Then .GeneratePageNumbersFrom = "PNDAISY"
            If rad_PAGE_NUMBER.Checked Then .GeneratePageNumbersFrom = "PRINTPAGE"
            If radNoPageNumbers.Checked Then .GeneratePageNumbersFrom = "NoPageNumbers"
            .EPUBVisiblePageNumbers = chkVisiblePageNumbers.Checked
            .EPUBPageNumberSuffix = txtPageNumberSuffix.Text
            .EPUBPageNumberPrefix = txtPageNumberPrefix.Text
            ' Any state other than the stylesheet radio being checked, including neither radio
            ' checked, is stored as FromOptions.
            If radStyleByStylesheet.Checked Then
                .styleMode = FrmWordToEPUB.StyleModeEnum.FromStylesheet
            Else
                .styleMode = FrmWordToEPUB.StyleModeEnum.FromOptions
            End If
            ' Tested in the order Left, Right, Justified; if none of those is checked, including
            ' when radNothing is, the value becomes Null.
            If radLeft.Checked Then
                .TextJustification = FrmWordToEPUB.JustificationEnum.Left
            ElseIf radRight.Checked Then
                .TextJustification = FrmWordToEPUB.JustificationEnum.Right
            ElseIf radJustify.Checked Then
                .TextJustification = FrmWordToEPUB.JustificationEnum.Justified
            Else
                .TextJustification = FrmWordToEPUB.JustificationEnum.Null
            End If
            .IndentFirstLine = radIndent.Checked
            ' The selected list text itself is stored rather than an index, so EPUBFont must match
            ' a list entry for Load to reselect it next time.
            .EPUBFont = cboFont.SelectedItem
            ' Anything other than horizontal lines, including neither radio checked, becomes
            ' GridStyle.
            If radHorizontalLines.Checked Then
                .TableStyle = FrmWordToEPUB.TableStyleEnum.HorizontalLines
            Else
                .TableStyle = FrmWordToEPUB.TableStyleEnum.GridStyle
            End If

            'Save math style and preference for MathJax
            If radMathML.Checked Then
                .EPUBMathStyle = "MathML"
            ElseIf radMathAsImageWithAlt.Checked Then
                .EPUBMathStyle = "ImageWithAlt"
            End If

            'Image filenames
            .customimagefilename = txtImageFilenamStub.Text

        End With

        ' HTMLSelfContained and HTMLMathJax are persisted on every accept; HTMLTOC is saved only
        ' by the two HTML buttons.
        My.Settings.HTMLSelfContained = chkSelfContained.Checked
        My.Settings.HTMLMathJax = chkHTMLMathJax.Checked

        ' Saving writes the user settings out, so the next ConversionChoices_Load starts from
        ' these values.
        My.Settings.Save()
    End Sub


    ''' <summary>
    ''' Switches between the simple layout, which hides the tab control, and the advanced one,
    ''' resizing the form to end 50 pixels below the last visible control: tabMoreOptions.Top 200
    ''' and Height 300 give a form height of 550. showMore is ByRef but never assigned, so callers'
    ''' values are left as they were.
    ''' </summary>
    Private Sub AdjustDialog(ByRef showMore As Boolean)
        If showMore Then     'Shows all the advanced options
            tabMoreOptions.Enabled = True
            tabMoreOptions.Visible = True
            ' Remove first and then re-insert at the end so pageOtherOutputs appears at most once
            ' and always as the last tab, whatever was removed in ConversionChoices_Load.
            tabMoreOptions.TabPages.Remove(pageOtherOutputs)
            If My.Settings.OfferOtherFormats Then
                ' Inserting at Count appends, so pageOtherOutputs is the last tab whenever
                ' OfferOtherFormats is on.
                tabMoreOptions.TabPages.Insert(tabMoreOptions.TabPages.Count, pageOtherOutputs) ' Add at end
            End If

            ' Help and Settings are enabled and shown in the same way in both modes.
            btnHelp.Enabled = True
            btnHelp.Visible = True
            btnSettings.Enabled = True
            btnSettings.Visible = True
            Me.Height = tabMoreOptions.Top + tabMoreOptions.Height + 50
            btnMore.Text = My.Resources.Resource.ConversionChoices_AdjustDialog_Simple
        Else
            tabMoreOptions.Enabled = False
            tabMoreOptions.Visible = False
            ' Removing a page that is not in the collection does nothing, so repeated switches to
            ' simple mode leave the tab list unchanged.
            tabMoreOptions.TabPages.Remove(pageOtherOutputs)
            btnHelp.Enabled = True
            btnHelp.Visible = True
            btnSettings.Enabled = True
            btnSettings.Visible = True
            ' Here the height ends 50 pixels below btnMore, which cuts off the hidden tab control.
            Me.Height = btnMore.Top + btnMore.Height + 50
            btnMore.Text = My.Resources.Resource.ConversionChoices_AdjustDialog_Advanced
        End If
    End Sub

    ''' <summary>
    ''' Handles btnHelp despite its name; the Help form is shown modally while this dialog is
    ''' hidden.
    ''' </summary>
    Private Sub BtnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Me.Hide()
        Help.ShowDialog()
        Me.Show()
    End Sub

    ''' <summary>
    ''' Only .png and .jpg files are offered; FileName is cleared so no earlier choice is
    ''' preselected, and the remembered folder is used only if it still exists.
    ''' </summary>
    Private Sub BtnBrowseCoverImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseCoverImage.Click
        dlgBrowseCoverImage.Filter = "Images|*.png;*.jpg"
        dlgBrowseCoverImage.Title = My.Resources.Resource.ConversionChoices_BtnBrowseCoverImage_Click_Select_a_cover_image
        dlgBrowseCoverImage.FileName = ""
        If Directory.Exists(My.Settings.LastImagesFolder) Then dlgBrowseCoverImage.InitialDirectory = My.Settings.LastImagesFolder
        If dlgBrowseCoverImage.ShowDialog() = Windows.Forms.DialogResult.OK Then
            DisplayCover(dlgBrowseCoverImage.FileName)
            ' EPUBCoverImage must be set before the radio is checked, because
            ' RadUseSelectedForCover_CheckedChanged previews EPUBCoverImage and sets the source to
            ' "UseSelected"; the DisplayCover call above covers the case where the radio was
            ' already checked and no event fires.
            FrmWordToEPUB.EPUBCoverImage = dlgBrowseCoverImage.FileName

            '20230819 Added next two statements
            radUseSelectedForCover.Checked = True
            radUseSelectedForCover.Text = Path.GetFileName(FrmWordToEPUB.EPUBCoverImage)

            ' The chosen image's folder is remembered and saved at once, whether or not the dialog
            ' is later accepted.
            My.Settings.LastImagesFolder = Path.GetDirectoryName(dlgBrowseCoverImage.FileName)
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' The current folder text serves as both the dialog's description and its starting path; a
    ''' confirmed choice fills the text box and is saved as LastTargetFolder straight away.
    ''' </summary>
    Private Sub BtnBrowseTargetFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowseTargetFolder.Click

        dlgBrowseFolder.Description = txtEPUBFolder.Text
        dlgBrowseFolder.ShowNewFolderButton = True
        dlgBrowseFolder.SelectedPath = txtEPUBFolder.Text
        If dlgBrowseFolder.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txtEPUBFolder.Text = dlgBrowseFolder.SelectedPath
            My.Settings.LastTargetFolder = dlgBrowseFolder.SelectedPath
            My.Settings.Save()
        End If
    End Sub

    Private Sub ConversionChoices_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        'Handle the event where the user closes the form using the system menu (Mono also raises it, as UserClosing, when a button has already hidden the dialog)
        If e.CloseReason = CloseReason.UserClosing AndAlso Me.Visible Then
            ' Cancelling the close keeps the form instance alive and sends a system-menu close
            ' down the same hide-and-Result-9 path as Cancel; the Visible test leaves Result alone
            ' when a button has already hidden the form.
            e.Cancel = True
            Me.Hide()
            FrmWordToEPUB.Result = 9
        End If

    End Sub

    ''' <summary>
    ''' Acts only when the radio becomes checked. The preview is the first-page thumbnail in
    ''' TempSpace if present, otherwise the stock Word image; the cover is then forced into the
    ''' package and the inline option hidden, so a first-page cover cannot be placed at the start.
    ''' </summary>
    Private Sub RadUseFirstPageForCover_CheckedChanged(sender As Object, e As EventArgs) _
        Handles radUseFirstPageForCover.CheckedChanged
        If radUseFirstPageForCover.Checked = True Then
            If File.Exists(FrmWordToEPUB.TempSpace & "\CoverThumbnail.jpg") Then ' Check for CoverThumbnail.jpg
                DisplayCover(FrmWordToEPUB.TempSpace & "\CoverThumbnail.jpg")
            Else
                DisplayCover(Application.StartupPath & "\Images\WordCoverImage.jpg")
            End If
            radCoverInPackage.Checked = True
            radCoverAtStart.Visible = False
            FrmWordToEPUB.EPUBCoverImageSource = "FirstPage"
        End If
    End Sub

    ''' <summary>
    ''' On becoming checked it shows the navigation buttons, previews the current document image and
    ''' restores the inline option that the first-page choice hides; ShowImageFromWordDocument hides
    ''' the buttons again when no document image is available.
    ''' </summary>
    Private Sub radUseImageFromDocument_CheckedChanged(sender As Object, e As EventArgs) _
        Handles radUseImageFromDocument.CheckedChanged
        If radUseImageFromDocument.Checked = True Then
            btnPreviousImageFromDocument.Visible = True
            btnNextImageFromDocument.Visible = True
            ShowImageFromWordDocument()
            radCoverAtStart.Visible = True
            FrmWordToEPUB.EPUBCoverImageSource = "FromDocument"
        Else
            btnPreviousImageFromDocument.Visible = False
            btnNextImageFromDocument.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Works like the document-image handler: the browse button is shown only while this radio is
    ''' checked, and the preview comes from EPUBCoverImage.
    ''' </summary>
    Private Sub RadUseSelectedForCover_CheckedChanged(sender As Object, e As EventArgs) _
        Handles radUseSelectedForCover.CheckedChanged
        If radUseSelectedForCover.Checked = True Then
            btnBrowseCoverImage.Visible = True
            DisplayCover(FrmWordToEPUB.EPUBCoverImage)
            radCoverAtStart.Visible = True
            FrmWordToEPUB.EPUBCoverImageSource = "UseSelected"
        Else
            btnBrowseCoverImage.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Shows a placeholder from the Images folder first, then, only when the cover tab is in front,
    ''' draws title and creator text into GeneratedCoverImage.jpg in TempSpace and previews that
    ''' file.
    ''' </summary>
    Private Sub radUseTitleAndAuthor_CheckedChanged(sender As Object, e As EventArgs) _
        Handles radUseTitleAndAuthor.CheckedChanged

        If radUseTitleAndAuthor.Checked = True Then

            btnCoverDesigner.Visible = True
            btnRefresh.Visible = True
            DisplayCover(Application.StartupPath & "\Images\working.png")
            radCoverAtStart.Visible = True
            FrmWordToEPUB.EPUBCoverImageSource = "UseTitleAndAuthor"

            ' Generation is skipped unless the cover tab is in front, so changes made in code,
            ' such as in ConversionChoices_Load, only show the placeholder.
            If tabMoreOptions.SelectedTab Is pageCoverImage Then

                ' Until the designer has changed the options, the live title and creator boxes
                ' supply the text; afterwards EPUBCoverText1 and EPUBCoverText2 do. In both cases
                ' sizes, font, colours, position and background come from the last-used cover
                ' settings.
                If Not UserChangedCustomCoverImageOptions Then

                    SharedCode.AddTextToCoverImage(FrmWordToEPUB.EPUBCoverBackgroundImage, FrmWordToEPUB.TempSpace & "\GeneratedCoverImage.jpg",
                                               txtTitle.Text, My.Settings.LastCoverText1Size, txtCreator.Text, My.Settings.LastCoverText2Size,
                                               My.Settings.LastCoverTextJustification, My.Settings.LastCoverTextFont, My.Settings.LastCoverTextColor,
                                               My.Settings.LastCoverTextPosition, My.Settings.LastCoverBackgroundColor, My.Settings.LastCoverImageOrColor
                                               )
                Else
                    SharedCode.AddTextToCoverImage(FrmWordToEPUB.EPUBCoverBackgroundImage, FrmWordToEPUB.TempSpace & "\GeneratedCoverImage.jpg",
                                                   FrmWordToEPUB.EPUBCoverText1, My.Settings.LastCoverText1Size, FrmWordToEPUB.EPUBCoverText2,
                                                   My.Settings.LastCoverText2Size,
                                               My.Settings.LastCoverTextJustification, My.Settings.LastCoverTextFont, My.Settings.LastCoverTextColor,
                                               My.Settings.LastCoverTextPosition, My.Settings.LastCoverBackgroundColor, My.Settings.LastCoverImageOrColor
                                               )
                End If
                DisplayCover(FrmWordToEPUB.TempSpace & "\GeneratedCoverImage.jpg")
            End If
        Else
            btnCoverDesigner.Visible = False
            btnRefresh.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Does nothing when the file is missing. Otherwise the image is read through memory so the
    ''' file stays unlocked, and the PictureBox is resized to fit inside CoverThumbWidth by
    ''' CoverThumbHeight while keeping the image's aspect ratio. With a 200 x 300 box, a 1000 x 500
    ''' image (ratio 0.5, below 1.5) is shown at 200 x 100, and a 600 x 1200 image (ratio 2) at 150
    ''' x 300.
    ''' </summary>
    Public Sub DisplayCover(filename As String)
        ' Displays the selected image as a cover image (to the maximum size permitted by the display dialog box)
        If File.Exists(filename) = True Then
            Dim ImageBytes() As Byte
            Dim coverImage As Bitmap
            Dim coverhite, coverwidth As Integer

            ImageBytes = File.ReadAllBytes(filename)
            coverImage = System.Drawing.Image.FromStream(New System.IO.MemoryStream(
                                              ImageBytes))
            coverhite = coverImage.Height
            coverwidth = coverImage.Width
            ' The / operator makes both ratios floating point; an image that is wider than the box
            ' in proportion is limited by width, otherwise by height.
            If coverhite / coverwidth < FrmWordToEPUB.CoverThumbHeight / FrmWordToEPUB.CoverThumbWidth Then
                picCoverImage.ClientSize = New Size(FrmWordToEPUB.CoverThumbWidth, FrmWordToEPUB.CoverThumbWidth * coverhite / coverwidth)
            Else
                picCoverImage.ClientSize = New Size(FrmWordToEPUB.CoverThumbHeight * coverwidth / coverhite, FrmWordToEPUB.CoverThumbHeight)
            End If
            ' The previous preview is disposed before being replaced; the label then reports the
            ' source image's pixel size, not the scaled size.
            If picCoverImage.Image IsNot Nothing Then picCoverImage.Image.Dispose()
            picCoverImage.Image = coverImage
            picCoverImage.Refresh()
            lblImageInfo.Text = coverImage.Width.ToString & " x " & coverImage.Height.ToString & " px"
        End If
    End Sub

    ''' <summary>
    ''' GetNextImageFromDOCX receives the current image and a step of +1 here or -1 in the
    ''' previous-button handler; its result becomes the new current image, which
    ''' ShowImageFromWordDocument then previews.
    ''' </summary>
    Private Sub btnNextImageFromDocument_Click(sender As Object, e As EventArgs) Handles btnNextImageFromDocument.Click
        ' Get the image to display and use
        FrmWordToEPUB.ImageFromDOCX = FrmWordToEPUB.GetNextImageFromDOCX(FrmWordToEPUB.ImageFromDOCX, 1)
        ShowImageFromWordDocument()
    End Sub

    Private Sub btnPreviousImageFromDocument_Click(sender As Object, e As EventArgs) Handles btnPreviousImageFromDocument.Click
        ' Get the image to display and use
        FrmWordToEPUB.ImageFromDOCX = FrmWordToEPUB.GetNextImageFromDOCX(FrmWordToEPUB.ImageFromDOCX, -1)
        ShowImageFromWordDocument()
    End Sub

    ''' <summary>
    ''' "none" and empty both mean no document image, as in Load; in that case the stock Word image
    ''' is shown and the navigation buttons are hidden.
    ''' </summary>
    Private Sub ShowImageFromWordDocument()
        ' Get the image to display and use
        If FrmWordToEPUB.ImageFromDOCX <> "none" And FrmWordToEPUB.ImageFromDOCX <> "" Then
            DisplayCover(FrmWordToEPUB.ImageFromDOCX)
            btnPreviousImageFromDocument.Visible = True
            btnNextImageFromDocument.Visible = True
        Else
            DisplayCover(Application.StartupPath & "\Images\WordCoverImage.jpg")
            btnPreviousImageFromDocument.Visible = False
            btnNextImageFromDocument.Visible = False
        End If
    End Sub

    Private Sub btnOpenReportInBrowser_Click(sender As Object, e As EventArgs) Handles btnOpenReportInBrowser.Click
        ' Opens the headings report in the default browser
        Dim url As String = Nothing

        Try

            If radH6.Checked Then
                url = "file://" & FrmWordToEPUB.TempSpace & "\WordToEPUBheadingsReport_ignore_h6.html"
                Process.Start(OpenWithDesktop(New ProcessStartInfo(url)))
            Else
                url = "file://" & FrmWordToEPUB.TempSpace & "\WordToEPUBheadingsReport.html"
                Process.Start(OpenWithDesktop(New ProcessStartInfo(url)))
            End If
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Error launching browser with this file loaded: " & url)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on both checking and unchecking, so the report and the tab caption switch whenever the
    ''' H6 page-number choice changes.
    ''' </summary>
    Private Sub radH6_CheckedChanged(sender As Object, e As EventArgs) Handles radH6.CheckedChanged
        loadHeadingsReport()
    End Sub

    ''' <summary>
    ''' The source group, alt text, preview and size label are all hidden for "no cover" and all
    ''' shown for either placement; called from the three placement radios and once from Load.
    ''' </summary>
    Private Sub DisplayCoverImageSettings()
        If radNoCoverImage.Checked Then
            grpCoverSource.Visible = False
            lblCoverAlt.Visible = False
            txtCoverAlt.Visible = False
            picCoverImage.Visible = False
            lblImageInfo.Visible = False
        Else
            grpCoverSource.Visible = True
            lblCoverAlt.Visible = True
            txtCoverAlt.Visible = True
            picCoverImage.Visible = True
            lblImageInfo.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The three placement radios share this one refresh, and each fires on both check and uncheck,
    ''' so the layout follows every change.
    ''' </summary>
    Private Sub radNoCoverImage_CheckedChanged(sender As Object, e As EventArgs) Handles radNoCoverImage.CheckedChanged
        DisplayCoverImageSettings()
    End Sub

    Private Sub radCoverInPackage_CheckedChanged(sender As Object, e As EventArgs) Handles radCoverInPackage.CheckedChanged
        DisplayCoverImageSettings()
    End Sub

    Private Sub radCoverAtStart_CheckedChanged(sender As Object, e As EventArgs) Handles radCoverAtStart.CheckedChanged
        DisplayCoverImageSettings()
    End Sub

    Private Sub chkVisiblePageNumbers_CheckedChanged(sender As Object, e As EventArgs) Handles chkVisiblePageNumbers.CheckedChanged
        EnableDisablePrefixFields()
    End Sub

    ''' <summary>
    ''' The prefix and suffix fields follow the visible-page-numbers checkbox.
    ''' </summary>
    Private Sub EnableDisablePrefixFields()
        lblPageNumberPrefix.Enabled = chkVisiblePageNumbers.Checked
        txtPageNumberPrefix.Enabled = chkVisiblePageNumbers.Checked
        lblPageNumberSuffix.Enabled = chkVisiblePageNumbers.Checked
        txtPageNumberSuffix.Enabled = chkVisiblePageNumbers.Checked
    End Sub

    ''' <summary>
    ''' "No page numbers" disables the checkbox and all prefix and suffix fields; any other choice
    ''' re-enables the checkbox and lets its state decide the fields.
    ''' </summary>
    Private Sub ShowHideVisiblePageNumberOptions()
        If radNoPageNumbers.Checked Then
            chkVisiblePageNumbers.Enabled = False
            lblPageNumberPrefix.Enabled = False
            txtPageNumberPrefix.Enabled = False
            lblPageNumberSuffix.Enabled = False
            txtPageNumberSuffix.Enabled = False
        Else
            chkVisiblePageNumbers.Enabled = True
            EnableDisablePrefixFields()
        End If
    End Sub

    ''' <summary>
    ''' Exactly one of the two groups is enabled; the font preview is hidden in stylesheet mode and
    ''' recomputed from the font list in options mode.
    ''' </summary>
    Private Sub ShowHideStyleOptions()
        If radStyleByStylesheet.Checked Then
            grpStylesheet.Enabled = True
            grpStylingOptions.Enabled = False
            picFontPreview.Visible = False
        Else
            grpStylesheet.Enabled = False
            grpStylingOptions.Enabled = True
            ShowFontPreview()
        End If
    End Sub

    ''' <summary>
    ''' Saves both HTML checkboxes first, then UpdateGlobals copies the rest and saves settings
    ''' again; Result 2 distinguishes this exit from OK, and the zip handler below differs only in
    ''' using 3.
    ''' </summary>
    Private Sub btnMakeHTML_Click(sender As Object, e As EventArgs) Handles btnMakeHTML.Click
        My.Settings.HTMLSelfContained = chkSelfContained.Checked
        My.Settings.HTMLTOC = chkHTMLTOC.Checked
        My.Settings.Save()

        'In conversion code, a global boolean variable called 'selfContainedHTML' is used. setting its value now.
        Me.Hide()
        UpdateGlobals()
        FrmWordToEPUB.Result = 2
    End Sub

    Private Sub btnMakeHTMLzip_Click(sender As Object, e As EventArgs) Handles btnMakeHTMLzip.Click
        My.Settings.HTMLSelfContained = chkSelfContained.Checked
        My.Settings.HTMLTOC = chkHTMLTOC.Checked
        My.Settings.Save()

        'In conversion code, a global boolean variable called 'selfContainedHTML' is used. setting its value now.
        Me.Hide()
        UpdateGlobals()
        FrmWordToEPUB.Result = 3
    End Sub

    ''' <summary>
    ''' Fills webHeadings with the report matching the H6 radio and rebuilds the tab caption from
    ''' headingTabLabel, adding "* " when FrmWordToEPUB flags skipped headings for that report
    ''' variant. Called from Load, from radH6_CheckedChanged and whenever the headings tab is
    ''' selected, so the content is reloaded each time.
    ''' </summary>
    Private Sub loadHeadingsReport()
        FrmWordToEPUB.logger.Debug("arrived in loadHeadingsReport")
        If radH6.Checked Then
            webHeadings.DocumentText = FrmWordToEPUB.headingReport_ignore_h6
            FrmWordToEPUB.logger.Debug("Switched to no h6 report in form")
            If FrmWordToEPUB.skippedHeadingsH6 Then
                'Warn the user on the tab if there are skipped headings
                pageHeadings.Text = "* " & headingTabLabel
            Else
                'No skipped headings
                pageHeadings.Text = headingTabLabel
            End If
        Else

            webHeadings.DocumentText = FrmWordToEPUB.headingReport
            FrmWordToEPUB.logger.Debug("Switched to regular heading report in form")

            If FrmWordToEPUB.skippedHeadings Then
                'Warn the user about skipped headings on the heading report tab
                pageHeadings.Text = "* " & headingTabLabel
            Else
                pageHeadings.Text = headingTabLabel
            End If

        End If
        webHeadings.Visible = True
        FrmWordToEPUB.logger.Debug("leaving loadHeadingsReport")
    End Sub

    Private Sub chkTOC_CheckedChanged(sender As Object, e As EventArgs) Handles chkTOC.CheckedChanged
        ShowHideTocTitle()
    End Sub

    ''' <summary>
    ''' The TOC title fields are enabled only while the TOC checkbox is checked.
    ''' </summary>
    Private Sub ShowHideTocTitle()
        lblTOCTitle.Enabled = chkTOC.Checked
        txtTOCTitle.Enabled = chkTOC.Checked
    End Sub

    Private Sub radNoPageNumbers_CheckedChanged(sender As Object, e As EventArgs) Handles radNoPageNumbers.CheckedChanged
        ShowHideVisiblePageNumberOptions()
    End Sub

    Private Sub radStyleByOptions_CheckedChanged(sender As Object, e As EventArgs) Handles radStyleByOptions.CheckedChanged
        ShowHideStyleOptions()

    End Sub

    Private Sub radStyleByStylesheet_CheckedChanged(sender As Object, e As EventArgs) Handles radStyleByStylesheet.CheckedChanged
        ShowHideStyleOptions()
    End Sub

    Private Sub cboFont_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFont.SelectedIndexChanged

        ShowFontPreview()
    End Sub

    ''' <summary>
    ''' Maps the lower-cased font name to a sample picture in the program's Images folder; any other
    ''' font, no selection or a missing sample file hides the preview. The tolower call on
    ''' SelectedItem is late-bound and relies on the item being a String.
    ''' </summary>
    Private Sub ShowFontPreview()

        Dim filetoshow As String
        Dim fontname As String

        If Not cboFont.SelectedItem Is Nothing Then
            fontname = cboFont.SelectedItem.tolower
            If fontname = "aphont" Then
                filetoshow = Application.StartupPath & "\Images\APHontSample.png"
            ElseIf fontname = "atkinsonhyperlegible" Then
                filetoshow = Application.StartupPath & "\Images\AtkinsonHyperlegibleSample.png"
            ElseIf fontname = "delicious" Then
                filetoshow = Application.StartupPath & "\Images\DeliciousSample.png"
            ElseIf fontname = "luciole" Then
                filetoshow = Application.StartupPath & "\Images\LucioleSample.png"
            ElseIf fontname = "opendyslexic" Then
                filetoshow = Application.StartupPath & "\Images\OpenDyslexicSample.png"
            Else
                filetoshow = ""
            End If
        Else
            filetoshow = ""
        End If

        If Not filetoshow = "" And File.Exists(filetoshow) Then
            ' Read as bytes: Image.FromFile under Mono does not find a path written with backslashes.
            picFontPreview.Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(filetoshow)))
            picFontPreview.Visible = True
        Else
            picFontPreview.Visible = False
        End If

    End Sub

    Private Sub ShowFontPreviewAsWebBrowser()
    End Sub

    ''' <summary>
    ''' The file dialog starts in the folder of the current stylesheet path and, on OK, replaces the
    ''' path and moves the caret to its end.
    ''' </summary>
    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        dlgBrowseForCSS.Filter = "Stylesheets|*.css"
        dlgBrowseForCSS.Title = My.Resources.Resources.SelectAStylesheet
        dlgBrowseForCSS.FileName = ""
        dlgBrowseForCSS.InitialDirectory = Path.GetDirectoryName(txtStylesheet.Text)
        If dlgBrowseForCSS.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtStylesheet.Text = dlgBrowseForCSS.FileName
            txtStylesheet.SelectionStart = txtStylesheet.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Points at the stylesheet in the program's CSS folder; nothing is stored in FrmWordToEPUB
    ''' until the dialog is accepted.
    ''' </summary>
    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        'Reset the stylesheet options to use the default stylesheet
        txtStylesheet.Text = Application.StartupPath & "\CSS\wordtoepub.css"
        txtStylesheet.SelectionStart = txtStylesheet.Text.Length
    End Sub

    ''' <summary>
    ''' Writes the metadata boxes into the Word document through SharedCode.SetDocumentProperties,
    ''' then reads them back with CheckDocumentProperties using the same values. The loop repeats
    ''' until the check passes or the user picks Cancel in the retry prompt. Description and
    ''' accessibility summary are cut to their first 255 characters for both calls, so a
    ''' 300-character description is saved as 255 and the success message says so.
    ''' </summary>
    Private Sub btnSaveMetadataToDocument_Click(sender As Object, e As EventArgs) Handles btnSaveMetadataToDocument.Click
        Dim shouldRetry As Boolean = True
        FrmWordToEPUB.logger.Debug("Saving metadata to file: " & FrmWordToEPUB.SourceFile)

        While shouldRetry
            SharedCode.SetDocumentProperties(FrmWordToEPUB.SourceFile, txtTitle.Text, txtCreator.Text, txtContributor.Text,
                                             txtSubtitle.Text, txtPublisher.Text, txtRights.Text, txtISBN.Text,
                                             txtDate.Text, Microsoft.VisualBasic.Left(txtDescription.Text, 255), TxtPageSource.Text,
                                             Microsoft.VisualBasic.Left(txtA11ySummary.Text, 255),
                                             txtSourceDate.Text, txtSubject.Text)

            If SharedCode.CheckDocumentProperties(FrmWordToEPUB.SourceFile, txtTitle.Text, txtCreator.Text, txtContributor.Text,
                                             txtSubtitle.Text, txtPublisher.Text, txtRights.Text, txtISBN.Text,
                                             txtDate.Text, Microsoft.VisualBasic.Left(txtDescription.Text, 255), TxtPageSource.Text,
                                             Microsoft.VisualBasic.Left(txtA11ySummary.Text, 255),
                                             txtSourceDate.Text, txtSubject.Text) Then
                Dim messageText = My.Resources.Resources.TheMetadataHasBeenSavedToTheWordDocument
                ' Lengths are tested on the untruncated text, so the notes appear only when
                ' something was actually cut.
                If txtDescription.Text.Length > 255 Then
                    'Tell the user that the description was truncated
                    messageText &= vbCrLf & lblDescription.Text & " was truncated to 255 characters."
                End If
                If txtA11ySummary.Text.Length > 255 Then
                    'Tell the user that the description was truncated
                    messageText &= vbCrLf & lblA11ySummary.Text & " was truncated to 255 characters."
                End If

                MessageBox.Show(messageText, "WordToEPUB", MessageBoxButtons.OK, MessageBoxIcon.Information)
                shouldRetry = False
            Else
                ' Retry leaves shouldRetry True and repeats the write; Cancel ends the loop with
                ' no further message.
                If MessageBox.Show(My.Resources.Resources.ErrorWritingMetadataToTheWordDocumentTryAgain, "WordToEPUB", MessageBoxButtons.RetryCancel, MessageBoxIcon.Error) = DialogResult.Cancel Then
                    shouldRetry = False
                End If
            End If
        End While

    End Sub

    Private Sub txtTitle_TextChanged(sender As Object, e As EventArgs) Handles txtTitle.TextChanged
        ' The probe opens the file, so it only runs while the button is still hidden; once shown,
        ' later keystrokes skip it. Filling these boxes in ConversionChoices_Load also fires these handlers.
        If btnSaveMetadataToDocument.Visible = False Then MaybeShowSaveMetadataButton()
    End Sub

    Private Sub txtSubtitle_TextChanged(sender As Object, e As EventArgs) Handles txtSubtitle.TextChanged
        If btnSaveMetadataToDocument.Visible = False Then MaybeShowSaveMetadataButton()
    End Sub

    Private Sub txtCreator_TextChanged(sender As Object, e As EventArgs) Handles txtCreator.TextChanged
        If btnSaveMetadataToDocument.Visible = False Then MaybeShowSaveMetadataButton()
    End Sub

    Private Sub txtContributor_TextChanged(sender As Object, e As EventArgs) Handles txtContributor.TextChanged
        If btnSaveMetadataToDocument.Visible = False Then MaybeShowSaveMetadataButton()
    End Sub

    Private Sub txtPublisher_TextChanged(sender As Object, e As EventArgs) Handles txtPublisher.TextChanged
        If btnSaveMetadataToDocument.Visible = False Then MaybeShowSaveMetadataButton()
    End Sub

    Private Sub txtRights_TextChanged(sender As Object, e As EventArgs) Handles txtRights.TextChanged
        If btnSaveMetadataToDocument.Visible = False Then MaybeShowSaveMetadataButton()
    End Sub

    Private Sub txtISBN_TextChanged(sender As Object, e As EventArgs) Handles txtISBN.TextChanged
        If btnSaveMetadataToDocument.Visible = False Then MaybeShowSaveMetadataButton()
    End Sub

    Private Sub TxtPageSource_TextChanged(sender As Object, e As EventArgs) Handles TxtPageSource.TextChanged
        If btnSaveMetadataToDocument.Visible = False Then MaybeShowSaveMetadataButton()
    End Sub

    Private Sub txtDescription_TextChanged(sender As Object, e As EventArgs) Handles txtDescription.TextChanged
        If btnSaveMetadataToDocument.Visible = False Then MaybeShowSaveMetadataButton()
    End Sub

    Private Sub txtA11ySummary_TextChanged(sender As Object, e As EventArgs) Handles txtA11ySummary.TextChanged
        If btnSaveMetadataToDocument.Visible = False Then MaybeShowSaveMetadataButton()
    End Sub

    ''' <summary>
    ''' Seeds the designer's two texts from title and creator unless the user has already customised
    ''' them, hides this dialog while FrmCustomizeCover is open, and regenerates the cover only when
    ''' the designer returns OK.
    ''' </summary>
    Private Sub btnCoverDesigner_Click(sender As Object, e As EventArgs) Handles btnCoverDesigner.Click
        'Store text 1 and text 2 before anything else
        If UserChangedCustomCoverImageOptions = False Then
            FrmWordToEPUB.EPUBCoverText1 = txtTitle.Text
            FrmWordToEPUB.EPUBCoverText2 = txtCreator.Text
        End If

        Me.Hide()

        FrmCustomizeCover.ShowDialog()       'User should trigger a generation by clicking on OK
        Me.Show()
        ' vbOK has the same value as DialogResult.OK. The regenerated cover always uses
        ' EPUBCoverText1 and EPUBCoverText2, which were seeded above when nothing had been
        ' customised.
        If FrmCustomizeCover.DialogResult = vbOK Then
            DisplayCover(Application.StartupPath & "\Images\working.png")
            SharedCode.AddTextToCoverImage(FrmWordToEPUB.EPUBCoverBackgroundImage, FrmWordToEPUB.TempSpace & "\GeneratedCoverImage.jpg",
                                           FrmWordToEPUB.EPUBCoverText1, My.Settings.LastCoverText1Size, FrmWordToEPUB.EPUBCoverText2,
                                           My.Settings.LastCoverText2Size,
                                               My.Settings.LastCoverTextJustification, My.Settings.LastCoverTextFont, My.Settings.LastCoverTextColor,
                                               My.Settings.LastCoverTextPosition, My.Settings.LastCoverBackgroundColor, My.Settings.LastCoverImageOrColor
                                           )
            DisplayCover(FrmWordToEPUB.TempSpace & "\GeneratedCoverImage.jpg")
        End If

    End Sub

    ''' <summary>
    ''' Update repaints the form so the placeholder appears before the cover is generated
    ''' synchronously in this handler; the text source follows UserChangedCustomCoverImageOptions,
    ''' as in the title-and-author handler.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        DisplayCover(Application.StartupPath & "\Images\working.png")
        Me.Update()

        If UserChangedCustomCoverImageOptions = False Then
            SharedCode.AddTextToCoverImage(FrmWordToEPUB.EPUBCoverBackgroundImage, FrmWordToEPUB.TempSpace & "\GeneratedCoverImage.jpg",
                                           txtTitle.Text, My.Settings.LastCoverText1Size, txtCreator.Text, My.Settings.LastCoverText2Size,
                                               My.Settings.LastCoverTextJustification, My.Settings.LastCoverTextFont, My.Settings.LastCoverTextColor,
                                               My.Settings.LastCoverTextPosition, My.Settings.LastCoverBackgroundColor, My.Settings.LastCoverImageOrColor
                                           )
        Else
            SharedCode.AddTextToCoverImage(FrmWordToEPUB.EPUBCoverBackgroundImage, FrmWordToEPUB.TempSpace & "\GeneratedCoverImage.jpg",
                                           FrmWordToEPUB.EPUBCoverText1, My.Settings.LastCoverText1Size, FrmWordToEPUB.EPUBCoverText2,
                                           My.Settings.LastCoverText2Size,
                                               My.Settings.LastCoverTextJustification, My.Settings.LastCoverTextFont, My.Settings.LastCoverTextColor,
                                               My.Settings.LastCoverTextPosition, My.Settings.LastCoverBackgroundColor, My.Settings.LastCoverImageOrColor
                                           )
        End If

        DisplayCover(FrmWordToEPUB.TempSpace & "\GeneratedCoverImage.jpg")
    End Sub

    ''' <summary>
    ''' Each language radio acts only when it becomes checked, and the other radio's handler
    ''' performs the opposite swap, so the detected-language box and the list are never shown
    ''' together after a change.
    ''' </summary>
    Private Sub radDetectedLanguage_CheckedChanged(sender As Object, e As EventArgs) Handles radDetectedLanguage.CheckedChanged
        If radDetectedLanguage.Checked Then
            txtDetectedLanguage.Visible = True
            cboLanguage.Visible = False
        End If
    End Sub

    Private Sub radSelectedLanguage_CheckedChanged(sender As Object, e As EventArgs) Handles radSelectedLanguage.CheckedChanged
        If radSelectedLanguage.Checked Then
            txtDetectedLanguage.Visible = False
            cboLanguage.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The headings report is reloaded each time its tab is selected.
    ''' </summary>
    Private Sub tabMoreOptions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabMoreOptions.SelectedIndexChanged
        If tabMoreOptions.SelectedTab Is pageHeadings Then
            loadHeadingsReport()
        End If
    End Sub

    ''' <summary>
    ''' Shows sample image file names built from the stub: stub "figure" with the WebP default gives
    ''' "figure1.webp, figure2.webp, etc.", and any other setting gives .jpg names. UpdateGlobals
    ''' stores the stub as customimagefilename.
    ''' </summary>
    Private Sub txtImageFilenamStub_TextChanged(sender As Object, e As EventArgs) Handles txtImageFilenamStub.TextChanged
        If My.Settings.DefaultImageConversionType = "WebP" Then
            lblFilenameExamples.Text = txtImageFilenamStub.Text & "1.webp, " & txtImageFilenamStub.Text & "2.webp, etc."
        Else
            lblFilenameExamples.Text = txtImageFilenamStub.Text & "1.jpg, " & txtImageFilenamStub.Text & "2.jpg, etc."
        End If
    End Sub

End Class
