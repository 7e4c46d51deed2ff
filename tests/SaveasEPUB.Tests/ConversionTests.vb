''' <summary>
''' ConvertFromWord as the main form runs it: one document through the choices dialog, a batch,
''' an .odt, the HTML buttons, page numbers, the language, the ways it fails, and a second start.
''' </summary>
Public Class ConversionTests

    ''' <summary>
    ''' Converts one document through the choices dialog, with the typed title and author filled in
    ''' before OK is pressed. The test expects the typed values to replace the document's own title
    ''' and author, not to sit beside them. Each must appear once in the OPF and also reach toc.ncx
    ''' and the title page. The same run checks alt text, decorative marking, the flip transform,
    ''' the WebP conversion and that every manifest image is in the package.
    ''' </summary>
    <Fact>
    Public Sub OneDocumentThroughTheDialogBecomesAnEPUBWithItsHeadingsAndTheTypedMetadata()
        ' A bitmap, always converted (here to WebP), and a picture flipped upside down
        Dim docx = MakeDocument("book.docx", Book & vbLf & "Boxes: ![A green box](box.bmp) ![Upside down[{[flipV=\""1\""]}]](sun.png)" & vbLf)
        ' The decorative marking is checked below through decImageCount, which must be 1, and
        ' through a role="presentation" attribute in the XHTML.
        MarkDecorative(docx, "")
        Prepare(docx)
        ' With convertAllImages off, only pictures that are always converted are changed. Here
        ' that is the .bmp, and it is written as WebP, so the OPF must list a media/fileN.webp.
        Main.convertAllImages = False
        Main.EPUBDefaultImageConversionType = "WebP"
        ' ConvertThroughDialog hands the dialog to this callback and returns ConvertFromWord's
        ' result. Across these tests, a result of 1 or more means success, 0 a failed document, -2
        ' a cancelled dialog and -6 a locked file.
        Dim pages = ConvertThroughDialog(Sub(dialog)
                                             dialog.txtTitle.Text = "Typed Title"
                                             dialog.txtCreator.Text = "Typed Author"
                                             dialog.btnOK.PerformClick()
                                         End Sub)
        Assert.True(pages >= 1)
        Assert.Equal("EPUB", Main.outputFormat)
        ' Backslashes are turned into slashes so that the path Main builds can be compared with
        ' the one Path.Combine makes on this platform.
        Assert.Equal(Path.Combine(Folder, "book.epub"), Main.Output.Replace("\", "/"))
        Dim nav = ReadEntries(Main.Output, "nav.xhtml")
        Assert.Contains("Chapter One", nav)
        Assert.Contains("Section One", nav)
        Dim opf = ReadEntries(Main.Output, ".opf")
        Assert.Contains(">Typed Title</dc:title>", opf)
        Assert.Contains(">Typed Author</dc:creator>", opf)
        ' Counting the elements, not just finding the text, shows that the typed title replaced
        ' the document's own dc:title. An added second element would give a count of 2.
        Assert.Equal(1, System.Text.RegularExpressions.Regex.Matches(opf, "<dc:title").Count)
        Assert.Equal(1, System.Text.RegularExpressions.Regex.Matches(opf, "<dc:creator").Count)
        Assert.Contains("Typed Title", ReadEntries(Main.Output, "toc.ncx"))
        Assert.Contains("Typed Title", ReadEntries(Main.Output, "title_page.xhtml"))
        ' An empty name filter searches every entry in the package. The document's own title and
        ' author must be gone from all of them, not just from the OPF.
        Assert.DoesNotContain("Test Book", ReadEntries(Main.Output, ""))
        Assert.DoesNotContain("Ann Author", ReadEntries(Main.Output, ""))
        Dim text = ReadEntries(Main.Output, ".xhtml")
        Assert.Contains("alt=""A blue sky""", text)
        Assert.Contains("role=""presentation""", text)
        Assert.Contains("<table", text)
        ' The alt text written as "Upside down[{[flipV=\"1\"]}]" must come out as plain "Upside
        ' down". Its flipV="1" must become transform:scaleY(-1) in the style, written just before
        ' alt.
        Assert.Matches("style=""[^""]*transform:scaleY\(-1\);""\s+alt=""Upside down""", text)
        Using zip = ZipFile.OpenRead(Main.Output)
            ' Every media href in the OPF manifest must exist under EPUB/ in the zip. This catches
            ' a converted image whose new name reached the manifest but not the package, or the
            ' other way round.
            For Each item As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(opf, "href=""(media/[^""]*)""")
                Assert.NotNull(zip.GetEntry("EPUB/" & item.Groups(1).Value))
            Next
        End Using
        Assert.Matches("href=""media/file[0-9]+\.webp""", opf)
        Assert.Equal(3, Main.altImageCount)
        Assert.Equal(1, Main.decImageCount)
    End Sub

    ''' <summary>
    ''' Leaves the title box empty and types two authors joined by a semicolon. The document's own
    ''' title must survive, and each author must be handled on their own.
    ''' </summary>
    <Fact>
    Public Sub AnEmptyTitleLeavesTheDocumentsOwnAndTheTitlePageNamesTheTypedAuthors()
        Prepare(MakeDocument("authors.docx", Book))
        Assert.True(ConvertThroughDialog(Sub(dialog)
                                             dialog.txtTitle.Text = ""
                                             dialog.txtCreator.Text = "A One; B Two"
                                             dialog.btnOK.PerformClick()
                                         End Sub) >= 1)
        Dim opf = ReadEntries(Main.Output, ".opf"), titlePage = ReadEntries(Main.Output, "title_page.xhtml")
        Assert.Contains(">Test Book</dc:title>", opf)
        ' An empty title box must not write an empty dc:title element beside the document's one.
        Assert.DoesNotMatch("<dc:title[^>]*></dc:title>", opf)
        For Each author In {"A One", "B Two"}
            Assert.Contains(">" & author & "</p>", titlePage)
            ' A count of 1 shows the list was split and not also written whole. "A One; B Two"
            ' kept as one string would contain "A One" too, and the count would be 2.
            Assert.Equal(1, System.Text.RegularExpressions.Regex.Matches(opf, author).Count)
        Next
    End Sub

    ''' <summary>
    ''' Runs ConvertFromWord(True), which skips the dialog, for two documents in turn. Prepare is
    ''' given the batch folder as the target, and TargetFilename is set for each document before its
    ''' run.
    ''' </summary>
    <Fact>
    Public Sub ABatchLandsInTheChosenFolderWithoutTheDialog()
        Dim target = Path.Combine(Folder, "batch")
        Directory.CreateDirectory(target)
        For Each name In {"one.docx", "two.docx"}
            ' The "# " turns the file name into a level-one heading, so each document has at least
            ' one heading.
            Prepare(MakeDocument(name, "# " & name & vbLf & vbLf & "Text." & vbLf), target)
            Main.TargetFilename = Path.GetFileNameWithoutExtension(name) & ".epub"
            Assert.True(Main.ConvertFromWord(True) >= 1)
        Next
        Assert.True(File.Exists(Path.Combine(target, "one.epub")))
        Assert.True(File.Exists(Path.Combine(target, "two.epub")))
    End Sub

    ''' <summary>
    ''' The middle document of three is a text file with a .docx name. It must fail with result 0
    ''' and the corrupt-document message, and the document after it must still convert. A failure
    ''' must therefore leave nothing behind that breaks the next run.
    ''' </summary>
    <Fact>
    Public Sub ADamagedDocumentInABatchFailsWithItsMessageAndTheNextOneConverts()
        Dim target = Path.Combine(Folder, "damagedbatch")
        Directory.CreateDirectory(target)
        File.WriteAllText(Path.Combine(Folder, "damaged.docx"), "Not a document.")
        ' The real console writer is saved so the Finally can put it back, even if a conversion
        ' throws. Later tests would otherwise write into this StringWriter.
        Dim results As New List(Of Integer), console = System.Console.Out, messages As New StringWriter
        System.Console.SetOut(messages)
        Try
            For Each name In {"before.docx", "damaged.docx", "after.docx"}
                ' The damaged file is passed as it is, not through MakeDocument, so it stays
                ' unreadable as a document.
                Prepare(If(name = "damaged.docx", Path.Combine(Folder, name), MakeDocument(name, "# " & name & vbLf)), target)
                Main.TargetFilename = Path.GetFileNameWithoutExtension(name) & ".epub"
                results.Add(Main.ConvertFromWord(True))
            Next
        Finally
            System.Console.SetOut(console)
        End Try
        ' Only the damaged document's result and the last one's are checked; the first document's
        ' result is not asserted.
        Assert.Equal(0, results(1))
        Assert.Contains(Save_as_EPUB.My.Resources.Resources.UnableToOpenTheDocumentItMayBeCorrupt, messages.ToString)
        Assert.True(results(2) >= 1)
        Assert.True(File.Exists(Path.Combine(target, "after.epub")))
    End Sub

    ''' <summary>
    ''' An OpenDocument text file goes through the same ConvertFromWord path, and its text must
    ''' reach the EPUB's XHTML.
    ''' </summary>
    <Fact>
    Public Sub AnOdtDocumentConverts()
        Prepare(MakeDocument("writer.odt", "# Writer heading" & vbLf & vbLf & "Writer text." & vbLf))
        Assert.True(Main.ConvertFromWord(True) >= 1)
        Assert.Contains("Writer text.", ReadEntries(Path.Combine(Folder, "writer.epub"), ".xhtml"))
        ' The working copy of the last document is still in the temp folder: the next document replaces it
        Assert.Equal(0, SharedCode.ConvertAndCopyWriterDocumentToTemp(MakeDocument("writer2.odt", "Second text." & vbLf), Main.TempSpace))
        ' For ConvertAndCopyWriterDocumentToTemp, 0 means success, unlike ConvertFromWord. After
        ' the call, Main.Input is the working copy, and its document.xml must hold the second
        ' document's text.
        Assert.Contains("Second text.", ReadEntries(Main.Input, "document.xml"))
    End Sub

    ''' <summary>
    ''' Uses both HTML buttons of the other formats tab. Plain HTML goes to a folder named after the
    ''' document (page/page.html), and the zip goes beside the document as page.zip.
    ''' </summary>
    <Fact>
    Public Sub TheHTMLButtonsWriteTheHTMLAndTheZip()
        Dim docx = MakeDocument("page.docx", "# Web heading" & vbLf & vbLf & "Web text." & vbLf & vbLf & "![A blue sky](sky.png)" & vbLf & vbLf & "A bitmap: ![A green box](box.bmp)" & vbLf)
        Prepare(docx)
        ' The other formats tab is offered only with this setting on.
        Save_as_EPUB.Settings.Default.OfferOtherFormats = True
        Assert.True(ConvertThroughDialog(Sub(dialog) MakeHTMLFromTheOtherFormatsTab(dialog, dialog.btnMakeHTML)) >= 1)
        Dim html = Path.Combine(Folder, "page", "page.html")
        Assert.Contains("Web text.", File.ReadAllText(html))
        ' Prepare runs again before each conversion so that the second run starts from the same
        ' state as the first.
        Prepare(docx)
        ' The bitmap, always converted, is converted to WebP
        Main.convertAllImages = False
        Main.EPUBDefaultImageConversionType = "WebP"
        Assert.True(ConvertThroughDialog(Sub(dialog) MakeHTMLFromTheOtherFormatsTab(dialog, dialog.btnMakeHTMLzip)) >= 1)
        Assert.Equal("HTMLzip", Main.outputFormat)
        Assert.Contains("Web text.", ReadEntries(Path.Combine(Folder, "page.zip"), "page.html"))
        ' Each picture's link leads to the picture inside the zip
        Dim sources = Text.RegularExpressions.Regex.Matches(ReadEntries(Path.Combine(Folder, "page.zip"), "page.html"), "<img[^>]*?src=""([^""]*)""")
        ' There are two pictures: sky.png is kept as it is, and only the bitmap, the second one,
        ' must end in .webp.
        Assert.Equal(2, sources.Count)
        Assert.EndsWith(".webp", sources(1).Groups(1).Value)
        Using zip = ZipFile.OpenRead(Path.Combine(Folder, "page.zip"))
            For Each src As Text.RegularExpressions.Match In sources
                ' Entries sit under "page/". A src starting "./", such as "./media/x.webp", is
                ' combined to "page/./media/x.webp" and then reduced to "page/media/x.webp" before
                ' the lookup.
                Assert.NotNull(zip.GetEntry(Path.Combine("page", src.Groups(1).Value).Replace("/./", "/")))
            Next
        End Using
        ' Without headings the headings tab is gone: the h6 page numbers and the tab now in its place load no report
        Prepare(MakeDocument("noheadings.docx", "Web text." & vbLf))
        Assert.True(ConvertThroughDialog(Sub(dialog)
                                             dialog.radH6.Checked = True
                                             dialog.radNoPageNumbers.Checked = True
                                             MakeHTMLFromTheOtherFormatsTab(dialog, dialog.btnMakeHTML)
                                         End Sub) >= 1)
        Assert.Contains("Web text.", File.ReadAllText(Path.Combine(Folder, "noheadings", "noheadings.html")))
    End Sub

    ''' <summary>
    ''' Choosing a font must embed all four of its faces as .woff files under EPUB/fonts, each named
    ''' Font-Style.woff.
    ''' </summary>
    <Fact>
    Public Sub TheChosenFontIsEmbeddedInItsFourStyles()
        Prepare(MakeDocument("font.docx", "# Font" & vbLf & vbLf & "Text." & vbLf))
        Main.EPUBFont = "AtkinsonHyperlegible"
        Assert.True(Main.ConvertFromWord(True) >= 1)
        Using zip = ZipFile.OpenRead(Path.Combine(Folder, "font.epub"))
            For Each style In {"Regular", "Italic", "Bold", "BoldItalic"}
                Assert.NotNull(zip.GetEntry("EPUB/fonts/AtkinsonHyperlegible-" & style & ".woff"))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Converts the same marked document three times: as an EPUB with OK, as self-contained HTML
    ''' and as plain HTML. It then checks that each structure and style the document carries
    ''' survives in every output.
    ''' </summary>
    <Fact>
    Public Sub WordsAsidesDetailsRubyCaptionsAlignmentHeadingsStylesAndColoursReachTheEPUBAndTheHTML()
        Dim docx = MakeMarkedDocument()
        For Each button In {"OK", "Self-contained HTML", "HTML"}
            Prepare(docx)
            Main.MapParaStyleToParaClass = "Note=note;Part Title=part;Book Part=part"
            Main.MapCharStyleToSpanClass = "Key Word=key"
            Save_as_EPUB.Settings.Default.IncludeTextColors = True
            Save_as_EPUB.Settings.Default.OfferOtherFormats = True
            Save_as_EPUB.Settings.Default.HTMLTOC = True
            ' Only the middle pass is self-contained. Its CSS sits inside the HTML, so css stays
            ' "" and the colour rule check below is skipped for it.
            Save_as_EPUB.Settings.Default.HTMLSelfContained = button = "Self-contained HTML"
            Assert.True(ConvertThroughDialog(Sub(dialog) If button = "OK" Then dialog.btnOK.PerformClick() Else MakeHTMLFromTheOtherFormatsTab(dialog, dialog.btnMakeHTML)) >= 1)
            Dim epub As Boolean = button = "OK"
            ' For the EPUB, the XHTML, NCX and OPF texts are joined so that one search covers them
            ' all. For HTML, the single output file is read.
            Dim text As String = If(epub, ReadEntries(Main.Output, ".xhtml") & ReadEntries(Main.Output, ".ncx") & ReadEntries(Main.Output, ".opf"), File.ReadAllText(Main.Output))
            ' Only plain HTML writes a separate stylesheet, at marked/CSS/wordtoepub.css.
            Dim css As String = If(epub, ReadEntries(Main.Output, ".css"), If(button = "HTML", File.ReadAllText(Path.Combine(Folder, "marked", "CSS", "wordtoepub.css")), ""))
            ' Formatted XHTML puts elements and attributes on lines of their own
            text = System.Text.RegularExpressions.Regex.Replace(System.Text.RegularExpressions.Regex.Replace(text, ">\s*\n\s*<", "><"), "\s+", " ")
            ' The EPUB labels the aside with its marker's text, "Tip". The HTML numbers it
            ' instead, as "Aside 1".
            Assert.Contains(If(epub, "<aside aria-label=""Tip"">", "<aside aria-label=""Aside 1"">"), text)
            ' The table caption "Numbers" is a caption element in the EPUB and a figcaption in the
            ' HTML.
            Assert.Contains(If(epub, "<caption>Numbers</caption>", "<figcaption>Numbers</figcaption>"), text)
            ' LongText is wrapped across lines by pandoc. It matches only because whitespace was
            ' collapsed above. The summary must carry no style, even though its paragraph was
            ' centred when the document was made.
            Assert.Contains("<details><summary>" & LongText & "</summary><p>Hidden text.</p></details>", text)
            Assert.Contains("<ruby>KAN<rp>(</rp><rt>kan</rt><rp>)</rp></ruby>", text)
            Assert.Contains("<figcaption>A blue sky</figcaption>", text)
            Assert.Contains("style=""text-align:center;"">Chapter One</h1>", text)
            Assert.Contains("<p style=""text-align:center;"">Centred text.</p>", text)
            Assert.Contains("<p style=""text-align:right;"">Right text.</p>", text)
            Assert.Contains("style=""text-align:right;"">Right heading</h2>", text)
            ' Part Title has outline level 1, where 0 is the top level, so it becomes an h2
            ' carrying its mapped class part.
            Assert.Contains("<h2 class=""part"">Part heading</h2>", text)
            ' Book Part has no level of its own. It takes Heading 1's level through basedOn, so it
            ' becomes an h1 with part among its classes.
            Assert.Matches("<h1 [^>]*class=""([^""]* )?part[ ""][^>]*>Book heading</h1>", text)
            Assert.Contains("<strong>bold</strong> <em>italic</em>", text)
            Assert.Contains("<strong>" & LongText & "</strong> and <em>" & LongText & "</em>", text)
            Assert.Contains("<span class=""key"">mapped</span>", text)
            ' The run coloured FF0000 gets class color-ff0000 in lower case. Its CSS rule keeps
            ' the colour in upper case.
            Assert.Contains("<span class=""color-ff0000"">red</span>", text)
            If css <> "" Then Assert.Contains(".color-ff0000 { color: #FF0000; }", css)
            Assert.Contains("<p class=""note"">Mapped paragraph.</p>", text)
            ' A definition list right after an empty heading, which is dropped, opens its section
            If epub Then Assert.Contains("<dl><dt>Term</dt><dd>Meaning</dd></dl>", text)
            ' None of the document's markers, and no b or i elements, may be left in the output.
            Assert.DoesNotMatch("@@|@begin|@end|{!|!}|<b>|<i>", text)
        Next
    End Sub

    ''' <summary>Longer than a line of HTML as pandoc wraps it</summary>
    Private Const LongText As String = "More, in words that run on for longer than one line of the HTML that pandoc writes"

    ''' <summary>
    ''' Pandoc writes the markers, the styles and the captions (restyled to Word's caption style);
    ''' Open XML adds the ruby, the alignment, the colour, the heading level of Part Title, Heading 1 under Book Part and the bold and italic of Strong and Emphasis.
    ''' </summary>
    Private Function MakeMarkedDocument() As String
        ' The lone "#" is an empty heading, placed just before the {!{dt}!} and {!{dd}!}
        ' definition markers.
        Dim docx = MakeDocument("marked.docx", "# Chapter One" & vbLf & vbLf & "@begin aside@ Tip" & vbLf & vbLf & "Aside text." & vbLf & vbLf & "@end aside@" & vbLf & vbLf &
            "@begin details@ " & LongText & vbLf & vbLf & "Hidden text." & vbLf & vbLf & "@end details@" & vbLf & vbLf & "Ruby" & vbLf & vbLf & "Centred text." & vbLf & vbLf & "Right text." & vbLf & vbLf &
            "::: {custom-style=""Part Title""}" & vbLf & "Part heading" & vbLf & ":::" & vbLf & vbLf & "::: {custom-style=""Book Part""}" & vbLf & "Book heading" & vbLf & ":::" & vbLf & vbLf & "A [bold]{custom-style=""Strong""} [italic]{custom-style=""Emphasis""} end." & vbLf & vbLf & "![A blue sky](sky.png)" & vbLf & vbLf &
            "| Name | Value |" & vbLf & "|------|-------|" & vbLf & "| a    | 1     |" & vbLf & vbLf & ": Numbers" & vbLf & vbLf &
            "A [" & LongText & "]{custom-style=""Strong""} and [" & LongText & "]{custom-style=""Emphasis""} word, [mapped]{custom-style=""Key Word""} and [red]{custom-style=""Red""}." & vbLf & vbLf &
            "::: {custom-style=""Note""}" & vbLf & "Mapped paragraph." & vbLf & ":::" & vbLf & vbLf & "## Right heading" & vbLf & vbLf & "#" & vbLf & vbLf & "{!{dt}!}Term{!{/dt}!}" & vbLf & vbLf & "{!{dd}!}Meaning{!{/dd}!}" & vbLf)
        ' The package is opened for editing, and the changes below are saved when it is disposed
        ' at End Using.
        Using doc = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(docx, True)
            Dim paras = doc.MainDocumentPart.Document.Body.Descendants(Of W.Paragraph).ToList
            ' Appends a ruby run whose base is "KAN" and whose reading is "kan". The output must
            ' show it as ruby, rt and rp elements.
            paras.First(Function(p) p.InnerText = "Ruby").AppendChild(New W.Run(New W.Ruby(New W.RubyContent(New W.Run(New W.Text("kan"))), New W.RubyBase(New W.Run(New W.Text("KAN"))))))
            ' The match on EndsWith(LongText) picks the "@begin details@" paragraph. The paragraph
            ' that contains LongText in the middle ends with "." instead.
            For Each centred In paras.Where(Function(p) p.InnerText = "Centred text." Or p.InnerText = "Chapter One" Or p.InnerText.EndsWith(LongText))
                centred.ParagraphProperties.Justification = New W.Justification With {.Val = W.JustificationValues.Center}
            Next
            paras.First(Function(p) p.InnerText = "Right heading").ParagraphProperties.Justification = New W.Justification With {.Val = W.JustificationValues.Right}
            paras.First(Function(p) p.InnerText = "Right text.").ParagraphProperties.Justification = New W.Justification With {.Val = W.JustificationValues.Right}
            For Each caption In paras.Where(Function(p) p.InnerText = "A blue sky" Or p.InnerText = "Numbers")
                ' Both caption paragraphs are given the style id "Caption".
                caption.ParagraphProperties.ParagraphStyleId.Val = "Caption"
            Next
            ' Removes the first table's own caption property, so the table caption checked in the
            ' outputs comes from the "Numbers" paragraph.
            doc.MainDocumentPart.Document.Body.Descendants(Of W.TableCaption).First.Remove()
            ' The "red" run already has run properties from its "Red" character style, so a colour
            ' can be set on them directly.
            paras.SelectMany(Function(p) p.Descendants(Of W.Run)).First(Function(r) r.InnerText = "red").RunProperties.Color = New W.Color With {.Val = "FF0000"}
            Dim styles = doc.MainDocumentPart.StyleDefinitionsPart.Styles.Elements(Of W.Style).ToList
            styles.First(Function(s) s.StyleId = "PartTitle").StyleParagraphProperties = New W.StyleParagraphProperties(New W.OutlineLevel With {.Val = 1})
            ' A lookup that follows basedOn, as GetEffectiveHeadingLevel does, finds Heading1's
            ' outline level for BookPart.
            styles.First(Function(s) s.StyleId = "BookPart").BasedOn = New W.BasedOn With {.Val = "Heading1"}
            styles.First(Function(s) s.StyleId = "Strong").StyleRunProperties = New W.StyleRunProperties(New W.Bold)
            styles.First(Function(s) s.StyleId = "Emphasis").StyleRunProperties = New W.StyleRunProperties(New W.Italic)
        End Using
        Return docx
    End Function

    ''' <summary>
    ''' Four chapters each hold a PageNumberDAISY paragraph numbered 1 to 4, and a typed marker adds
    ''' page 5. Each must become an EPUB pagebreak with id pageN, and the nav's page list must
    ''' follow document order.
    ''' </summary>
    <Fact>
    Public Sub PageNumberParagraphsBecomePageBreaksListedInDocumentOrder()
        Dim markdown = ""
        For page = 1 To 4
            markdown &= "# Chapter " & page & vbLf & vbLf & "::: {custom-style=""PageNumberDAISY""}" & vbLf & page & vbLf & ":::" & vbLf & vbLf & "Page text." & vbLf & vbLf
        Next
        ' A marker typed in the text, opening with a line break
        Prepare(MakeDocument("paged.docx", markdown & "{{{{\" & vbLf & "5}}}}" & vbLf))
        ' "PNDAISY" picks the PageNumberDAISY paragraphs as the source of page numbers.
        Main.GeneratePageNumbersFrom = "PNDAISY"
        ' The "&" in the title comes out as "+" in the pagination source, so "Cats & Dogs" becomes
        ' "Word document- Cats + Dogs.".
        Main.EPUBmetadataTitle = "Cats & Dogs"
        Assert.True(Main.ConvertFromWord(True) >= 1)
        Assert.True(Main.PagesMarked)
        ' The pagination source names the title
        Assert.Contains("Word document- Cats + Dogs.", Xml.Linq.XDocument.Parse(ReadEntries(Path.Combine(Folder, "paged.epub"), ".opf")).ToString)
        Dim text = ReadEntries(Path.Combine(Folder, "paged.epub"), ".xhtml")
        Assert.Contains("epub:type=""pagebreak""", text)
        Assert.Contains("id=""page2""", text)
        Assert.Contains("id=""page5""", text)
        Assert.DoesNotContain("}}}}", text)
        Dim pageList = ReadEntries(Path.Combine(Folder, "paged.epub"), "nav.xhtml")
        ' The search starts at the page list, so that page links elsewhere in the nav don't count.
        pageList = pageList.Substring(pageList.IndexOf("id=""page-list"""))
        ' Sorting 1 to 4 by where each link appears gives back {1, 2, 3, 4} only if the links
        ' appear in ascending order.
        Assert.Equal({1, 2, 3, 4}, {1, 2, 3, 4}.OrderBy(Function(page) pageList.IndexOf("#page" & page & """")))
    End Sub

    ''' <summary>
    ''' Italian has no EPUB strings of its own, so English ones such as "Start of content" are used
    ''' and missingLocalStrings is set. French has its own, so the flag stays off and "Début du
    ''' contenu" appears.
    ''' </summary>
    <Fact>
    Public Sub ALanguageWithoutTheEPUBsOwnWordsFallsBackToEnglishAndIsFlagged()
        Prepare(MakeDocument("italian.docx", "# Capitolo" & vbLf & vbLf & "Testo." & vbLf))
        Main.EPUBLanguage = "Italian: it"
        Assert.True(Main.ConvertFromWord(True) >= 1)
        Assert.True(Main.missingLocalStrings)
        Assert.Contains("Start of content", ReadEntries(Path.Combine(Folder, "italian.epub"), "nav.xhtml"))
        Prepare(MakeDocument("french.docx", "# Chapitre" & vbLf & vbLf & "Texte." & vbLf))
        Main.EPUBLanguage = "French: fr"
        ' The French conversion's result is not asserted; only the flag and the nav text are
        ' checked.
        Main.ConvertFromWord(True)
        Assert.False(Main.missingLocalStrings)
        Assert.Contains("Début du contenu", ReadEntries(Path.Combine(Folder, "french.epub"), "nav.xhtml"))
    End Sub

    <Fact>
    Public Sub ADocumentWithoutALanguageTakesTheSystemsLanguage()
        Prepare(MakeDocument("nolanguage.docx", "# Kapitel" & vbLf & vbLf & "Text." & vbLf))
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' With no language in the document, the thread culture decides, and de-DE must come out as
        ' lower-case "de-de" in dc:language. The culture is restored in Finally so the other tests
        ' keep theirs.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.True(Main.ConvertFromWord(True) >= 1)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Contains(">de-de</dc:language>", ReadEntries(Path.Combine(Folder, "nolanguage.epub"), ".opf"))
    End Sub

    ''' <summary>
    ''' With detectLanguages on, text in another language must get a lang attribute, whether the
    ''' language comes from a paragraph style, a character style or a run's own properties.
    ''' </summary>
    <Fact>
    Public Sub DetectedChangesOfLanguageAreMarkedFromTheRunsAndTheirStyles()
        Dim docx = MakeDocument("languages.docx", "# Chapter" & vbLf & vbLf & "English words, more of them than all the other words together." & vbLf & vbLf &
            "::: {custom-style=""Japanese Note""}" & vbLf & "にほんご" & vbLf & ":::" & vbLf & vbLf & "A [ひらがな]{custom-style=""Japanese Word""} word." & vbLf & vbLf & "French." & vbLf)
        Using doc = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(docx, True)
            ' East Asian language given by a paragraph style and by a character style alone
            For Each style In doc.MainDocumentPart.StyleDefinitionsPart.Styles.Elements(Of W.Style).Where(Function(s) s.StyleId.Value.StartsWith("Japanese"))
                ' Only the styles carry ja-JP: "Japanese Note" is a paragraph style and "Japanese
                ' Word" a character style. The runs in them have no language of their own.
                style.StyleRunProperties = New W.StyleRunProperties(New W.Languages With {.EastAsia = "ja-JP"})
            Next
            ' A French run with two texts, either side of a break
            Dim french = doc.MainDocumentPart.Document.Body.Descendants(Of W.Paragraph).First(Function(p) p.InnerText = "French.")
            ' The paragraph's runs are replaced by one run holding two texts split by a break.
            ' Both texts must be marked fr-fr, not only the one before the break.
            french.RemoveAllChildren(Of W.Run)()
            french.Append(New W.Run(New W.RunProperties(New W.Languages With {.Val = "fr-FR"}), New W.Text("Bonjour"), New W.Break, New W.Text("Au revoir")))
        End Using
        Prepare(docx)
        Main.detectLanguages = True
        Assert.True(Main.ConvertFromWord(True) >= 1)
        Dim text = System.Text.RegularExpressions.Regex.Replace(ReadEntries(Main.Output, ".xhtml"), "\s+", " ")
        For Each marked In {"ja-jp"">にほんご<", "ja-jp"">ひらがな<", "fr-fr"">Bonjour<", "fr-fr"">Au revoir<"}
            Assert.Contains(" lang=""" & marked, text)
        Next
    End Sub

    <Fact>
    Public Sub CancellingTheDialogEndsWithoutOutput()
        Prepare(MakeDocument("cancelled.docx", "Nothing to see." & vbLf))
        ' Cancel gives -2, and no EPUB may be written.
        Assert.Equal(-2, ConvertThroughDialog(Sub(dialog) dialog.btnCancel.PerformClick()))
        Assert.False(File.Exists(Path.Combine(Folder, "cancelled.epub")))
    End Sub

    ''' <summary>
    ''' Three failures in turn: an empty document and a missing file both give 0, and the missing
    ''' file also prints the copy failure. A document locked by another stream gives -6.
    ''' </summary>
    <Fact>
    Public Sub AnEmptyMissingOrLockedDocumentFails()
        Prepare(MakeDocument("empty.docx", ""))
        Assert.Equal(0, Main.ConvertFromWord(True))
        Prepare(Path.Combine(Folder, "missing.docx"))
        ' Without the main window shown, the messages go to the console.
        Dim console = System.Console.Out, messages As New StringWriter
        System.Console.SetOut(messages)
        Try
            Assert.Equal(0, Main.ConvertFromWord(True))
        Finally
            System.Console.SetOut(console)
        End Try
        Assert.Contains(Save_as_EPUB.My.Resources.Resource.FrmSaveAsEPUB_ConvertWordToEPUB_Failed_to_copy_the_Word_document_to_the_temporary_folder, messages.ToString)
        Dim locked = MakeDocument("locked.docx", "Some text." & vbLf)
        Prepare(locked)
        ' FileShare.None holds the file exclusively for the whole call and frees it at End Using.
        Using New FileStream(locked, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Assert.Equal(-6, Main.ConvertFromWord(True))
        End Using
    End Sub

    ''' <summary>
    ''' Starts the program once, then again with a document path. The second copy must exit with 0
    ''' within 30 seconds while the first keeps running. Both are killed in Finally if still alive.
    ''' </summary>
    <Fact>
    Public Sub ASecondStartEndsAndLeavesTheCopyAlreadyRunning()
        ' The copies' own temp folder holds the single-instance pipe, their own home their settings.
        Dim temp = Path.Combine(Folder, "start")
        ' A fresh folder each time, so that no pipe file from an earlier run ends the wait below
        ' before the first copy is listening.
        If Directory.Exists(temp) Then Directory.Delete(temp, True)
        Directory.CreateDirectory(temp)
        Dim start = Function(arguments As String)
                        Dim info As New ProcessStartInfo("mono", "SaveasEPUB.exe " & arguments) With {.WorkingDirectory = Application.StartupPath, .UseShellExecute = False}
                        info.EnvironmentVariables("TMPDIR") = temp
                        info.EnvironmentVariables("HOME") = temp
                        Return Process.Start(info)
                    End Function
        Dim document = MakeDocument("handed.docx", "Text." & vbLf)
        Dim first = start(""), second As Process = Nothing
        Try
            ' Polls up to 100 times at 200 ms, about 20 seconds, for the first copy's CoreFxPipe_
            ' file before starting the second.
            For tries = 1 To 100
                If Directory.GetFiles(temp, "CoreFxPipe_*").Any Then Exit For
                Threading.Thread.Sleep(200)
            Next
            second = start("""" & document & """")
            Assert.True(second.WaitForExit(30000))
            Assert.Equal(0, second.ExitCode)
            Assert.False(first.HasExited)
        Finally
            For Each copy In {first, second}
                If copy IsNot Nothing AndAlso Not copy.HasExited Then copy.Kill()
            Next
        End Try
    End Sub
End Class
