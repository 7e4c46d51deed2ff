''' <summary>
''' Each choice of the choices dialog's cover tab, made on the dialog as the program shows it, and
''' the cover it leaves in the EPUB (EPUB/media/cover.*, the opf's cover-image item, cover.xhtml).
''' </summary>
Public Class CoverTests

    ''' <summary>
    ''' Two settings go in before the dialog: an image cover with text colour #004080, and
    ''' CoverImageInline set True so that the check on it after the conversion shows the conversion
    ''' cleared it.
    ''' </summary>
    <Fact>
    Public Sub TheFirstPageWithoutAThumbnailGivesATitleCoverInThePackageOnly()
        Prepare(MakeDocument("firstpage.docx", Book))
        Main.CoverImageInline = True
        Save_as_EPUB.Settings.Default.LastCoverImageOrColor = "Image"
        Save_as_EPUB.Settings.Default.LastCoverTextColor = "#004080"
        ' ConvertThroughDialog returns what ConvertFromWord returns, and the tests count one or
        ' more as a finished conversion.
        Assert.True(ConvertThroughDialog(Sub(dialog)
                                             dialog.radUseFirstPageForCover.Checked = True
                                             dialog.btnOK.PerformClick()
                                         End Sub) >= 1)
        Assert.False(Main.CoverImageInline)
        Assert.Contains("properties=""cover-image""", ReadEntries(Main.Output, ".opf"))
        ' ReadEntries joins the text of the entries it matches. With no cover.xhtml entry,
        ' String.Join over nothing gives "", so this checks that no cover page was written while
        ' the opf still names a cover image.
        Assert.Equal("", ReadEntries(Main.Output, "cover.xhtml"))
        ' CountPixels counts each matching sampled pixel as 4. More than 1000 therefore means more
        ' than 250 sampled pixels within 40 per channel of #004080.
        Assert.True(CountPixels(Main.Output, Color.FromArgb(0, &H40, &H80)) > 1000)
    End Sub

    <Fact>
    Public Sub AnImageFromTheDocumentIsChosenWithNextAndPreviousAndShownAtTheStart()
        ' Book puts sky.png before sun.png, so after renaming, image1 holds the sky-blue picture
        ' and image2 the orange one.
        Prepare(NamedAsWordNamesMedia(MakeDocument("pandoc.docx", Book), "pictures.docx"))
        Dim seen As New List(Of String)
        Assert.True(ConvertThroughDialog(Sub(dialog)
                                             dialog.btnMore.PerformClick()
                                             dialog.tabMoreOptions.SelectedTab = dialog.pageCoverImage
                                             For Each button In {dialog.btnNextImageFromDocument, dialog.btnNextImageFromDocument, dialog.btnPreviousImageFromDocument}
                                                 button.PerformClick()
                                                 ' Backslashes become slashes so that
                                                 ' Path.GetFileName finds the name whichever
                                                 ' separator ImageFromDOCX uses.
                                                 seen.Add(Path.GetFileName(Main.ImageFromDOCX.Replace("\", "/")))
                                             Next
                                             dialog.radCoverAtStart.Checked = True
                                             dialog.txtCoverAlt.Text = "A blue sky cover"
                                             dialog.btnOK.PerformClick()
                                         End Sub) >= 1)
        ' The second Next is expected to leave image2 chosen, and Previous to go back to image1,
        ' the sky.
        Assert.Equal({"image2.png", "image2.png", "image1.png"}, seen)
        ' The pictures are 120 by 90. Sampling every second pixel gives 60 by 45 = 2700 samples,
        ' and 2700 × 4 = 10800 = 120 × 90. So every sampled pixel of the cover must be near sky
        ' blue.
        Assert.Equal(120 * 90, CountPixels(Main.Output, Color.SkyBlue))
        Dim coverPage = ReadEntries(Main.Output, "cover.xhtml")
        ' The PNG from the document is referred to as cover.jpg, one folder up from cover.xhtml,
        ' in media.
        Assert.Contains("src=""../media/cover.jpg""", coverPage)
        Assert.Contains("alt=""A blue sky cover""", coverPage)
    End Sub

    <Fact>
    Public Sub ASelectedImageFileBecomesTheCover()
        Prepare(MakeDocument("selected.docx", Book))
        ' sun.png is the solid orange 120 by 90 picture that MakeDocument makes in Folder.
        Main.EPUBCoverImage = Path.Combine(Folder, "sun.png")
        Assert.True(ConvertThroughDialog(Sub(dialog)
                                             dialog.radUseSelectedForCover.Checked = True
                                             dialog.btnOK.PerformClick()
                                         End Sub) >= 1)
        ' As with the sky picture, 10800 means every sampled pixel of the cover is near orange.
        Assert.Equal(120 * 90, CountPixels(Main.Output, Color.Orange))
    End Sub

    <Fact>
    Public Sub TheTitleAndAuthorAreDrawnOnTheBackgroundImageInTheTextColour()
        Prepare(MakeDocument("titled.docx", Book))
        ' The source starts as the selected image, so the test sees the switch to title and author
        ' made on the dialog.
        Main.EPUBCoverImageSource = "UseSelected"
        Save_as_EPUB.Settings.Default.LastCoverImageOrColor = "Image"
        Save_as_EPUB.Settings.Default.LastCoverTextColor = "#C00000"
        Dim preview As String = ""
        Assert.True(ConvertThroughDialog(Sub(dialog)
                                             dialog.btnMore.PerformClick()
                                             dialog.tabMoreOptions.SelectedTab = dialog.pageCoverImage
                                             dialog.radUseTitleAndAuthor.Checked = True
                                             ' The label is read while the dialog is still open,
                                             ' after the radio button has changed it.
                                             preview = dialog.lblImageInfo.Text
                                             dialog.btnOK.PerformClick()
                                         End Sub) >= 1)
        Assert.Equal("1400 x 2100 px", preview)
        Assert.True(CountPixels(Main.Output, Color.FromArgb(&HC0, 0, 0)) > 1000)
        ' More than 1000000 counted pixels is far beyond the 10800 of a 120 by 90 picture, so this
        ' needs a cover of about the 1400 by 2100 size shown.
        Assert.True(CountPixels(Main.Output, Color.White) > 1000000)
    End Sub

    <Fact>
    Public Sub TheDesignersChoicesMakeTheCoverAndAreKeptForTheNextStart()
        Prepare(MakeDocument("designed.docx", Book))
        Main.EPUBCoverImageSource = "UseTitleAndAuthor"
        ' The default instance is the one the dialog's designer button shows, so the timer can
        ' reach its controls.
        Dim designer = Save_as_EPUB.My.MyProject.Forms.FrmCustomizeCover
        Assert.True(ConvertThroughDialog(Sub(dialog)
                                             ' The timer is started before the designer button is
                                             ' clicked. It ticks every 200 ms on the form thread
                                             ' until the designer is visible, so the choices are
                                             ' made on it while the click is still open.
                                             Dim timer As New Timer With {.Interval = 200}
                                             AddHandler timer.Tick, Sub()
                                                                        If Not designer.Visible Then Return
                                                                        timer.Stop()
                                                                        designer.txtText1.Text = "Designed Title"
                                                                        ' The colours are taken from the buttons' BackColor,
                                                                        ' so setting BackColor stands for a choice made in a
                                                                        ' colour picker.
                                                                        designer.btnTextColor.BackColor = Color.FromArgb(0, 160, 0)
                                                                        designer.radColor.Checked = True
                                                                        designer.btnBackgroundColor.BackColor = Color.FromArgb(0, 0, 128)
                                                                        designer.btnOK.PerformClick()
                                                                    End Sub
                                             timer.Start()
                                             dialog.btnMore.PerformClick()
                                             dialog.tabMoreOptions.SelectedTab = dialog.pageCoverImage
                                             dialog.btnCoverDesigner.PerformClick()
                                             dialog.btnOK.PerformClick()
                                         End Sub) >= 1)
        Assert.Equal("Designed Title", Main.EPUBCoverText1)
        Assert.True(CountPixels(Main.Output, Color.FromArgb(0, 160, 0)) > 1000)
        Assert.True(CountPixels(Main.Output, Color.FromArgb(0, 0, 128)) > 1000000)
        ' Reload discards the values held in memory and reads the stored ones, so the following
        ' checks pass only if the choices were saved.
        Save_as_EPUB.Settings.Default.Reload()
        ' #00A000 and #000080 are the hex forms of (0, 160, 0) and (0, 0, 128).
        Assert.Equal("#00A000", Save_as_EPUB.Settings.Default.LastCoverTextColor)
        Assert.Equal("#000080", Save_as_EPUB.Settings.Default.LastCoverBackgroundColor)
        Assert.Equal("Color", Save_as_EPUB.Settings.Default.LastCoverImageOrColor)
    End Sub

    <Fact>
    Public Sub NoCoverLeavesTheCoverOut()
        Prepare(MakeDocument("uncovered.docx", Book))
        Assert.True(ConvertThroughDialog(Sub(dialog)
                                             dialog.radNoCoverImage.Checked = True
                                             dialog.btnOK.PerformClick()
                                         End Sub) >= 1)
        Assert.DoesNotContain("cover-image", ReadEntries(Main.Output, ".opf"))
        ' CoverBytes gives Nothing when no entry starts with EPUB/media/cover., whatever the
        ' extension.
        Assert.Null(CoverBytes(Main.Output))
    End Sub

    ''' <summary>
    ''' A copy of the document, named like this, with pandoc's word/media/rIdNN parts named image1,
    ''' image2... in document order, as Word names them (relationships and content types follow).
    ''' </summary>
    Private Function NamedAsWordNamesMedia(docx As String, name As String) As String
        Dim named = Path.Combine(Folder, name)
        ' ZipArchiveMode.Create makes the file as new, so a copy left by an earlier run must go
        ' first.
        File.Delete(named)
        Using source = ZipFile.OpenRead(docx), target = ZipFile.Open(named, ZipArchiveMode.Create)
            ' The names are ordered by the number after their first three characters, read with
            ' Val. For example, rId9.png (9) comes before rId12.png (12), where ordering by text
            ' would put rId12 first.
            Dim media = source.Entries.Where(Function(e) e.FullName.StartsWith("word/media/")).OrderBy(Function(e) Val(e.Name.Substring(3))).Select(Function(e) e.Name).ToList
            For Each entry In source.Entries
                Dim entryName = entry.FullName
                Dim content As Byte()
                Using reader = entry.Open(), buffer As New MemoryStream
                    reader.CopyTo(buffer)
                    content = buffer.ToArray()
                End Using
                ' The n-th media name becomes imageN with its own extension, for example rId12.png
                ' → image2.png. This is done in the entry's own name and in the text of every
                ' entry outside word/media, so that references keep pointing at the renamed parts.
                For n = 1 To media.Count
                    Dim wordName = "image" & n & Path.GetExtension(media(n - 1))
                    entryName = entryName.Replace(media(n - 1), wordName)
                    ' Only "media/" followed by the old name is replaced, so other text in the
                    ' relationships and content types stays as it was. The media bytes themselves
                    ' are never decoded.
                    If Not entryName.StartsWith("word/media/") Then content = Text.Encoding.UTF8.GetBytes(Text.Encoding.UTF8.GetString(content).Replace("media/" & media(n - 1), "media/" & wordName))
                Next
                Using writer = target.CreateEntry(entryName).Open()
                    writer.Write(content, 0, content.Length)
                End Using
            Next
        End Using
        Return named
    End Function

    ''' <summary>The bytes of EPUB/media/cover.*, or Nothing.</summary>
    Private Function CoverBytes(epub As String) As Byte()
        Using zip = ZipFile.OpenRead(epub), buffer As New MemoryStream
            ' The first matching entry is taken, so a cover of any extension is found.
            Dim cover = zip.Entries.FirstOrDefault(Function(e) e.FullName.StartsWith("EPUB/media/cover."))
            If cover Is Nothing Then Return Nothing
            cover.Open().CopyTo(buffer)
            Return buffer.ToArray()
        End Using
    End Function

    ''' <summary>How many pixels of the EPUB's cover lie within 40 of this colour in each channel.</summary>
    Private Function CountPixels(epub As String, wanted As Color) As Integer
        ' With no cover, CoverBytes gives Nothing and the MemoryStream constructor throws.
        ' CountPixels is only called where a cover is expected.
        Using cover As New Bitmap(New MemoryStream(CoverBytes(epub)))
            Dim count = 0
            ' Every second column and row is sampled, a quarter of the pixels, and each hit counts
            ' 4 to estimate the total.
            For y = 0 To cover.Height - 1 Step 2
                For x = 0 To cover.Width - 1 Step 2
                    Dim c = cover.GetPixel(x, y)
                    ' CInt is needed because Byte arithmetic would overflow when the wanted
                    ' channel is larger than the pixel's.
                    If Math.Abs(CInt(c.R) - wanted.R) < 40 AndAlso Math.Abs(CInt(c.G) - wanted.G) < 40 AndAlso Math.Abs(CInt(c.B) - wanted.B) < 40 Then count += 4
                Next
            Next
            Return count
        End Using
    End Function
End Class
