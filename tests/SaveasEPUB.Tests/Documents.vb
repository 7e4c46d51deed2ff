<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: documents made with pandoc, the program's own forms (their default
''' instances, as the program uses them), the options WordToEPUB_Shown reads from the settings,
''' and a reader for what was written.
''' </summary>
Friend Module Documents
    Friend ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "SaveasEPUBTests")

    Friend ReadOnly Property Main As FrmWordToEPUB
        Get
            Return Save_as_EPUB.My.MyProject.Forms.FrmWordToEPUB
        End Get
    End Property

    ''' <summary>Writes the markdown, makes three pictures beside it and has pandoc make the document.</summary>
    Friend Function MakeDocument(name As String, markdown As String) As String
        Directory.CreateDirectory(Folder)
        For Each pic In {({"sky.png", Color.SkyBlue}), ({"sun.png", Color.Orange}), ({"box.bmp", Color.Green})}
            If Not File.Exists(Path.Combine(Folder, pic(0))) Then
                Using bmp As New Bitmap(120, 90), g = Graphics.FromImage(bmp)
                    g.Clear(pic(1))
                    bmp.Save(Path.Combine(Folder, pic(0)), If(pic(0).EndsWith(".bmp"), Drawing.Imaging.ImageFormat.Bmp, Drawing.Imaging.ImageFormat.Png))
                End Using
            End If
        Next
        File.WriteAllText(Path.Combine(Folder, name & ".md"), markdown)
        Dim info As New ProcessStartInfo("pandoc", """" & name & ".md"" -o """ & name & """") With {.WorkingDirectory = Folder, .UseShellExecute = False}
        Using p = Process.Start(info)
            p.WaitForExit()
        End Using
        Return Path.Combine(Folder, name)
    End Function

    Friend Const Book As String = "---" & vbLf & "title: Test Book" & vbLf & "author: Ann Author" & vbLf & "---" & vbLf & vbLf &
        "# Chapter One" & vbLf & vbLf & "First words." & vbLf & vbLf & "![A blue sky](sky.png)" & vbLf & vbLf &
        "## Section One" & vbLf & vbLf & "![](sun.png)" & vbLf & vbLf &
        "| Name | Value |" & vbLf & "|------|-------|" & vbLf & "| a    | 1     |" & vbLf & vbLf &
        "# Chapter Two" & vbLf & vbLf & "Last words." & vbLf

    ''' <summary>Marks the picture named like this as decorative, as Word does.</summary>
    Friend Sub MarkDecorative(docx As String, pictureName As String)
        Using doc = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(docx, True)
            For Each docPr In doc.MainDocumentPart.Document.Body.Descendants(Of DocumentFormat.OpenXml.Drawing.Wordprocessing.DocProperties)
                If docPr.Description Is Nothing OrElse docPr.Description.Value = "" Then
                    docPr.Description = Nothing
                    docPr.AppendChild(New DocumentFormat.OpenXml.Drawing.NonVisualDrawingPropertiesExtensionList(
                        New DocumentFormat.OpenXml.Drawing.NonVisualDrawingPropertiesExtension(New DocumentFormat.OpenXml.OpenXmlUnknownElement("adec", "decorative", "http://schemas.microsoft.com/office/drawing/2017/decorative")) With {.Uri = "{C183D7F6-B498-43B3-948B-1728B52AA6E4}"}))
                    Dim ext = docPr.Descendants(Of DocumentFormat.OpenXml.OpenXmlUnknownElement).First
                    ext.SetAttribute(New DocumentFormat.OpenXml.OpenXmlAttribute("val", "", "1"))
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The options WordToEPUB_Shown takes from the settings for every file, and the file and
    ''' folder it sets for one.
    ''' </summary>
    Friend Sub Prepare(source As String, Optional targetFolder As String = Nothing)
        If FrmWordToEPUB.logger Is Nothing Then FrmWordToEPUB.logger = log4net.LogManager.GetLogger("tests")
        SharedCode.BuildLanguageHashTable()
        With Main
            .CoverThumbHeight = .picCoverImage.Height
            .CoverThumbWidth = .picCoverImage.Width
            .SourceFile = source
            .TargetFolder = If(targetFolder, Path.GetDirectoryName(source))
            .TargetFilename = Path.GetFileName(source)
            .EPUBLanguage = ""
            .detectLanguages = False
            .EPUBPageDirection = "ltr"
            .EPUBHTMLSplit = "1"
            .TOCDepth = "3"
            .TOC = True
            .TOCTitle = ""
            .convertAllImages = True
            .EPUBDefaultImageConversionType = "JPG"
            .styleMode = FrmWordToEPUB.StyleModeEnum.FromOptions
            .TextJustification = FrmWordToEPUB.JustificationEnum.Null
            .EPUBFont = "None"
            .TableStyle = FrmWordToEPUB.TableStyleEnum.GridStyle
            .EPUBCSS = Application.StartupPath & "\CSS\wordtoepub.css"
            .MapParaStyleToParaClass = ""
            .MapCharStyleToSpanClass = ""
            .EPUBmetadataCreator = "Unknown"
            For Each field In {"EPUBmetadataContributor", "EPUBmetadataDescription", "EPUBmetadataSubject", "EPUBmetadataTitle", "EPUBmetadataSubtitle", "EPUBmetadataA11ySummary",
                               "EPUBmetadataSource", "EPUBmetadataSourceDate", "EPUBmetadataPublisher", "EPUBmetadataRights", "EPUBmetadataISBN", "EPUBCoverImageAlt"}
                GetType(FrmWordToEPUB).GetField(field).SetValue(Main, "")
            Next
            .EPUBmetadataDate = Date.Today.ToString("yyyy-MM-dd")
            .EPUBCoverImage = Application.StartupPath & "\CoverImages\DefaultCoverImage.png"
            .EPUBCoverImageSource = "FromDocument"
            .EPUBCoverBackgroundImage = Application.StartupPath & "\CoverBackgrounds\CoverBackground.jpg"
            .EPUBMathStyle = "MathML"
            .EPUBAddMetadataPage = False
            .GeneratePageNumbersFrom = "NoPageNumbers"
            .CoverImage = True
            .CoverImageInline = False
            .customimagefilename = "image"
        End With
    End Sub

    ''' <summary>
    ''' Runs ConvertFromWord for one file as the program does; once the choices dialog shows, the
    ''' action is done on it (it clicks a button).
    ''' </summary>
    Friend Function ConvertThroughDialog(onDialog As Action(Of ConversionChoices)) As Integer
        Save_as_EPUB.My.MyProject.Forms.ConversionChoices = Nothing
        Dim dialog = Save_as_EPUB.My.MyProject.Forms.ConversionChoices
        Dim ticks As Integer = 0
        ' A thread timer posts to the dialog's own loop; a dialog still open 30 s later is cancelled, so the test fails instead of hanging.
        Using watcher As New Threading.Timer(Sub()
                                                 If dialog.IsHandleCreated AndAlso dialog.Visible Then
                                                     ticks += 1
                                                     If ticks = 1 Then dialog.BeginInvoke(onDialog, dialog)
                                                     If ticks = 150 Then dialog.BeginInvoke(Sub() dialog.btnCancel.PerformClick())
                                                 End If
                                             End Sub, Nothing, 500, 200)
            Return Main.ConvertFromWord(False)
        End Using
    End Function

    ''' <summary>On the choices dialog: the other formats tab, then the button (HTML or HTML zip).</summary>
    Friend Sub MakeHTMLFromTheOtherFormatsTab(dialog As ConversionChoices, button As Button)
        dialog.btnMore.PerformClick()
        dialog.tabMoreOptions.SelectedTab = dialog.pageOtherOutputs
        button.PerformClick()
    End Sub

    ''' <summary>The text of every entry of the zip whose name ends like this, joined.</summary>
    Friend Function ReadEntries(zipFile As String, nameEnd As String) As String
        Using zip = IO.Compression.ZipFile.OpenRead(zipFile)
            Return String.Join(vbLf, zip.Entries.Where(Function(e) e.FullName.EndsWith(nameEnd)).Select(Function(e) New StreamReader(e.Open()).ReadToEnd()))
        End Using
    End Function
End Module
