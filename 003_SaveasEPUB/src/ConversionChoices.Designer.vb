<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConversionChoices
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConversionChoices))
        Me.lblDocName = New System.Windows.Forms.Label()
        Me.lblEPUBname = New System.Windows.Forms.Label()
        Me.txtEPUBName = New System.Windows.Forms.TextBox()
        Me.lblTargetFolder = New System.Windows.Forms.Label()
        Me.BtnBrowseTargetFolder = New System.Windows.Forms.Button()
        Me.txtEPUBFolder = New System.Windows.Forms.TextBox()
        Me.btnMore = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.tabMoreOptions = New System.Windows.Forms.TabControl()
        Me.pageMetadata = New System.Windows.Forms.TabPage()
        Me.btnSaveMetadataToDocument = New System.Windows.Forms.Button()
        Me.grpMostMetadataProperties = New System.Windows.Forms.GroupBox()
        Me.lblSourceDate = New System.Windows.Forms.Label()
        Me.txtSourceDate = New System.Windows.Forms.TextBox()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.lblContributor = New System.Windows.Forms.Label()
        Me.txtContributor = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblA11ySummary = New System.Windows.Forms.Label()
        Me.txtSubtitle = New System.Windows.Forms.TextBox()
        Me.lblCreator = New System.Windows.Forms.Label()
        Me.lblSubtitle = New System.Windows.Forms.Label()
        Me.txtA11ySummary = New System.Windows.Forms.TextBox()
        Me.TxtPageSource = New System.Windows.Forms.TextBox()
        Me.lblPublisher = New System.Windows.Forms.Label()
        Me.LblSource = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtRights = New System.Windows.Forms.TextBox()
        Me.lblISBN = New System.Windows.Forms.Label()
        Me.txtISBN = New System.Windows.Forms.TextBox()
        Me.lblRights = New System.Windows.Forms.Label()
        Me.txtPublisher = New System.Windows.Forms.TextBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.txtCreator = New System.Windows.Forms.TextBox()
        Me.chkAddMetadataPage = New System.Windows.Forms.CheckBox()
        Me.pageCoverImage = New System.Windows.Forms.TabPage()
        Me.lblImageInfo = New System.Windows.Forms.Label()
        Me.grpCoverSource = New System.Windows.Forms.GroupBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.radUseTitleAndAuthor = New System.Windows.Forms.RadioButton()
        Me.btnNextImageFromDocument = New System.Windows.Forms.Button()
        Me.btnPreviousImageFromDocument = New System.Windows.Forms.Button()
        Me.radUseImageFromDocument = New System.Windows.Forms.RadioButton()
        Me.radUseSelectedForCover = New System.Windows.Forms.RadioButton()
        Me.radUseFirstPageForCover = New System.Windows.Forms.RadioButton()
        Me.btnBrowseCoverImage = New System.Windows.Forms.Button()
        Me.btnCoverDesigner = New System.Windows.Forms.Button()
        Me.grpCoverImageMode = New System.Windows.Forms.GroupBox()
        Me.radNoCoverImage = New System.Windows.Forms.RadioButton()
        Me.radCoverAtStart = New System.Windows.Forms.RadioButton()
        Me.radCoverInPackage = New System.Windows.Forms.RadioButton()
        Me.txtCoverAlt = New System.Windows.Forms.TextBox()
        Me.lblCoverAlt = New System.Windows.Forms.Label()
        Me.picCoverImage = New System.Windows.Forms.PictureBox()
        Me.pageExport = New System.Windows.Forms.TabPage()
        Me.grpLanguage = New System.Windows.Forms.GroupBox()
        Me.txtDetectedLanguage = New System.Windows.Forms.TextBox()
        Me.radDetectedLanguage = New System.Windows.Forms.RadioButton()
        Me.radSelectedLanguage = New System.Windows.Forms.RadioButton()
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.grpTOC = New System.Windows.Forms.GroupBox()
        Me.lblTOCdepth = New System.Windows.Forms.Label()
        Me.cboTOCdepth = New System.Windows.Forms.ComboBox()
        Me.chkTOC = New System.Windows.Forms.CheckBox()
        Me.txtTOCTitle = New System.Windows.Forms.TextBox()
        Me.lblTOCTitle = New System.Windows.Forms.Label()
        Me.chkDeleteWordTOC = New System.Windows.Forms.CheckBox()
        Me.chkIncludeTitlePageInline = New System.Windows.Forms.CheckBox()
        Me.textDirection = New System.Windows.Forms.GroupBox()
        Me.radLTR = New System.Windows.Forms.RadioButton()
        Me.radRTL = New System.Windows.Forms.RadioButton()
        Me.lblSplitHTMLHeading = New System.Windows.Forms.Label()
        Me.cboSplitHTMLHeading = New System.Windows.Forms.ComboBox()
        Me.pagePagination = New System.Windows.Forms.TabPage()
        Me.picPageNumbers = New System.Windows.Forms.PictureBox()
        Me.chkVisiblePageNumbers = New System.Windows.Forms.CheckBox()
        Me.lblPageNumberSuffix = New System.Windows.Forms.Label()
        Me.lblPageNumberPrefix = New System.Windows.Forms.Label()
        Me.txtPageNumberSuffix = New System.Windows.Forms.TextBox()
        Me.txtPageNumberPrefix = New System.Windows.Forms.TextBox()
        Me.grpPageNumberValues = New System.Windows.Forms.GroupBox()
        Me.radNoPageNumbers = New System.Windows.Forms.RadioButton()
        Me.radHeadersFooters = New System.Windows.Forms.RadioButton()
        Me.rad_PAGE_NUMBER = New System.Windows.Forms.RadioButton()
        Me.radPageNumberDAISY = New System.Windows.Forms.RadioButton()
        Me.radH6 = New System.Windows.Forms.RadioButton()
        Me.radWordPageNumbers = New System.Windows.Forms.RadioButton()
        Me.pageStyling = New System.Windows.Forms.TabPage()
        Me.grpStylesheet = New System.Windows.Forms.GroupBox()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.txtStylesheet = New System.Windows.Forms.TextBox()
        Me.lblStylesheetFile = New System.Windows.Forms.Label()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.grpStylingOptions = New System.Windows.Forms.GroupBox()
        Me.picFontPreview = New System.Windows.Forms.PictureBox()
        Me.grpParaIndent = New System.Windows.Forms.GroupBox()
        Me.radNoIndent = New System.Windows.Forms.RadioButton()
        Me.radIndent = New System.Windows.Forms.RadioButton()
        Me.grpTableStyle = New System.Windows.Forms.GroupBox()
        Me.radGridLines = New System.Windows.Forms.RadioButton()
        Me.radHorizontalLines = New System.Windows.Forms.RadioButton()
        Me.cboFont = New System.Windows.Forms.ComboBox()
        Me.lblFont = New System.Windows.Forms.Label()
        Me.grpTextAlignment = New System.Windows.Forms.GroupBox()
        Me.radNothing = New System.Windows.Forms.RadioButton()
        Me.radRight = New System.Windows.Forms.RadioButton()
        Me.radLeft = New System.Windows.Forms.RadioButton()
        Me.radJustify = New System.Windows.Forms.RadioButton()
        Me.grpStyleOptions = New System.Windows.Forms.GroupBox()
        Me.radStyleByStylesheet = New System.Windows.Forms.RadioButton()
        Me.radStyleByOptions = New System.Windows.Forms.RadioButton()
        Me.pageMath = New System.Windows.Forms.TabPage()
        Me.lblMathReport = New System.Windows.Forms.Label()
        Me.grpMathEncoding = New System.Windows.Forms.GroupBox()
        Me.RadOther = New System.Windows.Forms.RadioButton()
        Me.radMathAsImageWithAlt = New System.Windows.Forms.RadioButton()
        Me.radMathML = New System.Windows.Forms.RadioButton()
        Me.lblMath = New System.Windows.Forms.Label()
        Me.pageHeadings = New System.Windows.Forms.TabPage()
        Me.btnOpenReportInBrowser = New System.Windows.Forms.Button()
        Me.webHeadings = New System.Windows.Forms.WebBrowser()
        Me.pageOtherOutputs = New System.Windows.Forms.TabPage()
        Me.lblImageFilenames = New System.Windows.Forms.Label()
        Me.lblFilenameExamples = New System.Windows.Forms.Label()
        Me.txtImageFilenamStub = New System.Windows.Forms.TextBox()
        Me.btnMakeHTMLzip = New System.Windows.Forms.Button()
        Me.chkHTMLTOC = New System.Windows.Forms.CheckBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.chkSelfContained = New System.Windows.Forms.CheckBox()
        Me.txtHTMLexplainer = New System.Windows.Forms.TextBox()
        Me.btnMakeHTML = New System.Windows.Forms.Button()
        Me.dlgBrowseFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.dlgBrowseCoverImage = New System.Windows.Forms.OpenFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dlgBrowseForCSS = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.chkHTMLMathJax = New System.Windows.Forms.CheckBox()
        Me.tabMoreOptions.SuspendLayout()
        Me.pageMetadata.SuspendLayout()
        Me.grpMostMetadataProperties.SuspendLayout()
        Me.pageCoverImage.SuspendLayout()
        Me.grpCoverSource.SuspendLayout()
        Me.grpCoverImageMode.SuspendLayout()
        CType(Me.picCoverImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageExport.SuspendLayout()
        Me.grpLanguage.SuspendLayout()
        Me.grpTOC.SuspendLayout()
        Me.textDirection.SuspendLayout()
        Me.pagePagination.SuspendLayout()
        CType(Me.picPageNumbers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPageNumberValues.SuspendLayout()
        Me.pageStyling.SuspendLayout()
        Me.grpStylesheet.SuspendLayout()
        Me.grpStylingOptions.SuspendLayout()
        CType(Me.picFontPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpParaIndent.SuspendLayout()
        Me.grpTableStyle.SuspendLayout()
        Me.grpTextAlignment.SuspendLayout()
        Me.grpStyleOptions.SuspendLayout()
        Me.pageMath.SuspendLayout()
        Me.grpMathEncoding.SuspendLayout()
        Me.pageHeadings.SuspendLayout()
        Me.pageOtherOutputs.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDocName
        '
        resources.ApplyResources(Me.lblDocName, "lblDocName")
        Me.lblDocName.Name = "lblDocName"
        '
        'lblEPUBname
        '
        resources.ApplyResources(Me.lblEPUBname, "lblEPUBname")
        Me.lblEPUBname.Name = "lblEPUBname"
        '
        'txtEPUBName
        '
        resources.ApplyResources(Me.txtEPUBName, "txtEPUBName")
        Me.txtEPUBName.Name = "txtEPUBName"
        '
        'lblTargetFolder
        '
        resources.ApplyResources(Me.lblTargetFolder, "lblTargetFolder")
        Me.lblTargetFolder.Name = "lblTargetFolder"
        '
        'BtnBrowseTargetFolder
        '
        resources.ApplyResources(Me.BtnBrowseTargetFolder, "BtnBrowseTargetFolder")
        Me.BtnBrowseTargetFolder.Name = "BtnBrowseTargetFolder"
        Me.BtnBrowseTargetFolder.UseVisualStyleBackColor = True
        '
        'txtEPUBFolder
        '
        resources.ApplyResources(Me.txtEPUBFolder, "txtEPUBFolder")
        Me.txtEPUBFolder.Name = "txtEPUBFolder"
        Me.txtEPUBFolder.ReadOnly = True
        '
        'btnMore
        '
        resources.ApplyResources(Me.btnMore, "btnMore")
        Me.btnMore.Name = "btnMore"
        Me.btnMore.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnSettings
        '
        resources.ApplyResources(Me.btnSettings, "btnSettings")
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'tabMoreOptions
        '
        Me.tabMoreOptions.Controls.Add(Me.pageMetadata)
        Me.tabMoreOptions.Controls.Add(Me.pageCoverImage)
        Me.tabMoreOptions.Controls.Add(Me.pageExport)
        Me.tabMoreOptions.Controls.Add(Me.pagePagination)
        Me.tabMoreOptions.Controls.Add(Me.pageStyling)
        Me.tabMoreOptions.Controls.Add(Me.pageMath)
        Me.tabMoreOptions.Controls.Add(Me.pageHeadings)
        Me.tabMoreOptions.Controls.Add(Me.pageOtherOutputs)
        resources.ApplyResources(Me.tabMoreOptions, "tabMoreOptions")
        Me.tabMoreOptions.Name = "tabMoreOptions"
        Me.tabMoreOptions.SelectedIndex = 0
        '
        'pageMetadata
        '
        Me.pageMetadata.Controls.Add(Me.btnSaveMetadataToDocument)
        Me.pageMetadata.Controls.Add(Me.grpMostMetadataProperties)
        Me.pageMetadata.Controls.Add(Me.chkAddMetadataPage)
        resources.ApplyResources(Me.pageMetadata, "pageMetadata")
        Me.pageMetadata.Name = "pageMetadata"
        Me.pageMetadata.UseVisualStyleBackColor = True
        '
        'btnSaveMetadataToDocument
        '
        resources.ApplyResources(Me.btnSaveMetadataToDocument, "btnSaveMetadataToDocument")
        Me.btnSaveMetadataToDocument.Name = "btnSaveMetadataToDocument"
        Me.btnSaveMetadataToDocument.UseVisualStyleBackColor = True
        '
        'grpMostMetadataProperties
        '
        Me.grpMostMetadataProperties.Controls.Add(Me.lblSourceDate)
        Me.grpMostMetadataProperties.Controls.Add(Me.txtSourceDate)
        Me.grpMostMetadataProperties.Controls.Add(Me.txtSubject)
        Me.grpMostMetadataProperties.Controls.Add(Me.lblSubject)
        Me.grpMostMetadataProperties.Controls.Add(Me.lblDate)
        Me.grpMostMetadataProperties.Controls.Add(Me.txtDate)
        Me.grpMostMetadataProperties.Controls.Add(Me.lblContributor)
        Me.grpMostMetadataProperties.Controls.Add(Me.txtContributor)
        Me.grpMostMetadataProperties.Controls.Add(Me.txtDescription)
        Me.grpMostMetadataProperties.Controls.Add(Me.lblTitle)
        Me.grpMostMetadataProperties.Controls.Add(Me.lblA11ySummary)
        Me.grpMostMetadataProperties.Controls.Add(Me.txtSubtitle)
        Me.grpMostMetadataProperties.Controls.Add(Me.lblCreator)
        Me.grpMostMetadataProperties.Controls.Add(Me.lblSubtitle)
        Me.grpMostMetadataProperties.Controls.Add(Me.txtA11ySummary)
        Me.grpMostMetadataProperties.Controls.Add(Me.TxtPageSource)
        Me.grpMostMetadataProperties.Controls.Add(Me.lblPublisher)
        Me.grpMostMetadataProperties.Controls.Add(Me.LblSource)
        Me.grpMostMetadataProperties.Controls.Add(Me.lblDescription)
        Me.grpMostMetadataProperties.Controls.Add(Me.txtRights)
        Me.grpMostMetadataProperties.Controls.Add(Me.lblISBN)
        Me.grpMostMetadataProperties.Controls.Add(Me.txtISBN)
        Me.grpMostMetadataProperties.Controls.Add(Me.lblRights)
        Me.grpMostMetadataProperties.Controls.Add(Me.txtPublisher)
        Me.grpMostMetadataProperties.Controls.Add(Me.txtTitle)
        Me.grpMostMetadataProperties.Controls.Add(Me.txtCreator)
        resources.ApplyResources(Me.grpMostMetadataProperties, "grpMostMetadataProperties")
        Me.grpMostMetadataProperties.Name = "grpMostMetadataProperties"
        Me.grpMostMetadataProperties.TabStop = False
        '
        'lblSourceDate
        '
        resources.ApplyResources(Me.lblSourceDate, "lblSourceDate")
        Me.lblSourceDate.Name = "lblSourceDate"
        '
        'txtSourceDate
        '
        resources.ApplyResources(Me.txtSourceDate, "txtSourceDate")
        Me.txtSourceDate.Name = "txtSourceDate"
        '
        'txtSubject
        '
        resources.ApplyResources(Me.txtSubject, "txtSubject")
        Me.txtSubject.Name = "txtSubject"
        '
        'lblSubject
        '
        resources.ApplyResources(Me.lblSubject, "lblSubject")
        Me.lblSubject.Name = "lblSubject"
        '
        'lblDate
        '
        resources.ApplyResources(Me.lblDate, "lblDate")
        Me.lblDate.Name = "lblDate"
        '
        'txtDate
        '
        resources.ApplyResources(Me.txtDate, "txtDate")
        Me.txtDate.Name = "txtDate"
        '
        'lblContributor
        '
        resources.ApplyResources(Me.lblContributor, "lblContributor")
        Me.lblContributor.Name = "lblContributor"
        '
        'txtContributor
        '
        resources.ApplyResources(Me.txtContributor, "txtContributor")
        Me.txtContributor.Name = "txtContributor"
        '
        'txtDescription
        '
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.txtDescription.Name = "txtDescription"
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'lblA11ySummary
        '
        resources.ApplyResources(Me.lblA11ySummary, "lblA11ySummary")
        Me.lblA11ySummary.Name = "lblA11ySummary"
        '
        'txtSubtitle
        '
        resources.ApplyResources(Me.txtSubtitle, "txtSubtitle")
        Me.txtSubtitle.Name = "txtSubtitle"
        '
        'lblCreator
        '
        resources.ApplyResources(Me.lblCreator, "lblCreator")
        Me.lblCreator.Name = "lblCreator"
        '
        'lblSubtitle
        '
        resources.ApplyResources(Me.lblSubtitle, "lblSubtitle")
        Me.lblSubtitle.Name = "lblSubtitle"
        '
        'txtA11ySummary
        '
        resources.ApplyResources(Me.txtA11ySummary, "txtA11ySummary")
        Me.txtA11ySummary.Name = "txtA11ySummary"
        '
        'TxtPageSource
        '
        resources.ApplyResources(Me.TxtPageSource, "TxtPageSource")
        Me.TxtPageSource.Name = "TxtPageSource"
        '
        'lblPublisher
        '
        resources.ApplyResources(Me.lblPublisher, "lblPublisher")
        Me.lblPublisher.Name = "lblPublisher"
        '
        'LblSource
        '
        resources.ApplyResources(Me.LblSource, "LblSource")
        Me.LblSource.Name = "LblSource"
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Name = "lblDescription"
        '
        'txtRights
        '
        resources.ApplyResources(Me.txtRights, "txtRights")
        Me.txtRights.Name = "txtRights"
        '
        'lblISBN
        '
        resources.ApplyResources(Me.lblISBN, "lblISBN")
        Me.lblISBN.Name = "lblISBN"
        '
        'txtISBN
        '
        resources.ApplyResources(Me.txtISBN, "txtISBN")
        Me.txtISBN.Name = "txtISBN"
        '
        'lblRights
        '
        resources.ApplyResources(Me.lblRights, "lblRights")
        Me.lblRights.Name = "lblRights"
        '
        'txtPublisher
        '
        resources.ApplyResources(Me.txtPublisher, "txtPublisher")
        Me.txtPublisher.Name = "txtPublisher"
        '
        'txtTitle
        '
        resources.ApplyResources(Me.txtTitle, "txtTitle")
        Me.txtTitle.Name = "txtTitle"
        '
        'txtCreator
        '
        resources.ApplyResources(Me.txtCreator, "txtCreator")
        Me.txtCreator.Name = "txtCreator"
        '
        'chkAddMetadataPage
        '
        resources.ApplyResources(Me.chkAddMetadataPage, "chkAddMetadataPage")
        Me.chkAddMetadataPage.Name = "chkAddMetadataPage"
        Me.chkAddMetadataPage.UseVisualStyleBackColor = True
        '
        'pageCoverImage
        '
        Me.pageCoverImage.Controls.Add(Me.lblImageInfo)
        Me.pageCoverImage.Controls.Add(Me.grpCoverSource)
        Me.pageCoverImage.Controls.Add(Me.grpCoverImageMode)
        Me.pageCoverImage.Controls.Add(Me.txtCoverAlt)
        Me.pageCoverImage.Controls.Add(Me.lblCoverAlt)
        Me.pageCoverImage.Controls.Add(Me.picCoverImage)
        resources.ApplyResources(Me.pageCoverImage, "pageCoverImage")
        Me.pageCoverImage.Name = "pageCoverImage"
        Me.pageCoverImage.UseVisualStyleBackColor = True
        '
        'lblImageInfo
        '
        resources.ApplyResources(Me.lblImageInfo, "lblImageInfo")
        Me.lblImageInfo.Name = "lblImageInfo"
        '
        'grpCoverSource
        '
        Me.grpCoverSource.Controls.Add(Me.btnRefresh)
        Me.grpCoverSource.Controls.Add(Me.radUseTitleAndAuthor)
        Me.grpCoverSource.Controls.Add(Me.btnNextImageFromDocument)
        Me.grpCoverSource.Controls.Add(Me.btnPreviousImageFromDocument)
        Me.grpCoverSource.Controls.Add(Me.radUseImageFromDocument)
        Me.grpCoverSource.Controls.Add(Me.radUseSelectedForCover)
        Me.grpCoverSource.Controls.Add(Me.radUseFirstPageForCover)
        Me.grpCoverSource.Controls.Add(Me.btnBrowseCoverImage)
        Me.grpCoverSource.Controls.Add(Me.btnCoverDesigner)
        resources.ApplyResources(Me.grpCoverSource, "grpCoverSource")
        Me.grpCoverSource.Name = "grpCoverSource"
        Me.grpCoverSource.TabStop = False
        '
        'btnRefresh
        '
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'radUseTitleAndAuthor
        '
        resources.ApplyResources(Me.radUseTitleAndAuthor, "radUseTitleAndAuthor")
        Me.radUseTitleAndAuthor.Name = "radUseTitleAndAuthor"
        Me.radUseTitleAndAuthor.TabStop = True
        Me.radUseTitleAndAuthor.UseVisualStyleBackColor = True
        '
        'btnNextImageFromDocument
        '
        resources.ApplyResources(Me.btnNextImageFromDocument, "btnNextImageFromDocument")
        Me.btnNextImageFromDocument.Name = "btnNextImageFromDocument"
        Me.btnNextImageFromDocument.UseVisualStyleBackColor = True
        '
        'btnPreviousImageFromDocument
        '
        resources.ApplyResources(Me.btnPreviousImageFromDocument, "btnPreviousImageFromDocument")
        Me.btnPreviousImageFromDocument.Name = "btnPreviousImageFromDocument"
        Me.btnPreviousImageFromDocument.UseVisualStyleBackColor = True
        '
        'radUseImageFromDocument
        '
        resources.ApplyResources(Me.radUseImageFromDocument, "radUseImageFromDocument")
        Me.radUseImageFromDocument.Name = "radUseImageFromDocument"
        Me.radUseImageFromDocument.TabStop = True
        Me.radUseImageFromDocument.UseVisualStyleBackColor = True
        '
        'radUseSelectedForCover
        '
        resources.ApplyResources(Me.radUseSelectedForCover, "radUseSelectedForCover")
        Me.radUseSelectedForCover.Name = "radUseSelectedForCover"
        Me.radUseSelectedForCover.TabStop = True
        Me.radUseSelectedForCover.UseVisualStyleBackColor = True
        '
        'radUseFirstPageForCover
        '
        resources.ApplyResources(Me.radUseFirstPageForCover, "radUseFirstPageForCover")
        Me.radUseFirstPageForCover.Name = "radUseFirstPageForCover"
        Me.radUseFirstPageForCover.TabStop = True
        Me.radUseFirstPageForCover.UseVisualStyleBackColor = True
        '
        'btnBrowseCoverImage
        '
        resources.ApplyResources(Me.btnBrowseCoverImage, "btnBrowseCoverImage")
        Me.btnBrowseCoverImage.Name = "btnBrowseCoverImage"
        Me.btnBrowseCoverImage.UseVisualStyleBackColor = True
        '
        'btnCoverDesigner
        '
        resources.ApplyResources(Me.btnCoverDesigner, "btnCoverDesigner")
        Me.btnCoverDesigner.Name = "btnCoverDesigner"
        Me.btnCoverDesigner.UseVisualStyleBackColor = True
        '
        'grpCoverImageMode
        '
        Me.grpCoverImageMode.Controls.Add(Me.radNoCoverImage)
        Me.grpCoverImageMode.Controls.Add(Me.radCoverAtStart)
        Me.grpCoverImageMode.Controls.Add(Me.radCoverInPackage)
        resources.ApplyResources(Me.grpCoverImageMode, "grpCoverImageMode")
        Me.grpCoverImageMode.Name = "grpCoverImageMode"
        Me.grpCoverImageMode.TabStop = False
        '
        'radNoCoverImage
        '
        resources.ApplyResources(Me.radNoCoverImage, "radNoCoverImage")
        Me.radNoCoverImage.Name = "radNoCoverImage"
        Me.radNoCoverImage.UseVisualStyleBackColor = True
        '
        'radCoverAtStart
        '
        resources.ApplyResources(Me.radCoverAtStart, "radCoverAtStart")
        Me.radCoverAtStart.Checked = True
        Me.radCoverAtStart.Name = "radCoverAtStart"
        Me.radCoverAtStart.TabStop = True
        Me.radCoverAtStart.UseVisualStyleBackColor = True
        '
        'radCoverInPackage
        '
        resources.ApplyResources(Me.radCoverInPackage, "radCoverInPackage")
        Me.radCoverInPackage.Name = "radCoverInPackage"
        Me.radCoverInPackage.UseVisualStyleBackColor = True
        '
        'txtCoverAlt
        '
        resources.ApplyResources(Me.txtCoverAlt, "txtCoverAlt")
        Me.txtCoverAlt.Name = "txtCoverAlt"
        '
        'lblCoverAlt
        '
        Me.lblCoverAlt.AllowDrop = True
        resources.ApplyResources(Me.lblCoverAlt, "lblCoverAlt")
        Me.lblCoverAlt.Name = "lblCoverAlt"
        '
        'picCoverImage
        '
        resources.ApplyResources(Me.picCoverImage, "picCoverImage")
        Me.picCoverImage.Name = "picCoverImage"
        Me.picCoverImage.TabStop = False
        '
        'pageExport
        '
        Me.pageExport.Controls.Add(Me.grpLanguage)
        Me.pageExport.Controls.Add(Me.grpTOC)
        Me.pageExport.Controls.Add(Me.chkIncludeTitlePageInline)
        Me.pageExport.Controls.Add(Me.textDirection)
        Me.pageExport.Controls.Add(Me.lblSplitHTMLHeading)
        Me.pageExport.Controls.Add(Me.cboSplitHTMLHeading)
        resources.ApplyResources(Me.pageExport, "pageExport")
        Me.pageExport.Name = "pageExport"
        Me.pageExport.UseVisualStyleBackColor = True
        '
        'grpLanguage
        '
        Me.grpLanguage.Controls.Add(Me.txtDetectedLanguage)
        Me.grpLanguage.Controls.Add(Me.radDetectedLanguage)
        Me.grpLanguage.Controls.Add(Me.radSelectedLanguage)
        Me.grpLanguage.Controls.Add(Me.cboLanguage)
        resources.ApplyResources(Me.grpLanguage, "grpLanguage")
        Me.grpLanguage.Name = "grpLanguage"
        Me.grpLanguage.TabStop = False
        '
        'txtDetectedLanguage
        '
        resources.ApplyResources(Me.txtDetectedLanguage, "txtDetectedLanguage")
        Me.txtDetectedLanguage.Name = "txtDetectedLanguage"
        Me.txtDetectedLanguage.ReadOnly = True
        '
        'radDetectedLanguage
        '
        resources.ApplyResources(Me.radDetectedLanguage, "radDetectedLanguage")
        Me.radDetectedLanguage.Name = "radDetectedLanguage"
        Me.radDetectedLanguage.TabStop = True
        Me.radDetectedLanguage.UseVisualStyleBackColor = True
        '
        'radSelectedLanguage
        '
        resources.ApplyResources(Me.radSelectedLanguage, "radSelectedLanguage")
        Me.radSelectedLanguage.Name = "radSelectedLanguage"
        Me.radSelectedLanguage.TabStop = True
        Me.radSelectedLanguage.UseVisualStyleBackColor = True
        '
        'cboLanguage
        '
        Me.cboLanguage.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cboLanguage.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLanguage.FormattingEnabled = True
        resources.ApplyResources(Me.cboLanguage, "cboLanguage")
        Me.cboLanguage.Name = "cboLanguage"
        '
        'grpTOC
        '
        Me.grpTOC.Controls.Add(Me.lblTOCdepth)
        Me.grpTOC.Controls.Add(Me.cboTOCdepth)
        Me.grpTOC.Controls.Add(Me.chkTOC)
        Me.grpTOC.Controls.Add(Me.txtTOCTitle)
        Me.grpTOC.Controls.Add(Me.lblTOCTitle)
        Me.grpTOC.Controls.Add(Me.chkDeleteWordTOC)
        resources.ApplyResources(Me.grpTOC, "grpTOC")
        Me.grpTOC.Name = "grpTOC"
        Me.grpTOC.TabStop = False
        '
        'lblTOCdepth
        '
        resources.ApplyResources(Me.lblTOCdepth, "lblTOCdepth")
        Me.lblTOCdepth.Name = "lblTOCdepth"
        '
        'cboTOCdepth
        '
        Me.cboTOCdepth.FormattingEnabled = True
        Me.cboTOCdepth.Items.AddRange(New Object() {resources.GetString("cboTOCdepth.Items"), resources.GetString("cboTOCdepth.Items1"), resources.GetString("cboTOCdepth.Items2"), resources.GetString("cboTOCdepth.Items3"), resources.GetString("cboTOCdepth.Items4"), resources.GetString("cboTOCdepth.Items5")})
        resources.ApplyResources(Me.cboTOCdepth, "cboTOCdepth")
        Me.cboTOCdepth.Name = "cboTOCdepth"
        '
        'chkTOC
        '
        resources.ApplyResources(Me.chkTOC, "chkTOC")
        Me.chkTOC.Name = "chkTOC"
        Me.chkTOC.UseVisualStyleBackColor = True
        '
        'txtTOCTitle
        '
        resources.ApplyResources(Me.txtTOCTitle, "txtTOCTitle")
        Me.txtTOCTitle.Name = "txtTOCTitle"
        '
        'lblTOCTitle
        '
        resources.ApplyResources(Me.lblTOCTitle, "lblTOCTitle")
        Me.lblTOCTitle.Name = "lblTOCTitle"
        '
        'chkDeleteWordTOC
        '
        resources.ApplyResources(Me.chkDeleteWordTOC, "chkDeleteWordTOC")
        Me.chkDeleteWordTOC.Checked = True
        Me.chkDeleteWordTOC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDeleteWordTOC.Name = "chkDeleteWordTOC"
        Me.chkDeleteWordTOC.UseVisualStyleBackColor = True
        '
        'chkIncludeTitlePageInline
        '
        resources.ApplyResources(Me.chkIncludeTitlePageInline, "chkIncludeTitlePageInline")
        Me.chkIncludeTitlePageInline.Name = "chkIncludeTitlePageInline"
        Me.chkIncludeTitlePageInline.UseVisualStyleBackColor = True
        '
        'textDirection
        '
        Me.textDirection.Controls.Add(Me.radLTR)
        Me.textDirection.Controls.Add(Me.radRTL)
        resources.ApplyResources(Me.textDirection, "textDirection")
        Me.textDirection.Name = "textDirection"
        Me.textDirection.TabStop = False
        '
        'radLTR
        '
        resources.ApplyResources(Me.radLTR, "radLTR")
        Me.radLTR.Checked = True
        Me.radLTR.Name = "radLTR"
        Me.radLTR.TabStop = True
        Me.radLTR.UseVisualStyleBackColor = True
        '
        'radRTL
        '
        resources.ApplyResources(Me.radRTL, "radRTL")
        Me.radRTL.Name = "radRTL"
        Me.radRTL.UseVisualStyleBackColor = True
        '
        'lblSplitHTMLHeading
        '
        resources.ApplyResources(Me.lblSplitHTMLHeading, "lblSplitHTMLHeading")
        Me.lblSplitHTMLHeading.Name = "lblSplitHTMLHeading"
        '
        'cboSplitHTMLHeading
        '
        Me.cboSplitHTMLHeading.FormattingEnabled = True
        Me.cboSplitHTMLHeading.Items.AddRange(New Object() {resources.GetString("cboSplitHTMLHeading.Items"), resources.GetString("cboSplitHTMLHeading.Items1"), resources.GetString("cboSplitHTMLHeading.Items2")})
        resources.ApplyResources(Me.cboSplitHTMLHeading, "cboSplitHTMLHeading")
        Me.cboSplitHTMLHeading.Name = "cboSplitHTMLHeading"
        '
        'pagePagination
        '
        Me.pagePagination.Controls.Add(Me.picPageNumbers)
        Me.pagePagination.Controls.Add(Me.chkVisiblePageNumbers)
        Me.pagePagination.Controls.Add(Me.lblPageNumberSuffix)
        Me.pagePagination.Controls.Add(Me.lblPageNumberPrefix)
        Me.pagePagination.Controls.Add(Me.txtPageNumberSuffix)
        Me.pagePagination.Controls.Add(Me.txtPageNumberPrefix)
        Me.pagePagination.Controls.Add(Me.grpPageNumberValues)
        resources.ApplyResources(Me.pagePagination, "pagePagination")
        Me.pagePagination.Name = "pagePagination"
        Me.pagePagination.UseVisualStyleBackColor = True
        '
        'picPageNumbers
        '
        resources.ApplyResources(Me.picPageNumbers, "picPageNumbers")
        Me.picPageNumbers.Name = "picPageNumbers"
        Me.picPageNumbers.TabStop = False
        '
        'chkVisiblePageNumbers
        '
        resources.ApplyResources(Me.chkVisiblePageNumbers, "chkVisiblePageNumbers")
        Me.chkVisiblePageNumbers.Name = "chkVisiblePageNumbers"
        Me.chkVisiblePageNumbers.UseVisualStyleBackColor = True
        '
        'lblPageNumberSuffix
        '
        resources.ApplyResources(Me.lblPageNumberSuffix, "lblPageNumberSuffix")
        Me.lblPageNumberSuffix.Name = "lblPageNumberSuffix"
        '
        'lblPageNumberPrefix
        '
        resources.ApplyResources(Me.lblPageNumberPrefix, "lblPageNumberPrefix")
        Me.lblPageNumberPrefix.Name = "lblPageNumberPrefix"
        '
        'txtPageNumberSuffix
        '
        resources.ApplyResources(Me.txtPageNumberSuffix, "txtPageNumberSuffix")
        Me.txtPageNumberSuffix.Name = "txtPageNumberSuffix"
        '
        'txtPageNumberPrefix
        '
        resources.ApplyResources(Me.txtPageNumberPrefix, "txtPageNumberPrefix")
        Me.txtPageNumberPrefix.Name = "txtPageNumberPrefix"
        '
        'grpPageNumberValues
        '
        Me.grpPageNumberValues.Controls.Add(Me.radNoPageNumbers)
        Me.grpPageNumberValues.Controls.Add(Me.radHeadersFooters)
        Me.grpPageNumberValues.Controls.Add(Me.rad_PAGE_NUMBER)
        Me.grpPageNumberValues.Controls.Add(Me.radPageNumberDAISY)
        Me.grpPageNumberValues.Controls.Add(Me.radH6)
        Me.grpPageNumberValues.Controls.Add(Me.radWordPageNumbers)
        resources.ApplyResources(Me.grpPageNumberValues, "grpPageNumberValues")
        Me.grpPageNumberValues.Name = "grpPageNumberValues"
        Me.grpPageNumberValues.TabStop = False
        '
        'radNoPageNumbers
        '
        resources.ApplyResources(Me.radNoPageNumbers, "radNoPageNumbers")
        Me.radNoPageNumbers.Name = "radNoPageNumbers"
        Me.radNoPageNumbers.UseVisualStyleBackColor = True
        '
        'radHeadersFooters
        '
        resources.ApplyResources(Me.radHeadersFooters, "radHeadersFooters")
        Me.radHeadersFooters.Name = "radHeadersFooters"
        Me.radHeadersFooters.UseVisualStyleBackColor = True
        '
        'rad_PAGE_NUMBER
        '
        resources.ApplyResources(Me.rad_PAGE_NUMBER, "rad_PAGE_NUMBER")
        Me.rad_PAGE_NUMBER.Name = "rad_PAGE_NUMBER"
        Me.rad_PAGE_NUMBER.UseVisualStyleBackColor = True
        '
        'radPageNumberDAISY
        '
        resources.ApplyResources(Me.radPageNumberDAISY, "radPageNumberDAISY")
        Me.radPageNumberDAISY.Name = "radPageNumberDAISY"
        Me.radPageNumberDAISY.UseVisualStyleBackColor = True
        '
        'radH6
        '
        resources.ApplyResources(Me.radH6, "radH6")
        Me.radH6.Name = "radH6"
        Me.radH6.UseVisualStyleBackColor = True
        '
        'radWordPageNumbers
        '
        resources.ApplyResources(Me.radWordPageNumbers, "radWordPageNumbers")
        Me.radWordPageNumbers.Name = "radWordPageNumbers"
        Me.radWordPageNumbers.UseVisualStyleBackColor = True
        '
        'pageStyling
        '
        Me.pageStyling.Controls.Add(Me.grpStylesheet)
        Me.pageStyling.Controls.Add(Me.grpStylingOptions)
        Me.pageStyling.Controls.Add(Me.grpStyleOptions)
        resources.ApplyResources(Me.pageStyling, "pageStyling")
        Me.pageStyling.Name = "pageStyling"
        Me.pageStyling.UseVisualStyleBackColor = True
        '
        'grpStylesheet
        '
        Me.grpStylesheet.Controls.Add(Me.btnReset)
        Me.grpStylesheet.Controls.Add(Me.txtStylesheet)
        Me.grpStylesheet.Controls.Add(Me.lblStylesheetFile)
        Me.grpStylesheet.Controls.Add(Me.btnBrowse)
        resources.ApplyResources(Me.grpStylesheet, "grpStylesheet")
        Me.grpStylesheet.Name = "grpStylesheet"
        Me.grpStylesheet.TabStop = False
        '
        'btnReset
        '
        resources.ApplyResources(Me.btnReset, "btnReset")
        Me.btnReset.Name = "btnReset"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'txtStylesheet
        '
        resources.ApplyResources(Me.txtStylesheet, "txtStylesheet")
        Me.txtStylesheet.Name = "txtStylesheet"
        Me.txtStylesheet.ReadOnly = True
        '
        'lblStylesheetFile
        '
        resources.ApplyResources(Me.lblStylesheetFile, "lblStylesheetFile")
        Me.lblStylesheetFile.Name = "lblStylesheetFile"
        '
        'btnBrowse
        '
        resources.ApplyResources(Me.btnBrowse, "btnBrowse")
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'grpStylingOptions
        '
        Me.grpStylingOptions.Controls.Add(Me.picFontPreview)
        Me.grpStylingOptions.Controls.Add(Me.grpParaIndent)
        Me.grpStylingOptions.Controls.Add(Me.grpTableStyle)
        Me.grpStylingOptions.Controls.Add(Me.cboFont)
        Me.grpStylingOptions.Controls.Add(Me.lblFont)
        Me.grpStylingOptions.Controls.Add(Me.grpTextAlignment)
        resources.ApplyResources(Me.grpStylingOptions, "grpStylingOptions")
        Me.grpStylingOptions.Name = "grpStylingOptions"
        Me.grpStylingOptions.TabStop = False
        '
        'picFontPreview
        '
        resources.ApplyResources(Me.picFontPreview, "picFontPreview")
        Me.picFontPreview.Name = "picFontPreview"
        Me.picFontPreview.TabStop = False
        '
        'grpParaIndent
        '
        Me.grpParaIndent.Controls.Add(Me.radNoIndent)
        Me.grpParaIndent.Controls.Add(Me.radIndent)
        resources.ApplyResources(Me.grpParaIndent, "grpParaIndent")
        Me.grpParaIndent.Name = "grpParaIndent"
        Me.grpParaIndent.TabStop = False
        '
        'radNoIndent
        '
        resources.ApplyResources(Me.radNoIndent, "radNoIndent")
        Me.radNoIndent.Name = "radNoIndent"
        Me.radNoIndent.UseVisualStyleBackColor = True
        '
        'radIndent
        '
        resources.ApplyResources(Me.radIndent, "radIndent")
        Me.radIndent.Checked = True
        Me.radIndent.Name = "radIndent"
        Me.radIndent.TabStop = True
        Me.radIndent.UseVisualStyleBackColor = True
        '
        'grpTableStyle
        '
        Me.grpTableStyle.Controls.Add(Me.radGridLines)
        Me.grpTableStyle.Controls.Add(Me.radHorizontalLines)
        resources.ApplyResources(Me.grpTableStyle, "grpTableStyle")
        Me.grpTableStyle.Name = "grpTableStyle"
        Me.grpTableStyle.TabStop = False
        '
        'radGridLines
        '
        resources.ApplyResources(Me.radGridLines, "radGridLines")
        Me.radGridLines.Checked = True
        Me.radGridLines.Name = "radGridLines"
        Me.radGridLines.TabStop = True
        Me.radGridLines.UseVisualStyleBackColor = True
        '
        'radHorizontalLines
        '
        resources.ApplyResources(Me.radHorizontalLines, "radHorizontalLines")
        Me.radHorizontalLines.Name = "radHorizontalLines"
        Me.radHorizontalLines.UseVisualStyleBackColor = True
        '
        'cboFont
        '
        Me.cboFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFont.FormattingEnabled = True
        Me.cboFont.Items.AddRange(New Object() {resources.GetString("cboFont.Items"), resources.GetString("cboFont.Items1"), resources.GetString("cboFont.Items2"), resources.GetString("cboFont.Items3"), resources.GetString("cboFont.Items4"), resources.GetString("cboFont.Items5")})
        resources.ApplyResources(Me.cboFont, "cboFont")
        Me.cboFont.Name = "cboFont"
        '
        'lblFont
        '
        resources.ApplyResources(Me.lblFont, "lblFont")
        Me.lblFont.Name = "lblFont"
        '
        'grpTextAlignment
        '
        Me.grpTextAlignment.Controls.Add(Me.radNothing)
        Me.grpTextAlignment.Controls.Add(Me.radRight)
        Me.grpTextAlignment.Controls.Add(Me.radLeft)
        Me.grpTextAlignment.Controls.Add(Me.radJustify)
        resources.ApplyResources(Me.grpTextAlignment, "grpTextAlignment")
        Me.grpTextAlignment.Name = "grpTextAlignment"
        Me.grpTextAlignment.TabStop = False
        '
        'radNothing
        '
        resources.ApplyResources(Me.radNothing, "radNothing")
        Me.radNothing.Name = "radNothing"
        Me.radNothing.UseVisualStyleBackColor = True
        '
        'radRight
        '
        resources.ApplyResources(Me.radRight, "radRight")
        Me.radRight.Name = "radRight"
        Me.radRight.UseVisualStyleBackColor = True
        '
        'radLeft
        '
        resources.ApplyResources(Me.radLeft, "radLeft")
        Me.radLeft.Name = "radLeft"
        Me.radLeft.UseVisualStyleBackColor = True
        '
        'radJustify
        '
        resources.ApplyResources(Me.radJustify, "radJustify")
        Me.radJustify.Checked = True
        Me.radJustify.Name = "radJustify"
        Me.radJustify.TabStop = True
        Me.radJustify.UseVisualStyleBackColor = True
        '
        'grpStyleOptions
        '
        Me.grpStyleOptions.Controls.Add(Me.radStyleByStylesheet)
        Me.grpStyleOptions.Controls.Add(Me.radStyleByOptions)
        resources.ApplyResources(Me.grpStyleOptions, "grpStyleOptions")
        Me.grpStyleOptions.Name = "grpStyleOptions"
        Me.grpStyleOptions.TabStop = False
        '
        'radStyleByStylesheet
        '
        resources.ApplyResources(Me.radStyleByStylesheet, "radStyleByStylesheet")
        Me.radStyleByStylesheet.Checked = True
        Me.radStyleByStylesheet.Name = "radStyleByStylesheet"
        Me.radStyleByStylesheet.TabStop = True
        Me.radStyleByStylesheet.UseVisualStyleBackColor = True
        '
        'radStyleByOptions
        '
        resources.ApplyResources(Me.radStyleByOptions, "radStyleByOptions")
        Me.radStyleByOptions.Name = "radStyleByOptions"
        Me.radStyleByOptions.UseVisualStyleBackColor = True
        '
        'pageMath
        '
        Me.pageMath.Controls.Add(Me.lblMathReport)
        Me.pageMath.Controls.Add(Me.grpMathEncoding)
        Me.pageMath.Controls.Add(Me.lblMath)
        resources.ApplyResources(Me.pageMath, "pageMath")
        Me.pageMath.Name = "pageMath"
        Me.pageMath.UseVisualStyleBackColor = True
        '
        'lblMathReport
        '
        resources.ApplyResources(Me.lblMathReport, "lblMathReport")
        Me.lblMathReport.Name = "lblMathReport"
        '
        'grpMathEncoding
        '
        Me.grpMathEncoding.Controls.Add(Me.RadOther)
        Me.grpMathEncoding.Controls.Add(Me.radMathAsImageWithAlt)
        Me.grpMathEncoding.Controls.Add(Me.radMathML)
        resources.ApplyResources(Me.grpMathEncoding, "grpMathEncoding")
        Me.grpMathEncoding.Name = "grpMathEncoding"
        Me.grpMathEncoding.TabStop = False
        '
        'RadOther
        '
        resources.ApplyResources(Me.RadOther, "RadOther")
        Me.RadOther.Name = "RadOther"
        Me.RadOther.UseVisualStyleBackColor = True
        '
        'radMathAsImageWithAlt
        '
        resources.ApplyResources(Me.radMathAsImageWithAlt, "radMathAsImageWithAlt")
        Me.radMathAsImageWithAlt.Name = "radMathAsImageWithAlt"
        Me.radMathAsImageWithAlt.UseVisualStyleBackColor = True
        '
        'radMathML
        '
        resources.ApplyResources(Me.radMathML, "radMathML")
        Me.radMathML.Checked = True
        Me.radMathML.Name = "radMathML"
        Me.radMathML.TabStop = True
        Me.radMathML.UseVisualStyleBackColor = True
        '
        'lblMath
        '
        resources.ApplyResources(Me.lblMath, "lblMath")
        Me.lblMath.Name = "lblMath"
        '
        'pageHeadings
        '
        Me.pageHeadings.Controls.Add(Me.btnOpenReportInBrowser)
        Me.pageHeadings.Controls.Add(Me.webHeadings)
        resources.ApplyResources(Me.pageHeadings, "pageHeadings")
        Me.pageHeadings.Name = "pageHeadings"
        Me.pageHeadings.UseVisualStyleBackColor = True
        '
        'btnOpenReportInBrowser
        '
        resources.ApplyResources(Me.btnOpenReportInBrowser, "btnOpenReportInBrowser")
        Me.btnOpenReportInBrowser.Name = "btnOpenReportInBrowser"
        Me.btnOpenReportInBrowser.UseVisualStyleBackColor = True
        '
        'webHeadings
        '
        resources.ApplyResources(Me.webHeadings, "webHeadings")
        Me.webHeadings.Name = "webHeadings"
        '
        'pageOtherOutputs
        '
        Me.pageOtherOutputs.Controls.Add(Me.chkHTMLMathJax)
        Me.pageOtherOutputs.Controls.Add(Me.lblImageFilenames)
        Me.pageOtherOutputs.Controls.Add(Me.lblFilenameExamples)
        Me.pageOtherOutputs.Controls.Add(Me.txtImageFilenamStub)
        Me.pageOtherOutputs.Controls.Add(Me.btnMakeHTMLzip)
        Me.pageOtherOutputs.Controls.Add(Me.chkHTMLTOC)
        Me.pageOtherOutputs.Controls.Add(Me.PictureBox1)
        Me.pageOtherOutputs.Controls.Add(Me.chkSelfContained)
        Me.pageOtherOutputs.Controls.Add(Me.txtHTMLexplainer)
        Me.pageOtherOutputs.Controls.Add(Me.btnMakeHTML)
        resources.ApplyResources(Me.pageOtherOutputs, "pageOtherOutputs")
        Me.pageOtherOutputs.Name = "pageOtherOutputs"
        Me.pageOtherOutputs.UseVisualStyleBackColor = True
        '
        'lblImageFilenames
        '
        resources.ApplyResources(Me.lblImageFilenames, "lblImageFilenames")
        Me.lblImageFilenames.Name = "lblImageFilenames"
        '
        'lblFilenameExamples
        '
        resources.ApplyResources(Me.lblFilenameExamples, "lblFilenameExamples")
        Me.lblFilenameExamples.Name = "lblFilenameExamples"
        '
        'txtImageFilenamStub
        '
        resources.ApplyResources(Me.txtImageFilenamStub, "txtImageFilenamStub")
        Me.txtImageFilenamStub.Name = "txtImageFilenamStub"
        '
        'btnMakeHTMLzip
        '
        resources.ApplyResources(Me.btnMakeHTMLzip, "btnMakeHTMLzip")
        Me.btnMakeHTMLzip.Name = "btnMakeHTMLzip"
        Me.btnMakeHTMLzip.UseVisualStyleBackColor = True
        '
        'chkHTMLTOC
        '
        resources.ApplyResources(Me.chkHTMLTOC, "chkHTMLTOC")
        Me.chkHTMLTOC.Name = "chkHTMLTOC"
        Me.chkHTMLTOC.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.Save_as_EPUB.My.Resources.Resources.HTML5_logo
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'chkSelfContained
        '
        resources.ApplyResources(Me.chkSelfContained, "chkSelfContained")
        Me.chkSelfContained.Name = "chkSelfContained"
        Me.chkSelfContained.UseVisualStyleBackColor = True
        '
        'txtHTMLexplainer
        '
        Me.txtHTMLexplainer.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtHTMLexplainer, "txtHTMLexplainer")
        Me.txtHTMLexplainer.Name = "txtHTMLexplainer"
        '
        'btnMakeHTML
        '
        resources.ApplyResources(Me.btnMakeHTML, "btnMakeHTML")
        Me.btnMakeHTML.Name = "btnMakeHTML"
        Me.btnMakeHTML.UseVisualStyleBackColor = True
        '
        'dlgBrowseCoverImage
        '
        Me.dlgBrowseCoverImage.FileName = "OpenFileDialog1"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'chkHTMLMathJax
        '
        resources.ApplyResources(Me.chkHTMLMathJax, "chkHTMLMathJax")
        Me.chkHTMLMathJax.Checked = True
        Me.chkHTMLMathJax.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHTMLMathJax.Name = "chkHTMLMathJax"
        Me.chkHTMLMathJax.UseVisualStyleBackColor = True
        '
        'ConversionChoices
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tabMoreOptions)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnMore)
        Me.Controls.Add(Me.txtEPUBFolder)
        Me.Controls.Add(Me.BtnBrowseTargetFolder)
        Me.Controls.Add(Me.lblTargetFolder)
        Me.Controls.Add(Me.txtEPUBName)
        Me.Controls.Add(Me.lblEPUBname)
        Me.Controls.Add(Me.lblDocName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "ConversionChoices"
        Me.tabMoreOptions.ResumeLayout(False)
        Me.pageMetadata.ResumeLayout(False)
        Me.pageMetadata.PerformLayout()
        Me.grpMostMetadataProperties.ResumeLayout(False)
        Me.grpMostMetadataProperties.PerformLayout()
        Me.pageCoverImage.ResumeLayout(False)
        Me.pageCoverImage.PerformLayout()
        Me.grpCoverSource.ResumeLayout(False)
        Me.grpCoverSource.PerformLayout()
        Me.grpCoverImageMode.ResumeLayout(False)
        Me.grpCoverImageMode.PerformLayout()
        CType(Me.picCoverImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pageExport.ResumeLayout(False)
        Me.pageExport.PerformLayout()
        Me.grpLanguage.ResumeLayout(False)
        Me.grpLanguage.PerformLayout()
        Me.grpTOC.ResumeLayout(False)
        Me.grpTOC.PerformLayout()
        Me.textDirection.ResumeLayout(False)
        Me.textDirection.PerformLayout()
        Me.pagePagination.ResumeLayout(False)
        Me.pagePagination.PerformLayout()
        CType(Me.picPageNumbers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPageNumberValues.ResumeLayout(False)
        Me.grpPageNumberValues.PerformLayout()
        Me.pageStyling.ResumeLayout(False)
        Me.grpStylesheet.ResumeLayout(False)
        Me.grpStylesheet.PerformLayout()
        Me.grpStylingOptions.ResumeLayout(False)
        Me.grpStylingOptions.PerformLayout()
        CType(Me.picFontPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpParaIndent.ResumeLayout(False)
        Me.grpParaIndent.PerformLayout()
        Me.grpTableStyle.ResumeLayout(False)
        Me.grpTableStyle.PerformLayout()
        Me.grpTextAlignment.ResumeLayout(False)
        Me.grpTextAlignment.PerformLayout()
        Me.grpStyleOptions.ResumeLayout(False)
        Me.grpStyleOptions.PerformLayout()
        Me.pageMath.ResumeLayout(False)
        Me.pageMath.PerformLayout()
        Me.grpMathEncoding.ResumeLayout(False)
        Me.grpMathEncoding.PerformLayout()
        Me.pageHeadings.ResumeLayout(False)
        Me.pageOtherOutputs.ResumeLayout(False)
        Me.pageOtherOutputs.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblDocName As Label
    Friend WithEvents lblEPUBname As Label
    Friend WithEvents txtEPUBName As TextBox
    Friend WithEvents lblTargetFolder As Label
    Friend WithEvents BtnBrowseTargetFolder As Button
    Friend WithEvents txtEPUBFolder As TextBox
    Friend WithEvents btnMore As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents btnSettings As Button
    Friend WithEvents btnHelp As Button
    Friend WithEvents tabMoreOptions As TabControl
    Friend WithEvents pageCoverImage As TabPage
    Friend WithEvents txtCoverAlt As TextBox
    Friend WithEvents lblCoverAlt As Label
    Friend WithEvents picCoverImage As PictureBox
    Friend WithEvents btnBrowseCoverImage As Button
    Friend WithEvents pageMetadata As TabPage
    Friend WithEvents pageExport As TabPage
    Friend WithEvents pagePagination As TabPage
    Friend WithEvents radCoverAtStart As RadioButton
    Friend WithEvents radCoverInPackage As RadioButton
    Friend WithEvents radNoCoverImage As RadioButton
    Friend WithEvents txtA11ySummary As TextBox
    Friend WithEvents txtCreator As TextBox
    Friend WithEvents txtTitle As TextBox
    Friend WithEvents lblCreator As Label
    Friend WithEvents lblA11ySummary As Label
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblTOCTitle As Label
    Friend WithEvents chkTOC As CheckBox
    Friend WithEvents txtTOCTitle As TextBox
    Friend WithEvents cboLanguage As ComboBox
    Friend WithEvents lblSplitHTMLHeading As Label
    Friend WithEvents cboSplitHTMLHeading As ComboBox
    Friend WithEvents dlgBrowseFolder As FolderBrowserDialog
    Friend WithEvents dlgBrowseCoverImage As OpenFileDialog
    Friend WithEvents pageMath As TabPage
    Friend WithEvents lblMath As Label
    Friend WithEvents grpMathEncoding As GroupBox
    Friend WithEvents RadOther As RadioButton
    Friend WithEvents radMathAsImageWithAlt As RadioButton
    Friend WithEvents radMathML As RadioButton
    Friend WithEvents grpPageNumberValues As GroupBox
    Friend WithEvents radH6 As RadioButton
    Friend WithEvents radWordPageNumbers As RadioButton
    Friend WithEvents radPageNumberDAISY As RadioButton
    Friend WithEvents chkDeleteWordTOC As CheckBox
    Friend WithEvents radRTL As RadioButton
    Friend WithEvents radLTR As RadioButton
    Friend WithEvents txtPublisher As TextBox
    Friend WithEvents lblPublisher As Label
    Friend WithEvents txtDescription As TextBox
    Friend WithEvents lblDescription As Label
    Friend WithEvents grpCoverSource As GroupBox
    Friend WithEvents radUseSelectedForCover As RadioButton
    Friend WithEvents radUseFirstPageForCover As RadioButton
    Friend WithEvents grpCoverImageMode As GroupBox
    Friend WithEvents txtRights As TextBox
    Friend WithEvents txtISBN As TextBox
    Friend WithEvents lblRights As Label
    Friend WithEvents lblISBN As Label
    Friend WithEvents rad_PAGE_NUMBER As RadioButton
    Friend WithEvents TxtPageSource As TextBox
    Friend WithEvents LblSource As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents textDirection As GroupBox
    Friend WithEvents txtSubtitle As TextBox
    Friend WithEvents lblSubtitle As Label
    Friend WithEvents radHeadersFooters As RadioButton
    Friend WithEvents radNoPageNumbers As RadioButton
    Friend WithEvents btnNextImageFromDocument As Button
    Friend WithEvents btnPreviousImageFromDocument As Button
    Friend WithEvents radUseImageFromDocument As RadioButton
    Friend WithEvents lblImageInfo As Label
    Friend WithEvents pageHeadings As TabPage
    Friend WithEvents webHeadings As WebBrowser
    Friend WithEvents btnOpenReportInBrowser As Button
    Friend WithEvents lblPageNumberSuffix As Label
    Friend WithEvents lblPageNumberPrefix As Label
    Friend WithEvents txtPageNumberSuffix As TextBox
    Friend WithEvents txtPageNumberPrefix As TextBox
    Friend WithEvents chkVisiblePageNumbers As CheckBox
    Friend WithEvents chkAddMetadataPage As CheckBox
    Friend WithEvents chkIncludeTitlePageInline As CheckBox
    Friend WithEvents pageOtherOutputs As System.Windows.Forms.TabPage
    Friend WithEvents txtHTMLexplainer As TextBox
    Friend WithEvents btnMakeHTML As Button
    Friend WithEvents chkSelfContained As CheckBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents chkHTMLTOC As CheckBox
    Friend WithEvents pageStyling As TabPage
    Friend WithEvents grpStylesheet As GroupBox
    Friend WithEvents txtStylesheet As TextBox
    Friend WithEvents lblStylesheetFile As Label
    Friend WithEvents btnBrowse As Button
    Friend WithEvents grpStylingOptions As GroupBox
    Friend WithEvents cboFont As ComboBox
    Friend WithEvents lblFont As Label
    Friend WithEvents grpTextAlignment As GroupBox
    Friend WithEvents radRight As RadioButton
    Friend WithEvents radLeft As RadioButton
    Friend WithEvents radJustify As RadioButton
    Friend WithEvents grpStyleOptions As GroupBox
    Friend WithEvents radStyleByStylesheet As RadioButton
    Friend WithEvents radStyleByOptions As RadioButton
    Friend WithEvents grpTOC As GroupBox
    Friend WithEvents lblTOCdepth As Label
    Friend WithEvents cboTOCdepth As ComboBox
    Friend WithEvents dlgBrowseForCSS As OpenFileDialog
    Friend WithEvents btnReset As Button
    Friend WithEvents radNothing As RadioButton
    Friend WithEvents btnSaveMetadataToDocument As Button
    Friend WithEvents grpMostMetadataProperties As GroupBox
    Friend WithEvents picFontPreview As PictureBox
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents radUseTitleAndAuthor As RadioButton
    Friend WithEvents btnCoverDesigner As Button
    Friend WithEvents btnRefresh As Button
    Friend WithEvents grpLanguage As GroupBox
    Friend WithEvents txtDetectedLanguage As TextBox
    Friend WithEvents radDetectedLanguage As RadioButton
    Friend WithEvents radSelectedLanguage As RadioButton
    Friend WithEvents grpParaIndent As GroupBox
    Friend WithEvents radNoIndent As RadioButton
    Friend WithEvents radIndent As RadioButton
    Friend WithEvents grpTableStyle As GroupBox
    Friend WithEvents radGridLines As RadioButton
    Friend WithEvents radHorizontalLines As RadioButton
    Friend WithEvents lblContributor As Label
    Friend WithEvents txtContributor As TextBox
    Friend WithEvents lblDate As Label
    Friend WithEvents txtDate As TextBox
    Friend WithEvents lblMathReport As Label
    Friend WithEvents txtSubject As TextBox
    Friend WithEvents lblSubject As Label
    Friend WithEvents lblSourceDate As Label
    Friend WithEvents txtSourceDate As TextBox
    Friend WithEvents btnMakeHTMLzip As Button
    Friend WithEvents picPageNumbers As PictureBox
    Friend WithEvents lblImageFilenames As Label
    Friend WithEvents lblFilenameExamples As Label
    Friend WithEvents txtImageFilenamStub As TextBox
    Friend WithEvents chkHTMLMathJax As CheckBox
End Class
