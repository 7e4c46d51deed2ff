Partial Class FrmSettings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSettings))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.chkAdvanced = New System.Windows.Forms.CheckBox()
        Me.chkVerbose = New System.Windows.Forms.CheckBox()
        Me.cboUILanguage = New System.Windows.Forms.ComboBox()
        Me.lblUILanguage = New System.Windows.Forms.Label()
        Me.chkStartMessage = New System.Windows.Forms.CheckBox()
        Me.lblSplitHTMLHeading = New System.Windows.Forms.Label()
        Me.cboSplitHTMLHeading = New System.Windows.Forms.ComboBox()
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnInstall = New System.Windows.Forms.Button()
        Me.tabSettings = New System.Windows.Forms.TabControl()
        Me.pgeIntro = New System.Windows.Forms.TabPage()
        Me.btnLoadPreferences = New System.Windows.Forms.Button()
        Me.btnResetPreferences = New System.Windows.Forms.Button()
        Me.btnSavePreferences = New System.Windows.Forms.Button()
        Me.picPreferencesIcon = New System.Windows.Forms.PictureBox()
        Me.txtIntroText = New System.Windows.Forms.TextBox()
        Me.pgeDefaultConversionOptions = New System.Windows.Forms.TabPage()
        Me.grpImages = New System.Windows.Forms.GroupBox()
        Me.chkOriginalImageDimensions = New System.Windows.Forms.CheckBox()
        Me.radJPG = New System.Windows.Forms.RadioButton()
        Me.radWebP = New System.Windows.Forms.RadioButton()
        Me.chkConvertAllImages = New System.Windows.Forms.CheckBox()
        Me.grpXML = New System.Windows.Forms.GroupBox()
        Me.chkMergeTextRuns = New System.Windows.Forms.CheckBox()
        Me.radPrettifyXHTML = New System.Windows.Forms.RadioButton()
        Me.radMinifyXHTML = New System.Windows.Forms.RadioButton()
        Me.chkDefaultUseSourceFolder = New System.Windows.Forms.CheckBox()
        Me.grpDocumentLanguage = New System.Windows.Forms.GroupBox()
        Me.radDetectLanguage = New System.Windows.Forms.RadioButton()
        Me.radSelectLanguage = New System.Windows.Forms.RadioButton()
        Me.cboTOCdepth = New System.Windows.Forms.ComboBox()
        Me.lblTOCdepth = New System.Windows.Forms.Label()
        Me.grpPageProgression = New System.Windows.Forms.GroupBox()
        Me.radRTL = New System.Windows.Forms.RadioButton()
        Me.radLTR = New System.Windows.Forms.RadioButton()
        Me.chkIncludeTitlePageInline = New System.Windows.Forms.CheckBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.chkUnderlineInEPUBFilename = New System.Windows.Forms.CheckBox()
        Me.chkGenerateInlineTOC = New System.Windows.Forms.CheckBox()
        Me.chkDeleteWordTOC = New System.Windows.Forms.CheckBox()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.grpTextMarkers = New System.Windows.Forms.GroupBox()
        Me.txtLandmarkMarker = New System.Windows.Forms.TextBox()
        Me.lblLandmark = New System.Windows.Forms.Label()
        Me.txtHrMarker = New System.Windows.Forms.TextBox()
        Me.lblHrMarker = New System.Windows.Forms.Label()
        Me.txtDetailsStart = New System.Windows.Forms.TextBox()
        Me.lblDetailsStart = New System.Windows.Forms.Label()
        Me.txtAsideEnd = New System.Windows.Forms.TextBox()
        Me.lblAsideEnd = New System.Windows.Forms.Label()
        Me.txtAsideStart = New System.Windows.Forms.TextBox()
        Me.lblAsideStart = New System.Windows.Forms.Label()
        Me.txtDetailsEnd = New System.Windows.Forms.TextBox()
        Me.lblDetailsEnd = New System.Windows.Forms.Label()
        Me.PgeMetadata = New System.Windows.Forms.TabPage()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.grpDefaultMetadata = New System.Windows.Forms.GroupBox()
        Me.txtSource = New System.Windows.Forms.TextBox()
        Me.lblSource = New System.Windows.Forms.Label()
        Me.txtA11ySummary = New System.Windows.Forms.TextBox()
        Me.lblA11ySummary = New System.Windows.Forms.Label()
        Me.txtPublisher = New System.Windows.Forms.TextBox()
        Me.lblPublisher = New System.Windows.Forms.Label()
        Me.txtRights = New System.Windows.Forms.TextBox()
        Me.lblRights = New System.Windows.Forms.Label()
        Me.chkDefaultAddMetadataPage = New System.Windows.Forms.CheckBox()
        Me.pgePagination = New System.Windows.Forms.TabPage()
        Me.chkVisiblePageNumbers = New System.Windows.Forms.CheckBox()
        Me.lblPageNumberSuffix = New System.Windows.Forms.Label()
        Me.lblPageNumberPrefix = New System.Windows.Forms.Label()
        Me.txtPageNumberSuffix = New System.Windows.Forms.TextBox()
        Me.txtPageNumberPrefix = New System.Windows.Forms.TextBox()
        Me.picPageNumbers = New System.Windows.Forms.PictureBox()
        Me.grpPageNumberValues = New System.Windows.Forms.GroupBox()
        Me.txtPgNumMarked = New System.Windows.Forms.TextBox()
        Me.radNoPageNumbers = New System.Windows.Forms.RadioButton()
        Me.radHeadersFooters = New System.Windows.Forms.RadioButton()
        Me.rad_PAGE_NUMBER = New System.Windows.Forms.RadioButton()
        Me.radPageNumberDAISY = New System.Windows.Forms.RadioButton()
        Me.radH6 = New System.Windows.Forms.RadioButton()
        Me.radWordPageNumbers = New System.Windows.Forms.RadioButton()
        Me.lblPgNumMarked = New System.Windows.Forms.Label()
        Me.TabCover = New System.Windows.Forms.TabPage()
        Me.grpSourceOfCoverImage = New System.Windows.Forms.GroupBox()
        Me.radUseImageFromDocument = New System.Windows.Forms.RadioButton()
        Me.radTitleAuthor = New System.Windows.Forms.RadioButton()
        Me.radUseFirstPage = New System.Windows.Forms.RadioButton()
        Me.radUseSelected = New System.Windows.Forms.RadioButton()
        Me.btnResetCoverImage = New System.Windows.Forms.Button()
        Me.picSettings = New System.Windows.Forms.PictureBox()
        Me.btnBrowseCoverImage = New System.Windows.Forms.Button()
        Me.picCoverImage = New System.Windows.Forms.PictureBox()
        Me.pgeStyling = New System.Windows.Forms.TabPage()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.grpStylingOptions = New System.Windows.Forms.GroupBox()
        Me.chkColors = New System.Windows.Forms.CheckBox()
        Me.grpTableStyle = New System.Windows.Forms.GroupBox()
        Me.radGridLines = New System.Windows.Forms.RadioButton()
        Me.radHorizontalLines = New System.Windows.Forms.RadioButton()
        Me.grpParaIndent = New System.Windows.Forms.GroupBox()
        Me.radNoIndent = New System.Windows.Forms.RadioButton()
        Me.radIndent = New System.Windows.Forms.RadioButton()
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
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.txtCSS = New System.Windows.Forms.TextBox()
        Me.lblCSS = New System.Windows.Forms.Label()
        Me.grpStyleMappings = New System.Windows.Forms.GroupBox()
        Me.txtMapText = New System.Windows.Forms.TextBox()
        Me.lblParagraph = New System.Windows.Forms.Label()
        Me.lblText = New System.Windows.Forms.Label()
        Me.txtMapParagraph = New System.Windows.Forms.TextBox()
        Me.pgeUIOptions = New System.Windows.Forms.TabPage()
        Me.chkWarningsAlert = New System.Windows.Forms.CheckBox()
        Me.chkSaveLog = New System.Windows.Forms.CheckBox()
        Me.chkOfferMobiFormat = New System.Windows.Forms.CheckBox()
        Me.chkOfferHTMLFormat = New System.Windows.Forms.CheckBox()
        Me.chkSigil = New System.Windows.Forms.CheckBox()
        Me.chkQAWizard = New System.Windows.Forms.CheckBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.pgeUpdates = New System.Windows.Forms.TabPage()
        Me.chkBetaVersions = New System.Windows.Forms.CheckBox()
        Me.picUpdates = New System.Windows.Forms.PictureBox()
        Me.chkCheckUpdates = New System.Windows.Forms.CheckBox()
        Me.btnCheckUpdatesNow = New System.Windows.Forms.Button()
        Me.pgeAddIn = New System.Windows.Forms.TabPage()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.lblAddInMessage = New System.Windows.Forms.Label()
        Me.pgeExtension = New System.Windows.Forms.TabPage()
        Me.btnInstallWriterExtension = New System.Windows.Forms.Button()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.lblWriterMessage = New System.Windows.Forms.Label()
        Me.dlgBrowseForCSS = New System.Windows.Forms.OpenFileDialog()
        Me.dlgBrowseCoverImage = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSavePreferences = New System.Windows.Forms.SaveFileDialog()
        Me.dlgLoadPreferences = New System.Windows.Forms.OpenFileDialog()
        Me.tabSettings.SuspendLayout()
        Me.pgeIntro.SuspendLayout()
        CType(Me.picPreferencesIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pgeDefaultConversionOptions.SuspendLayout()
        Me.grpImages.SuspendLayout()
        Me.grpXML.SuspendLayout()
        Me.grpDocumentLanguage.SuspendLayout()
        Me.grpPageProgression.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpTextMarkers.SuspendLayout()
        Me.PgeMetadata.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDefaultMetadata.SuspendLayout()
        Me.pgePagination.SuspendLayout()
        CType(Me.picPageNumbers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPageNumberValues.SuspendLayout()
        Me.TabCover.SuspendLayout()
        Me.grpSourceOfCoverImage.SuspendLayout()
        CType(Me.picSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCoverImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pgeStyling.SuspendLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpStylingOptions.SuspendLayout()
        Me.grpTableStyle.SuspendLayout()
        Me.grpParaIndent.SuspendLayout()
        Me.grpTextAlignment.SuspendLayout()
        Me.grpStyleOptions.SuspendLayout()
        Me.grpStyleMappings.SuspendLayout()
        Me.pgeUIOptions.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pgeUpdates.SuspendLayout()
        CType(Me.picUpdates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pgeAddIn.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pgeExtension.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.ToolTip1.SetToolTip(Me.btnCancel, resources.GetString("btnCancel.ToolTip"))
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.ToolTip1.SetToolTip(Me.btnOK, resources.GetString("btnOK.ToolTip"))
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'chkAdvanced
        '
        resources.ApplyResources(Me.chkAdvanced, "chkAdvanced")
        Me.chkAdvanced.Name = "chkAdvanced"
        Me.ToolTip1.SetToolTip(Me.chkAdvanced, resources.GetString("chkAdvanced.ToolTip"))
        Me.chkAdvanced.UseVisualStyleBackColor = True
        '
        'chkVerbose
        '
        resources.ApplyResources(Me.chkVerbose, "chkVerbose")
        Me.chkVerbose.Name = "chkVerbose"
        Me.ToolTip1.SetToolTip(Me.chkVerbose, resources.GetString("chkVerbose.ToolTip"))
        Me.chkVerbose.UseVisualStyleBackColor = True
        '
        'cboUILanguage
        '
        resources.ApplyResources(Me.cboUILanguage, "cboUILanguage")
        Me.cboUILanguage.FormattingEnabled = True
        Me.cboUILanguage.Name = "cboUILanguage"
        Me.ToolTip1.SetToolTip(Me.cboUILanguage, resources.GetString("cboUILanguage.ToolTip"))
        '
        'lblUILanguage
        '
        resources.ApplyResources(Me.lblUILanguage, "lblUILanguage")
        Me.lblUILanguage.Name = "lblUILanguage"
        Me.ToolTip1.SetToolTip(Me.lblUILanguage, resources.GetString("lblUILanguage.ToolTip"))
        '
        'chkStartMessage
        '
        resources.ApplyResources(Me.chkStartMessage, "chkStartMessage")
        Me.chkStartMessage.Name = "chkStartMessage"
        Me.ToolTip1.SetToolTip(Me.chkStartMessage, resources.GetString("chkStartMessage.ToolTip"))
        Me.chkStartMessage.UseVisualStyleBackColor = True
        '
        'lblSplitHTMLHeading
        '
        resources.ApplyResources(Me.lblSplitHTMLHeading, "lblSplitHTMLHeading")
        Me.lblSplitHTMLHeading.Name = "lblSplitHTMLHeading"
        Me.ToolTip1.SetToolTip(Me.lblSplitHTMLHeading, resources.GetString("lblSplitHTMLHeading.ToolTip"))
        '
        'cboSplitHTMLHeading
        '
        resources.ApplyResources(Me.cboSplitHTMLHeading, "cboSplitHTMLHeading")
        Me.cboSplitHTMLHeading.FormattingEnabled = True
        Me.cboSplitHTMLHeading.Items.AddRange(New Object() {resources.GetString("cboSplitHTMLHeading.Items"), resources.GetString("cboSplitHTMLHeading.Items1"), resources.GetString("cboSplitHTMLHeading.Items2")})
        Me.cboSplitHTMLHeading.Name = "cboSplitHTMLHeading"
        Me.ToolTip1.SetToolTip(Me.cboSplitHTMLHeading, resources.GetString("cboSplitHTMLHeading.ToolTip"))
        '
        'cboLanguage
        '
        resources.ApplyResources(Me.cboLanguage, "cboLanguage")
        Me.cboLanguage.FormattingEnabled = True
        Me.cboLanguage.Name = "cboLanguage"
        Me.ToolTip1.SetToolTip(Me.cboLanguage, resources.GetString("cboLanguage.ToolTip"))
        '
        'btnRemove
        '
        resources.ApplyResources(Me.btnRemove, "btnRemove")
        Me.btnRemove.Name = "btnRemove"
        Me.ToolTip1.SetToolTip(Me.btnRemove, resources.GetString("btnRemove.ToolTip"))
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnInstall
        '
        resources.ApplyResources(Me.btnInstall, "btnInstall")
        Me.btnInstall.Name = "btnInstall"
        Me.ToolTip1.SetToolTip(Me.btnInstall, resources.GetString("btnInstall.ToolTip"))
        Me.btnInstall.UseVisualStyleBackColor = True
        '
        'tabSettings
        '
        resources.ApplyResources(Me.tabSettings, "tabSettings")
        Me.tabSettings.Controls.Add(Me.pgeIntro)
        Me.tabSettings.Controls.Add(Me.pgeDefaultConversionOptions)
        Me.tabSettings.Controls.Add(Me.TabPage1)
        Me.tabSettings.Controls.Add(Me.PgeMetadata)
        Me.tabSettings.Controls.Add(Me.pgePagination)
        Me.tabSettings.Controls.Add(Me.TabCover)
        Me.tabSettings.Controls.Add(Me.pgeStyling)
        Me.tabSettings.Controls.Add(Me.pgeUIOptions)
        Me.tabSettings.Controls.Add(Me.pgeUpdates)
        Me.tabSettings.Controls.Add(Me.pgeAddIn)
        Me.tabSettings.Controls.Add(Me.pgeExtension)
        Me.tabSettings.Name = "tabSettings"
        Me.tabSettings.SelectedIndex = 0
        Me.ToolTip1.SetToolTip(Me.tabSettings, resources.GetString("tabSettings.ToolTip"))
        '
        'pgeIntro
        '
        resources.ApplyResources(Me.pgeIntro, "pgeIntro")
        Me.pgeIntro.Controls.Add(Me.btnLoadPreferences)
        Me.pgeIntro.Controls.Add(Me.btnResetPreferences)
        Me.pgeIntro.Controls.Add(Me.btnSavePreferences)
        Me.pgeIntro.Controls.Add(Me.picPreferencesIcon)
        Me.pgeIntro.Controls.Add(Me.txtIntroText)
        Me.pgeIntro.Name = "pgeIntro"
        Me.ToolTip1.SetToolTip(Me.pgeIntro, resources.GetString("pgeIntro.ToolTip"))
        Me.pgeIntro.UseVisualStyleBackColor = True
        '
        'btnLoadPreferences
        '
        resources.ApplyResources(Me.btnLoadPreferences, "btnLoadPreferences")
        Me.btnLoadPreferences.Name = "btnLoadPreferences"
        Me.ToolTip1.SetToolTip(Me.btnLoadPreferences, resources.GetString("btnLoadPreferences.ToolTip"))
        Me.btnLoadPreferences.UseVisualStyleBackColor = True
        '
        'btnResetPreferences
        '
        resources.ApplyResources(Me.btnResetPreferences, "btnResetPreferences")
        Me.btnResetPreferences.Name = "btnResetPreferences"
        Me.ToolTip1.SetToolTip(Me.btnResetPreferences, resources.GetString("btnResetPreferences.ToolTip"))
        Me.btnResetPreferences.UseVisualStyleBackColor = True
        '
        'btnSavePreferences
        '
        resources.ApplyResources(Me.btnSavePreferences, "btnSavePreferences")
        Me.btnSavePreferences.Name = "btnSavePreferences"
        Me.ToolTip1.SetToolTip(Me.btnSavePreferences, resources.GetString("btnSavePreferences.ToolTip"))
        Me.btnSavePreferences.UseVisualStyleBackColor = True
        '
        'picPreferencesIcon
        '
        resources.ApplyResources(Me.picPreferencesIcon, "picPreferencesIcon")
        Me.picPreferencesIcon.Name = "picPreferencesIcon"
        Me.picPreferencesIcon.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picPreferencesIcon, resources.GetString("picPreferencesIcon.ToolTip"))
        '
        'txtIntroText
        '
        resources.ApplyResources(Me.txtIntroText, "txtIntroText")
        Me.txtIntroText.Name = "txtIntroText"
        Me.txtIntroText.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtIntroText, resources.GetString("txtIntroText.ToolTip"))
        '
        'pgeDefaultConversionOptions
        '
        resources.ApplyResources(Me.pgeDefaultConversionOptions, "pgeDefaultConversionOptions")
        Me.pgeDefaultConversionOptions.Controls.Add(Me.grpImages)
        Me.pgeDefaultConversionOptions.Controls.Add(Me.grpXML)
        Me.pgeDefaultConversionOptions.Controls.Add(Me.chkDefaultUseSourceFolder)
        Me.pgeDefaultConversionOptions.Controls.Add(Me.grpDocumentLanguage)
        Me.pgeDefaultConversionOptions.Controls.Add(Me.cboTOCdepth)
        Me.pgeDefaultConversionOptions.Controls.Add(Me.lblTOCdepth)
        Me.pgeDefaultConversionOptions.Controls.Add(Me.grpPageProgression)
        Me.pgeDefaultConversionOptions.Controls.Add(Me.chkIncludeTitlePageInline)
        Me.pgeDefaultConversionOptions.Controls.Add(Me.PictureBox2)
        Me.pgeDefaultConversionOptions.Controls.Add(Me.chkUnderlineInEPUBFilename)
        Me.pgeDefaultConversionOptions.Controls.Add(Me.chkGenerateInlineTOC)
        Me.pgeDefaultConversionOptions.Controls.Add(Me.chkDeleteWordTOC)
        Me.pgeDefaultConversionOptions.Controls.Add(Me.cboSplitHTMLHeading)
        Me.pgeDefaultConversionOptions.Controls.Add(Me.lblSplitHTMLHeading)
        Me.pgeDefaultConversionOptions.Name = "pgeDefaultConversionOptions"
        Me.ToolTip1.SetToolTip(Me.pgeDefaultConversionOptions, resources.GetString("pgeDefaultConversionOptions.ToolTip"))
        Me.pgeDefaultConversionOptions.UseVisualStyleBackColor = True
        '
        'grpImages
        '
        resources.ApplyResources(Me.grpImages, "grpImages")
        Me.grpImages.Controls.Add(Me.chkOriginalImageDimensions)
        Me.grpImages.Controls.Add(Me.radJPG)
        Me.grpImages.Controls.Add(Me.radWebP)
        Me.grpImages.Controls.Add(Me.chkConvertAllImages)
        Me.grpImages.Name = "grpImages"
        Me.grpImages.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpImages, resources.GetString("grpImages.ToolTip"))
        '
        'chkOriginalImageDimensions
        '
        resources.ApplyResources(Me.chkOriginalImageDimensions, "chkOriginalImageDimensions")
        Me.chkOriginalImageDimensions.Name = "chkOriginalImageDimensions"
        Me.ToolTip1.SetToolTip(Me.chkOriginalImageDimensions, resources.GetString("chkOriginalImageDimensions.ToolTip"))
        Me.chkOriginalImageDimensions.UseVisualStyleBackColor = True
        '
        'radJPG
        '
        resources.ApplyResources(Me.radJPG, "radJPG")
        Me.radJPG.Name = "radJPG"
        Me.radJPG.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radJPG, resources.GetString("radJPG.ToolTip"))
        Me.radJPG.UseVisualStyleBackColor = True
        '
        'radWebP
        '
        resources.ApplyResources(Me.radWebP, "radWebP")
        Me.radWebP.Name = "radWebP"
        Me.radWebP.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radWebP, resources.GetString("radWebP.ToolTip"))
        Me.radWebP.UseVisualStyleBackColor = True
        '
        'chkConvertAllImages
        '
        resources.ApplyResources(Me.chkConvertAllImages, "chkConvertAllImages")
        Me.chkConvertAllImages.Checked = True
        Me.chkConvertAllImages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkConvertAllImages.Name = "chkConvertAllImages"
        Me.ToolTip1.SetToolTip(Me.chkConvertAllImages, resources.GetString("chkConvertAllImages.ToolTip"))
        Me.chkConvertAllImages.UseVisualStyleBackColor = True
        '
        'grpXML
        '
        resources.ApplyResources(Me.grpXML, "grpXML")
        Me.grpXML.Controls.Add(Me.chkMergeTextRuns)
        Me.grpXML.Controls.Add(Me.radPrettifyXHTML)
        Me.grpXML.Controls.Add(Me.radMinifyXHTML)
        Me.grpXML.Name = "grpXML"
        Me.grpXML.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpXML, resources.GetString("grpXML.ToolTip"))
        '
        'chkMergeTextRuns
        '
        resources.ApplyResources(Me.chkMergeTextRuns, "chkMergeTextRuns")
        Me.chkMergeTextRuns.Name = "chkMergeTextRuns"
        Me.ToolTip1.SetToolTip(Me.chkMergeTextRuns, resources.GetString("chkMergeTextRuns.ToolTip"))
        Me.chkMergeTextRuns.UseVisualStyleBackColor = True
        '
        'radPrettifyXHTML
        '
        resources.ApplyResources(Me.radPrettifyXHTML, "radPrettifyXHTML")
        Me.radPrettifyXHTML.Checked = True
        Me.radPrettifyXHTML.Name = "radPrettifyXHTML"
        Me.radPrettifyXHTML.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radPrettifyXHTML, resources.GetString("radPrettifyXHTML.ToolTip"))
        Me.radPrettifyXHTML.UseVisualStyleBackColor = True
        '
        'radMinifyXHTML
        '
        resources.ApplyResources(Me.radMinifyXHTML, "radMinifyXHTML")
        Me.radMinifyXHTML.Name = "radMinifyXHTML"
        Me.ToolTip1.SetToolTip(Me.radMinifyXHTML, resources.GetString("radMinifyXHTML.ToolTip"))
        Me.radMinifyXHTML.UseVisualStyleBackColor = True
        '
        'chkDefaultUseSourceFolder
        '
        resources.ApplyResources(Me.chkDefaultUseSourceFolder, "chkDefaultUseSourceFolder")
        Me.chkDefaultUseSourceFolder.Name = "chkDefaultUseSourceFolder"
        Me.ToolTip1.SetToolTip(Me.chkDefaultUseSourceFolder, resources.GetString("chkDefaultUseSourceFolder.ToolTip"))
        Me.chkDefaultUseSourceFolder.UseVisualStyleBackColor = True
        '
        'grpDocumentLanguage
        '
        resources.ApplyResources(Me.grpDocumentLanguage, "grpDocumentLanguage")
        Me.grpDocumentLanguage.Controls.Add(Me.cboLanguage)
        Me.grpDocumentLanguage.Controls.Add(Me.radDetectLanguage)
        Me.grpDocumentLanguage.Controls.Add(Me.radSelectLanguage)
        Me.grpDocumentLanguage.Name = "grpDocumentLanguage"
        Me.grpDocumentLanguage.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpDocumentLanguage, resources.GetString("grpDocumentLanguage.ToolTip"))
        '
        'radDetectLanguage
        '
        resources.ApplyResources(Me.radDetectLanguage, "radDetectLanguage")
        Me.radDetectLanguage.Name = "radDetectLanguage"
        Me.radDetectLanguage.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radDetectLanguage, resources.GetString("radDetectLanguage.ToolTip"))
        Me.radDetectLanguage.UseVisualStyleBackColor = True
        '
        'radSelectLanguage
        '
        resources.ApplyResources(Me.radSelectLanguage, "radSelectLanguage")
        Me.radSelectLanguage.Name = "radSelectLanguage"
        Me.radSelectLanguage.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radSelectLanguage, resources.GetString("radSelectLanguage.ToolTip"))
        Me.radSelectLanguage.UseVisualStyleBackColor = True
        '
        'cboTOCdepth
        '
        resources.ApplyResources(Me.cboTOCdepth, "cboTOCdepth")
        Me.cboTOCdepth.FormattingEnabled = True
        Me.cboTOCdepth.Items.AddRange(New Object() {resources.GetString("cboTOCdepth.Items"), resources.GetString("cboTOCdepth.Items1"), resources.GetString("cboTOCdepth.Items2"), resources.GetString("cboTOCdepth.Items3"), resources.GetString("cboTOCdepth.Items4"), resources.GetString("cboTOCdepth.Items5")})
        Me.cboTOCdepth.Name = "cboTOCdepth"
        Me.ToolTip1.SetToolTip(Me.cboTOCdepth, resources.GetString("cboTOCdepth.ToolTip"))
        '
        'lblTOCdepth
        '
        resources.ApplyResources(Me.lblTOCdepth, "lblTOCdepth")
        Me.lblTOCdepth.Name = "lblTOCdepth"
        Me.ToolTip1.SetToolTip(Me.lblTOCdepth, resources.GetString("lblTOCdepth.ToolTip"))
        '
        'grpPageProgression
        '
        resources.ApplyResources(Me.grpPageProgression, "grpPageProgression")
        Me.grpPageProgression.Controls.Add(Me.radRTL)
        Me.grpPageProgression.Controls.Add(Me.radLTR)
        Me.grpPageProgression.Name = "grpPageProgression"
        Me.grpPageProgression.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpPageProgression, resources.GetString("grpPageProgression.ToolTip"))
        '
        'radRTL
        '
        resources.ApplyResources(Me.radRTL, "radRTL")
        Me.radRTL.Name = "radRTL"
        Me.ToolTip1.SetToolTip(Me.radRTL, resources.GetString("radRTL.ToolTip"))
        Me.radRTL.UseVisualStyleBackColor = True
        '
        'radLTR
        '
        resources.ApplyResources(Me.radLTR, "radLTR")
        Me.radLTR.Checked = True
        Me.radLTR.Name = "radLTR"
        Me.radLTR.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radLTR, resources.GetString("radLTR.ToolTip"))
        Me.radLTR.UseVisualStyleBackColor = True
        '
        'chkIncludeTitlePageInline
        '
        resources.ApplyResources(Me.chkIncludeTitlePageInline, "chkIncludeTitlePageInline")
        Me.chkIncludeTitlePageInline.Checked = True
        Me.chkIncludeTitlePageInline.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeTitlePageInline.Name = "chkIncludeTitlePageInline"
        Me.ToolTip1.SetToolTip(Me.chkIncludeTitlePageInline, resources.GetString("chkIncludeTitlePageInline.ToolTip"))
        Me.chkIncludeTitlePageInline.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox2, resources.GetString("PictureBox2.ToolTip"))
        '
        'chkUnderlineInEPUBFilename
        '
        resources.ApplyResources(Me.chkUnderlineInEPUBFilename, "chkUnderlineInEPUBFilename")
        Me.chkUnderlineInEPUBFilename.Checked = True
        Me.chkUnderlineInEPUBFilename.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUnderlineInEPUBFilename.Name = "chkUnderlineInEPUBFilename"
        Me.ToolTip1.SetToolTip(Me.chkUnderlineInEPUBFilename, resources.GetString("chkUnderlineInEPUBFilename.ToolTip"))
        Me.chkUnderlineInEPUBFilename.UseVisualStyleBackColor = True
        '
        'chkGenerateInlineTOC
        '
        resources.ApplyResources(Me.chkGenerateInlineTOC, "chkGenerateInlineTOC")
        Me.chkGenerateInlineTOC.Checked = True
        Me.chkGenerateInlineTOC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenerateInlineTOC.Name = "chkGenerateInlineTOC"
        Me.ToolTip1.SetToolTip(Me.chkGenerateInlineTOC, resources.GetString("chkGenerateInlineTOC.ToolTip"))
        Me.chkGenerateInlineTOC.UseVisualStyleBackColor = True
        '
        'chkDeleteWordTOC
        '
        resources.ApplyResources(Me.chkDeleteWordTOC, "chkDeleteWordTOC")
        Me.chkDeleteWordTOC.Checked = True
        Me.chkDeleteWordTOC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDeleteWordTOC.Name = "chkDeleteWordTOC"
        Me.ToolTip1.SetToolTip(Me.chkDeleteWordTOC, resources.GetString("chkDeleteWordTOC.ToolTip"))
        Me.chkDeleteWordTOC.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.TabPage1.Controls.Add(Me.grpTextMarkers)
        Me.TabPage1.Name = "TabPage1"
        Me.ToolTip1.SetToolTip(Me.TabPage1, resources.GetString("TabPage1.ToolTip"))
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox1, resources.GetString("PictureBox1.ToolTip"))
        '
        'grpTextMarkers
        '
        resources.ApplyResources(Me.grpTextMarkers, "grpTextMarkers")
        Me.grpTextMarkers.Controls.Add(Me.txtLandmarkMarker)
        Me.grpTextMarkers.Controls.Add(Me.lblLandmark)
        Me.grpTextMarkers.Controls.Add(Me.txtHrMarker)
        Me.grpTextMarkers.Controls.Add(Me.lblHrMarker)
        Me.grpTextMarkers.Controls.Add(Me.txtDetailsStart)
        Me.grpTextMarkers.Controls.Add(Me.lblDetailsStart)
        Me.grpTextMarkers.Controls.Add(Me.txtAsideEnd)
        Me.grpTextMarkers.Controls.Add(Me.lblAsideEnd)
        Me.grpTextMarkers.Controls.Add(Me.txtAsideStart)
        Me.grpTextMarkers.Controls.Add(Me.lblAsideStart)
        Me.grpTextMarkers.Controls.Add(Me.txtDetailsEnd)
        Me.grpTextMarkers.Controls.Add(Me.lblDetailsEnd)
        Me.grpTextMarkers.Name = "grpTextMarkers"
        Me.grpTextMarkers.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpTextMarkers, resources.GetString("grpTextMarkers.ToolTip"))
        '
        'txtLandmarkMarker
        '
        resources.ApplyResources(Me.txtLandmarkMarker, "txtLandmarkMarker")
        Me.txtLandmarkMarker.Name = "txtLandmarkMarker"
        Me.ToolTip1.SetToolTip(Me.txtLandmarkMarker, resources.GetString("txtLandmarkMarker.ToolTip"))
        '
        'lblLandmark
        '
        resources.ApplyResources(Me.lblLandmark, "lblLandmark")
        Me.lblLandmark.Name = "lblLandmark"
        Me.ToolTip1.SetToolTip(Me.lblLandmark, resources.GetString("lblLandmark.ToolTip"))
        '
        'txtHrMarker
        '
        resources.ApplyResources(Me.txtHrMarker, "txtHrMarker")
        Me.txtHrMarker.Name = "txtHrMarker"
        Me.ToolTip1.SetToolTip(Me.txtHrMarker, resources.GetString("txtHrMarker.ToolTip"))
        '
        'lblHrMarker
        '
        resources.ApplyResources(Me.lblHrMarker, "lblHrMarker")
        Me.lblHrMarker.Name = "lblHrMarker"
        Me.ToolTip1.SetToolTip(Me.lblHrMarker, resources.GetString("lblHrMarker.ToolTip"))
        '
        'txtDetailsStart
        '
        resources.ApplyResources(Me.txtDetailsStart, "txtDetailsStart")
        Me.txtDetailsStart.Name = "txtDetailsStart"
        Me.ToolTip1.SetToolTip(Me.txtDetailsStart, resources.GetString("txtDetailsStart.ToolTip"))
        '
        'lblDetailsStart
        '
        resources.ApplyResources(Me.lblDetailsStart, "lblDetailsStart")
        Me.lblDetailsStart.Name = "lblDetailsStart"
        Me.ToolTip1.SetToolTip(Me.lblDetailsStart, resources.GetString("lblDetailsStart.ToolTip"))
        '
        'txtAsideEnd
        '
        resources.ApplyResources(Me.txtAsideEnd, "txtAsideEnd")
        Me.txtAsideEnd.Name = "txtAsideEnd"
        Me.ToolTip1.SetToolTip(Me.txtAsideEnd, resources.GetString("txtAsideEnd.ToolTip"))
        '
        'lblAsideEnd
        '
        resources.ApplyResources(Me.lblAsideEnd, "lblAsideEnd")
        Me.lblAsideEnd.Name = "lblAsideEnd"
        Me.ToolTip1.SetToolTip(Me.lblAsideEnd, resources.GetString("lblAsideEnd.ToolTip"))
        '
        'txtAsideStart
        '
        resources.ApplyResources(Me.txtAsideStart, "txtAsideStart")
        Me.txtAsideStart.Name = "txtAsideStart"
        Me.ToolTip1.SetToolTip(Me.txtAsideStart, resources.GetString("txtAsideStart.ToolTip"))
        '
        'lblAsideStart
        '
        resources.ApplyResources(Me.lblAsideStart, "lblAsideStart")
        Me.lblAsideStart.Name = "lblAsideStart"
        Me.ToolTip1.SetToolTip(Me.lblAsideStart, resources.GetString("lblAsideStart.ToolTip"))
        '
        'txtDetailsEnd
        '
        resources.ApplyResources(Me.txtDetailsEnd, "txtDetailsEnd")
        Me.txtDetailsEnd.Name = "txtDetailsEnd"
        Me.ToolTip1.SetToolTip(Me.txtDetailsEnd, resources.GetString("txtDetailsEnd.ToolTip"))
        '
        'lblDetailsEnd
        '
        resources.ApplyResources(Me.lblDetailsEnd, "lblDetailsEnd")
        Me.lblDetailsEnd.Name = "lblDetailsEnd"
        Me.ToolTip1.SetToolTip(Me.lblDetailsEnd, resources.GetString("lblDetailsEnd.ToolTip"))
        '
        'PgeMetadata
        '
        resources.ApplyResources(Me.PgeMetadata, "PgeMetadata")
        Me.PgeMetadata.Controls.Add(Me.PictureBox6)
        Me.PgeMetadata.Controls.Add(Me.grpDefaultMetadata)
        Me.PgeMetadata.Controls.Add(Me.chkDefaultAddMetadataPage)
        Me.PgeMetadata.Name = "PgeMetadata"
        Me.ToolTip1.SetToolTip(Me.PgeMetadata, resources.GetString("PgeMetadata.ToolTip"))
        Me.PgeMetadata.UseVisualStyleBackColor = True
        '
        'PictureBox6
        '
        resources.ApplyResources(Me.PictureBox6, "PictureBox6")
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox6, resources.GetString("PictureBox6.ToolTip"))
        '
        'grpDefaultMetadata
        '
        resources.ApplyResources(Me.grpDefaultMetadata, "grpDefaultMetadata")
        Me.grpDefaultMetadata.Controls.Add(Me.txtSource)
        Me.grpDefaultMetadata.Controls.Add(Me.lblSource)
        Me.grpDefaultMetadata.Controls.Add(Me.txtA11ySummary)
        Me.grpDefaultMetadata.Controls.Add(Me.lblA11ySummary)
        Me.grpDefaultMetadata.Controls.Add(Me.txtPublisher)
        Me.grpDefaultMetadata.Controls.Add(Me.lblPublisher)
        Me.grpDefaultMetadata.Controls.Add(Me.txtRights)
        Me.grpDefaultMetadata.Controls.Add(Me.lblRights)
        Me.grpDefaultMetadata.Name = "grpDefaultMetadata"
        Me.grpDefaultMetadata.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpDefaultMetadata, resources.GetString("grpDefaultMetadata.ToolTip"))
        '
        'txtSource
        '
        resources.ApplyResources(Me.txtSource, "txtSource")
        Me.txtSource.Name = "txtSource"
        Me.ToolTip1.SetToolTip(Me.txtSource, resources.GetString("txtSource.ToolTip"))
        '
        'lblSource
        '
        resources.ApplyResources(Me.lblSource, "lblSource")
        Me.lblSource.Name = "lblSource"
        Me.ToolTip1.SetToolTip(Me.lblSource, resources.GetString("lblSource.ToolTip"))
        '
        'txtA11ySummary
        '
        resources.ApplyResources(Me.txtA11ySummary, "txtA11ySummary")
        Me.txtA11ySummary.Name = "txtA11ySummary"
        Me.ToolTip1.SetToolTip(Me.txtA11ySummary, resources.GetString("txtA11ySummary.ToolTip"))
        '
        'lblA11ySummary
        '
        resources.ApplyResources(Me.lblA11ySummary, "lblA11ySummary")
        Me.lblA11ySummary.Name = "lblA11ySummary"
        Me.ToolTip1.SetToolTip(Me.lblA11ySummary, resources.GetString("lblA11ySummary.ToolTip"))
        '
        'txtPublisher
        '
        resources.ApplyResources(Me.txtPublisher, "txtPublisher")
        Me.txtPublisher.Name = "txtPublisher"
        Me.ToolTip1.SetToolTip(Me.txtPublisher, resources.GetString("txtPublisher.ToolTip"))
        '
        'lblPublisher
        '
        resources.ApplyResources(Me.lblPublisher, "lblPublisher")
        Me.lblPublisher.Name = "lblPublisher"
        Me.ToolTip1.SetToolTip(Me.lblPublisher, resources.GetString("lblPublisher.ToolTip"))
        '
        'txtRights
        '
        resources.ApplyResources(Me.txtRights, "txtRights")
        Me.txtRights.Name = "txtRights"
        Me.ToolTip1.SetToolTip(Me.txtRights, resources.GetString("txtRights.ToolTip"))
        '
        'lblRights
        '
        resources.ApplyResources(Me.lblRights, "lblRights")
        Me.lblRights.Name = "lblRights"
        Me.ToolTip1.SetToolTip(Me.lblRights, resources.GetString("lblRights.ToolTip"))
        '
        'chkDefaultAddMetadataPage
        '
        resources.ApplyResources(Me.chkDefaultAddMetadataPage, "chkDefaultAddMetadataPage")
        Me.chkDefaultAddMetadataPage.Name = "chkDefaultAddMetadataPage"
        Me.ToolTip1.SetToolTip(Me.chkDefaultAddMetadataPage, resources.GetString("chkDefaultAddMetadataPage.ToolTip"))
        Me.chkDefaultAddMetadataPage.UseVisualStyleBackColor = True
        '
        'pgePagination
        '
        resources.ApplyResources(Me.pgePagination, "pgePagination")
        Me.pgePagination.Controls.Add(Me.chkVisiblePageNumbers)
        Me.pgePagination.Controls.Add(Me.lblPageNumberSuffix)
        Me.pgePagination.Controls.Add(Me.lblPageNumberPrefix)
        Me.pgePagination.Controls.Add(Me.txtPageNumberSuffix)
        Me.pgePagination.Controls.Add(Me.txtPageNumberPrefix)
        Me.pgePagination.Controls.Add(Me.picPageNumbers)
        Me.pgePagination.Controls.Add(Me.grpPageNumberValues)
        Me.pgePagination.Name = "pgePagination"
        Me.ToolTip1.SetToolTip(Me.pgePagination, resources.GetString("pgePagination.ToolTip"))
        Me.pgePagination.UseVisualStyleBackColor = True
        '
        'chkVisiblePageNumbers
        '
        resources.ApplyResources(Me.chkVisiblePageNumbers, "chkVisiblePageNumbers")
        Me.chkVisiblePageNumbers.Name = "chkVisiblePageNumbers"
        Me.ToolTip1.SetToolTip(Me.chkVisiblePageNumbers, resources.GetString("chkVisiblePageNumbers.ToolTip"))
        Me.chkVisiblePageNumbers.UseVisualStyleBackColor = True
        '
        'lblPageNumberSuffix
        '
        resources.ApplyResources(Me.lblPageNumberSuffix, "lblPageNumberSuffix")
        Me.lblPageNumberSuffix.Name = "lblPageNumberSuffix"
        Me.ToolTip1.SetToolTip(Me.lblPageNumberSuffix, resources.GetString("lblPageNumberSuffix.ToolTip"))
        '
        'lblPageNumberPrefix
        '
        resources.ApplyResources(Me.lblPageNumberPrefix, "lblPageNumberPrefix")
        Me.lblPageNumberPrefix.Name = "lblPageNumberPrefix"
        Me.ToolTip1.SetToolTip(Me.lblPageNumberPrefix, resources.GetString("lblPageNumberPrefix.ToolTip"))
        '
        'txtPageNumberSuffix
        '
        resources.ApplyResources(Me.txtPageNumberSuffix, "txtPageNumberSuffix")
        Me.txtPageNumberSuffix.Name = "txtPageNumberSuffix"
        Me.ToolTip1.SetToolTip(Me.txtPageNumberSuffix, resources.GetString("txtPageNumberSuffix.ToolTip"))
        '
        'txtPageNumberPrefix
        '
        resources.ApplyResources(Me.txtPageNumberPrefix, "txtPageNumberPrefix")
        Me.txtPageNumberPrefix.Name = "txtPageNumberPrefix"
        Me.ToolTip1.SetToolTip(Me.txtPageNumberPrefix, resources.GetString("txtPageNumberPrefix.ToolTip"))
        '
        'picPageNumbers
        '
        resources.ApplyResources(Me.picPageNumbers, "picPageNumbers")
        Me.picPageNumbers.Name = "picPageNumbers"
        Me.picPageNumbers.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picPageNumbers, resources.GetString("picPageNumbers.ToolTip"))
        '
        'grpPageNumberValues
        '
        resources.ApplyResources(Me.grpPageNumberValues, "grpPageNumberValues")
        Me.grpPageNumberValues.Controls.Add(Me.txtPgNumMarked)
        Me.grpPageNumberValues.Controls.Add(Me.radNoPageNumbers)
        Me.grpPageNumberValues.Controls.Add(Me.radHeadersFooters)
        Me.grpPageNumberValues.Controls.Add(Me.rad_PAGE_NUMBER)
        Me.grpPageNumberValues.Controls.Add(Me.radPageNumberDAISY)
        Me.grpPageNumberValues.Controls.Add(Me.radH6)
        Me.grpPageNumberValues.Controls.Add(Me.radWordPageNumbers)
        Me.grpPageNumberValues.Controls.Add(Me.lblPgNumMarked)
        Me.grpPageNumberValues.Name = "grpPageNumberValues"
        Me.grpPageNumberValues.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpPageNumberValues, resources.GetString("grpPageNumberValues.ToolTip"))
        '
        'txtPgNumMarked
        '
        resources.ApplyResources(Me.txtPgNumMarked, "txtPgNumMarked")
        Me.txtPgNumMarked.Name = "txtPgNumMarked"
        Me.ToolTip1.SetToolTip(Me.txtPgNumMarked, resources.GetString("txtPgNumMarked.ToolTip"))
        '
        'radNoPageNumbers
        '
        resources.ApplyResources(Me.radNoPageNumbers, "radNoPageNumbers")
        Me.radNoPageNumbers.Name = "radNoPageNumbers"
        Me.ToolTip1.SetToolTip(Me.radNoPageNumbers, resources.GetString("radNoPageNumbers.ToolTip"))
        Me.radNoPageNumbers.UseVisualStyleBackColor = True
        '
        'radHeadersFooters
        '
        resources.ApplyResources(Me.radHeadersFooters, "radHeadersFooters")
        Me.radHeadersFooters.Name = "radHeadersFooters"
        Me.ToolTip1.SetToolTip(Me.radHeadersFooters, resources.GetString("radHeadersFooters.ToolTip"))
        Me.radHeadersFooters.UseVisualStyleBackColor = True
        '
        'rad_PAGE_NUMBER
        '
        resources.ApplyResources(Me.rad_PAGE_NUMBER, "rad_PAGE_NUMBER")
        Me.rad_PAGE_NUMBER.Name = "rad_PAGE_NUMBER"
        Me.ToolTip1.SetToolTip(Me.rad_PAGE_NUMBER, resources.GetString("rad_PAGE_NUMBER.ToolTip"))
        Me.rad_PAGE_NUMBER.UseVisualStyleBackColor = True
        '
        'radPageNumberDAISY
        '
        resources.ApplyResources(Me.radPageNumberDAISY, "radPageNumberDAISY")
        Me.radPageNumberDAISY.Name = "radPageNumberDAISY"
        Me.ToolTip1.SetToolTip(Me.radPageNumberDAISY, resources.GetString("radPageNumberDAISY.ToolTip"))
        Me.radPageNumberDAISY.UseVisualStyleBackColor = True
        '
        'radH6
        '
        resources.ApplyResources(Me.radH6, "radH6")
        Me.radH6.Name = "radH6"
        Me.ToolTip1.SetToolTip(Me.radH6, resources.GetString("radH6.ToolTip"))
        Me.radH6.UseVisualStyleBackColor = True
        '
        'radWordPageNumbers
        '
        resources.ApplyResources(Me.radWordPageNumbers, "radWordPageNumbers")
        Me.radWordPageNumbers.Checked = True
        Me.radWordPageNumbers.Name = "radWordPageNumbers"
        Me.radWordPageNumbers.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radWordPageNumbers, resources.GetString("radWordPageNumbers.ToolTip"))
        Me.radWordPageNumbers.UseVisualStyleBackColor = True
        '
        'lblPgNumMarked
        '
        resources.ApplyResources(Me.lblPgNumMarked, "lblPgNumMarked")
        Me.lblPgNumMarked.Name = "lblPgNumMarked"
        Me.ToolTip1.SetToolTip(Me.lblPgNumMarked, resources.GetString("lblPgNumMarked.ToolTip"))
        '
        'TabCover
        '
        resources.ApplyResources(Me.TabCover, "TabCover")
        Me.TabCover.Controls.Add(Me.grpSourceOfCoverImage)
        Me.TabCover.Controls.Add(Me.btnResetCoverImage)
        Me.TabCover.Controls.Add(Me.picSettings)
        Me.TabCover.Controls.Add(Me.btnBrowseCoverImage)
        Me.TabCover.Controls.Add(Me.picCoverImage)
        Me.TabCover.Name = "TabCover"
        Me.ToolTip1.SetToolTip(Me.TabCover, resources.GetString("TabCover.ToolTip"))
        Me.TabCover.UseVisualStyleBackColor = True
        '
        'grpSourceOfCoverImage
        '
        resources.ApplyResources(Me.grpSourceOfCoverImage, "grpSourceOfCoverImage")
        Me.grpSourceOfCoverImage.Controls.Add(Me.radUseImageFromDocument)
        Me.grpSourceOfCoverImage.Controls.Add(Me.radTitleAuthor)
        Me.grpSourceOfCoverImage.Controls.Add(Me.radUseFirstPage)
        Me.grpSourceOfCoverImage.Controls.Add(Me.radUseSelected)
        Me.grpSourceOfCoverImage.Name = "grpSourceOfCoverImage"
        Me.grpSourceOfCoverImage.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpSourceOfCoverImage, resources.GetString("grpSourceOfCoverImage.ToolTip"))
        '
        'radUseImageFromDocument
        '
        resources.ApplyResources(Me.radUseImageFromDocument, "radUseImageFromDocument")
        Me.radUseImageFromDocument.Name = "radUseImageFromDocument"
        Me.ToolTip1.SetToolTip(Me.radUseImageFromDocument, resources.GetString("radUseImageFromDocument.ToolTip"))
        Me.radUseImageFromDocument.UseVisualStyleBackColor = True
        '
        'radTitleAuthor
        '
        resources.ApplyResources(Me.radTitleAuthor, "radTitleAuthor")
        Me.radTitleAuthor.Name = "radTitleAuthor"
        Me.ToolTip1.SetToolTip(Me.radTitleAuthor, resources.GetString("radTitleAuthor.ToolTip"))
        Me.radTitleAuthor.UseVisualStyleBackColor = True
        '
        'radUseFirstPage
        '
        resources.ApplyResources(Me.radUseFirstPage, "radUseFirstPage")
        Me.radUseFirstPage.Checked = True
        Me.radUseFirstPage.Name = "radUseFirstPage"
        Me.radUseFirstPage.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radUseFirstPage, resources.GetString("radUseFirstPage.ToolTip"))
        Me.radUseFirstPage.UseVisualStyleBackColor = True
        '
        'radUseSelected
        '
        resources.ApplyResources(Me.radUseSelected, "radUseSelected")
        Me.radUseSelected.Name = "radUseSelected"
        Me.ToolTip1.SetToolTip(Me.radUseSelected, resources.GetString("radUseSelected.ToolTip"))
        Me.radUseSelected.UseVisualStyleBackColor = True
        '
        'btnResetCoverImage
        '
        resources.ApplyResources(Me.btnResetCoverImage, "btnResetCoverImage")
        Me.btnResetCoverImage.Name = "btnResetCoverImage"
        Me.ToolTip1.SetToolTip(Me.btnResetCoverImage, resources.GetString("btnResetCoverImage.ToolTip"))
        Me.btnResetCoverImage.UseVisualStyleBackColor = True
        '
        'picSettings
        '
        resources.ApplyResources(Me.picSettings, "picSettings")
        Me.picSettings.Name = "picSettings"
        Me.picSettings.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picSettings, resources.GetString("picSettings.ToolTip"))
        '
        'btnBrowseCoverImage
        '
        resources.ApplyResources(Me.btnBrowseCoverImage, "btnBrowseCoverImage")
        Me.btnBrowseCoverImage.Name = "btnBrowseCoverImage"
        Me.ToolTip1.SetToolTip(Me.btnBrowseCoverImage, resources.GetString("btnBrowseCoverImage.ToolTip"))
        Me.btnBrowseCoverImage.UseVisualStyleBackColor = True
        '
        'picCoverImage
        '
        resources.ApplyResources(Me.picCoverImage, "picCoverImage")
        Me.picCoverImage.Name = "picCoverImage"
        Me.picCoverImage.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picCoverImage, resources.GetString("picCoverImage.ToolTip"))
        '
        'pgeStyling
        '
        resources.ApplyResources(Me.pgeStyling, "pgeStyling")
        Me.pgeStyling.Controls.Add(Me.PictureBox7)
        Me.pgeStyling.Controls.Add(Me.grpStylingOptions)
        Me.pgeStyling.Controls.Add(Me.grpStyleOptions)
        Me.pgeStyling.Controls.Add(Me.btnReset)
        Me.pgeStyling.Controls.Add(Me.btnBrowse)
        Me.pgeStyling.Controls.Add(Me.txtCSS)
        Me.pgeStyling.Controls.Add(Me.lblCSS)
        Me.pgeStyling.Controls.Add(Me.grpStyleMappings)
        Me.pgeStyling.Name = "pgeStyling"
        Me.ToolTip1.SetToolTip(Me.pgeStyling, resources.GetString("pgeStyling.ToolTip"))
        Me.pgeStyling.UseVisualStyleBackColor = True
        '
        'PictureBox7
        '
        resources.ApplyResources(Me.PictureBox7, "PictureBox7")
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox7, resources.GetString("PictureBox7.ToolTip"))
        '
        'grpStylingOptions
        '
        resources.ApplyResources(Me.grpStylingOptions, "grpStylingOptions")
        Me.grpStylingOptions.Controls.Add(Me.chkColors)
        Me.grpStylingOptions.Controls.Add(Me.grpTableStyle)
        Me.grpStylingOptions.Controls.Add(Me.grpParaIndent)
        Me.grpStylingOptions.Controls.Add(Me.cboFont)
        Me.grpStylingOptions.Controls.Add(Me.lblFont)
        Me.grpStylingOptions.Controls.Add(Me.grpTextAlignment)
        Me.grpStylingOptions.Name = "grpStylingOptions"
        Me.grpStylingOptions.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpStylingOptions, resources.GetString("grpStylingOptions.ToolTip"))
        '
        'chkColors
        '
        resources.ApplyResources(Me.chkColors, "chkColors")
        Me.chkColors.Name = "chkColors"
        Me.ToolTip1.SetToolTip(Me.chkColors, resources.GetString("chkColors.ToolTip"))
        Me.chkColors.UseVisualStyleBackColor = True
        '
        'grpTableStyle
        '
        resources.ApplyResources(Me.grpTableStyle, "grpTableStyle")
        Me.grpTableStyle.Controls.Add(Me.radGridLines)
        Me.grpTableStyle.Controls.Add(Me.radHorizontalLines)
        Me.grpTableStyle.Name = "grpTableStyle"
        Me.grpTableStyle.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpTableStyle, resources.GetString("grpTableStyle.ToolTip"))
        '
        'radGridLines
        '
        resources.ApplyResources(Me.radGridLines, "radGridLines")
        Me.radGridLines.Checked = True
        Me.radGridLines.Name = "radGridLines"
        Me.radGridLines.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radGridLines, resources.GetString("radGridLines.ToolTip"))
        Me.radGridLines.UseVisualStyleBackColor = True
        '
        'radHorizontalLines
        '
        resources.ApplyResources(Me.radHorizontalLines, "radHorizontalLines")
        Me.radHorizontalLines.Name = "radHorizontalLines"
        Me.ToolTip1.SetToolTip(Me.radHorizontalLines, resources.GetString("radHorizontalLines.ToolTip"))
        Me.radHorizontalLines.UseVisualStyleBackColor = True
        '
        'grpParaIndent
        '
        resources.ApplyResources(Me.grpParaIndent, "grpParaIndent")
        Me.grpParaIndent.Controls.Add(Me.radNoIndent)
        Me.grpParaIndent.Controls.Add(Me.radIndent)
        Me.grpParaIndent.Name = "grpParaIndent"
        Me.grpParaIndent.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpParaIndent, resources.GetString("grpParaIndent.ToolTip"))
        '
        'radNoIndent
        '
        resources.ApplyResources(Me.radNoIndent, "radNoIndent")
        Me.radNoIndent.Name = "radNoIndent"
        Me.ToolTip1.SetToolTip(Me.radNoIndent, resources.GetString("radNoIndent.ToolTip"))
        Me.radNoIndent.UseVisualStyleBackColor = True
        '
        'radIndent
        '
        resources.ApplyResources(Me.radIndent, "radIndent")
        Me.radIndent.Checked = True
        Me.radIndent.Name = "radIndent"
        Me.radIndent.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radIndent, resources.GetString("radIndent.ToolTip"))
        Me.radIndent.UseVisualStyleBackColor = True
        '
        'cboFont
        '
        resources.ApplyResources(Me.cboFont, "cboFont")
        Me.cboFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFont.FormattingEnabled = True
        Me.cboFont.Items.AddRange(New Object() {resources.GetString("cboFont.Items"), resources.GetString("cboFont.Items1"), resources.GetString("cboFont.Items2"), resources.GetString("cboFont.Items3"), resources.GetString("cboFont.Items4"), resources.GetString("cboFont.Items5")})
        Me.cboFont.Name = "cboFont"
        Me.ToolTip1.SetToolTip(Me.cboFont, resources.GetString("cboFont.ToolTip"))
        '
        'lblFont
        '
        resources.ApplyResources(Me.lblFont, "lblFont")
        Me.lblFont.Name = "lblFont"
        Me.ToolTip1.SetToolTip(Me.lblFont, resources.GetString("lblFont.ToolTip"))
        '
        'grpTextAlignment
        '
        resources.ApplyResources(Me.grpTextAlignment, "grpTextAlignment")
        Me.grpTextAlignment.Controls.Add(Me.radNothing)
        Me.grpTextAlignment.Controls.Add(Me.radRight)
        Me.grpTextAlignment.Controls.Add(Me.radLeft)
        Me.grpTextAlignment.Controls.Add(Me.radJustify)
        Me.grpTextAlignment.Name = "grpTextAlignment"
        Me.grpTextAlignment.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpTextAlignment, resources.GetString("grpTextAlignment.ToolTip"))
        '
        'radNothing
        '
        resources.ApplyResources(Me.radNothing, "radNothing")
        Me.radNothing.Name = "radNothing"
        Me.ToolTip1.SetToolTip(Me.radNothing, resources.GetString("radNothing.ToolTip"))
        Me.radNothing.UseVisualStyleBackColor = True
        '
        'radRight
        '
        resources.ApplyResources(Me.radRight, "radRight")
        Me.radRight.Name = "radRight"
        Me.ToolTip1.SetToolTip(Me.radRight, resources.GetString("radRight.ToolTip"))
        Me.radRight.UseVisualStyleBackColor = True
        '
        'radLeft
        '
        resources.ApplyResources(Me.radLeft, "radLeft")
        Me.radLeft.Name = "radLeft"
        Me.ToolTip1.SetToolTip(Me.radLeft, resources.GetString("radLeft.ToolTip"))
        Me.radLeft.UseVisualStyleBackColor = True
        '
        'radJustify
        '
        resources.ApplyResources(Me.radJustify, "radJustify")
        Me.radJustify.Checked = True
        Me.radJustify.Name = "radJustify"
        Me.radJustify.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radJustify, resources.GetString("radJustify.ToolTip"))
        Me.radJustify.UseVisualStyleBackColor = True
        '
        'grpStyleOptions
        '
        resources.ApplyResources(Me.grpStyleOptions, "grpStyleOptions")
        Me.grpStyleOptions.Controls.Add(Me.radStyleByStylesheet)
        Me.grpStyleOptions.Controls.Add(Me.radStyleByOptions)
        Me.grpStyleOptions.Name = "grpStyleOptions"
        Me.grpStyleOptions.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpStyleOptions, resources.GetString("grpStyleOptions.ToolTip"))
        '
        'radStyleByStylesheet
        '
        resources.ApplyResources(Me.radStyleByStylesheet, "radStyleByStylesheet")
        Me.radStyleByStylesheet.Checked = True
        Me.radStyleByStylesheet.Name = "radStyleByStylesheet"
        Me.radStyleByStylesheet.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radStyleByStylesheet, resources.GetString("radStyleByStylesheet.ToolTip"))
        Me.radStyleByStylesheet.UseVisualStyleBackColor = True
        '
        'radStyleByOptions
        '
        resources.ApplyResources(Me.radStyleByOptions, "radStyleByOptions")
        Me.radStyleByOptions.Name = "radStyleByOptions"
        Me.ToolTip1.SetToolTip(Me.radStyleByOptions, resources.GetString("radStyleByOptions.ToolTip"))
        Me.radStyleByOptions.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        resources.ApplyResources(Me.btnReset, "btnReset")
        Me.btnReset.Name = "btnReset"
        Me.ToolTip1.SetToolTip(Me.btnReset, resources.GetString("btnReset.ToolTip"))
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        resources.ApplyResources(Me.btnBrowse, "btnBrowse")
        Me.btnBrowse.Name = "btnBrowse"
        Me.ToolTip1.SetToolTip(Me.btnBrowse, resources.GetString("btnBrowse.ToolTip"))
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'txtCSS
        '
        resources.ApplyResources(Me.txtCSS, "txtCSS")
        Me.txtCSS.Name = "txtCSS"
        Me.ToolTip1.SetToolTip(Me.txtCSS, resources.GetString("txtCSS.ToolTip"))
        '
        'lblCSS
        '
        resources.ApplyResources(Me.lblCSS, "lblCSS")
        Me.lblCSS.Name = "lblCSS"
        Me.ToolTip1.SetToolTip(Me.lblCSS, resources.GetString("lblCSS.ToolTip"))
        '
        'grpStyleMappings
        '
        resources.ApplyResources(Me.grpStyleMappings, "grpStyleMappings")
        Me.grpStyleMappings.Controls.Add(Me.txtMapText)
        Me.grpStyleMappings.Controls.Add(Me.lblParagraph)
        Me.grpStyleMappings.Controls.Add(Me.lblText)
        Me.grpStyleMappings.Controls.Add(Me.txtMapParagraph)
        Me.grpStyleMappings.Name = "grpStyleMappings"
        Me.grpStyleMappings.TabStop = False
        Me.ToolTip1.SetToolTip(Me.grpStyleMappings, resources.GetString("grpStyleMappings.ToolTip"))
        '
        'txtMapText
        '
        resources.ApplyResources(Me.txtMapText, "txtMapText")
        Me.txtMapText.Name = "txtMapText"
        Me.ToolTip1.SetToolTip(Me.txtMapText, resources.GetString("txtMapText.ToolTip"))
        '
        'lblParagraph
        '
        resources.ApplyResources(Me.lblParagraph, "lblParagraph")
        Me.lblParagraph.Name = "lblParagraph"
        Me.ToolTip1.SetToolTip(Me.lblParagraph, resources.GetString("lblParagraph.ToolTip"))
        '
        'lblText
        '
        resources.ApplyResources(Me.lblText, "lblText")
        Me.lblText.Name = "lblText"
        Me.ToolTip1.SetToolTip(Me.lblText, resources.GetString("lblText.ToolTip"))
        '
        'txtMapParagraph
        '
        resources.ApplyResources(Me.txtMapParagraph, "txtMapParagraph")
        Me.txtMapParagraph.Name = "txtMapParagraph"
        Me.ToolTip1.SetToolTip(Me.txtMapParagraph, resources.GetString("txtMapParagraph.ToolTip"))
        '
        'pgeUIOptions
        '
        resources.ApplyResources(Me.pgeUIOptions, "pgeUIOptions")
        Me.pgeUIOptions.Controls.Add(Me.chkWarningsAlert)
        Me.pgeUIOptions.Controls.Add(Me.chkSaveLog)
        Me.pgeUIOptions.Controls.Add(Me.chkOfferMobiFormat)
        Me.pgeUIOptions.Controls.Add(Me.chkOfferHTMLFormat)
        Me.pgeUIOptions.Controls.Add(Me.chkSigil)
        Me.pgeUIOptions.Controls.Add(Me.chkQAWizard)
        Me.pgeUIOptions.Controls.Add(Me.PictureBox3)
        Me.pgeUIOptions.Controls.Add(Me.chkStartMessage)
        Me.pgeUIOptions.Controls.Add(Me.chkAdvanced)
        Me.pgeUIOptions.Controls.Add(Me.cboUILanguage)
        Me.pgeUIOptions.Controls.Add(Me.chkVerbose)
        Me.pgeUIOptions.Controls.Add(Me.lblUILanguage)
        Me.pgeUIOptions.Name = "pgeUIOptions"
        Me.ToolTip1.SetToolTip(Me.pgeUIOptions, resources.GetString("pgeUIOptions.ToolTip"))
        Me.pgeUIOptions.UseVisualStyleBackColor = True
        '
        'chkWarningsAlert
        '
        resources.ApplyResources(Me.chkWarningsAlert, "chkWarningsAlert")
        Me.chkWarningsAlert.Name = "chkWarningsAlert"
        Me.ToolTip1.SetToolTip(Me.chkWarningsAlert, resources.GetString("chkWarningsAlert.ToolTip"))
        Me.chkWarningsAlert.UseVisualStyleBackColor = True
        '
        'chkSaveLog
        '
        resources.ApplyResources(Me.chkSaveLog, "chkSaveLog")
        Me.chkSaveLog.Name = "chkSaveLog"
        Me.ToolTip1.SetToolTip(Me.chkSaveLog, resources.GetString("chkSaveLog.ToolTip"))
        Me.chkSaveLog.UseVisualStyleBackColor = True
        '
        'chkOfferMobiFormat
        '
        resources.ApplyResources(Me.chkOfferMobiFormat, "chkOfferMobiFormat")
        Me.chkOfferMobiFormat.Name = "chkOfferMobiFormat"
        Me.ToolTip1.SetToolTip(Me.chkOfferMobiFormat, resources.GetString("chkOfferMobiFormat.ToolTip"))
        Me.chkOfferMobiFormat.UseVisualStyleBackColor = True
        '
        'chkOfferHTMLFormat
        '
        resources.ApplyResources(Me.chkOfferHTMLFormat, "chkOfferHTMLFormat")
        Me.chkOfferHTMLFormat.Name = "chkOfferHTMLFormat"
        Me.ToolTip1.SetToolTip(Me.chkOfferHTMLFormat, resources.GetString("chkOfferHTMLFormat.ToolTip"))
        Me.chkOfferHTMLFormat.UseVisualStyleBackColor = True
        '
        'chkSigil
        '
        resources.ApplyResources(Me.chkSigil, "chkSigil")
        Me.chkSigil.Name = "chkSigil"
        Me.ToolTip1.SetToolTip(Me.chkSigil, resources.GetString("chkSigil.ToolTip"))
        Me.chkSigil.UseVisualStyleBackColor = True
        '
        'chkQAWizard
        '
        resources.ApplyResources(Me.chkQAWizard, "chkQAWizard")
        Me.chkQAWizard.Name = "chkQAWizard"
        Me.ToolTip1.SetToolTip(Me.chkQAWizard, resources.GetString("chkQAWizard.ToolTip"))
        Me.chkQAWizard.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        resources.ApplyResources(Me.PictureBox3, "PictureBox3")
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox3, resources.GetString("PictureBox3.ToolTip"))
        '
        'pgeUpdates
        '
        resources.ApplyResources(Me.pgeUpdates, "pgeUpdates")
        Me.pgeUpdates.Controls.Add(Me.chkBetaVersions)
        Me.pgeUpdates.Controls.Add(Me.picUpdates)
        Me.pgeUpdates.Controls.Add(Me.chkCheckUpdates)
        Me.pgeUpdates.Controls.Add(Me.btnCheckUpdatesNow)
        Me.pgeUpdates.Name = "pgeUpdates"
        Me.ToolTip1.SetToolTip(Me.pgeUpdates, resources.GetString("pgeUpdates.ToolTip"))
        Me.pgeUpdates.UseVisualStyleBackColor = True
        '
        'chkBetaVersions
        '
        resources.ApplyResources(Me.chkBetaVersions, "chkBetaVersions")
        Me.chkBetaVersions.Name = "chkBetaVersions"
        Me.ToolTip1.SetToolTip(Me.chkBetaVersions, resources.GetString("chkBetaVersions.ToolTip"))
        Me.chkBetaVersions.UseVisualStyleBackColor = True
        '
        'picUpdates
        '
        resources.ApplyResources(Me.picUpdates, "picUpdates")
        Me.picUpdates.Name = "picUpdates"
        Me.picUpdates.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picUpdates, resources.GetString("picUpdates.ToolTip"))
        '
        'chkCheckUpdates
        '
        resources.ApplyResources(Me.chkCheckUpdates, "chkCheckUpdates")
        Me.chkCheckUpdates.Name = "chkCheckUpdates"
        Me.ToolTip1.SetToolTip(Me.chkCheckUpdates, resources.GetString("chkCheckUpdates.ToolTip"))
        Me.chkCheckUpdates.UseVisualStyleBackColor = True
        '
        'btnCheckUpdatesNow
        '
        resources.ApplyResources(Me.btnCheckUpdatesNow, "btnCheckUpdatesNow")
        Me.btnCheckUpdatesNow.Name = "btnCheckUpdatesNow"
        Me.ToolTip1.SetToolTip(Me.btnCheckUpdatesNow, resources.GetString("btnCheckUpdatesNow.ToolTip"))
        Me.btnCheckUpdatesNow.UseVisualStyleBackColor = True
        '
        'pgeAddIn
        '
        resources.ApplyResources(Me.pgeAddIn, "pgeAddIn")
        Me.pgeAddIn.Controls.Add(Me.PictureBox4)
        Me.pgeAddIn.Controls.Add(Me.lblAddInMessage)
        Me.pgeAddIn.Controls.Add(Me.btnRemove)
        Me.pgeAddIn.Controls.Add(Me.btnInstall)
        Me.pgeAddIn.Name = "pgeAddIn"
        Me.ToolTip1.SetToolTip(Me.pgeAddIn, resources.GetString("pgeAddIn.ToolTip"))
        Me.pgeAddIn.UseVisualStyleBackColor = True
        '
        'PictureBox4
        '
        resources.ApplyResources(Me.PictureBox4, "PictureBox4")
        Me.PictureBox4.Image = My.Resources.Resources.WordLogo1
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox4, resources.GetString("PictureBox4.ToolTip"))
        '
        'lblAddInMessage
        '
        resources.ApplyResources(Me.lblAddInMessage, "lblAddInMessage")
        Me.lblAddInMessage.Name = "lblAddInMessage"
        Me.ToolTip1.SetToolTip(Me.lblAddInMessage, resources.GetString("lblAddInMessage.ToolTip"))
        '
        'pgeExtension
        '
        resources.ApplyResources(Me.pgeExtension, "pgeExtension")
        Me.pgeExtension.Controls.Add(Me.btnInstallWriterExtension)
        Me.pgeExtension.Controls.Add(Me.PictureBox5)
        Me.pgeExtension.Controls.Add(Me.lblWriterMessage)
        Me.pgeExtension.Name = "pgeExtension"
        Me.ToolTip1.SetToolTip(Me.pgeExtension, resources.GetString("pgeExtension.ToolTip"))
        Me.pgeExtension.UseVisualStyleBackColor = True
        '
        'btnInstallWriterExtension
        '
        resources.ApplyResources(Me.btnInstallWriterExtension, "btnInstallWriterExtension")
        Me.btnInstallWriterExtension.Name = "btnInstallWriterExtension"
        Me.ToolTip1.SetToolTip(Me.btnInstallWriterExtension, resources.GetString("btnInstallWriterExtension.ToolTip"))
        Me.btnInstallWriterExtension.UseVisualStyleBackColor = True
        '
        'PictureBox5
        '
        resources.ApplyResources(Me.PictureBox5, "PictureBox5")
        Me.PictureBox5.Image = My.Resources.Resources.WriterLogo
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox5, resources.GetString("PictureBox5.ToolTip"))
        '
        'lblWriterMessage
        '
        resources.ApplyResources(Me.lblWriterMessage, "lblWriterMessage")
        Me.lblWriterMessage.Name = "lblWriterMessage"
        Me.ToolTip1.SetToolTip(Me.lblWriterMessage, resources.GetString("lblWriterMessage.ToolTip"))
        '
        'dlgBrowseForCSS
        '
        resources.ApplyResources(Me.dlgBrowseForCSS, "dlgBrowseForCSS")
        '
        'dlgBrowseCoverImage
        '
        Me.dlgBrowseCoverImage.FileName = "OpenFileDialog1"
        resources.ApplyResources(Me.dlgBrowseCoverImage, "dlgBrowseCoverImage")
        Me.dlgBrowseCoverImage.RestoreDirectory = True
        '
        'dlgSavePreferences
        '
        resources.ApplyResources(Me.dlgSavePreferences, "dlgSavePreferences")
        '
        'dlgLoadPreferences
        '
        Me.dlgLoadPreferences.DefaultExt = "xml"
        resources.ApplyResources(Me.dlgLoadPreferences, "dlgLoadPreferences")
        '
        'FrmSettings
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.tabSettings)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FrmSettings"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.tabSettings.ResumeLayout(False)
        Me.pgeIntro.ResumeLayout(False)
        Me.pgeIntro.PerformLayout()
        CType(Me.picPreferencesIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pgeDefaultConversionOptions.ResumeLayout(False)
        Me.pgeDefaultConversionOptions.PerformLayout()
        Me.grpImages.ResumeLayout(False)
        Me.grpImages.PerformLayout()
        Me.grpXML.ResumeLayout(False)
        Me.grpXML.PerformLayout()
        Me.grpDocumentLanguage.ResumeLayout(False)
        Me.grpDocumentLanguage.PerformLayout()
        Me.grpPageProgression.ResumeLayout(False)
        Me.grpPageProgression.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTextMarkers.ResumeLayout(False)
        Me.grpTextMarkers.PerformLayout()
        Me.PgeMetadata.ResumeLayout(False)
        Me.PgeMetadata.PerformLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDefaultMetadata.ResumeLayout(False)
        Me.grpDefaultMetadata.PerformLayout()
        Me.pgePagination.ResumeLayout(False)
        Me.pgePagination.PerformLayout()
        CType(Me.picPageNumbers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPageNumberValues.ResumeLayout(False)
        Me.grpPageNumberValues.PerformLayout()
        Me.TabCover.ResumeLayout(False)
        Me.grpSourceOfCoverImage.ResumeLayout(False)
        Me.grpSourceOfCoverImage.PerformLayout()
        CType(Me.picSettings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCoverImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pgeStyling.ResumeLayout(False)
        Me.pgeStyling.PerformLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpStylingOptions.ResumeLayout(False)
        Me.grpStylingOptions.PerformLayout()
        Me.grpTableStyle.ResumeLayout(False)
        Me.grpTableStyle.PerformLayout()
        Me.grpParaIndent.ResumeLayout(False)
        Me.grpParaIndent.PerformLayout()
        Me.grpTextAlignment.ResumeLayout(False)
        Me.grpTextAlignment.PerformLayout()
        Me.grpStyleOptions.ResumeLayout(False)
        Me.grpStyleOptions.PerformLayout()
        Me.grpStyleMappings.ResumeLayout(False)
        Me.grpStyleMappings.PerformLayout()
        Me.pgeUIOptions.ResumeLayout(False)
        Me.pgeUIOptions.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pgeUpdates.ResumeLayout(False)
        Me.pgeUpdates.PerformLayout()
        CType(Me.picUpdates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pgeAddIn.ResumeLayout(False)
        Me.pgeAddIn.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pgeExtension.ResumeLayout(False)
        Me.pgeExtension.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
