Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports Ionic.Zip
Imports log4net
Imports log4net.Config
Imports log4net.Appender
Imports System.Reflection
Imports System.Management.Automation

Partial Public Class FrmWordToEPUB
    Inherits Form

    ' 0.9.3 These variables are used to store data from dialog boxes.

    ''' <summary>
    ''' Builds the EPUB 3 metadata as a fragment that ends with &lt;/metadata&gt; but has no opening
    ''' element, so the caller supplies the opening part. Contributor, Subject and A11y summary are
    ''' trimmed directly, and Source is too when pages are marked, so they must not be Nothing.
    ''' </summary>
    Public Function MakePublicationMetadata() As String

        ' 0.9.5 reworked publication metadata as system changed in 2.7

        ' This code generates the EPUB3 metadata.
        Dim publicationMetadata As String = "" 'Will store the publication metadata

        Dim tempStr As String




        'Identifier

        tempStr = SharedCode.ReplaceAmpersandWithSemicolon(EPUBmetadataISBN).Trim()
        If String.IsNullOrEmpty(tempStr) = False Then
            publicationMetadata = publicationMetadata & "<dc:identifier id=""pub-id"">urn:isbn:" & tempStr & "</dc:identifier>"
        End If


        ' Title

        tempStr = SharedCode.ReplaceAmpersandWithPlus(EPUBmetadataSubtitle).Trim()
        If String.IsNullOrEmpty(tempStr) = False Then
            publicationMetadata = publicationMetadata & "<dc:title id=""subtitle"">" & tempStr & "</dc:title> <meta property=""title-type"" refines=""#subtitle"">subtitle</meta>"
        End If


        'Contributor

        ' 0.9.5: replace any & with ; and parse for multiple entries

        If String.IsNullOrEmpty(EPUBmetadataContributor.Trim()) = False Then
            ' This overwrites the public field, so later readers of EPUBmetadataContributor see
            ' the replaced text. Ids count only non-empty entries: "A;;B" gives dccontributor1 and
            ' dccontributor2.
            EPUBmetadataContributor = SharedCode.ReplaceAmpersandWithSemicolon(EPUBmetadataContributor)
            Dim splitContributor() As String = EPUBmetadataContributor.Split(";"c)
            Dim splitCont As String
            Dim contCount As Integer = 1
            For Each splitCont In splitContributor
                If Trim(splitCont) <> "" Then
                    publicationMetadata = publicationMetadata & "<dc:contributor id=""dccontributor" & contCount & """>" & splitCont & "</dc:contributor>"
                    contCount += 1 ' 0.9.5
                End If
            Next splitCont
        End If

        'Source

        ' 0.9.3 An accurate publication source can only be provided if we're making page breaks
        ' and I made a page break code.

        If GeneratePageNumbersFrom <> "NoPageNumbers" And PagesMarked = True Then  ' 0.9.6 changed chkGeneratePageBreaks.Checked to GeneratePageNumbersFrom <> "NoPageNumbers"
            Dim tempSource As String
            If EPUBmetadataSource.Trim IsNot "" Then
                tempSource = SharedCode.ReplaceAmpersandWithPlus(EPUBmetadataSource)
            Else
                tempSource = SharedCode.ReplaceAmpersandWithPlus("Pagination source: Word document- " & EPUBmetadataTitle & ". " & EPUBmetadataCreator & ". " & EPUBmetadataDate & ".")
            End If
            publicationMetadata = publicationMetadata & "<dc:source id = ""src-id"" >" & tempSource & "</dc:source>"
            ' source-of and the date below refine src-id, so the ids must stay in step with the
            ' source element.
            publicationMetadata = publicationMetadata & "<meta property=""source-of"" refines=""#src-id"">pagination</meta>"
            If EPUBmetadataSourceDate <> "" Then
                publicationMetadata = publicationMetadata & "<meta property=""dcterms:created"" refines=""#src-id"">" & EPUBmetadataSourceDate & "</meta>"
            End If
        End If


        'Publisher

        tempStr = SharedCode.ReplaceAmpersandWithPlus(EPUBmetadataPublisher).Trim()
        If String.IsNullOrEmpty(tempStr) = False Then
            publicationMetadata = publicationMetadata & "<dc:publisher>" & tempStr & "</dc:publisher>"
        End If


        'Description

        tempStr = SharedCode.ReplaceAmpersandWithPlus(EPUBmetadataDescription).Trim()
        If String.IsNullOrEmpty(tempStr) = False Then
            publicationMetadata = publicationMetadata & "<dc:description>" & tempStr & "</dc:description>"
        End If


        'Subject

        ' 0.9.4: replace any & with ; and parse for multiple entries

        If String.IsNullOrEmpty(EPUBmetadataSubject.Trim()) = False Then
            ' As for contributors, the field is overwritten and ids count only non-empty entries.
            EPUBmetadataSubject = SharedCode.ReplaceAmpersandWithSemicolon(EPUBmetadataSubject)
            Dim splitSubject() As String = EPUBmetadataSubject.Split(";"c)
            Dim splitSub As String
            Dim subCount As Integer = 1
            For Each splitSub In splitSubject
                If Trim(splitSub) <> "" Then
                    publicationMetadata = publicationMetadata & "<dc:subject id=""dcsubject" & subCount & """>" & splitSub & "</dc:subject>"
                    subCount += 1 ' 0.9.5
                End If
            Next splitSub
        End If


        'Rights

        tempStr = SharedCode.ReplaceAmpersandWithPlus(EPUBmetadataRights).Trim()
        If String.IsNullOrEmpty(tempStr) = False Then
            publicationMetadata = publicationMetadata & "<dc:rights>" & tempStr & "</dc:rights>"
        End If


        'LanguageCode is approached differently.

        ' A11y metadata
        If String.IsNullOrEmpty(EPUBmetadataA11ySummary.Trim) = False Then
            publicationMetadata &= "  <meta property=""schema:accessibilitySummary"">" & SharedCode.ReplaceAmpersandWithPlus(EPUBmetadataA11ySummary) & "</meta>" & vbCrLf
        End If

        publicationMetadata &= "    <meta property=""schema:accessMode"">textual</meta>" & vbCrLf
        ' Any image, including decorative ones, or any video makes the content visual. Video or
        ' audio makes it auditory.
        If altImageCount + decImageCount + missingAltImageCount + embeddedVideoCount > 0 Then
            publicationMetadata &= "    <meta property=""schema:accessMode"">visual</meta>" & vbCrLf
        End If
        If embeddedVideoCount + embeddedAudioCount <> 0 Then
            publicationMetadata &= "    <meta property=""schema:accessMode"">auditory</meta>" & vbCrLf
        End If

        ' textual is always sufficient. visual is added when some image lacks alt text or there is
        ' video, and auditory when there is video or audio. Example: 3 alt images and 1 missing
        ' alt text with no media gives "textual,visual".
        publicationMetadata &= "    <meta property=""schema:accessModeSufficient"">textual"

        If missingAltImageCount + embeddedVideoCount > 0 Then
            publicationMetadata &= ",visual"
        End If

        If embeddedVideoCount + embeddedAudioCount <> 0 Then
            publicationMetadata &= ",auditory"
        End If
        publicationMetadata &= "</meta>" & vbCrLf

        publicationMetadata &= "    <meta property=""schema:accessibilityFeature"">structuralNavigation</meta>" & vbCrLf
        publicationMetadata &= "    <meta property=""schema:accessibilityFeature"">displayTransformability</meta>" & vbCrLf
        publicationMetadata &= "    <meta property=""schema:accessibilityFeature"">readingOrder</meta>" & vbCrLf
        publicationMetadata &= "    <meta property=""schema:accessibilityFeature"">tableOfContents</meta>" & vbCrLf
        publicationMetadata &= "    <meta property=""schema:accessibilityFeature"">unlocked</meta>" & vbCrLf

        ' This must match the condition used for the source element above, so printPageNumbers is
        ' declared only when a pagination source is written.
        If GeneratePageNumbersFrom <> "NoPageNumbers" And PagesMarked = True Then ' 0.0.6
            publicationMetadata &= "    <meta property=""schema:accessibilityFeature"">printPageNumbers</meta>" & vbCrLf
        End If

        ' Math is declared only for these two styles. Any other EPUBMathStyle adds no math
        ' feature.
        If mathDetected = True Then
            Select Case EPUBMathStyle
                Case "MathML"
                    publicationMetadata &= "    <meta property= ""schema:accessibilityFeature"">MathML</meta>" & vbCrLf
                Case "ImageWithAlt"
                    publicationMetadata &= "    <meta property= ""schema:accessibilityFeature"">latex</meta>" & vbCrLf
            End Select
        End If

        ' alt text
        ' This will be detected if there are alt images and no missing alt images.
        ' However it will not deal with missing alt text on these images, or non-MathJax equations with alt-text and so on.
        If altImageCount > 0 And missingAltImageCount = 0 Then
            publicationMetadata &= "    <meta property=""schema:accessibilityFeature"">alternativeText</meta>" & vbCrLf
        End If

        ' Ruby annotations
        If rubyAnnotationsPresent = True Then
            publicationMetadata &= "    <meta property=""schema:accessibilityFeature"">rubyAnnotations</meta>" & vbCrLf
        End If

        ' accessibility hazards
        If embeddedVideoCount = 0 And embeddedAudioCount = 0 Then
            ' With no media the hazard is none. Audio alone rules out flashing and motion
            ' simulation. Any video gives unknown.
            publicationMetadata &= "    <meta property=""schema:accessibilityHazard"">none</meta>" & vbCrLf
        ElseIf embeddedVideoCount = 0 And embeddedAudioCount > 0 Then
            publicationMetadata &= "    <meta property= ""schema:accessibilityHazard"">noFlashingHazard</meta>" & vbCrLf
            publicationMetadata &= "    <meta property= ""schema:accessibilityHazard"">noMotionSimulationHazard</meta>" & vbCrLf
        Else
            publicationMetadata &= "    <meta property= ""schema:accessibilityHazard"">unknown</meta>" & vbCrLf
        End If


        ' End of publication metadata generation
        publicationMetadata = publicationMetadata & "</metadata>"

        Return publicationMetadata

    End Function
    ''' <summary>
    ''' Runs pandoc to build WordToEPUB.epub in TempSpace. It returns 1 when the timeout passed with
    ''' pandoc still responding and 2 when pandoc was killed after the timeout; otherwise it returns
    ''' pandoc's nonzero exit code. A missing CSS, cover or metadata file is logged and that option
    ''' is left out instead of stopping the run.
    ''' </summary>
    Public Function MakeEPUB() As Integer
        'Runs the Pandoc exe to make an eBook.
        'Uses the values specified in the Preferences

        ' 0.9.5 change of conversion method prior to using styleMode

        Dim exitValue As Integer

        Dim args As String = "-f docx -t epub "
        If TOC = True Then
            args = args & "--table-of-contents "
        End If
        ' TOCDepth is added even without --table-of-contents and goes in unquoted, so it must be a
        ' bare number.
        args = args & "--toc-depth=" & TOCDepth & " "

        ' 0.9.2 moved so only appied as css if CSS mode selected
        If styleMode = StyleModeEnum.CSSMode Then
            If File.Exists(EPUBCSS) = True Then
                args = args & "--css """ & EPUBCSS & """ "
            Else
                logger.Debug("Specified CSS file Not found")
            End If
        Else

            ' In the non-CSS modes the bundled template is copied to TempSpace, then customised
            ' below and written back over that copy.
            SharedCode.CopyFileToTemp(Application.StartupPath & "\CSS\wordtoepub.css", TempSpace)
            ' 0.9.5 moved references to wordtotoepub.css so that css will be verified (otherwise stile will display message and proceed without css)
            If Not File.Exists(TempSpace & "\wordtoepub.css") Then
                logger.Debug("Base CSS file Not available")
            Else

                args = args & "--css """ & TempSpace & "\wordtoepub.css"" "
                ' EPUBCSS now points to the TempSpace copy, and MakeHTML later reads this field.
                EPUBCSS = TempSpace & "\wordtoepub.css" '5.0.5 points to new file

                'prepare font command for CSS

                Dim fontCommand As String
                Dim fontcss As String


                ' EPUBFont must not be Nothing at this point, since ToLower is called on it.
                If EPUBFont.ToLower = "none" Then
                    fontCommand = ""
                    fontcss = ""
                Else
                    fontCommand = "@font-face {" & vbLf
                    fontCommand &= "font-family:  " & EPUBFont & ";" & vbLf
                    fontCommand &= "font-style: normal;" & vbLf
                    fontCommand &= "font-weight: normal;" & vbLf
                    ' The url is relative to the stylesheet inside the EPUB, and the file names
                    ' must match the embedded files. For a font named Luciole this is
                    ' ../fonts/Luciole-Regular.woff.
                    fontCommand &= "src: url(" & ControlChars.Quote & "../fonts/" & EPUBFont & "-Regular.woff" & ControlChars.Quote & ");" & vbLf
                    fontCommand &= "}" & vbLf & vbLf

                    fontCommand &= "@font-face {" & vbLf
                    fontCommand &= "font-family: " & EPUBFont & ";" & vbLf
                    fontCommand &= "font-style: italic;" & vbLf
                    fontCommand &= "font-weight: normal;" & vbLf
                    fontCommand &= "src: url(" & ControlChars.Quote & "../fonts/" & EPUBFont & "-Italic.woff" & ControlChars.Quote & ");" & vbLf
                    fontCommand &= "}" & vbLf & vbLf

                    fontCommand &= "@font-face {" & vbLf
                    fontCommand &= "font-family: " & EPUBFont & ";" & vbLf
                    fontCommand &= "font-style: normal;" & vbLf
                    fontCommand &= "font-weight: bold;" & vbLf
                    fontCommand &= "src: url(" & ControlChars.Quote & "../fonts/" & EPUBFont & "-Bold.woff" & ControlChars.Quote & ");" & vbLf
                    fontCommand &= "}" & vbLf & vbLf

                    fontCommand &= "@font-face {" & vbLf
                    fontCommand &= "font-family: " & EPUBFont & ";" & vbLf
                    fontCommand &= "font-style: italic;" & vbLf
                    fontCommand &= "font-weight: bold;" & vbLf
                    fontCommand &= "src: url(" & ControlChars.Quote & "../fonts/" & EPUBFont & "-BoldItalic.woff" & ControlChars.Quote & ");" & vbLf
                    fontCommand &= "}"

                    fontcss = "font-family: " & EPUBFont & ";"
                End If

                ' and implement

                Dim css As String
                ' The template is read again from the startup folder, not from the TempSpace copy,
                ' so every placeholder below is still present.
                css = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\CSS\wordtoepub.css")
                ' Each Replace matches exact template text. If the template changes, a placeholder
                ' that no longer matches is left as is with no error.
                css = css.Replace("/* @fontface code goes here */", fontCommand)
                css = css.Replace("/* font-family code goes here */", fontcss)


                ' 0.9.5
                Select Case TextJustification

                    Case JustificationEnum.Justified
                        css = css.Replace("/* text-align code goes here */", "text-align: justify;")
                    Case JustificationEnum.Left
                        css = css.Replace("/* text-align code goes here */", "text-align: left;")
                    Case JustificationEnum.Right
                        css = css.Replace("/* text-align code goes here */", "text-align: right;")
                    Case JustificationEnum.Null
                        css = css.Replace("/* text-align code goes here */", "")
                End Select

                If IndentFirstLine Then
                    css = css.Replace("text-indent: 0em; /* optionally could indent first line of p */", "text-indent: 1em;")
                Else
                    css = css.Replace("text-indent: 0em; /* optionally could indent first line of p */", "text-indent: 0em;")
                End If


                ' 0.9.3

                Select Case TableStyle
                    Case TableStyleEnum.GridStyle
                        css = css.Replace("border-bottom: 0.0625em solid currentColor;", "border: 0.0625em solid currentColor;")
                End Select

                ' False overwrites the copied template, so the file passed with --css holds the
                ' customised rules.
                My.Computer.FileSystem.WriteAllText(TempSpace & "\wordtoepub.css", css, False)


                If EPUBFont = Nothing Then
                    EPUBFont = "None"
                End If

                ' 0.9.6 Embed fonts into publication

                Select Case EPUBFont.ToLower

                    Case = "none"
                        ' ok if font was none do nothing
                        Exit Select

                        ' for each of the 5 fonts, if font selected is in list embed appropriate collection of font files
                    Case "aphont"
                        ' Only these five names embed font files. pandoc expands the wildcard, so
                        ' every matching .woff in the Fonts folder is added.
                        args &= "--epub-embed-font=""" & Application.StartupPath & "\Fonts\APHont-*.woff"" "

                    Case "atkinsonhyperlegible"
                        args &= "--epub-embed-font=""" & Application.StartupPath & "\Fonts\AtkinsonHyperlegible-*.woff"" "

                    Case "delicious"
                        args &= "--epub-embed-font=""" & Application.StartupPath & "\Fonts\Delicious-*.woff"" "

                    Case "luciole"
                        args &= "--epub-embed-font=""" & Application.StartupPath & "\Fonts\Luciole-*.woff"" "

                    Case "opendyslexic"
                        args &= "--epub-embed-font=""" & Application.StartupPath & "\Fonts\OpenDyslexic-*.woff"" "

                End Select

            End If

        End If


        ' Chapter level determines how high level headings (1,2, or 3) are split into chapters.
        args = args & "--epub-chapter-level=" & EPUBHTMLSplit & " "

        'Get the cover image and modify the command line
        If CoverImage = True And EPUBCoverImage <> "" Then
            Dim CoverImageModified As String
            ' The cover is always given to pandoc as cover plus the original extension in
            ' TempSpace; for example photo.png becomes cover.png.
            CoverImageModified = TempSpace & "\cover" & Path.GetExtension(EPUBCoverImage)

            ' This is a plain string comparison, so a different letter case or a trailing
            ' separator counts as another folder and takes the copy path.
            If Path.GetDirectoryName(EPUBCoverImage) <> TempSpace Then
                ' the image is probably in the same folder as the source document
                ' copy it to temp and then rename
                If SharedCode.AllClear(CoverImageModified) Then
                    My.Computer.FileSystem.CopyFile(EPUBCoverImage, CoverImageModified, True)
                End If
            Else
                If Path.GetFileNameWithoutExtension(EPUBCoverImage) = "cover" Then
                    ' Put a test in case the image is in temp space and called cover.jpg,cover.png or cover.jpeg
                    '  if it is in temp but called eg MyCoverImage.png, we have to copy it to the cover image file

                Else
                    ' The image is in Temp space but called something else eg MyCoverImage.jpg
                    ' This must be corrected because coverImageModified might represent the same (correct) file 
                    ' in which case one copy of the image would be even better.
                    ' But if coverImageModified was not there we have to copy to it. Also the file we found may not be the same as the original
                    If SharedCode.AllClear(CoverImageModified) Then
                        If File.Exists(EPUBCoverImage) Then
                            ' Renaming within TempSpace produces exactly CoverImageModified, so
                            ' the existence check below finds it.
                            My.Computer.FileSystem.RenameFile(EPUBCoverImage, "cover" & Path.GetExtension(EPUBCoverImage))
                            logger.Debug("Renamed cover image file " & EPUBCoverImage & " to " & "cover" & Path.GetExtension(EPUBCoverImage))
                        End If
                    End If
                End If
            End If

            ' The option is added only if the expected file exists, so a failed copy or rename
            ' just leaves the cover out.
            If File.Exists(CoverImageModified) Then
                logger.Debug("The cover file is there: " & CoverImageModified)
                args = args & "--epub-cover-image=" & """" & CoverImageModified & """" & " "
            Else
                logger.Debug("Cover image file not available: " & CoverImageModified)
            End If

        End If
        ' Unlike the metadata, the math option is passed whether or not math was detected.
        If EPUBMathStyle = "MathML" Then
            args &= "--mathml "
        ElseIf EPUBMathStyle = "ImageWithAlt" Then
            args &= "--webtex "
        End If

        If File.Exists(MetaFilename) = True Then
            args = args & "--epub-metadata=" & """" & MetaFilename & """" & " "
            ' A chosen title takes the place of the document's own, so the title page and toc.ncx carry it; an empty one leaves the document's own
            If EPUBmetadataTitle <> "" Then args = args & "--metadata title=" & """" & ReplaceAmpersandWithPlus(EPUBmetadataTitle).Replace("""", "\""") & """" & " "
            ' The chosen authors go to the title page as template variables: the metadata file alone gives their dc:creator
            For Each author As String In EPUBmetadataCreator.Split(";"c).Where(Function(a) a.Trim <> "")
                args = args & "-V author=" & """" & author.Trim.Replace("""", "\""") & """" & " "
            Next
        Else
            logger.Debug("Metadata file is missing: " & MetaFilename)
        End If

        ' Options go before the input path. The output is always WordToEPUB.epub in TempSpace,
        ' which the check after the run looks for.
        args = args & """" & Input & """" & " "
        args = args & "-o " & """" & TempSpace & "\WordToEPUB.epub" & """" & " "

        ' TOC-title applies only if TOC is checked
        If TOC = True And TOCTitle <> "" Then
            ' Embedded quotes are escaped for the command line: the title Say "Hi" is passed as
            ' "Say \"Hi\"".
            args = args & "-M toc-title:" & """" & TOCTitle.Replace("""", "\""") & """" & " "
        End If

        logger.Debug("Pandoc arguments are : " & args)

        Try
            'Timing test
            Dim TimingWatch As New System.Diagnostics.Stopwatch
            TimingWatch.Start()

            Using p As New Process
                p.StartInfo.FileName = System.Windows.Forms.Application.StartupPath & "\pandoc.exe"
                ' --verbose is added only to the process arguments, not to args, so the command
                ' line in the log and on the clipboard does not show it.
                p.StartInfo.Arguments = "--verbose " & args
                p.StartInfo.UseShellExecute = False
                p.StartInfo.RedirectStandardOutput = True
                p.StartInfo.RedirectStandardError = True
                p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                p.StartInfo.CreateNoWindow = True

                'timeout values
                Dim exitProcessCriteriaInMilliSeconds As Integer = 1000 'milliseconds to wait for process to exit
                Dim timeOutLoop As Integer


                'Begin main process
                logger.Debug("Start process")
                p.Start()
                ' Standard error is read while pandoc runs: a pipe left full would stop it.
                Dim errorReading = p.StandardError.ReadToEndAsync()
                logger.Debug("Process started")
                ' If pandoc finished before this check, the wait loop is skipped and timeOutLoop
                ' stays 0 in the log below.
                If p.HasExited = True Then
                    'process had already exited
                    logger.Debug("The process exited already")
                Else
                    'process is running

                    'workaround - some word files with no styled content the pandoc process exit prior to handle being recognized 
                    'and therefore HasExited is not set to True thus pandoc never completes
                    'instead HasExited is expected to be set true when handle exits
                    'have found instance where exitcode 4 was not set until this timer final exit was done but handle was still set to active
                    logger.Debug("Initial wait starting for ms: " & exitProcessCriteriaInMilliSeconds)
                    p.WaitForExit(exitProcessCriteriaInMilliSeconds) 'version 0.8.1 amendment to improve EPUB creation time (and reduce need for time out)
                    'determine if still running or not in first loop
                    logger.Debug("Start timeout loop")
                    timeOutLoop = 1
                    logger.Debug("Entering loop with timeOutLoop as " & timeOutLoop & " and p.HasExited as " & p.HasExited)
                    ' The loop polls once a second for at most 3500 passes, so with the first
                    ' one-second wait pandoc gets about 3501 seconds, roughly 58 minutes 21
                    ' seconds, before it is treated as timed out. Elapsed.Minutes is only the
                    ' minutes part, which stays below 60 within this limit.
                    While timeOutLoop <= 3500 And p.HasExited = False
                        logger.Debug("In loop with timeOutLoop count as " & timeOutLoop)
                        ' timeOutLoop counts roughly seconds, so Mod 60 reports about once a
                        ' minute, at passes 60, 120, 180 and so on.
                        If timeOutLoop Mod 60 = 0 Then
                            'Give time feedback every minute
                            SharedCode.VerboseMessage(CStr(TimingWatch.Elapsed.Minutes) & "m " & CStr(TimingWatch.Elapsed.Seconds) & "s ")
                        End If
                        If My.Settings.VerboseMessages = True Then
                            SharedCode.AddToMessage(".")
                        End If
                        p.WaitForExit(exitProcessCriteriaInMilliSeconds)
                        timeOutLoop += 1
                    End While
                    'exit loop either because  process completed or tiemout expired
                End If


                TimingWatch.Stop()
                logger.Debug("timeOutLoop is " & timeOutLoop)
                logger.Debug(CStr(TimingWatch.Elapsed.Minutes) & "m " & CStr(TimingWatch.Elapsed.Seconds) & "s ")

                'did the process end?
                If p.HasExited = False Then
                    'process is still running so kill it
                    'using windows 10 version of EXE had pandoc complete in 7 out of 8 cases with kill command
                    'however in one case pandoc used a large amount of memory>800M for 1 min and then appeared to freeze
                    'this suggests a need to provide user a choice to kill or allow a prolonged final wait

                    If p.Responding = True Then
                        ' Return value 1 means the timeout passed while Responding was true.
                        ' pandoc is asked to close its main window rather than being killed, so it
                        ' may still be running after this returns.
                        p.CloseMainWindow() 'used method like this in version 0.7.7 to address Microsoft Visual C++ Runtime warning iassociated with killm
                        p.Dispose()
                        exitValue = 1
                        'inform user of possibility that pandoc is still working
                        SharedCode.VerboseMessage(My.Resources.Resources.TimeoutButPandocStillResponding) 'version 0.8.1 clarify infomation to user
                        MakeEPUB = exitValue
                        Exit Function
                    Else
                        'pandoc is not responsive
                        p.Kill() 'kill is required when responsive is false
                        ' Return value 2 means the timed-out process was not responding and was
                        ' killed.
                        exitValue = 2
                        'inform user of kill possibility to avoid open ended letting pandoc run possibly indefinitely
                        SharedCode.VerboseMessage(My.Resources.Resources.TimeoutAndPandocNotResponding) 'version 0.8.1 clarify infomation to user
                        MakeEPUB = exitValue
                        Exit Function
                    End If
                End If

                Dim pandocCompletionMessage As String
                ' With --verbose standard error holds the pandoc log, which goes to the debug log.
                Using responseStream As StreamReader = p.StandardError
                    pandocCompletionMessage = errorReading.Result
                End Using

                logger.Debug("Messages from Pandoc: " & pandocCompletionMessage)

                ' A nonzero pandoc exit code is passed back as the return value, after the
                ' diagnostics are shown, logged and copied to the clipboard.
                If p.ExitCode <> 0 Then
                    Dim errorMessage As String = String.Format("Debugging message- pandoc exit code was {0}", p.ExitCode) & vbLf & p.StartInfo.FileName & " " & args & vbCrLf & pandocCompletionMessage
                    ' Clipboard.SetText needs an STA thread. If it throws, the catch below logs
                    ' only the exception message.
                    Clipboard.SetText(errorMessage)
                    SharedCode.VerboseMessage(errorMessage & vbCrLf & vbCrLf & "For your convenience this message has been copied to the clipboard") ' 0.9.5
                    logger.Debug(errorMessage & vbCrLf & vbCrLf & "For your convenience this message has been copied to the clipboard")
                    exitValue = p.ExitCode
                ElseIf Not File.Exists(TempSpace & "\WordToEPUB.epub") Then
                    MsgBox(String.Format("Debugging message- pandoc exit code was 0 but the file was not created - {0}{1}{2}", ControlChars.Quote, Output, ControlChars.Quote))
                Else
                    logger.Debug("Pandoc completed with exit code 0 and the EPUB file is there")
                    exitValue = 0

                End If
                p.Dispose()
            End Using
        Catch ex As Exception

            logger.Debug("Exception thrown in makeepub: " & ex.Message)
            exitValue = -1

        End Try

        Return exitValue

    End Function

    'This module exports the input file to HTML.

    Public Function MakeHTML(HTMLfolder As String) As Integer

        ' 0.9.5 change of conversion method prior to using styleMode

        ' 0.9.2 split to separate file

        Dim exitValue As Integer

        ' Exports Input to WordToHTML.html in HTMLfolder with pandoc, with the same timeout return
        ' values as MakeEPUB. A failure to create the folder is only logged and shows up later as
        ' a pandoc error.
        Try
            My.Computer.FileSystem.CreateDirectory(HTMLfolder)
        Catch ex As Exception
            logger.Debug("When creating folder for HTML : " & ex.Message)
        End Try

        ' Create HTML, unwrapped like the EPUB: PostProcessHTML reads the markers line by line
        Dim args As String = "-f docx -t html --wrap=none "

        ' Insert a table of contents
        If My.Settings.HTMLTOC = True Then
            args = args & "--table-of-contents --toc-depth=" & TOCDepth & " "
        End If


        If styleMode = StyleModeEnum.CSSMode Then
            ' Only the file name of EPUBCSS is kept, behind the relative folder CSS\. The
            ' stylesheet itself is not copied here.
            args = args & "--css " & """" & "CSS\" & Path.GetFileName(EPUBCSS) & """" & " "
        Else
            SharedCode.CopyFileToTemp(Application.StartupPath & "\CSS\wordtoepub.css", TempSpace)
            ' This reassigns EPUBCSS to the TempSpace copy, so later readers of the field get that
            ' path.
            EPUBCSS = TempSpace & "\wordtoepub.css"
            args = args & "--css " & """" & EPUBCSS & """" & " "

            'prepare font command for CSS

            Dim fontCommand As String
            Dim fontcss As String
            If EPUBFont.ToLower = "none" Then
                fontCommand = ""
                fontcss = ""
            Else

                ' If there was no font file name we are doing a self contained publication
                ' so there will be a styles folder in the same place as the exported HTML file
                fontCommand = "@font-face {" & vbLf
                fontCommand &= "font-family: " & EPUBFont & ";" & vbLf
                fontCommand &= "font-style: normal;" & vbLf
                fontCommand &= "font-weight: normal;" & vbLf
                fontCommand &= "src: url(" & ControlChars.Quote & "../Fonts/" & EPUBFont & "-Regular.woff" & ControlChars.Quote & ");" & vbLf
                fontCommand &= "}" & vbLf & vbLf

                fontCommand &= "@font-face {" & vbLf
                fontCommand &= "font-family: " & EPUBFont & ";" & vbLf
                fontCommand &= "font-style: italic;" & vbLf
                fontCommand &= "font-weight: normal;" & vbLf
                fontCommand &= "src: url(" & ControlChars.Quote & "../Fonts/" & EPUBFont & "-Italic.woff" & ControlChars.Quote & ");" & vbLf
                fontCommand &= "}" & vbLf & vbLf

                fontCommand &= "@font-face {" & vbLf
                fontCommand &= "font-family: " & EPUBFont & ";" & vbLf
                fontCommand &= "font-style: normal;" & vbLf
                fontCommand &= "font-weight: bold;" & vbLf
                fontCommand &= "src: url(" & ControlChars.Quote & "../Fonts/" & EPUBFont & "-Bold.woff" & ControlChars.Quote & ");" & vbLf
                fontCommand &= "}" & vbLf & vbLf

                fontCommand &= "@font-face {" & vbLf
                fontCommand &= "font-family: " & EPUBFont & ";" & vbLf
                fontCommand &= "font-style: italic;" & vbLf
                fontCommand &= "font-weight: bold;" & vbLf
                fontCommand &= "src: url(" & ControlChars.Quote & "../Fonts/" & EPUBFont & "-BoldItalic.woff" & ControlChars.Quote & ");" & vbLf
                fontCommand &= "}"

                fontcss = "font-family: " & EPUBFont & ";"
            End If


            ' and implement

            Dim css As String
            css = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\CSS\wordtoepub.css")
            css = css.Replace("/* @fontface code goes here */", fontCommand)
            css = css.Replace("/* font-family code goes here */", fontcss)

            ' 0.9.5
            Select Case TextJustification

                Case JustificationEnum.Justified
                    css = css.Replace("/* text-align code goes here */", "text-align: justify;")
                Case JustificationEnum.Left
                    css = css.Replace("/* text-align code goes here */", "text-align: left;")
                Case JustificationEnum.Right
                    css = css.Replace("/* text-align code goes here */", "text-align: right;")
                Case JustificationEnum.Null
                    css = css.Replace("/* text-align code goes here */", "")
            End Select

            If IndentFirstLine = True Then
                css = css.Replace("text-indent: 0em; /* optionally could indent first line of p */", "text-indent: 1em;")
            Else
                css = css.Replace("text-indent: 0em; /* optionally could indent first line of p */", "text-indent: 0em;")
            End If


            ' 0.9.3

            Select Case TableStyle
                Case TableStyleEnum.GridStyle
                    css = css.Replace("border-bottom: 0.0625em solid currentColor;", "border: 0.0625em solid currentColor;")
            End Select


            My.Computer.FileSystem.WriteAllText(TempSpace & "\wordtoepub.css", css, False)

        End If

        ' And extract images, if the user wants self-contained publication 0.9.2

        If ConversionChoices.chkSelfContained.Checked = False Or mathDetected = True Then
            logger.Debug("Set pandoc to extract media")
            ' Media is extracted into HTMLfolder itself, next to the HTML file.
            args = args & "--extract-media=""" & HTMLfolder & """ " ' and extract them
        End If

        If EPUBMathStyle = "MathML" And mathDetected = True Then
            args &= "--mathml "
        ElseIf EPUBMathStyle = "ImageWithAlt" Then
            args &= "--webtex "
        End If

        ' Detected math forces media extraction and --standalone even when a self-contained file
        ' was chosen. This condition must stay identical to the one for --extract-media above.
        If ConversionChoices.chkSelfContained.Checked = False Or mathDetected = True Then
            logger.Debug("Set pandoc to make a conventional HTML document")
            args = args & "--standalone "
        Else
            logger.Debug("Set pandoc to make a self contained HTML document")
            args = args & "--self-contained "
        End If



        args = args & """" & Input & """" & " "
        args = args & "-o " & """" & HTMLfolder & "\WordToHTML.html" & """" & " "

        ' TOC-title applies only if TOC is checked
        If TOC = True And TOCTitle <> "" Then
            args = args & "-M toc-title:" & """" & TOCTitle.Replace("""", "\""") & """" & " "
        End If

        ' Provide the language code to the HTML file. At some point
        ' this would be better if it were stored as a property of the Word
        ' document but it's not there (I checked).

        If EPUBmetadataLanguageCode <> "" Then
            ' The language code is not quoted, so it must contain no spaces.
            args = args & "--metadata=lang:" & EPUBmetadataLanguageCode & " "
        End If

        ' and the title

        If EPUBmetadataTitle <> "" Then
            args = args & "--metadata title=" & """" & EPUBmetadataTitle.Replace("""", "\""") & """" & " "
        End If


        logger.Debug("Making HTML, pandoc arguments: " & args)

        Try


            'Timing test
            Dim TimingWatch As New System.Diagnostics.Stopwatch
            TimingWatch.Start()

            Using p As New Process
                p.StartInfo.FileName = System.Windows.Forms.Application.StartupPath & "\pandoc.exe"
                ' Unlike MakeEPUB, standard error is not redirected and --verbose is not added, so
                ' pandoc messages do not reach the log.
                p.StartInfo.Arguments = args
                p.StartInfo.UseShellExecute = False
                p.StartInfo.RedirectStandardOutput = True
                p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                p.StartInfo.CreateNoWindow = True

                'timeout values
                Dim exitProcessCriteriaInMilliSeconds As Integer = 1000 'milliseconds to wait for process to exit
                Dim timeOutLoop As Integer


                'Begin main process
                logger.Debug("Start Pandoc HTML process")
                p.Start()
                logger.Debug("Process started")
                If p.HasExited = True Then
                    'process had already exited
                    logger.Debug("The process exited already")

                Else
                    'process is running

                    'workaround - some word files with no styled content the pandoc process exit prior to handle being recognized 
                    'and therefore HasExited is not set to True thus pandoc never completes
                    'instead HasExited is expected to be set true when handle exits
                    'have found instance where exitcode 4 was not set until this timer final exit was done but handle was still set to active
                    logger.Debug("Initial wait starting for ms: " & exitProcessCriteriaInMilliSeconds)
                    p.WaitForExit(exitProcessCriteriaInMilliSeconds) 'version 0.8.1 amendment to improve EPUB creation time (and reduce need for time out)
                    'determine if still running or not in first loop
                    logger.Debug("Start timeout loop")
                    timeOutLoop = 1
                    logger.Debug("Entering loop with timeOutLoop as " & timeOutLoop & " and p.HasExited as " & p.HasExited)
                    ' Same limit as in MakeEPUB: about 3501 seconds in one-second polls before the
                    ' timeout branch below.
                    While timeOutLoop <= 3500 And p.HasExited = False
                        logger.Debug("In loop with timeOutLoop count as " & timeOutLoop)
                        If timeOutLoop Mod 60 = 0 Then
                            'Give time feedback every minute
                            SharedCode.VerboseMessage(CStr(TimingWatch.Elapsed.Minutes) & "m " & CStr(TimingWatch.Elapsed.Seconds) & "s ")
                        End If
                        If My.Settings.VerboseMessages = True Then
                            SharedCode.AddToMessage(".")
                        End If
                        p.WaitForExit(exitProcessCriteriaInMilliSeconds)
                        timeOutLoop += 1
                    End While
                    'exit loop either because  process completed or tiemout expired
                End If


                TimingWatch.Stop()
                logger.Debug("timeOutLoop is " & timeOutLoop)
                'make the process was completed in a reasonable time
                If p.HasExited = False Then
                    'process is still running so kill it
                    'using windows 10 version of EXE had pandoc complete in 7 out of 8 cases with kill command
                    'however in one case pandoc used a large amount of memory>800M for 1 min and then appeared to freeze
                    'this suggests a need to provide user a choice to kill or allow a prolonged final wait

                    If p.Responding = True Then
                        p.CloseMainWindow() 'used method like this in version 0.7.7 to address Microsoft Visual C++ Runtime warning iassociated with killm
                        p.Dispose()
                        exitValue = 1
                        'inform user of possibility that pandoc is still working
                        SharedCode.VerboseMessage(My.Resources.Resources.TimeoutButPandocStillResponding) 'version 0.8.1 clarify infomation to user
                        MakeHTML = exitValue
                        Exit Function
                    Else
                        'pandoc is not responsive
                        p.Kill() 'kill is required when responsive is false
                        exitValue = 2
                        'inform user of kill possibility to avoid open ended letting pandoc run possibly indefinitely
                        SharedCode.VerboseMessage(My.Resources.Resources.TimeoutAndPandocNotResponding) 'version 0.8.1 clarify infomation to user
                        MakeHTML = exitValue
                        Exit Function
                    End If
                End If

                ' A nonzero exit code is returned as it is, after the command line is shown and
                ' logged.
                If p.ExitCode <> 0 Then

                    SharedCode.VerboseMessage(String.Format("Debugging message- pandoc exit code was {0}", p.ExitCode) & vbLf & p.StartInfo.FileName & " " & args)
                    logger.Debug(String.Format("Debugging message- pandoc exit code was {0}", p.ExitCode) & vbLf & p.StartInfo.FileName & " " & args)
                    exitValue = p.ExitCode ' 0.9.5

                    ' If the HTML file was not created, something went wrong, warn the user.
                ElseIf Not File.Exists(HTMLfolder & "\WordToHTML.html") Then
                    SharedCode.VerboseMessage(String.Format("Debugging message- pandoc exit code was 0 but the HTML file was not created - {0}{1}{2}", ControlChars.Quote, Output, ControlChars.Quote))
                    logger.Debug(String.Format("Debugging message- pandoc exit code was 0 but the HTML file was not created - {0}{1}{2}", ControlChars.Quote, Output, ControlChars.Quote))

                Else
                    logger.Debug("Pandoc completed with exit code 0 and the HTML file is there")
                    exitValue = 0

                End If

                p.Dispose()
            End Using

        Catch ex As Exception
            logger.Debug("When creating HTML with Pandoc: " & ex.Message)
            exitValue = -1
        End Try

        Return exitValue

    End Function

End Class
