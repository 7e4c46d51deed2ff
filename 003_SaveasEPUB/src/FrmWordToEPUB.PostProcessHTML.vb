Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Save_as_EPUB.SharedCode

Partial Public Class FrmWordToEPUB
    Inherits System.Windows.Forms.Form

    Public Function PostProcessHTML(HTMLfolder As String) As Integer

        'this routine handles some of the formatting of the HTML output

        Dim fileConvertedImage As Boolean = False

        If Directory.Exists(HTMLfolder & "\media") Then
            Dim media As DirectoryInfo = New DirectoryInfo(HTMLfolder & "\media")
            ' GetFiles returns a fixed array, so renaming and creating files inside the loop does
            ' not affect the iteration.
            For Each fi As FileInfo In media.GetFiles()
                Dim imageFile As String = fi.FullName
                If customimagefilename <> "image" Then
                    'Strip off the image text from this filename to have sequential images starting at 1 so will be image1.jpg
                    Dim f As String = System.IO.Path.GetFileNameWithoutExtension(imageFile)
                    Try
                        ' Drops the first five characters, the "image" prefix. For example,
                        ' "image12" gives "12", and the file is renamed to the custom name plus
                        ' "12" with the same extension. A name shorter than five characters
                        ' throws, is logged, and is kept whole.
                        f = f.Substring(5)
                    Catch ex As Exception
                        logger.Debug("Exception thrown extracting image number")
                    End Try
                    ' RenameFile takes a bare file name, not a path.
                    My.Computer.FileSystem.RenameFile(imageFile, customimagefilename & f & fi.Extension)
                    ' fi still points at the old path, so imageFile is updated for the conversion
                    ' below. fi.Extension is unchanged by the rename.
                    imageFile = Path.GetDirectoryName(imageFile) & "\" & customimagefilename & f & fi.Extension
                End If
                ' WebP mode takes precedence and also converts jpg and jpeg when convertAllImages
                ' is set. JPG mode below leaves those files as they are.
                If EPUBDefaultImageConversionType = "WebP" And (fi.Extension = ".wmf" Or fi.Extension = ".emf" Or fi.Extension = ".tif" Or fi.Extension = ".tiff" Or fi.Extension = ".bmp" Or (convertAllImages And (fi.Extension = ".png" Or fi.Extension = ".gif" Or fi.Extension = ".jpg" Or fi.Extension = ".jpeg"))) Then
                    'Convert images to WEBP
                    Dim webpFile As String = Path.GetDirectoryName(imageFile) & "\" & Path.GetFileNameWithoutExtension(imageFile) & ".webp"
                    If ConvertImageToWebP(imageFile, webpFile) Then
                        ' The original is deleted only after a successful conversion. On failure
                        ' it stays.
                        File.Delete(imageFile)
                        ' The progress message is shown once per run. fileConvertedImage later
                        ' decides whether image paths are rewritten.
                        If Not fileConvertedImage Then
                            fileConvertedImage = True
                            VerboseMessage(My.Resources.ConvertingImages)
                        End If
                        logger.Debug("Converted image " & imageFile & " to " & webpFile)
                    End If
                ElseIf fi.Extension = ".wmf" Or fi.Extension = ".emf" Or fi.Extension = ".tif" Or fi.Extension = ".tiff" Or fi.Extension = ".bmp" Or (convertAllImages And (fi.Extension = ".png" Or fi.Extension = ".gif")) Then
                    'Convert all images to JPG where possible
                    Dim jpgFile As String = Path.GetDirectoryName(imageFile) & "\" & Path.GetFileNameWithoutExtension(imageFile) & ".jpg"
                    If ConvertImageToJPG(imageFile, jpgFile) Then
                        File.Delete(imageFile)
                        If Not fileConvertedImage Then
                            fileConvertedImage = True
                            VerboseMessage(My.Resources.ConvertingImages)
                        End If
                        logger.Debug("Converted image " & imageFile & " to " & jpgFile)
                    End If
                End If
            Next
        End If

        Dim fileContents As StringBuilder = New StringBuilder
        Dim pgDirection As String = ""
        ' The leading space lets the attribute be inserted straight into the tag.
        If EPUBPageDirection = "rtl" Then pgDirection = " dir=" & Chr(34) & "rtl" & Chr(34)
        fileContents.Clear()
        'This test of the word generated html is a temp file so do not convert to use of HTMLFile class
        fileContents.Append(File.ReadAllText(HTMLfolder & "\\WordToHTML.html"))
        ' Only an exact match of this opening tag text gets the dir attribute. Any other form is
        ' left unchanged.
        If pgDirection <> "" Then fileContents.Replace("<html xmlns=" & Chr(34) & "http://www.w3.org/1999/xhtml" & Chr(34) & " xmlns:epub = " & Chr(34) & "http://www.idpf.org/2007/ops" & Chr(34) & " ", "<html xmlns=" & Chr(34) & "http://www.w3.org/1999/xhtml" & Chr(34) & " xmlns:epub = " & Chr(34) & "http://www.idpf.org/2007/ops" & Chr(34) & " " & pgDirection & " ")

        ' The MathJax script is added only for MathML output, when math was found and the setting
        ' is on.
        If EPUBMathStyle = "MathML" And mathDetected And My.Settings.HTMLMathJax Then
            fileContents.Replace("</head>", "    <script src=" & Chr(34) & "https://cdn.jsdelivr.net/npm/mathjax@3/es5/tex-mml-chtml.js" & Chr(34) & " type=" & Chr(34) & "text/javascript" & Chr(34) & "></script>" & vbNewLine & "</head>")
        End If

        ' Drops a line break placed immediately after the opening tag. Only an LF line ending
        ' matches.
        fileContents.Replace("<h1><br />" & vbLf, "<h1>")
        fileContents.Replace("<h2><br />" & vbLf, "<h2>")
        fileContents.Replace("<h3><br />" & vbLf, "<h3>")
        fileContents.Replace("<h4><br />" & vbLf, "<h4>")
        fileContents.Replace("<h5><br />" & vbLf, "<h5>")
        fileContents.Replace("<h6><br />" & vbLf, "<h6>")

        'sanitize raw blockquote tags until we find a way to add lang and cite values
        fileContents.Replace("<blockquote>", "")
        fileContents.Replace("</blockquote>", "")

        'Convert marked up tags to semantic tags e.g.<p><cite>pre-wrapped paragraph with inline text to <cite>post-wrapped paragraph</p>
        'Use your own tags for word, pre and post paragraphs here if you want to replace the example ones.
        'pre and post "phrase/inline"" elements are converted in a different step.

        'Horizontal rule tags -> currently using @hr@ in doc => <p>@hr@</p> => <hr />
        Dim tagHrMarker As String = My.Settings.tagHrMarker.Trim
        ' A blank setting falls back to the default marker.
        If tagHrMarker = "" Then tagHrMarker = "@hr@"
        'Tidy up any split tags
        fileContents.Replace(tagHrMarker & "</p>" & vbCrLf & "<p>" & tagHrMarker, "</p>" & vbCrLf & "<p>" & tagHrMarker)
        'Remove duplicate @hr@ tags
        fileContents.Replace(tagHrMarker & tagHrMarker, tagHrMarker)
        'Remove any stray markers on their own lines
        fileContents.Replace("</span>" & tagHrMarker & "</p>", "</span></p>" & vbLf & "<p>" & tagHrMarker & "</p>")
        'process hr on its own line as default hr tags cause problems with ereaders
        'other then kindle
        fileContents.Replace("<p>" & tagHrMarker & "</p>", "<hr />")
        ' This runs after the whole-paragraph rule above; in the other order "<p>@hr@</p>" would
        ' become "<p></p><hr />".
        fileContents.Replace(tagHrMarker & "</p>", "</p><hr />")

        'replace alt tag word marker of alt="@@@DECORATIVE@@@" with empty alt tag and role=presentation
        fileContents.Replace("alt=" & Chr(34) & "@@@DECORATIVE@@@" & Chr(34), "alt=" & Chr(34) & Chr(34) & " role=" & Chr(34) & "presentation" & Chr(34))

        ' Self-contained HTML has the quotes inside the markers as &quot;
        fileContents = New StringBuilder(Regex.Replace(fileContents.ToString, "\{!.[^}]*\}!\}", Function(m) m.Value.Replace("&quot;", Chr(34))))
        'Ensure fix for <p> before block formatting codes e.g. if we wrap a list item in dd and dt then pandoc inserts a <p> before the dd
        fileContents.Replace("<p>{![", "<p ") 'will convert the <p><!p> to a simple <p> so all cases can be oprocessed together below
        ' This runs after the "<p>{![" rule and before the bracket conversions. A subtitle class
        ' directly after "<p>" becomes a class on that paragraph, and one anywhere else is
        ' removed. Example: '<p>{![class="x"}!}Text' ends as '<p class="x">Text'.
        fileContents.Replace("{![class=" & Chr(34) & "subtitle" & Chr(34) & "}!}", "")
        fileContents = New StringBuilder(MappedClassOnHeadings(fileContents.ToString))
        ' The table of contents names a mapped heading without its marker.
        fileContents = New StringBuilder(Regex.Replace(fileContents.ToString, "(<a [^>]*>)\{!\[[^}]*\}!\}", "$1"))
        fileContents.Replace("{!{", "<")
        fileContents.Replace("}!}", ">")

        'handle rogue <br /> tags that may occur outside of the text - not actually an issue but display incorrectly
        fileContents.Replace("<p><br /></p>", "<br />")

        'fix up dd dt tags so within paragraph or listing
        fileContents.Replace("<p><dd>", "<dd>")
        ' Unwrapping dd and dt here makes them direct children of the section, which the dl
        ' grouping further down requires.
        fileContents.Replace("</dd></p>", "</dd>")
        fileContents.Replace("<p><dt>", "<dt>")
        fileContents.Replace("</dt></p>", "</dt>")

        'Sanitize user entered badly nested cites
        fileContents.Replace("</cite><cite>", "")

        For i As Integer = 1 To 9
            fileContents.Replace("<p> @@[Heading", "<p>@@[Heading")
            ' Example: "<p>@@[Heading2]@@Intro@@[/Heading2]@@</p>" becomes "<h2>Intro</h2>".
            fileContents.Replace("<p>@@[Heading" & i.ToString & "]@@", "<h" & i.ToString & ">")
            fileContents.Replace("@@[/Heading" & i.ToString & "]@@</p>", "</h" & i.ToString & ">")
        Next i

        'Handle user entered marked up asides
        fileContents.Replace("<span dir=" & Chr(34) & "rtl" & Chr(34) & ">[</span>@@aside@@<span dir=" & Chr(34) & "rtl" & Chr(34) & ">]", "@@aside@@<span dir=" & Chr(34) & "rtl" & Chr(34) & ">")
        fileContents.Replace("<p>@@aside@@", "<aside>" & vbLf & "<p>")
        ' In right-to-left text the brackets around the aside markers arrive in their own rtl
        ' spans. This replacement and the one before the opening rule drop them, so the marker
        ' follows "<p>" and the next rule matches.
        fileContents.Replace("<span dir=" & Chr(34) & "rtl" & Chr(34) & ">[</span>@@/aside@@<span dir=" & Chr(34) & "rtl" & Chr(34) & ">]", "@@/aside@@<span dir=" & Chr(34) & "rtl" & Chr(34) & ">")
        fileContents.Replace("<p>@@/aside@@", "</aside><p>")
        ' Drops an empty paragraph left after a closing aside.
        fileContents.Replace("</aside><p></p>", "</aside>")
        Dim whtml As String = fileContents.ToString
        ' A heading whose style is mapped to a class keeps the class: '<p class="x">@@[Heading2]@@' becomes '<h2 class="x">'.
        whtml = Regex.Replace(whtml, "<p( [^>]*)>@@\[Heading([1-9])\]@@", "<h$2$1>")
        Dim asideCount As Integer = 1
        ' Replace with count 1 labels only the first bare "<aside>", and the labelled tag no
        ' longer matches. The loop therefore ends once every aside is numbered 1, 2, 3 in document
        ' order.
        Do While InStr(whtml, "<aside>") > 0
            whtml = Replace(whtml, "<aside>", "<aside aria-label=" & Chr(34) & LocalDocumentText(EPUBmetadataLanguageCode, "aside") & " " & asideCount & Chr(34) & ">", 1, 1)
            asideCount += 1
        Loop

        ' InStr returns a 1-based position, and 0 when the text is absent. The .NET string methods
        ' below are 0-based, and the arithmetic in this loop depends on that offset of one.
        Dim TableCaptionPos As Integer = InStr(whtml, "@@@CAPTION@@@")
        Do While TableCaptionPos > 0
            Dim tblFigureDone As Boolean = False
            ' InStr gave a 1-based position, so Left(pos - 1) keeps everything before
            ' "@@@CAPTION@@@" and Right(length - pos - 12) keeps everything after its 13
            ' characters. With the marker gone, TableCaptionPos used as a 0-based index points one
            ' past the first character that followed the marker. The caption's "</p>" starts at
            ' TableCaptionPos - 1, so TableCaptionPos + 3 is the first character after it. Every
            ' pass deletes one marker, so the loop ends even when no branch below matches.
            whtml = Strings.Left(whtml, TableCaptionPos - 1) & Strings.Right(whtml, whtml.Length - TableCaptionPos - 12)
            ' pSt is the 0-based start of the caption's own "<p>". The caption text runs from pSt
            ' + 3 up to where the marker stood. Example: "<p>Table 1@@@CAPTION@@@</p>" gives
            ' "<figcaption>Table 1</figcaption>".
            Dim pSt As Integer = whtml.LastIndexOf("<p>", TableCaptionPos)
            Dim tblCaption As String = "<figcaption>" & whtml.Substring(pSt + 3, TableCaptionPos - pSt - 4) & "</figcaption>"
            'Check this is an image inside a paragraph
            If whtml.Substring(pSt - 9, 9) = Chr(34) & " /></p>" & vbLf Then
                'We have nested paragraphs
                Dim pStImg As Integer = whtml.LastIndexOf("<p>", pSt - 9)
                ' The 9 characters just checked are the end of a self-closed img tag, then "</p>"
                ' and a line feed, so an image paragraph ends directly before the caption. The
                ' slice stops one short of pSt to leave out that line feed. imgTxt then drops the
                ' trailing "</p>".
                Dim p1 As String = whtml.Substring(pStImg, pSt - pStImg - 1)
                'Need to locate the start of a graphic
                Dim stImg As Integer = p1.LastIndexOf("<img src=" & Chr(34))
                If stImg > -1 Then
                    Dim imgTxt As String = p1.Substring(stImg, p1.Length - stImg - 4)
                    ' Dropping the first and last characters leaves the tag body. A "<" or ">"
                    ' inside means the slice spans more than one tag, so the paragraph is left for
                    ' the branches below.
                    Dim fn As String = imgTxt.Substring(1, imgTxt.Length - 2)
                    'Put in a sense check here to ensure we don't have junk filename
                    If fn.IndexOf("<") = -1 And fn.IndexOf(">") = -1 Then
                        'Set the caption as a figure
                        'create paragraph before image if it exists and add end para to end 
                        Dim img As String = whtml.Substring(pStImg, stImg)
                        Dim imgP As String = ""
                        Dim imgPend As String = ""
                        ' Text before the image in the same paragraph is kept in its own paragraph
                        ' inside the figure. A bare "<p>" of length 3 is dropped.
                        If Strings.Left(img, 3) = "<p>" And img.Length > 3 Then
                            imgP = img
                            imgPend = "</p>"
                        End If
                        Dim revisedFigure As String = "<figure>" & imgP & imgTxt & imgPend & tblCaption & "</figure>"
                        ' The remainder starts after the caption's "</p>", so both the image
                        ' paragraph and the caption paragraph are replaced by the figure.
                        whtml = Strings.Left(whtml, pStImg) & revisedFigure & Strings.Right(whtml, whtml.Length - TableCaptionPos - 3)
                        tblFigureDone = True
                    End If
                End If
            End If
            If Not tblFigureDone Then
                'If not an image inside a paragraph
                If whtml.Substring(TableCaptionPos + 3, 14) = vbLf & "<p><img src=" & Chr(34) Then
                    'Found an image inside a paragraph so just extract the image <img src="number" alt=""/>
                    Dim stPos As Integer = TableCaptionPos + 7
                    ' stPos skips "</p>", the line feed and "<p>" to land on "<img". endPos is the
                    ' ">" that closes the img tag.
                    Dim endPos As Integer = whtml.IndexOf(">", stPos + 4)
                    Dim imgInsidePara As String = whtml.Substring(stPos, endPos - stPos + 1)
                    Dim figureHTML = "<figure>" & tblCaption & imgInsidePara & "</figure>"
                    ' When the image fills the whole paragraph, its "</p>" (4 characters) is
                    ' dropped. Otherwise a new "<p>" opens so the rest of that paragraph stays
                    ' wrapped. In this form the caption comes before the image.
                    If whtml.Substring(endPos + 1, 4) = "</p>" Then
                        whtml = Strings.Left(whtml, pSt) & figureHTML & Strings.Right(whtml, whtml.Length - endPos - 5)
                    Else
                        whtml = Strings.Left(whtml, pSt) & figureHTML & "<p>" & Strings.Right(whtml, whtml.Length - endPos - 1)
                    End If
                    tblFigureDone = True
                End If
            End If

            ' "</table>" plus a line feed is 9 characters, which means a table ends directly
            ' before the caption paragraph. In that case the caption is placed after the table.
            If Not tblFigureDone Then
                'If not an image inside a table
                If whtml.Substring(pSt - 9, 9) = "</table>" & vbLf Then
                    'We have a table directly before a paragraph
                    Dim stPos As Integer = whtml.LastIndexOf("<table>", pSt - 9)
                    If stPos > -1 Then
                        Dim tbl As String = whtml.Substring(stPos, pSt - stPos - 1)
                        Dim revisedFigure As String = "<figure>" & tbl & tblCaption & "</figure>"
                        whtml = Strings.Left(whtml, stPos) & revisedFigure & Strings.Right(whtml, whtml.Length - TableCaptionPos - 3)
                        tblFigureDone = True
                    End If
                End If
            End If

            If Not tblFigureDone Then
                'If directly inside a table
                If whtml.Substring(TableCaptionPos + 3, 8) = vbLf & "<table>" Then
                    'Found a table directly following table caption indicator
                    Dim stPos As Integer = TableCaptionPos + 4
                    If stPos > -1 Then
                        ' IndexOf returns -1 when there is no "</table>", and adding 8 makes that
                        ' 7. The check below therefore needs a value above 8.
                        Dim endPos As Integer = whtml.IndexOf("</table>", stPos) + 8
                        If endPos > 8 Then
                            Dim tbl As String = whtml.Substring(stPos, endPos - stPos + 1)
                            Dim revisedFigure As String = "<figure>" & tblCaption & tbl & "</figure>"
                            whtml = Strings.Left(whtml, pSt) & revisedFigure & Strings.Right(whtml, whtml.Length - endPos - 1)
                        End If
                        tblFigureDone = True
                    End If
                End If
            End If
            TableCaptionPos = InStr(whtml, "@@@CAPTION@@@")
        Loop

        'Table Formatting
        'Convert simple tables with tblHeader captions to have th tags for accessibility
        'Get all tables
        Dim tb As Integer = InStr(whtml, "<table>")
        ' tb and te are 1-based InStr positions, and 0 means not found.
        Do While tb > 0
            Dim te As Integer = InStr(tb, whtml, "</table>")
            ' te is the 1-based start of "</table>", so this slice takes the table plus the one
            ' character after it. Mid(te + 9) resumes just past that character, so the character
            ' travels inside tableStr and is not lost.
            Dim tableStr As String = whtml.Substring(tb - 1, te - tb + 9)
            If tableStr.Contains("<caption>tblHeader") Then
                'This table has a header row containing tblHeader - this does not display correctly in Kindle so convert
                logger.Debug("*** adding header row markup Before: " & tableStr)
                ' Without Singleline, "." does not cross line breaks, so this removes only the
                ' caption on its line, together with its tblHeader text.
                Dim objRegEx As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("(.*)<caption>tblHeader(.*)</caption>(.*)", RegexOptions.IgnoreCase)
                tableStr = objRegEx.Replace(tableStr, "$1$3")
                objRegEx = New Text.RegularExpressions.Regex("<th>", RegexOptions.IgnoreCase)
                tableStr = objRegEx.Replace(tableStr, "<th scope=" & Chr(34) & "col" & Chr(34) & ">")
                logger.Debug("*** After: " & tableStr)
                whtml = Strings.Left(whtml, tb - 1) & tableStr & Mid(whtml, te + 9)
            Else
                ' Order matters in the replacements below. The existing "<tbody>" goes first, then
                ' "<thead>" becomes "<tbody>", so header rows and body rows end up in one tbody
                ' closed by the original "</tbody>".
                logger.Debug("*** removing header row Before: " & tableStr)
                'Replace </thead and <thead with <tbody>
                tableStr = tableStr.Replace("<tbody>", "")
                tableStr = tableStr.Replace("</thead>", "")
                tableStr = tableStr.Replace("<thead>", "<tbody>")
                'Then replace the th's with tds
                tableStr = tableStr.Replace("<th>", "<td>")
                tableStr = tableStr.Replace("<th ", "<td ")
                tableStr = tableStr.Replace("</th>", "</td>")
                'Finally fix the user entered header row class
                tableStr = tableStr.Replace("<tr class=" & Chr(34) & "header" & Chr(34) & ">", "<tr class=" & Chr(34) & "even" & Chr(34) & ">")
                logger.Debug("*** After: " & tableStr)
                whtml = Strings.Left(whtml, tb - 1) & tableStr & Mid(whtml, te + 9)
            End If
            ' Searching from tb + 8 skips the table just rewritten. Its start stays at tb even
            ' though its length may have changed.
            tb = InStr(tb + 8, whtml, "<table>")
        Loop

        'add page numbers if required
        If GeneratePageNumbersFrom <> "NoPageNumbers" Then
            'So long as the first page number is before the first heading use it as the page number of that heading
            'Check for page no. at start of title which indicates from earlier file
            Dim stTag As String = "{{{{"
            Dim enTag As String = "}}}}"
            Dim pdX As Integer = InStr(whtml, "<title>" & stTag)
            If pdX > 0 Then
                ' Keeps "<title>" (pdX + 6 characters from a 1-based position). It then drops
                ' everything up to and including the first "}}}}" in the file, which removes a
                ' page marker at the start of the title.
                whtml = Strings.Left(whtml, pdX + 6) & Strings.Right(whtml, Len(whtml) - InStr(whtml, enTag) - 3)
            End If
            'check for page numbers at start of headings and remove and associate with the heading e.g.
            '<h1 id="heading_id_2"><p>Chapter 1 - the early years</p>{{{{2}}}}</h1>---becomes <h1 id="heading_id_2"><p>2</p>Chapter 1 - the early years</h1>
            If Regex.Matches(whtml, stTag & ".*" & enTag).Count > 0 Then
                'Get all headings containing a page number
                Dim html As String = whtml
                For Each headingMatch As System.Text.RegularExpressions.Match In
                Regex.Matches(html, "<h[1-6].*?</h[1-6]>", RegexOptions.Singleline)

                    'Get page number
                    Dim matchPage As MatchCollection = Regex.Matches(headingMatch.Value, stTag & "(.*)" & enTag)
                    If matchPage.Count > 0 Then
                        ' Groups(0) is the whole match with its braces, e.g. "{{{{2}}}}". The
                        ' marker is moved into a paragraph before the heading while still in brace
                        ' form, so the loop below turns it into a page-break span.
                        Dim pageNumber As String = matchPage(0).Groups(0).Value
                        logger.Debug(headingMatch.Value & " found page " & pageNumber)
                        'Remove the page number
                        Dim objRegEx As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("(.*)" & pageNumber & "(.*)", RegexOptions.IgnoreCase)
                        Dim newPageTag As String = "<p>" + pageNumber + "</p>" + headingMatch.Value.Replace(pageNumber, "")
                        logger.Debug("Replacement " & newPageTag)
                        ' Every identical copy of this heading text is rewritten, not just this
                        ' one.
                        whtml = whtml.Replace(headingMatch.Value, newPageTag)

                    End If

                Next headingMatch
            End If

            ' Each pass finds the first remaining "{{{{" after pdX, since replaced markers no
            ' longer match. pdX moves onto a marker that has no closing tag, so the search goes on
            ' past it, and jumps to the length when no opening tag is left, so the loop always
            ' ends.
            Do While pdX < whtml.Length
                Dim pdX2 As Integer = InStr(pdX + 1, whtml, stTag)
                If pdX2 > 0 Then
                    ' The window after "{{{{" grows 20 characters at a time, starting at 40 and
                    ' stopping at 320.
                    Dim ln As Integer = 20
                    Dim s As String = ""
                    'Search for page no. in 20 character chunks from here
                    Do Until InStr(s, enTag) > 0 Or ln > 300
                        ln += 20
                        s = Mid(whtml, pdX2 + 4, ln)
                    Loop
                    If InStr(s, enTag) > 0 Then
                        'first a sense check using heuristics on the page number found to value in case this is inline code
                        If Strings.Left(s, 7) = "<br />" & vbLf Then s = Mid(s, Len("<br />" & vbLf) + 1)
                        s = Strings.Left(s, InStr(s, enTag) - 1)
                        ' rLen runs from pdX2 through the closing tag, so the replaced range
                        ' covers the raw marker including any inner markup and a line break that
                        ' opens it. Example: "{{{{12}}}}" gives 6 + 4 = 10, and Mid(pdX2 + 10)
                        ' resumes after the closing braces.
                        Dim rLen As Integer = InStr(Mid(whtml, pdX2), enTag) - 1 + Len(enTag)
                        'remove any enclosed tags <anything></anything) and replace inner HTML
                        Dim objRegEx As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("<(.*?)>", RegexOptions.IgnoreCase)
                        s = objRegEx.Replace(s, "")
                        Dim AnchorTag As String
                        If EPUBVisiblePageNumbers Then
                            ' The id takes the page text, e.g. "page12". The visible text is
                            ' wrapped in the configured prefix and suffix.
                            AnchorTag = "<span role=" & Chr(34) & "doc-pagebreak" & Chr(34) & " id=" & Chr(34) & "page" & s & Chr(34) & " aria-label=" & Chr(34) & LocalDocumentText(EPUBmetadataLanguageCode, "page") & " " & s & Chr(34) & ">" & EPUBPageNumberPrefix & s & EPUBPageNumberSuffix & "</span>"
                        Else
                            AnchorTag = "<span role=" & Chr(34) & "doc-pagebreak" & Chr(34) & " id=" & Chr(34) & "page" & s & Chr(34) & " aria-label=" & Chr(34) & LocalDocumentText(EPUBmetadataLanguageCode, "page") & " " & s & Chr(34) & "></span>"
                        End If
                        whtml = Strings.Left(whtml, pdX2 - 1) & AnchorTag & Mid(whtml, pdX2 + rLen)
                    Else
                        pdX = pdX2
                    End If
                Else
                    pdX = whtml.Length
                End If
            Loop
        End If

        logger.Debug("Removing any custom landmark tags")
        If My.Settings.tagLandmarkMarker.Trim <> "" Then
            Dim marker As String = My.Settings.tagLandmarkMarker.Trim
            Dim mrk As String = Strings.Left(marker, 1)
            ' The first character of the marker also closes each of the two fields that follow it.
            ' The setting text is used as a regular expression pattern as it stands.
            Dim objRegEx As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex(marker & "(.*)" & mrk & "(.*)" & mrk)
            whtml = objRegEx.Replace(whtml, "")
        End If

        'Get rid of any empty headings before a good heading essentially heading followed by a dirty heading tag
        Dim objHeadEx As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("<h[1-9][^>]*></h[1-9]>", RegexOptions.IgnoreCase)
        ' Removes empty headings, including ones that carry attributes.
        whtml = objHeadEx.Replace(whtml, "")

        'Use the first heading in the file for the title. This approach handles converting entities
        Dim st As String = ""
        Dim hn As Integer = 1
        ' Headings are tried by level, h1 first. The title therefore comes from the first closing
        ' tag of the highest level present, not from the first heading in the file.
        Do While st = "" And hn <= 9
            Dim headingEndPos As Integer = whtml.IndexOf("</h" & hn.ToString & ">")
            If headingEndPos > 0 Then
                st = Trim(Strings.Left(whtml, headingEndPos))
                Dim objReplace As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("<br />", RegexOptions.IgnoreCase)
                st = objReplace.Replace(st, " ")
                ' Peels off trailing closing tags such as "</a>" so the last text run of the
                ' heading is what remains.
                Do While st.Substring(st.Length - 1) = ">"
                    st = Trim(Strings.Left(st, st.LastIndexOf("<")))
                Loop
                st = st.Substring(st.LastIndexOf(">") + 1)
                objReplace = New Text.RegularExpressions.Regex(Chr(10), RegexOptions.IgnoreCase)
                st = Trim(objReplace.Replace(st, ""))
                ' A placeholder keeps st non-empty, so the search stops at this level even when
                ' the heading has no text.
                If st = "" Then st = "EmptyFirstHeading"
            Else
                hn += 1
            End If
        Loop
        If st <> "" Then
            logger.Debug(st)
            Dim objtReplace As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("<title>(.*)</title>", RegexOptions.IgnoreCase)
            whtml = objtReplace.Replace(whtml, "<title>" & st.Replace("$", "$$") & "</title>")
        Else
            logger.Debug("No heading found in this file")
        End If


        'Convert centre and right formatted paragraphs, headings and captions to respective styles
        Dim objRegExtxt As Text.RegularExpressions.Regex
        objRegExtxt = New Text.RegularExpressions.Regex("<p>@@@center@@@", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "<p style=" & Chr(34) & "text-align:center;" & Chr(34) & ">")
        ' $1 keeps the level and any attributes. For example, '<h2 id="x">@@@center@@@' becomes
        ' '<h2 id="x" style="text-align:center;">'.
        objRegExtxt = New Text.RegularExpressions.Regex("<h(.*)>@@@center@@@", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "<h$1 style=" & Chr(34) & "text-align:center;" & Chr(34) & ">")
        objRegExtxt = New Text.RegularExpressions.Regex("<figcaption>@@@center@@@", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "<figcaption style=" & Chr(34) & "text-align:center;" & Chr(34) & ">")
        objRegExtxt = New Text.RegularExpressions.Regex("<p>@@@left@@@", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "<p style=" & Chr(34) & "text-align:left;" & Chr(34) & ">")
        objRegExtxt = New Text.RegularExpressions.Regex("<h(.*)>@@@left@@@", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "<h$1 style=" & Chr(34) & "text-align:left;" & Chr(34) & ">")
        objRegExtxt = New Text.RegularExpressions.Regex("<figcaption>@@@left@@@", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "<figcaption style=" & Chr(34) & "text-align:left;" & Chr(34) & ">")
        objRegExtxt = New Text.RegularExpressions.Regex("<p>@@@right@@@", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "<p style=" & Chr(34) & "text-align:right;" & Chr(34) & ">")
        objRegExtxt = New Text.RegularExpressions.Regex("<h(.*)>@@@right@@@", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "<h$1 style=" & Chr(34) & "text-align:right;" & Chr(34) & ">")
        objRegExtxt = New Text.RegularExpressions.Regex("<figcaption>@@@right@@@", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "<figcaption style=" & Chr(34) & "text-align:right;" & Chr(34) & ">")
        'Remove any non-formatting markers
        objRegExtxt = New Text.RegularExpressions.Regex("@@@center@@@", RegexOptions.IgnoreCase)
        ' This runs after the element-specific rules, so markers anywhere else are dropped rather
        ' than turned into styles.
        whtml = objRegExtxt.Replace(whtml, "")
        objRegExtxt = New Text.RegularExpressions.Regex("@@@left@@@", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "")
        objRegExtxt = New Text.RegularExpressions.Regex("@@@right@@@", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "")

        'Convert pandoc converted <strong> to <b> and <emphasis> to <i>
        'These tags are added into the text as <strong-w2e> and </strong-w2e> for bold and <emphasis-w2e> </emphasis-w2e> for italic
        'Convert pandoc markup <strong> into <b> bold - replace any raw <strong> tags from overlapping structures in the file
        objRegExtxt = New Text.RegularExpressions.Regex("<strong>", RegexOptions.IgnoreCase)
        ' Order matters here. All strong and em tags become b and i first, so the w2e pairs below
        ' are found wrapped in b or i and turned back into strong and em. Direct formatting thus
        ' ends as b and i, and Word character styles as strong and em.
        whtml = objRegExtxt.Replace(whtml, "<b>")
        objRegExtxt = New Text.RegularExpressions.Regex("</strong>", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "</b>")

        'Convert pandoc markup <emphasis> into <i> italic - replace any raw <emphasis> tags from overlapping structures in the file
        objRegExtxt = New Text.RegularExpressions.Regex("<em>", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "<i>")
        objRegExtxt = New Text.RegularExpressions.Regex("</em>", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "</i>")

        'Convert strong-w2e and emphasis-w2e markup created by Word character formatting
        objRegExtxt = New Text.RegularExpressions.Regex("<b><strong-w2e>(.*?)</strong-w2e></b>", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "<strong>$1</strong>")
        ' The pattern has no "<", so it renames opening and closing tags alike. It catches w2e
        ' tags that were not wrapped in b.
        objRegExtxt = New Text.RegularExpressions.Regex("strong-w2e>", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "strong>")
        objRegExtxt = New Text.RegularExpressions.Regex("<i><emphasis-w2e>(.*?)</emphasis-w2e></i>", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "<em>$1</em>")
        objRegExtxt = New Text.RegularExpressions.Regex("emphasis-w2e>", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "em>")

        'Replace any simple th start tags for accessibility
        objRegExtxt = New Text.RegularExpressions.Regex("<th>", RegexOptions.IgnoreCase)
        ' Header cells scoped earlier already carry an attribute and no longer match "<th>".
        whtml = objRegExtxt.Replace(whtml, "<th scope=" & Chr(34) & "col" & Chr(34) & ">")

        'Replace footnotes <a href="#fn2" role="doc-noteref">2</a> with a superscripted note number <a href="#fn2" role="doc-noteref"><sup>2</sup></a>
        objRegExtxt = New Text.RegularExpressions.Regex("role=\x22doc-noteref\x22>([a-zA-Z0-9]+)</a>", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "role=" & Chr(34) & "doc-noteref" & Chr(34) & "><sup>$1</sup></a>")

        'Handle user entered marked up details
        objRegExtxt = New Text.RegularExpressions.Regex("<p>@@details@@(.*)</p>", RegexOptions.IgnoreCase)
        ' The text after the marker becomes the summary. Trailing text after a closing marker is
        ' dropped.
        whtml = objRegExtxt.Replace(whtml, "<details><summary>$1</summary>")
        objRegExtxt = New Text.RegularExpressions.Regex("<p>@@/details@@(.*)</p>", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "</details>")

        'Handle user entered marked up asides
        objRegExtxt = New Text.RegularExpressions.Regex("<p>@@aside@@(.*)</p>", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "<aside aria-label=" & Chr(34) & "$1" & Chr(34) & ">")
        objRegExtxt = New Text.RegularExpressions.Regex("<p>@@/aside@@(.*)</p>", RegexOptions.IgnoreCase)
        whtml = objRegExtxt.Replace(whtml, "</aside>")

        'Add in any MathML reserved in temp space if using MathML option
        If mtMathConversions > 0 Then
            If whtml.Contains(mtConvertedExpressionPlaceholder) Then
                Dim m As Match = Regex.Match(whtml, mtConvertedExpressionPlaceholder & "(.*?)@@")
                ' The match walks the string as it was before these replacements. Only the ids are
                ' read from it, so edits to whtml do not disturb the walk.
                While m.Success
                    Dim mathId As String = m.Groups(1).Value
                    If mathId = "rtf" Then
                        'This equation has no MathML but needs RTF image
                        whtml = Replace(whtml, mtConvertedExpressionPlaceholder & "rtf@@", "", 1, 1, CompareMethod.Binary)
                        logger.Debug("MathML id " & mathId & " - RTF and no MathML string")
                    ElseIf mathId = "error" Then
                        'MathType reported an error coverting this equation - no MathML so RTF image was used
                        whtml = Replace(whtml, mtConvertedExpressionPlaceholder & "error@@", "", 1, 1, CompareMethod.Binary)
                        logger.Debug("MathML id " & mathId & " - error flagged in MathML string")
                    Else
                        ' Each entry in mtConvertedToMathML is the placeholder, the id, "@@", then
                        ' the MathML up to a NUL character. Singleline lets the MathML span lines.
                        Dim MathConversionMatch As Match = Regex.Match(mtConvertedToMathML, mtConvertedExpressionPlaceholder & mathId & "@@" & "(.*?)" & vbNullChar, RegexOptions.Singleline)
                        If MathConversionMatch.Success Then
                            Dim mt As String = MathConversionMatch.Groups(1).Value
                            If mt <> "" Then
                                Dim objRegEx As New Regex("<annotation(.*)</annotation>", RegexOptions.Singleline)
                                mt = objRegEx.Replace(mt, "")
                                mt = FormatXML(mt, False, False)
                                logger.Debug("MathML id " & mathId & " - inserted MathML string")
                            Else
                                logger.Debug("MathML id " & mathId & " - empty MathML string")
                            End If
                            ' The trailing "@@" keeps id 1 from matching inside 10 or 11. Count -1
                            ' replaces every use of this id.
                            whtml = Replace(whtml, mtConvertedExpressionPlaceholder & mathId & "@@", mt, 1, -1, CompareMethod.Binary)
                        End If
                    End If
                    m = m.NextMatch()
                End While
            End If
        Else
            logger.Debug("No MathType conversions to add")
        End If

        'convert marked up ruby back to HTML ruby
        objRegExtxt = New Text.RegularExpressions.Regex("@@rubycontent@@(.*?)@@rubybase@@(.*?)@@", RegexOptions.IgnoreCase)
        ' Example: "@@rubycontent@@abc@@rubybase@@X@@" becomes
        ' "<ruby>X<rp>(</rp><rt>abc</rt><rp>)</rp></ruby>".
        whtml = objRegExtxt.Replace(whtml, "<ruby>$2<rp>(</rp><rt>$1</rt><rp>)</rp></ruby>")

        'Replace embedded media markers with audio and video tags
        Dim m2 As Match = Regex.Match(whtml, "@@@media@@@(.*?)@@@")
        ' m2 walks the markers of the string as it was before the loop. Every branch below removes
        ' or replaces the first remaining marker (count 1). Each branch must therefore consume
        ' exactly one marker, or the nth match would stop lining up with the marker being
        ' rewritten.
        While m2.Success
            ' pandoc escapes the marker's text: the file is read under its plain name.
            Dim mediaFileName As String = Net.WebUtility.HtmlDecode(m2.Groups(1).Value)
            ' need to replace any spaces with _
            Dim dataFile As String = Replace(mediaFileName, " ", "_")
            Dim dataExt As String = Path.GetExtension(dataFile).ToLower
            If File.Exists(TempSpace & "\" & mediaFileName) Then
                If ".mp3.m4a.mp4".Contains(dataExt) Then
                    Dim mediaFolder As String = ""
                    If dataExt = ".mp4" Then
                        mediaFolder = HTMLfolder & "\video\"
                        If Not Directory.Exists(mediaFolder) Then
                            Directory.CreateDirectory(mediaFolder)
                        End If
                    Else
                        mediaFolder = HTMLfolder & "\audio\"
                        If Not Directory.Exists(mediaFolder) Then
                            Directory.CreateDirectory(mediaFolder)
                        End If
                    End If
                    If File.Exists(TempSpace & "\" & mediaFileName) Then
                        Dim id3tag As String = ""
                        If dataExt = ".mp3" Then
                            ' The label comes from the ID3 comment, else the track, else the
                            ' title. If none of these is set, the file name without extension is
                            ' used.
                            Dim mp3info As MP3ID3 = New MP3ID3(TempSpace & "\" & mediaFileName)
                            If mp3info.TagExists Then
                                If mp3info(MP3ID3.FrameTypes.Comment) <> "" Then
                                    id3tag = mp3info(MP3ID3.FrameTypes.Comment)
                                ElseIf mp3info(MP3ID3.FrameTypes.Track) <> "" Then
                                    id3tag = mp3info(MP3ID3.FrameTypes.Track)
                                ElseIf mp3info(MP3ID3.FrameTypes.Title) <> "" Then
                                    id3tag = mp3info(MP3ID3.FrameTypes.Title)
                                End If
                            End If
                        End If
                        If id3tag = "" Then id3tag = Path.GetFileNameWithoutExtension(mediaFileName)
                        ' NUL characters cannot appear in XML, and the string is parsed as XML
                        ' further down.
                        id3tag = Security.SecurityElement.Escape(Replace(id3tag, vbNullChar, ""))
                        'write parsed media files to media sub directory - unprocessed in the temp directory
                        File.Copy(TempSpace & "\" & mediaFileName, mediaFolder & dataFile, True)
                        logger.Debug("File " & mediaFileName & " copied as " & dataFile & " successful? " & File.Exists(mediaFolder & dataFile))

                        'Add the HTML into the string to replace @@@MEDIA@@@media
                        Dim objDtaExp As System.Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("@@@media@@@(.*?)@@@", RegexOptions.IgnoreCase)
                        If dataExt = ".mp4" Then
                            whtml = objDtaExp.Replace(whtml, "<video src=" & Chr(34) & "./video/" & Security.SecurityElement.Escape(dataFile) & Chr(34) & " controls=" & Chr(34) & "controls" & Chr(34) & " aria-label=" & Chr(34) & id3tag & Chr(34) & "></video>", 1)
                        Else
                            'Add to HTML <audio src='./audio/$audioFile' controls="controls" aria-label="$id3"></audio>: HTML does not close it with "/>"
                            whtml = objDtaExp.Replace(whtml, "<audio src=" & Chr(34) & "./audio/" & Security.SecurityElement.Escape(dataFile) & Chr(34) & " controls=" & Chr(34) & "controls" & Chr(34) & " aria-label=" & Chr(34) & id3tag & Chr(34) & "></audio>", 1)
                        End If

                        'keep a record for both kindle and epub3 of how many embedded audio or video files have been added to the document
                        Select Case dataExt
                            Case ".mp3"
                                embeddedAudioCount += 1
                            Case ".m4a"
                                embeddedAudioCount += 1
                            Case ".mp4"
                                embeddedVideoCount += 1
                        End Select
                        logger.Debug("Post processing HTML- added embedded media: " & dataFile)
                        ' Checking for exactly 1 shows each message once, on the first embedded
                        ' file of that kind.
                        If embeddedAudioCount = 1 Then VerboseMessage(My.Resources.AddingEmbeddedAudio)
                        If embeddedVideoCount = 1 Then VerboseMessage(My.Resources.AddingEmbeddedVideo)
                    Else
                        'remove the marker tag and bad set-up embedded file
                        logger.Debug("Post processing HTML- expected media file is missing from temp space: " & dataFile)
                        Dim objDtaExp As System.Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("@@@media@@@(.*?)@@@", RegexOptions.IgnoreCase)
                        whtml = objDtaExp.Replace(whtml, "", 1)
                    End If
                Else
                    'remove the marker tag and bad unsupported media file embedded file
                    logger.Debug("Post processing HTML- unsupported embedded media file: " & dataFile)
                    Dim objDtaExp As System.Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("@@@media@@@(.*?)@@@", RegexOptions.IgnoreCase)
                    whtml = objDtaExp.Replace(whtml, "", 1)
                End If
            Else
                'remove the marker tag and bad unsupported media file embedded file
                logger.Debug("Post processing HTML- cannot find extract media file: " & dataFile)
                Dim objDtaExp As System.Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("@@@media@@@(.*?)@@@", RegexOptions.IgnoreCase)
                whtml = objDtaExp.Replace(whtml, "", 1)
            End If
            m2 = m2.NextMatch()


        End While
        'Replace any link to the original stylesheet with that from the CSS subdirectory
        whtml = Replace(whtml, "<link rel=" & Chr(34) & "stylesheet" & Chr(34) & " href=" & Chr(34) & EPUBCSS & Chr(34) & " />", "<link rel=" & Chr(34) & "stylesheet" & Chr(34) & " href=" & Chr(34) & "./CSS/" & Path.GetFileName(EPUBCSS) & Chr(34) & " />")

        ' If the markup does not parse as XML, everything up to the output step is skipped. The
        ' string is then written as it stands: no subtitle headers, no dl lists, no image path
        ' updates, and no prepended declaration or doctype.
        Try
            Dim sb As New StringBuilder()
            Dim hdoc As XElement = XElement.Parse(whtml, LoadOptions.PreserveWhitespace)
            ' New elements are created in the root's namespace so they serialise without an empty
            ' xmlns attribute.
            Dim ns As XNamespace = hdoc.Name.NamespaceName
            If whtml.Contains("class=" & Chr(34) & "subtitle" & Chr(34)) Then
                'Handle the situation of heading followed by a subtitle to be converted to <header><title/><subtitle/></header> for accessibility
                For Each rdrow As XElement In hdoc.Elements()
                    If rdrow.Name.LocalName = "body" Then
                        For Each section As XElement In rdrow.Elements
                            If section.Name.LocalName = "section" Then
                                Dim formerXElt As XElement = Nothing
                                For Each sectdiv As XElement In section.Elements.ToList
                                    'If we find a subtitle record the last element
                                    If "|h1|h2|h3|h4|h5||h6|".Contains("|" & sectdiv.Name.LocalName & "|") Then
                                        formerXElt = sectdiv
                                    Else
                                        If sectdiv.Attribute("class") = "subtitle" Then
                                            If formerXElt Is Nothing Then
                                                logger.Debug("Found subtitle but preceding element was not a heading")
                                            Else
                                                'subtitle but we found the element preceding it was a heading needs wrapping in header
                                                logger.Debug("Found subtitle following a heading")
                                                Dim newHeader As XElement = New XElement(ns + "header")
                                                Dim newSubtitle As XElement = sectdiv
                                                Dim newTitleAttribute As XAttribute = New XAttribute("role", "doc-subtitle")
                                                ' Add copies an element that already has a parent,
                                                ' so the role must be set before the subtitle is
                                                ' added to the header. After that the original
                                                ' heading is removed and the original subtitle is
                                                ' replaced by the header.
                                                newSubtitle.Add(newTitleAttribute)
                                                newHeader.Add(formerXElt)
                                                newHeader.Add(newSubtitle)
                                                formerXElt.Remove()
                                                sectdiv.ReplaceWith(newHeader)
                                            End If
                                        End If
                                        ' Any element that is not a heading clears the reference,
                                        ' so only a subtitle directly after a heading is wrapped.
                                        formerXElt = Nothing
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
            If whtml.Contains("<dd>") Then
                'Handle any dd dt stuff in dl lists 
                For Each rdrow As XElement In hdoc.Elements()
                    If rdrow.Name.LocalName = "body" Then
                        For Each section As XElement In rdrow.Elements
                            If section.Name.LocalName = "section" Then
                                Dim xElt As XElement
                                Dim inddList As Boolean = False
                                ' Reverse buffers the elements, so removing them inside the loop
                                ' is allowed. Because the walk runs backwards, AddFirst keeps a
                                ' run of dd and dt items in their original order.
                                For Each sectdiv As XElement In section.Elements.Reverse
                                    If sectdiv.Name.LocalName = "dd" Or sectdiv.Name.LocalName = "dt" Then
                                        'We are working backwards from the end so jhust added the item and create a new dl element
                                        If Not inddList Then
                                            inddList = True
                                            xElt = New XElement(ns + "dl")
                                        End If
                                        xElt.AddFirst(sectdiv) 'Copy element
                                        sectdiv.Remove() 'Delete original item
                                    Else
                                        If inddList Then
                                            'No longer in list so insert dl
                                            inddList = False
                                            ' The dl is inserted right after the element that
                                            ' precedes the run.
                                            sectdiv.AddAfterSelf(xElt)
                                        End If
                                    End If
                                Next
                                If inddList Then
                                    'Finished reversing but still in list: the items opened the section, so the dl goes first
                                    section.AddFirst(xElt)
                                    inddList = False
                                End If
                            End If
                        Next
                    End If
                Next
            End If

            'Now update the img tags: source paths, sizes, rotation and flip formatting, decorative images
            For Each imgElement As XElement In hdoc.Descendants(ns + "img")
                logger.Debug("Found img: " & imgElement.ToString)

                If Not imgElement.Attribute("src") Is Nothing Then

                    'This code changes the relative address of the image to be relative to the html file that will be stored in the root EPUB.
                    'e.g.src="HTML/media/image1.jpg"

                    Dim img As String = imgElement.Attribute("src")
                    img = Replace(img.Replace("\", "/"), HTMLfolder.Replace("\", "/") & "/", "./")

                    ' This matches the renaming applied to the files at the top of this method.
                    If customimagefilename <> "image" Then img = Replace(img, "./media/image", "./media/" & customimagefilename)

                    'Update the image paths for those extended on conversion
                    If fileConvertedImage Then
                        'Image conversion
                        'In all cases replace wmf/emf/bmp/tiff with jpg (webp in WebP mode) because web browsers do not support them
                        'pandoc no longer converts emf or wmf so jpgs have now been replaced by whatever the original vector graphic conversion is
                        Dim converted As String = If(EPUBDefaultImageConversionType = "WebP", "/$1.webp", "/$1.jpg")
                        Dim objRegex As System.Text.RegularExpressions.Regex = New Regex("/(.*?)\.wmf", RegexOptions.IgnoreCase)
                        img = objRegex.Replace(img, converted)
                        objRegex = New Regex("/(.*?)\.emf", RegexOptions.IgnoreCase)
                        img = objRegex.Replace(img, converted)
                        ' "tiff?" matches both .tif and .tiff.
                        objRegex = New Regex("/(.*?)\.tiff?", RegexOptions.IgnoreCase)
                        img = objRegex.Replace(img, converted)
                        objRegex = New Regex("/(.*?)\.bmp", RegexOptions.IgnoreCase)
                        img = objRegex.Replace(img, converted)
                        If convertAllImages Then
                            If EPUBDefaultImageConversionType = "WebP" Then
                                objRegex = New Regex("/(.*?)\.png", RegexOptions.IgnoreCase)
                                img = objRegex.Replace(img, "/$1.webp")
                                objRegex = New Regex("/(.*?)\.gif", RegexOptions.IgnoreCase)
                                img = objRegex.Replace(img, "/$1.webp")
                                objRegex = New Regex("/(.*?)\.jpg", RegexOptions.IgnoreCase)
                                img = objRegex.Replace(img, "/$1.webp")
                                objRegex = New Regex("/(.*?)\.jpeg", RegexOptions.IgnoreCase)
                                img = objRegex.Replace(img, "/$1.webp")
                            Else
                                objRegex = New Regex("/(.*?)\.png", RegexOptions.IgnoreCase)
                                img = objRegex.Replace(img, "/$1.jpg")
                                objRegex = New Regex("/(.*?)\.gif", RegexOptions.IgnoreCase)
                                img = objRegex.Replace(img, "/$1.jpg")
                            End If
                        End If
                    End If

                    imgElement.SetAttributeValue("src", img)
                End If


                'If the DefaultOriginalImageDimensions setting is true remove inline style from images to display as original size
                'Default is false which means it is preserved - useful for sizing images with CSS
                If My.Settings.DefaultOriginalImageDimensions Then imgElement.SetAttributeValue("style", "")

                If Not imgElement.Attribute("alt") Is Nothing Then

                    'Parse formatting for images from Word
                    Dim alt As String = imgElement.Attribute("alt").Value
                    logger.Debug("With alt: " & alt)
                    'Handles Word images with rotate or flip embedded in image formatting e. g.[{[rot="-300" flipH="1"]}]
                    Dim altMatch As Match = Regex.Match(alt, "(.*)\[{\[(.*)\]}\](.*)") 'First seperate the formatting and strip from alt
                    ' Example: 'Chart[{[rot="5400000" flipH="1"]}]' leaves alt "Chart" and the
                    ' formatting 'rot="5400000" flipH="1"'.
                    If altMatch.Success Then
                        Dim rotateStyle As String = ""
                        Dim rotate As String = ""
                        Dim fmat As String = altMatch.Groups(2).Value
                        alt = altMatch.Groups(1).Value & altMatch.Groups(3).Value
                        alt = alt.Replace("[{[", "")
                        alt = alt.Replace("]}]", "")
                        imgElement.SetAttributeValue("alt", alt)
                        logger.Debug("Updated with alt: '" & alt & "'")

                        'Next look for a class attribute or other style attribute and preserve these if present
                        Dim iattrib As String = ""
                        If Not imgElement.Attribute("style") Is Nothing Then
                            iattrib = imgElement.Attribute("style").Value
                            logger.Debug("With style: " & iattrib)
                            ' An existing inline style is kept and the transform is appended after
                            ' it.
                            rotateStyle = iattrib & ";transform:"
                        Else
                            rotateStyle = "transform:"
                        End If

                        'parse for CSS transformations add to revised style
                        altMatch = Regex.Match(fmat, "rot=" & Chr(34) & "(.*?)" & Chr(34))
                        If altMatch.Success Then
                            'Rotate the image where encoded from MSO
                            rotate = altMatch.Groups(1).Value
                            Try
                                ' Example: rot="5400000" gives 90 degrees and rot="-300" gives
                                ' -0.005. A value that is not an integer, or is outside Int32,
                                ' ends in the Catch, and the image is not rotated.
                                Dim d As Double = CInt(rotate) / 60000 'degrees recorded in 60000 segments - 60000=1 degree
                                rotate = d.ToString(Globalization.CultureInfo.InvariantCulture)
                            Catch
                                rotate = ""
                            End Try
                        End If
                        If rotate <> "" Then rotate = "rotate(" & rotate & "deg) "
                        Dim scaleHV As String = ""
                        altMatch = Regex.Match(fmat, "flipH=" & Chr(34) & "1" & Chr(34))
                        If altMatch.Success Then scaleHV = "scaleX(-1);" 'Flip image horizontally (mirror) if required
                        altMatch = Regex.Match(fmat, "flipV=" & Chr(34) & "1" & Chr(34))
                        If altMatch.Success Then
                            If scaleHV = "" Then
                                scaleHV = "scaleY(-1);" 'Flip vertically if required
                            Else
                                scaleHV = "scale(-1, -1);" 'Flip in X and Y
                            End If
                        End If
                        rotateStyle = rotateStyle + rotate
                        rotateStyle = rotateStyle + scaleHV
                        ' The style is written only when there is a rotation or flip to apply.
                        If rotate <> "" Or scaleHV <> "" Then
                            logger.Debug("Updated with style: '" & rotateStyle & "'")
                            imgElement.SetAttributeValue("style", rotateStyle)
                        End If
                    End If
                    'Handle decorative images identified by Word formatting which were named NoAltText
                    If alt = "@@@DECORATIVE@@@" Then
                        ' This catches decorative markers that also carried rotate or flip
                        ' formatting. The plain form was already replaced as text near the top of
                        ' the method.
                        imgElement.SetAttributeValue("alt", "")
                        imgElement.SetAttributeValue("role", "presentation")
                    End If

                End If
            Next
            'Output
            Dim iSettings As New XmlWriterSettings
            ' The declaration is written by hand below. A writer targeting a StringBuilder would
            ' not declare UTF-8, and XElement cannot carry the doctype.
            iSettings.OmitXmlDeclaration = True
            iSettings.Encoding = New UTF8Encoding()
            iSettings.Indent = My.Settings.FormatXHTML
            iSettings.NewLineOnAttributes = My.Settings.FormatXHTML
            Using writer As XmlWriter = XmlWriter.Create(sb, iSettings)
                hdoc.Save(writer)
            End Using
            whtml = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>" & vbLf & "<!DOCTYPE html>" & vbLf & sb.ToString

        Catch ex As Exception
            logger.Debug("Exception when formatting XML: " & ex.Message)
        End Try

        'Write out the file converting entities to plain XML
        'EPUB3 specification recommends using UTF-8 plain text which is the default for HTML output with a set meta charset="UTF-8"
        File.WriteAllText(HTMLfolder & "\" & System.IO.Path.GetFileName(Output), whtml)

        'Delete working HTML file TOO
        Try
            File.Delete(HTMLfolder & "\\WordToHTML.html")
        Catch ex As Exception
            logger.Debug("While deleting the temp HTML file " & ex.Message)
        End Try

        'Now copy the CSS file into the CSS subdirectory
        'Always include CSS file in HTML externally in CSS sub directory
        If ConversionChoices.chkSelfContained.Checked = False Or mathDetected Then
            ' File.Copy does not overwrite. An existing copy raises an exception that is only
            ' logged.
            Try
                Directory.CreateDirectory(HTMLfolder & "\CSS")
                File.Copy(EPUBCSS, HTMLfolder & "\CSS\" & Path.GetFileName(EPUBCSS))
            Catch ex As Exception
                logger.Debug("When copying CSS file for HTML " & ex.Message)
            End Try
        End If

        'Now add the writing direction tags to the stylesheet
        If writingDirection = "tbRl" Or writingDirection = "tbLr" Then
            Try
                If File.Exists(HTMLfolder & "\CSS\" & Path.GetFileName(EPUBCSS)) Then
                    Dim fStr As String = My.Computer.FileSystem.ReadAllText(HTMLfolder & "\CSS\" & Path.GetFileName(EPUBCSS))
                    ' A stylesheet that already sets a writing mode is left alone.
                    If Not fStr.Contains("writing-mode") Then
                        Dim htmlRule As String = "html {"
                        ' The first spelling found is the one replaced. If the stylesheet has no
                        ' html rule in any of these forms, Replace changes nothing and no writing
                        ' mode is added.
                        If fStr.Contains("html{") Then
                            htmlRule = "html{"
                        ElseIf fStr.Contains("HTML {") Then
                            htmlRule = "HTML {"
                        ElseIf fStr.Contains("HTML{") Then
                            htmlRule = "HTML{"
                        End If
                        Select Case writingDirection
                            Case "tbRl"
                                fStr = fStr.Replace(htmlRule, "html { writing-mode: vertical-rl;")
                            Case "tbLr"
                                fStr = fStr.Replace(htmlRule, "html { writing-mode: vertical-lr;")
                        End Select
                        My.Computer.FileSystem.WriteAllText(HTMLfolder & "\CSS\" & Path.GetFileName(EPUBCSS), fStr, False)
                    End If
                End If
            Catch ex As Exception
                logger.Debug("Exception thrown when adding writing direction to EPUB stylesheet: " & ex.Message)
            End Try
        End If

        'Add any fonts included to the EPUB if using from Options not styles from the file
        If styleMode = StyleModeEnum.FromOptions Then
            If Not (EPUBFont = Nothing Or EPUBFont = "None") Then
                Try
                    Directory.CreateDirectory(HTMLfolder & "\Fonts")
                    Dim globPattern As Object
                    'fonts referred to in CSS file include *
                    Select Case EPUBFont.ToLower()
                        Case "aphont"
                            globPattern = "APHont-*.woff"
                        Case "atkinsonhyperlegible"
                            globPattern = "AtkinsonHyperlegible-*.woff"
                        Case "delicious"
                            globPattern = "Delicious-*.woff"
                        Case "luciole"
                            globPattern = "Luciole-*.woff"
                        Case "opendyslexic"
                            globPattern = "OpenDyslexic-*.woff"
                    End Select
                    Dim ff() As String = Directory.GetFiles(Application.StartupPath & "\Fonts", globPattern, SearchOption.AllDirectories)
                    For Each fname In ff
                        If File.Exists(fname) Then
                            ' Overwrite is on, so fonts left from an earlier run are replaced.
                            File.Copy(fname, HTMLfolder & "\Fonts\" & Path.GetFileName(fname), True)
                        End If
                    Next
                Catch ex As Exception
                    logger.Debug("When copying font files for HTML " & ex.Message)
                End Try
            End If
        End If

        'Now if there are any inserted colors from the CSS file then write out the file
        If addColorsToCSS <> "" Then
            ' This must run after the copy and the writing-mode rewrite above, since that rewrite
            ' replaces the whole file. append=True adds the colours to its end.
            Try
                My.Computer.FileSystem.WriteAllText(HTMLfolder & "\CSS\" & Path.GetFileName(EPUBCSS), addColorsToCSS, True)
            Catch ex As Exception
                logger.Debug("Exception thrown when appening the colors to CSS : " & ex.Message)
            End Try
        End If

        ' The result is always 0. Failures along the way are only logged.
        Return 0
    End Function

End Class
