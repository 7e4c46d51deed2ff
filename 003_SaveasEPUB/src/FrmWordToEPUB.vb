Imports System.IO
Imports System.Management.Automation
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml
Imports log4net
Imports log4net.Config
Imports System.ComponentModel
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Globalization
Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Ionic.Zip
Imports ImageMagick
Imports MetadataExtractor
Imports OpenMcdf


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmWordToEPUB
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are only disposed on an explicit Dispose call; when disposing is False
            ' the runtime is finalizing and other managed objects may already be gone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' MyBase.Dispose sits in Finally so the form's own handles are released even if
            ' disposing the component container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmWordToEPUB))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.DlgBrowseWordFiles = New System.Windows.Forms.OpenFileDialog()
        Me.DlgBrowseBatchTargetFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.TxtMessages = New System.Windows.Forms.TextBox()
        Me.BarConversionProgress = New System.Windows.Forms.ProgressBar()
        Me.btnOpenFolder = New System.Windows.Forms.Button()
        Me.btnView = New System.Windows.Forms.Button()
        Me.picCoverImage = New System.Windows.Forms.PictureBox()
        Me.btnAce = New System.Windows.Forms.Button()
        Me.btnAction = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.BackgroundWorkerA = New System.ComponentModel.BackgroundWorker()
        CType(Me.picCoverImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.DefaultExt = "epub"
        resources.ApplyResources(Me.SaveFileDialog, "SaveFileDialog")
        '
        'DlgBrowseWordFiles
        '
        resources.ApplyResources(Me.DlgBrowseWordFiles, "DlgBrowseWordFiles")
        '
        'DlgBrowseBatchTargetFolder
        '
        resources.ApplyResources(Me.DlgBrowseBatchTargetFolder, "DlgBrowseBatchTargetFolder")
        '
        'TxtMessages
        '
        resources.ApplyResources(Me.TxtMessages, "TxtMessages")
        Me.TxtMessages.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TxtMessages.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtMessages.Cursor = System.Windows.Forms.Cursors.Default
        Me.TxtMessages.Name = "TxtMessages"
        Me.TxtMessages.ReadOnly = True
        '
        'BarConversionProgress
        '
        resources.ApplyResources(Me.BarConversionProgress, "BarConversionProgress")
        Me.BarConversionProgress.Name = "BarConversionProgress"
        '
        'btnOpenFolder
        '
        resources.ApplyResources(Me.btnOpenFolder, "btnOpenFolder")
        Me.btnOpenFolder.Name = "btnOpenFolder"
        Me.btnOpenFolder.UseVisualStyleBackColor = True
        '
        'btnView
        '
        resources.ApplyResources(Me.btnView, "btnView")
        Me.btnView.Name = "btnView"
        Me.btnView.UseVisualStyleBackColor = True
        '
        'picCoverImage
        '
        resources.ApplyResources(Me.picCoverImage, "picCoverImage")
        Me.picCoverImage.Name = "picCoverImage"
        Me.picCoverImage.TabStop = False
        '
        'btnAce
        '
        resources.ApplyResources(Me.btnAce, "btnAce")
        Me.btnAce.Name = "btnAce"
        Me.btnAce.UseVisualStyleBackColor = True
        '
        'btnAction
        '
        resources.ApplyResources(Me.btnAction, "btnAction")
        Me.btnAction.Name = "btnAction"
        Me.btnAction.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        resources.ApplyResources(Me.btnNext, "btnNext")
        Me.btnNext.Name = "btnNext"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnPrevious
        '
        resources.ApplyResources(Me.btnPrevious, "btnPrevious")
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.UseVisualStyleBackColor = True
        '
        'BackgroundWorkerA
        '
        Me.BackgroundWorkerA.WorkerReportsProgress = True
        Me.BackgroundWorkerA.WorkerSupportsCancellation = True
        '
        'FrmWordToEPUB
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnView)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnAction)
        Me.Controls.Add(Me.btnAce)
        Me.Controls.Add(Me.picCoverImage)
        Me.Controls.Add(Me.TxtMessages)
        Me.Controls.Add(Me.btnOpenFolder)
        Me.Controls.Add(Me.btnPrevious)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.BarConversionProgress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FrmWordToEPUB"
        Me.Opacity = 0R
        CType(Me.picCoverImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' WithEvents fields are filled in InitializeComponent; assigning a new control here moves
    ''' every Handles clause to the new instance. btnOK is the form's AcceptButton, so Enter clicks
    ''' it.
    ''' </summary>
    Friend WithEvents btnOK As Button
    Friend WithEvents SaveFileDialog As SaveFileDialog
    Friend WithEvents DlgBrowseWordFiles As OpenFileDialog
    Friend WithEvents DlgBrowseBatchTargetFolder As FolderBrowserDialog
    Friend WithEvents TxtMessages As TextBox
    Friend WithEvents BarConversionProgress As ProgressBar
    Friend WithEvents btnOpenFolder As Button
    Friend WithEvents btnView As Button
    Friend WithEvents picCoverImage As PictureBox
    Friend WithEvents btnAce As Button
    Friend WithEvents btnAction As Button
    Friend WithEvents btnNext As Button
    Friend WithEvents btnPrevious As Button
    ''' <summary>
    ''' InitializeComponent turns on WorkerReportsProgress and WorkerSupportsCancellation; without
    ''' them ReportProgress and CancelAsync throw InvalidOperationException.
    ''' </summary>
    Friend WithEvents BackgroundWorkerA As System.ComponentModel.BackgroundWorker


    ' Declarations and Constants that should be seen everywhere
    Public Const AppVersion As String = "1.0.11+2307310"
    ''' <summary>
    ''' As a Const, this value is compiled into every place that reads it, so changing it needs a
    ''' rebuild and code behind a False test is never reached.
    ''' </summary>
    Public Const useInterop As Boolean = True
    ''' <summary>
    ''' Held as one constant so every writer and reader of this marker uses identical text.
    ''' </summary>
    Public Const mtConvertedExpressionPlaceholder As String = "@@MathML@@"
    ''' <summary>
    ''' The name has no folder or extension, so whatever launches it must resolve it.
    ''' </summary>
    Public Const pandocExe As String = "pandoc"
    ''' <summary>
    ''' A bare file name with no folder, so callers must combine it with a path; two runs writing
    ''' into the same folder would use the same name.
    ''' </summary>
    Public Const TempWordFile As String = "WordToEPUB.w2e"
    ''' <summary>
    ''' Shared and never assigned here, so it stays Nothing until configured; any log call made
    ''' before then throws NullReferenceException.
    ''' </summary>
    Public Shared logger As ILog

    ''' <summary>
    ''' InitializeComponent must run first: every control field is Nothing until it does, and the
    ''' form starts at Opacity 0.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public SourceFile As String        ' Absolute path to the original file
    Public EPUBName As String
    Public EPUBmetadataTitle As String
    Public EPUBmetadataSubtitle As String
    Public EPUBmetadataCreator As String
    Public EPUBmetadataContributor As String
    Public EPUBmetadataDate As String
    Public EPUBmetadataPublisher As String
    Public EPUBmetadataRights As String
    Public EPUBmetadataISBN As String
    Public EPUBmetadataSource As String
    Public EPUBmetadataSourceDate As String
    Public EPUBmetadataDescription As String
    Public EPUBmetadataSubject As String
    Public EPUBmetadataA11ySummary As String
    Public EPUBmetadataLanguageCode As String
    Public MetaFilename As String
    Public TOCTitle As String
    Public TOCDepth As String

    ' Switches set on the Advanced tabs of
    ' the input form and the Tweaks worksheet
    Public EPUBLanguage As String
    Public EPUBPageDirection As String
    Public EPUBMathStyle As String
    Public GeneratePageNumbersFrom As String
    Public EPUBPageNumberPrefix As String
    Public EPUBPageNumberSuffix As String
    Public EPUBCSS As String
    Public EPUBFont As String
    Public addColorsToCSS As String    ' "grayscale" always/only way to add colors so far
    Public EPUBCoverImage As String
    Public EPUBCoverImageAlt As String
    Public EPUBCoverImageSource As String
    Public EPUBCoverBackgroundImage As String
    Public EPUBCoverText1 As String
    Public EPUBCoverText2 As String
    Public EPUBDefaultImageConversionType As String
    Public EPUBHTMLSplit As String
    Public OtherLanguages As String
    Public textDirection As String
    Public writingDirection As String
    Public MapParaStyleToParaClass As String
    Public MapCharStyleToSpanClass As String

    ' Working path to files exploded from the target EPUB file
    Public TempSpace As String
    Public TargetFilename As String      ' Filename of the target EPUB file
    Public TargetFolder As String       ' Folder the EPUB is written to
    Public Input As String              ' Path of the working copy of the Word file
    Public Output As String             ' Path of the EPUB, HTML or zip file made
    Public ImageFromDOCX As String      ' Name of an image extracted from the Word file
    Public UIcode As String             ' UI CultureInfo of the user-entered text and/or target Word file (whichever the routine uses)
    Public ThisVersion As String        ' EPUB process's verion constant in NUMBER.NUMBER.NUMBER+BUILD format
    Public PandocVersion As String      ' Version of Pandoc being used (taken from the DLL metadata)
    Public HTMLheadingReport As String ' HTML version of list of headings
    Public headingReport As String     ' Unformatted text version of list of headings
    Public HTMLheadingReport_ignore_h6 As String   ' HTML version of list of errant Heading 6 levels
    Public headingReport_ignore_h6 As String ' Unformatted text version of list of errant Heading 6 levels
    Public customimagefilename As String  ' Holds custom image file name during image insertion process
    Public mtConvertedToMathML As String
    Public MetadataPageXHTML As String     ' Holds customized metadata page content
    Public conversionWarnings As String    ' Any condition or warning message(s) that occured during the conversion that need to be shown in a popup after processing is complete
    Public outputFormat As String ' What system kind of document to make, currently: epub, docx or any

    ' Common variables
    Public LaunchCount As Integer        ' Just so we know how many threads are running
    Public Result As Integer             ' Temp variable to hold results of functions
    Public CoverThumbHeight As Integer
    Public CoverThumbWidth As Integer
    Public wizardStep As Integer         ' Which step of the conversion process we're at
    Public WordXMLPages As Integer       ' Word XML true page count in docx file
    Public WordXMLParas As Integer       ' Word XML true paragraph count in docx file
    Public WordXMLWords As Integer       ' Word XML true word count in docx file
    Public WordXMLMath As Integer        ' Number of EMPs in docx
    Public WordXMLMTMath As Integer        ' Number of EMPs in docx
    Public WordXMLTextboxes As Integer   ' Number of Textboxes (and other Word drawings) in docx
    Public WordXMLCharts As Integer      ' Number of Charts in docx (NB: Not charts converted image)
    Public WordXMLDiagrams As Integer    ' Number of charts that should be diagrams in docx (NB: Not drawings converted to image)
    Public WordXMLShapes As Integer      ' Number of shapes in docx
    Public mtMathConversions As Integer  ' Number of successful MathType to MathML conversions in docx
    Public altImageCount As Integer
    Public decImageCount As Integer
    Public missingAltImageCount As Integer
    Public embeddedAudioCount As Integer
    Public embeddedVideoCount As Integer

    ''' <summary>
    ''' Boolean fields from here down start False until set.
    ''' </summary>
    Public strangeImageCount As Integer
    Public WordAppDetected As Boolean
    Public WriterAppDetected As Boolean
    Public kindlePreviewerAppDetected As Boolean
    Public calibreAppDetected As Boolean
    Public SuperUser As Boolean
    Public InitialClipboardHistoryState As Boolean
    Public PrettifyXHTML As Boolean  ' Pretty-print the XHTML
    Public ReplaceSpacesInEPUBFilename As Boolean
    Public detectLanguages As Boolean    ' Whether to run Chaper processing to detect Chapter level language changes (NB! This is also a step in preparing footnotes)
    Public convertAllImages As Boolean   ' Whether to convert all PNG files in document to JPG (users question)
    Public convertAllImagesToWebP As Boolean   ' Whether to convert all PNG/JPG files converted to automated images to their WebP variants (user choses)
    Public CoverImage As Boolean         ' Whether to include an EPUB cover image
    Public TitlePageInline As Boolean      ' True if EPUBTitlePage style detected or inline styles detected in title page
    Public CoverImageInline As Boolean     ' Whether the cover image should appear inline (e.g., in HTML generated by Word) or purely as a spine item
    Public DeleteWordTOC As Boolean      ' Whether the first TOC should be chopped off In Word because it can't be turned off
    Public TOC As Boolean                ' Whether Pandoc.exe should include a TOC
    Public titlePresent As Boolean
    Public headingsPresent As Boolean
    Public headingStylesFound As Boolean  ' Whether manually-typed headings that should instead be styled were found
    Public skippedHeadings As Boolean     ' Whether explicitly styled headings that we are skipping were found
    Public skippedHeadingsH6 As Boolean   ' Whether explicitly styled headings that we are skipping were found
    Public missingLocalStrings As Boolean ' Whether local languages table is missing strings for this language compared to EN-US
    Public textboxDetected As Boolean    ' Whether any textboxes were detected in the Word document (used to trigger CSS adjustment)
    Public floatingDetected As Boolean   ' Whether any floating (float or framed) image tables were found in the Chapter So our episub3 CSS bug worlaround is only used when needed
    Public diagramDetected As Boolean    ' Whether any diagrams (including charts that should actually be diagrams) were found in the Word file (EPUB level)
    Public mathDetected As Boolean       ' Whether any math expressions are found in the Word document
    Public ommlMathDetected As Boolean   ' Whether any OMML math expressions are found in the Word document
    Public mtMathDetected As Boolean   ' Whether any MathType math expressions are found in the Word document
    Public rubyAnnotationsPresent As Boolean ' Whether any ruby annotations are found in the Word document
    Public chartDetected As Boolean      ' Whether any charts (that are not diagrams) were discovered in the Word document (Chapter level)
    Public EPUBVisiblePageNumbers As Boolean ' Whether to show page numbers from the original Word document
    Public EPUBIncludeColors As Boolean  ' Whether to add formatting to include colors in the CSS
    Public PagesMarked As Boolean        ' Whether ANY page numbers were found or not to AVOID overwriting them :-) (AN EPUB LEVEL CONCEPT EVEN THOUGH THIS IS A CHAPTER VARIABLE)
    Public EPUBAddMetadataPage As Boolean ' Whether user wants to add a human-readable metadata page (custom metadata) to the EPUB
    Public HaveUpdatedEPUBmetadata As Boolean  ' Whether user wants to see and edit EPUB metadata during inspection or not.


#Region "Global collections, arrays and lists"
    ''' <summary>
    ''' These collections are created with the form, so they are never Nothing at start. The default
    ''' comparer is case-sensitive, and Add throws on a duplicate key.
    ''' </summary>
    Public paragraphStyles As New Dictionary(Of String, String)
    Public characterStyles As New Dictionary(Of String, String)
    Public mtMathML As New List(Of String)
#End Region
    ''' <summary>
    ''' Long matches Stopwatch.ElapsedMilliseconds, so an elapsed time can be stored without
    ''' conversion.
    ''' </summary>
    Public conversionTime As Long    ' Stopwatch MS to track conversion progress
    ''' <summary>
    ''' Members have no explicit values, so notset = 0 and the others follow in order (nostyle = 1,
    ''' enhanced = 4); an unassigned styleMode is notset. Reordering changes these numbers.
    ''' </summary>
    Public Enum StyleModeEnum        ' Sets the style mode of the EPUB
        notset
        nostyle
        norwegianstyle
        normalstyle
        enhanced
        FromOptions
        FromStylesheet
        CSSMode = FromStylesheet
    End Enum
    ''' <summary>
    ''' Starts as notset until something assigns a mode.
    ''' </summary>
    Public styleMode As StyleModeEnum

    ''' <summary>
    ''' notset = 0 is what an unassigned TableStyle holds; reordering members renumbers the rest
    ''' (simple is 5).
    ''' </summary>
    Public Enum TableStyleEnum         ' Sets the style of ALL Tables in the EPUB
        notset
        ExtraEdDes
        colorful
        freestyle
        professional
        simple
        GridStyle
        HorizontalLines
    End Enum
    Public TableStyle As TableStyleEnum
    ''' <summary>
    ''' notset = 0 is the default for TextJustification; justhyphenate is 3.
    ''' </summary>
    Public Enum JustificationEnum        ' Sets the paragraph justification of ALL body text paragraphs in the EPUB
        notset
        leftalign
        righthyphenate
        justhyphenate
        Left
        Right
        Justified
        Null
    End Enum
    Public TextJustification As JustificationEnum
    ''' <summary>
    ''' Starts False, so first-line indenting stays off unless it is set.
    ''' </summary>
    Public IndentFirstLine As Boolean
End Class
