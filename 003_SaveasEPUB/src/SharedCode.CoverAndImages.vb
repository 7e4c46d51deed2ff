' Builds and converts the pictures a book needs: it composes a cover by drawing a title and an
' author caption onto either a background picture or a plain colored canvas, re-encodes images as
' JPEG or WebP, and embeds a picture in a Word document. Magick.NET does the raster work, and on
' Unix the module constructor loads its native library before any Magick call is made.
' AddImageToDocument stores a file as an image part and returns its relationship id, which
' AddReferenceToImage then writes into the picture's blip so the drawing points at that part. The
' cover and conversion methods catch and log their exceptions instead of throwing them.
Option Explicit On
Option Infer On

Imports ImageMagick
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml
Imports Drawing = DocumentFormat.OpenXml.Drawing
Imports DW = DocumentFormat.OpenXml.Drawing.Wordprocessing
Imports Picture = DocumentFormat.OpenXml.Drawing.Pictures

Partial Module SharedCode

    ''' <summary>
    ''' Native loader import; Ansi marshals the path as a narrow C string, and the returned handle
    ''' is ignored by the caller below.
    ''' </summary>
    Private Declare Ansi Function dlopen Lib "libdl.so.2" (fileName As String, flags As Integer) As IntPtr

    ''' <summary>
    ''' Magick.NET's native library brings its own GLib and fontconfig, which clash with those of
    ''' Mono's WinForms on Linux. It is loaded here, before the first Magick call, with RTLD_NOW Or
    ''' RTLD_DEEPBIND so that it keeps its symbols to itself.
    ''' </summary>
    Sub New()
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' The library name is chosen by architecture: Arm64 gives the arm64 build and any
            ' other architecture gives x64. The handle is discarded, but the library stays loaded
            ' for the process, so later Magick calls bind to this copy.
            dlopen(Application.StartupPath & "/libMagick.Native-Q8-" & If(Runtime.InteropServices.RuntimeInformation.OSArchitecture = Runtime.InteropServices.Architecture.Arm64, "arm64", "x64") & ".dll.so", 2 Or 8)
        End If
    End Sub

    ''' <summary>
    ''' All inputs arrive as strings. The sizes are parsed, the position picks a layout, and the
    ''' result is always written as JPEG to newCover. Exceptions are only logged, so a caller learns
    ''' of failure only by checking whether newCover exists.
    ''' </summary>
    Public Sub AddTextToCoverImage(ByVal thisBackground As String, ByVal newCover As String, ByVal thisTitle As String, ByVal thisTitleSize As String, ByVal thisAuthor As String, ByVal thisAuthorSize As String, ByVal thisTextJustification As String, ByVal thisFont As String, ByVal thisTextColor As String, ByVal thisTextPosition As String, ByVal thisBackgroundColor As String, ByVal thisImageOrColor As String)

        Try

            ' Forcing color mode here means the image branch below never tries to read a
            ' background file that is missing.
            If System.IO.File.Exists(thisBackground) = False Then
                FrmWordToEPUB.logger.Debug("Cover background file not found, switching to off white (snow) background")
                thisImageOrColor = "Color"
                thisBackgroundColor = "#FFFAFA"
            End If

            Dim height As Integer
            Dim width As Integer
            Dim titleSize As Integer
            Dim authorSize As Integer
            Dim titleX As Integer
            Dim authorX As Integer
            Dim titleY As Integer
            Dim authorY As Integer
            Dim captionHeight As Integer
            Dim authorCaptionHeight As Integer
            Dim thisFontPathAndFileName As String
            Dim thisImage As MagickImage
            Dim thisTextImage As MagickImage
            Dim thisAuthorImage As MagickImage
            Dim thisSettings As MagickReadSettings

            If thisImageOrColor = "Color" Then
                Dim thisMagickColor As New MagickColor(thisBackgroundColor)
                ' A colored cover uses a fixed 1400 by 2100 canvas, a 2:3 portrait page.
                height = 2100
                width = 1400
                FrmWordToEPUB.logger.Debug("Making colored cover")
                thisImage = New MagickImage(thisMagickColor, width, height)
            Else
                Dim coverBytes As Byte()
                coverBytes = IO.File.ReadAllBytes(thisBackground)
                Dim coverstream As New IO.MemoryStream(coverBytes)
                Dim coverImage As Bitmap
                ' The Bitmap is used only to read the dimensions and is disposed at once; Magick
                ' then decodes the same bytes again for drawing.
                coverImage = DirectCast(Bitmap.FromStream(coverstream), Bitmap)
                height = coverImage.Height
                width = coverImage.Width
                coverImage.Dispose()
                FrmWordToEPUB.logger.Debug("Making cover from: " & thisBackground)
                thisImage = New MagickImage(coverBytes)
            End If

            Dim captionWidth As Integer
            Dim captionX As Integer

            ' VB's / divides in floating point and CInt rounds to the nearest integer, with halves
            ' going to even. For width 1400 the box is 1260 wide and starts at 70, leaving a 5%
            ' margin on each side.
            captionWidth = CInt(width * 90 / 100)
            captionX = CInt(width * 5 / 100)

            Dim authorCaptionWidth As Integer
            Dim authorCaptionX As Integer

            authorCaptionWidth = CInt(width * 90 / 100)
            authorCaptionX = CInt(width * 5 / 100)

            ' Each layout puts the title box at titleY and the author box directly below it. For
            ' height 2100, TopHalf gives titleY 105, captionHeight 788 (787.5 rounds to even),
            ' authorY 893 and author height 158. Any unrecognized value, including an empty one,
            ' uses the full-height layout: 105, 1575, 1680 and 315, ending at 1995.
            Select Case thisTextPosition
                Case "TopHalf"
                    titleY = CInt(height * 5 / 100)
                    captionHeight = CInt(height * 75 / 200)
                    authorY = titleY + captionHeight
                    authorCaptionHeight = CInt(height * 15 / 200)
                Case "TopTwoThirds"
                    titleY = CInt(height * 5 / 100)
                    captionHeight = CInt(height * 75 / 150)
                    authorY = titleY + captionHeight
                    authorCaptionHeight = CInt(height * 15 / 150)
                Case "BottomTwoThirds"
                    ' At height 2100 this places the title at 693 with a 1050-high box, and the
                    ' author at 1743 with a 210-high box.
                    titleY = CInt(height * 33 / 100)
                    captionHeight = CInt(height * 75 / 150)
                    authorY = titleY + captionHeight
                    authorCaptionHeight = CInt(height * 15 / 150)
                Case "BottomHalf"
                    titleY = CInt(height * 50 / 100)
                    captionHeight = CInt(height * 75 / 200)
                    authorY = titleY + captionHeight
                    authorCaptionHeight = CInt(height * 15 / 200)
                Case Else
                    titleY = CInt(height * 5 / 100)
                    captionHeight = CInt(height * 75 / 100)
                    authorY = titleY + captionHeight
                    authorCaptionHeight = CInt(height * 15 / 100)
            End Select

            ' When the returned path does not exist, Font is left unset below and ImageMagick
            ' falls back to its default font.
            thisFontPathAndFileName = GetFontPathAndFileName(thisFont)

            If System.IO.File.Exists(thisFontPathAndFileName) Then
                FrmWordToEPUB.logger.Debug("Using font: *" & thisFont & "* filename: *" & thisFontPathAndFileName & "*")
            Else
                FrmWordToEPUB.logger.Debug("Cover font file not found")
            End If

            thisSettings = New MagickReadSettings
            With thisSettings
                If System.IO.File.Exists(thisFontPathAndFileName) Then
                    .Font = thisFontPathAndFileName
                End If
                ' TryParse only decides between an explicit size and auto-fit, so an empty or
                ' non-numeric size yields 0.
                If Integer.TryParse(thisTitleSize, titleSize) Then
                    .FontPointsize = thisTitleSize
                Else
                    .FontPointsize = 0 'Auto fit
                End If

                Select Case thisTextJustification
                    Case "Left"
                        .TextGravity = Gravity.West
                    Case "Right"
                        .TextGravity = Gravity.East
                    Case Else
                        .TextGravity = Gravity.Center
                End Select

                ' The transparent background means only the glyphs show when the caption is
                ' composited with Over onto the cover.
                .FillColor = New MagickColor(thisTextColor)
                .BackgroundColor = MagickColors.Transparent
                .Height = captionHeight
                .Width = captionWidth
            End With

            FrmWordToEPUB.logger.Debug("Adding title to cover")

            ' The caption: pseudo-format makes ImageMagick render the text wrapped inside the
            ' Width by Height box, aligned by TextGravity. The title is inserted into the string
            ' exactly as given.
            thisTextImage = New MagickImage(String.Format("caption:{0}", thisTitle), thisSettings)
            thisImage.Composite(thisTextImage, captionX, titleY, CompositeOperator.Over)
            thisTextImage.Dispose()

            ' The same settings object is reused, so anything not reassigned here, FillColor
            ' included, keeps its title value for the author caption.
            With thisSettings
                If System.IO.File.Exists(thisFontPathAndFileName) Then
                    .Font = thisFontPathAndFileName
                End If
                If Integer.TryParse(thisAuthorSize, authorSize) Then
                    .FontPointsize = authorSize
                Else
                    .FontPointsize = 0 'Auto fit
                End If

                Select Case thisTextJustification
                    Case "Left"
                        .TextGravity = Gravity.West
                    Case "Right"
                        .TextGravity = Gravity.East
                    Case Else
                        .TextGravity = Gravity.Center
                End Select

                .StrokeColor = New MagickColor(thisTextColor)
                .BackgroundColor = MagickColors.Transparent
                .Height = authorCaptionHeight
                .Width = authorCaptionWidth
            End With

            FrmWordToEPUB.logger.Debug("Adding author to cover")

            thisAuthorImage = New MagickImage(String.Format("caption:{0}", thisAuthor), thisSettings)
            thisImage.Composite(thisAuthorImage, authorCaptionX, authorY, CompositeOperator.Over)
            thisAuthorImage.Dispose()
            ' The output is JPEG whatever extension newCover has. The existence check afterwards
            ' only decides which message gets logged.
            IO.File.WriteAllBytes(newCover, thisImage.ToByteArray(MagickFormat.Jpg))
            thisImage.Dispose()

            If System.IO.File.Exists(newCover) Then
                FrmWordToEPUB.logger.Debug("Made a new cover: " & newCover)
            Else
                FrmWordToEPUB.logger.Debug("Custom cover generation failed")
            End If
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when adding text to cover: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when no exception occurred and the output file exists afterwards; any
    ''' failure is logged and returns False.
    ''' </summary>
    Public Function ConvertImageToJPG(ByVal inputimage As String, ByVal outputimage As String) As Boolean

        ConvertImageToJPG = False

        Try

            Using thisMagickImage As New MagickImage(IO.File.ReadAllBytes(inputimage))
                With thisMagickImage
                    .Quality = 85
                    .Settings.Interlace = Interlace.Jpeg    ' For progressive JPGs
                    .ColorSpace = ColorSpace.sRGB
                    .Format = MagickFormat.Jpeg
                    .BackgroundColor = MagickColors.White
                End With
                ' Remove flattens transparent pixels onto the white BackgroundColor set above, and
                ' Off then drops the alpha channel, which JPEG cannot store. The background has to
                ' be set before Remove for white to be used.
                thisMagickImage.Alpha(AlphaOption.Remove)
                thisMagickImage.Alpha(AlphaOption.Off)
                ' ToByteArray without an argument encodes in the Format set above, here
                ' progressive JPEG at quality 85.
                IO.File.WriteAllBytes(outputimage, thisMagickImage.ToByteArray())
            End Using

            If System.IO.File.Exists(outputimage) Then
                ConvertImageToJPG = True
            End If

        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when converting image to JPG: " + ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Uses the same pipeline as ConvertImageToJPG but encodes to WebP without interlacing.
    ''' Transparency is still flattened onto white, so the output is always opaque.
    ''' </summary>
    Public Function ConvertImageToWebP(ByVal inputimage As String, ByVal outputimage As String) As Boolean

        ConvertImageToWebP = False

        Try

            Using thisMagickImage As New MagickImage(IO.File.ReadAllBytes(inputimage))
                With thisMagickImage
                    .Quality = 85
                    .ColorSpace = ColorSpace.sRGB
                    .Format = MagickFormat.WebP
                    .BackgroundColor = MagickColors.White
                End With
                thisMagickImage.Alpha(AlphaOption.Remove)
                thisMagickImage.Alpha(AlphaOption.Off)
                IO.File.WriteAllBytes(outputimage, thisMagickImage.ToByteArray())
            End Using

            If System.IO.File.Exists(outputimage) Then
                ConvertImageToWebP = True
            End If

        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when converting image to WebP: " + ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' The part is declared as JPEG whatever the file actually holds. Opening a missing file
    ''' throws, and nothing here catches it.
    ''' </summary>
    Public Function AddImageToDocument(ByVal wpd As WordprocessingDocument, ByVal filepath As String) As String

        Dim imagePart As ImagePart

        imagePart = wpd.MainDocumentPart.AddImagePart(ImagePartType.Jpeg)

        Using stream As IO.FileStream = New IO.FileStream(filepath, IO.FileMode.Open, IO.FileAccess.Read)
            ' An empty file gives String.Empty instead of an id; the image part was already
            ' created above, before this check runs.
            If stream.Length = 0 Then
                Return String.Empty
            End If

            imagePart.FeedData(stream)
        End Using

        ' This relationship id is the value AddReferenceToImage expects as relationshipId, where
        ' it becomes the blip's Embed target.
        Return wpd.MainDocumentPart.GetIdOfPart(imagePart)

    End Function

    ''' <summary>
    ''' thisCx and thisCy are DrawingML sizes in EMUs (914400 per inch), and both the inline extent
    ''' and the shape transform receive them, so the layout size matches the drawn size. ID goes
    ''' into the inline docPr element, where Word expects ids to be unique in the document; the
    ''' inner picture id is always 0.
    ''' </summary>
    Public Sub AddReferenceToImage(ByVal relationshipId As String, ByVal ImageName As String, ByVal ID As UInt32, ByVal thisCx As Long, ByVal thisCy As Long, ByVal altText As String, ByVal filename As String, ByVal parent As OpenXmlElement)

        ' Builds an inline picture with zero wrap distances, so it sits in the text flow like a
        ' character. The aspect ratio is locked, and Stretch with FillRectangle scales the image
        ' to fill the given extents.
        parent.Append(
                New Wordprocessing.Drawing(
                    New DW.Inline(
                        New DW.Extent() With {.Cx = thisCx, .Cy = thisCy},
                        New DW.EffectExtent() With {
                            .LeftEdge = 0L,
                            .TopEdge = 0L,
                            .RightEdge = 0L,
                            .BottomEdge = 0L
                        },
                        New DW.DocProperties With {.Id = ID, .Name = ImageName, .Description = altText},
                        New DW.NonVisualGraphicFrameDrawingProperties(
                            New Drawing.GraphicFrameLocks() With {.NoChangeAspect = True}),
                        New Drawing.Graphic(
                            New Drawing.GraphicData(
                                New Picture.Picture(
                                    New Picture.NonVisualPictureProperties(
                                        New Picture.NonVisualDrawingProperties With {.Id = 0UI, .Name = filename, .Description = altText},
                                        New Picture.NonVisualPictureDrawingProperties()),
                                    New Picture.BlipFill(
                                        New Drawing.Blip(
                                            New Drawing.BlipExtensionList(
                                                New Drawing.BlipExtension With {.Uri = "{28A0092B-C50C-407E-A947-70E740481C1C}"}
                                            )
                                        ) With {
                                            .Embed = relationshipId,
                                            .CompressionState = Drawing.BlipCompressionValues.Print
                                        },
                                        New Drawing.Stretch(New Drawing.FillRectangle())
                                    ),
                                    New Picture.ShapeProperties(
                                        New Drawing.Transform2D(
                                            New Drawing.Offset() With {.X = 0L, .Y = 0L},
                                            New Drawing.Extents() With {.Cx = thisCx, .Cy = thisCy}
                                        ),
                                        New Drawing.PresetGeometry(
                                            New Drawing.AdjustValueList()
                                        ) With {.Preset = Drawing.ShapeTypeValues.Rectangle}
                                    )
                                )
                            ) With {.Uri = "http://schemas.openxmlformats.org/drawingml/2006/picture"}
                        )
                    ) With {
                        .DistanceFromTop = 0UI,
                        .DistanceFromBottom = 0UI,
                        .DistanceFromLeft = 0UI,
                        .DistanceFromRight = 0UI
                    }
                )
        )

    End Sub

End Module
