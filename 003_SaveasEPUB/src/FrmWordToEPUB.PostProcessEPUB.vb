Imports Ionic.Zip
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class FrmWordToEPUB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rewrites the unpacked EPUB in place and packs it again to Output. Returns 1 when a file
    ''' that has to be replaced cannot be deleted (the cover page or content.opf) and 0
    ''' otherwise. Zipping errors are shown in a message box and still return 0.
    ''' </summary>
    Function PostProcessEPUB() As Integer
        ' process the content of the XHTML files in the unzipped EPUB to format for EPUB conventions
        ' XHTML files are formatted readably with one element per line
        ' the first document has the cover image if used
        ' the Default Image Conversion Type preference from the Save as EPUB tab is applied

        Dim Filelist As String = "|"
        Dim MetadataFile As String = ""
        Dim p, q As Integer
        Dim fileText As String = "empty"
        Dim LandmarksList As String = ""
        Dim epubworkingtext As StringBuilder
        Dim CoverPageDoc As String
        Dim originalOpfText, publicationMetadata As String
        Dim objReader As StreamReader
        Dim ImageInCover As String
        Dim CoverPage As XElement
        Dim PageDirectionText As String = ""
        Dim EmbeddedMediaFileName As String
        Dim EmbeddedMediaFileNameCleaned As String
        Dim EmbeddedMediaTitle As String
        Dim MediaExtension As String
        Dim MediaDestinationPath As String
        Dim EmbeddedMediaStringforManifest As String = ""
        Dim DoneSomethingRequiringUpdateOfManifest As Boolean = False
        Dim splitHeadingLevel As Integer = 0
        Dim ExpandedPath As String = TempSpace & "\EPUBexpanded"

        'remove the directory if it already exists - left lying about rom an earlier execution
        If My.Computer.FileSystem.DirectoryExists(ExpandedPath) Then
            System.IO.Directory.Delete(ExpandedPath, True)
        End If

        Dim CPath As String = TempSpace & "\WordToEPUB.epub"
        ' extract the EPUB back to its expanded form
        Using epubZip As ZipFile = ZipFile.Read(CPath)
            epubZip.ExtractAll(ExpandedPath, ExtractExistingFileAction.OverwriteSilently)
        End Using

        If Directory.Exists(ExpandedPath & "\EPUB\media") Then
            Dim mediaDir As New DirectoryInfo(ExpandedPath & "\EPUB\media")
            ' GetFiles takes a snapshot, so converted files written during the loop are not
            ' visited again.
            Dim mediaFiles = mediaDir.GetFiles
            For Each fil As FileInfo In mediaFiles
                ' images that always need conversion, images converted when all images are to be converted,
                ' and images converted to WebP when that is the default conversion type
                If fil.Extension = ".wmf" Or fil.Extension = ".emf" Or fil.Extension = ".tif" Or fil.Extension = ".tiff" Or fil.Extension = ".bmp" _
                    Or convertAllImages And (fil.Extension = ".png" Or fil.Extension = ".gif") _
                    Or convertAllImages And EPUBDefaultImageConversionType = "WebP" And (fil.Extension = ".png" Or fil.Extension = ".jpg" Or fil.Extension = ".jpeg" Or fil.Extension = ".gif") Then
                    Dim FilePath As String = fil.FullName
                    If EPUBDefaultImageConversionType = "WebP" Then
                        Dim newFilePath As String = System.IO.Path.GetDirectoryName(FilePath) & "\" & System.IO.Path.GetFileNameWithoutExtension(FilePath) & ".webp"
                        ' On a failed conversion the original stays and nothing is marked for
                        ' a manifest update.
                        If ConvertImageToWebP(FilePath, newFilePath) Then
                            System.IO.File.Delete(FilePath)
                            DoneSomethingRequiringUpdateOfManifest = True
                            logger.Debug("Converted image " & FilePath & " to " & newFilePath)
                            ' Only the file named cover changes the cover image extension,
                            ' which the cover page below uses for its img src.
                            If System.IO.Path.GetFileNameWithoutExtension(newFilePath).ToLower = "cover" Then
                                EPUBCoverImage = System.IO.Path.GetFileNameWithoutExtension(EPUBCoverImage) & ".webp"
                            End If
                        End If
                    Else
                        Dim newFilePath As String = System.IO.Path.GetDirectoryName(FilePath) & "\" & System.IO.Path.GetFileNameWithoutExtension(FilePath) & ".jpg"
                        If ConvertImageToJPG(FilePath, newFilePath) Then
                            System.IO.File.Delete(FilePath)
                            DoneSomethingRequiringUpdateOfManifest = True
                            logger.Debug("Converted image " & FilePath & " to " & newFilePath)
                            If System.IO.Path.GetFileNameWithoutExtension(newFilePath).ToLower = "cover" Then
                                EPUBCoverImage = System.IO.Path.GetFileNameWithoutExtension(EPUBCoverImage) & ".jpg"
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '=================================
        '(1) prepare an easy to read cover page first. . We shall later move this to the correct place in the landmarks nav for the EPUB3 conversion. 
        Dim FileToOpen As String = ExpandedPath & "\EPUB\text\cover.xhtml"
        If CoverImageInline Then 'to save lots of difficult conditionals
            If File.Exists(FileToOpen) Then
                CoverPage = XElement.Load(FileToOpen)
                File.Delete(FileToOpen)
                ' If the delete did not take effect, the method stops with 1.
                If File.Exists(FileToOpen) Then
                    Return 1
                Else
                    CoverPageDoc = CoverPage.ToString
                    ImageInCover = "<img src=""../media/cover" & IO.Path.GetExtension(EPUBCoverImage) & """ role=""doc-cover"" alt=""" & EPUBCoverImageAlt & """ />"
                    ' strip off the unwanted header stuff
                    Dim removeheader As New Regex("<svg .*>", RegexOptions.IgnoreCase)
                    CoverPageDoc = removeheader.Replace(CoverPageDoc, "")
                    removeheader = New Regex("</svg>", RegexOptions.IgnoreCase)
                    CoverPageDoc = removeheader.Replace(CoverPageDoc, "")
                    removeheader = New Regex("<image .*/>", RegexOptions.IgnoreCase)
                    CoverPageDoc = removeheader.Replace(CoverPageDoc, ImageInCover)
                    ' adjust CSS reference to refer to the correct CSS
                    CoverPageDoc = Replace(CoverPageDoc, "<link rel=""stylesheet"" type=""text/css"" href=""../styles/stylesheet1.css"" />", String.Concat("<link rel=""stylesheet"" type=""text/css"" href=""../styles/", Path.GetFileName(EPUBCSS), """ />"))

                    'remove epub markers (should not be any)
                    Dim markerRegex As New Regex("{!{.*?}!}", RegexOptions.IgnoreCase)
                    CoverPageDoc = markerRegex.Replace(CoverPageDoc, "")
                    Dim coverWriter As New StreamWriter(FileToOpen)

                    ' final check of formatting of XHTML cover page
                    CoverPageDoc = FormatXML(CoverPageDoc, My.Settings.FormatXHTML, True)

                    logger.Debug("New cover doc: " & vbCrLf & CoverPageDoc)
                    coverWriter.WriteLine(CoverPageDoc)
                    coverWriter.Close()

                End If
            End If
        Else 'remove the cover text file as not needed
            File.Delete(FileToOpen)
            logger.Debug("Cover doc deleted")
        End If


        ' ==========================================================
        '(2) Fix up the text documents to be formatted properly

        Dim nav As String = "" ' to hold the pagelist nav as local string
        Dim opfText As String = ""
        Dim textfiles() As FileInfo
        Dim k As Integer
        Dim rgx As Regex
        Dim Rest As String
        Dim ExtractedNonImageCaption As String
        Dim CaptionStart As Integer
        Dim PreviousPara As Integer
        Dim FirstString As String
        Dim PageNumberReplacementString As String = ""
        Dim pageMarkerPos As Integer
        Dim fixCaption As Boolean = False
        Dim pageMarkerStart As String
        Dim pageMarkerEnd As String
        Dim titleitem As String
        Dim HTMLtitle As String
        Dim lines() As String
        Dim line As String
        Dim aCount As Integer = 1
        Dim asideCount As Integer = 1
        Dim workingstring As String

        epubworkingtext = New StringBuilder()

        ' put a RTL direction attribute on the XHTML tag if required
        If EPUBPageDirection = "rtl" Then PageDirectionText = " dir=""rtl"""

        ' XHTML files are formatted readably with one element per line.
        Dim di As New IO.DirectoryInfo(ExpandedPath & "\EPUB\text") ' current working directory
        textfiles = di.GetFiles("*.xhtml") ' get array with details of files in this directory
        ' In name order, as Windows lists them (ch001, ch002, ...), so the page list follows the document
        Array.Sort(textfiles, Function(a, b) String.CompareOrdinal(a.Name, b.Name))

        For Each XHTMLfile As FileInfo In textfiles ' cycle though XHTML files

            ' The builder is reused for each file.
            epubworkingtext.Clear()
            epubworkingtext.Append(File.ReadAllText(XHTMLfile.FullName))

            ' change pandoc generator meta data
            epubworkingtext.Replace("name=""generator"" content=""pandoc""", "name=""generatedBy"" content=""Northwind WordToEPUB " & ThisVersion _
                                                    & " with Pandoc " & PandocVersion & """")

            ' clean up pandoc reference format
            epubworkingtext.Replace("epub:type=""noteref""", "epub:type=""noteref"" role=""doc-noteref""")
            epubworkingtext.Replace("epub:type=""footnote""", "epub:type=""footnote"" role=""doc-footnote""")

            '========= These things should have been dealt with by the filters
            epubworkingtext.Replace("<h1><br />" & vbLf, "<h1>")
            epubworkingtext.Replace("<h2><br />" & vbLf, "<h2>")
            epubworkingtext.Replace("<h3><br />" & vbLf, "<h3>")
            epubworkingtext.Replace("<h4><br />" & vbLf, "<h4>")
            epubworkingtext.Replace("<h5><br />" & vbLf, "<h5>")
            epubworkingtext.Replace("<h6><br />" & vbLf, "<h6>")

            ' Both forms are removed. The first two also take the line feed so no blank line
            ' is left.
            epubworkingtext.Replace("<blockquote>" & vbLf, "")
            epubworkingtext.Replace("</blockquote>" & vbLf, "")
            epubworkingtext.Replace("<blockquote>", "")
            epubworkingtext.Replace("</blockquote>", "")

            ' Ideally TagHRMarker should be "@hr@" but depends on filters being successfully used.
            ' So as a backstop the patterns yielded by the Pandoc filters are handled
            Dim HRMarker As String = My.Settings.tagHrMarker.Trim
            If HRMarker = "" Then HRMarker = "@hr@"
            ' A marker ending one paragraph followed by a marker starting the next collapses
            ' to one. The pattern for "<p>", the marker and "</p>" must run before the one for
            ' marker and "</p>"; otherwise a lone marker paragraph would become "<p></p><hr
            ' />".
            epubworkingtext.Replace(HRMarker & "</p>" & vbLf & "<p>" & HRMarker, "</p>" & vbLf & "<p>" & HRMarker)
            epubworkingtext.Replace(HRMarker & My.Settings.tagHrMarker, HRMarker)
            epubworkingtext.Replace("</span>" & HRMarker & "</p>", "</span></p>" & vbLf & "<p>" & HRMarker & "</p>")
            epubworkingtext.Replace("<p>" & HRMarker & "</p>", "<hr />")
            epubworkingtext.Replace(HRMarker & "</p>", "</p><hr />")
            '========================

            'get the match markers converted back without disrupting the structure of the XHTML file
            epubworkingtext.Replace("<p>{![", "<p ")
            epubworkingtext = New StringBuilder(MappedClassOnHeadings(epubworkingtext.ToString))
            epubworkingtext.Replace("{!{", "<")
            epubworkingtext.Replace("}!}", ">")

            ' these leave empty elements that are unwanted
            epubworkingtext.Replace("<p><br /></p>", "<br />")
            epubworkingtext.Replace("<p><dd>", "<dd>")
            epubworkingtext.Replace("</dd></p>", "</dd>")
            epubworkingtext.Replace("<p><dt>", "<dt>")
            epubworkingtext.Replace("</dt></p>", "</dt>")
            epubworkingtext.Replace("</cite><cite>", "")
            epubworkingtext.Replace("<p><blockquote", "<blockquote")
            epubworkingtext.Replace("</blockquote></p>", "</blockquote>")


            '================================
            ' changing these headings is to pick out the page numbers.
            For HeadingLevel As Integer = 1 To 9
                epubworkingtext.Replace("<p> @@[Heading", "<p>@@[Heading") ' some pages numbers have a nbsp in front of them.
                ' For example, "<p>@@[Heading2]@@Title@@[/Heading2]@@</p>" becomes
                ' "<h2>Title</h2>".
                epubworkingtext.Replace("<p>@@[Heading" & HeadingLevel.ToString & "]@@", "<h" & HeadingLevel.ToString & ">")
                epubworkingtext.Replace("@@[/Heading" & HeadingLevel.ToString & "]@@</p>", "</h" & HeadingLevel.ToString & ">")
            Next

            ' From here on the file is handled as a plain string for regex work.
            fileText = epubworkingtext.ToString
            ' A heading whose style is mapped to a class keeps the class: '<p class="x">@@[Heading2]@@' becomes '<h2 class="x">'.
            fileText = Regex.Replace(fileText, "<p( [^>]*)>@@\[Heading([1-9])\]@@", "<h$2$1>")

            ' put the language code into the XHTML
            Dim htmlTagRegex As New Regex("<html .*>", RegexOptions.Multiline)
            fileText = htmlTagRegex.Replace(fileText, "<html xmlns=""http://www.w3.org/1999/xhtml"" " _
                                                         & "xmlns:epub=""http://www.idpf.org/2007/ops"" xml:lang=""" _
                                                         & EPUBmetadataLanguageCode & """ lang=""" _
                                                         & EPUBmetadataLanguageCode & """  " & PageDirectionText & " >")

            ' handle @FirstSplitHere@
            If InStr(fileText, "@FirstSplitHere@") > 0 Then Logger.Debug("First split found")
            ' EPUBHTMLSplit sets the deepest level (1 to 3) whose heading may be joined to the
            ' split paragraph.
            If InStr(fileText, "@FirstSplitHere@") > 0 Then

                ' capture the highest level headings between start of file and the FirstSplitHere marker
                workingstring = ""
                lines = Split(fileText, vbLf)
                For Each line In lines
                    ' On each line, h1 is tested before h2 and h3. The first line with any
                    ' allowed closing tag ends the scan, and splitHeadingLevel records its level.
                    If EPUBHTMLSplit > 0 And line.Contains("</h1>") Then
                        workingstring = line
                        splitHeadingLevel = 1
                        Exit For
                    End If
                    If EPUBHTMLSplit > 1 And line.Contains("</h2>") Then
                        workingstring = line
                        splitHeadingLevel = 2
                        Exit For
                    End If
                    If EPUBHTMLSplit > 2 And line.Contains("</h3>") Then
                        workingstring = line
                        splitHeadingLevel = 3
                        Exit For
                    End If
                Next
                ' if there are highest level headings between start and @FirstSplitHere@ then capture the first one and recast it and the one immediately
                ' following the @FirstSplitHere@ marker  which should be a continuation of text.
                ' the connected headings will be demoted back to a paragraph in the text.
                If workingstring <> "" Then
                    Logger.Debug("Found heading split : " & workingstring)
                    ' For example, "<h1>Part</h1>" is removed here, and "<p>@FirstSplitHere@
                    ' continued</p>" ends up as "<h1>Part continued</h1>".
                    fileText = fileText.Replace(workingstring, "") ' remove the earlier higher level heading from the string that will be continued in the line anyway
                    ' extract the stripped text from the higher level heading
                    workingstring = New Regex("<h[1-3].*?>(.*)</h[1-3]>", RegexOptions.IgnoreCase).Replace(workingstring, "$1")
                    ' transform the paragraph containing the split into a heading
                    fileText = New Regex("<p>(.*)@FirstSplitHere@(.*)</p>", RegexOptions.None).Replace(fileText, "<h" & splitHeadingLevel & ">$1@FirstSplitHere@$2</h" & splitHeadingLevel & ">")
                    ' put the stripped text from the earlier higher level heading in front of the line in which the FirstSplitHere occurs
                    ' the result is that thw heading gets put back in the TOC. 
                    fileText = fileText.Replace("@FirstSplitHere@", workingstring)
                End If
            End If
            ' Any marker still left is removed, whether or not a heading was joined.
            fileText = fileText.Replace("@FirstSplitHere@", "")

            ' replace any asides in headings
            While InStr(fileText, "<aside>") > 0
                fileText = Replace(fileText, "<aside>", "<aside aria-label=""" & LocalDocumentText(EPUBmetadataLanguageCode, "aside") & " " & asideCount & """>", 1, 1)
                asideCount = asideCount + 1
            End While

            'pandoc writes a column width themesetting in tables. This supresses it so that all tables have the same properties. Tables are wider in MS Word than browser screens. 
            fileText = fileText.Replace("<table style=""width:100%;"">", "<table>")


            ' fix captions
            ' except covers and figures with just an image in them
            CaptionStart = InStr(fileText, "@@@CAPTION@@@")
            While CaptionStart > 0

                fixCaption = False

                ' Cuts out the 13-character @@@CAPTION@@@ marker. For example, in a
                ' 100-character string with the marker at position 41, the first 40 and the
                ' last 47 characters are kept, giving 87. The marker is always removed here,
                ' so every pass shortens the text and the loop ends even when no caption rule
                ' below applies. Such a caption stays an ordinary paragraph.
                fileText = Microsoft.VisualBasic.Left(fileText, CaptionStart - 1) & Microsoft.VisualBasic.Right(fileText, fileText.Length - CaptionStart - 12)
                ' After the cut, CaptionStart read as a 0-based index points one past the
                ' caption text, at the "<" of its closing </p>. The caption paragraph is
                ' therefore the last "<p>" before it.
                PreviousPara = fileText.LastIndexOf("<p>", CaptionStart)
                ' The caption text runs from just after "<p>" up to where the marker was, so
                ' the marker is expected at the very end of the caption paragraph.
                ExtractedNonImageCaption = fileText.Substring(PreviousPara + 3, CaptionStart - PreviousPara - 4)

                ' is next an image?
                If Not fixCaption AndAlso fileText.Substring(CaptionStart + 3, 14) = vbLf & "<p><img src=""" Then
                    ' Skips the line feed and "<p>" to land on "<img".
                    Dim tagStart As Integer = CaptionStart + 7
                    Dim tagEnd As Integer = fileText.IndexOf(">", tagStart + 4)
                    Dim SrcImgLink As String = fileText.Substring(tagStart, tagEnd - tagStart + 1)
                    Dim newFigure As String = "<figure><figcaption>" & ExtractedNonImageCaption & "</figcaption>" & SrcImgLink & "</figure>"
                    ' When the image is alone in its paragraph, its "</p>" (ending at
                    ' tagEnd+4) is dropped too. Otherwise the text after the image stays in a
                    ' reopened paragraph after the figure.
                    If fileText.Substring(tagEnd + 1, 4) = "</p>" Then
                        ' Everything from the caption's "<p>" to the end of the image
                        ' paragraph is replaced by the figure, with the caption first.
                        fileText = Microsoft.VisualBasic.Left(fileText, PreviousPara) & newFigure & Microsoft.VisualBasic.Right(fileText, fileText.Length - tagEnd - 5)
                    Else
                        fileText = Microsoft.VisualBasic.Left(fileText, PreviousPara) & newFigure & "<p>" & Microsoft.VisualBasic.Right(fileText, fileText.Length - tagEnd - 1)
                    End If
                    fixCaption = True
                End If

                ' The 9 characters (quote, space, "/>", "</p>" and a line feed) mean the line
                ' before the caption ends with a self-closed image inside a paragraph.
                If Not fixCaption AndAlso fileText.Substring(PreviousPara - 9, 9) = """ /></p>" & vbLf Then
                    Dim tagCap As Integer = fileText.LastIndexOf("<p>", PreviousPara - 9)
                    ' The length stops one short of PreviousPara to leave out the line feed
                    ' between the two paragraphs.
                    Dim ParaBeforeCaption As String = fileText.Substring(tagCap, PreviousPara - tagCap - 1)
                    Dim tagStart As Integer = ParaBeforeCaption.LastIndexOf("<img src=""")
                    If tagStart > -1 Then
                        ' Drops the trailing "</p>" (4 characters) so only the image tag
                        ' remains.
                        Dim SrcImgLink As String = ParaBeforeCaption.Substring(tagStart, ParaBeforeCaption.Length - tagStart - 4)
                        Dim Internal As String = SrcImgLink.Substring(1, SrcImgLink.Length - 2)

                        ' With the outer angle brackets removed, any "<" or ">" left means
                        ' more markup follows the image start. The rule therefore applies only
                        ' when the image is the last element of its paragraph.
                        If Internal.IndexOf("<") = -1 And Internal.IndexOf(">") = -1 Then  ' only an image after any text
                            ' tagStart is relative to ParaBeforeCaption, which starts at
                            ' tagCap, so this is the paragraph's text before the image,
                            ' including its "<p>".
                            Dim Start As String = fileText.Substring(tagCap, tagStart)
                            Dim StartPara As String = ""
                            Dim EndPara As String = ""
                            ' Text ahead of the image is kept as a paragraph inside the
                            ' figure. A bare "<p>" is dropped.
                            If Microsoft.VisualBasic.Left(Start, 3) = "<p>" And Start.Length > 3 Then StartPara = Start : EndPara = "</p>"
                            Dim newFigure As String = "<figure>" & StartPara & SrcImgLink & EndPara & "<figcaption>" & ExtractedNonImageCaption & "</figcaption></figure>"
                            ' Replaces from the image paragraph through the caption's "</p>".
                            ' The remainder starts at the line feed after it.
                            fileText = Microsoft.VisualBasic.Left(fileText, tagCap) & newFigure & Microsoft.VisualBasic.Right(fileText, fileText.Length - CaptionStart - 3)
                            fixCaption = True
                        End If
                    End If
                End If

                ' The 8 characters are a line feed and "<table>", meaning the table directly
                ' follows the caption.
                If Not fixCaption AndAlso fileText.Substring(CaptionStart + 3, 8) = vbLf & "<table>" Then
                    Dim tagStart As Integer = CaptionStart + 4
                    If tagStart > -1 Then
                        ' IndexOf gives -1 when no closing tag exists, which makes tagEnd 7;
                        ' hence the > 8 test. Otherwise tagEnd is just past "</table>".
                        Dim tagEnd As Integer = fileText.IndexOf("</table>", tagStart) + 8
                        If tagEnd > 8 Then
                            ' Takes the table plus the one character after "</table>".
                            ' Right(..., Length-7) then drops the opening "<table>" so the
                            ' table can be rewritten with the caption as its first child.
                            Dim TableMaterial As String = fileText.Substring(tagStart, tagEnd - tagStart + 1)
                            Dim newTable As String = "<table><caption>" & ExtractedNonImageCaption & "</caption>" _
                                                     & Microsoft.VisualBasic.Right(TableMaterial, TableMaterial.Length - 7)
                            fileText = Microsoft.VisualBasic.Left(fileText, PreviousPara) & newTable & Microsoft.VisualBasic.Right(fileText, fileText.Length - tagEnd - 1)
                        End If
                        ' Set even when no closing tag was found, so the rule for a table
                        ' before the caption is not tried for this caption.
                        fixCaption = True
                    End If
                End If

                ' "</table>" plus a line feed (9 characters) means the table directly precedes
                ' the caption paragraph.
                If Not fixCaption AndAlso fileText.Substring(PreviousPara - 9, 9) = "</table>" & vbLf Then
                    Dim tagTbl As Integer = fileText.LastIndexOf("<table>", PreviousPara - 9)
                    If tagTbl > -1 Then
                        ' Stops before the line feed ahead of the caption paragraph. The
                        ' caption paragraph itself is replaced, and the text resumes at the
                        ' line feed after its "</p>".
                        Dim TableMaterial As String = fileText.Substring(tagTbl, PreviousPara - tagTbl - 1)
                        Dim newTable As String = "<table><caption>" & ExtractedNonImageCaption & "</caption>" _
                                                 & Microsoft.VisualBasic.Right(TableMaterial, TableMaterial.Length - 7)
                        fileText = Microsoft.VisualBasic.Left(fileText, tagTbl) & newTable & Microsoft.VisualBasic.Right(fileText, fileText.Length - CaptionStart - 3)
                        fixCaption = True
                    End If
                End If

                CaptionStart = InStr(fileText, "@@@CAPTION@@@")
            End While

            ' convert the headers of tables - should be an HTML table but just in case
            p = InStr(fileText, "<table>")
            While p > 0
                q = InStr(p, fileText, "</table>")
                ' p and q are 1-based, so this takes "<table>" through "</table>" plus one
                ' following character (8+1). For example, p=101 and q=201 take 109 characters,
                ' 0-based 100 to 208, and Mid(q+9) resumes at 0-based 209.
                Dim thisTable As String = fileText.Substring(p - 1, q - p + 9)

                ' A caption beginning with tblHeader is a request for a header row. The
                ' caption is dropped and each th gets scope="col".
                If thisTable.Contains("<caption>tblHeader") Then
                    Logger.Debug("*** adding header row markup Before: " & thisTable)
                    ' Without Singleline, the caption and the text kept around it must sit on
                    ' one line. Other lines of the table are untouched.
                    thisTable = New Regex("(.*)<caption>tblHeader(.*)</caption>(.*)", RegexOptions.IgnoreCase).Replace(thisTable, "$1$3")
                    thisTable = New Regex("<th>", RegexOptions.IgnoreCase).Replace(thisTable, "<th scope=""col"">")
                    Logger.Debug("*** After: " & thisTable)
                    fileText = Microsoft.VisualBasic.Left(fileText, p - 1) & thisTable & Mid(fileText, q + 9)
                ElseIf thisTable.Contains("<thead>") Then
                    ' if no caption that requests a table header then remove the header row markup if necessary
                    Logger.Debug("Removing header row from table")
                    ' Order matters here. The existing <tbody> is removed before <thead> is
                    ' renamed to <tbody>, so header and body rows end up in one tbody. Done
                    ' the other way round, the new tbody would be removed too.
                    thisTable = thisTable.Replace("<tbody>", "")
                    thisTable = thisTable.Replace("</thead>", "")
                    thisTable = thisTable.Replace("<thead>", "<tbody>")
                    thisTable = thisTable.Replace("<th>", "<td>")
                    thisTable = thisTable.Replace("<th ", "<td ")
                    thisTable = thisTable.Replace("</th>", "</td>")
                    thisTable = thisTable.Replace("<tr class=""header"">", "<tr class=""even"">")
                    fileText = Microsoft.VisualBasic.Left(fileText, p - 1) & thisTable & Mid(fileText, q + 9)
                Else
                    fileText = Microsoft.VisualBasic.Left(fileText, p - 1) & thisTable & Mid(fileText, q + 9)
                End If
                ' Searches on from just past the current table start. Every branch writes the
                ' table back, so text before p keeps its positions.
                p = InStr(p + 8, fileText, "<table>")
            End While

            If GeneratePageNumbersFrom <> "NoPageNumbers" Then
                ' make page numbers valid
                pageMarkerStart = "{{{{"
                pageMarkerEnd = "}}}}"
                ' A page marker at the very start of the title is cut out. Left keeps
                ' everything through "<title>" (7 characters from the found position), and
                ' Right resumes after the first "}}}}" in the file. For example, a title at 50
                ' with "}}}}" at 60 keeps 56 characters and continues from position 64. This
                ' relies on the title's marker holding the first closing marker of the file.
                pageMarkerPos = InStr(fileText, "<title>" & pageMarkerStart, CompareMethod.Binary)
                ' The value also seeds the scan cursor of the loop below; it is 0 when the
                ' title has no leading marker.
                If pageMarkerPos > 0 Then
                    fileText = Microsoft.VisualBasic.Left(fileText, pageMarkerPos + 6) & Microsoft.VisualBasic.Right(fileText, Microsoft.VisualBasic.Len(fileText) - InStr(fileText, pageMarkerEnd) - 3)
                End If
                If Regex.Matches(fileText, pageMarkerStart & ".*" & pageMarkerEnd).Count > 0 Then
                    ' fix any page numbers that are not in a heading
                    Dim workingstring0 As String = fileText
                    ' A page marker inside a heading is moved out into its own paragraph in
                    ' front of the heading. This keeps the heading text, which feeds the title
                    ' and the TOC, free of it.
                    For Each hdr As Match In Regex.Matches(workingstring0, "<h[1-6].*?</h[1-6]>", RegexOptions.Singleline) ' go through the headings
                        Dim matchpagenumber As MatchCollection = Regex.Matches(hdr.Value, pageMarkerStart & "(.*)" & pageMarkerEnd)
                        If matchpagenumber.Count > 0 Then
                            ' Group 0 is the whole match, braces included, so the marker is
                            ' carried over unchanged. The loop below then turns it into a page
                            ' break.
                            Dim outputpagenumber As String = matchpagenumber(0).Groups.Item(0).Value
                            Logger.Debug(hdr.Value & " found page " & outputpagenumber)
                            Dim regexmatch As New Regex("(.*)" & outputpagenumber & "(.*)", RegexOptions.IgnoreCase)
                            Dim replacetext As String = "<p>" & outputpagenumber & "</p>" & hdr.Value.Replace(outputpagenumber, "")
                            Logger.Debug("Replacement " & replacetext)
                            ' Replaces every identical copy of this heading, not only this
                            ' match.
                            fileText = fileText.Replace(hdr.Value, replacetext)  'put the page number outside the heading
                        End If
                    Next
                End If

                ' Each pass turns the first remaining "{{{{" after the cursor into a page break.
                ' The cursor moves only when a marker has no closing within reach (onto that
                ' marker, so the search goes on past it) or when none are left (jump to the
                ' end), so the loop always ends.
                Do While pageMarkerPos < fileText.Length  ' go through and find all the page numbers
                    p = InStr(pageMarkerPos + 1, fileText, pageMarkerStart)
                    If p > 0 Then
                        q = 20
                        Rest = ""
                        ' The window after the opening marker grows through 40, 60 and up to
                        ' 320 characters. A closing "}}}}" must lie within it, or the marker
                        ' is left as it is.
                        Do Until InStr(Rest, pageMarkerEnd) > 0 Or q > 300
                            q = q + 20
                            Rest = Mid(fileText, p + 4, q)
                        Loop
                        If InStr(Rest, pageMarkerEnd) > 0 Then
                            If Microsoft.VisualBasic.Left(Rest, 7) = "<br />" & vbLf Then
                                Rest = Microsoft.VisualBasic.Mid(Rest, Microsoft.VisualBasic.Len("<br />" & vbLf) + 1)
                            End If
                            Rest = Microsoft.VisualBasic.Left(Rest, InStr(Rest, pageMarkerEnd) - 1)
                            ' The length to remove runs from p through the closing marker, so
                            ' markup inside the marker, and a line break opening it, goes too. For example,
                            ' "{{{{<b>12</b>}}}}" gives Rest "<b>12</b>" (9) and q 17, and
                            ' after the next line the page number is "12".
                            q = InStr(Microsoft.VisualBasic.Mid(fileText, p), pageMarkerEnd) - 1 + Microsoft.VisualBasic.Len(pageMarkerEnd)
                            Rest = New Regex("<(.*?)>", RegexOptions.IgnoreCase).Replace(Rest, "")

                            ' if a new page number occurs at end of documents then do not put the remains of the page number in.
                            If XHTMLfile.Name = "cover.xhtml" Or XHTMLfile.Name = "title_page.xhtml" Or Mid(fileText, p - 8, 8) = "<title> " Then
                                PageNumberReplacementString = ""
                            Else
                                If EPUBVisiblePageNumbers Then
                                    ' The id is "page" plus the marker text, for example
                                    ' page12. The page-list link below uses the same text, so
                                    ' the two must stay in step.
                                    PageNumberReplacementString = "<span epub:type=""pagebreak"" role=""doc-pagebreak"" id=""page" & Rest & """ aria-label=""" _
                                                               & LocalDocumentText(EPUBmetadataLanguageCode, "page") & " " & Rest & ". "">" _
                                                               & EPUBPageNumberPrefix & Rest & EPUBPageNumberSuffix & "</span>"
                                Else
                                    PageNumberReplacementString = "<span epub:type=""pagebreak"" role=""doc-pagebreak"" id=""page" & Rest & """ aria-label=""" _
                                                               & LocalDocumentText(EPUBmetadataLanguageCode, "page") & " " & Rest & ". """ & "></span>"
                                End If
                                ' The page list is collected across all text files in name
                                ' order. Hrefs are relative to the EPUB folder, where the nav
                                ' document lives.
                                nav = nav & "  <li><a href=""text/" & XHTMLfile.Name & "#page" _
                                & Rest & """>" & Rest & "</a></li>" & vbCrLf
                            End If


                            ' Removes the q characters of the marker starting at p and puts
                            ' the page break in their place.
                            fileText = Microsoft.VisualBasic.Left(fileText, p - 1) & PageNumberReplacementString _
                                                                & Microsoft.VisualBasic.Mid(fileText, p + q)
                        Else
                            pageMarkerPos = p
                        End If
                    Else
                        pageMarkerPos = fileText.Length
                    End If
                Loop
            End If


            ' ' ' ' ' ' ' ' ' ' ' ' ' 
            ' ' handle custom landmarks
            ' ' ' ' ' ' ' ' ' ' ' ' ' 

            If My.Settings.tagLandmarkMarker.Trim <> "" Then
                Logger.Debug("Looking for custom landmarks")

                ' The setting is used as a regular expression, not a literal, so any regex
                ' metacharacters in it take effect. A marker is the tag, then the epub:type
                ' value, the tag's first character, the link text, and that character again.
                Dim tag As String = My.Settings.tagLandmarkMarker.Trim
                Dim opendelimiter As String = Microsoft.VisualBasic.Left(tag, 1)
                ' Landmark markers are removed from the title element so they cannot end up in
                ' the document title.
                fileText = New Regex("<title>" & tag & ".*" & opendelimiter & ".*" & opendelimiter).Replace(fileText, "<title>")
                p = InStr(fileText, "<title>" & tag, CompareMethod.Binary)

                ' A marker at the start of a heading is moved in front of the heading as its
                ' own paragraph. The anchor then lands before the heading and the heading text
                ' stays clean.
                fileText = New Regex("<h([1-6])(.*)>" & tag & "(.*)" & opendelimiter & "(.*)" & opendelimiter, RegexOptions.IgnoreCase).Replace(fileText, "<p>" & tag & "$3" & opendelimiter & "$4" & opendelimiter & "</p>" & "<h$1$2>")

                Dim tagstandardlandmarks As MatchCollection = Regex.Matches(fileText, tag & "(.*)" & opendelimiter & "(.*)" & opendelimiter)
                If tagstandardlandmarks.Count > 0 Then

                    ' Matches were taken before any replacement. Each Replace below changes
                    ' only the first remaining marker, which keeps the anchors in the same
                    ' order as the matches.
                    For Each tagstdmatch As Match In tagstandardlandmarks

                        Dim landmark As String = tagstdmatch.Groups.Item(1).Value
                        Dim landmarktext As String = tagstdmatch.Groups.Item(2).Value
                        ' When the captured text took in a "</span>", that end tag is put back
                        ' after the anchor to keep nesting balanced, and it is left out of the
                        ' link text.
                        If landmarktext.Contains("</span>") Then
                            landmarktext = landmarktext.Replace("</span>", "")
                            Dim landmarkRegex As New Regex(tag & "(.*)" & opendelimiter & "(.*)" & opendelimiter, RegexOptions.IgnoreCase)
                            fileText = landmarkRegex.Replace(fileText, "<a id=""customlandmark" & aCount & """ /></span>", 1)


                        Else
                            Dim landmarkRegex As New Regex(tag & "(.*)" & opendelimiter & "(.*)" & opendelimiter, RegexOptions.IgnoreCase)
                            fileText = landmarkRegex.Replace(fileText, "<a id=""customlandmark" & aCount & """ />", 1)

                        End If
                        LandmarksList = LandmarksList _
& "  <li><a href=""text/" & XHTMLfile.Name & "#customlandmark" _
& aCount & """ epub:type=""" & landmark & """> " & landmarktext & "</a></li>" & vbCrLf
                        ' aCount is not reset per file, so customlandmark ids are unique
                        ' across the whole book.
                        aCount = aCount + 1
                    Next

                End If
            End If


            ' ' ' ' ' ' ' ' ' ' ' ' ' ' ' ' ' 
            'remove empty headings
            Logger.Debug("Removing empty headings")
            rgx = New Regex("<h[1-9][^>]*></h[1-9]>", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "")
            Dim sNewHeading As String = ""

            'get the title from the document
            Dim q1 As Integer = 1

            ' Looks for the first closing h1 anywhere in the file, then h2, and so on up to
            ' h9. An h1 later in the file therefore wins over an earlier h2.
            Do Until sNewHeading <> "" Or q1 > 9
                k = fileText.IndexOf("</h" & q1.ToString & ">")
                If k > 0 Then
                    sNewHeading = Trim(Microsoft.VisualBasic.Left(fileText, k))
                    rgx = New Regex("<br />", RegexOptions.IgnoreCase)
                    sNewHeading = rgx.Replace(sNewHeading, " ")
                    ' Trailing tags are peeled off and only the text after the last ">" is
                    ' kept. For example, an h1 start tag followed by "<span>Intro</span>"
                    ' gives "Intro".
                    While sNewHeading.Substring(sNewHeading.Length - 1) = ">"
                        sNewHeading = Trim(Microsoft.VisualBasic.Left(sNewHeading, sNewHeading.LastIndexOf("<")))
                    End While
                    sNewHeading = sNewHeading.Substring(sNewHeading.LastIndexOf(">") + 1)
                    rgx = New Regex(vbLf, RegexOptions.IgnoreCase)
                    sNewHeading = Trim(rgx.Replace(sNewHeading, ""))
                    If sNewHeading = "" Then
                        ' A heading with no text still yields a non-empty title, so the search
                        ' stops.
                        sNewHeading = "EmptyFirstHeading"
                    End If
                Else
                    q1 = q1 + 1
                End If
            Loop
            If sNewHeading <> "" Then
                ' Ruby is reduced to its base text for the title. This must happen before the
                ' markers are turned into ruby elements further down.
                If sNewHeading.Contains("@@rubycontent@@") Then
                    ' eliminate ruby annotations from heading title
                    rgx = New Regex("@@rubycontent@@.*?@@rubybase@@(.*?)@@", RegexOptions.IgnoreCase)
                    sNewHeading = rgx.Replace(sNewHeading, "$1")
                End If

                Logger.Debug(sNewHeading)
                rgx = New Regex("<title>(.*)</title>", RegexOptions.IgnoreCase)
                fileText = rgx.Replace(fileText, "<title>" & sNewHeading.Replace("$", "$$") & "</title>")

                ' cover page and information page headers are usually localized from the Word Interface language
                If sNewHeading = My.Resources.InformationAboutThisDigitalVersion Then
                    MetadataFile = XHTMLfile.Name
                    Logger.Debug("The file with the metadata is " & MetadataFile)
                    rgx = New Regex("<body epub:type=""bodymatter"">", RegexOptions.IgnoreCase)
                    fileText = rgx.Replace(fileText, "<body epub:type=""backmatter"">")
                End If


            Else
                Logger.Debug("No heading found In this file")
            End If

            ' ' ' ' ' ' ' ' ' ' ' ' 

            ' now that the heading is out of the way, put back any ruby markup that was in the headings, where they will be stripped 
            '  by pandoc (restoring to the state of unwanted asides or duplicates when pandoc reverses
            ' making notes asides.) 
            rgx = New Regex("@@rubycontent@@(.*?)@@rubybase@@(.*?)@@", RegexOptions.IgnoreCase)
            ' For example, "@@rubycontent@@A@@rubybase@@B@@" becomes
            ' "<ruby>B<rp>(</rp><rt>A</rt><rp>)</rp></ruby>".
            fileText = rgx.Replace(fileText, "<ruby>$2<rp>(</rp><rt>$1</rt><rp>)</rp></ruby>")

            ' change alignment markers to CSS
            rgx = New Regex("<p>@@@center@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<p style=""text-align:center;"">")
            ' Headings keep their attributes, such as pandoc's data-number.
            rgx = New Regex("<h([1-9])([^>]*)>@@@center@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<h$1$2 style=""text-align:center;"">")
            rgx = New Regex("<figcaption>@@@center@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<figcaption style=""text-align:center;"">")

            rgx = New Regex("<p>@@@left@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<p style=""text-align:left;"">")
            rgx = New Regex("<h([1-9])([^>]*)>@@@left@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<h$1$2 style=""text-align:left;"">")
            rgx = New Regex("<figcaption>@@@left@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<figcaption style=""text-align:left;"">")

            rgx = New Regex("<p>@@@right@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<p style=""text-align:right;"">")
            rgx = New Regex("<h([1-9])([^>]*)>@@@right@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<h$1$2 style=""text-align:right;"">")
            rgx = New Regex("<figcaption>@@@right@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<figcaption style=""text-align:right;"">")

            ' remove any other remaining alignment markers
            rgx = New Regex("@@@center@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "")
            rgx = New Regex("@@@left@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "")
            rgx = New Regex("@@@right@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "")

            ' OOXML does not go in for fine distinction between bold and strong and italic or emphasized.
            ' Nav just requires the regex to be replaced by the b or i form
            rgx = New Regex("<strong>", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<b>")
            rgx = New Regex("</strong>", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "</b>")
            rgx = New Regex("<em>", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<i>")
            rgx = New Regex("</em>", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "</i>")

            ' back to text only strong tests
            rgx = New Regex("<b><strong-w2e>(.*?)</strong-w2e></b>", RegexOptions.IgnoreCase)
            ' For example, "<strong><strong-w2e>x</strong-w2e></strong>" is
            ' "<b><strong-w2e>x</strong-w2e></b>" by now and becomes "<strong>x</strong>".
            fileText = rgx.Replace(fileText, "<strong>$1</strong>")
            rgx = New Regex("strong-w2e>", RegexOptions.IgnoreCase)
            ' Any -w2e tag not wrapped as above is renamed in place.
            fileText = rgx.Replace(fileText, "strong>")
            rgx = New Regex("<i><emphasis-w2e>(.*?)</emphasis-w2e></i>", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<em>$1</em>")
            rgx = New Regex("emphasis-w2e>", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "em>")

            ' highlight where notes are endnotes or footnotes
            rgx = New Regex("role=\x22doc-noteref\x22>([a-zA-Z0-9]+)</a>", RegexOptions.IgnoreCase)
            ' Letter or digit note references get a sup inside the link.
            fileText = rgx.Replace(fileText, "role=""doc-noteref""><sup>$1</sup></a>")

            ' use the preferred stylesheet
            fileText = Replace(fileText, "<link rel=""stylesheet"" type=""text/css"" href=""../styles/stylesheet1.css"" />", String.Concat("<link rel=""stylesheet"" type=""text/css"" href=""../styles/", Path.GetFileName(EPUBCSS), """ />"))

            ' handle details/summary markup
            rgx = New Regex("<p>@@details@@(.*)</p>", RegexOptions.IgnoreCase)
            ' Greedy and on one line: the text after the marker up to the last "</p>" on that
            ' line becomes the summary.
            fileText = rgx.Replace(fileText, "<details><summary>$1</summary>")
            rgx = New Regex("<p>@@/details@@(.*)</p>", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "</details>")

            ' handle asides
            rgx = New Regex("<p>(.*?)@@aside@@(.*)</p>", RegexOptions.IgnoreCase)
            ' For example, "<p>Intro@@aside@@Tip</p>" becomes 'Intro<aside aria-label="Tip">'.
            ' The closing marker paragraph ends the aside.
            fileText = rgx.Replace(fileText, "$1<aside aria-label=""$2"">")
            rgx = New Regex("<p>@@/aside@@(.*)</p>", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "</aside>")

            ' add the MathML strings
            If mtMathConversions > 0 Then
                If fileText.Contains(mtConvertedExpressionPlaceholder) Then
                    ' Names are stored between pipes ("|a.xhtml|b.xhtml|") so the manifest
                    ' step can match whole names with "|name|".
                    Filelist = Filelist & XHTMLfile.Name & "|"
                    Logger.Debug("Adding MathML to " & XHTMLfile.Name)
                    Dim placeholderMatch As Match = Regex.Match(fileText, mtConvertedExpressionPlaceholder & "(.*?)@@")
                    While placeholderMatch.Success

                        Dim mathnumber As String = placeholderMatch.Groups.Item(1).Value
                        ' The "rtf" and "error" placeholders carry no MathML and are dropped.
                        If mathnumber = "rtf" Then
                            fileText = Replace(fileText, mtConvertedExpressionPlaceholder & "rtf@@", "", 1, 1)
                            Logger.Debug("MathML id " & mathnumber & " - RTF and no MathML string")
                        ElseIf mathnumber = "error" Then
                            fileText = Replace(fileText, mtConvertedExpressionPlaceholder & "error@@", "", 1, 1)
                            Logger.Debug("MathML id " & mathnumber & " - error flagged in MathML string")
                        Else
                            ' grab the MathML from the conversion
                            Dim mathMatch As Match = Regex.Match(mtConvertedToMathML, mtConvertedExpressionPlaceholder & mathnumber & "@@(.*?)" & vbNullChar, RegexOptions.Singleline)
                            If mathMatch.Success Then
                                Dim matchText As String = mathMatch.Groups(1).Value
                                If matchText <> "" Then
                                    ' Suppress the alternate representation in MathJAX Output. 
                                    matchText = New Regex("<annotation(.*)</annotation>", RegexOptions.Singleline).Replace(matchText, "")

                                    matchText = FormatXML(matchText, False, False)  'format the MathML sting into readable lines.

                                    Logger.Debug("MathML id " & mathnumber & " - inserted MathML string")
                                Else
                                    ' MathML string was empty. Move on. 
                                    Logger.Debug("MathML id " & mathnumber & " - empty MathML string")
                                End If
                                ' Replaces every copy of this id's placeholder, with an empty
                                ' string when the MathML was empty.
                                fileText = Replace(fileText, mtConvertedExpressionPlaceholder & mathnumber & "@@", matchText)
                            End If
                        End If
                        ' Matches come from the text as it was before these replacements.
                        placeholderMatch = placeholderMatch.NextMatch()
                    End While
                End If
            Else
                Logger.Debug("No MathType conversions to add")
            End If

            ' fix double reference
            rgx = New Regex("role=""doc-noteref""><sup>(.*?)</sup></a><sup>(.*?)</sup>", RegexOptions.IgnoreCase)
            ' Relies on the sup added for note references above. When a second sup follows the
            ' link, its text replaces the first one inside the link and the outer sup goes.
            fileText = rgx.Replace(fileText, "role=""doc-noteref""><sup>$2</sup></a>")

            ' if there is embedded media in the XHTML file then process these
            Dim m1 As Match = Regex.Match(fileText, "@@@media@@@(.*?)@@@")
            While m1.Success
                ' pandoc escapes the marker's text: the file is read under its plain name.
                EmbeddedMediaFileName = Net.WebUtility.HtmlDecode(m1.Groups(1).Value)
                ' Spaces become underscores in the copy inside the book and in its links. The
                ' source is still read under its original name.
                EmbeddedMediaFileNameCleaned = Replace(EmbeddedMediaFileName, " ", "_")
                MediaExtension = Path.GetExtension(EmbeddedMediaFileNameCleaned).ToLower
                If File.Exists(TempSpace & "\" & EmbeddedMediaFileName) Then
                    If Not ".mp3.m4a.mp4".Contains(MediaExtension) Then ' only handle some media types
                        ' only handle handle mp3, m4a, mp4 media files
                        ' It is theoretically possible to embed ogg, svg, quicktime, mpeg, MS video container and other file types 
                        ' However current popular browsers do not support ogg, mpeg, svg, quicktime, etc.
                        ' prevent an info message by removing the embedded media string completerly
                        ' and add a warning message to the log
                        Logger.Debug("Post processing EPUB- unsupported embedded media file: " & EmbeddedMediaFileNameCleaned)
                        rgx = New Regex("@@@media@@@(.*?)@@@", RegexOptions.IgnoreCase)
                        ' Count 1 removes the first remaining placeholder. That is the one
                        ' this match came from, because earlier ones are already gone.
                        fileText = rgx.Replace(fileText, "", 1)
                    Else
                        ' make sure the media directory exists in the expanded EPUB directory
                        MediaDestinationPath = ""
                        If MediaExtension = ".mp4" Then
                            MediaDestinationPath = "\EPUB\video\"
                            If Not Directory.Exists(ExpandedPath & "\EPUB\video") Then
                                Directory.CreateDirectory(ExpandedPath & "\EPUB\video")
                            End If
                        Else
                            If Not Directory.Exists(ExpandedPath & "\EPUB\audio") Then
                                Directory.CreateDirectory(ExpandedPath & "\EPUB\audio")
                            End If
                            MediaDestinationPath = "\EPUB\audio\"
                        End If

                        ' check that the media actually made it out of Word
                        If File.Exists(TempSpace & "\" & EmbeddedMediaFileName) Then

                            EmbeddedMediaTitle = ""
                            ' handle the tags of any mp3 file.
                            If MediaExtension = ".mp3" Then
                                ' For mp3, the first non-empty tag among comment, track and
                                ' title becomes the label.
                                Dim reader As MP3ID3 = New MP3ID3(TempSpace & "\" & EmbeddedMediaFileName)
                                If (reader.TagExists) Then

                                    If reader(MP3ID3.FrameTypes.Comment) <> "" Then
                                        EmbeddedMediaTitle = reader(MP3ID3.FrameTypes.Comment)
                                    ElseIf reader(MP3ID3.FrameTypes.Track) <> "" Then
                                        EmbeddedMediaTitle = reader(MP3ID3.FrameTypes.Track)
                                    ElseIf reader(MP3ID3.FrameTypes.Title) <> "" Then
                                        EmbeddedMediaTitle = reader(MP3ID3.FrameTypes.Title)
                                    End If
                                End If

                            End If
                            ' default the audio or video description title to the file name without the extension
                            If EmbeddedMediaTitle = "" Then
                                EmbeddedMediaTitle = Path.GetFileNameWithoutExtension(EmbeddedMediaFileName)
                            End If

                            ' strip off any trailing null to prevent any null exception when converting to XML.
                            EmbeddedMediaTitle = Security.SecurityElement.Escape(Replace(EmbeddedMediaTitle, vbNullChar, ""))
                            Dim escapedName As String = Security.SecurityElement.Escape(EmbeddedMediaFileNameCleaned), manifestItem As String

                            ' copy the embedded media file to the appropriate directory to get ready to re-zip the EPUB;
                            ' a file embedded again is copied and listed in the manifest once, and plays in both places
                            Dim firstUse As Boolean = Not File.Exists(ExpandedPath & MediaDestinationPath & EmbeddedMediaFileNameCleaned)
                            If firstUse Then File.Copy(TempSpace & "\" & EmbeddedMediaFileName, ExpandedPath & MediaDestinationPath & EmbeddedMediaFileNameCleaned)
                            Logger.Debug("File " & EmbeddedMediaFileName & " copied as " & EmbeddedMediaFileNameCleaned & " successful? " & File.Exists(ExpandedPath & MediaDestinationPath & EmbeddedMediaFileNameCleaned).ToString)

                            ' replace the media placeholder in the XHTML with HTML5 audio or video
                            rgx = New Regex("@@@media@@@(.*?)@@@", RegexOptions.IgnoreCase)

                            If MediaExtension = ".mp4" Then
                                fileText = rgx.Replace(fileText, "<video src=""../video/" & escapedName & """ controls=""controls"" aria-label=""" & EmbeddedMediaTitle & """/>", 1)
                                ' The id uses the count before it is raised below, so the
                                ' first item gets the starting count.
                                manifestItem = "<item id =""video" & embeddedVideoCount & """ href=""video/" & escapedName & """ "
                            Else
                                fileText = rgx.Replace(fileText, "<audio src=""../audio/" & escapedName & """ controls=""controls"" aria-label=""" & EmbeddedMediaTitle & """/>", 1)
                                manifestItem = "<item id =""audio" & embeddedAudioCount & """ href=""audio/" & escapedName & """ "
                            End If

                            'add the required manifest data
                            If MediaExtension = ".mp3" Then
                                manifestItem &= "media-type=""audio/mpeg""/>" & vbLf
                                embeddedAudioCount += 1
                            ElseIf MediaExtension = ".m4a" Then
                                manifestItem &= "media-type=""audio/mp4""/>" & vbLf
                                embeddedAudioCount += 1
                            ElseIf MediaExtension = ".mp4" Then
                                manifestItem &= "media-type=""video/mp4""/>" & vbLf
                                embeddedVideoCount += 1
                            End If
                            If firstUse Then EmbeddedMediaStringforManifest &= manifestItem



                            Logger.Debug("Post processing EPUB- added embedded media: " & EmbeddedMediaFileNameCleaned)
                            ' The progress message is shown only for the first audio and the
                            ' first video.
                            If embeddedAudioCount = 1 Then
                                VerboseMessage(My.Resources.AddingEmbeddedAudio)
                            End If
                            If embeddedVideoCount = 1 Then
                                VerboseMessage(My.Resources.AddingEmbeddedVideo)
                            End If
                        Else
                            Logger.Debug("Post processing EPUB- expected media file is missing from temp space: " & EmbeddedMediaFileNameCleaned)

                            ' if the expected media file was not extracted from the Word DOCX then just get rid of the string for the media
                            rgx = New Regex("@@@media@@@(.*?)@@@", RegexOptions.IgnoreCase)
                            fileText = rgx.Replace(fileText, "", 1)
                        End If

                    End If

                Else
                    Logger.Debug("Post processing EPUB- cannot find extract media file: " & EmbeddedMediaFileNameCleaned)

                    ' if the expected media file was not extracted from the Word DOCX then just get rid of the string for the media
                    rgx = New Regex("@@@media@@@(.*?)@@@", RegexOptions.IgnoreCase)
                    fileText = rgx.Replace(fileText, "", 1)

                End If
                m1 = m1.NextMatch()
            End While


            'add to title page
            If EPUBAddMetadataPage Then
                fileText = fileText.Replace("<p>@@infoplaceholder@@</p>", MetadataPageXHTML)
            End If


            ' The following code block will use LINQ to XML to manipulate the HTML as structured XML
            ' This allows less hacky changes to the pandoc XHTML while maintaining the formatting of each element
            ' on a separate line
            ' Each change will need to be considered carefully to make sure that other markup is not disturbed
            ' This should check for each syled change that is possible with some preliminary test as this reduces
            ' the cost of doing the structured editing.
            ' In the first instance, I will use it to 
            ' * pick up all subtitle classes and container them in a header with a role="doc-subtitle"
            ' * remove all style attributes for col elements
            ' * remove all style attributes for images. 

            ' Consider using LINQ to XML editing for all structured editing tasks to reduce the cascade of messed up strings that were required before

            Try
                Dim codeBuilder As New StringBuilder()
                ' Parsing the whole file lets the edits below work on elements. Nothing is
                ' written back to fileText until the end of this block, so any exception
                ' leaves out all structured changes and keeps the string edits made so far.
                Dim xcode As XElement = XElement.Parse(fileText, LoadOptions.PreserveWhitespace)
                ' New elements are created in the root's namespace so they serialize as XHTML
                ' rather than with an empty namespace.
                Dim ns As XNamespace = xcode.Name.NamespaceName
                ' find the subtitles in the file
                If fileText.Contains("class=""subtitle""") Then
                    For Each FirstLev As XElement In xcode.Elements()  'html
                        If FirstLev.Name.LocalName = "body" Then
                            For Each SecondLev As XElement In FirstLev.Elements() ' sections
                                If SecondLev.Name.LocalName = "section" Then ' find all the sections
                                    Dim preceedingHeading As XElement = Nothing
                                    ' Only direct children of sections in body are checked.
                                    ' preceedingHeading is cleared after any non-heading, so a
                                    ' subtitle is wrapped only when it directly follows a
                                    ' heading.
                                    For Each ThirdLev As XElement In SecondLev.Elements().ToList() 'contents of sectionss
                                        If "|h1|h2|h3|h4|h5||h6|".Contains("|" & ThirdLev.Name.LocalName & "|") Then
                                            preceedingHeading = ThirdLev
                                        Else
                                            If CStr(ThirdLev.Attribute("class")) = "subtitle" Then ' this is a subtitle. 
                                                If preceedingHeading Is Nothing Then
                                                    Logger.Debug("Found subtitle but preceding element was not a heading")
                                                Else
                                                    Logger.Debug("Found subtitle following a heading")
                                                    Dim headerElement As New XElement(ns + "header")
                                                    Dim ssTag As New XAttribute("role", "doc-subtitle")
                                                    ThirdLev.Add(ssTag)
                                                    headerElement.Add(preceedingHeading)
                                                    headerElement.Add(ThirdLev)
                                                    preceedingHeading.Remove()
                                                    ThirdLev.ReplaceWith(headerElement)
                                                End If
                                            End If
                                            preceedingHeading = Nothing
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If

                ' create dl list from definition lists in pandoc which uses dd and dt elements that are children of the 
                ' section element.
                ' NB pandoc also turns a simple abbreviation and definition into a definition list.
                ' relocate these definition elements into a dl list
                ' it would be really nice if this could be done under instruction from the Pandoc filters 
                If fileText.Contains("<dd>") Then
                    For Each FirstLev As XElement In xcode.Elements()  'html
                        If FirstLev.Name.LocalName = "body" Then
                            For Each SecondLev As XElement In FirstLev.Elements() ' sections
                                If SecondLev.Name.LocalName = "section" Then
                                    Dim inDL As Boolean = False
                                    Dim dlElement As XElement
                                    ' Reverse() works on a copy, so removing elements during
                                    ' the loop does not disturb it. Walking backwards with
                                    ' AddFirst keeps the original order inside the dl.
                                    For Each ThirdLev As XElement In SecondLev.Elements().Reverse() 'reverse the elements in the section from the end to the beginning.
                                        If ThirdLev.Name.LocalName = "dd" Or ThirdLev.Name.LocalName = "dt" Then
                                            If inDL = False Then
                                                inDL = True
                                                dlElement = New XElement(ns + "dl")
                                            End If
                                            'move all the dt or dd elements into the DL element.
                                            dlElement.AddFirst(ThirdLev)
                                            ' remove those elements from the main flow of the section and instead add the new DL element.
                                            ThirdLev.Remove()
                                        Else
                                            ' if this is the end of a string of dd or dt elements then
                                            ' add the dl element after the previous element where no longer part of a string of dd or dt elements. 
                                            If inDL = True Then
                                                inDL = False
                                                ' Going backwards, this element is the one just
                                                ' before the run, so the dl goes where the run was.
                                                ThirdLev.AddAfterSelf(dlElement)
                                            End If
                                        End If
                                    Next
                                    If inDL = True Then
                                        'In DL element of string of dd or dt elements where these were the first elements of the section.
                                        ' No element precedes them, so the dl goes first in the section.
                                        SecondLev.AddFirst(dlElement)
                                        inDL = False
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If

                ' handle tables
                For Each t As XElement In xcode.Descendants(ns + "table")
                    ' format for table
                    Logger.Debug("Found table")

                    ' remove all the style attributes out of cols
                    For Each i As XElement In xcode.Descendants(ns + "col")
                        If Not (i.Attribute("style") Is Nothing) Then
                            i.Attribute("style").Remove()
                            Logger.Debug("Removed style")
                        End If
                    Next
                Next

                ' handle images
                For Each i As XElement In xcode.Descendants(ns + "img")
                    Logger.Debug("Found img: " & i.ToString)
                    ' Links are rewritten only when images were converted. The rules follow
                    ' the same extension groups as the conversion loop near the start.
                    If DoneSomethingRequiringUpdateOfManifest AndAlso Not i.Attribute("src") Is Nothing Then
                        Dim link As String = CStr(i.Attribute("src"))
                        If EPUBDefaultImageConversionType = "WebP" Then
                            ' WebP image conversions happened.
                            link = New Regex("../media/(.*?)\.wmf", RegexOptions.IgnoreCase).Replace(link, "../media/$1.webp")
                            link = New Regex("../media/(.*?)\.emf", RegexOptions.IgnoreCase).Replace(link, "../media/$1.webp")
                            link = New Regex("../media/(.*?)\.tiff?", RegexOptions.IgnoreCase).Replace(link, "../media/$1.webp")
                            link = New Regex("../media/(.*?)\.bmp", RegexOptions.IgnoreCase).Replace(link, "../media/$1.webp")
                            If convertAllImages Then
                                link = New Regex("../media/(.*?)\.png", RegexOptions.IgnoreCase).Replace(link, "../media/$1.webp")
                                link = New Regex("../media/(.*?)\.gif", RegexOptions.IgnoreCase).Replace(link, "../media/$1.webp")
                                link = New Regex("../media/(.*?)\.jpg", RegexOptions.IgnoreCase).Replace(link, "../media/$1.webp")
                                link = New Regex("../media/(.*?)\.jpeg", RegexOptions.IgnoreCase).Replace(link, "../media/$1.webp")
                            End If
                            i.SetAttributeValue("src", link)
                        Else
                            ' jpg image conversions happened. 
                            link = New Regex("../media/(.*?)\.wmf", RegexOptions.IgnoreCase).Replace(link, "../media/$1.jpg")
                            link = New Regex("../media/(.*?)\.emf", RegexOptions.IgnoreCase).Replace(link, "../media/$1.jpg")
                            link = New Regex("../media/(.*?)\.tiff?", RegexOptions.IgnoreCase).Replace(link, "../media/$1.jpg")
                            link = New Regex("../media/(.*?)\.bmp", RegexOptions.IgnoreCase).Replace(link, "../media/$1.jpg")
                            If convertAllImages Then
                                link = New Regex("../media/(.*?)\.png", RegexOptions.IgnoreCase).Replace(link, "../media/$1.jpg")
                                link = New Regex("../media/(.*?)\.gif", RegexOptions.IgnoreCase).Replace(link, "../media/$1.jpg")
                            End If
                            i.SetAttributeValue("src", link)
                        End If
                    End If

                    ' remove style attributes from images if requested
                    Try
                        If My.Settings.DefaultOriginalImageDimensions Then
                            ' An image without a style attribute throws here. The catch logs
                            ' it and the loop goes on.
                            i.Attribute("style").Remove()
                        End If
                    Catch ex As Exception
                        Logger.Debug("Exception when removing style attribute from image : " & ex.Message)
                    End Try

                    ' convert image rotated shape attributes to CSS when present
                    If Not i.Attribute("alt") Is Nothing Then
                        Dim alttext As String = i.Attribute("alt").Value
                        Logger.Debug("With alt: " & alttext)
                        Dim styletext As String
                        ' A "[{[...]}]" block in the alt text carries shape settings. It is
                        ' cut out of the alt text and read for rotation and flips.
                        Dim altMatch As Match = System.Text.RegularExpressions.Regex.Match(alttext, "(.*)\[{\[(.*)\]}\](.*)")
                        If altMatch.Success Then
                            Dim rot As String = ""
                            Dim fliph As String = ""
                            Dim Details As String = altMatch.Groups(2).Value
                            ' put the clean new alt text in
                            alttext = altMatch.Groups(1).Value & altMatch.Groups(3).Value
                            alttext = alttext.Replace("[{[", "")
                            alttext = alttext.Replace("]}]", "")
                            i.SetAttributeValue("alt", alttext)
                            Logger.Debug("Updated with alt: '" & alttext & "'")

                            ' now work out what to do with the image
                            Dim transform As String
                            styletext = ""
                            If i.Attribute("style") IsNot Nothing Then
                                styletext = i.Attribute("style").Value
                                Logger.Debug("With style: " & styletext)
                                transform = styletext & ";transform:"
                            Else
                                transform = "transform:"
                            End If
                            altMatch = System.Text.RegularExpressions.Regex.Match(Details, "rot=""(.*?)""") ' parse the rot= value out of the alt text
                            If altMatch.Success Then ' there is an rot=" attribute that <may> need stichin
                                rot = altMatch.Groups(1).Value
                                Try
                                    ' rot is in 60,000ths of a degree, so rot="5400000" alone
                                    ' gives 90 and "rotate(90deg) ". A value CInt cannot read
                                    ' gives no rotation.
                                    Dim newrot As Double = CInt(rot) / 60000 ' get the number of degrees to adjust
                                    rot = newrot.ToString(Globalization.CultureInfo.InvariantCulture)
                                Catch
                                    rot = ""
                                End Try
                            End If
                            If rot <> "" Then rot = "rotate(" & rot & "deg) "

                            altMatch = System.Text.RegularExpressions.Regex.Match(Details, "flipH=""1""") ' parse the horizontal flip out of the alt text
                            If altMatch.Success Then
                                fliph = "scaleX(-1);"
                            End If
                            altMatch = System.Text.RegularExpressions.Regex.Match(Details, "flipV=""1""") ' parse the vertical flip out of the alt text
                            If altMatch.Success Then
                                If fliph = "" Then
                                    fliph = "scaleY(-1);"
                                Else
                                    fliph = "scale(-1, -1);"
                                End If
                            End If
                            ' fix the style attribute with any transform required.
                            transform = transform & rot
                            transform = transform & fliph
                            If rot <> "" Or fliph <> "" Then
                                Logger.Debug("Updated with style: '" & transform & "'")
                                i.SetAttributeValue("style", transform)
                            End If

                        End If
                        ' The decorative marker gives an empty alt and role presentation so
                        ' assistive technology skips the image.
                        If alttext = "@@@DECORATIVE@@@" Then
                            i.SetAttributeValue("alt", "")
                            i.SetAttributeValue("role", "presentation")
                        End If

                    End If
                Next

                Dim xws As New XmlWriterSettings
                ' The declaration and doctype are written by hand afterwards. A writer over a
                ' StringBuilder produces UTF-16 text and ignores the UTF-8 setting, and saving
                ' the element alone carries no doctype.
                xws.OmitXmlDeclaration = True
                xws.Encoding = New UTF8Encoding
                xws.Indent = My.Settings.FormatXHTML
                xws.NewLineOnAttributes = My.Settings.FormatXHTML
                Using xwriter As XmlWriter = XmlWriter.Create(codeBuilder, xws)
                    xcode.Save(xwriter)
                End Using
                fileText = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & "<!DOCTYPE html>" & vbLf & codeBuilder.ToString
            Catch ex As Exception
                Logger.Debug("Exception when formatting XML: " & ex.Message)
            End Try

            ' Runs whether or not the XML step succeeded.
            fileText = FormatXML(fileText, My.Settings.FormatXHTML, True)
            ' clean up
            File.WriteAllText(XHTMLfile.FullName, fileText)

        Next

        ' ============================================================

        'STEP 3 - update the manifest of files held in the EPUB
        'update the manifest to reflect the requirement for the title page in the spine

        Dim EPUBcontent As String = ExpandedPath & "\EPUB\content.opf"
        If File.Exists(EPUBcontent) Then
            objReader = New StreamReader(EPUBcontent)
            originalOpfText = objReader.ReadToEnd()
            objReader.Close()
            Try
                ' The file is deleted before being rewritten. If it is still there afterwards,
                ' the method gives up with 1.
                File.Delete(EPUBcontent)
            Catch ex As Exception
                Logger.Debug(ex.Message)
            End Try
            If File.Exists(EPUBcontent) Then
                Return 1
            Else
                VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Generating_metadata_for_the_EPUB)

                'generate the metadata 
                publicationMetadata = MakePublicationMetadata()
                'add the metadata to the package
                opfText = Replace(originalOpfText, "</metadata>", publicationMetadata, , , CompareMethod.Binary)

                ' replace the language code place holder with the correct valye
                rgx = New Regex("<package (.*)>", RegexOptions.IgnoreCase)
                ' The package start tag must sit on one line, because the greedy match takes
                ' everything up to its last ">".
                opfText = rgx.Replace(opfText, "<package $1 xml:lang=""" & EPUBmetadataLanguageCode & """ >")

                'remove  any rubbish= 
                rgx = New Regex("{!{.*?}!}", RegexOptions.IgnoreCase)
                opfText = rgx.Replace(opfText, "")

                'remove page maker
                If GeneratePageNumbersFrom <> "NoPageNumbers" Then
                    rgx = New Regex("{{{{(.*?)}}}}", RegexOptions.IgnoreCase)
                    opfText = rgx.Replace(opfText, "")
                End If

                'remove ruby annotations
                rgx = New Regex("@@rubycontent@@(.*?)@@rubybase@@(.*?)@@", RegexOptions.IgnoreCase)
                opfText = rgx.Replace(opfText, "$2")

                'remove alignment markers
                rgx = New Regex("@@@center@@@", RegexOptions.IgnoreCase)
                opfText = rgx.Replace(opfText, "")
                rgx = New Regex("@@@left@@@", RegexOptions.IgnoreCase)
                opfText = rgx.Replace(opfText, "")
                rgx = New Regex("@@@right@@@", RegexOptions.IgnoreCase)
                opfText = rgx.Replace(opfText, "")

                If opfText.Contains("epub-title-1") Then
                    rgx = New Regex("<dc:title id=""epub-title-1"">(.*)</dc:title>", RegexOptions.IgnoreCase)
                    Dim titlematch As Match = rgx.Match(opfText)
                    If titlematch.Success Then
                        titleitem = titlematch.Groups.Item(1).Value
                    End If
                    rgx = New Regex("<dc:title id=""epub-title-2"">(.*)</dc:title>", RegexOptions.IgnoreCase)
                    titlematch = rgx.Match(opfText)
                    If titlematch.Success Then
                        HTMLtitle = titlematch.Groups.Item(1).Value
                    End If
                    ' For example, titles "Book" and "Book" leave one title, while "Book" and
                    ' "Sub" keep both, with epub-title-1 marked main.
                    If titleitem = HTMLtitle Then ' the pandoc metadata title has been obtained from the XHTML title element
                        ' If they are the same remove the second one
                        rgx = New Regex("<dc:title id=""epub-title-2"">(.*)</dc:title>", RegexOptions.IgnoreCase)
                        opfText = rgx.Replace(opfText, "")
                    Else
                        ' if they are different then mark the first title as the main title
                        rgx = New Regex("<dc:title id=""epub-title-1"">(.*)</dc:title>", RegexOptions.IgnoreCase)
                        opfText = rgx.Replace(opfText, "<dc:title id=""epub-title-1"">$1</dc:title><meta property=""title-type"" refines=""#epub-title-1"">main</meta>")
                    End If
                End If

                If CoverImageInline = False Then
                    Logger.Debug("attempting to remove references to cover document")
                    ' note that this also simplifies the EPUB again when there is no cover document required.
                    opfText = Replace(opfText, "<item id=""cover_xhtml"" href=""text/cover.xhtml"" media-type=""application/xhtml+xml"" />", " ", , , CompareMethod.Binary)
                    opfText = Replace(opfText, "<item id=""cover_xhtml"" href=""text/cover.xhtml"" media-type=""application/xhtml+xml"" properties=""svg"" />", " ", , , CompareMethod.Binary)

                    opfText = Replace(opfText, "<itemref idref=""cover_xhtml"" />", " ", , , CompareMethod.Binary)
                    opfText = Replace(opfText, "<reference type=""cover"" title=""Cover"" href=""text/cover.xhtml"" />", " ", , , CompareMethod.Binary)
                End If

                If TitlePageInline = False Then
                    ' The title page stays in the spine, but linear="no" takes it out of the
                    ' reading order.
                    opfText = Replace(opfText, "<itemref idref=""title_page_xhtml"" linear=""yes"" />", "<itemref idref=""title_page_xhtml"" linear=""no"" />", , , CompareMethod.Binary)
                End If

                ' add to the spine in content.opf the page scrolling direction for RTL documents
                If EPUBPageDirection = "rtl" Then opfText = Replace(opfText, "<spine toc=""ncx"">", "<spine toc=""ncx"" page-progression-direction=""rtl"">", , , CompareMethod.Binary)
                ' adjust CSS reference to refer to the correct CSS
                opfText = Replace(opfText, "href=""styles/stylesheet1.css""", String.Concat("href=""styles/", Path.GetFileName(EPUBCSS), """"), , , CompareMethod.Binary)

                ' Filelist starts as "|", so more than 1 character means at least one file
                ' received MathML.
                If Filelist.Length > 1 Then
                    Dim thisref As String = ""
                    Dim newcontent As String = ""
                    ' Lines are joined back without line feeds. The formatting pass before
                    ' content.opf is written at the end reflows the file.
                    For Each line In Regex.Split(opfText, vbLf)
                        If line.Contains("<item id=""") And Not line.Contains("properties=""mathml""") Then 'found a reference in the manifest
                            ' The +6 skips 'href="' to the first character of the value, and
                            ' the next "/" skips the folder. For example,
                            ' 'href="text/ch003.xhtml"' gives "ch003.xhtml".
                            p = Microsoft.VisualBasic.InStr(line, "href=", CompareMethod.Binary) + 6
                            p = Microsoft.VisualBasic.InStr(p, line, "/", CompareMethod.Binary) + 1
                            q = Microsoft.VisualBasic.InStr(p, line, """", CompareMethod.Binary)
                            thisref = Microsoft.VisualBasic.Mid(line, p, q - p)
                            If Filelist.Contains("|" & thisref & "|") Then
                                line = Microsoft.VisualBasic.Replace(line, " />", " properties=""mathml""/>")
                                Logger.Debug("New line from opf file: " & line)
                            End If
                        End If
                        newcontent = newcontent & line
                    Next
                    opfText = newcontent
                End If


                ' if images have been converted to webp then the resources must be changed to point at the correct item in the manifest
                If DoneSomethingRequiringUpdateOfManifest Then
                    Logger.Debug("fix the ids and references in the manifest to point to new versions of converted images")
                    ' Ids follow the form fileN_ext with href media/fileN.ext. Entries named
                    ' any other way stay unchanged. wmf, emf, tif and bmp entries name the
                    ' converted file: webp in WebP mode, else jpg.
                    Dim convertedItem As String = If(EPUBDefaultImageConversionType = "WebP", "id=""file$1_webp"" href=""media/file$1.webp"" media-type=""image/webp"" />", "id=""file$1_jpg"" href=""media/file$1.jpg"" media-type=""image/jpeg"" />")
                    rgx = New Regex("id=""file([0-9]+)_wmf"" href=""media\/file([0-9]+).wmf"" media-type=""image\/x-wmf"" />", RegexOptions.IgnoreCase)
                    opfText = rgx.Replace(opfText, convertedItem)
                    rgx = New Regex("id=""file([0-9]+)_emf"" href=""media\/file([0-9]+).emf"" media-type=""image\/x-emf"" />", RegexOptions.IgnoreCase)
                    opfText = rgx.Replace(opfText, convertedItem)
                    rgx = New Regex("id=""file([0-9]+)_tif+"" href=""media\/file([0-9]+).tif+"" media-type=""image\/tif+"" />", RegexOptions.IgnoreCase)
                    opfText = rgx.Replace(opfText, convertedItem)
                    ' pandoc types a bmp image/bmp or image/x-ms-bmp.
                    rgx = New Regex("id=""file([0-9]+)_bmp"" href=""media\/file([0-9]+).bmp"" media-type=""image\/(x-ms-)?bmp"" />", RegexOptions.IgnoreCase)
                    opfText = rgx.Replace(opfText, convertedItem)


                    ' In WebP mode these rules run after the ones above.
                    If convertAllImages Then
                        If EPUBDefaultImageConversionType = "WebP" Then
                            ' change references at default conversion
                            rgx = New Regex("id=""file([0-9]+)_jpg"" href=""media\/file([0-9]+).jpg"" media-type=""image\/jpeg"" />", RegexOptions.IgnoreCase)
                            opfText = rgx.Replace(opfText, "id=""file$1_webp"" href=""media/file$1.webp"" media-type=""image/webp"" />")
                            rgx = New Regex("id=""file([0-9]+)_png"" href=""media\/file[0-9]+\.png"" media-type=""image\/png"" \/>", RegexOptions.IgnoreCase)
                            opfText = rgx.Replace(opfText, "id=""file$1_webp"" href=""media/file$1.webp"" media-type=""image/webp"" />")
                            rgx = New Regex("id=""file([0-9]+)_gif"" href=""media\/file[0-9]+\.gif"" media-type=""image\/gif"" \/>", RegexOptions.IgnoreCase)
                            opfText = rgx.Replace(opfText, "id=""file$1_webp"" href=""media/file$1.webp"" media-type=""image/webp"" />")
                            rgx = New Regex("id=""file([0-9]+)_jpg"" href=""media\/file[0-9]+\.jpg"" media-type=""image\/jpeg"" \/>", RegexOptions.IgnoreCase)
                            opfText = rgx.Replace(opfText, "id=""file$1_webp"" href=""media/file$1.webp"" media-type=""image/webp"" />")
                            rgx = New Regex("<meta name=""cover"" content=""cover_(png|jpg)"" \/>", RegexOptions.IgnoreCase)
                            opfText = rgx.Replace(opfText, "<meta content=""cover_webp"" name=""cover"" />")
                            rgx = New Regex("<item properties=""cover-image"" id=""cover_png"" href=""media\/cover.png"" media-type=""image\/png"" \/>", RegexOptions.IgnoreCase)
                            opfText = rgx.Replace(opfText, "<item properties=""cover-image"" id=""cover_webp"" href=""media/cover.webp"" media-type=""image/webp"" />")
                            rgx = New Regex("<item properties=""cover-image"" id=""cover_jpg"" href=""media\/cover.jpg"" media-type=""image\/jpeg"" \/>", RegexOptions.IgnoreCase)
                            opfText = rgx.Replace(opfText, "<item properties=""cover-image"" id=""cover_webp"" href=""media/cover.webp"" media-type=""image/webp"" />")
                        Else
                            rgx = New Regex("id=""file([0-9]+)_png"" href=""media\/file[0-9]+\.png"" media-type=""image\/png"" \/>", RegexOptions.IgnoreCase)
                            opfText = rgx.Replace(opfText, "id=""file$1_jpg"" href=""media/file$1.jpg"" media-type=""image/jpeg"" />")
                            rgx = New Regex("id=""file([0-9]+)_gif"" href=""media\/file[0-9]+\.gif"" media-type=""image\/gif"" \/>", RegexOptions.IgnoreCase)
                            opfText = rgx.Replace(opfText, "id=""file$1_jpg"" href=""media/file$1.jpg"" media-type=""image/jpeg"" />")
                            rgx = New Regex("<meta name=""cover"" content=""cover_png"" \/>", RegexOptions.IgnoreCase)
                            opfText = rgx.Replace(opfText, "<meta content=""cover_jpg"" name=""cover"" />")
                            rgx = New Regex("<item properties=""cover-image"" id=""cover_png"" href=""media\/cover.png"" media-type=""image\/png"" \/>", RegexOptions.IgnoreCase)
                            opfText = rgx.Replace(opfText, "<item properties=""cover-image"" id=""cover_jpg"" href=""media/cover.jpg"" media-type=""image/jpeg"" />")
                        End If
                    End If
                End If

                ' add strings to the manifest for embedded media
                If embeddedAudioCount + embeddedVideoCount > 0 Then
                    Logger.Debug("add any embedded media to the manifest")
                    rgx = New Regex("</manifest>", RegexOptions.IgnoreCase)
                    opfText = rgx.Replace(opfText, EmbeddedMediaStringforManifest & "</manifest>")
                End If

                Dim opfWriter As New StreamWriter(EPUBcontent)
                opfWriter.WriteLine(opfText)
                opfWriter.Close()
                Logger.Debug("new content.opf written")
            End If
        End If


        'STEP 4 => clean up the unwanted headings and caption strings
        ' and add the title page and cover page to the manifest and spine
        For Each XHTMLfile As FileInfo In New DirectoryInfo(ExpandedPath & "\EPUB").GetFiles("*.xhtml")
            Logger.Debug("Cleaning " & XHTMLfile.Name)


            epubworkingtext.Clear()
            epubworkingtext.Append(File.ReadAllText(XHTMLfile.FullName))

            ' do some cleaning
            epubworkingtext.Replace("name=""generator"" content=""pandoc""", "name=""generatedBy"" content=""Northwind WordToEPUB " & ThisVersion _
                                  & " With Pandoc " & PandocVersion & """") ' mark this file as produced by the Save as EPUB utility
            epubworkingtext.Replace("<nav epub:type=""toc"" id=""toc"">", "<nav role=""doc-toc"" id=""toc"" epub:type=""toc"" aria-labelledby=""toc-title"">") ' add the role t the TOC
            epubworkingtext.Replace("<li id=""toc-li-1""><a href=""text/ch001.xhtml#section"" /></li>", "") ' removed weird extra table of contents item at end of contents list
            ' Every line break is removed from these files.
            epubworkingtext.Replace("<br />", "") ' breaks not allowed

            ' if required then add the accumulated page list nav to the file
            ' only add page list if page numbers required. 
            If GeneratePageNumbersFrom <> "NoPageNumbers" And nav <> "" Then
                nav = "<nav role=""doc-pagelist"" id=""page-list"" hidden=""hidden"" aria-label=""" _
                & LocalDocumentText(EPUBmetadataLanguageCode, "pagelist") _
                & """ epub:type = ""page-list"">" & vbCrLf & " <ol>" & vbCrLf & nav & " </ol>" & vbCrLf & "</nav>" & vbCrLf
                epubworkingtext.Replace("</body>", nav & vbCrLf & "</body>")
            End If

            fileText = epubworkingtext.ToString ' Now deal with the string version for the rest fo the size of this file

            ' put the designated language in and reflew the line in the new head tag
            Dim htmlTagRegex As New Regex("<html .*>")
            fileText = htmlTagRegex.Replace(fileText, "<html xmlns=""http://www.w3.org/1999/xhtml"" " _
                                & "xmlns:epub=""http://www.idpf.org/2007/ops"" xml:lang=""" _
                                & EPUBmetadataLanguageCode & """ lang=""" _
                                & EPUBmetadataLanguageCode & """  " & PageDirectionText & " >")

            ' remove the odd mathml in object tag which ought to be there as Office Math - just needs to be stirred.
            Dim mathElementRegex As New Regex("<math(.*?)</math>", RegexOptions.IgnoreCase)
            ' Non-greedy and without Singleline, so each math element on one line becomes the
            ' word MathSymbol. TOC entries taken from headings then hold no MathML.
            fileText = mathElementRegex.Replace(fileText, "MathSymbol")

            ' fix any ruby remaining in the file
            rgx = New Regex("@@rubycontent@@(.*?)@@rubybase@@(.*?)@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "$2")

            ' build nav from landmarks content found
            Dim landmarksstring As String = "<nav epub:type=""landmarks"" id=""landmarks"" aria-label=""" & LocalDocumentText(EPUBmetadataLanguageCode, "landmarks") & """ hidden=""hidden"">" & vbLf
            landmarksstring = landmarksstring & "<ol>" & vbLf

            If CoverImageInline Then
                landmarksstring = landmarksstring & "<li>" & vbLf
                landmarksstring = landmarksstring & "<a href=""text/cover.xhtml"" epub:type=""cover"">" & LocalDocumentText(EPUBmetadataLanguageCode, "cover") & "</a>" & vbLf
                landmarksstring = landmarksstring & "</li>" & vbLf
            End If
            If TitlePageInline Then
                landmarksstring = landmarksstring & "<li>" & vbLf
                landmarksstring = landmarksstring & "<a href=""text/title_page.xhtml"" epub:type = ""titlepage"">" & LocalDocumentText(EPUBmetadataLanguageCode, "titlepage") & "</a>" & vbLf
                landmarksstring = landmarksstring & "</li>" & vbLf
            End If

            If TOC Then
                landmarksstring = landmarksstring & "<li>" & vbLf
                If TOCTitle.Trim <> "" Then
                    ' add user selected label  to the landmark
                    landmarksstring = landmarksstring & "<a href=""nav.xhtml#toc"" epub:type=""frontmatter"">" & TOCTitle.Trim & "</a>" & vbLf
                Else
                    ' add language translated label  to the landmark
                    landmarksstring = landmarksstring & "<a href=""nav.xhtml#toc"" epub:type=""frontmatter"">" & LocalDocumentText(EPUBmetadataLanguageCode, "tableOfContentsTitle") & "</a>" & vbLf
                End If
                landmarksstring = landmarksstring & "</li>" & vbLf
            End If

            ' start of content
            landmarksstring = landmarksstring & "<li>" & vbLf
            ' Start of content always points at ch001.xhtml.
            landmarksstring = landmarksstring & "<a href=""text/ch001.xhtml"" epub:type=""bodymatter"">" & LocalDocumentText(EPUBmetadataLanguageCode, "startofcontent") & "</a>" & vbLf
            landmarksstring = landmarksstring & "</li>" & vbLf

            ' add in any custom tags identified by tagLandmarkMarker. 
            landmarksstring = landmarksstring & LandmarksList

            ' add to landmarks nav
            If EPUBAddMetadataPage And MetadataFile <> "" Then
                landmarksstring = landmarksstring & "<li>" & vbLf
                landmarksstring = landmarksstring & "<a href=""text/" & MetadataFile & """ epub:type=""contentinfo"">" & My.Resources.InformationAboutThisDigitalVersion & "</a>" & vbLf
                landmarksstring = landmarksstring & "</li>" & vbLf
            End If

            'end the landmarks nav
            landmarksstring = landmarksstring & "</ol>" & vbLf
            landmarksstring = landmarksstring & "</nav>" & vbLf

            ' replace the landmarks nav.
            Dim landmarknavStart, landmarksNavEnd As Integer
            Try
                ' Replaces the existing landmarks nav up to "</nav>" plus the one character
                ' after it (6+1). With no landmarks nav the start is 0, InStr throws on a
                ' start below 1, and the catch keeps the file as it was.
                landmarknavStart = InStr(fileText, "<nav epub:type=""landmarks""", CompareMethod.Binary)
                landmarksNavEnd = InStr(landmarknavStart, fileText, "</nav>", CompareMethod.Binary)
                fileText = Microsoft.VisualBasic.Left(fileText, landmarknavStart - 1) & landmarksstring & Microsoft.VisualBasic.Mid(fileText, landmarksNavEnd + 7)
            Catch ex As Exception
                Logger.Debug("Exception thrown when replacing landmark section in nav doc")
            End Try

            'remove any rubbish
            rgx = New Regex("{![{[](.*?)}!}", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "")

            If GeneratePageNumbersFrom <> "NoPageNumbers" Then
                'remove page tag numbers
                rgx = New Regex("{{{{(.*?)}}}}", RegexOptions.IgnoreCase)
                fileText = rgx.Replace(fileText, "")
            End If

            ' remove custom landmark tags from nav
            If My.Settings.tagLandmarkMarker.Trim.Length > 0 Then
                Dim tag As String = My.Settings.tagLandmarkMarker.Trim
                Dim opendelimiter As String = Microsoft.VisualBasic.Left(tag, 1)
                ' Landmark markers carried into TOC entries from headings are removed here.
                rgx = New Regex(tag & ".*" & opendelimiter & ".*" & opendelimiter)
                fileText = rgx.Replace(fileText, "")
            End If

            'remove alignment markers that do not get captured within styles for whatever reason.
            rgx = New Regex("@@@center@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "")
            rgx = New Regex("@@@left@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "")
            rgx = New Regex("@@@right@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "")

            ' find and get rid of the image tags
            q = 0
            ' Strips every img tag from these files, from "<img src=" up to its first ">".
            Do While q < fileText.Length
                p = Microsoft.VisualBasic.InStr(fileText, "<img src=", CompareMethod.Binary)
                If p > 0 Then
                    FirstString = Microsoft.VisualBasic.Mid(fileText, p, Microsoft.VisualBasic.InStr(Microsoft.VisualBasic.Mid(fileText, p), ">", CompareMethod.Binary))
                    fileText = Microsoft.VisualBasic.Left(fileText, p - 1) & Microsoft.VisualBasic.Mid(fileText, p + Microsoft.VisualBasic.Len(FirstString))
                Else
                    q = fileText.Length
                End If
            Loop

            rgx = New Regex("<strong>", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<b>")
            rgx = New Regex("</strong>", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "</b>")
            rgx = New Regex("<em>", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "<i>")
            rgx = New Regex("</em>", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "</i>")

            ' add new lines up to li levels in the TOC for previewing purposes
            rgx = New Regex("<li", RegexOptions.IgnoreCase)
            ' Puts each list item on its own line.
            fileText = rgx.Replace(fileText, vbLf & "<li")

            ' use the preferred stylesheet
            fileText = Replace(fileText, "<link rel=""stylesheet"" type=""text/css"" href=""styles/stylesheet1.css"" />", String.Concat("<link rel=""stylesheet"" type=""text/css"" href=""styles/", Path.GetFileName(EPUBCSS), """ />"))
            fileText = FormatXML(fileText, My.Settings.FormatXHTML, True)


            File.WriteAllText(XHTMLfile.FullName, fileText)
            Logger.Debug("Just wrote " & XHTMLfile.Name)

        Next

        ' also need to fix up the headings in the TOC.NCX file, whose markers are there with or
        ' without page numbers.
        If File.Exists(ExpandedPath & "\EPUB\toc.ncx") Then
            Logger.Debug("Cleaning toc.ncx")
            epubworkingtext.Clear()
            epubworkingtext.Append(File.ReadAllText(ExpandedPath & "\EPUB\toc.ncx"))
            fileText = epubworkingtext.ToString
            rgx = New Regex("{{{{(.*?)}}}}", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "")
            rgx = New Regex("@@rubycontent@@(.*?)@@rubybase@@(.*?)@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "$2")
            rgx = New Regex("@@@center@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "")
            rgx = New Regex("@@@left@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "")
            rgx = New Regex("@@@right@@@", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "")
            ' cleaning
            rgx = New Regex("{![{[](.*?)}!}", RegexOptions.IgnoreCase)
            fileText = rgx.Replace(fileText, "")
            File.WriteAllText(ExpandedPath & "\EPUB\toc.ncx", fileText)
            Logger.Debug("Just wrote a cleaned TOC.ncx")
        End If

        ' remove any cruft in the content.opf
        Logger.Debug("Cleaning content.opf")
        epubworkingtext.Clear()
        epubworkingtext.Append(File.ReadAllText(ExpandedPath & "\EPUB\content.opf"))
        fileText = epubworkingtext.ToString
        ' if this is a landscape cover then put the properties="svg" in instead of within the id
        rgx = New Regex("id=\x22cover_xhtml\x22(.*)properties=\x22svg\x22 />", RegexOptions.Singleline)
        fileText = rgx.Replace(fileText, "id=""cover_xhtml"" $1 />")
        fileText = FormatXML(fileText, My.Settings.FormatXHTML, True)
        File.WriteAllText(ExpandedPath & "\EPUB\content.opf", fileText)
        Logger.Debug("Just wrote a cleaned content.opf")

        ' replace writing direction
        If writingDirection = "tbRl" Or writingDirection = "tbLr" Then
            ' adjust the CSS to include rules for writing direction.
            ' NB -epub-writing-mode needed for pre EPUB 3.2 reading systems.
            Try
                ' Must run before the rename below, while the stylesheet still has its
                ' built-in name.
                Dim stylesheet As String = My.Computer.FileSystem.ReadAllText(ExpandedPath & "\EPUB\styles\stylesheet1.css")
                If Not stylesheet.Contains("writing-mode") Then
                    Dim rule = "html {"
                    If stylesheet.Contains("html{") Then
                        rule = "html{"
                    ElseIf stylesheet.Contains("HTML {") Then
                        rule = "HTML {"
                    ElseIf stylesheet.Contains("HTML{") Then
                        rule = "HTML{"
                    End If

                    Select Case writingDirection
                        Case "tbRl"
                            ' If none of the four forms of the html rule is present, Replace
                            ' changes nothing and no writing mode is added.
                            stylesheet = stylesheet.Replace(rule, "html { writing-mode: vertical-rl;" & vbLf & "       epub-writing-mode: vertical-rl;")
                        Case "tbLr"
                            stylesheet = stylesheet.Replace(rule, "html { writing-mode: vertical-lr;" & vbLf & "       epub-writing-mode: vertical-lr;")
                    End Select
                    My.Computer.FileSystem.WriteAllText(ExpandedPath & "\EPUB\styles\stylesheet1.css", stylesheet, False)
                End If
            Catch ex As Exception
                Logger.Debug("Exception thrown when adding writing direction to EPUB stylesheet: " & ex.Message)
            End Try
        End If

        'add background and foreground colors to CSS for user's preference
        Try
            'rename the CSS file with the name chosen by the user right at the end 
            My.Computer.FileSystem.RenameFile(ExpandedPath & "\EPUB\styles\stylesheet1.css", Path.GetFileName(EPUBCSS))
            Logger.Debug("CSS file renamed")

            ' append colours to the stylesheet
            If addColorsToCSS <> "" Then
                Try
                    ' True appends the colour rules to the end of the renamed stylesheet.
                    My.Computer.FileSystem.WriteAllText(ExpandedPath & "\EPUB\styles\" & Path.GetFileName(EPUBCSS), addColorsToCSS, True)
                Catch ex As Exception
                    Logger.Debug("Exception thrown when appening the colors to CSS : " & ex.Message)
                End Try
            End If
        Catch ex As Exception
            VerboseMessage(My.Resources.Resource.FrmSaveAsEPUB_FettleEpub_Error_substituting_the_CSS & vbCrLf & ex.Message)
        End Try

        ' rezip the epub
        AllClear(Output)
        Try
            Using zip1 As ZipFile = New ZipFile()
                ' Keeps DotNetZip from writing the Windows time extra field, which the EPUB
                ' container rules do not allow on the mimetype entry.
                zip1.EmitTimesInWindowsFormatWhenSaving = False
                ' mimetype is added first and stored uncompressed at the root, because EPUB
                ' readers expect it as the first, uncompressed entry.
                zip1.AddFile(ExpandedPath & "\" & "mimetype", "\").CompressionLevel = Ionic.Zlib.CompressionLevel.None
                zip1.AddDirectory(ExpandedPath & "\" & "EPUB", "\EPUB")
                zip1.AddDirectory(ExpandedPath & "\" & "META-INF", "\META-INF")
                zip1.Save(Output)
                zip1.Dispose()
            End Using
        Catch ex1 As Exception
            MessageBox.Show($"Exception While zipping {ex1.Message}")
        End Try

        Logger.Debug(My.Resources.Resource.FrmSaveAsEPUB_FettleEpub_EPUB_packaged_up_again)
        Return 0
    End Function


End Class
