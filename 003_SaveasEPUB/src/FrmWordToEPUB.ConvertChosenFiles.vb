' Runs one conversion session when the form first appears: it collects the input documents from
' the first command-line argument or from the file picker, loads the saved default options into
' the shared conversion fields, then calls ConvertFromWord once per document and reports a
' summary. The option fields, TargetFolder, TargetFilename and SourceFile are all set before each
' ConvertFromWord call. The per-document metadata is reset at the start of each loop pass. Output
' and the warning flags left behind by ConvertFromWord feed the final report. WriteMetadata turns
' the current metadata fields into Dublin Core lines in the interim file named by MetaFilename.
Imports System.IO
Imports System.Runtime.InteropServices
Imports DocumentFormat.OpenXml
Imports System.Drawing
Partial Public Class FrmWordToEPUB
    Inherits Form

    ''' <summary>
    ''' Runs once, when the form is first shown. Cancelling the start screen or the file picker, or
    ''' an HTTPS path that cannot be resolved, ends the whole process through Environment.Exit
    ''' instead of closing the form.
    ''' </summary>
    Private Sub WordToEPUB_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Holds up to 1000 paths, indices 0 to 999. Only the first inputfilecount slots are filled
        ' and read.
        Dim inputfiles(999) As String
        ' Placeholder text until a real target is chosen. The single-file branch of the conversion
        ' loop overwrites both values before converting.
        TargetFilename = "empty"
        TargetFolder = "empty"


        Dim inputfilecount, counter As Integer
        Dim CmdArgs As String() = Environment.GetCommandLineArgs

        ' Element 0 of GetCommandLineArgs is the executable itself, so Count > 1 means at least
        ' one argument was passed. Only that first argument is used, which always gives a one-file
        ' run.
        If CmdArgs.Count > 1 Then
            'First argument is the location of the word document (can be an URL)
            logger.Debug("The first command line argument is: '" & CmdArgs(1) & "'")
            inputfiles(0) = CmdArgs(1)

            If Strings.Left(inputfiles(0), 8) = "https://" Then
                inputfiles(0) = ConvertToLocalFilePath(inputfiles(0))
                If inputfiles(0) = "" Then Environment.Exit(0)
            End If
            inputfilecount = 1
        Else
            ' The start screen is offered only when no command-line argument was given. Its Cancel
            ' result ends the process before any file is chosen.
            If My.Settings.ShowStartScreen = True Then
                StartScreen.txtWelcome.Visible = True
                StartScreen.txtUpdated.Visible = False
                StartScreen.chkNoStartMessage.Visible = True
                StartScreen.btnCancel.Visible = True
                StartScreen.btnHelp.Visible = True
                StartScreen.btnSettings.Visible = True
                StartScreen.txtVersion.Text = "Version: " & ThisVersion
                StartScreen.Text = "WordToEPUB"
                StartScreen.ShowDialog()
                If StartScreen.DialogResult = DialogResult.Cancel Then Environment.Exit(0)
            End If


            ' Falls back to the user's Documents folder when the remembered Word folder no longer
            ' exists. Multiselect allows a batch of .docx or .odt files.
            With DlgBrowseWordFiles
                .Title = My.Resources.Resource.FrmSaveAsEPUB_Save_as_EPUB_Shown_Select_the_Word_file_or_files_to_convert
                .InitialDirectory = My.Settings.LastWordFolder
                If Directory.Exists(.InitialDirectory) = False Then
                    .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                End If
                .Filter = "Documents (*.docx, *.odt)|*.docx;*.odt"
                .Multiselect = True
                .RestoreDirectory = True
                .FileName = ""
            End With

            Dim FolderDialogCancelled As Boolean

            ' Repeats only when a batch folder dialog was cancelled, so the user is sent back to
            ' pick files again rather than converting without a target folder.
            Do
                FolderDialogCancelled = False
                If DlgBrowseWordFiles.ShowDialog() = DialogResult.OK Then
                    Try
                        ' A failure to work out or save the last Word folder is ignored, and the
                        ' selection still proceeds.
                        My.Settings.LastWordFolder = IO.Path.GetDirectoryName(DlgBrowseWordFiles.FileNames(0))
                        My.Settings.Save()
                    Catch ex As Exception

                    End Try

                    inputfilecount = DlgBrowseWordFiles.FileNames.Count
                    For counter = 0 To inputfilecount - 1
                        inputfiles(counter) = DlgBrowseWordFiles.FileNames(counter)
                    Next

                    ' After a VB For loop the counter is one past its end value, so counter equals
                    ' inputfilecount here. For example, three files leave counter = 3, and any
                    ' count of two or more asks for a batch output folder.
                    If counter > 1 Then
                        With DlgBrowseBatchTargetFolder
                            .SelectedPath = My.Settings.LastTargetFolder
                            If Directory.Exists(.SelectedPath) = False Then
                                .SelectedPath = Path.GetDirectoryName(inputfiles(0))
                            End If
                            .Description = My.Resources.Resource.FrmSaveAsEPUB_Save_as_EPUB_Shown_Where_do_you_want_the_EPUB_files_to_be_saved_
                            .ShowNewFolderButton = True
                        End With
                        With Me
                            .TopMost = True
                            ' Cancelling the folder dialog makes the loop show the file picker again.
                            FolderDialogCancelled = (DlgBrowseBatchTargetFolder.ShowDialog(Me) = DialogResult.Cancel)
                        End With
                    End If
                Else
                    ' Cancelling the file picker ends the process at once.
                    inputfilecount = 0
                    Environment.Exit(0)
                End If
            Loop While FolderDialogCancelled
            ' Read even for a single file. In that case the single-file branch of the loop
            ' replaces TargetFolder before converting.
            TargetFolder = DlgBrowseBatchTargetFolder.SelectedPath
            DlgBrowseWordFiles.Dispose()
            ' Setting TopMost on and then off, followed by Activate, brings the form to the front
            ' without leaving it always on top.
            Me.TopMost = True
            Me.TopMost = False
            Me.Activate()

        End If
        ' The language table must be built before the saved default language is checked against it
        ' below.
        BuildLanguageHashTable()

        PrettifyXHTML = My.Settings.FormatXHTML
        EPUBLanguage = My.Settings.DefaultEPUBLanguage
        ' A saved language that is not a value in the table is cleared to "" and the cleared value
        ' is saved, so the next run starts with it blank.
        If Not languageHashTable.ContainsValue(EPUBLanguage) Then
            EPUBLanguage = ""
            My.Settings.DefaultEPUBLanguage = EPUBLanguage
            My.Settings.Save()
        End If
        detectLanguages = My.Settings.DetectLanguageChanges

        If My.Settings.DefaultEPUBDirectionRTL = True Then
            EPUBPageDirection = "rtl"
        Else
            EPUBPageDirection = "ltr"
        End If
        EPUBHTMLSplit = My.Settings.DefaultSplit
        TOCDepth = My.Settings.DefaultTOCDepth
        convertAllImages = My.Settings.convertAllImagesToJPG
        EPUBDefaultImageConversionType = My.Settings.DefaultImageConversionType
        EPUBVisiblePageNumbers = My.Settings.DefaultVisiblePageNumbers
        EPUBPageNumberPrefix = My.Settings.PageNumberPrefix
        EPUBPageNumberSuffix = My.Settings.PageNumberSuffix
        If My.Settings.DefaultStyleMode = "FromOptions" Then
            styleMode = StyleModeEnum.FromOptions
        Else
            styleMode = StyleModeEnum.FromStylesheet
        End If
        ' Matching ignores case. Any other text, including an empty setting, maps to
        ' JustificationEnum.Null.
        Select Case My.Settings.DefaultTextJustification.ToLower
            Case "right"
                TextJustification = JustificationEnum.Right
            Case "left"
                TextJustification = JustificationEnum.Left
            Case "justified"
                TextJustification = JustificationEnum.Justified
            Case Else 'no default set (empty)
                TextJustification = JustificationEnum.Null
        End Select
        IndentFirstLine = My.Settings.DefaultIndentFirstLine
        EPUBFont = My.Settings.DefaultEmbedFont
        ' Only "lines", in any case, selects horizontal lines. Every other value gives the grid
        ' style.
        If My.Settings.DefaultTableStyle.ToLower = "lines" Then
            TableStyle = TableStyleEnum.HorizontalLines
        Else
            TableStyle = TableStyleEnum.GridStyle
        End If

        EPUBIncludeColors = True ' we haven't set a default for this option - always include colors
        'ensure if the path for the CSS is blank, the folder is the StartUpPath
        EPUBCSS = My.Settings.DefaultCSS
        ' A bare file name is placed under the application's CSS folder, and the full path is
        ' saved. For example, "mystyle.css" has no directory part and becomes
        ' StartupPath\CSS\mystyle.css.
        If Path.GetDirectoryName(EPUBCSS) = "" Then
            EPUBCSS = Application.StartupPath & "\CSS\" & EPUBCSS
            My.Settings.DefaultCSS = EPUBCSS
            My.Settings.Save()
        End If
        'Ensure the CSS exists
        If Not File.Exists(EPUBCSS) Then
            ' If the stored stylesheet is missing, the bundled wordtoepub.css is used and saved as
            ' the new default.
            EPUBCSS = Application.StartupPath & "\CSS\wordtoepub.css"
            My.Settings.DefaultCSS = EPUBCSS
            My.Settings.Save()
        End If
        MapParaStyleToParaClass = My.Settings.MapParaStyleToParaClass.Trim
        MapCharStyleToSpanClass = My.Settings.MapCharStyleToSpanClass.Trim
        TitlePageInline = My.Settings.DefaultIncludeTitlePageInline
        TOC = My.Settings.DefaultGenerateInlineTOC
        DeleteWordTOC = My.Settings.DefaultDeleteWordTOC
        EPUBmetadataPublisher = My.Settings.DefaultEPUBPublisher
        EPUBmetadataRights = My.Settings.DefaultEPUBRights
        EPUBmetadataISBN = ""
        EPUBCoverImage = My.Settings.DefaultCoverImage
        ' Unlike the CSS, the fallback cover image is not written back to the settings.
        If Not File.Exists(EPUBCoverImage) Then
            EPUBCoverImage = Application.StartupPath & "\CoverImages\DefaultCoverImage.png"
        End If
        EPUBCoverImageSource = My.Settings.DefaultCoverImageOption
        EPUBCoverBackgroundImage = My.Settings.LastCoverBackgroundImage
        If Not File.Exists(EPUBCoverBackgroundImage) Then
            EPUBCoverBackgroundImage = Application.StartupPath & "\CoverBackgrounds\CoverBackground.jpg"
        End If
        ReplaceSpacesInEPUBFilename = My.Settings.ReplaceSpaceInEPUBFilename
        EPUBMathStyle = My.Settings.EPUBMathStyle
        EPUBAddMetadataPage = My.Settings.DefaultAddMetadataPage
        ' The ISO yyyy-MM-dd form, for example 2024-03-05, is what WriteMetadata puts into
        ' dc:date.
        EPUBmetadataDate = Date.Today.ToString("yyyy-MM-dd")
        GeneratePageNumbersFrom = My.Settings.DefaultPageNumbersFrom
        ' When Word itself was not detected, page numbers that need Word are switched to
        ' "NoPageNumbers" for this session.
        If WordAppDetected = False And (GeneratePageNumbersFrom = "Word" Or GeneratePageNumbersFrom = "WordHeadersAndFooters") Then GeneratePageNumbersFrom = "NoPageNumbers"
        CoverImage = True
        CoverImageInline = False

        Dim TotalPages As Integer = 0
        Dim FilesConverted As Integer = 0
        Dim FilesFailed As Integer = 0
        Dim LastOutput As String = ""

        ' Each document starts with the creator "Unknown" and empty descriptive metadata, so
        ' values from the previous document never carry over.
        For counter = 0 To inputfilecount - 1
            'Reset the metadata for each document
            EPUBmetadataCreator = "Unknown"
            EPUBmetadataContributor = ""
            EPUBmetadataDescription = ""
            EPUBmetadataSubject = ""
            EPUBmetadataTitle = ""
            EPUBmetadataSubtitle = ""
            EPUBmetadataSubject = ""
            EPUBmetadataA11ySummary = ""
            EPUBmetadataSource = ""
            EPUBmetadataSourceDate = ""
            HaveUpdatedEPUBmetadata = False

            ' Batch branch. The EPUB name comes from the source name, for example Report.docx
            ' gives Report.epub. Only a positive return from ConvertFromWord(True) counts as a
            ' success, and every zero or negative code counts as a failure.
            If inputfilecount > 1 Then
                TargetFilename = Path.GetFileNameWithoutExtension(inputfiles(counter)) & ".epub"
                ShowMessage(String.Format(My.Resources.Resource.FrmSaveAsEPUB_Save_as_EPUB_Shown_Processing_file__1_____2_, counter + 1, inputfilecount) & vbCrLf, False)
                ShowMessage(My.Resources.Resource.FrmSaveAsEPUB_Save_as_EPUB_Shown_Now_converting__ & TargetFilename, True)
                SourceFile = inputfiles(counter)
                Dim pagenumbers As Integer = ConvertFromWord(True)
                If pagenumbers > 0 Then
                    FilesConverted += 1
                    TotalPages += pagenumbers
                    LastOutput = Output
                Else
                    ' The summary lists the files that failed
                    FilesFailed += 1
                End If
                ' ConvertFromWord clears Output for every file, so the summary names the last file that converted.
                Output = LastOutput
            Else
                ' Single-file branch. The output folder is either the source folder or the
                ' remembered target folder, falling back to the source folder when the remembered
                ' one is gone. TargetFilename keeps the source extension here, for example
                ' Report.docx.
                If My.Settings.UseSourceAsDefaultOutputFolder = True Then
                    TargetFolder = Path.GetDirectoryName(inputfiles(0))
                Else
                    TargetFolder = My.Settings.LastTargetFolder
                    If Directory.Exists(TargetFolder) = False Then TargetFolder = Path.GetDirectoryName(inputfiles(0))
                End If
                TargetFilename = Path.GetFileName(inputfiles(0))
                ClearMessages()
                ShowMessage(My.Resources.Resource.FrmSaveAsEPUB_Save_as_EPUB_Shown_Now_converting__ & " " & TargetFilename, False)
                SourceFile = inputfiles(counter)
                'default for image filename if using image metadata
                customimagefilename = "image"
                ' A positive result is the page count. 0, -1, -4, -5 and -6 are failures. -2
                ' closes the form. -3 counts as converted but adds no pages. A code below -6
                ' matches no branch and is counted in neither total.
                Dim pagenumbers As Integer = ConvertFromWord(False)
                If pagenumbers > 0 Then
                    FilesConverted += 1
                    TotalPages += pagenumbers
                    ' Completed successfully.
                ElseIf pagenumbers = 0 Then
                    ' FAILED!
                    FilesFailed += 1
                    DisplayCover(Application.StartupPath & "\Images\error.png")
                    ' Only the 0 failure hides the progress bar.
                    BarConversionProgress.Visible = False
                ElseIf pagenumbers = -1 Then
                    ' FAILED!
                    FilesFailed += 1
                    DisplayCover(Application.StartupPath & "\Images\error.png")
                ElseIf pagenumbers = -2 Then
                    ' Cancelled.
                    Me.Close()
                ElseIf pagenumbers = -3 Then
                    'Copy of OOXML created - regard as converted
                    FilesConverted += 1
                ElseIf pagenumbers = -4 Then
                    ' FAILED when trying to save converted file.
                    FilesFailed += 1
                    DisplayCover(Application.StartupPath & "\Images\error.png")
                ElseIf pagenumbers = -5 Then
                    ' FAILED due to an unrecoverable Word error.
                    FilesFailed += 1
                    DisplayCover(Application.StartupPath & "\Images\error.png")
                ElseIf pagenumbers = -6 Then
                    ' FAILED as the input file is locked by Microsoft Office.
                    FilesFailed += 1
                    DisplayCover(Application.StartupPath & "\Images\error.png")
                End If
            End If
        Next


        ' The totals are logged before any settings change, whatever the outcome.
        logger.Debug("Pages converted: " & TotalPages)
        logger.Debug("Files converted: " & FilesConverted)
        logger.Debug("Files failed: " & FilesFailed)

        ' The last folders are remembered only when at least one file converted. The Word folder
        ' comes from the first input file.
        If FilesConverted > 0 Then
            My.Settings.LastWordFolder = Path.GetDirectoryName(inputfiles(0))
            My.Settings.LastTargetFolder = TargetFolder
            My.Settings.Save()
        End If


        ' Exactly one success. This can also happen in a batch where only one file converted, and
        ' Output then names that file. TotalPages is 0 only when the success was the -3 OOXML
        ' copy, so that case uses the message without a page count.
        If FilesConverted = 1 Then
            If TotalPages > 0 Then
                ShowMessage(My.Resources.Resource.FrmSaveAsEPUB_Save_as_EPUB_Shown_The_Word_document_of_ & TotalPages & " " & My.Resources.Resource.FrmSaveAsEPUB_Save_as_EPUB_Shown__pages_has_been_converted_to_ & vbCrLf & Path.GetFileName(Output) & vbCrLf & My.Resources.Resource.FrmSaveAsEPUB_Save_as_EPUB_Shown__in_the_folder_ & vbCrLf & Path.GetDirectoryName(Output), True)
            Else
                ShowMessage("The document has been converted to:" & vbCrLf & Path.GetFileName(Output) & vbCrLf & My.Resources.Resource.FrmSaveAsEPUB_Save_as_EPUB_Shown__in_the_folder_ & vbCrLf & Path.GetDirectoryName(Output), True)
            End If

            'Check the file size of the ePub
            Dim FileSize As Long = New FileInfo(Output).Length
            ' The threshold is 100,000,000 bytes. Larger EPUBs only add a warning.
            If FileSize > 100000000 Then
                conversionWarnings &= My.Resources.Resources.WarningTheEPUBFileSizeIsVeryLarge100MB & vbCrLf
            End If


            ' With page numbers taken from H6 headings, the H6-specific skipped-heading flag
            ' decides the warning instead of the general one.
            If GeneratePageNumbersFrom = "H6" Then
                If skippedHeadingsH6 = True Then conversionWarnings &= My.Resources.Resources.WarningEnsureTheOrderOfHeadingsIsSemanticallyCorrectHeadingLevelsShouldOnlyIncreaseByOne & vbCrLf
            Else
                If skippedHeadings = True Then conversionWarnings &= My.Resources.Resources.WarningEnsureTheOrderOfHeadingsIsSemanticallyCorrectHeadingLevelsShouldOnlyIncreaseByOne & vbCrLf
            End If

            ' The statistics block uses hard-coded English text, so it is shown only when the
            ' interface language is English.
            If My.Settings.InterfaceLanguage = "English" Then
                Dim fyiText As String = ""
                If WordXMLWords > 0 Then fyiText &= "Number of words: " & WordXMLWords & vbCrLf
                If WordXMLParas > 0 Then fyiText &= "Number of paragraphs: " & WordXMLParas & vbCrLf
                Dim imagecount As Integer = altImageCount + decImageCount + missingAltImageCount
                If imagecount > 0 Then fyiText &= "Number of images: " & imagecount & vbCrLf
                If altImageCount > 0 Then fyiText &= "Number of described images: " & altImageCount & vbCrLf
                If decImageCount > 0 Then fyiText &= "Number of decorative images: " & decImageCount & vbCrLf
                If missingAltImageCount > 0 Then fyiText &= "Number of images missing descriptions: " & missingAltImageCount & vbCrLf
                ' OtherLanguages is comma-separated, and the main language is added as one more.
                ' For example, "fr,de" splits into 2 parts, so 3 languages are reported.
                If OtherLanguages <> "" Then fyiText &= "Number of languages: " & (OtherLanguages.Split(CChar(",")).Length + 1).ToString & vbCrLf
                If embeddedAudioCount > 0 Then fyiText &= "Number of embedded audio files: " & embeddedAudioCount & vbCrLf
                If embeddedVideoCount > 0 Then fyiText &= "Number of embedded video files: " & embeddedVideoCount & vbCrLf
                If WordXMLMath > 0 Then fyiText &= "Number of math expressions (Office Math): " & WordXMLMath & vbCrLf
                If WordXMLMTMath > 0 Then fyiText &= "Number of math expressions (MathType): " & WordXMLMTMath & vbCrLf
                fyiText &= "Filesize (bytes): " & String.Format("{0:n0}", FileSize) & vbCrLf
                If fyiText <> "" Then
                    fyiText = vbCrLf & "Your publication in numbers:" & vbCrLf & fyiText
                    ShowMessage(fyiText, True)
                End If
            End If


            ' The language code is reduced by SharedCode.JustTwoLanguageLetters before it is
            ' placed in the message.
            If missingLocalStrings = True Then conversionWarnings &= String.Format(My.Resources.Resources.WarningSomeEnglishTextMayHaveBeenIncludedByWordToEPUBCanYouHelpWithTranslationsFor0, SharedCode.JustTwoLanguageLetters(EPUBmetadataLanguageCode)) & vbCrLf


            If conversionWarnings <> "" Then
                ShowMessage(conversionWarnings, True)
            Else
                ShowMessage(My.Resources.Resources.NoWarnings, True)
            End If

            'Add 1 to the file counter for statistical purposes (no personal or identifying information is gathered)
            My.Settings.ConversionCounterFiles = My.Settings.ConversionCounterFiles + 1
            My.Settings.ConversionCounterPages = My.Settings.ConversionCounterPages + TotalPages
            My.Settings.Save()

            Me.Text = "WordToEPUB - " & My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Finished_


            'Write messages to file
            Try
                ' With SaveConversionMessages on, the message box text replaces a .log beside the
                ' output, for example C:\Books\Report.epub gives C:\Books\Report.log. Otherwise it
                ' is appended to WordToEPUBmessages.txt in TempSpace. A write failure is only
                ' logged.
                If My.Settings.SaveConversionMessages Then
                    'write it to the same folder as the output file
                    My.Computer.FileSystem.WriteAllText(Path.GetDirectoryName(Output) & "\" & Path.GetFileNameWithoutExtension(Output) & ".log", TxtMessages.Text, False)
                Else
                    My.Computer.FileSystem.WriteAllText(TempSpace & "\WordToEPUBmessages.txt", TxtMessages.Text, True)
                End If
            Catch ex As Exception
                logger.Debug("Exception thrown when writing messages to the log file: " & ex.Message)
            End Try

            'Enable the button depending upon open settings & output format
            If My.Settings.OfferSigil And outputFormat = "EPUB" Then
                ' The first enabled offer wins, in the order Sigil, Mobi, then the QA wizard, each
                ' only for EPUB output. The wizardStep value -2, -1 or 0 is handed to
                ' WizardButtons.
                btnOK.Visible = True
                btnAction.Focus()
                wizardStep = -2
                WizardButtons()
            ElseIf My.Settings.OfferMobiFormat And outputFormat = "EPUB" Then
                btnOK.Visible = True
                btnAction.Focus()
                wizardStep = -1
                WizardButtons()
            ElseIf My.Settings.QAWizard And outputFormat = "EPUB" Then
                btnOK.Visible = True
                btnAction.Focus()
                wizardStep = 0
                WizardButtons()
            Else
                ' With no wizard offer, the three buttons move 68 pixels left. For HTML output
                ' formats, the word EPUB in the View button caption is replaced with HTML.
                btnView.Left = btnView.Left - 68
                btnOpenFolder.Left = btnOpenFolder.Left - 68
                btnOK.Left = btnOK.Left - 68
                If Strings.Left(outputFormat, 4) = "HTML" Then btnView.Text = Replace(btnView.Text, "EPUB", "HTML")
                btnView.Visible = True
                btnOpenFolder.Visible = True
                btnOK.Visible = True
                btnOK.Focus()
            End If

            'Show warnings message box, if set in Options
            If conversionWarnings <> "" And My.Settings.WarningsAlert Then MsgBox(conversionWarnings, , "WordToEPUB")
        Else
            ' FilesConverted > 1
            If FilesConverted > 1 Then
                ' More than one file converted: a summary line, plus a failure count when any file
                ' failed.
                ShowMessage(String.Format(My.Resources.Resource.FrmSaveAsEPUB_Save_as_EPUB_Shown_Successfully_converted__0__documents_into_EPUB__which_was_a_total_of__1__pages_, FilesConverted, TotalPages), False)
                logger.Debug("Converted " & FilesConverted & " number of pages " & TotalPages)
                If FilesFailed > 0 Then
                    ShowMessage(vbCrLf & "Failed : " & FilesFailed, True)
                    logger.Debug("Failed : " & FilesFailed)
                End If


                ' A batch shows a generic multi-book cover instead of one document's cover.
                DisplayCover(Application.StartupPath & "\Images\EPUBmultiCoverImage.png")

                'Add the converted files to the file counter for statistical purposes (no personal or identifying information is gathered)
                My.Settings.ConversionCounterFiles = My.Settings.ConversionCounterFiles + FilesConverted
                My.Settings.ConversionCounterPages = My.Settings.ConversionCounterPages + TotalPages
                My.Settings.Save()


                Me.Text = "WordToEPUB - " & My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Finished_

                btnOpenFolder.Visible = True
                btnOK.Visible = True

                btnOK.Focus()
            Else
                ' Nothing converted: only the OK button is offered, with no folder or view
                ' buttons.
                btnOK.Visible = True
                btnOK.Focus()

            End If
        End If
    End Sub


    ''' <summary>
    ''' Writes loose metadata elements, not a full XML document, to MetaFilename for later merging.
    ''' Returns 1 when an existing file could not be removed. Otherwise it writes title, creators,
    ''' language and date, and returns 0.
    ''' </summary>
    Public Function WriteMetadata() As Integer
        ' Writes the metadata to an interim XML file which is added to the TOCtemplatefilename file

        ' deletes the temporary file if it exists
        If File.Exists(MetaFilename) Then
            File.Delete(MetaFilename)
            ' File.Delete can return without removing the file, so its existence is checked again
            ' before writing.
            If File.Exists(MetaFilename) Then
                Return 1
            End If
        End If

        ' Create a new file by passing a file name to the StreamWriter constructor.
        ' The StreamWriter will create a new file or overwrite an existing file.
        Dim sw As StreamWriter = New StreamWriter(MetaFilename)

        ' Write the Title.
        If Not String.IsNullOrEmpty(EPUBmetadataTitle) Then sw.WriteLine("<dc:title>" & ReplaceAmpersandWithPlus(EPUBmetadataTitle) & "</dc:title>")

        ' Write the Creator. The Creator can be multiple values separated by a semicolon
        Dim CreatorArray As String()
        Dim Counter As Integer
        ' The creator text passes through ReplaceAmpersandWithSemicolon before it is split on
        ' semicolons.
        EPUBmetadataCreator = ReplaceAmpersandWithSemicolon(EPUBmetadataCreator)
        If Not String.IsNullOrEmpty(EPUBmetadataCreator) Then
            ' Split keeps empty pieces, so a trailing ";" produces an extra empty creator entry.
            CreatorArray = Split(EPUBmetadataCreator, ";")
            ' For ease of Sigil conversion, mark all creators as authors
            Counter = 1
            For Each Creator As String In CreatorArray
                sw.WriteLine("<dc:creator id=""creator" & Counter & """>" & Creator & "</dc:creator>")
                sw.WriteLine("<meta refines=""#creator" & Counter & """ property=""file-as"">" & Creator & "</meta>")
                sw.WriteLine("<meta refines=""#creator" & Counter & """ property=""role"" scheme=""marc:relators"">aut</meta>")
                Counter = Counter + 1
            Next
        End If


        ' A failure while writing the language line is reported as a verbose message, and the date
        ' is still written afterwards.
        Try
            sw.WriteLine("<dc:language>" & EPUBmetadataLanguageCode & "</dc:language>")
        Catch ex As Exception
            VerboseMessage(My.Resources.Resources.ErrorSettingLanguageInMetadata)
        End Try
        ' Write a date.
        If Not String.IsNullOrEmpty(EPUBmetadataDate) Then sw.WriteLine("<dc:date>" & EPUBmetadataDate & "</dc:date>")

        ' Close the file.
        sw.Close()

        logger.Debug("Metadata written to temporary XML file")

        ' Reached only after the writer is closed, so the file is complete when 0 is returned.
        Return 0
    End Function

End Class
