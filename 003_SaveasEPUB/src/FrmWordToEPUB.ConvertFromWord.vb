Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports Ionic.Zip

Partial Public Class FrmWordToEPUB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts SourceFile. Returns the page count (at least 1) on success, -2 when the choices
    ''' dialog is cancelled, -4 when the output cannot be written, -6 when the source is locked,
    ''' and 0 or -1 for other failures. A batch shows no dialog and uses the options as set.
    ''' </summary>
    Public Function ConvertFromWord(isBatch As Boolean) As Integer
        ' Reset what is counted or found per document
        WordXMLPages = 0 : WordXMLWords = 0 : WordXMLParas = 0 : WordXMLMath = 0 : WordXMLMTMath = 0
        ' These counters, flags and report strings are fields of the form, not locals, so they are
        ' cleared at the start of every call. Without this, a second conversion in the same
        ' session (for example the next file of a batch) would inherit the previous document's
        ' image counts, math detection, warnings, colour rules and heading reports.
        altImageCount = 0 : decImageCount = 0 : missingAltImageCount = 0
        embeddedAudioCount = 0 : embeddedVideoCount = 0 : mtMathConversions = 0
        mathDetected = False : ommlMathDetected = False : mtMathDetected = False
        headingsPresent = False : skippedHeadings = False : skippedHeadingsH6 = False
        PagesMarked = False : missingLocalStrings = False : rubyAnnotationsPresent = False
        OtherLanguages = "" : conversionWarnings = "" : writingDirection = "" : addColorsToCSS = ""
        ' ImageFromDOCX starts as "none", which ResolveCoverImage treats the same as an empty
        ' string, meaning no usable image was taken from the document.
        mtConvertedToMathML = "" : MetadataPageXHTML = "" : ImageFromDOCX = "none"
        headingReport = "" : headingReport_ignore_h6 = "" : Output = ""

        ' Only the window's visibility depends on showGUI. The progress bar values set further
        ' down are assigned in every case.
        If showGUI Then
            Me.Opacity = 1
            Me.Visible = True
            BarConversionProgress.Visible = True
            BarConversionProgress.Value = 0
        End If
        VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Starting)

        ' All work happens in one fixed WordToEPUB folder under the user's temp directory. It is
        ' deleted recursively and recreated, so files such as CoverThumbnail.jpg or
        ' GeneratedCoverImage.jpg from an earlier run cannot be mistaken for this document's. A
        ' failure here is only logged; if the folder is unusable, the copy step below fails and
        ' returns 0.
        TempSpace = My.Computer.FileSystem.SpecialDirectories.Temp & "\WordToEPUB"
        Try
            If Directory.Exists(TempSpace) Then Directory.Delete(TempSpace, True)
            Directory.CreateDirectory(TempSpace)
        Catch ex As Exception
            logger.Debug("Exception thrown when preparing the temporary folder: " & ex.Message)
        End Try
        MetaFilename = TempSpace & "\metadata.xml"
        ' Input is the working copy. Every later open, edit and save uses this path, and
        ' SourceFile itself is only read here and copied.
        Input = TempSpace & "\" & TempWordFile

        ' A document held open by another program cannot be read
        Try
            ' The empty Using block only probes the file. Asking for read access while allowing
            ' others only to read fails with an IOException when another process holds the file
            ' open for writing.
            Using fs As New FileStream(SourceFile, FileMode.Open, FileAccess.Read, FileShare.Read)
            End Using
        Catch ex As IOException When File.Exists(SourceFile)
            ShowMessage("The document is locked by another program: " & SourceFile, True)
            logger.Debug("Source file is locked: " & ex.Message)
            Return -6
        Catch ex As IOException
            ' A missing document is reported by the copy below
        End Try

        VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Making_a_safe_copy_of_your_document)
        Dim copyResult As Integer
        ' The extension test is case-insensitive, so ".ODT" also takes the Writer route. Both copy
        ' routines signal success with 0, and any other value ends the conversion with 0.
        If Path.GetExtension(SourceFile).ToLower = ".odt" Then
            copyResult = ConvertAndCopyWriterDocumentToTemp(SourceFile, TempSpace)
            If copyResult <> 0 Then VerboseMessage(My.Resources.Resources.UnableToConvertOdtDocument)
        Else
            copyResult = CopyWordDocumentToTemp(SourceFile, TempSpace)
        End If
        If copyResult <> 0 Then
            ShowMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Failed_to_copy_the_Word_document_to_the_temporary_folder, True)
            Return 0
        End If
        BarConversionProgress.Value = 10

        ' The copy is also expanded as a plain zip into DOCXexpanded. The cover thumbnail check
        ' just after looks for CoverThumbnail.jpg in TempSpace, and the result of
        ' GetNextImageFromDOCX is kept for the "FromDocument" cover choice.
        UnzipDocx(Input, TempSpace & "\DOCXexpanded")
        ExtractCoverThumbnail()
        If File.Exists(TempSpace & "\CoverThumbnail.jpg") Then VerboseMessage(My.Resources.Resources.UsingThumbnail)
        ImageFromDOCX = GetNextImageFromDOCX("", 1)

        ' Read the metadata, the counts and the languages from the copy
        VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Opening_a_copy_of_the_document)
        Dim bodyText As String
        Try
            ' This runs before the first real open. The open below would otherwise throw on a
            ' malformed hyperlink address, and that exception would end the conversion through the
            ' Catch at the end of this block.
            FixMalformedHyperlinks()
            ' This first pass opens the copy read-only and only gathers information. The copy is
            ' edited later in a second, read-write open once the user's choices are known.
            Using wordDoc As WordprocessingDocument = WordprocessingDocument.Open(Input, False)
                VerboseMessage(My.Resources.Resources.ReadingMetadata)
                With wordDoc.PackageProperties
                    ' Only non-empty package properties replace the EPUBmetadata fields, so a
                    ' value that is already set survives a document with a blank Title, Creator,
                    ' Description or Subject.
                    If Not String.IsNullOrEmpty(.Title) Then EPUBmetadataTitle = .Title
                    If Not String.IsNullOrEmpty(.Creator) Then EPUBmetadataCreator = .Creator
                    If Not String.IsNullOrEmpty(.Description) Then EPUBmetadataDescription = .Description
                    If Not String.IsNullOrEmpty(.Subject) Then EPUBmetadataSubject = .Subject
                End With
                ReadCustomMetadata(wordDoc)

                VerboseMessage(My.Resources.Resources.CountingThePages)
                ' The extended properties part is optional. Integer.TryParse writes 0 when the
                ' text is not a number, so a missing or unreadable page count leaves WordXMLPages
                ' at 0, which the final Return turns into 1.
                If wordDoc.ExtendedFilePropertiesPart IsNot Nothing AndAlso wordDoc.ExtendedFilePropertiesPart.Properties IsNot Nothing Then
                    With wordDoc.ExtendedFilePropertiesPart.Properties
                        If .Pages IsNot Nothing Then Integer.TryParse(.Pages.Text, WordXMLPages)
                        If .Words IsNot Nothing Then Integer.TryParse(.Words.Text, WordXMLWords)
                        If .Paragraphs IsNot Nothing Then Integer.TryParse(.Paragraphs.Text, WordXMLParas)
                    End With
                End If
                VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Pages_detected_in_document__ & WordXMLPages)

                Dim body As Body = wordDoc.MainDocumentPart.Document.Body
                ' The body's whole text is kept for the emptiness test after this block, which
                ' runs once the document is closed.
                bodyText = body.InnerText

                WordXMLMath = body.Descendants(Of DocumentFormat.OpenXml.Math.OfficeMath).Count
                ' MathType equations are recognised by the "Equation.DSMT" string inside an
                ' embedded object's XML, and OfficeMath elements are counted separately. Either
                ' kind sets mathDetected.
                WordXMLMTMath = body.Descendants(Of EmbeddedObject).Count(Function(o) o.InnerXml.Contains("Equation.DSMT"))
                ommlMathDetected = WordXMLMath > 0
                mtMathDetected = WordXMLMTMath > 0
                mathDetected = ommlMathDetected Or mtMathDetected
                If ommlMathDetected Then VerboseMessage(My.Resources.Resources.DetectedOfficeMath & " " & WordXMLMath)
                If mtMathDetected Then
                    VerboseMessage(My.Resources.Resources.DetectedMathTypeMath & " " & WordXMLMTMath)
                    ' The MathType check runs only when MathType equations were found. If it
                    ' fails, only a warning is added and the conversion continues.
                    If MathTypeIsWorkingOK() Then
                        VerboseMessage(My.Resources.Resources.MathTypeSDKStarted)
                    Else
                        VerboseMessage(My.Resources.Resources.MathTypeSDKIsNotHappy)
                        conversionWarnings &= My.Resources.Resources.WarningAFullyWorkingCopyOfMathTypeIsRequiredForMthTypeToMathMLConversions & vbCrLf
                    End If
                End If
                rubyAnnotationsPresent = body.Descendants(Of Ruby).Any

                VerboseMessage(My.Resources.Resources.CheckingImages)
                ' Every picture's DocProperties lands in exactly one of the three counts. The
                ' decorative mark wins even over a description. A description of only spaces
                ' counts as missing alt text, so, for example, three pictures with " ", "A cat"
                ' and a decorative mark give missing 1, described 1, decorative 1.
                For Each docPr As DocumentFormat.OpenXml.Drawing.Wordprocessing.DocProperties In body.Descendants(Of DocumentFormat.OpenXml.Drawing.Wordprocessing.DocProperties)
                    If IsMarkedDecorative(docPr) Then
                        decImageCount += 1
                    ElseIf docPr.Description IsNot Nothing AndAlso docPr.Description.Value.Trim <> "" Then
                        altImageCount += 1
                    Else
                        missingAltImageCount += 1
                    End If
                Next
                VerboseMessage(String.Format(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Described_images___0___decorative_images___1___missing_alt_text___2_, altImageCount, decImageCount, missingAltImageCount))
                If missingAltImageCount > 0 Then conversionWarnings &= My.Resources.Resources.ImagesWithoutDescriptionsDetected & " " & missingAltImageCount & vbCrLf

                ' The language of the document: the one chosen, else the default paragraph language
                EPUBmetadataLanguageCode = ""
                ' EPUBLanguage is read as "name: code", and the part after the first colon becomes
                ' the code in lower case. For example, "English (United Kingdom): en-GB" gives
                ' "en-gb". A value without a colon leaves the code empty, so detection or the
                ' fallback below decides.
                If Not String.IsNullOrEmpty(EPUBLanguage) AndAlso EPUBLanguage.Contains(":") Then EPUBmetadataLanguageCode = EPUBLanguage.Split(":")(1).Trim.ToLower
                If detectLanguages Then
                    VerboseMessage(My.Resources.Resources.AnalyzingLanguages)
                    ' Language analysis reads the styles first, then walks the runs in "analysis"
                    ' mode. The messages just after it report EPUBmetadataLanguageCode and
                    ' OtherLanguages as they stand once the analysis is done.
                    GetStylesInfo(Input)
                    LangByRun(wordDoc.MainDocumentPart, wordDoc.MainDocumentPart.StyleDefinitionsPart, "analysis")
                    VerboseMessage(My.Resources.Resources.LanguageDetected & " " & EPUBmetadataLanguageCode)
                    If OtherLanguages <> "" Then VerboseMessage(My.Resources.Resources.MultipleLanguages & " " & OtherLanguages)
                Else
                    VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Language_detection__disabled_)
                End If
                ' With no code from the choice or from detection, the current culture's LCID is
                ' mapped to a code. Any exception in that mapping falls back to "en", so the code
                ' is never left empty.
                If EPUBmetadataLanguageCode = "" Then
                    ' No language of its own: the system's language, else English
                    Try
                        EPUBmetadataLanguageCode = GetLanguageCodeFromID(Globalization.CultureInfo.CurrentCulture.LCID)
                        VerboseMessage(My.Resources.Resources.UsingWindowsLanguage & " " & EPUBmetadataLanguageCode)
                    Catch ex As Exception
                        EPUBmetadataLanguageCode = "en"
                    End Try
                End If
            End Using
        Catch ex As Exception
            ' Any exception in the first pass, including one from a document that still cannot be
            ' opened, ends the conversion with 0.
            logger.Debug("Exception thrown when opening the document: " & ex.Message)
            ShowMessage(My.Resources.Resources.UnableToOpenTheDocumentItMayBeCorrupt, True)
            Return 0
        End Try
        ' A document counts as empty only when it has no visible text and no pictures at all. A
        ' document of images alone still converts.
        If bodyText.Trim = "" And altImageCount + decImageCount + missingAltImageCount = 0 Then
            ShowMessage(My.Resources.Resources.TheDocumentIsEmpty, True)
            Return 0
        End If
        ' Without a Title property, the file name becomes the title. For example, "C:\Books\My
        ' Novel.docx" gives "My Novel".
        If EPUBmetadataTitle = "" Then EPUBmetadataTitle = Path.GetFileNameWithoutExtension(SourceFile)
        BarConversionProgress.Value = 20

        VerboseMessage(My.Resources.Resources.AnalyzingHeadings)
        ' AnalyzeHeadings opens Input on its own, so it must run after the read-only Using above
        ' has closed the package.
        AnalyzeHeadings()

        ' The choices
        EPUBName = Path.GetFileNameWithoutExtension(SourceFile) & ".epub"
        ' For example, "My Novel.epub" becomes "My_Novel.epub". Only spaces are replaced.
        If ReplaceSpacesInEPUBFilename Then EPUBName = EPUBName.Replace(" ", "_")
        If String.IsNullOrEmpty(EPUBCoverImageAlt) Then EPUBCoverImageAlt = My.Settings.DefaultCoverAlt
        ' A batch never shows the dialog. It always produces an EPUB, takes a TargetFilename when
        ' one is set, and writes the title and creator on the cover.
        If isBatch Then
            If Not String.IsNullOrEmpty(TargetFilename) Then EPUBName = TargetFilename
            outputFormat = "EPUB"
            EPUBCoverText1 = EPUBmetadataTitle
            EPUBCoverText2 = EPUBmetadataCreator
        Else
            VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_User_choices_dialog)
            ' Result is set to 9 before the dialog so that closing it without a choice falls to
            ' Case Else. Only 0, 2 and 3 continue, and every other value returns -2 as a
            ' cancellation.
            Result = 9
            ConversionChoices.ShowDialog()
            ' Mono leaves the main window disabled after a modal dialog that a button hid
            Me.Enabled = True
            Select Case Result
                Case 0
                    outputFormat = "EPUB"
                Case 2
                    outputFormat = "HTML"
                Case 3
                    outputFormat = "HTMLzip"
                Case Else
                    ShowMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Cancelled_by_user, True)
                    Return -2
            End Select
        End If

        ' Where the result goes
        Dim baseName As String = Path.GetFileNameWithoutExtension(EPUBName)
        ' HTML output goes into a subfolder of TargetFolder named after the file, while an EPUB
        ' goes straight into TargetFolder.
        Dim HTMLfolder As String = TargetFolder & "\" & baseName
        If outputFormat = "EPUB" Then
            Output = TargetFolder & "\" & baseName & ".epub"
        Else
            Output = HTMLfolder & "\" & baseName & ".html"
        End If
        ' Without overwrite, the first free numbered name is used. For example, if "Book.epub" and
        ' "Book (1).epub" exist, n stops at 2 and Output becomes "Book (2).epub". When every name
        ' from (1) to (99) exists, n reaches 100 and the function returns -4.
        If Not My.Settings.OverwriteEPUB And File.Exists(Output) Then
            Dim n As Integer = 1
            Do While File.Exists(Path.GetDirectoryName(Output) & "\" & baseName & " (" & n & ")" & Path.GetExtension(Output)) And n < 100
                n += 1
            Loop
            If n = 100 Then
                ShowMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Target_file_already_exists_with_many_versions, True)
                Return -4
            End If
            Output = Path.GetDirectoryName(Output) & "\" & baseName & " (" & n & ")" & Path.GetExtension(Output)
        End If
        ' AllClear has to accept the final Output path. If it does not, the conversion stops with
        ' -4 before any work is written.
        If Not AllClear(Output) Then
            ShowMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Unable_to_delete_existing_EPUB_with_same_name, True)
            Return -4
        End If
        BarConversionProgress.Value = 30

        ' The cover is resolved only for an EPUB with a cover wanted. It must happen here, after
        ' the batch or dialog has set the cover texts that the generated cover uses.
        If outputFormat = "EPUB" And CoverImage Then ResolveCoverImage()

        ' Prepare the copy for the options chosen
        VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Saving_the_prepared_Word_document)
        Try
            ' This second open is read-write. All the marker steps below change the loaded
            ' document, and those changes reach the file through the Save at the end of the block.
            Using wordDoc As WordprocessingDocument = WordprocessingDocument.Open(Input, True)
                ' Merged before the document is loaded: the loaded document is what the package saves
                If My.Settings.CleanWordXML Then
                    VerboseMessage(My.Resources.Resources.SimplifyWordMarkup)
                    CoalesceText(wordDoc)
                End If
                Dim body As Body = wordDoc.MainDocumentPart.Document.Body
                ' The order of these steps matters. MarkPageNumbers removes a marker paragraph's
                ' style, and MarkAsidesAndDetails removes an aside's alignment, before
                ' MarkParagraphs adds heading and alignment markers. That keeps those paragraphs
                ' from also being wrapped as headings, and keeps @@aside@@ as their first text.
                MarkDecorativeImages(body)
                MarkEmbeddedMedia(wordDoc.MainDocumentPart)
                ' The value "NoPageNumbers" skips page marking entirely, so PagesMarked stays
                ' False from the reset at the top.
                If GeneratePageNumbersFrom <> "NoPageNumbers" Then
                    VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Marking_the_pages)
                    MarkPageNumbers(body)
                End If
                MarkAsidesAndDetails(body)
                MarkRuby(body)
                MarkParagraphs(body, wordDoc.MainDocumentPart)
                MarkRuns(body, wordDoc.MainDocumentPart)
                If DeleteWordTOC Then
                    ' Any block content control whose XML contains "Table of Contents" is removed.
                    ' The ToList makes a snapshot so that removing elements does not disturb the
                    ' enumeration.
                    For Each toc As SdtBlock In body.Descendants(Of SdtBlock).Where(Function(s) s.InnerXml.Contains("Table of Contents")).ToList
                        toc.Remove()
                        VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Deleted_Word_table_of_contents)
                    Next
                End If
                ' The information page exists only in EPUB output, and it is appended before
                ' languages are marked.
                If EPUBAddMetadataPage And outputFormat = "EPUB" Then AddMetadataPage(body)
                If outputFormat = "EPUB" Then
                    ' pandoc takes authors from the document too (its Creator property, its Author paragraphs) beside those of
                    ' --epub-metadata: the copy keeps none, so the EPUB lists each chosen creator once
                    wordDoc.PackageProperties.Creator = Nothing
                    ' If the document has no style named "Author", authorStyle is "" and the
                    ' filter matches no paragraph, so nothing is removed.
                    Dim authorStyle As String = StyleIdOf(wordDoc.MainDocumentPart, "Author")
                    For Each para As Paragraph In body.Descendants(Of Paragraph).Where(Function(pa) authorStyle <> "" AndAlso pa.ParagraphProperties?.ParagraphStyleId?.Val?.Value = authorStyle).ToList
                        para.Remove()
                    Next
                End If
                If detectLanguages Then
                    ' In "markup" mode, LangByRun writes language markup into the copy. Its True
                    ' result only controls the message.
                    If LangByRun(wordDoc.MainDocumentPart, wordDoc.MainDocumentPart.StyleDefinitionsPart, "markup") Then VerboseMessage(My.Resources.Resources.AddedLanguageMarkupIntoContent)
                End If
                ' Only the main document part is saved explicitly. The package is written back to
                ' Input when the Using block disposes it, before pandoc reads it.
                wordDoc.MainDocumentPart.Document.Save()
            End Using
        Catch ex As Exception
            logger.Debug("Exception thrown when preparing the document: " & ex.Message)
            ShowMessage(My.Resources.Resources.UnableToOpenTheDocumentItMayBeCorrupt, True)
            Return -1
        End Try
        BarConversionProgress.Value = 50

        VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Generating_metadata_for_the_EPUB)
        ' WriteMetadata signals success with 0. Any other code is shown to the user and ends the
        ' conversion with -1.
        Dim metaResult As Integer = WriteMetadata()
        If metaResult <> 0 Then
            ShowMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Failed_at_the_metadata_writing_stage_with_error_code__ & metaResult, True)
            Return -1
        End If

        If outputFormat = "EPUB" Then
            VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Cooking_your_EPUB_with_Pandoc)
            ' Success needs both a 0 from MakeEPUB and the intermediate TempSpace\WordToEPUB.epub
            ' on disk. Either failure gives -1.
            If MakeEPUB() <> 0 Or Not File.Exists(TempSpace & "\WordToEPUB.epub") Then
                ShowMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Pandoc_operation_failed, True)
                Return -1
            End If
            BarConversionProgress.Value = 75
            VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Upgrading_the_EPUB_with_your_choices)
            ' Whether the final EPUB actually reached Output is checked only after this branch,
            ' where a missing file gives -4.
            If PostProcessEPUB() <> 0 Then
                ShowMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Fettle_operation_failed, True)
                Return -1
            End If
        Else
            VerboseMessage(My.Resources.Resources.MakingTheHTMLFiles)
            ' HTML output is judged the same way: MakeHTML must return 0 and leave WordToHTML.html
            ' in the HTML folder. PostProcessHTML's result is not checked; the existence of Output
            ' decides.
            If MakeHTML(HTMLfolder) <> 0 Or Not File.Exists(HTMLfolder & "\WordToHTML.html") Then
                ShowMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Pandoc_operation_failed, True)
                Return -1
            End If
            PostProcessHTML(HTMLfolder)
            ' The zip is built only if the HTML file exists. It holds the whole HTML folder under
            ' a root folder named baseName. If AllClear refuses the zip path, no zip is written,
            ' but Output still names it, so the check below returns -4.
            If outputFormat = "HTMLzip" And File.Exists(Output) Then
                Dim zipName As String = TargetFolder & "\" & baseName & ".zip"
                If AllClear(zipName) Then
                    Using zip As New ZipFile()
                        zip.AddDirectory(HTMLfolder, baseName)
                        zip.Save(zipName)
                    End Using
                End If
                Output = zipName
            End If
        End If
        BarConversionProgress.Value = 100

        ' This is the final gate for every format. The function reports success only when the file
        ' named by Output exists.
        If Not File.Exists(Output) Then
            ShowMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Fettle_operation_failed, True)
            Return -4
        End If
        ' The cover is shown only for an EPUB with a cover wanted and a resolved image path.
        If EPUBCoverImage <> "" And outputFormat = "EPUB" And CoverImage Then DisplayCover(EPUBCoverImage)
        logger.Debug("Converted " & SourceFile & " to " & Output)
        ' Success is reported as at least 1 so that it cannot be confused with the 0 failure
        ' result. For example, a missing page count (0) returns 1, and a 12-page document returns
        ' 12.
        Return System.Math.Max(1, WordXMLPages)
    End Function

    ''' <summary>
    ''' Fills in the metadata that the choices dialog can save into the document's custom
    ''' properties, when the document holds them.
    ''' </summary>
    Private Sub ReadCustomMetadata(wordDoc As WordprocessingDocument)
        ' Documents without a custom properties part, or with an empty one, leave every field
        ' unchanged.
        If wordDoc.CustomFilePropertiesPart Is Nothing OrElse wordDoc.CustomFilePropertiesPart.Properties Is Nothing Then Exit Sub
        For Each prop As CustomProperties.CustomDocumentProperty In wordDoc.CustomFilePropertiesPart.Properties.Elements(Of CustomProperties.CustomDocumentProperty)
            Dim value As String = prop.InnerText
            ' Empty values are skipped, so a blank custom property never clears a value already
            ' held.
            If value = "" Then Continue For
            ' The names are compared case-sensitively, and custom properties with any other name
            ' are ignored.
            Select Case prop.Name.Value
                Case "Subtitle" : EPUBmetadataSubtitle = value
                Case "Contributor" : EPUBmetadataContributor = value
                Case "Publisher" : EPUBmetadataPublisher = value
                Case "Rights" : EPUBmetadataRights = value
                Case "ISBN" : EPUBmetadataISBN = value
                Case "Date" : EPUBmetadataDate = value
                Case "Source" : EPUBmetadataSource = value
                Case "SourceDate" : EPUBmetadataSourceDate = value
                Case "A11ySummary" : EPUBmetadataA11ySummary = value
            End Select
        Next
    End Sub

    ''' <summary>
    ''' True when the picture carries Word's decorative mark (a:extLst with adec:decorative
    ''' val="1").
    ''' </summary>
    Private Function IsMarkedDecorative(docPr As DocumentFormat.OpenXml.Drawing.Wordprocessing.DocProperties) As Boolean
        ' The plain Contains test is a cheap filter before the regex. The regex needs val="1" or
        ' val="true" after "decorative" within the same tag (no ">" in between), so, for example,
        ' val="0" is not decorative.
        Dim xml As String = docPr.OuterXml
        Return xml.Contains("decorative") AndAlso System.Text.RegularExpressions.Regex.IsMatch(xml, "decorative[^>]*val=""(1|true)""")
    End Function

    ''' <summary>
    ''' Decorative images get the @@@DECORATIVE@@@ alt text that the post-processors turn into an
    ''' empty alt and role presentation.
    ''' </summary>
    Private Sub MarkDecorativeImages(body As Body)
        For Each docPr As DocumentFormat.OpenXml.Drawing.Wordprocessing.DocProperties In body.Descendants(Of DocumentFormat.OpenXml.Drawing.Wordprocessing.DocProperties)
            ' The first pass counted these same pictures. Here the read-write copy has their
            ' description replaced, so any text the author typed into a decorative picture is lost
            ' from the output.
            If IsMarkedDecorative(docPr) Then docPr.Description = "@@@DECORATIVE@@@"
        Next
    End Sub

    ''' <summary>
    ''' Turns each page-number paragraph of the chosen source into a {{{{n}}}} marker paragraph.
    ''' </summary>
    Private Sub MarkPageNumbers(body As Body)
        Dim marked As Integer = 0
        ' The ToList snapshot is needed because ReplaceTextInPara changes paragraphs while the
        ' loop runs.
        For Each para As Paragraph In body.Descendants(Of Paragraph).ToList
            Dim styleId As String = ""
            If para.ParagraphProperties IsNot Nothing AndAlso para.ParagraphProperties.ParagraphStyleId IsNot Nothing Then styleId = para.ParagraphProperties.ParagraphStyleId.Val.Value
            Dim text As String = para.InnerText.Trim
            Dim isPageNumber As Boolean = False
            Select Case GeneratePageNumbersFrom
                Case "H6"
                    ' ParaStyleID(6) is a pipe-delimited list of style ids. Wrapping the id in
                    ' pipes means, for example, "Heading6" matches "|Heading6|" but not
                    ' "|Heading60|".
                    isPageNumber = styleId <> "" And ParaStyleID(6).Contains("|" & styleId & "|")
                Case "PNDAISY"
                    ' The "PNDAISY" source compares style ids case-insensitively.
                    isPageNumber = styleId.ToLower = "pagenumberdaisy"
                Case "PRINTPAGE"
                    ' With a PgNumMarked prefix, the prefix is removed and the rest is the page
                    ' number. For example, the prefix "Page" and the text "Page 12" give
                    ' "{{{{12}}}}". Only when the prefix does not match does the exact,
                    ' case-sensitive style id "PAGE_NUMBER" count.
                    If My.Settings.PgNumMarked.Trim <> "" AndAlso text.StartsWith(My.Settings.PgNumMarked.Trim) Then
                        text = text.Substring(My.Settings.PgNumMarked.Trim.Length).Trim
                        isPageNumber = True
                    Else
                        isPageNumber = styleId = "PAGE_NUMBER"
                    End If
            End Select
            ' A page-number paragraph with no number left, such as "Page" alone, is not marked and
            ' keeps its style.
            If isPageNumber And text <> "" Then
                ReplaceTextInPara(para, "{{{{" & text & "}}}}")
                ' The marker paragraph must not stay a heading
                If styleId <> "" Then para.ParagraphProperties.ParagraphStyleId.Remove()
                marked += 1
            End If
        Next
        ' PagesMarked is True only when at least one marker was written.
        PagesMarked = marked > 0
        VerboseMessage(My.Resources.Resources.NumberOfPagesMarked & " " & marked)
    End Sub

    ''' <summary>
    ''' Appends a level 1 heading and the @@infoplaceholder@@ paragraph, and builds the page
    ''' content that PostProcessEPUB puts in its place.
    ''' </summary>
    Private Sub AddMetadataPage(body As Body)
        Dim headingStyle As String = "Heading1"
        ' The first non-empty id of level 1 becomes the heading style. For example,
        ' "|Heading1|Title|" gives "Heading1". With no level-1 styles, "Heading1" is used as is.
        Dim level1 As String() = ParaStyleID(1).Split("|"c).Where(Function(s) s <> "").ToArray
        If level1.Length > 0 Then headingStyle = level1(0)
        ' The section properties are lifted out and put back afterwards, so the appended heading
        ' and placeholder come before them. This keeps sectPr as the body's last child, which
        ' WordprocessingML requires.
        Dim sectPr As SectionProperties = body.Elements(Of SectionProperties).FirstOrDefault
        If sectPr IsNot Nothing Then sectPr.Remove()
        AppendParaToDocument(body, My.Resources.Resources.InformationAboutThisDigitalVersion, headingStyle)
        AppendParaToDocument(body, "@@infoplaceholder@@", "")
        If sectPr IsNot Nothing Then body.Append(sectPr)

        Dim items As New List(Of String)
        For Each item As String() In {({"Title", EPUBmetadataTitle}), ({"Subtitle", EPUBmetadataSubtitle}), ({"Author", EPUBmetadataCreator}),
                                      ({"Contributor", EPUBmetadataContributor}), ({"Publisher", EPUBmetadataPublisher}), ({"Date", EPUBmetadataDate}),
                                      ({"ISBN", EPUBmetadataISBN}), ({"Rights", EPUBmetadataRights}), ({"Description", EPUBmetadataDescription}),
                                      ({"Subject", EPUBmetadataSubject}), ({"Accessibility summary", EPUBmetadataA11ySummary})}
            ' Only non-empty fields become entries. The values are escaped for XML, so, for
            ' example, the title "A & B" becomes "<dt>Title</dt><dd>A &amp; B</dd>". The labels
            ' are the English words in the array.
            If Not String.IsNullOrEmpty(item(1)) Then items.Add("<dt>" & item(0) & "</dt><dd>" & Security.SecurityElement.Escape(item(1)) & "</dd>")
        Next
        MetadataPageXHTML = "<dl>" & String.Join(vbLf, items) & "</dl>"
    End Sub

    ''' <summary>
    ''' Lists the headings of the copy with their levels, flags skipped levels (once counting
    ''' level 6 and once without it, for when level 6 holds page numbers) and writes the reports.
    ''' </summary>
    Private Sub AnalyzeHeadings()
        VerboseMessage(My.Resources.Resources.GettingTheNamesOfHeadingStyles)
        ' When BuildHeadingsArray returns False, headingsPresent stays False and neither report
        ' nor report file is written. This call has to come before HeadingLevelOf is used below.
        If Not BuildHeadingsArray(Input) Then
            VerboseMessage(My.Resources.Resources.WordToEPUBNoHeadings)
            Exit Sub
        End If
        Dim report As New System.Text.StringBuilder, reportNoH6 As New System.Text.StringBuilder
        ' Both trackers start at 0, so a document whose first heading is H1 is fine, while a
        ' document that opens with H2 is already flagged as skipping a level.
        Dim lastLevel As Integer = 0, lastLevelNoH6 As Integer = 0
        Using wordDoc As WordprocessingDocument = WordprocessingDocument.Open(Input, False)
            For Each para As Paragraph In wordDoc.MainDocumentPart.Document.Body.Descendants(Of Paragraph)
                If para.ParagraphProperties Is Nothing OrElse para.ParagraphProperties.ParagraphStyleId Is Nothing Then Continue For
                Dim styleId As String = para.ParagraphProperties.ParagraphStyleId.Val.Value
                Dim level As Integer = HeadingLevelOf(styleId)
                If level = 0 Then Continue For
                headingsPresent = True
                ' Each level indents by 2em. For example, an H3 line gets margin-left:4em. The
                ' heading text is escaped before it goes into the HTML report.
                Dim line As String = "<p style=""margin-left:" & (level - 1) * 2 & "em"">H" & level & " " & Security.SecurityElement.Escape(para.InnerText) & "</p>"
                ' Only a jump downwards of more than one level is flagged. For example, H1 then H3
                ' adds a missing-heading line before the H3. Going back up, as from H4 to H2, is
                ' never flagged.
                If level > lastLevel + 1 Then
                    skippedHeadings = True
                    report.AppendLine("<p><strong>" & My.Resources.Resources.MissingHeading & "</strong></p>")
                End If
                report.AppendLine(line)
                lastLevel = level
                ' The second report leaves level 6 out and does not let it move its tracker. For
                ' example, H2, H6, H3 flags nothing there, while the first report sees H6 then H3
                ' and flags nothing either, but H2 to H6 is flagged.
                If level <> 6 Then
                    If level > lastLevelNoH6 + 1 Then
                        skippedHeadingsH6 = True
                        reportNoH6.AppendLine("<p><strong>" & My.Resources.Resources.MissingHeading & "</strong></p>")
                    End If
                    reportNoH6.AppendLine(line)
                    lastLevelNoH6 = level
                End If
            Next
        End Using
        headingReport = "<html><body>" & report.ToString & "</body></html>"
        headingReport_ignore_h6 = "<html><body>" & reportNoH6.ToString & "</body></html>"
        ' The same reports are copied to the HTMLheadingReport fields and also written into
        ' TempSpace as two HTML files.
        HTMLheadingReport = headingReport
        HTMLheadingReport_ignore_h6 = headingReport_ignore_h6
        File.WriteAllText(TempSpace & "\WordToEPUBheadingsReport.html", headingReport)
        File.WriteAllText(TempSpace & "\WordToEPUBheadingsReport_ignore_h6.html", headingReport_ignore_h6)
    End Sub

    ''' <summary>
    ''' Sets EPUBCoverImage from the cover source chosen: the first page's thumbnail, an image
    ''' from the document, a selected file, or a cover generated from the title and author.
    ''' </summary>
    Private Sub ResolveCoverImage()
        Dim source As String = EPUBCoverImageSource
        ' The fallbacks are chained by rewriting source. A missing first-page thumbnail, or no
        ' usable document image, both switch to the generated title-and-author cover. Any other
        ' source value leaves EPUBCoverImage as it was.
        If source = "FirstPage" Then
            If File.Exists(TempSpace & "\CoverThumbnail.jpg") Then
                EPUBCoverImage = TempSpace & "\CoverThumbnail.jpg"
            Else
                source = "UseTitleAndAuthor"
            End If
        End If
        If source = "FromDocument" Then
            If ImageFromDOCX <> "none" And ImageFromDOCX <> "" Then EPUBCoverImage = ImageFromDOCX Else source = "UseTitleAndAuthor"
        End If
        If source = "UseTitleAndAuthor" Then
            VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Generating_cover_image)
            ' The generated cover uses the cover texts set by the batch branch or the dialog, plus
            ' the last cover settings saved in My.Settings.
            SharedCode.AddTextToCoverImage(EPUBCoverBackgroundImage, TempSpace & "\GeneratedCoverImage.jpg",
                                           EPUBCoverText1, My.Settings.LastCoverText1Size, EPUBCoverText2, My.Settings.LastCoverText2Size,
                                           My.Settings.LastCoverTextJustification, My.Settings.LastCoverTextFont, My.Settings.LastCoverTextColor,
                                           My.Settings.LastCoverTextPosition, My.Settings.LastCoverBackgroundColor, My.Settings.LastCoverImageOrColor)
            ' EPUBCoverImage is set only if the generator actually produced the file. Otherwise it
            ' keeps any earlier value.
            If File.Exists(TempSpace & "\GeneratedCoverImage.jpg") Then EPUBCoverImage = TempSpace & "\GeneratedCoverImage.jpg"
        End If
    End Sub

    ''' <summary>
    ''' Paragraphs that start with the user's aside or details markers (settings tagAsideBegin,
    ''' tagAsideEnd, tagDetailsBegin, tagDetailsEnd) become @@aside@@, @@/aside@@, @@details@@ and
    ''' @@/details@@ paragraphs. The text after a begin marker stays: the aside's label, the summary.
    ''' </summary>
    Private Sub MarkAsidesAndDetails(body As Body)
        ' The markers are trimmed, and an empty setting disables its marker. Because the first
        ' match wins, the order of this array decides between markers that share a prefix.
        Dim markers As String()() = {({My.Settings.tagAsideBegin.Trim, "@@aside@@"}), ({My.Settings.tagAsideEnd.Trim, "@@/aside@@"}),
                                     ({My.Settings.tagDetailsBegin.Trim, "@@details@@"}), ({My.Settings.tagDetailsEnd.Trim, "@@/details@@"})}
        For Each para As Paragraph In body.Descendants(Of Paragraph).ToList
            Dim text As String = para.InnerText.Trim
            For Each marker As String() In markers
                If marker(0) <> "" AndAlso text.StartsWith(marker(0)) Then
                    ' The marker replaces the matched prefix, and the trimmed remainder stays. For
                    ' example, with the begin marker "[aside]", the text "[aside] Note" becomes
                    ' "@@aside@@Note".
                    ReplaceTextInPara(para, marker(1) & text.Substring(marker(0).Length).Trim)
                    ' An alignment marker before it would keep the readers from finding it
                    If para.ParagraphProperties IsNot Nothing Then para.ParagraphProperties.Justification = Nothing
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Pandoc drops w:ruby with its base text, so each ruby becomes the text
    ''' @@rubycontent@@annotation@@rubybase@@base@@ in its run.
    ''' </summary>
    Private Sub MarkRuby(body As Body)
        ' The snapshot allows removal during the loop. The marker Text is put right after the ruby
        ' element, in the same run, and then the ruby is removed. For example, base 漢字 with
        ' annotation かんじ becomes "@@rubycontent@@かんじ@@rubybase@@漢字@@".
        For Each ruby As Ruby In body.Descendants(Of Ruby).ToList
            ruby.InsertAfterSelf(New Text("@@rubycontent@@" & ruby.RubyContent.InnerText & "@@rubybase@@" & ruby.RubyBase.InnerText & "@@"))
            ruby.Remove()
        Next
    End Sub

    ''' <summary>
    ''' Marks each paragraph with content: the alignment set on it (@@@center@@@, @@@left@@@,
    ''' @@@right@@@) first, @@@CAPTION@@@ last in the caption style, @@[HeadingN]@@ around it when
    ''' its style has a heading level that pandoc does not see, and {![class="..."}!} first when
    ''' MapParaStyleToParaClass maps its style.
    ''' </summary>
    Private Sub MarkParagraphs(body As Body, main As MainDocumentPart)
        Dim captionStyle As String = StyleIdOf(main, "caption")
        Dim classes As Dictionary(Of String, String) = StyleClasses(main, MapParaStyleToParaClass)
        For Each para As Paragraph In body.Descendants(Of Paragraph).ToList
            ' Paragraphs without any run are skipped, so empty paragraphs never gain marker text
            ' that would turn them into visible content.
            If Not para.Descendants(Of Run).Any Then Continue For
            Dim pPr As ParagraphProperties = para.ParagraphProperties
            Dim styleId As String = ""
            If pPr IsNot Nothing AndAlso pPr.ParagraphStyleId IsNot Nothing Then styleId = pPr.ParagraphStyleId.Val.Value
            Dim first As String = "", last As String = ""
            If pPr IsNot Nothing AndAlso pPr.Justification IsNot Nothing Then
                ' Only the centre, left/start and right/end alignments produce a marker. Justified
                ' or other alignments leave first empty.
                Select Case pPr.Justification.Val.Value
                    Case JustificationValues.Center : first = "@@@center@@@"
                    Case JustificationValues.Left, JustificationValues.Start : first = "@@@left@@@"
                    Case JustificationValues.Right, JustificationValues.End : first = "@@@right@@@"
                End Select
            End If
            If styleId <> "" And styleId = captionStyle Then last = "@@@CAPTION@@@"
            Dim level As Integer = HeadingLevelPandocMisses(main, styleId)
            If level > 0 Then
                ' Prefixes are stacked from the inside out, so the final order is class, heading,
                ' alignment. For example, a centred level-1 style that pandoc misses, mapped to
                ' the class "chap", gets {![class="chap"}!}@@[Heading1]@@@@@center@@@.
                first = "@@[Heading" & level & "]@@" & first
                last &= "@@[/Heading" & level & "]@@"
            End If
            If classes.ContainsKey(styleId) Then first = "{![class=""" & classes(styleId) & """}!}" & first
            ' Inserting after pPr puts the marker run just after the paragraph properties, or at
            ' the very start when pPr is Nothing, as the SDK's InsertAfter does with a null
            ' reference. Preserve keeps the marker's exact spacing.
            If first <> "" Then para.InsertAfter(New Run(New Text(first) With {.Space = SpaceProcessingModeValues.Preserve}), pPr)
            ' The closing markers go into a new run at the very end, after all of the paragraph's
            ' own content.
            If last <> "" Then para.AppendChild(New Run(New Text(last)))
        Next
    End Sub

    ''' <summary>
    ''' Wraps the text of runs: a span with the class MapCharStyleToSpanClass maps their character
    ''' style to; with IncludeTextColors, a span with a class for their colour, whose rule goes into
    ''' addColorsToCSS; then strong-w2e or emphasis-w2e for the Strong and Emphasis styles.
    ''' </summary>
    Private Sub MarkRuns(body As Body, main As MainDocumentPart)
        Dim classes As Dictionary(Of String, String) = StyleClasses(main, MapCharStyleToSpanClass)
        Dim strongStyle As String = StyleIdOf(main, "Strong"), emphasisStyle As String = StyleIdOf(main, "Emphasis")
        ' The snapshot is needed because InsertTag may change runs while the loop runs. Runs
        ' without run properties are skipped, so they get neither style, colour nor strong or
        ' emphasis tags.
        For Each run As Run In body.Descendants(Of Run).ToList
            If run.RunProperties Is Nothing Then Continue For
            Dim styleId As String = ""
            If run.RunProperties.RunStyle IsNot Nothing Then styleId = run.RunProperties.RunStyle.Val.Value
            If classes.ContainsKey(styleId) Then InsertTag(run, "span", "class=""" & classes(styleId) & """")
            Dim color As DocumentFormat.OpenXml.Wordprocessing.Color = run.RunProperties.Color
            ' Colours whose value is "auto" produce no span.
            If My.Settings.IncludeTextColors AndAlso color IsNot Nothing AndAlso color.Val IsNot Nothing AndAlso color.Val.Value.ToLower <> "auto" Then
                Dim colorClass As String = "color-" & color.Val.Value.ToLower
                ' Each colour's CSS rule is added once. For example, FF0000 gives the class
                ' color-ff0000 and the rule ".color-ff0000 { color: #FF0000; }". The trailing
                ' space in the search string matches the rule's own format, so one colour cannot
                ' match another whose name starts with it.
                If Not addColorsToCSS.Contains("." & colorClass & " ") Then addColorsToCSS &= vbLf & "." & colorClass & " { color: #" & color.Val.Value & "; }"
                InsertTag(run, "span", "class=""" & colorClass & """")
            End If
            ' The style-class span and the colour span are inserted before the strong-w2e and
            ' emphasis-w2e tags, in this order.
            If styleId <> "" And styleId = strongStyle Then InsertTag(run, "strong-w2e", "")
            If styleId <> "" And styleId = emphasisStyle Then InsertTag(run, "emphasis-w2e", "")
        Next
    End Sub

    ''' <summary>
    ''' The id of the style with this name (Word's name, any case), or "" when there is none.
    ''' </summary>
    Private Function StyleIdOf(main As MainDocumentPart, name As String) As String
        If main.StyleDefinitionsPart Is Nothing Then Return ""
        ' Names are compared case-insensitively and the first matching style wins. For example,
        ' "caption" finds Word's "Caption" style.
        Dim style As Style = main.StyleDefinitionsPart.Styles.Elements(Of Style).FirstOrDefault(Function(s) s.StyleName IsNot Nothing AndAlso s.StyleName.Val.Value.ToLower = name.ToLower)
        Return If(style Is Nothing, "", style.StyleId.Value)
    End Function

    ''' <summary>
    ''' Reads a style mapping setting, "Style name=class" pairs separated by semicolons, as style id
    ''' to class for the styles the document has.
    ''' </summary>
    Private Function StyleClasses(main As MainDocumentPart, mapping As String) As Dictionary(Of String, String)
        Dim classes As New Dictionary(Of String, String)
        ' For example, "Quote=pullquote;Note=aside-note" gives two entries. A piece without
        ' exactly one "=" is skipped, as is a style the document lacks. A later pair for the same
        ' style replaces the earlier one.
        For Each pair As String() In mapping.Split(";"c).Select(Function(p) p.Split("="c))
            If pair.Length <> 2 Then Continue For
            Dim styleId As String = StyleIdOf(main, pair(0).Trim)
            If styleId <> "" Then classes(styleId) = pair(1).Trim
        Next
        Return classes
    End Function

    ''' <summary>
    ''' The heading level (1 to 9, from ParaStyleID) of a paragraph style, 0 for any other style.
    ''' </summary>
    Private Function HeadingLevelOf(styleId As String) As Integer
        For n As Integer = 1 To 9
            ' An empty style id never matches. The lowest level whose list contains the id wins.
            If styleId <> "" AndAlso ParaStyleID(n).Contains("|" & styleId & "|") Then Return n
        Next
        Return 0
    End Function

    ''' <summary>
    ''' The level (from ParaStyleID) of a heading style that pandoc takes for a plain paragraph:
    ''' neither it nor a style it is based on is named "heading N". 0 for any other style.
    ''' </summary>
    Private Function HeadingLevelPandocMisses(main As MainDocumentPart, styleId As String) As Integer
        Dim level As Integer = HeadingLevelOf(styleId)
        If level = 0 Then Return 0
        Dim id As String = styleId
        ' The walk follows the basedOn chain for at most 10 styles, which also ends loops in a
        ' circular chain. For example, "MyHead" based on a style named "heading 1" returns 0,
        ' because pandoc already sees it as a heading.
        For depth As Integer = 1 To 10
            Dim style As Style = main.StyleDefinitionsPart.Styles.Elements(Of Style).FirstOrDefault(Function(s) s.StyleId = id)
            If style Is Nothing Then Exit For
            ' Only names that are exactly "heading" plus one digit from 1 to 9 count, in any case,
            ' such as "Heading 2" or "heading 9".
            If style.StyleName IsNot Nothing AndAlso System.Text.RegularExpressions.Regex.IsMatch(style.StyleName.Val.Value, "^heading [1-9]$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then Return 0
            If style.BasedOn Is Nothing Then Exit For
            id = style.BasedOn.Val.Value
        Next
        Return level
    End Function

    ''' <summary>
    ''' A copy that cannot be opened for a malformed hyperlink address gets each malformed address
    ''' replaced (FixInvalidUri with FixUri), so that it converts.
    ''' </summary>
    Private Sub FixMalformedHyperlinks()
        Try
            ' The test open only looks for a malformed address, thrown directly or as the inner
            ' exception. Any other exception passes to the caller's Try.
            Using WordprocessingDocument.Open(Input, False)
            End Using
        Catch ex As Exception When TypeOf ex Is UriFormatException OrElse TypeOf ex.InnerException Is UriFormatException
            VerboseMessage(My.Resources.Resources.MalformedHyperlink)
            ' The repair rewrites the copy in place through a read-write stream, so the open that
            ' follows in ConvertFromWord sees the replaced addresses.
            Using fs As New FileStream(Input, FileMode.Open, FileAccess.ReadWrite)
                FixInvalidUri(fs, Function(brokenUri) FixUri(brokenUri))
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Each embedded object packaging an .mp3, .m4a or .mp4 file has the file extracted into
    ''' TempSpace and gives way to the @@@media@@@file name@@@ marker that the post-processors
    ''' turn into audio or video.
    ''' </summary>
    Private Sub MarkEmbeddedMedia(mainPart As MainDocumentPart)
        ' The snapshot is needed because each match replaces elements in the body during the loop.
        For Each ole As DocumentFormat.OpenXml.Vml.Office.OleObject In mainPart.Document.Body.Descendants(Of DocumentFormat.OpenXml.Vml.Office.OleObject).ToList
            Dim packaged As Tuple(Of String, Byte()) = ReadPackagedFile(mainPart, ole.Id)
            ' Objects that are not packaged files are skipped, as are files with other extensions.
            ' The extension test is case-insensitive, so ".MP4" also counts.
            If packaged Is Nothing OrElse Not {".mp3", ".m4a", ".mp4"}.Contains(Path.GetExtension(packaged.Item1).ToLower) Then Continue For
            ' The media file is written into TempSpace under its label, so two objects with the
            ' same file name end up in a single file.
            File.WriteAllBytes(TempSpace & "\" & packaged.Item1, packaged.Item2)
            ' The element that contains the OLE object is replaced, inside its own parent, by the
            ' bare marker text.
            ole.Parent.Parent.ReplaceChild(New Text("@@@media@@@" & packaged.Item1 & "@@@"), ole.Parent)
            VerboseMessage(My.Resources.Resources.ExtractedMedia & " " & packaged.Item1)
        Next
    End Sub

    ''' <summary>
    ''' The name and the bytes of the file that an embedded object packages. The Ole10Native
    ''' stream of the object's compound file holds its size, flags, the label (the file name), the
    ''' source path, reserved and type, the temporary path after its length, and the data after
    ''' its length. Nothing for an object that packages no file.
    ''' </summary>
    Private Function ReadPackagedFile(mainPart As MainDocumentPart, id As String) As Tuple(Of String, Byte())
        Try
            Dim data As New MemoryStream
            ' The embedded part is copied into memory, so the compound-file reader works on its
            ' own seekable stream.
            Using partStream As Stream = mainPart.GetPartById(id).GetStream(FileMode.Open, FileAccess.Read)
                partStream.CopyTo(data)
            End Using
            Using cf As OpenMcdf.RootStorage = OpenMcdf.RootStorage.Open(data, OpenMcdf.StorageModeFlags.None)
                Dim native As OpenMcdf.CfbStream = Nothing
                ' The packaged data sits in a stream whose name starts with the control character
                ' 1. An object without that stream does not package a file.
                If Not cf.TryOpenStream(ChrW(1) & "Ole10Native", native) Then Return Nothing
                Dim nativeData As New MemoryStream
                Using native
                    native.CopyTo(nativeData)
                End Using
                Dim bytes As Byte() = nativeData.ToArray
                ' The label starts at byte 6 and ends at the next zero byte. Path.GetFileName
                ' keeps only the file name, in case the label holds a path.
                Dim labelEnd As Integer = Array.IndexOf(bytes, CByte(0), 6)
                Dim label As String = Path.GetFileName(System.Text.Encoding.Default.GetString(bytes, 6, labelEnd - 6))
                ' The search skips the source path up to its zero terminator. The added offset
                ' moves past the bytes before the temporary path's length.
                Dim pos As Integer = Array.IndexOf(bytes, CByte(0), labelEnd + 1) + 5
                ' This steps over the 4-byte length and the temporary path it counts, which leaves
                ' pos on the data's 4-byte length.
                pos += 4 + BitConverter.ToInt32(bytes, pos)
                ' The data is the number of bytes given by that length, taken just after the
                ' length field.
                Return Tuple.Create(label, bytes.Skip(pos + 4).Take(BitConverter.ToInt32(bytes, pos)).ToArray)
            End Using
        Catch ex As Exception
            ' Any failure while reading, including a truncated or unexpected layout, is logged and
            ' treated as an object without a packaged file.
            logger.Debug("Exception thrown when reading an embedded object: " & ex.Message)
            Return Nothing
        End Try
    End Function

End Class
