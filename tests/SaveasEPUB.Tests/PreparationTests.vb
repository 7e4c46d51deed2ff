Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing

''' <summary>
''' ConvertFromWord's preparation of the copy: embedded audio and video, malformed hyperlinks,
''' Simplify Word markup and the MathType check.
''' </summary>
Public Class PreparationTests

    ''' <summary>
    ''' The mp3 is 256 bytes with "TAG" written at offset 128, so it opens the last 128 bytes as an
    ''' ID3v1 tag does, and the title "Birdsong" follows it. The test expects that title to become
    ''' the audio element's aria-label.
    ''' </summary>
    <Fact>
    Public Sub EmbeddedAudioAndVideoBecomeAudioAndVideoInTheEPUBAndTheHTML()
        Dim docx = MakeDocument("media.docx", "# Sounds" & vbLf & vbLf & "Listen and watch." & vbLf)
        ' An mp3 whose ID3 (v1) tag holds the title, and an mp4, packaged as Word packages files
        Dim mp3(255) As Byte
        System.Text.Encoding.ASCII.GetBytes("TAGBirdsong").CopyTo(mp3, 128)
        EmbedObject(docx, "Package", Ole10Native("bird song.mp3", mp3))
        EmbedObject(docx, "Package", Ole10Native("clip.mp4", New Byte(99) {}))
        Prepare(docx)
        Assert.True(Main.ConvertFromWord(True) >= 1)
        ' Whitespace is collapsed to single spaces so the assertions don't depend on line breaks
        ' or indentation in the output.
        Dim text = System.Text.RegularExpressions.Regex.Replace(ReadEntries(Main.Output, ".xhtml"), "\s+", " ")
        ' Chapters link one level up to EPUB/audio, which the zip checks below confirm.
        Assert.Contains("<audio src=""../audio/bird_song.mp3"" controls=""controls"" aria-label=""Birdsong""", text)
        Assert.Contains("<video src=""../video/clip.mp4""", text)
        Assert.DoesNotContain("@@@", text)
        Assert.Equal(1, Main.embeddedAudioCount)
        Assert.Equal(1, Main.embeddedVideoCount)
        Using zip = IO.Compression.ZipFile.OpenRead(Main.Output)
            ' The full 256 bytes arrive in the EPUB, so the file is extracted whole and not just
            ' its tag.
            Assert.Equal(256, zip.GetEntry("EPUB/audio/bird_song.mp3").Length)
            Assert.NotNull(zip.GetEntry("EPUB/video/clip.mp4"))
        End Using

        ' Twice: the second time the files of the first are in the folder
        For i = 1 To 2
            Prepare(docx)
            ' Set on each pass after Prepare, before the dialog is driven to make the HTML.
            Save_as_EPUB.Settings.Default.OfferOtherFormats = True
            Assert.True(ConvertThroughDialog(Sub(dialog) MakeHTMLFromTheOtherFormatsTab(dialog, dialog.btnMakeHTML)) >= 1)
        Next
        Dim html = System.Text.RegularExpressions.Regex.Replace(File.ReadAllText(Path.Combine(Folder, "media", "media.html")), "\s+", " ")
        ' The HTML sits in the media folder next to its audio and video folders, so its links
        ' start with "./", not "../".
        Assert.Contains("<audio src=""./audio/bird_song.mp3"" controls=""controls"" aria-label=""Birdsong""", html)
        Assert.Contains("<video src=""./video/clip.mp4""", html)
        Assert.DoesNotContain("@@@", html)
        Assert.True(File.Exists(Path.Combine(Folder, "media", "audio", "bird_song.mp3")))
        Assert.True(File.Exists(Path.Combine(Folder, "media", "video", "clip.mp4")))
    End Sub

    <Fact>
    Public Sub MediaSideBySideTwiceAndWithAmpersandsAllPlayInAWellFormedEPUBAndHTML()
        Dim docx = MakeDocument("media2.docx", "# Sounds" & vbLf)
        Dim mp3(255) As Byte
        System.Text.Encoding.ASCII.GetBytes("TAGBirds & Bees").CopyTo(mp3, 128)
        For Each name In {"birdsong.mp3", "clip.mp4", "birdsong.mp3", "Q&A.mp4"}
            ' Only the mp3s get the tagged bytes. The mp4s are 100 zero bytes, and birdsong.mp3 is
            ' embedded twice.
            EmbedObject(docx, "Package", Ole10Native(name, If(name.EndsWith("mp3"), mp3, New Byte(99) {})))
        Next
        ' The first two side by side: "Both here: [mp3] and [mp4] together."
        Using doc = WordprocessingDocument.Open(docx, True)
            ' The parents of the embedded objects are their runs, in document order: runs(0) holds
            ' the first birdsong.mp3 and runs(1) holds clip.mp4.
            Dim runs = doc.MainDocumentPart.Document.Body.Descendants(Of EmbeddedObject).Select(Function(o) o.Parent).ToList
            Dim words = Function(s As String) New Run(New Text(s) With {.Space = DocumentFormat.OpenXml.SpaceProcessingModeValues.Preserve})
            ' The paragraph is dropped from the body, and then the run is detached from it so it
            ' has no parent and can be inserted elsewhere.
            runs(1).Parent.Remove() : runs(1).Remove()
            runs(0).InsertBeforeSelf(words("Both here: "))
            runs(0).InsertAfterSelf(words(" together."))
            runs(0).InsertAfterSelf(runs(1))
            ' Each InsertAfterSelf lands right after runs(0), so the inserts run in reverse order.
            ' The paragraph ends as "Both here: ", mp3, " and ", mp4, " together."
            runs(0).InsertAfterSelf(words(" and "))
        End Using
        Prepare(docx)
        Assert.True(Main.ConvertFromWord(True) >= 1)
        Using zip = IO.Compression.ZipFile.OpenRead(Main.Output)
            For Each chapter In zip.Entries.Where(Function(e) e.FullName.EndsWith(".xhtml"))
                ' Load throws on XML that isn't well-formed, so this loop is the check that every
                ' chapter parses.
                Xml.Linq.XDocument.Load(chapter.Open())
            Next
            Assert.NotNull(zip.GetEntry("EPUB/video/Q&A.mp4"))
        End Using
        Dim opf = ReadEntries(Main.Output, ".opf")
        ' A single manifest item is expected although birdsong.mp3 is embedded twice.
        Assert.Single(System.Text.RegularExpressions.Regex.Matches(opf, "href=""audio/birdsong.mp3"""))
        Assert.Contains("href=""video/Q&amp;A.mp4""", opf)
        Dim epub = ReadEntries(Main.Output, ".xhtml")

        Prepare(docx)
        Save_as_EPUB.Settings.Default.OfferOtherFormats = True
        Assert.True(ConvertThroughDialog(Sub(dialog) MakeHTMLFromTheOtherFormatsTab(dialog, dialog.btnMakeHTML)) >= 1)
        Dim html = File.ReadAllText(Path.Combine(Folder, "media2", "media2.html"))
        Xml.Linq.XDocument.Parse(html)
        Assert.True(File.Exists(Path.Combine(Folder, "media2", "video", "Q&A.mp4")))
        ' Rewriting "./" to "../" in the HTML lets the same patterns check both outputs.
        For Each text In {epub, html.Replace("""./", """../")}
            text = System.Text.RegularExpressions.Regex.Replace(text, "\s+", " ")
            ' The pattern accepts either a self-closing element or one with an explicit end tag.
            Assert.Matches("Both here: <audio src=""../audio/birdsong.mp3"" controls=""controls"" aria-label=""Birds &amp; Bees"" ?(/|></audio)> and <video src=""../video/clip.mp4""[^>]*(/|></video)> together.", text)
            ' Both embeddings of the mp3 play, from the same file.
            Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(text, "<audio src=""../audio/birdsong.mp3""").Count)
            Assert.Contains("<video src=""../video/Q&amp;A.mp4""", text)
            Assert.DoesNotContain("@@@", text)
        Next
        ' An HTML reader does not take "/>" as the end of an audio element
        Assert.Contains("""Birds &amp; Bees""></audio> and <video", System.Text.RegularExpressions.Regex.Replace(html, "\s+", " "))
    End Sub

    <Fact>
    Public Sub ADocumentWithAMalformedHyperlinkConverts()
        Prepare(MakeDocument("badlink.docx", "# Contact" & vbLf & vbLf & "Write [to us](mailto:me@x.com;you@y.com) today." & vbLf))
        Assert.True(Main.ConvertFromWord(True) >= 1)
        Assert.Contains("http://broken-link/", ReadEntries(Path.Combine(Folder, "badlink.epub"), ".xhtml"))
        Assert.Contains("malformed URLs", Main.conversionWarnings)
    End Sub

    ''' <summary>
    ''' Runs of the first three paragraphs are replaced. Paragraph one gets three plain runs,
    ''' paragraph two a run holding a break followed by a second run, and paragraph three a tab that
    ''' opens its second run. This covers breaks and tabs that sit inside or at the edge of a run.
    ''' </summary>
    <Fact>
    Public Sub SimplifyWordMarkupMergesTheRunsOfTheCopyAndKeepsBreaksAndTabs()
        Dim docx = MakeDocument("runs.docx", "One." & vbLf & vbLf & "Two." & vbLf & vbLf & "Three." & vbLf)
        Using doc = WordprocessingDocument.Open(docx, True)
            Dim paras = doc.MainDocumentPart.Document.Body.Descendants(Of Paragraph).ToList
            Dim t = Function(text As String) New Text(text) With {.Space = DocumentFormat.OpenXml.SpaceProcessingModeValues.Preserve}
            Dim runs = {({New Run(t("Several ")), New Run(t("words ")), New Run(t("together."))}),
                        ({New Run(t("Line one"), New Break, t("Line two")), New Run(t(" and more"))}),
                        ({New Run(t("Name:")), New Run(New TabChar, t("Value"))})}
            For i = 0 To 2
                paras(i).RemoveAllChildren(Of Run)()
                paras(i).Append(runs(i))
            Next
        End Using
        Prepare(docx)
        Save_as_EPUB.Settings.Default.CleanWordXML = True
        Assert.True(Main.ConvertFromWord(True) >= 1)
        ' Main.Input is opened read-only after the conversion, and the assertions read the merged
        ' runs from it.
        Using copy = WordprocessingDocument.Open(Main.Input, False)
            Dim paras = copy.MainDocumentPart.Document.Body.Descendants(Of Paragraph).ToList
            Assert.Equal("Several words together.", paras(0).Elements(Of Run).Single.InnerText)
            ' InnerText gives nothing for a break, so the text runs together while the single
            ' break is still kept.
            Assert.Equal("Line oneLine two and more", paras(1).InnerText)
            Assert.Single(paras(1).Descendants(Of Break))
            Assert.Equal("Name:Value", paras(2).InnerText)
            Assert.Single(paras(2).Descendants(Of TabChar))
        End Using
    End Sub

    <Fact>
    Public Sub MathTypeEquationsAskWhetherMathTypeWorksAndAreLeftAsTheyAre()
        Dim docx = MakeDocument("mathtype.docx", "# Sums" & vbLf & vbLf & "An equation follows." & vbLf)
        ' Nothing means the object has only its ProgID and no OLE part.
        EmbedObject(docx, "Equation.DSMT4", Nothing)
        Prepare(docx)
        ' Console output is captured so the MathType message can be checked. The Finally block
        ' restores the console even when the assertion fails.
        Dim messages As New StringWriter, shown As TextWriter = System.Console.Out
        System.Console.SetOut(messages)
        Try
            Assert.True(Main.ConvertFromWord(True) >= 1)
        Finally
            System.Console.SetOut(shown)
        End Try
        Assert.True(Main.mtMathDetected)
        Assert.Contains(Save_as_EPUB.My.Resources.Resources.MathTypeSDKIsNotHappy, messages.ToString)
        Assert.Contains(Save_as_EPUB.My.Resources.Resources.WarningAFullyWorkingCopyOfMathTypeIsRequiredForMthTypeToMathMLConversions, Main.conversionWarnings)
        ' The equation is detected, but none is converted.
        Assert.Equal(0, Main.mtMathConversions)
    End Sub

    ''' <summary>
    ''' Appends a paragraph holding an embedded object (w:object with o:OLEObject) of this ProgID,
    ''' its OLE part holding the compound file given (none: no part).
    ''' </summary>
    Private Sub EmbedObject(docx As String, progId As String, compoundFile As Byte())
        Using doc = WordprocessingDocument.Open(docx, True)
            ' Marked as embedded and not linked. The ProgID alone decides what the converter
            ' treats the object as.
            Dim ole As New DocumentFormat.OpenXml.Vml.Office.OleObject With {.Type = DocumentFormat.OpenXml.Vml.Office.OleValues.Embed, .ProgId = progId}
            If compoundFile IsNot Nothing Then
                Dim part = doc.MainDocumentPart.AddEmbeddedObjectPart("application/vnd.openxmlformats-officedocument.oleObject")
                Using s = part.GetStream()
                    s.Write(compoundFile, 0, compoundFile.Length)
                End Using
                ' The relationship ID ties o:OLEObject to the part it reads.
                ole.Id = doc.MainDocumentPart.GetIdOfPart(part)
            End If
            Dim body = doc.MainDocumentPart.Document.Body
            ' The paragraph goes in before the section properties, which stay at the end of the
            ' body.
            body.InsertBefore(New Paragraph(New Run(New EmbeddedObject(ole))), body.Elements(Of SectionProperties).FirstOrDefault)
        End Using
    End Sub

    ''' <summary>A compound file whose Ole10Native stream packages the file, as Word's Packager does.</summary>
    Private Function Ole10Native(fileName As String, data As Byte()) As Byte()
        Dim ansi = Function(s As String) System.Text.Encoding.ASCII.GetBytes(s & vbNullChar)
        Dim native As New MemoryStream
        Using w As New BinaryWriter(native, System.Text.Encoding.ASCII, True)
            ' The leading Int32 is a size placeholder that is overwritten at the end. The
            ' Write(Byte()) calls add raw bytes with no length prefix. The file names end in a
            ' null because of ansi.
            w.Write(0) : w.Write(CShort(2)) : w.Write(ansi(fileName)) : w.Write(ansi("C:\media\" & fileName))
            ' This path is written with its byte length, null included, as an Int32 prefix.
            w.Write(&H30000) : w.Write(ansi("C:\temp\" & fileName).Length) : w.Write(ansi("C:\temp\" & fileName))
            w.Write(data.Length) : w.Write(data)
            ' The size excludes its own 4 bytes. For "clip.mp4" with 100 bytes the stream is
            ' 4+2+9+18+4+4+17+4+100 = 162 bytes, so 158 is written.
            native.Position = 0 : w.Write(CInt(native.Length - 4))
        End Using
        Dim cfb As New MemoryStream
        ' LeaveOpen keeps cfb readable after disposing the root storage, which writes the compound
        ' file out.
        Using root = OpenMcdf.RootStorage.Create(cfb, OpenMcdf.Version.V3, OpenMcdf.StorageModeFlags.LeaveOpen)
            Using s = root.CreateStream(ChrW(1) & "Ole10Native")
                native.WriteTo(s)
            End Using
        End Using
        Return cfb.ToArray
    End Function
End Class
